' Stand-in for the rest of the password manager that opens the copy/move pop-up: its sign-in and
' its passwords grid. Every query-string value goes into the session, as the real sign-in and the
' choice of a password do; then a signed-in user sees the grid frame (shell_frame), which the
' pop-up calls back with a message, and the pop-up in an iframe, whose radWindow.close hides it.
Namespace Shell

    Public Class ShellHandler
        Implements IHttpHandler, SessionState.IRequiresSessionState

        Public ReadOnly Property IsReusable As Boolean Implements IHttpHandler.IsReusable
            Get
                Return True
            End Get
        End Property

        Public Sub ProcessRequest(context As HttpContext) Implements IHttpHandler.ProcessRequest
            For Each key As String In context.Request.QueryString.AllKeys
                context.Session(key) = context.Request.QueryString(key)
            Next
            context.Response.ContentType = "text/html"
            If context.Session("UserID") Is Nothing Then
                context.Response.Write("<!DOCTYPE html><html><body><p>Not signed in. Sign in by opening " &
                    "/default.aspx?UserID=...&amp;PasswordID=... with the session values that the pop-up reads " &
                    "(see the README).</p></body></html>")
                Return
            End If
            Dim popup As String = "passwords/shared/copymove.aspx"
            If context.Request.QueryString("NavFrom") IsNot Nothing Then
                popup &= "?NavFrom=" & HttpUtility.UrlEncode(context.Request.QueryString("NavFrom"))
            End If
            context.Response.Write("<!DOCTYPE html><html><body>
<iframe name=""shell_frame"" style=""width: 100%; height: 60px; border: 0;"" srcdoc=""&lt;p id='grid'&gt;Passwords grid&lt;/p&gt;
&lt;script&gt;
function refreshPasswordsGrid(message) { document.getElementById('grid').textContent = message; }
function refreshHomePageGrids(message) { document.getElementById('grid').textContent = message; }
&lt;/script&gt;""></iframe>
<iframe id=""popup"" style=""width: 540px; height: 640px;"" src=""" & popup & """></iframe>
<script>
document.getElementById('popup').radWindow = {
    close: function (argument) { document.getElementById('popup').style.display = 'none'; }
};
</script>
</body></html>")
        End Sub
    End Class

End Namespace
