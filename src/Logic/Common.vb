Namespace Passwordstate

    Public NotInheritable Class Common

        ''' <summary>Sends a visitor who is not signed in to the sign-in page, which returns to path.</summary>
        Public Shared Sub QuerySessionStatus(path As String)
            Dim context As HttpContext = HttpContext.Current
            If context.Session("UserID") Is Nothing Then
                context.Response.Redirect("~/default.aspx?ReturnURL=" & HttpUtility.UrlEncode(path))
            End If
        End Sub

        ''' <summary>The site's own CSS rules from the system settings, as a style element.</summary>
        Public Shared Function ReturnCSSStyling() As String
            Return "<style type=""text/css"">" & DataStore.Load().Tables("SystemSettings").Rows(0)("CSSStyling").ToString() & "</style>"
        End Function
    End Class

End Namespace
