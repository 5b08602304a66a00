' Builds the server control tree and markup for a popup page where the user picks Copy & Link,
' Copy or Move for a password record and chooses a destination in a tree view. FrameworkInitialize
' points the page at a shared string resource, then __BuildControlTree assembles the head and the
' form by calling one builder method per control in document order. Each builder adds its control
' to the parent through IParserAccessor, so rendered order equals call order. Shared fields cache
' the resource and the file-dependency list after the first construction. Two render delegates
' write script and text at render time, splicing in client IDs and branching on the query string
' and session.
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

Namespace ASP
    ''' <summary>
    ''' Builds controls and markup only. The fields it assigns, such as litHead or RadTreeView1, and
    ''' the handler RadTreeView1_NodeExpand come from the base type, since none are declared here.
    ''' </summary>
    Public Class passwords_shared_copymove_aspx
        Inherits Global.passwords_Shared_copymove

        ''' <summary>
        ''' Set once the first constructor has run, so the resource read and the dependency list are
        ''' built a single time and reused by every later instance of the page.
        ''' </summary>
        Private Shared __initialized As Boolean

        ''' <summary>
        ''' Opaque handle to the page's string resource. The offsets passed to
        ''' WriteUTF8ResourceString and CreateResourceBasedLiteralControl index into it.
        ''' </summary>
        Private Shared __stringResource As Object

        ''' <summary>
        ''' Wrapped list of the files that should invalidate this page when they change; it is
        ''' registered on each instance in FrameworkInitialize.
        ''' </summary>
        Private Shared __fileDependencies As Object

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Sub New()
            MyBase.New()
            ' The virtual path is set on every instance, while the shared fields below are filled
            ' only on the first.
            Me.AppRelativeVirtualPath = "~/passwords/shared/copymove.aspx"
            If Not __initialized Then
                __stringResource = Me.ReadStringResource()
                ' dependencies(1) declares two slots, indices 0 and 1, one for the markup file and
                ' one for its code file.
                Dim dependencies(1) As String
                dependencies(0) = "~/passwords/shared/copymove.aspx"
                dependencies(1) = "~/passwords/shared/copymove.aspx.vb"
                __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
                __initialized = True
            End If
        End Sub

        ''' <summary>
        ''' Returning False turns off automatic wiring of Page_* methods by name. Handlers run only
        ''' if attached explicitly, as NodeExpand is in __BuildControlRadTreeView1.
        ''' </summary>
        Protected Overrides ReadOnly Property SupportAutoEvents() As Boolean
            Get
                Return False
            End Get
        End Property

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control2() As HtmlLink
            Dim ctrl As New HtmlLink()
            ' The tilde path is resolved against the application root when the link renders, so
            ' the stylesheet URL holds at any request depth.
            ctrl.Href = "~/App_Themes/stylesheet-8000.css"
            CType(ctrl, IAttributeAccessor).SetAttribute("rel", "stylesheet")
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "text/css")
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control3() As HtmlTitle
            ' Left empty here; the page Title property can fill this element later.
            Dim ctrl As New HtmlTitle()
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControllitHead() As Literal
            Dim ctrl As New Literal()
            ' Assigning to the inherited field before returning lets the rest of the class reach
            ' the control by name. Every builder that sets a Me field follows the same pattern.
            Me.litHead = ctrl
            ctrl.ID = "litHead"
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlRadCodeBlock1() As Telerik.Web.UI.RadCodeBlock
            Dim ctrl As New Telerik.Web.UI.RadCodeBlock()
            Me.RadCodeBlock1 = ctrl
            ctrl.ID = "RadCodeBlock1"
            ' Its content comes from a render delegate rather than fixed literals, because client
            ' IDs and the query string are only known at render time and must be written into the
            ' script.
            ctrl.SetRenderMethodDelegate(New RenderMethod(AddressOf Me.__RenderRadCodeBlock1))
            Return ctrl
        End Function

        Private Sub __RenderRadCodeBlock1(ByVal __w As HtmlTextWriter, ByVal parameterContainer As Control)
            ' The tree's ClientID is written straight after $find(", so the client script looks
            ' the tree up by the ID it actually rendered with, including any naming-container
            ' prefix.
            __w.Write(vbCrLf & "<script type=""text/javascript"">" & vbCrLf & "    $(document).ready(function(){" & vbCrLf & "        ResizeWindow();" & vbCrLf & "    });" & vbCrLf & vbCrLf & "    function pageLoad() {" & vbCrLf & "        var tree = $find(""")
            __w.Write(Me.RadTreeView1.ClientID)
            ' Resource text is written as spans of one shared resource, given by offset and
            ' length. The spans tile without gaps: 0 + 882 ends at 882, where the next span
            ' starts, and 882 + 1539 = 2421 is where the head's resource literal begins.
            Me.WriteUTF8ResourceString(__w, 0, 882, True)
            ' Each hidden field's ClientID is placed inside a getElementById(' ... ') call. These
            ' IDs must match the hidden TextBoxes rendered in form1, or the client assignments
            ' find no element.
            __w.Write(Me.ClickedNodeValue.ClientID)
            __w.Write("').value = nodeValue; //Assign to hidden field so we can process in code behind - needed because of the Load On Demand feature collapsing the tree on Postback" & vbCrLf & "            document.getElementById('")
            __w.Write(Me.ClickedNodeText.ClientID)
            __w.Write("').value = nodeText;" & vbCrLf & "            document.getElementById('")
            __w.Write(Me.ClickedNodeTreePath.ClientID)
            Me.WriteUTF8ResourceString(__w, 882, 1539, True)
            ' Chooses which refresh function in the 'shell_frame' frame the success script calls.
            ' Only the exact value PasswordsHome selects the home-page grids; any other value, or
            ' a missing NavFrom parameter, refreshes the passwords grid.
            If Request.QueryString("NavFrom") = "PasswordsHome" Then
                __w.Write(vbCrLf & "                top.frames['shell_frame'].refreshHomePageGrids('Password successfully copied or moved.');" & vbCrLf & "            ")
            Else
                __w.Write(vbCrLf & "                top.frames['shell_frame'].refreshPasswordsGrid('Password successfully copied or moved.');" & vbCrLf & "            ")
            End If
            ' After refreshing the opener frame, the script closes the enclosing popup window and
            ' passes "Confirmed" as its argument.
            __w.Write(vbCrLf & "            " & vbCrLf & "            var oWindow = GetRadWindow();" & vbCrLf & "    " & vbTab & "    oWindow.close(""Confirmed"");" & vbCrLf & "    }" & vbCrLf & vbCrLf & "</script>" & vbCrLf)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlHead1() As HtmlHead
            ' Created with the tag name "head". Children are appended in the order they render.
            Dim ctrl As New HtmlHead("head")
            Me.Head1 = ctrl
            ctrl.ID = "Head1"
            Dim link As HtmlLink = Me.__BuildControl__control2()
            Dim title As HtmlTitle
            Dim literal As Literal
            Dim codeBlock As Telerik.Web.UI.RadCodeBlock
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(link)
            ' The jQuery and library script tags are added before the code block at the end of the
            ' head, whose script calls $(document).ready and so needs jQuery already loaded.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "<script type=""text/javascript"" src=""/App_JScript/jquery-1.9.1.min.js""></script>" & vbCrLf & "<script type=""text/javascript"" src=""/App_JScript/cs_library-8136.min.js""></script>" & vbCrLf & "    "))
            title = Me.__BuildControl__control3()
            parser.AddParsedSubObject(title)
            literal = Me.__BuildControllitHead()
            parser.AddParsedSubObject(literal)
            ' Span 2421 + 480 ends at 2901, which is where RadCodeBlock3's span starts.
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(2421, 480, True))
            codeBlock = Me.__BuildControlRadCodeBlock1()
            parser.AddParsedSubObject(codeBlock)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlRadScriptManager1() As Telerik.Web.UI.RadScriptManager
            Dim ctrl As New Telerik.Web.UI.RadScriptManager()
            Me.RadScriptManager1 = ctrl
            ctrl.ID = "RadScriptManager1"
            ' The timeout is in seconds, so 3600 allows one hour for a partial postback.
            ctrl.AsyncPostBackTimeout = 3600
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control7() As Telerik.Web.UI.AjaxUpdatedControl
            Dim ctrl As New Telerik.Web.UI.AjaxUpdatedControl()
            ctrl.ControlID = "RadTreeView1"
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control6(ByVal __ctrl As Telerik.Web.UI.AjaxUpdatedControlsCollection)
            Dim updated As Telerik.Web.UI.AjaxUpdatedControl = Me.__BuildControl__control7()
            __ctrl.Add(updated)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control5() As Telerik.Web.UI.AjaxSetting
            Dim ctrl As New Telerik.Web.UI.AjaxSetting()
            ' Postbacks raised by the tree view, such as node expansion, re-render only the tree
            ' itself.
            ctrl.AjaxControlID = "RadTreeView1"
            Me.__BuildControl__control6(ctrl.UpdatedControls)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control10() As Telerik.Web.UI.AjaxUpdatedControl
            Dim ctrl As New Telerik.Web.UI.AjaxUpdatedControl()
            ctrl.ControlID = "MainPanel"
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control9(ByVal __ctrl As Telerik.Web.UI.AjaxUpdatedControlsCollection)
            Dim updated As Telerik.Web.UI.AjaxUpdatedControl = Me.__BuildControl__control10()
            __ctrl.Add(updated)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control8() As Telerik.Web.UI.AjaxSetting
            Dim ctrl As New Telerik.Web.UI.AjaxSetting()
            ' Save postbacks re-render the whole MainPanel, which holds the radio list, the tree
            ' and the footer links.
            ctrl.AjaxControlID = "SaveButton"
            Me.__BuildControl__control9(ctrl.UpdatedControls)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control4(ByVal __ctrl As Telerik.Web.UI.AjaxSettingsCollection)
            Dim treeSetting As Telerik.Web.UI.AjaxSetting = Me.__BuildControl__control5()
            __ctrl.Add(treeSetting)
            Dim saveSetting As Telerik.Web.UI.AjaxSetting = Me.__BuildControl__control8()
            __ctrl.Add(saveSetting)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlRadAjaxManager1() As Telerik.Web.UI.RadAjaxManager
            Dim ctrl As New Telerik.Web.UI.RadAjaxManager()
            Me.RadAjaxManager1 = ctrl
            ' The skin is applied before ID and the other properties, so every explicit assignment
            ' after it overrides what the stylesheet theme set. Every builder that calls
            ' ApplyStyleSheetSkin keeps this order.
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "RadAjaxManager1"
            ' Set as a string attribute through the accessor, unlike the typed property used on
            ' the script manager.
            CType(ctrl, IAttributeAccessor).SetAttribute("AsyncPostBackTimeout", "3600")
            Me.__BuildControl__control4(ctrl.AjaxSettings)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlImage2() As Image
            Dim ctrl As New Image()
            Me.Image2 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "Image2"
            ctrl.ImageUrl = "~/images/black-toggle-16.png"
            ctrl.ImageAlign = ImageAlign.Baseline
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlRadCodeBlock3() As Telerik.Web.UI.RadCodeBlock
            Dim ctrl As New Telerik.Web.UI.RadCodeBlock()
            Me.RadCodeBlock3 = ctrl
            ctrl.ID = "RadCodeBlock3"
            ctrl.SetRenderMethodDelegate(New RenderMethod(AddressOf Me.__RenderRadCodeBlock3))
            Return ctrl
        End Function

        Private Sub __RenderRadCodeBlock3(ByVal __w As HtmlTextWriter, ByVal parameterContainer As Control)
            __w.Write(vbCrLf & "                            Please select if you would like to Copy & Link, Copy or Move this Password record." & vbCrLf & "                            ")
            ' Session returns Object, so this is a late-bound comparison. The extra span is
            ' written only when CopyMoveForViewAccess compares equal to False; otherwise only the
            ' fixed prompt sentence is written.
            If Session("CopyMoveForViewAccess") = False Then
                ' Span 2901 + 256 ends at 3157, where the notification div's span begins.
                Me.WriteUTF8ResourceString(__w, 2901, 256, True)
            End If
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlPasswordResetsNotification() As HtmlGenericControl
            Dim ctrl As New HtmlGenericControl("div")
            Me.PasswordResetsNotification = ctrl
            ctrl.ID = "PasswordResetsNotification"
            ' With Visible False the div and its content are not rendered at all until Visible is
            ' set True. This differs from the display:none used on the hidden text boxes, which
            ' still render.
            ctrl.Visible = False
            Dim parser As IParserAccessor = ctrl
            ' Span 3157 + 261 ends at 3418, the start of the span that follows the notification in
            ' MainPanel.
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(3157, 261, True))
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control12() As ListItem
            Dim item As New ListItem()
            ' Value identifies the choice on postback; the HTML in Text only affects display.
            ' Selected True makes Copy & Link the default on first render.
            item.Value = "CopyLink"
            item.Selected = True
            item.Text = "<span style=""vertical-align: baseline; color: #CC0033;"">Copy & Link</span>"
            Return item
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control13() As ListItem
            Dim item As New ListItem()
            item.Value = "Copy"
            item.Text = "<span style=""vertical-align: baseline; color: #CC0033;"">Copy</span>"
            Return item
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control14() As ListItem
            Dim item As New ListItem()
            item.Value = "Move"
            item.Text = "<span style=""vertical-align: baseline; color: #CC0033;"">Move</span>"
            Return item
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control11(ByVal __ctrl As ListItemCollection)
            Dim copyLinkItem As ListItem = Me.__BuildControl__control12()
            ' Items are added in display order, and RepeatDirection.Horizontal lays them out left
            ' to right: Copy & Link, Copy, Move.
            __ctrl.Add(copyLinkItem)
            Dim copyItem As ListItem = Me.__BuildControl__control13()
            __ctrl.Add(copyItem)
            Dim moveItem As ListItem = Me.__BuildControl__control14()
            __ctrl.Add(moveItem)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlCopyMoveRadioList() As RadioButtonList
            Dim ctrl As New RadioButtonList()
            Me.CopyMoveRadioList = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "CopyMoveRadioList"
            ctrl.RepeatDirection = RepeatDirection.Horizontal
            ' Picking an option does not post back, so the selection is only sent with the next
            ' postback, such as Save.
            ctrl.AutoPostBack = False
            Me.__BuildControl__control11(ctrl.Items)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlRadComboBox1() As Telerik.Web.UI.RadTextBox
            Dim ctrl As New Telerik.Web.UI.RadTextBox()
            ' This is a RadTextBox despite its field name. AutoPostBack True posts back when its
            ' text changes.
            Me.RadComboBox1 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "RadComboBox1"
            ctrl.Width = New Unit(461.0R, UnitType.Pixel)
            CType(ctrl, IAttributeAccessor).SetAttribute("Filter", "Contains")
            ctrl.Skin = "Metro"
            ctrl.AutoPostBack = True
            ctrl.Height = New Unit(24.0R, UnitType.Pixel)
            ctrl.TabIndex = 0S
            ctrl.EmptyMessage = "Quick Navigation ..."
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "margin-top: 10px;")
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlSearchButton() As ImageButton
            Dim ctrl As New ImageButton()
            Me.SearchButton = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "SearchButton"
            ctrl.BorderStyle = System.Web.UI.WebControls.BorderStyle.None
            ctrl.BorderWidth = New Unit(0.0R, UnitType.Pixel)
            ctrl.ImageUrl = "~/images/search.gif"
            ' The negative top margin pulls the icon up over the right end of the search box.
            ' EraseButton uses right: 33px so it sits just left of this icon.
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "position: relative; float: right; right: 13px; margin-top: -21px;")
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlEraseButton() As ImageButton
            Dim ctrl As New ImageButton()
            Me.EraseButton = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "EraseButton"
            ctrl.BorderStyle = System.Web.UI.WebControls.BorderStyle.None
            ctrl.BorderWidth = New Unit(0.0R, UnitType.Pixel)
            ctrl.ImageUrl = "~/images/black-clean-16.png"
            ' Starts hidden and is not rendered; nothing in this class makes it visible.
            ctrl.Visible = False
            ctrl.ToolTip = "Click to clear the search textbox"
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "position: relative; float: right; right: 33px; margin-top: -21px;")
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control16() As Telerik.Web.UI.RadTreeNodeBinding
            Dim binding As New Telerik.Web.UI.RadTreeNodeBinding()
            ' A binding with no properties set, added as the tree's only data binding.
            Return binding
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control15(ByVal __ctrl As Telerik.Web.UI.RadTreeNodeBindingCollection)
            Dim binding As Telerik.Web.UI.RadTreeNodeBinding = Me.__BuildControl__control16()
            __ctrl.Add(binding)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlRadTreeView1() As Telerik.Web.UI.RadTreeView
            Dim ctrl As New Telerik.Web.UI.RadTreeView()
            Me.RadTreeView1 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "RadTreeView1"
            ctrl.Skin = "Metro"
            ctrl.EnableDragAndDrop = False
            ctrl.EnableDragAndDropBetweenNodes = False
            ' Nodes loaded on demand are not kept across postbacks. The clicked node's value, text
            ' and path are therefore carried in the hidden fields filled by client script.
            ctrl.PersistLoadOnDemandNodes = False
            ' Names a client function the tree calls when a node is clicked; a function with this
            ' name must exist in the page's script.
            ctrl.OnClientNodeClicking = "OnClientNodeClickingHandler"
            ctrl.Width = New Unit(460.0R, UnitType.Pixel)
            ctrl.Height = New Unit(320.0R, UnitType.Pixel)
            ' fontNames(3) gives four entries, indices 0 to 3, listed in fallback order.
            Dim fontNames(3) As String
            fontNames(0) = "'Segoe UI'"
            fontNames(1) = "Tahoma"
            fontNames(2) = "arial"
            fontNames(3) = "sans-serif"
            ctrl.Font.Names = fontNames
            ctrl.Font.Size = New FontUnit(New Unit(13.0R, UnitType.Pixel))
            CType(ctrl, IAttributeAccessor).SetAttribute("Style", "border: 1px solid #CBE7F5;")
            Me.__BuildControl__control15(ctrl.DataBindings)
            ' Explicit attachment is required because SupportAutoEvents returns False.
            AddHandler ctrl.NodeExpand, AddressOf Me.RadTreeView1_NodeExpand
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlSaveChangesButton() As LinkButton
            Dim ctrl As New LinkButton()
            Me.SaveChangesButton = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "SaveChangesButton"
            ctrl.Text = ""
            ' display:none instead of Visible False keeps the link in the markup, so it exists on
            ' the client even though it is not shown.
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "display: none;")
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlSaveButton() As LinkButton
            Dim ctrl As New LinkButton()
            Me.SaveButton = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "SaveButton"
            ctrl.CssClass = "stLink2"
            ctrl.Text = "Save"
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlCancelButton() As LinkButton
            Dim ctrl As New LinkButton()
            Me.CancelButton = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "CancelButton"
            ctrl.CssClass = "stLink2"
            ctrl.Text = "Cancel"
            ' CausesValidation False lets Cancel post back without running any validators on the
            ' page.
            ctrl.CausesValidation = False
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "margin-right: 24px;")
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlMainPanel() As Telerik.Web.UI.RadAjaxPanel
            Dim ctrl As New Telerik.Web.UI.RadAjaxPanel()
            Me.MainPanel = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "MainPanel"
            Dim titleImage As Image
            Dim saveLink As LinkButton
            Dim cancelLink As LinkButton
            Dim codeBlock As Telerik.Web.UI.RadCodeBlock
            Dim notification As HtmlGenericControl
            Dim radioList As RadioButtonList
            Dim searchBox As Telerik.Web.UI.RadTextBox
            Dim searchImageButton As ImageButton
            Dim eraseImageButton As ImageButton
            Dim treeView As Telerik.Web.UI.RadTreeView
            Dim saveChangesLink As LinkButton
            Dim parser As IParserAccessor
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            ctrl.Height = New Unit(100.0R, UnitType.Percentage)
            ctrl.CssClass = "mainPanel"
            parser = ctrl
            ' Literal text and controls interleave, so the divs opened here close in the literal
            ' added after SaveChangesButton. Adding or removing a literal must keep these tags
            ' balanced.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        <div id=""innerPageContainer"" class=""innerPageContainer"">" & vbCrLf & "     <div id=""paddingContainer"" class=""paddingContainer"">" & vbCrLf & "    <div class=""title"">"))
            titleImage = Me.__BuildControlImage2()
            parser.AddParsedSubObject(titleImage)
            parser.AddParsedSubObject(New LiteralControl("&nbsp;Copy or Move Password</div> " & vbCrLf & "    <div class=""line"" style=""width: 240px;""></div>  " & vbCrLf & "        <div style=""padding: 10px; padding-top: 5px;"">" & vbCrLf & "                        "))
            codeBlock = Me.__BuildControlRadCodeBlock3()
            parser.AddParsedSubObject(codeBlock)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        "))
            notification = Me.__BuildControlPasswordResetsNotification()
            parser.AddParsedSubObject(notification)
            ' Resource spans continue to tile: 3418 + 622 = 4040, 4040 + 326 = 4366, and 4366 +
            ' 326 ends the last span at 4692.
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(3418, 622, True))
            radioList = Me.__BuildControlCopyMoveRadioList()
            parser.AddParsedSubObject(radioList)
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(4040, 326, True))
            searchBox = Me.__BuildControlRadComboBox1()
            parser.AddParsedSubObject(searchBox)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                    "))
            searchImageButton = Me.__BuildControlSearchButton()
            parser.AddParsedSubObject(searchImageButton)
            parser.AddParsedSubObject(New LiteralControl(" " & vbCrLf & "                                    "))
            eraseImageButton = Me.__BuildControlEraseButton()
            parser.AddParsedSubObject(eraseImageButton)
            parser.AddParsedSubObject(New LiteralControl(" " & vbCrLf & "                                <table cellpadding=""0"" cellspacing=""0"" style=""padding-top: 5px;"">" & vbCrLf & "                                    <tr>" & vbCrLf & "                                        <td valign=""top"">" & vbCrLf & "                                        "))
            treeView = Me.__BuildControlRadTreeView1()
            parser.AddParsedSubObject(treeView)
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(4366, 326, True))
            saveChangesLink = Me.__BuildControlSaveChangesButton()
            parser.AddParsedSubObject(saveChangesLink)
            ' Closes the content divs and opens the footer, so Save and Cancel render inside
            ' popupFooter while still belonging to MainPanel.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    </div>" & vbCrLf & "     </div>" & vbCrLf & "            </div>" & vbCrLf & "     <div id=""popupFooter"" class=""popupFooter"">" & vbCrLf & "        "))
            saveLink = Me.__BuildControlSaveButton()
            parser.AddParsedSubObject(saveLink)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        "))
            cancelLink = Me.__BuildControlCancelButton()
            parser.AddParsedSubObject(cancelLink)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    </div> " & vbCrLf & "    "))
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlClickedNodeValue() As TextBox
            Dim ctrl As New TextBox()
            Me.ClickedNodeValue = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "ClickedNodeValue"
            ' display:none instead of Visible False keeps the input rendered, so client script can
            ' write into it by ClientID and its value posts back with the form. The other two
            ' hidden fields follow the same rule.
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "display: none;")
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlClickedNodeText() As TextBox
            Dim ctrl As New TextBox()
            Me.ClickedNodeText = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "ClickedNodeText"
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "display: none;")
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlClickedNodeTreePath() As TextBox
            Dim ctrl As New TextBox()
            Me.ClickedNodeTreePath = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "ClickedNodeTreePath"
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "display: none;")
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlform1() As HtmlForm
            Dim ctrl As New HtmlForm()
            Me.form1 = ctrl
            ctrl.ID = "form1"
            Dim scriptManager As Telerik.Web.UI.RadScriptManager
            Dim ajaxManager As Telerik.Web.UI.RadAjaxManager
            Dim panel As Telerik.Web.UI.RadAjaxPanel
            Dim nodeValueBox As TextBox
            Dim nodeTextBox As TextBox
            Dim nodeTreePathBox As TextBox
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf))
            scriptManager = Me.__BuildControlRadScriptManager1()
            ' The script manager is added to the form first, ahead of the AJAX manager and panel
            ' that depend on it.
            parser.AddParsedSubObject(scriptManager)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    "))
            ajaxManager = Me.__BuildControlRadAjaxManager1()
            parser.AddParsedSubObject(ajaxManager)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    <div id=""outerPageContainer"" class=""outerPageContainer"" style=""overflow: auto !important;"">" & vbCrLf & "        "))
            panel = Me.__BuildControlMainPanel()
            parser.AddParsedSubObject(panel)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    "))
            ' The three hidden fields are added to the form outside MainPanel, so partial updates
            ' of the panel or the tree do not re-render them.
            nodeValueBox = Me.__BuildControlClickedNodeValue()
            parser.AddParsedSubObject(nodeValueBox)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    "))
            nodeTextBox = Me.__BuildControlClickedNodeText()
            parser.AddParsedSubObject(nodeTextBox)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    "))
            nodeTreePathBox = Me.__BuildControlClickedNodeTreePath()
            parser.AddParsedSubObject(nodeTreePathBox)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    </div>" & vbCrLf))
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlTree(ByVal __ctrl As passwords_shared_copymove_aspx)
            ' Forces view state encryption for this page regardless of what individual controls
            ' request.
            __ctrl.ViewStateEncryptionMode = ViewStateEncryptionMode.Always
            ' Culture is set before any control is built, so culture-dependent formatting applies
            ' from the first control on.
            Me.InitializeCulture()
            Dim head As HtmlHead
            Dim form As HtmlForm
            Dim parser As IParserAccessor = __ctrl
            ' Top-level markup is written first, then the head, then the body wrapping the form,
            ' matching the order of the AddParsedSubObject calls.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf & "<!DOCTYPE html>" & vbCrLf & vbCrLf & "<html xmlns=""http://www.w3.org/1999/xhtml"">" & vbCrLf))
            head = Me.__BuildControlHead1()
            parser.AddParsedSubObject(head)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "<body>" & vbCrLf & "    "))
            form = Me.__BuildControlform1()
            parser.AddParsedSubObject(form)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "</body>" & vbCrLf & "</html>"))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            ' Must run before __BuildControlTree, because the resource-based literals and
            ' code-block spans read from this resource.
            Me.SetStringResourcePointer(__stringResource, 0)
            Me.__BuildControlTree(Me)
            ' Registers the cached dependency list built in the constructor, so a change to either
            ' listed file invalidates the page.
            Me.AddWrappedFileDependencies(__fileDependencies)
            ' Marks the request so form, query-string and cookie values are checked when they are
            ' read later, including the NavFrom lookup made during rendering.
            Me.Request.ValidateInput()
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            ' Returns the same fixed value for every instance and request.
            Return -718388198
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
            ' Delegates entirely to the base class, which runs the page lifecycle, including
            ' FrameworkInitialize.
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
