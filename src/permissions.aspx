<%@ Page AutoEventWireup="false" CodeBehind="permissions.aspx.vb" Inherits="admin_privilegedaccounts_permissions" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <title>Permissions</title>
    <asp:Literal ID="litHead" runat="server" />
</head>
<body>
    <form id="form1" runat="server">
        <h3><asp:Label ID="DescriptionLabel" runat="server" /></h3>
        <asp:GridView ID="PermissionsGrid" runat="server" AutoGenerateColumns="false">
            <Columns>
                <asp:BoundField DataField="Grantee" HeaderText="Granted To" />
                <asp:BoundField DataField="ExpiryDateTime" HeaderText="Expires" NullDisplayText="Never" />
            </Columns>
        </asp:GridView>
        <p><asp:HyperLink ID="AddPermissionsLink" runat="server" NavigateUrl="~/addpermissions.aspx" CssClass="stLink2" Text="Add Permissions" /></p>
    </form>
</body>
</html>
