Namespace Passwordstate

    Public Class SiteLocation

        ' An array holding only "" asks for every site.
        Shared Function QuerySiteLocations(arrUserSiteIDs() As String) As DataTable

            Return Database.Execute("SELECT SiteID, SiteLocation FROM SiteLocations WHERE @p0 = ARRAY[''] OR SiteID::text = ANY(@p0) ORDER BY SiteLocation", CObj(arrUserSiteIDs))

        End Function

    End Class

End Namespace
