Namespace Passwordstate

    Public Class SecurityAdmin

        ' True when the signed-in user holds the given security administrator role.
        Shared Function QueryIfSecurityAdminRole(strRole As String) As Boolean

            Dim dt As DataTable = Database.Execute("SELECT UserID FROM SecurityAdminRoles WHERE UserID = @p0 AND RoleName = @p1", CStr(HttpContext.Current.Session("UserID")), strRole)

            Return dt.Rows.Count > 0

        End Function

    End Class

End Namespace
