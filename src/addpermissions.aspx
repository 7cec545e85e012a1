<%@ Page AutoEventWireup="false" CodeBehind="addpermissions.aspx.vb" Inherits="admin_privilegedaccounts_addpermissions" %>
<!DOCTYPE html>
<html>
<head id="Head1" runat="server">
    <title>Add Permissions</title>
    <asp:Literal ID="litHead" runat="server" />
</head>
<body>
    <form id="form1" runat="server">
        <p>Site: <telerik:RadComboBox ID="Sites" runat="server" /></p>
        <p>
            Search for: <asp:TextBox ID="SearchTextBox" runat="server" />
            <asp:ImageButton ID="SearchButton" runat="server" ImageUrl="~/images/search-16.png" AlternateText="Search" />
        </p>
        <asp:RadioButtonList ID="SearchForRadioButton" runat="server" AutoPostBack="true" RepeatDirection="Horizontal">
            <asp:ListItem Value="User" Selected="True">User Accounts</asp:ListItem>
            <asp:ListItem Value="SecurityGroup">Security Groups</asp:ListItem>
        </asp:RadioButtonList>
        <asp:ImageButton ID="ViewDetailsButton" runat="server" Enabled="false" ImageUrl="~/images/grey-view-members-16.png" AlternateText="View Details" />
        <table>
            <tr><th>Search Results</th><th></th><th>Permissions</th></tr>
            <tr>
                <td><telerik:RadListBox ID="SearchResultsListBox" runat="server" /></td>
                <td>
                    <telerik:RadButton ID="GrantButton" runat="server" Text="Grant &gt;" /><br />
                    <telerik:RadButton ID="RevokeButton" runat="server" Text="&lt; Revoke" />
                </td>
                <td><telerik:RadListBox ID="PermissionsListBox" runat="server" DataSourceID="PermissionsDataSource" DataTextField="Grantee" DataValueField="GranteeID" /></td>
            </tr>
        </table>
        <asp:RadioButtonList ID="TimeBasedRadioList" runat="server" AutoPostBack="true">
            <asp:ListItem Value="Expires_Never" Selected="True">Access never expires</asp:ListItem>
            <asp:ListItem Value="Expires_In">Access expires in</asp:ListItem>
            <asp:ListItem Value="Expires_At">Access expires at</asp:ListItem>
        </asp:RadioButtonList>
        <p>
            Expires in: <asp:TextBox ID="TBA_Expires_In_Days" runat="server" Text="0" Enabled="false" Columns="3" /> days
            <asp:TextBox ID="TBA_Expires_In_Hours" runat="server" Text="0" Enabled="false" Columns="3" /> hours
            <asp:TextBox ID="TBA_Expires_In_Minutes" runat="server" Text="0" Enabled="false" Columns="3" /> minutes
        </p>
        <p>
            Expires at: <telerik:RadDatePicker ID="TBA_Expires_At_Date" runat="server" Enabled="false" />
            <telerik:RadTimePicker ID="TBA_Expires_At_Time" runat="server" Enabled="false" />
        </p>
        <p><asp:Label ID="StatusLabel" runat="server" /></p>
        <asp:LinkButton ID="SaveButton" runat="server" CssClass="stLink2" Text="Save" />
        <asp:LinkButton ID="CancelButton" runat="server" CssClass="stLink2" Text="Cancel" />
        <telerik:RadListBox ID="Hidden_PermissionsListBox" runat="server" Visible="false" DataSourceID="PermissionsDataSource" DataTextField="Grantee" DataValueField="GranteeID" />
        <asp:ObjectDataSource ID="PermissionsDataSource" runat="server" TypeName="Passwordstate.PrivilegedAccount" SelectMethod="QueryPrivilegedAccountsPermissions">
            <SelectParameters>
                <asp:SessionParameter Name="PrivilegedAccountID" SessionField="PrivilegedAccountID" DefaultValue="0" />
            </SelectParameters>
        </asp:ObjectDataSource>
    </form>
</body>
</html>
