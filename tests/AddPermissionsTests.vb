' Each test starts from a database that holds only the security administrator "admin" and the
' privileged account 1, signs in, and drives the pages over HTTP.
Public Class AddPermissionsTests

    ''' <summary>
    ''' The text QueryPrivilegedAccountsPermissions gives a UserID '0' grant; the search results
    ''' list it first unless that grant is already held.
    ''' </summary>
    Const AllUsers As String = "* All Users and Security Groups"
    Private browser As New Browser

    ''' <summary>
    ''' xUnit builds a new instance for each test, so this reset runs before every one; RESTART
    ''' IDENTITY restarts the serial ids, making Admins AD 1, Admins Local 2, Admins Remote 3 and
    ''' the account 1. anna at site 1 and the disabled andrea let the searches show them left out.
    ''' </summary>
    Public Sub New()
        Query("TRUNCATE SiteLocations, UserAccounts, SecurityGroups, SecurityAdminRoles, PrivilegedAccounts, PrivilegedAccountPermissions, Auditing RESTART IDENTITY;
            INSERT INTO UserAccounts VALUES ('admin', 'Security', 'Administrator', 0, true, ''), ('ann', 'Ann', 'Smith', 0, true, ''), ('andy', 'Andy', 'Jones', 0, true, ''),
                ('anna', 'Anna', 'Remote', 1, true, ''), ('andrea', 'Andrea', 'Gone', 0, false, ''), ('bob', 'Bob', 'Brown', 0, true, '');
            INSERT INTO SecurityGroups (SecurityGroupName, ADSecurityGroup, SiteID) VALUES ('Admins AD', true, 0), ('Admins Local', false, 0), ('Admins Remote', false, 1);
            INSERT INTO SecurityAdminRoles VALUES ('admin', 'PS Privileged Account Credentials');
            INSERT INTO PrivilegedAccounts (Description) VALUES ('Domain Administrator')")
    End Sub

    ''' <summary>
    ''' Posting the User ID back to the sign-in URL keeps its ReturnUrl, so sign-in returns to the
    ''' permissions page, which stores account 1 in the session.
    ''' </summary>
    Private Sub SignIn(strUserID As String)
        browser.Open("/permissions.aspx?PrivilegedAccountID=1")
        browser.Open(browser.Url, "UserID=" & strUserID)
    End Sub

    ''' <summary>
    ''' admin holds the one role row the constructor inserts; bob, without it, is turned away in the
    ''' first test.
    ''' </summary>
    Private Sub OpenPage()
        SignIn("admin")
        browser.Open("/addpermissions.aspx")
    End Sub

    ''' <summary>
    ''' Switching the radio button is a postback that empties the results, so it is clicked only
    ''' when the kind changes.
    ''' </summary>
    Private Sub Search(strText As String, Optional strFor As String = "User")
        If browser.Form("SearchForRadioButton") <> strFor Then
            browser.Form("SearchForRadioButton") = strFor
            browser.Click("SearchForRadioButton")
        End If
        browser.Form("SearchTextBox") = strText
        browser.Click("SearchButton")
    End Sub

    Private Sub Grant(ParamArray arrTexts() As String)
        browser.SelectItems("SearchResultsListBox", arrTexts)
        browser.Click("GrantButton")
    End Sub

    Private Sub ChooseExpiry(strKind As String)
        browser.Form("TimeBasedRadioList") = strKind
        browser.Click("TimeBasedRadioList")
    End Sub

    <Fact>
    Public Sub OpeningThePage_SendsToSignIn_TurnsAwayNonAdministrators_ListsSites()
        Query("INSERT INTO SiteLocations (SiteLocation) VALUES ('Zurich'), ('Berlin')")
        browser.Open("/addpermissions.aspx")
        ' The redirect holds UrlEncode's lower-case escape: '/addpermissions.aspx' becomes
        ' '%2faddpermissions.aspx'.
        Assert.Equal("/signin.axd?ReturnUrl=%2faddpermissions.aspx", browser.Url)
        browser.Open(browser.Url, "UserID=admin")
        Assert.Equal("/addpermissions.aspx", browser.Url)
        ' Internal is no SiteLocations row, so the page puts it ahead of the rows, which come
        ' sorted by name: Berlin before Zurich.
        Assert.Equal({"Internal", "Berlin", "Zurich"}, browser.Items("Sites"))
        Assert.Contains("disabled=", browser.Tag("Sites"))

        ' A fresh Browser, so bob signs in on a session of that user's own.
        browser = New Browser
        SignIn("bob")
        browser.Open("/addpermissions.aspx")
        Assert.Equal("/error/nonsecurityadmin.aspx", browser.Url)
    End Sub

    <Fact>
    Public Sub SearchingUsers_ListsEnabledInternalUsers()
        OpenPage()
        ' Matching ignores case: 'AN' finds Ann Smith and Andy Jones, while anna is at another
        ' site and andrea is disabled; FirstName order puts Andy before Ann because 'd' sorts
        ' before 'n'.
        Search("AN")
        Assert.Equal({AllUsers, "Andy Jones", "Ann Smith"}, browser.Items("SearchResultsListBox"))

        Search("nobody")
        Assert.Equal({AllUsers}, browser.Items("SearchResultsListBox"))
        Assert.Contains("Status: No user details found", browser.Html)
    End Sub

    <Fact>
    Public Sub SearchingSecurityGroups_TellsADFromLocalGroups()
        OpenPage()
        ' Admins Remote, at site 1, is left out.
        Search("admins", "SecurityGroup")
        Assert.Equal({AllUsers, "Admins AD", "Admins Local"}, browser.Items("SearchResultsListBox"))
        Assert.Matches("title=""Active Directory Security Group"">\s*Admins AD", browser.Html)
        Assert.Matches("title=""Local Security Group"">\s*Admins Local", browser.Html)

        Search("nobody", "SecurityGroup")
        Assert.Contains("Status: No Security Group found", browser.Html)
    End Sub

    <Fact>
    Public Sub SwitchingBetweenUsersAndGroups_ClearsResults_EnablesViewDetailsForGroups()
        OpenPage()
        Search("*")
        browser.Form("SearchForRadioButton") = "SecurityGroup"
        browser.Click("SearchForRadioButton")
        ' Switching to groups drops the user results of the '*' search, leaving only the all-users
        ' entry.
        Assert.Equal({AllUsers}, browser.Items("SearchResultsListBox"))
        ' aspNetDisabled is the class ASP.NET puts on disabled controls, so its absence means the
        ' button is enabled.
        Assert.DoesNotContain("aspNetDisabled", browser.Tag("ViewDetailsButton"))
        Assert.Contains("black-view-members-16.png", browser.Tag("ViewDetailsButton"))

        browser.Form("SearchForRadioButton") = "User"
        browser.Click("SearchForRadioButton")
        Assert.Contains("aspNetDisabled", browser.Tag("ViewDetailsButton"))
        Assert.Contains("grey-view-members-16.png", browser.Tag("ViewDetailsButton"))
    End Sub

    <Fact>
    Public Sub Granting_MovesSelectedResultsSorted_AllUsersStandsAlone()
        OpenPage()
        Search("*")
        ' Granted in two steps and out of order, yet the permissions list comes back sorted by
        ' text.
        Grant("Bob Brown")
        Grant("Ann Smith", "Andy Jones")
        Assert.Equal({"Andy Jones", "Ann Smith", "Bob Brown"}, browser.Items("PermissionsListBox"))
        Assert.Equal({AllUsers, "Security Administrator"}, browser.Items("SearchResultsListBox"))

        Grant(AllUsers)
        ' Granting all users replaces the three single grants in the permissions list.
        Assert.Equal({AllUsers}, browser.Items("PermissionsListBox"))
    End Sub

    <Fact>
    Public Sub Revoking_MovesTheSelectedPermissionBack()
        OpenPage()
        Search("an")
        Grant("Ann Smith", "Andy Jones")
        browser.SelectItems("PermissionsListBox", "Ann Smith")
        browser.Click("RevokeButton")
        Assert.Equal({"Andy Jones"}, browser.Items("PermissionsListBox"))
        ' Ann Smith goes back to the results, after the all-users entry.
        Assert.Equal({AllUsers, "Ann Smith"}, browser.Items("SearchResultsListBox"))
    End Sub

    <Fact>
    Public Sub ChoosingTheExpiryKind_EnablesItsBoxesAndResetsTheOthers()
        OpenPage()
        ChooseExpiry("Expires_In")
        Assert.DoesNotContain("disabled=", browser.Tag("TBA_Expires_In_Days"))
        Assert.Contains("disabled=", browser.Tag("TBA_Expires_At_Date"))

        browser.Form("TBA_Expires_In_Days") = "3"
        ChooseExpiry("Expires_At")
        Assert.Contains("disabled=", browser.Tag("TBA_Expires_In_Days"))
        Assert.Equal("0", browser.Attribute(browser.Tag("TBA_Expires_In_Days"), "value"))
        Assert.DoesNotContain("disabled=", browser.Tag("TBA_Expires_At_Time"))

        browser.Form("TBA_Expires_At_Date") = "31/12/2030"
        ChooseExpiry("Expires_Never")
        Assert.Contains("disabled=", browser.Tag("TBA_Expires_At_Date"))
        Assert.DoesNotContain("value=", browser.Tag("TBA_Expires_At_Date"))
    End Sub

    <Fact>
    Public Sub Saving_AddsNewPermissionsThatNeverExpire_SkipsThoseHeld_ShowsThemOnPermissionsPage()
        Query("INSERT INTO PrivilegedAccountPermissions (PrivilegedAccountID, SecurityGroupID, UserID, ModifiedBy) VALUES (1, 1, '', 'admin')")
        ' Signing in straight from the add page relies on the sign-in handler starting the session
        ' on the first account, which is 1 here.
        browser.Open("/addpermissions.aspx")
        browser.Open(browser.Url, "UserID=admin")
        ' The held group grant, SecurityGroupID 1 with UserID '', shows as Admins AD before any
        ' search.
        Assert.Equal({"Admins AD"}, browser.Items("PermissionsListBox"))
        Search("ann")
        Grant("Ann Smith")
        browser.Click("SaveButton")

        Assert.Equal("/permissions.aspx", browser.Url)
        Assert.Matches("Admins AD</td><td>Never</td>[\s\S]*Ann Smith</td><td>Never</td>", browser.Html)
        ' Ann's row is PermissionID 2 because the held grant took 1; a user grant stores
        ' SecurityGroupID 0 and a null expiry.
        Dim dt As DataTable = Query("SELECT SecurityGroupID, UserID, ExpiryDateTime FROM PrivilegedAccountPermissions WHERE PermissionID = 2")
        Assert.Equal({0, "ann", DBNull.Value}, dt.Rows(0).ItemArray)
        ' Two rows in all: the held Admins AD grant was not written again.
        Assert.Equal(2, Query("SELECT * FROM PrivilegedAccountPermissions").Rows.Count)
        ' The held grant was inserted directly with no audit row, so the one row here is Ann's.
        Assert.Equal("admin gave Ann Smith access to the privileged account 'Domain Administrator' with no expiry.", Query("SELECT Description FROM Auditing").Rows(0)(0))
    End Sub

    <Fact>
    Public Sub Saving_ExpiresInDaysHoursAndMinutes()
        OpenPage()
        Search("admins", "SecurityGroup")
        Grant("Admins Local")
        ChooseExpiry("Expires_In")
        browser.Form("TBA_Expires_In_Days") = "1"
        browser.Form("TBA_Expires_In_Hours") = "2"
        browser.Form("TBA_Expires_In_Minutes") = "30"
        browser.Click("SaveButton")

        Dim dr As DataRow = Query("SELECT SecurityGroupID, UserID, ExpiryDateTime FROM PrivilegedAccountPermissions").Rows(0)
        ' A group grant stores the group's id, 2 for Admins Local, and an empty UserID.
        Assert.Equal({2, ""}, {dr(0), dr(1)})
        ' 1 day, 2 hours and 30 minutes is 1440 + 120 + 30 = 1590 minutes; the range allows a
        ' minute either way for the time the test takes.
        Assert.InRange(CDate(dr(2)), Date.Now.AddMinutes(1589), Date.Now.AddMinutes(1591))
        Assert.StartsWith("admin gave Admins Local access to the privileged account 'Domain Administrator' until ", Query("SELECT Description FROM Auditing").Rows(0)(0))
    End Sub

    <Fact>
    Public Sub Saving_ExpiresAtADateAndTime()
        OpenPage()
        Search("*")
        Grant(AllUsers)
        ChooseExpiry("Expires_At")
        ' Typed day first while admin's UserCultureInfo is empty; the last test sets en-US and
        ' types month first.
        browser.Form("TBA_Expires_At_Date") = "31/12/2030"
        browser.Form("TBA_Expires_At_Time") = "14:30"
        browser.Click("SaveButton")

        ' The all-users grant is stored as SecurityGroupID 0 with UserID '0'; the VB date literal
        ' is always month first.
        Assert.Equal({0, "0", #12/31/2030 2:30:00 PM#}, Query("SELECT SecurityGroupID, UserID, ExpiryDateTime FROM PrivilegedAccountPermissions").Rows(0).ItemArray)
        Assert.Contains("All Users and Security Groups", Query("SELECT Description FROM Auditing").Rows(0)(0))
    End Sub

    <Fact>
    Public Sub Cancelling_LeavesWithoutSaving()
        OpenPage()
        Search("ann")
        Grant("Ann Smith")
        browser.Click("CancelButton")
        Assert.Equal("/permissions.aspx", browser.Url)
        Assert.Equal(0, Query("SELECT * FROM PrivilegedAccountPermissions").Rows.Count)
    End Sub

    <Fact>
    Public Sub AllUsersPermissionAlreadyHeld_IsNotOfferedAgain()
        ' A held all-users grant removes that entry from both user and group results.
        Query("INSERT INTO PrivilegedAccountPermissions (PrivilegedAccountID, SecurityGroupID, UserID, ModifiedBy) VALUES (1, 0, '0', 'admin')")
        OpenPage()
        Search("ann")
        Assert.Equal({"Ann Smith"}, browser.Items("SearchResultsListBox"))
        Search("admins", "SecurityGroup")
        Assert.Equal({"Admins AD", "Admins Local"}, browser.Items("SearchResultsListBox"))
    End Sub

    <Fact>
    Public Sub AUsersOwnCulture_ReadsTheExpiryDate()
        Query("UPDATE UserAccounts SET UserCultureInfo = 'en-US' WHERE UserID = 'admin'")
        OpenPage()
        Search("ann")
        Grant("Ann Smith")
        ChooseExpiry("Expires_At")
        ' With en-US the same moment is typed month first and in 12-hour time, and is stored as in
        ' the day-first test.
        browser.Form("TBA_Expires_At_Date") = "12/31/2030"
        browser.Form("TBA_Expires_At_Time") = "2:30 PM"
        browser.Click("SaveButton")

        Assert.Equal(#12/31/2030 2:30:00 PM#, Query("SELECT ExpiryDateTime FROM PrivilegedAccountPermissions").Rows(0)(0))
    End Sub

End Class
