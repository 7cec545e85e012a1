Namespace Passwordstate

    Public Class Common

        ' A session without a signed-in user is new or has expired: it is sent to sign in first.
        Shared Sub QuerySessionStatus(strPath As String)

            Dim context As HttpContext = HttpContext.Current

            If CStr(context.Session("UserID")) = "" Then
                context.Response.Redirect(ConfigurationManager.AppSettings("SignInUrl") & "?ReturnUrl=" & HttpUtility.UrlEncode(strPath))
            End If

        End Sub

        Shared Function ReturnCSSStyling() As String
            Return "<link href=""" & VirtualPathUtility.ToAbsolute("~/styles.css") & """ rel=""stylesheet"" type=""text/css"" />"
        End Function

        Shared Function GetCurrentDateTime() As Date
            Return Date.Now
        End Function

    End Class

End Namespace
