Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Data
Imports Passwordstate
Imports Telerik.Web.UI
Imports Telerik.Web.UI.TreeView
Imports System.Drawing

Partial Class passwords_Shared_copymove
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState


    ''' <summary>
    ''' On the first request only, this checks the session through Common.QuerySessionStatus, adds
    ''' the CSS to the head literal, applies the reset-task restriction and builds the tree from
    ''' whatever the search box holds. Postbacks skip all of this, so after the first load the tree
    ''' is rebuilt only by the search, text-change and erase handlers.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        If Not Page.IsPostBack Then

            Common.QuerySessionStatus(Page.Request.Url.AbsolutePath)

            litHead.Text = Environment.NewLine & Common.ReturnCSSStyling()

            ' This runs before the tree is bound, so the radio options are already restricted when
            ' the page first renders.
            CheckIfAnyAssociatedResetTasks()

            BindToDataSet(RadTreeView1, 0, RadComboBox1.Text)

        End If

    End Sub

    Public Sub CheckIfAnyAssociatedResetTasks()

        ' When the current password (Session "PasswordID") has password resets enabled, the first
        ' two options are disabled and the third is forced on. SaveButton_Click treats only the
        ' value "Move" specially, so the forced option is always handled as a copy call with that
        ' option's value.
        If Password.CheckIfPasswordResetEnabled(Session("PasswordID")) Then
            CopyMoveRadioList.Items(0).Enabled = False
            CopyMoveRadioList.Items(1).Enabled = False
            CopyMoveRadioList.Items(2).Enabled = True
            CopyMoveRadioList.Items(2).Selected = True

            ' The notice is only ever made visible here; nothing on this page hides it again.
            PasswordResetsNotification.Visible = True

        End If

    End Sub

    ''' <summary>
    ''' Builds the destination tree in two passes. First it flattens the query rows into
    ''' SiteDataItem entries (ID, parent ID, text) under a synthetic root with value 0 and binds
    ''' them. Then it walks the same rows to attach attributes and icons, and marks every node that
    ''' cannot be chosen with Category "Disabled", grey italic text and a tooltip giving the reason.
    ''' </summary>
    Public Sub BindToDataSet(ByVal treeView As RadTreeView, ByVal intPasswordListID As Integer, ByVal FilterCriteria As String)

        Dim dataTable As New DataTable
        Dim finalDataSource As List(Of SiteDataItem)
        Dim foundNode As RadTreeNode
        Dim RowNumber As Integer = 0
        Dim exactMatchSearchText As Boolean = False

        ' The search text is lowercased before the quote check and before it reaches either query.
        FilterCriteria = FilterCriteria.ToLower()

        '' this handles exact matches which are activated with speechmarks
        If (Left(FilterCriteria, 1) = """" And Right(FilterCriteria, 1) = """") Then
            ' Input such as "\"web servers\"" becomes an exact-match search for web servers.
            ' Because TrimStart and TrimEnd remove every leading and trailing quote, a lone quote
            ' character leaves an empty filter with exact matching switched on.
            exactMatchSearchText = True

            FilterCriteria = FilterCriteria.TrimStart(""""c)
            FilterCriteria = FilterCriteria.TrimEnd(""""c)
        End If

        ' Either flag selects the query over all lists. Otherwise the navigation-tree query is
        ' used, which also receives the NavTreeNodeLimit session value.
        If Session("CopyMoveViewAllLists") = True Or Session("NavigatedFromAdministration") = "True" Then
            dataTable = PasswordList.QueryPasswordListAccess_All(FilterCriteria, exactMatchSearchText)
        Else
            dataTable = PasswordList.QueryPasswordListsNavTree(FilterCriteria, exactMatchSearchText, "False", Session("NavTreeNodeLimit"))
        End If

        finalDataSource = New List(Of SiteDataItem)

        ' A limit of 0 gives the plain root label. A limit of 500 gives "Passwords Home (max 500
        ' nodes)".
        If Session("NavTreeNodeLimit") = 0 Then
            finalDataSource.Add(New SiteDataItem(0, 0, "Passwords Home")) ' root item
        Else
            finalDataSource.Add(New SiteDataItem(0, 0, "Passwords Home (max " & Session("NavTreeNodeLimit") & " nodes)")) ' root item
        End If

        ' With no rows, the data source holds only the root, and both loops below do nothing.
        If dataTable.Rows.Count = 0 Then
        Else

            For Each dataRow As DataRow In dataTable.Rows

                ' A blank ParentListID, such as a DBNull whose text is empty, places the row
                ' directly under the root, just as a ParentListID of 0 does.
                If dataRow("ParentListID").ToString() <> "" Then

                    ' Only add nodes which are top level
                    If CInt(dataRow("ParentListID").ToString()) = 0 Then
                        finalDataSource.Add(New SiteDataItem(dataRow("PasswordListID"), 0, HttpUtility.HtmlEncode(dataRow("PasswordList"))))

                    Else
                        ' For search purposes, it is possible to have a child node without its parent in the datatable, so we must defend against this
                        If ParentNodeExists(dataTable, dataRow("ParentListID")) Then
                            ' The row keeps its real parent only when that parent is also in the
                            ' result. For example, a search that returns list 12 under folder 5
                            ' without folder 5 itself attaches list 12 to the root, so the node
                            ' still appears after DataBind.
                            finalDataSource.Add(New SiteDataItem(dataRow("PasswordListID"), dataRow("ParentListID"), HttpUtility.HtmlEncode(dataRow("PasswordList"))))
                        Else
                            finalDataSource.Add(New SiteDataItem(dataRow("PasswordListID"), 0, HttpUtility.HtmlEncode(dataRow("PasswordList"))))
                        End If
                    End If

                Else
                    finalDataSource.Add(New SiteDataItem(dataRow("PasswordListID"), 0, HttpUtility.HtmlEncode(dataRow("PasswordList"))))
                End If

            Next

        End If

        ' ID is used both as DataFieldID and as DataValueField, so each node's Value is its list
        ' ID as text; the FindNodeByValue lookups below depend on this.
        With treeView
            .DataTextField = "Text"
            .DataFieldID = "ID"
            .DataFieldParentID = "ParentID"
            .DataValueField = "ID"
            .DataSource = finalDataSource
            .DataBind()
        End With

        ' The root is styled grey and given Category "Disabled" so it cannot be picked as a
        ' destination. It is expanded so the top-level items show.
        foundNode = treeView.FindNodeByValue("0")
        foundNode.ImageUrl = "~/images/nav-osc.png"
        foundNode.Expanded = True
        foundNode.ForeColor = Color.DarkGray
        foundNode.BackColor = Color.Transparent
        foundNode.BorderColor = Color.Transparent
        foundNode.Category = "Disabled"
        foundNode.Font.Italic = True

        ' This is the second pass over the same rows. Every row was added to the data source
        ' above, so each lookup by PasswordListID expects a bound node.
        For Each dataRow As DataRow In dataTable.Rows

            RowNumber = RowNumber + 1

            '' Set some custom attributes, as they will be helpful later
            foundNode = treeView.FindNodeByValue(dataRow("PasswordListID"))

            ' The Folder attribute holds the text "True" or "False" from the column; the pruning
            ' step at the end reads it back.
            foundNode.Attributes.Add("Folder", dataRow("Folder").ToString())
            foundNode.ToolTip = dataRow("Description")
            foundNode.Attributes.Add("TreePath", dataRow("TreePath").ToString())

            ' Folders are always disabled as destinations, whatever permissions the user has on
            ' them.
            If dataRow("Folder").ToString() = "True" Then

                foundNode.ImageUrl = "~/images/folder_i.png"
                foundNode.ForeColor = Color.DarkGray
                foundNode.BackColor = Color.Transparent
                foundNode.BorderColor = Color.Transparent
                foundNode.Font.Italic = True
                foundNode.Category = "Disabled"
                foundNode.ToolTip = "Disabled: You cannot copy/move passwords to a Folder - only to Password Lists"

            Else
                If dataRow("ImageFileName").ToString() <> "" Then
                    foundNode.ImageUrl = "~/images/LookupImages/" & dataRow("ImageFileName").ToString()
                Else
                    foundNode.ImageUrl = "~/images/bullet_key.png"
                End If
            End If

            ' With load-on-demand off, every node is expanded now. Otherwise, expanding a node
            ' calls back to the server, where RadTreeView1_NodeExpand handles it.
            If Session("PasswordsLoadOnDemand") = "False" Then
                foundNode.Expanded = True
            Else
                foundNode.ExpandMode = TreeNodeExpandMode.ServerSideCallBack
            End If

            ' During a search, every matched node is expanded regardless of the load-on-demand
            ' setting, so all matches are visible.
            If FilterCriteria <> "" Then
                foundNode.Expanded = True
            End If

            ' The permission check applies only to a normal copy/move. When copying for view
            ' access, viewing all lists or arriving from administration, rows with "V" or "G"
            ' permissions stay selectable.
            If Session("CopyMoveForViewAccess") = False And Session("CopyMoveViewAllLists") = False And Session("NavigatedFromAdministration") <> "True" Then
                If dataRow("Permissions") = "V" Or dataRow("Permissions") = "G" Then
                    foundNode.ForeColor = Color.DarkGray
                    foundNode.BackColor = Color.Transparent
                    foundNode.BorderColor = Color.Transparent
                    foundNode.Category = "Disabled"
                    foundNode.Font.Italic = True
                    foundNode.ToolTip = "Disabled: You do not have Modify or Admin rights to this Password List"
                End If
            End If

            ' Coming from administration, a list node is set enabled and its tooltip cleared. The
            ' generic-field and private-list checks that follow can still disable it again.
            If Session("NavigatedFromAdministration") = "True" And dataRow("Folder").ToString() = "False" Then
                foundNode.Enabled = True
                foundNode.ToolTip = ""
            End If

            ' have to do a check to see if the generic fields between the source and target folders/lists
            If dataRow("Folder").ToString() = "False" Then
                ' The source list (Session "PasswordListID") is compared with each candidate list,
                ' and a candidate whose generic field settings don't match is disabled.
                If PasswordList.CheckCompatibleGenericFieldSettings(Session("PasswordListID"), dataRow("PasswordListID")) = False Then
                    foundNode.ForeColor = Color.DarkGray
                    foundNode.BackColor = Color.Transparent
                    foundNode.BorderColor = Color.Transparent
                    foundNode.Category = "Disabled"
                    foundNode.Font.Italic = True
                    foundNode.ToolTip = "Disabled: Incompatible Generic Fields for copying/moving password records"
                End If
            End If

            ' This blocks shared-to-private transfers only. When the source is itself private, a
            ' private target is not disabled by this check.
            If Session("PrivatePasswordList") = "False" And dataRow("PrivatePasswordList").ToString() = "True" Then
                foundNode.ForeColor = Color.DarkGray
                foundNode.BackColor = Color.Transparent
                foundNode.BorderColor = Color.Transparent
                foundNode.Category = "Disabled"
                foundNode.Font.Italic = True
                foundNode.ToolTip = "Disabled: You cannot copy or move shared passwords credentials into Private Password Lists."
            End If

        Next

        ' After a search, any folder with no list node anywhere beneath it is removed, for example
        ' a folder that matched only by name. The root has no Folder attribute, so it is never
        ' removed.
        If FilterCriteria <> "" Then
            For Each node As RadTreeNode In RadTreeView1.GetAllNodes()
                If node.Attributes("Folder") = "True" Then
                    Dim HasOKChildNodeCount As Integer = 0
                    ' GetAllNodes returns descendants at every depth, so a folder whose subtree
                    ' holds only other folders counts zero and is removed.
                    For Each node2 As RadTreeNode In node.GetAllNodes()
                        If node2.Attributes("Folder") = "False" Then
                            HasOKChildNodeCount = HasOKChildNodeCount + 1
                        End If
                    Next

                    If HasOKChildNodeCount = 0 Then
                        RowNumber = RowNumber - 1
                        node.Remove()
                    End If
                    HasOKChildNodeCount = 0
                End If
            Next
        End If

        dataTable.Dispose()

    End Sub

    ''' <summary>
    ''' Returns the child rows for one node value, fetched from PasswordList.GetPasswordsChildNodes.
    ''' </summary>
    Private Shared Function GetChildNodes(ByVal parentId As String) As DataTable

        Return PasswordList.GetPasswordsChildNodes(parentId)

    End Function

    ''' <summary>
    ''' Fills an expanded node on demand: each child row becomes a new node with its attributes,
    ''' icon and disabled styling, and the parent is then expanded. Only the folder check and the
    ''' generic-field check disable nodes here; the permission and private-list rules of
    ''' BindToDataSet are not applied.
    ''' </summary>
    Public Sub PopulateNodeOnDemand(ByVal e As RadTreeNodeEventArgs, ByVal expandMode As TreeNodeExpandMode)

        Dim dataTable As DataTable = GetChildNodes(e.Node.Value)
        Dim RowNumber As Integer = 0
        Dim permission As String = ""
        Dim PermissionDescription As String

        For Each dataRow As DataRow In dataTable.Rows

            Dim node As New RadTreeNode
            node.Text = HttpUtility.HtmlEncode(dataRow("PasswordList").ToString())
            node.Value = dataRow("PasswordListID").ToString()

            ' While impersonating another user, private lists are skipped entirely and never added
            ' to the tree.
            If Session("ImpersonatingUser") = "True" And dataRow("PrivatePasswordList") = "True" Then
                Continue For
            End If

            RowNumber = RowNumber + 1
            PermissionDescription = ""

            permission = dataRow("Permissions").ToString()
            Select Case permission

                Case "G"
                    PermissionDescription = "Non Admin Rights"
                Case "V"
                    PermissionDescription = "Non Admin Rights"
                Case "M"
                    PermissionDescription = "Non Admin Rights"
                Case "A"
                    PermissionDescription = "Admin Access"
            End Select

            If dataRow("Folder").ToString() = "True" Then
                If dataRow("ManualFolderPermissions") = True And dataRow("PropagatePermissions") = True Then
                    node.ImageUrl = "~/images/folder_p.png"
                End If
                If dataRow("ManualFolderPermissions") = False And dataRow("PropagatePermissions") = True Then
                    node.ImageUrl = "~/images/folder_p.png"
                End If
                If dataRow("ManualFolderPermissions") = True And dataRow("PropagatePermissions") = False Then
                    node.ImageUrl = "~/images/folder_m.png"
                End If
                If dataRow("ManualFolderPermissions") = False And dataRow("PropagatePermissions") = False Then
                    node.ImageUrl = "~/images/folder_i.png"
                End If
                ' Only folders receive the passed expand mode, so only folders can be expanded
                ' further on demand.
                node.ExpandMode = expandMode
            End If

            node.Attributes.Add("Folder", dataRow("Folder").ToString())
            node.Attributes.Add("TreePath", dataRow("TreePath").ToString())
            node.Attributes.Add("SiteID", dataRow("SiteID").ToString())
            node.Attributes.Add("PrivatePasswordList", dataRow("PrivatePasswordList").ToString())
            node.Attributes.Add("PropagatePermissions", dataRow("PropagatePermissions").ToString())
            node.Attributes.Add("Permissions", permission)
            ' SortSeed is derived from the list ID through Crypto.XOREncryption with a fixed key
            ' string. Here it is only stored as an attribute.
            node.Attributes.Add("SortSeed", Passwordstate.Crypto.XOREncryption("9119", dataRow("PasswordListID").ToString()))

            ' have to do a check to see if the generic fields between the source and target folders/lists
            If dataRow("Folder").ToString() = "False" Then
                If PasswordList.CheckCompatibleGenericFieldSettings(Session("PasswordListID"), dataRow("PasswordListID")) = False Then
                    node.ForeColor = Color.DarkGray
                    node.BackColor = Color.Transparent
                    node.BorderColor = Color.Transparent
                    node.Category = "Disabled"
                    node.Font.Italic = True
                    node.ToolTip = "Disabled: Incompatible Generic Fields for copying/moving password records"
                End If
            End If

            ' A list node shows its lookup image, or the key bullet when there is none. A folder
            ' is disabled as a destination here, as it is in BindToDataSet.
            If dataRow("Folder").ToString() = "False" Then
                If dataRow("ImageFileName").ToString() <> "" Then
                    node.ImageUrl = "~/images/LookupImages/" & dataRow("ImageFileName").ToString()
                Else
                    node.ImageUrl = "~/images/bullet_key.png"
                End If
            Else
                node.ImageUrl = "~/images/folder_i.png"
                node.ForeColor = Color.DarkGray
                node.BackColor = Color.Transparent
                node.BorderColor = Color.Transparent
                node.Font.Italic = True
                node.Category = "Disabled"
                node.ToolTip = "Disabled: You cannot copy/move passwords to a Folder - only to Password Lists"
            End If

            ' A row with no permission value is shown in firebrick red, overriding any grey set
            ' above.
            If permission = "" Then
                node.ForeColor = Color.Firebrick
            End If

            e.Node.Nodes.Add(node)

        Next
        ' The parent is expanded after its children are added, even when no rows came back.
        e.Node.Expanded = True
    End Sub

    Protected Sub RadTreeView1_NodeExpand(ByVal sender As Object, ByVal e As RadTreeNodeEventArgs)
        ' ServerSideCallBack is passed on to child folders, so expanding them later also comes
        ' back through this handler.
        PopulateNodeOnDemand(e, TreeNodeExpandMode.ServerSideCallBack)

    End Sub

    ''' <summary>
    ''' Compares the ID as text with each row's PasswordListID. The loop runs to the end even after
    ''' a match, so each call is one full pass, and BindToDataSet calls it once for each row that
    ''' has a non-zero parent.
    ''' </summary>
    Public Function ParentNodeExists(ByVal dataTable As DataTable, ByVal ParentListID As String) As Boolean

        Dim success As Boolean = False

        For Each dataRow As DataRow In dataTable.Rows
            If ParentListID = dataRow("PasswordListID").ToString() Then
                success = True
            End If
        Next

        Return success

    End Function

    ''' <summary>
    ''' ClickedNodeValue, ClickedNodeText and ClickedNodeTreePath hold the chosen destination. An
    ''' empty value stops the save with an alert.
    ''' </summary>
    Protected Sub SaveButton_Click(sender As Object, e As System.EventArgs) Handles SaveButton.Click

        If ClickedNodeValue.Text = "" Then
            RadAjaxManager1.Alert("You must first select a destination Password List.")
            Exit Sub
        End If

        '' Validation Code
        Dim TreePath As String = Session("TreePath")
        ' A tree path of a single backslash becomes an empty string, for both the source and the
        ' target, before either is passed on.
        If TreePath = "\" Then
            TreePath = ""
        End If
        Dim targetTreePath As String = ClickedNodeTreePath.Text
        If targetTreePath = "\" Then
            targetTreePath = ""
        End If
        '' End validation

        If CopyMoveRadioList.SelectedValue = "Move" Then
            ' A move also needs the source list ID. Any other option value goes to CopyPassword
            ' together with the selected value itself, so the chosen option decides what kind of
            ' copy is made.
            Password.MovePassword(Session("PasswordID"), ClickedNodeValue.Text, ClickedNodeText.Text, Session("PasswordListID"), Session("PasswordList"), TreePath, targetTreePath)
        Else
            Password.CopyPassword(Session("PasswordID"), ClickedNodeValue.Text, ClickedNodeText.Text, Session("PasswordList"), CopyMoveRadioList.SelectedValue, TreePath, targetTreePath)
        End If

        ' When the dialog was opened from passwords home, the session's current list is reset to
        ' the folder ID and the password ID is dropped. Cancel does the same.
        If Request.QueryString("NavFrom") = "PasswordsHome" Then
            Session("PasswordListID") = Session("PasswordFolderID")
            Session.Remove("PasswordID")
        End If

        ' Registered as a startup script, so CloseAndRebind runs on the client once the response
        ' loads.
        ScriptManager.RegisterStartupScript(Me, Me.GetType(), "CloseWindow", "CloseAndRebind();", True)

    End Sub

    ''' <summary>
    ''' A text change and the search button follow the same steps: show the erase button only when
    ''' there is search text, then rebuild the tree with that text.
    ''' </summary>
    Protected Sub RadComboBox1_TextChanged(sender As Object, e As System.EventArgs) Handles RadComboBox1.TextChanged

        If RadComboBox1.Text <> "" Then
            EraseButton.Visible = True
        Else
            EraseButton.Visible = False
        End If

        ' When a tree node is selected, its value replaces the session list ID before the rebuild.
        Dim PasswordListID As String = Session("PasswordListID")

        If RadTreeView1.SelectedValue <> "" Then
            PasswordListID = RadTreeView1.SelectedNode.Value
        End If

        BindToDataSet(RadTreeView1, PasswordListID, RadComboBox1.Text)

    End Sub

    Protected Sub SearchButton_Click(sender As Object, e As System.Web.UI.ImageClickEventArgs) Handles SearchButton.Click

        If RadComboBox1.Text <> "" Then
            EraseButton.Visible = True
        Else
            EraseButton.Visible = False
        End If

        Dim PasswordListID As String = Session("PasswordListID")

        If RadTreeView1.SelectedValue <> "" Then
            PasswordListID = RadTreeView1.SelectedNode.Value
        End If

        BindToDataSet(RadTreeView1, PasswordListID, RadComboBox1.Text)

    End Sub

    ''' <summary>
    ''' Clears the search box, hides the erase button and rebuilds the unfiltered tree from the root
    ''' value 0.
    ''' </summary>
    Protected Sub EraseButton_Click(sender As Object, e As System.Web.UI.ImageClickEventArgs) Handles EraseButton.Click

        EraseButton.Visible = False
        RadComboBox1.Text = ""

        Dim PasswordListID As String = Session("PasswordListID")

        If RadTreeView1.SelectedValue <> "" Then
            PasswordListID = RadTreeView1.SelectedNode.Value
        End If

        BindToDataSet(RadTreeView1, 0, RadComboBox1.Text)

    End Sub

    Protected Sub CancelButton_Click(sender As Object, e As System.EventArgs) Handles CancelButton.Click
        If Request.QueryString("NavFrom") = "PasswordsHome" Then
            Session("PasswordListID") = Session("PasswordFolderID")
            Session.Remove("PasswordID")
        End If

        ' The Cancel_Clicked script runs on the client after the response loads.
        ScriptManager.RegisterStartupScript(Me, Me.GetType(), "CloseWindow", "Cancel_Clicked();", True)

    End Sub

End Class
