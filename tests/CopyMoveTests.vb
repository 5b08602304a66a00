''' <summary>The copy/move pop-up driven over HTTP in the host, one test a job, then the rules.</summary>
Public Class CopyMoveTests
    Implements IClassFixture(Of Host)

    Private ReadOnly _host As Host

    ''' <summary>
    ''' xUnit shares one Host across this class but builds a new instance for every test, so
    ''' ResetData runs before each test. The exact row lists asserted below depend on that fresh
    ''' start.
    ''' </summary>
    Public Sub New(host As Host)
        _host = host
        host.ResetData()
    End Sub

    ''' <summary>
    ''' Each change is a name=value setting, such as "NavTreeNodeLimit=3" or "PasswordID=2", passed
    ''' to SignIn before the pop-up is opened.
    ''' </summary>
    Private Function SignedIn(ParamArray changes As String()) As Browser
        Dim browser As Browser = New Browser(_host).SignIn(changes)
        browser.Open()
        Return browser
    End Function

    Private Function Passwords() As DataRow()
        Return _host.Data().Tables("Passwords").Select()
    End Function

    Private Function Audits() As DataRow()
        Return _host.Data().Tables("Auditing").Select()
    End Function

    <Fact>
    Public Sub OpensWithStylingAndTheDestinationTree()
        Dim browser As Browser = SignedIn()
        Assert.Contains("<style type=""text/css"">body { margin: 0; }</style>", browser.Html)
        ' This is the default view: root 0, then the nodes in the order the page lists them. List
        ' 9 is missing because the signed-in user has no rights to it; AdminViewListsEveryList
        ' shows it returning when every list is shown.
        Assert.Equal("0,8,5,1,3,4,2,7,6,10", browser.NodeValues())
        Assert.Equal(("Passwords Home", "Disabled"), (browser.Node("0").Text, browser.Node("0").Category))
        Dim list As TreeNode = browser.Node("2")
        Assert.Equal(("Web Servers", "", "Web server accounts", "/images/LookupImages/server.png"), (list.Text, list.Category, list.Title, list.Image))
        Assert.Equal("/images/bullet_key.png", browser.Node("10").Image)
    End Sub

    <Fact>
    Public Sub NotSignedInIsSentToSignIn()
        Dim response As HttpResponseMessage = New Browser(_host).Open()
        Assert.Equal(HttpStatusCode.Found, response.StatusCode)
        ' HttpUtility.UrlEncode writes lowercase hex, so each slash of the return path appears as
        ' %2f.
        Assert.Equal("/default.aspx?ReturnURL=%2fpasswords%2fshared%2fcopymove.aspx", response.Headers.Location.OriginalString)
    End Sub

    <Fact>
    Public Sub EachDisabledNodeSaysWhy()
        Dim browser As Browser = SignedIn()
        ' Each pair is a node value and a phrase its tooltip must contain. The four cover a
        ' folder, missing Modify/Admin rights, incompatible generic fields and a private list.
        For Each disabled In {("1", "to a Folder"), ("5", "do not have Modify or Admin rights"), ("6", "Incompatible Generic Fields"), ("7", "into Private Password Lists")}
            Dim node As TreeNode = browser.Node(disabled.Item1)
            Assert.Equal("Disabled", node.Category)
            Assert.Contains(disabled.Item2, node.Title)
            Assert.Contains("color:DarkGray", node.Style)
            Assert.Contains("font-style:italic", node.Style)
        Next
        Assert.Equal("", browser.Node("10").Category)
        ' Node returns Nothing for a value that was never rendered, as here for list 9.
        Assert.Null(browser.Node("9"))
    End Sub

    <Fact>
    Public Sub NodeLimitKeepsTheTopLevelsFirst()
        Dim browser As Browser = SignedIn("NavTreeNodeLimit=3")
        Assert.Equal("Passwords Home (max 3 nodes)", browser.Node("0").Text)
        ' The root plus three rows. The nodes at the shallowest depth survive because ListRows
        ' sorts by depth before name and only then applies Take.
        Assert.Equal("0,8,5,1", browser.NodeValues())
    End Sub

    <Fact>
    Public Sub AdminViewListsEveryList()
        Dim allLists As Browser = SignedIn("CopyMoveViewAllLists=True")
        ' Both settings bring back list 9, giving eleven nodes. They differ for list 5: the
        ' all-lists view enables it and shows its description as tooltip, while the administration
        ' view enables it with no tooltip.
        Assert.Equal("0,8,9,5,1,3,4,2,7,6,10", allLists.NodeValues())
        Assert.Equal(("", "Help desk accounts"), (allLists.Node("5").Category, allLists.Node("5").Title))
        Dim administration As Browser = SignedIn("NavigatedFromAdministration=True")
        Assert.Equal("0,8,9,5,1,3,4,2,7,6,10", administration.NodeValues())
        Assert.Equal(("", ""), (administration.Node("5").Category, administration.Node("5").Title))
    End Sub

    <Fact>
    Public Sub PasswordWithResetTasksCanOnlyBeMoved()
        ' Password 2 has reset tasks, so the notice appears and the radio list is left on Move.
        ' The default password, checked on the last line, shows no notice.
        Dim browser As Browser = SignedIn("PasswordID=2")
        Assert.Contains("<div id=""PasswordResetsNotification"">", browser.Html)
        Assert.Contains("Password Reset tasks", browser.Html)
        Assert.Equal("Move", browser.FormFields()("CopyMoveRadioList"))
        Assert.DoesNotContain("<div id=""PasswordResetsNotification"">", SignedIn().Html)
    End Sub

    <Fact>
    Public Sub TypingInTheSearchBoxFiltersTheTree()
        Dim browser As Browser = SignedIn()
        ' "SERVERS" still matches because NameMatches lower-cases both the name and the filter.
        ' Only lists 2 and 4 remain under the root.
        browser.PostBack("RadComboBox1", "RadComboBox1=SERVERS")
        Assert.Equal("0,2,4", browser.NodeValues())
        Assert.Contains("id=""EraseButton""", browser.Html)
    End Sub

    <Fact>
    Public Sub SearchIconFindsQuotedNamesExactlyAndDropsEmptyFolders()
        Dim browser As Browser = SignedIn()
        ' Quotes ask for an exact, case-insensitive name. "web servers" equals list 2's name,
        ' while a quoted "servers" equals no name, leaving just the root.
        browser.PostBack("", "RadComboBox1=""web servers""", "SearchButton.x=1", "SearchButton.y=1")
        Assert.Equal("0,2", browser.NodeValues())
        browser.PostBack("", "RadComboBox1=""servers""", "SearchButton.x=1", "SearchButton.y=1")
        Assert.Equal("0", browser.NodeValues())
        ' The unquoted "linux" matches only a folder name, and a folder left without matching
        ' lists is dropped, so again only the root remains.
        browser.PostBack("", "RadComboBox1=linux", "SearchButton.x=1", "SearchButton.y=1")
        Assert.Equal("0", browser.NodeValues())
    End Sub

    <Fact>
    Public Sub EraseIconBringsBackTheWholeTree()
        Dim browser As Browser = SignedIn()
        browser.PostBack("RadComboBox1", "RadComboBox1=servers")
        browser.PostBack("", "EraseButton.x=1", "EraseButton.y=1")
        Assert.Equal("0,8,5,1,3,4,2,7,6,10", browser.NodeValues())
        Assert.DoesNotContain("id=""EraseButton""", browser.Html)
        ' Erase empties the search box as well as restoring the full tree and hiding the erase
        ' icon.
        Assert.Equal("", browser.FormFields()("RadComboBox1"))
    End Sub

    <Fact>
    Public Sub ExpandingLoadsTheChildrenOnDemand()
        Dim browser As Browser = SignedIn("NavTreeNodeLimit=3")
        ' With the limit, folder 1 is sent without children, so Render marks it data-ondemand
        ' instead of nesting a list.
        Assert.Equal("true", Regex.Match(browser.Html, "<li data-value=""1""[^>]*data-ondemand=""([^""]*)""").Groups(1).Value)
        Dim data As DataSet = _host.Data()
        data.Tables("PasswordLists").Rows(1)("PasswordList") = "Web <b>Servers</b>"
        ' The name is changed in the file after the page was rendered. The expanded children must
        ' therefore come from the data as it stands at callback time, not from view state.
        data.WriteXml(_host.DataFile, XmlWriteMode.WriteSchema)
        Dim children As List(Of TreeNode) = browser.Nodes(browser.Expand("1"))
        Assert.Equal("3,2", String.Join(",", children.Select(Function(n) n.Value)))
        Assert.Equal(("Disabled", "/images/folder_i.png", "M"), (children(0).Category, children(0).Image, children(0).Attributes("permissions")))
        Assert.Equal(("Web <b>Servers</b>", "\Infrastructure", "/images/LookupImages/server.png", "0B"),
                     (children(1).Text, children(1).Attributes("treepath"), children(1).Image, children(1).Attributes("sortseed")))
        ' List 9, hidden from the limited tree, appears when its parent 8 is expanded on demand.
        ' It is coloured Firebrick and has no permissions.
        Dim noRights As TreeNode = browser.Nodes(browser.Expand("8")).Single()
        Assert.Equal(("9", "color:Firebrick;", ""), (noRights.Value, noRights.Style, noRights.Attributes("permissions")))
    End Sub

    <Fact>
    Public Sub NodesCarryWhatThePageScriptTakesIntoTheHiddenFields()
        Dim browser As Browser = SignedIn()
        Dim list As TreeNode = browser.Node("4")
        ' List 4 is a selectable node whose treepath attribute holds its parent path only, not its
        ' own name.
        Assert.Equal(("4", "", "Database Servers", "\Infrastructure\Linux"), (list.Value, list.Category, list.Text, list.Attributes("treepath")))
        Assert.Contains("RadTreeView.init('RadTreeView1', 'OnClientNodeClickingHandler'", browser.Html)
        ' These patterns pin the page script that cancels clicks on Disabled nodes and copies the
        ' node's value and TreePath into the hidden fields that Save posts.
        Assert.Matches("if \(node.get_category\(\) == ""Disabled""\) {\s*args.set_cancel\(true\);", browser.Html)
        Assert.Matches("getAttribute\(""TreePath""\);\s*document.getElementById\('ClickedNodeValue'\).value = nodeValue;", browser.Html)
        Assert.Matches("getElementById\('ClickedNodeTreePath'\).value = nodeTreePath;", browser.Html)
    End Sub

    <Fact>
    Public Sub SaveMovesThePasswordAndClosesTheWindow()
        Dim browser As Browser = SignedIn()
        browser.PostBack("SaveButton", "CopyMoveRadioList=Move", "ClickedNodeValue=2", "ClickedNodeText=Web Servers", "ClickedNodeTreePath=\Infrastructure")
        Assert.Contains("CloseAndRebind();", browser.Html)
        Assert.Contains("top.frames['shell_frame'].refreshPasswordsGrid('Password successfully copied or moved.');", browser.Html)
        ' Password 1 moved from list 10 to list 2, while password 2 stayed in list 10. There is
        ' exactly one audit row, written as user 1.
        Assert.Equal("1:2,2:10", String.Join(",", Passwords().Select(Function(p) $"{p("PasswordID")}:{p("PasswordListID")}")))
        Dim audit As DataRow = Audits().Single()
        Assert.Equal(("Password Moved", 1, 1), (CStr(audit("Activity")), CInt(audit("PasswordID")), CInt(audit("UserID"))))
        Assert.Equal("'Mail Relay' from \Shared Accounts to \Infrastructure\Web Servers", CStr(audit("Description")))
    End Sub

    <Fact>
    Public Sub CopyMakesANewRecordAndCopyAndLinkLinksIt()
        Dim browser As Browser = SignedIn()
        browser.PostBack("SaveButton", "CopyMoveRadioList=Copy", "ClickedNodeValue=4", "ClickedNodeText=Database Servers", "ClickedNodeTreePath=\Infrastructure\Linux")
        ' This second pop-up posts no CopyMoveRadioList value, yet the expected row 4:2:1 and the
        ' "Copied and Linked" audit show the save still copies and links.
        SignedIn().PostBack("SaveButton", "ClickedNodeValue=2", "ClickedNodeText=Web Servers", "ClickedNodeTreePath=\Infrastructure")
        ' The first copy became password 3 in list 4, unlinked (0). The second became password 4
        ' in list 2, linked to source 1; the IDs come from NextID, the highest ID plus one.
        Assert.Equal("1:10:0,2:10:0,3:4:0,4:2:1", String.Join(",", Passwords().Select(Function(p) $"{p("PasswordID")}:{p("PasswordListID")}:{p("LinkedPasswordID")}")))
        ' Index 3 is the fourth row, the linked copy, which kept the source's title.
        Assert.Equal("Mail Relay", CStr(Passwords()(3)("Title")))
        Assert.Equal({"Password Copied: 'Mail Relay' from \Shared Accounts to \Infrastructure\Linux\Database Servers",
                      "Password Copied and Linked: 'Mail Relay' from \Shared Accounts to \Infrastructure\Web Servers"},
                     Audits().Select(Function(a) $"{a("Activity")}: {a("Description")}"))
    End Sub

    <Fact>
    Public Sub SaveWithNoDestinationAlertsAndChangesNothing()
        Dim browser As Browser = SignedIn()
        ' No ClickedNodeValue is posted, so no destination was chosen.
        browser.PostBack("SaveButton", "CopyMoveRadioList=Move")
        Assert.Contains("alert('You must first select a destination Password List.');", browser.Html)
        Assert.DoesNotContain("CloseAndRebind();", browser.Html)
        Assert.Equal("0,8,5,1,3,4,2,7,6,10", browser.NodeValues())
        Assert.Empty(Audits())
        ' Password 1 is still in its original list 10, and no audit row was written.
        Assert.Equal(10, CInt(Passwords()(0)("PasswordListID")))
    End Sub

    <Fact>
    Public Sub SaveFromPasswordsHomeRefreshesItAndPutsTheFolderBack()
        Dim browser As New Browser(_host)
        browser.SignIn("PasswordFolderID=8").Open("NavFrom=PasswordsHome")
        browser.PostBack("SaveButton", "ClickedNodeValue=2", "ClickedNodeText=Web Servers", "ClickedNodeTreePath=\Infrastructure")
        ' Opened from Passwords Home, the pop-up refreshes the home page grids instead of the
        ' passwords grid.
        Assert.Contains("top.frames['shell_frame'].refreshHomePageGrids('Password successfully copied or moved.');", browser.Html)
        Assert.Single(Audits())
        browser.Open()
        ' This second Open passes no NavFrom, yet node 10 is still disabled as incompatible. The
        ' PasswordFolderID=8 setting therefore survived the save for later opens.
        Assert.Contains("Incompatible Generic Fields", browser.Node("10").Title)
    End Sub

    <Fact>
    Public Sub CancelClosesTheWindowAndFromPasswordsHomePutsTheFolderBack()
        Dim browser As New Browser(_host)
        browser.SignIn("PasswordFolderID=8").Open("NavFrom=PasswordsHome")
        browser.PostBack("CancelButton", "ClickedNodeValue=2")
        ' Cancel calls the page's close function and writes nothing to the audit table.
        Assert.Contains("Cancel_Clicked();", browser.Html)
        Assert.Empty(Audits())
        browser.Open()
        Assert.Contains("Incompatible Generic Fields", browser.Node("10").Title)
        Dim plain As Browser = SignedIn()
        plain.PostBack("CancelButton")
        plain.Open()
        ' Without PasswordFolderID=8, cancelling and reopening leaves node 10 enabled, which
        ' contrasts with the Passwords Home case above.
        Assert.Equal("", plain.Node("10").Category)
    End Sub
End Class
