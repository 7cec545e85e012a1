Partial Public Class admin_privilegedaccounts_permissions
    Protected WithEvents litHead As Global.System.Web.UI.WebControls.Literal
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm
    Protected WithEvents DescriptionLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents PermissionsGrid As Global.System.Web.UI.WebControls.GridView
    Protected WithEvents AddPermissionsLink As Global.System.Web.UI.WebControls.HyperLink
End Class
