Namespace Passwordstate

    Public Class SecurityGroup

        ' Groups whose name holds the text, ignoring case, or is the text when an exact match is
        ' asked for.
        Shared Function SearchForSecurityGroups(strSecurityGroupName As String, blnExactMatch As Boolean) As DataTable

            Return Database.Execute("SELECT SecurityGroupID, SecurityGroupName, ADSecurityGroup, SiteID FROM SecurityGroups " &
                "WHERE CASE WHEN @p1 THEN SecurityGroupName = @p0 ELSE strpos(lower(SecurityGroupName), lower(@p0)) > 0 END ORDER BY SecurityGroupName", strSecurityGroupName, blnExactMatch)

        End Function

    End Class

End Namespace
