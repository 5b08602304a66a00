' Stand-in for the RadTreeView of Telerik.Web.UI, the commercial control library that no registry
' serves: only the members that the copy/move page calls. The bound nodes are kept in view state;
' nodes added on demand are sent to the browser by an ASP.NET client callback and not kept.
Namespace Telerik.Web.UI

    ''' <summary>
    ''' Telerik's TreeNodeExpandMode also has ServerSide and WebService members; this stub has only
    ''' these two.
    ''' </summary>
    Public Enum TreeNodeExpandMode
        ClientSide
        ServerSideCallBack
    End Enum

    ''' <summary>
    ''' Empty here, and DataBind never reads DataBindings. In Telerik, a binding maps data fields
    ''' onto node properties during binding.
    ''' </summary>
    Public Class RadTreeNodeBinding
    End Class

    Public Class RadTreeNodeBindingCollection
        Inherits List(Of RadTreeNodeBinding)
    End Class

    Public Class RadTreeNodeEventArgs
        Inherits EventArgs

        Public Sub New(node As RadTreeNode)
            Me.Node = node
        End Sub

        Public ReadOnly Property Node As RadTreeNode
    End Class

    Public Class RadTreeNodeCollection
        Inherits Collection(Of RadTreeNode)

        Protected Overrides Sub InsertItem(index As Integer, item As RadTreeNode)
            item.Owner = Me
            MyBase.InsertItem(index, item)
        End Sub
    End Class

    Public Class RadTreeNode
        Private ReadOnly _style As New Style()
        Friend Owner As RadTreeNodeCollection

        Public Property Text As String = ""
        Public Property Value As String = ""
        Public Property ImageUrl As String = ""
        Public Property ToolTip As String = ""
        Public Property Category As String = ""
        Public Property Enabled As Boolean = True
        Public Property Expanded As Boolean
        Public Property ExpandMode As TreeNodeExpandMode
        Public ReadOnly Property Attributes As New AttributeCollection(New StateBag())
        Public ReadOnly Property Nodes As New RadTreeNodeCollection()

        Public Property ForeColor As Color
            Get
                Return _style.ForeColor
            End Get
            Set(value As Color)
                _style.ForeColor = value
            End Set
        End Property

        Public Property BackColor As Color
            Get
                Return _style.BackColor
            End Get
            Set(value As Color)
                _style.BackColor = value
            End Set
        End Property

        Public Property BorderColor As Color
            Get
                Return _style.BorderColor
            End Get
            Set(value As Color)
                _style.BorderColor = value
            End Set
        End Property

        Public ReadOnly Property Font As FontInfo
            Get
                Return _style.Font
            End Get
        End Property

        ''' <summary>Every node below this one, depth first; a copy, so nodes may be removed meanwhile.</summary>
        Public Function GetAllNodes() As IList(Of RadTreeNode)
            Return AllNodes(Nodes)
        End Function

        Public Sub Remove()
            Owner.Remove(Me)
        End Sub

        Friend Shared Function AllNodes(nodes As RadTreeNodeCollection) As IList(Of RadTreeNode)
            Dim all As New List(Of RadTreeNode)
            For Each node As RadTreeNode In nodes
                all.Add(node)
                all.AddRange(node.GetAllNodes())
            Next
            Return all
        End Function

        Friend Function SaveState() As Object
            Dim attributePairs As New List(Of String)
            For Each key As String In Attributes.Keys
                attributePairs.Add(key)
                attributePairs.Add(Attributes(key))
            Next
            Dim children As New List(Of Object)
            For Each node As RadTreeNode In Nodes
                children.Add(node.SaveState())
            Next
            Return New Object() {Text, Value, ImageUrl, ToolTip, Category, Enabled, Expanded, CInt(ExpandMode),
                ColorTranslator.ToHtml(ForeColor), ColorTranslator.ToHtml(BackColor), ColorTranslator.ToHtml(BorderColor),
                Font.Italic, attributePairs.ToArray(), children.ToArray()}
        End Function

        Friend Shared Function FromState(state As Object()) As RadTreeNode
            Dim node As New RadTreeNode With {.Text = state(0), .Value = state(1), .ImageUrl = state(2), .ToolTip = state(3),
                .Category = state(4), .Enabled = state(5), .Expanded = state(6), .ExpandMode = state(7),
                .ForeColor = ColorTranslator.FromHtml(state(8)), .BackColor = ColorTranslator.FromHtml(state(9)),
                .BorderColor = ColorTranslator.FromHtml(state(10))}
            node.Font.Italic = state(11)
            Dim attributePairs As String() = state(12)
            For i As Integer = 0 To attributePairs.Length - 1 Step 2
                node.Attributes.Add(attributePairs(i), attributePairs(i + 1))
            Next
            For Each child As Object() In state(13)
                node.Nodes.Add(FromState(child))
            Next
            Return node
        End Function

        Friend Sub Render(writer As HtmlTextWriter, tree As RadTreeView, selectedValue As String)
            Dim onDemand As Boolean = ExpandMode = TreeNodeExpandMode.ServerSideCallBack AndAlso Nodes.Count = 0
            writer.AddAttribute("data-value", Value)
            writer.AddAttribute("data-category", Category)
            For Each key As String In Attributes.Keys
                writer.AddAttribute("data-a-" & key.ToLowerInvariant(), Attributes(key))
            Next
            If onDemand Then writer.AddAttribute("data-ondemand", "true")
            If Not Enabled Then writer.AddAttribute("data-disabled", "true")
            If Value = selectedValue Then writer.AddAttribute(HtmlTextWriterAttribute.Class, "rtSelected")
            writer.RenderBeginTag(HtmlTextWriterTag.Li)
            writer.AddAttribute(HtmlTextWriterAttribute.Class, "rtToggle")
            writer.RenderBeginTag(HtmlTextWriterTag.Span)
            If onDemand OrElse Nodes.Count > 0 Then writer.Write(If(Expanded AndAlso Not onDemand, "-", "+"))
            writer.RenderEndTag()
            If ImageUrl <> "" Then
                writer.AddAttribute(HtmlTextWriterAttribute.Src, tree.ResolveUrl(ImageUrl))
                writer.AddAttribute(HtmlTextWriterAttribute.Alt, "")
                writer.RenderBeginTag(HtmlTextWriterTag.Img)
                writer.RenderEndTag()
            End If
            If ToolTip <> "" Then writer.AddAttribute(HtmlTextWriterAttribute.Title, ToolTip)
            writer.AddAttribute(HtmlTextWriterAttribute.Class, "rtIn")
            _style.AddAttributesToRender(writer)
            writer.RenderBeginTag(HtmlTextWriterTag.Span)
            writer.Write(Text)
            writer.RenderEndTag()
            If Nodes.Count > 0 Then
                If Not Expanded Then writer.AddStyleAttribute(HtmlTextWriterStyle.Display, "none")
                tree.RenderNodes(writer, Nodes, selectedValue)
            End If
            writer.RenderEndTag()
        End Sub
    End Class

    Public Class RadTreeView
        Inherits WebControl
        Implements ICallbackEventHandler, IPostBackDataHandler

        Private _selectedValue As String = ""
        Private _expandedNode As RadTreeNode

        Public Sub New()
            MyBase.New(HtmlTextWriterTag.Div)
            CssClass = "RadTreeView"
        End Sub

        Public Event NodeExpand As EventHandler(Of RadTreeNodeEventArgs)

        ''' <summary>
        ''' Skin and the two drag-and-drop switches are only stored and never read. Nothing is
        ''' skinned and nodes cannot be dragged here, whereas Telerik applies the skin and enables
        ''' dragging when these are set.
        ''' </summary>
        Public Property Skin As String
        Public Property EnableDragAndDrop As Boolean
        Public Property EnableDragAndDropBetweenNodes As Boolean
        ''' <summary>
        ''' Never read, so nodes loaded on demand are dropped whatever its value. Telerik keeps them
        ''' across postbacks when it is true.
        ''' </summary>
        Public Property PersistLoadOnDemandNodes As Boolean
        ''' <summary>Name of the client function called with (tree, args) before a node is selected.</summary>
        Public Property OnClientNodeClicking As String = ""
        Public Property DataTextField As String
        Public Property DataFieldID As String
        Public Property DataFieldParentID As String
        Public Property DataValueField As String
        Public Property DataSource As IEnumerable
        Public ReadOnly Property DataBindings As New RadTreeNodeBindingCollection()
        Public ReadOnly Property Nodes As New RadTreeNodeCollection()

        Public ReadOnly Property SelectedNode As RadTreeNode
            Get
                Return If(_selectedValue = "", Nothing, FindNodeByValue(_selectedValue))
            End Get
        End Property

        Public ReadOnly Property SelectedValue As String
            Get
                Dim node As RadTreeNode = SelectedNode
                Return If(node Is Nothing, "", node.Value)
            End Get
        End Property

        ''' <summary>
        ''' Builds the nodes from the flat DataSource: an item goes under the item whose id is its
        ''' parent id; one whose parent id is its own, or is not in the list, is top level.
        ''' </summary>
        Public Overrides Sub DataBind()
            Dim byId As New Dictionary(Of String, RadTreeNode)
            Dim items As New List(Of String())
            For Each item As Object In DataSource
                Dim id As String = DataBinder.GetPropertyValue(item, DataFieldID, Nothing)
                byId(id) = New RadTreeNode With {
                    .Text = DataBinder.GetPropertyValue(item, DataTextField, Nothing),
                    .Value = DataBinder.GetPropertyValue(item, DataValueField, Nothing)}
                items.Add(New String() {id, DataBinder.GetPropertyValue(item, DataFieldParentID, Nothing)})
            Next
            Nodes.Clear()
            For Each item As String() In items
                Dim parent As RadTreeNode = Nothing
                If item(1) <> item(0) AndAlso byId.TryGetValue(item(1), parent) Then
                    parent.Nodes.Add(byId(item(0)))
                Else
                    Nodes.Add(byId(item(0)))
                End If
            Next
        End Sub

        Public Function FindNodeByValue(value As String) As RadTreeNode
            Return GetAllNodes().FirstOrDefault(Function(node) node.Value = value)
        End Function

        Public Function GetAllNodes() As IList(Of RadTreeNode)
            Return RadTreeNode.AllNodes(Nodes)
        End Function

        Protected Overrides Function SaveViewState() As Object
            Return New Pair(MyBase.SaveViewState(), Nodes.Select(Function(node) node.SaveState()).ToArray())
        End Function

        Protected Overrides Sub LoadViewState(savedState As Object)
            Dim state As Pair = savedState
            MyBase.LoadViewState(state.First)
            Nodes.Clear()
            For Each nodeState As Object() In state.Second
                Nodes.Add(RadTreeNode.FromState(nodeState))
            Next
        End Sub

        Public Function LoadPostData(postDataKey As String, postCollection As NameValueCollection) As Boolean Implements IPostBackDataHandler.LoadPostData
            _selectedValue = postCollection(postDataKey)
            Return False
        End Function

        Public Sub RaisePostDataChangedEvent() Implements IPostBackDataHandler.RaisePostDataChangedEvent
        End Sub

        ''' <summary>The browser expands a load-on-demand node: NodeExpand fills a node of that value.</summary>
        Public Sub RaiseCallbackEvent(eventArgument As String) Implements ICallbackEventHandler.RaiseCallbackEvent
            ' The node handed to NodeExpand carries only its Value. Telerik's callback node also
            ' carries the expanded node's text and custom attributes.
            _expandedNode = New RadTreeNode With {.Value = eventArgument}
            RaiseEvent NodeExpand(Me, New RadTreeNodeEventArgs(_expandedNode))
        End Sub

        Public Function GetCallbackResult() As String Implements ICallbackEventHandler.GetCallbackResult
            Using text As New StringWriter(), writer As New HtmlTextWriter(text)
                RenderNodes(writer, _expandedNode.Nodes, SelectedValue)
                Return text.ToString()
            End Using
        End Function

        Protected Overrides Sub OnPreRender(e As EventArgs)
            MyBase.OnPreRender(e)
            Dim expand As String = Page.ClientScript.GetCallbackEventReference(Me, "value", "RadTreeView.expanded", "li")
            Page.ClientScript.RegisterClientScriptBlock(GetType(RadTreeView), "RadTreeView", ClientScript, True)
            Page.ClientScript.RegisterStartupScript(GetType(RadTreeView), ClientID, String.Format(
                "RadTreeView.init('{0}', '{1}', function (value, li) {{ {2}; }});", ClientID, OnClientNodeClicking, expand), True)
        End Sub

        Protected Overrides Sub RenderContents(writer As HtmlTextWriter)
            writer.AddAttribute(HtmlTextWriterAttribute.Type, "hidden")
            writer.AddAttribute(HtmlTextWriterAttribute.Name, UniqueID)
            Dim selected As String = SelectedValue
            writer.AddAttribute(HtmlTextWriterAttribute.Value, selected)
            writer.RenderBeginTag(HtmlTextWriterTag.Input)
            writer.RenderEndTag()
            RenderNodes(writer, Nodes, selected)
        End Sub

        Friend Sub RenderNodes(writer As HtmlTextWriter, nodes As RadTreeNodeCollection, selectedValue As String)
            writer.RenderBeginTag(HtmlTextWriterTag.Ul)
            For Each node As RadTreeNode In nodes
                node.Render(writer, Me, selectedValue)
            Next
            writer.RenderEndTag()
        End Sub

        ' Registers the tree for $find, expands and collapses nodes, loads on demand through the
        ' callback, and selects a clicked node unless the OnClientNodeClicking function cancels it.
        Private Const ClientScript As String = "
var RadTreeView = {
    init: function (id, clicking, expand) {
        var element = document.getElementById(id);
        var tree = {
            get_id: function () { return id; },
            get_selectedNode: function () {
                var li = element.querySelector('li.rtSelected');
                return li ? RadTreeView.node(li) : null;
            },
            dispose: function () { }
        };
        Sys.Application.addComponent(tree);
        element.onclick = function (e) {
            var li = e.target.parentNode;
            if (e.target.className == 'rtToggle') {
                var list = li.getElementsByTagName('ul')[0];
                if (list) {
                    list.style.display = list.style.display == 'none' ? '' : 'none';
                    e.target.innerHTML = list.style.display == 'none' ? '+' : '-';
                } else if (li.getAttribute('data-ondemand')) {
                    expand(li.getAttribute('data-value'), li);
                }
            } else if (li.tagName == 'LI' && !li.getAttribute('data-disabled')) {
                var cancel = false;
                var args = { get_node: function () { return RadTreeView.node(li); }, set_cancel: function (value) { cancel = value; } };
                if (clicking) window[clicking](tree, args);
                if (cancel) return;
                var selected = element.querySelector('li.rtSelected');
                if (selected) selected.className = '';
                li.className = 'rtSelected';
                element.getElementsByTagName('input')[0].value = li.getAttribute('data-value');
            }
        };
    },
    node: function (li) {
        return {
            get_value: function () { return li.getAttribute('data-value'); },
            get_text: function () { return li.querySelector('.rtIn').textContent; },
            get_category: function () { return li.getAttribute('data-category'); },
            get_attributes: function () {
                return { getAttribute: function (name) { return li.getAttribute('data-a-' + name.toLowerCase()); } };
            },
            scrollIntoView: function () { li.scrollIntoView(); }
        };
    },
    expanded: function (html, li) {
        li.removeAttribute('data-ondemand');
        li.insertAdjacentHTML('beforeend', html);
        li.querySelector('.rtToggle').innerHTML = '-';
    }
};"
    End Class

End Namespace
