''' <summary>
''' Copies the built web root (src/) to a temp folder and serves it with run.sh on a free loopback
''' port for all the tests; each test starts from the shipped data file.
''' </summary>
Public Class Host
    Implements IDisposable

    Public Shared ReadOnly Repo As String = FindRepo()
    ''' <summary>
    ''' Each Host gets its own fresh temp copy of the web root, so tests that write to the data file
    ''' never touch the repository; Dispose deletes the copy.
    ''' </summary>
    Public ReadOnly Root As String = Directory.CreateTempSubdirectory("copymove").FullName
    Public ReadOnly Address As String
    Private ReadOnly _server As Process

    Public Sub New()
        Dim source As String = Path.Combine(Repo, "src")
        ' Files keep their layout relative to src; CreateDirectory is needed because File.Copy
        ' does not create missing target folders.
        For Each file As String In Directory.GetFiles(source, "*", SearchOption.AllDirectories)
            Dim target As String = Path.Combine(Root, Path.GetRelativePath(source, file))
            Directory.CreateDirectory(Path.GetDirectoryName(target))
            IO.File.Copy(file, target)
        Next
        Dim port As Integer = FreePort()
        Address = "http://127.0.0.1:" & port
        ' exec makes run.sh replace the wrapper shell, so _server's process id is the script's
        ' own, which Dispose signals; all output lands in run.log for the timeout message.
        _server = Process.Start("bash", {"-c", $"exec bash '{Repo}/run.sh' {port} '{Root}' > '{Root}/run.log' 2>&1"})
        Using client As New HttpClient()
            ' Polls up to 120 times, 500 ms apart; the first success status ends the constructor.
            ' Connection failures surface through Result as AggregateException and just mean
            ' another try.
            For attempt As Integer = 1 To 120
                Try
                    If client.GetAsync(Address & "/default.aspx").Result.IsSuccessStatusCode Then Return
                Catch ex As AggregateException
                End Try
                Threading.Thread.Sleep(500)
            Next
        End Using
        ' Reached only when every attempt failed; the log explains why the script did not come up.
        Throw New TimeoutException("the host did not answer: " & IO.File.ReadAllText(Root & "/run.log"))
    End Sub

    Public ReadOnly Property DataFile As String
        Get
            Return Path.Combine(Root, "App_Data", "Database.xml")
        End Get
    End Property

    Public Sub ResetData()
        ' Overwrites the copy's data file with the repository's original, undoing what earlier
        ' tests wrote.
        IO.File.Copy(Path.Combine(Repo, "src", "App_Data", "Database.xml"), DataFile, True)
    End Sub

    Public Function Data() As DataSet
        Dim result As New DataSet()
        ' ReadSchema gives columns the types declared in the file's inline schema instead of
        ' inferring them.
        result.ReadXml(DataFile, XmlReadMode.ReadSchema)
        Return result
    End Function

    Private Shared Function FindRepo() As String
        Dim folder As String = AppContext.BaseDirectory
        ' Walks up from the test binaries' folder; the search depends on some ancestor holding
        ' run.sh.
        Do Until IO.File.Exists(Path.Combine(folder, "run.sh"))
            folder = Path.GetDirectoryName(folder)
        Loop
        Return folder
    End Function

    ' run.sh takes this port for nginx and the next one for the FastCGI server.
    Private Shared Function FreePort() As Integer
        Do
            ' Port 0 lets the system pick a free loopback port, which is read back and released.
            Dim listener As New TcpListener(IPAddress.Loopback, 0)
            listener.Start()
            Dim port As Integer = CType(listener.LocalEndpoint, IPEndPoint).Port
            listener.Stop()
            ' Also binds and releases port + 1; if that fails, the loop tries a new port.
            Try
                Dim nextPort As New TcpListener(IPAddress.Loopback, port + 1)
                nextPort.Start()
                nextPort.Stop()
                Return port
            Catch ex As SocketException
            End Try
        Loop
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' WaitForExit here only waits for kill itself; the next line gives the server up to 20
        ' seconds to exit before its folder is removed.
        Process.Start("kill", {"-TERM", _server.Id.ToString()}).WaitForExit()
        _server.WaitForExit(20000)
        Directory.Delete(Root, True)
    End Sub
End Class

''' <summary>One rendered tree node, as the page script sees it.</summary>
Public Class TreeNode
    ''' <summary>
    ''' Filled by Browser.Nodes from the li's data-value and data-category, the img src, and the
    ''' text span's title, style and decoded text.
    ''' </summary>
    Public Value, Category, Text, Title, Style, Image As String
    ''' <summary>
    ''' Keyed by the name after the seven-character "data-a-" prefix, so data-a-owner is stored as
    ''' owner.
    ''' </summary>
    Public Attributes As New Dictionary(Of String, String)
End Class

''' <summary>
''' A browser's session with the host: signs in through the shell, then opens the pop-up and posts
''' back its form (view state, event validation, fields) as a browser would.
''' </summary>
Public Class Browser
    Private ReadOnly _host As Host
    Private ReadOnly _client As HttpClient
    ''' <summary>
    ''' Open appends its query here and keeps it, so later posts go to the same URL.
    ''' </summary>
    Private _page As String = "/passwords/shared/copymove.aspx"
    ''' <summary>
    ''' Last markup received; FormFields and Nodes parse it, so Open must come before PostBack,
    ''' Expand or an argument-less Nodes.
    ''' </summary>
    Public Html As String = ""

    ''' <summary>The sample user on the source list "Shared Accounts", with password 1 chosen.</summary>
    Private Shared ReadOnly SignedIn As String() = {"UserID=1", "PasswordID=1", "PasswordListID=10", "PasswordList=Shared Accounts",
        "TreePath=\", "PasswordFolderID=0", "PrivatePasswordList=False", "NavTreeNodeLimit=0", "PasswordsLoadOnDemand=True",
        "CopyMoveForViewAccess=False", "CopyMoveViewAllLists=False"}

    Public Sub New(host As Host)
        _host = host
        ' Redirects are not followed, so a test sees the page's own status; the cookie container
        ' carries cookies set during SignIn into later requests.
        _client = New HttpClient(New HttpClientHandler With {.AllowAutoRedirect = False, .CookieContainer = New CookieContainer()}) With {
            .BaseAddress = New Uri(host.Address)}
    End Sub

    ''' <summary>Signs in with the sample session; each change replaces the value of its key.</summary>
    Public Function SignIn(ParamArray changes As String()) As Browser
        Dim values As New Dictionary(Of String, String)
        ' Later pairs overwrite earlier keys: SignIn("UserID=2") sends UserID=2 with the other
        ' defaults. Text after a second "=" is dropped.
        For Each pair As String In SignedIn.Concat(changes)
            values(pair.Split("="c)(0)) = pair.Split("="c)(1)
        Next
        Dim query As String = String.Join("&", values.Select(Function(v) v.Key & "=" & Uri.EscapeDataString(v.Value)))
        ' Any non-2xx answer, a redirect included, throws.
        _client.GetAsync("/default.aspx?" & query).Result.EnsureSuccessStatusCode()
        Return Me
    End Function

    Public Function Open(Optional query As String = "") As HttpResponseMessage
        If query <> "" Then _page &= "?" & query
        Dim response As HttpResponseMessage = _client.GetAsync(_page).Result
        ' Html is replaced whatever the status, so error pages can be inspected.
        Html = response.Content.ReadAsStringAsync().Result
        Return response
    End Function

    ''' <summary>Posts the form back as it stands, raising target's event, with fields set ("name=value").</summary>
    Public Function PostBack(target As String, ParamArray fields As String()) As String
        ' Starting from the current fields round-trips view state and event validation; fields
        ' split at the first "=", so values may contain "=".
        Dim form As Dictionary(Of String, String) = FormFields()
        form("__EVENTTARGET") = target
        For Each pair As String In fields
            form(pair.Substring(0, pair.IndexOf("="c))) = pair.Substring(pair.IndexOf("="c) + 1)
        Next
        Html = Post(form)
        Return Html
    End Function

    ''' <summary>What the tree's client callback gets back when the node of value is expanded.</summary>
    Public Function Expand(value As String) As String
        Dim form As Dictionary(Of String, String) = FormFields()
        ' __CALLBACKID makes ASP.NET handle the post as a client callback to that control with
        ' __CALLBACKPARAM as argument; Html is left unchanged.
        form("__CALLBACKID") = "RadTreeView1"
        form("__CALLBACKPARAM") = value
        Return Post(form)
    End Function

    Private Function Post(form As Dictionary(Of String, String)) As String
        Dim response As HttpResponseMessage = _client.PostAsync(_page, New FormUrlEncodedContent(form)).Result
        Return response.EnsureSuccessStatusCode().Content.ReadAsStringAsync().Result
    End Function

    ''' <summary>The fields a browser posts: hidden and text inputs, and the checked radio that is enabled.</summary>
    Public Function FormFields() As Dictionary(Of String, String)
        Dim form As New Dictionary(Of String, String)
        ' Only self-closing inputs written as "<input ... />" are seen.
        For Each input As Match In Regex.Matches(Html, "<input ([^>]*)/>")
            Dim attributes As Dictionary(Of String, String) = ParseAttributes(input.Groups(1).Value)
            ' Unchecked or disabled radios are left out as a browser would; an input without a
            ' type attribute throws here.
            If attributes("type") = "radio" AndAlso (Not attributes.ContainsKey("checked") OrElse attributes.ContainsKey("disabled")) Then Continue For
            If attributes("type") = "image" Then Continue For
            ' A missing value posts as empty; a repeated name keeps the last input's value.
            form(attributes("name")) = If(attributes.ContainsKey("value"), attributes("value"), "")
        Next
        Return form
    End Function

    Public Function Nodes(Optional html As String = Nothing) As List(Of TreeNode)
        Dim result As New List(Of TreeNode)
        ' Groups: 1 the li's attributes, 2 the optional image src, 3 the text span's attributes, 4
        ' its text; the rtToggle span must directly follow the li.
        For Each li As Match In Regex.Matches(If(html, Me.Html), "<li ([^>]*)><span class=""rtToggle"">[^<]*</span>(?:<img src=""([^""]*)""[^>]*>)?<span ([^>]*)>([^<]*)</span>")
            Dim item As Dictionary(Of String, String) = ParseAttributes(li.Groups(1).Value)
            Dim text As Dictionary(Of String, String) = ParseAttributes(li.Groups(3).Value)
            Dim node As New TreeNode With {.Value = item("data-value"), .Category = item("data-category"), .Text = WebUtility.HtmlDecode(li.Groups(4).Value),
                .Image = li.Groups(2).Value, .Title = text.GetValueOrDefault("title", ""), .Style = text.GetValueOrDefault("style", "")}
            For Each pair In item.Where(Function(a) a.Key.StartsWith("data-a-"))
                node.Attributes(pair.Key.Substring(7)) = pair.Value
            Next
            result.Add(node)
        Next
        Return result
    End Function

    Public Function Node(value As String) As TreeNode
        ' Nothing when no node has the value; throws when two do.
        Return Nodes().SingleOrDefault(Function(n) n.Value = value)
    End Function

    Public Function NodeValues() As String
        ' Values in document order, e.g. "1,2,5".
        Return String.Join(",", Nodes().Select(Function(n) n.Value))
    End Function

    Private Shared Function ParseAttributes(text As String) As Dictionary(Of String, String)
        ' Reads only double-quoted attributes and HTML-decodes values; a repeated attribute name
        ' throws in ToDictionary.
        Return Regex.Matches(text, "([\w-]+)=""([^""]*)""").ToDictionary(Function(m) m.Groups(1).Value, Function(m) WebUtility.HtmlDecode(m.Groups(2).Value))
    End Function
End Class
