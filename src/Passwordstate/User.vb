Namespace Passwordstate

    Public Class User

        ' Users whose UserID, first name or surname holds the text, ignoring case, or whose UserID
        ' is the text when an exact match is asked for.
        Shared Function SearchForUsers(strUserID As String, blnExactMatch As Boolean, blnEnabledOnly As Boolean) As DataTable

            Return Database.Execute("SELECT UserID, FirstName, Surname, SiteID, UserCultureInfo FROM UserAccounts " &
                "WHERE (CASE WHEN @p1 THEN UserID = @p0 ELSE strpos(lower(UserID), lower(@p0)) > 0 OR strpos(lower(FirstName), lower(@p0)) > 0 OR strpos(lower(Surname), lower(@p0)) > 0 END) " &
                "AND (Enabled OR NOT @p2) ORDER BY FirstName, Surname", strUserID, blnExactMatch, blnEnabledOnly)

        End Function

    End Class

End Namespace
