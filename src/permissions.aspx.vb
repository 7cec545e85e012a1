Imports Passwordstate

Partial Class admin_privilegedaccounts_permissions
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Without a signed-in user this redirects to sign-in with the current path and query as
        ' ReturnUrl, and the default Redirect ends the response, so nothing below runs.
        Common.QuerySessionStatus(Page.Request.Url.PathAndQuery)
        litHead.Text = Environment.NewLine & Common.ReturnCSSStyling()

        ' The account comes from the query string, or else stays the one the session already holds.
        If Request.QueryString("PrivilegedAccountID") <> "" Then
            Session("PrivilegedAccountID") = CInt(Request.QueryString("PrivilegedAccountID"))
        End If

        ' With neither a query value nor a stored one, the empty session entry converts to 0 here.
        Dim dt As DataTable = PrivilegedAccount.QueryPrivilegedAccount(Session("PrivilegedAccountID"))

        If dt.Rows.Count = 0 Then
            DescriptionLabel.Text = "Privileged account not found"
            AddPermissionsLink.Visible = False
        Else
            Session("CredentialDescription") = dt.Rows(0)("Description").ToString
            ' Encoded because the description is free text written into the page as HTML.
            DescriptionLabel.Text = Server.HtmlEncode(Session("CredentialDescription"))
            PermissionsGrid.DataSource = PrivilegedAccount.QueryPrivilegedAccountsPermissions(Session("PrivilegedAccountID"))
            PermissionsGrid.DataBind()
        End If

        dt.Dispose()

    End Sub

End Class
