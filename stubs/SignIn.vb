' Stand-in for the program's sign-in service and login page, which are not part of this code: a
' known, enabled User ID is all it asks for. It fills the session that the pages read and, as the
' program's account list would before the add page opens, a new session starts on the first
' privileged account.
Imports Passwordstate

Public Class SignInHandler
    Implements IHttpHandler, IRequiresSessionState

    Public ReadOnly Property IsReusable As Boolean Implements IHttpHandler.IsReusable
        Get
            Return True
        End Get
    End Property

    Public Sub ProcessRequest(context As HttpContext) Implements IHttpHandler.ProcessRequest

        Dim strMessage As String = ""

        If context.Request.HttpMethod = "POST" Then

            Dim dt As DataTable = User.SearchForUsers(context.Request.Form("UserID"), True, True)

            If dt.Rows.Count > 0 Then
                context.Session("UserID") = dt.Rows(0)("UserID").ToString
                context.Session("PrivUserName") = HttpUtility.UrlEncode(dt.Rows(0)("UserID").ToString)
                context.Session("UserCultureInfo") = dt.Rows(0)("UserCultureInfo").ToString
                context.Session("CultureInfo") = ConfigurationManager.AppSettings("CultureInfo")
                context.Session("PassiveNode") = CBool(ConfigurationManager.AppSettings("PassiveNode"))

                Dim dtAccount As DataTable = Database.Execute("SELECT PrivilegedAccountID, Description FROM PrivilegedAccounts ORDER BY PrivilegedAccountID LIMIT 1")
                If dtAccount.Rows.Count > 0 Then
                    context.Session("PrivilegedAccountID") = dtAccount.Rows(0)("PrivilegedAccountID")
                    context.Session("CredentialDescription") = dtAccount.Rows(0)("Description").ToString
                End If

                context.Response.Redirect(context.Request.QueryString("ReturnUrl"))
            End If

            strMessage = "<p>Unknown or disabled User ID.</p>"

        End If

        context.Response.Write("<!DOCTYPE html><html><head><title>Sign In</title></head><body>" & strMessage &
            "<form method=""post""><label>User ID <input type=""text"" name=""UserID"" /></label> <input type=""submit"" value=""Sign In"" /></form></body></html>")

    End Sub

End Class
