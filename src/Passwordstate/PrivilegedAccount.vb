Namespace Passwordstate

    Public Class PrivilegedAccount

        ' SecurityGroupID 0 with UserID "0" grants all users and security groups; a user comes with
        ' SecurityGroupID 0, a group with UserID "". ExpiryDateTime is read in the current culture,
        ' and "" never expires. An audit row tells who gave whom access, and until when.
        Shared Sub AddPrivilegedAccountsPermissions(PrivilegedAccountID As Integer, SecurityGroupID As Integer, UserID As String, ModifiedBy As String, CredentialDescription As String, SecurityGroupName As String, FirstName As String, Surname As String, ExpiryDateTime As String)

            Dim dtExpiry As Object = DBNull.Value
            Dim strUntil As String = "with no expiry"

            If ExpiryDateTime <> "" Then
                dtExpiry = CDate(ExpiryDateTime)
                strUntil = "until " & ExpiryDateTime
            End If

            Dim strGrantee As String = FirstName & " " & Surname

            If UserID = "0" Then
                strGrantee = "All Users and Security Groups"
            ElseIf SecurityGroupName <> "" Then
                strGrantee = SecurityGroupName
            End If

            Database.Execute("INSERT INTO PrivilegedAccountPermissions (PrivilegedAccountID, SecurityGroupID, UserID, ExpiryDateTime, ModifiedBy) VALUES (@p0, @p1, @p2, @p3, @p4); " &
                "INSERT INTO Auditing (UserID, Activity, Description) VALUES (@p4, 'Add Privileged Account Permissions', @p5)",
                PrivilegedAccountID, SecurityGroupID, UserID, dtExpiry, ModifiedBy,
                ModifiedBy & " gave " & strGrantee & " access to the privileged account '" & CredentialDescription & "' " & strUntil & ".")

        End Sub

        ' Each permission with the text and value that the page's own list items use for that grantee.
        Shared Function QueryPrivilegedAccountsPermissions(PrivilegedAccountID As Integer) As DataTable

            Return Database.Execute("SELECT CASE WHEN p.UserID = '0' THEN '* All Users and Security Groups' WHEN p.SecurityGroupID = 0 THEN u.FirstName || ' ' || u.Surname ELSE g.SecurityGroupName END AS Grantee, " &
                "CASE WHEN p.UserID = '0' THEN '0' WHEN p.SecurityGroupID = 0 THEN p.UserID ELSE g.SecurityGroupName END AS GranteeID, p.ExpiryDateTime " &
                "FROM PrivilegedAccountPermissions p LEFT JOIN UserAccounts u ON u.UserID = p.UserID LEFT JOIN SecurityGroups g ON g.SecurityGroupID = p.SecurityGroupID " &
                "WHERE p.PrivilegedAccountID = @p0 ORDER BY Grantee", PrivilegedAccountID)

        End Function

        Shared Function QueryPrivilegedAccount(PrivilegedAccountID As Integer) As DataTable

            Return Database.Execute("SELECT PrivilegedAccountID, Description FROM PrivilegedAccounts WHERE PrivilegedAccountID = @p0", PrivilegedAccountID)

        End Function

    End Class

End Namespace
