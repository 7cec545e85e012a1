' Lets a security administrator pick users or security groups and grant them permissions on the
' privileged account held in Session("PrivilegedAccountID"), with an optional expiry. A search
' fills SearchResultsListBox. Grant and Revoke move selected entries between that list and
' PermissionsListBox. Save walks PermissionsListBox and passes each entry's attributes to
' PrivilegedAccount.AddPrivilegedAccountsPermissions. The literal text "* All Users and Security
' Groups" marks the catch-all entry, and the search, grant and check methods all find it by that
' exact text.
Imports System.IO
Imports System.Data.SqlClient
Imports Passwordstate

Partial Class admin_privilegedaccounts_addpermissions
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' All setup runs only on the first request; postbacks rely on view state for the list boxes,
    ''' culture and button state.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        If Not Page.IsPostBack Then

            ' The session check runs before the role check and any data loading.
            Common.QuerySessionStatus(Page.Request.Url.AbsolutePath)
            litHead.Text = Environment.NewLine & Common.ReturnCSSStyling()


            ' Passing True to Redirect ends the response, so a user without this admin role never
            ' reaches the data loading below.
            If Not SecurityAdmin.QueryIfSecurityAdminRole("PS Privileged Account Credentials") Then
                Response.Redirect("/error/nonsecurityadmin.aspx", True)
            End If


            ' The sites list is filled but disabled, so it only shows values and cannot be
            ' changed.
            QuerySites()
            Sites.Enabled = False


            ' The user's own culture wins over the general one. Session("UserCultureInfo") must
            ' exist, even if empty, because ToString is called on it before the comparison.
            If Session("UserCultureInfo").ToString() <> "" Then
                Dim culture As New Globalization.CultureInfo(Session("UserCultureInfo").ToString())

                TBA_Expires_At_Date.Culture = culture
                TBA_Expires_At_Time.Culture = culture
            Else
                Dim culture As New Globalization.CultureInfo(Session("CultureInfo").ToString())

                TBA_Expires_At_Date.Culture = culture
                TBA_Expires_At_Time.Culture = culture
            End If


            ' On a passive node, saving is blocked by disabling the button and also removing its
            ' client-side click script.
            If Session("PassiveNode") = True Then
                SaveButton.Enabled = False
                SaveButton.OnClientClick = Nothing
                SaveButton.CssClass = "stLink2_Disabled"
            End If


        End If

    End Sub

    Sub QuerySites()

        ' A one-element array holding an empty string is passed as the site filter.
        Dim arrUserSiteIDs(0) As String
        arrUserSiteIDs(0) = ""

        Dim dt As DataTable = SiteLocation.QuerySiteLocations(arrUserSiteIDs)

        Dim intCount As Int32 = 0

        ' Inserting at a rising index keeps the rows in query order, the same as appending them.
        For Each dr As DataRow In dt.Rows

            Dim comboItem As New Telerik.Web.UI.RadComboBoxItem
            comboItem.Text = dr("SiteLocation").ToString
            comboItem.Value = dr("SiteID")

            Sites.Items.Insert(intCount, comboItem)

            intCount += 1
        Next

        dt.Dispose()


        ' Finally, add a Internal Combo Item
        Dim internalComboItem As New Telerik.Web.UI.RadComboBoxItem
        internalComboItem.Text = "Internal"
        internalComboItem.Value = "0"
        ' "Internal" is inserted at index 0 after the loop, so it always sits first. Its value "0"
        ' is the same SiteID that the user and group searches keep.
        Sites.Items.Insert(0, internalComboItem)

        Sites.DataBind()

    End Sub

    ''' <summary>
    ''' Clears the old results first. Any selection other than "User" runs the security group
    ''' search.
    ''' </summary>
    Protected Sub SearchButton_Click(sender As Object, e As ImageClickEventArgs) Handles SearchButton.Click

        SearchResultsListBox.Items.Clear()

        If SearchForRadioButton.SelectedValue = "User" Then

            ' Query for User Accounts
            QueryUserAccounts("SearchResultsListBox")

        Else

            QuerySecurityGroups()

        End If

    End Sub

    ''' <summary>
    ''' Blank search text adds nothing and sets no status. A single "*" becomes an empty search
    ''' string, so it matches without a name filter.
    ''' </summary>
    Sub QueryUserAccounts(strSearchResultsListBox As String)

        Dim strDisplayName As String = ""
        Dim strUserID As String = ""

        Dim dt As New DataTable
        Dim blnFoundRecord As Boolean = False

        If SearchTextBox.Text <> "" Then


            ' The catch-all entry is offered only while PermissionsListBox lacks it. It gets just
            ' the two ID attributes, which is all Save reads for it.
            If Not AllUsersHavePermissions() Then

                Dim allAccounts As New Telerik.Web.UI.RadListBoxItem("* All Users and Security Groups", "0")
                allAccounts.ImageUrl = "~/images/allusers_12x12.png"
                allAccounts.ToolTip = "All Users and Security Groups"
                allAccounts.Attributes.Add("UserID", "0")
                allAccounts.Attributes.Add("SecurityGroupID", "0")
                SearchResultsListBox.Items.Add(allAccounts)

            End If


            If SearchTextBox.Text = "*" Then
                strUserID = ""
            Else
                strUserID = SearchTextBox.Text
            End If

            '///////////////////////////////////////////////////////////////////////////////////////////////////
            dt = Passwordstate.User.SearchForUsers(strUserID, False, True)

            If dt.Rows.Count = 0 Then
            Else
                For Each dr As DataRow In dt.Rows

                    ' Only rows whose SiteID is "0" are listed. blnFoundRecord is set only for
                    ' those rows, so the "not found" status also appears when rows came back but
                    ' none matched the site.
                    If dr("SiteID") = "0" Then

                        blnFoundRecord = True

                        ' The item's Value is the UserID, and Save compares that Value against
                        ' Hidden_PermissionsListBox.
                        Dim li As New Telerik.Web.UI.RadListBoxItem(dr("FirstName").ToString & " " & dr("Surname").ToString, dr("UserID").ToString)
                        li.ImageUrl = "~/images/useraccount_12x12.png"
                        li.ToolTip = dr("FirstName").ToString & " " & dr("Surname").ToString & " (" & dr("UserID").ToString & ")"
                        li.Attributes.Add("UserID", dr("UserID").ToString)
                        ' SecurityGroupID "0" and an empty group name make Save treat this entry
                        ' as a user rather than a group.
                        li.Attributes.Add("SecurityGroupID", "0")
                        li.Attributes.Add("SecurityGroupName", "")
                        li.Attributes.Add("FirstName", dr("FirstName").ToString)
                        li.Attributes.Add("Surname", dr("Surname").ToString)
                        SearchResultsListBox.Items.Add(li)

                    End If

                Next

            End If

            dt.Dispose()
            '///////////////////////////////////////////////////////////////////////////////////////////////////

            If Not blnFoundRecord Then
                StatusLabel.Text = "Status: No user details found"
            End If

        End If

    End Sub

    ''' <summary>
    ''' Same flow as QueryUserAccounts but for security groups: blank text does nothing, "*"
    ''' searches without a name, and only SiteID "0" rows are kept.
    ''' </summary>
    Sub QuerySecurityGroups()

        Dim strSiteID As String = ""
        Dim strSecurityGroupName As String = ""

        Dim dtSecurityGroupDetails As New DataTable
        Dim liSecurityGroup As Telerik.Web.UI.RadListBoxItem
        Dim blnFoundRecord As Boolean = False

        If SearchTextBox.Text <> "" Then

            If SearchTextBox.Text = "*" Then
                strSecurityGroupName = ""
            Else
                strSecurityGroupName = SearchTextBox.Text
            End If

            ' The catch-all item is always built, but added only when not already granted. The
            ' variable is then reused for each group row.
            liSecurityGroup = New Telerik.Web.UI.RadListBoxItem("* All Users and Security Groups", "0")

            If Not AllUsersHavePermissions() Then
                liSecurityGroup.ImageUrl = "~/images/allusers_12x12.png"
                liSecurityGroup.ToolTip = "All Users and Security Groups"
                liSecurityGroup.Attributes.Add("UserID", "0")
                liSecurityGroup.Attributes.Add("SecurityGroupID", "0")
                liSecurityGroup.Attributes.Add("SecurityGroupName", "")
                liSecurityGroup.Attributes.Add("FirstName", "")
                liSecurityGroup.Attributes.Add("Surname", "")
                SearchResultsListBox.Items.Add(liSecurityGroup)
            End If

            '///////////////////////////////////////////////////////////////////////////////////////////////////
            dtSecurityGroupDetails = SecurityGroup.SearchForSecurityGroups(strSecurityGroupName, False)

            If dtSecurityGroupDetails.Rows.Count = 0 Then
            Else
                For Each dr As DataRow In dtSecurityGroupDetails.Rows

                    If dr("SiteID") = "0" Then
                        blnFoundRecord = True

                        liSecurityGroup = New Telerik.Web.UI.RadListBoxItem(dr("SecurityGroupName").ToString)


                        ' The flag is compared through its string form "True". The two branches
                        ' differ only in image, tooltip and MemberType.
                        If dr("ADSecurityGroup").ToString() = "True" Then
                            liSecurityGroup.ImageUrl = "~/images/securitygroups_12x12.png"
                            liSecurityGroup.ToolTip = "Active Directory Security Group"
                            liSecurityGroup.Attributes.Add("UserID", "")
                            liSecurityGroup.Attributes.Add("SecurityGroupID", dr("SecurityGroupID"))
                            liSecurityGroup.Attributes.Add("MemberType", "Active Directory Security Group")
                            liSecurityGroup.Attributes.Add("SecurityGroupName", dr("SecurityGroupName").ToString)
                            liSecurityGroup.Attributes.Add("FirstName", "")
                            liSecurityGroup.Attributes.Add("Surname", "")
                        Else
                            liSecurityGroup.ImageUrl = "~/images/securitygroupslocal_12x12.png"
                            liSecurityGroup.ToolTip = "Local Security Group"
                            liSecurityGroup.Attributes.Add("UserID", "")
                            liSecurityGroup.Attributes.Add("SecurityGroupID", dr("SecurityGroupID"))
                            liSecurityGroup.Attributes.Add("MemberType", "Local Security Group")
                            liSecurityGroup.Attributes.Add("SecurityGroupName", dr("SecurityGroupName").ToString)
                            liSecurityGroup.Attributes.Add("FirstName", "")
                            liSecurityGroup.Attributes.Add("Surname", "")
                        End If

                        SearchResultsListBox.Items.Add(liSecurityGroup)
                    End If

                Next

            End If

            dtSecurityGroupDetails.Dispose()
            '///////////////////////////////////////////////////////////////////////////////////////////////////

            If Not blnFoundRecord Then
                StatusLabel.Text = "Status: No Security Group found"
            End If

        End If

    End Sub

    ''' <summary>
    ''' Changing the search type clears results and offers the catch-all entry again if it isn't
    ''' granted. View Details is enabled only for groups.
    ''' </summary>
    Protected Sub SearchForRadioButton_SelectedIndexChanged(sender As Object, e As EventArgs) Handles SearchForRadioButton.SelectedIndexChanged

        SearchResultsListBox.Items.Clear()

        If SearchForRadioButton.SelectedValue = "User" Then
            ViewDetailsButton.Enabled = False
            ViewDetailsButton.ImageUrl = "~/images/grey-view-members-16.png"
        Else
            ViewDetailsButton.Enabled = True
            ViewDetailsButton.ImageUrl = "~/images/black-view-members-16.png"
        End If


        If Not AllUsersHavePermissions() Then

            Dim allAccounts As New Telerik.Web.UI.RadListBoxItem("* All Users and Security Groups", "0")
            allAccounts.ImageUrl = "~/images/allusers_12x12.png"
            allAccounts.ToolTip = "All Users and Security Groups"
            allAccounts.Attributes.Add("UserID", "0")
            allAccounts.Attributes.Add("SecurityGroupID", "0")
            allAccounts.Attributes.Add("SecurityGroupName", "")
            allAccounts.Attributes.Add("FirstName", "")
            allAccounts.Attributes.Add("Surname", "")
            SearchResultsListBox.Items.Add(allAccounts)

        End If


    End Sub

    Protected Sub GrantButton_Click(sender As Object, e As EventArgs) Handles GrantButton.Click

        ' Walks from the end of the list and copies into PermissionsListBox for each selected
        ' index.
        For i As Integer = SearchResultsListBox.Items.Count - 1 To 0 Step -1

            If SearchResultsListBox.Items.Item(i).Selected Then

                ' Granting the catch-all entry first clears PermissionsListBox, so it stands alone
                ' there.
                If SearchResultsListBox.SelectedItem.Text = "* All Users and Security Groups" Then
                    PermissionsListBox.Items.Clear()
                    PermissionsListBox.Items.Add(SearchResultsListBox.SelectedItem)
                Else
                    PermissionsListBox.Items.Add(SearchResultsListBox.SelectedItem)
                End If

            End If

        Next

        ' Sorts the granted list and clears its selection so the next action starts with nothing
        ' selected.
        PermissionsListBox.SortItems()
        PermissionsListBox.ClearSelection()

    End Sub

    ''' <summary>
    ''' Sends selected permission entries back to the search results, then sorts and clears that
    ''' list's selection.
    ''' </summary>
    Protected Sub RevokeButton_Click(sender As Object, e As EventArgs) Handles RevokeButton.Click

        For i As Integer = PermissionsListBox.Items.Count - 1 To 0 Step -1

            If PermissionsListBox.Items.Item(i).Selected Then
                SearchResultsListBox.Items.Add(PermissionsListBox.SelectedItem)
            End If

        Next

        SearchResultsListBox.SortItems()
        SearchResultsListBox.ClearSelection()

    End Sub

    ''' <summary>
    ''' Detection is by display text, not value. Changing the marker text in any one place would
    ''' break this check and the grant and search logic that depends on it.
    ''' </summary>
    Function AllUsersHavePermissions() As Boolean
        Dim blnAllUsersHavePermissions As Boolean = False

        ' Scans every item with no early exit. The result is True if any item matches.
        For i As Integer = PermissionsListBox.Items.Count - 1 To 0 Step -1

            If PermissionsListBox.Items.Item(i).Text = "* All Users and Security Groups" Then
                blnAllUsersHavePermissions = True
            End If

        Next

        Return blnAllUsersHavePermissions
    End Function

    Protected Sub CancelButton_Click(sender As Object, e As EventArgs) Handles CancelButton.Click
        ' Leaves without saving. The list box changes exist only in this page's view state, so
        ' they are dropped.
        Response.Redirect("permissions.aspx")
    End Sub

    Protected Sub SaveButton_Click(sender As Object, e As EventArgs) Handles SaveButton.Click

        Dim strTimeExpiryValue As String = TimeBasedRadioList.SelectedValue
        Dim strTimeExpiryDateTime As String = ""

        ' Builds the expiry from the chosen mode. Any other mode, such as Expires_Never, leaves an
        ' empty string, which is passed on as-is.
        Select Case strTimeExpiryValue

            Case "Expires_In"
                ' Adds days, then hours, then minutes to the current time, then stores the result
                ' as a string. For example, 10:00 plus 1 day, 2 hours and 30 minutes gives 12:30
                ' the next day. CInt needs each box to hold an integer.
                strTimeExpiryDateTime = DateAdd("d", CInt(TBA_Expires_In_Days.Text), Common.GetCurrentDateTime)
                strTimeExpiryDateTime = DateAdd("h", CInt(TBA_Expires_In_Hours.Text), strTimeExpiryDateTime)
                strTimeExpiryDateTime = DateAdd("n", CInt(TBA_Expires_In_Minutes.Text), strTimeExpiryDateTime)
            Case "Expires_At"
                ' Joins the date picker's date with the time picker's hour and minute and sets
                ' seconds to zero. For example, hour 14 and minute 5 give "14:5:00", which CDate
                ' parses.
                strTimeExpiryDateTime = CDate(CStr(TBA_Expires_At_Date.SelectedDate) & " " & Hour(TBA_Expires_At_Time.SelectedDate) & ":" & Minute(TBA_Expires_At_Time.SelectedDate) & ":00")
            Case Else


        End Select

        ' The acting user's name comes URL-decoded from the session and is passed as the modifier.
        Dim strModifiedBy As String = Server.UrlDecode(Session("PrivUserName"))

        Dim strCredentialDescription As String = Session("CredentialDescription")

        For i As Integer = PermissionsListBox.Items.Count - 1 To 0 Step -1

            ' Entries whose Value already appears in Hidden_PermissionsListBox are skipped, so
            ' they are not added again.
            If Not ListBoxContains(Hidden_PermissionsListBox, PermissionsListBox.Items(i).Value) Then

                ' Both IDs being "0" identifies the catch-all entry. It is saved with empty group
                ' and person names because its item may not carry those attributes.
                If PermissionsListBox.Items(i).Attributes("SecurityGroupID").ToString = "0" And PermissionsListBox.Items(i).Attributes("UserID").ToString = "0" Then

                    PrivilegedAccount.AddPrivilegedAccountsPermissions(Session("PrivilegedAccountID"), PermissionsListBox.Items(i).Attributes("SecurityGroupID").ToString, PermissionsListBox.Items(i).Attributes("UserID").ToString, strModifiedBy, strCredentialDescription, "", "", "", strTimeExpiryDateTime)

                Else

                    ' Every other entry passes its stored group name, first name and surname along
                    ' with both IDs and the shared expiry string.
                    PrivilegedAccount.AddPrivilegedAccountsPermissions(Session("PrivilegedAccountID"), PermissionsListBox.Items(i).Attributes("SecurityGroupID").ToString, PermissionsListBox.Items(i).Attributes("UserID").ToString, strModifiedBy, strCredentialDescription, PermissionsListBox.Items(i).Attributes("SecurityGroupName").ToString, PermissionsListBox.Items(i).Attributes("FirstName").ToString, PermissionsListBox.Items(i).Attributes("Surname").ToString, strTimeExpiryDateTime)

                End If

            End If

        Next

        ' Returns to the permissions list after every entry has been sent.
        Response.Redirect("permissions.aspx")

    End Sub

    ''' <summary>
    ''' Linear scan over all items that compares each Value with the given string. It returns False
    ''' for an empty list.
    ''' </summary>
    Protected Function ListBoxContains(ByVal myRadListBox As Telerik.Web.UI.RadListBox, ByVal strValue As String) As Boolean

        Dim blnContains As Boolean = False
        Dim counter As Integer = 0

        For counter = 0 To myRadListBox.Items.Count - 1

            If myRadListBox.Items(counter).Value = strValue Then
                blnContains = True
            End If

        Next

        Return blnContains

    End Function

    ''' <summary>
    ''' Enables only the inputs of the chosen expiry mode and resets the others, so Save never reads
    ''' leftover values from another mode.
    ''' </summary>
    Protected Sub TimeBasedRadioList_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TimeBasedRadioList.SelectedIndexChanged

        Dim TimeRadioListValue As String = TimeBasedRadioList.SelectedValue

        Select Case TimeRadioListValue

            Case "Expires_Never"
                TBA_Expires_In_Days.Enabled = False
                TBA_Expires_In_Hours.Enabled = False
                TBA_Expires_In_Minutes.Enabled = False
                TBA_Expires_At_Date.Enabled = False
                TBA_Expires_At_Time.Enabled = False
                ' Writing 0 into the hidden duration boxes keeps them valid integers for CInt in
                ' Save.
                TBA_Expires_In_Days.Text = 0
                TBA_Expires_In_Hours.Text = 0
                TBA_Expires_In_Minutes.Text = 0
                TBA_Expires_At_Date.Clear()
                TBA_Expires_At_Time.Clear()

            Case "Expires_In"
                TBA_Expires_In_Days.Enabled = True
                TBA_Expires_In_Hours.Enabled = True
                TBA_Expires_In_Minutes.Enabled = True
                TBA_Expires_At_Date.Enabled = False
                TBA_Expires_At_Time.Enabled = False
                ' The duration boxes keep their typed values here, while the fixed date and time
                ' are cleared.
                TBA_Expires_At_Date.Clear()
                TBA_Expires_At_Time.Clear()

            Case "Expires_At"
                TBA_Expires_In_Days.Enabled = False
                TBA_Expires_In_Hours.Enabled = False
                TBA_Expires_In_Minutes.Enabled = False
                TBA_Expires_At_Date.Enabled = True
                TBA_Expires_At_Time.Enabled = True
                ' The duration boxes are zeroed so their old values are not kept once a fixed date
                ' is chosen.
                TBA_Expires_In_Days.Text = 0
                TBA_Expires_In_Hours.Text = 0
                TBA_Expires_In_Minutes.Text = 0

            Case Else


        End Select

    End Sub

End Class
