<%@ Page Inherits="WELNONO.UI_login" %>
<!DOCTYPE html>
<html>
<head>
    <title>Login</title>
    <script type="text/javascript" src="/Includes/TTScript.js"></script>
</head>
<body>
    <form id="frmLogin" runat="server">
        <asp:Panel id="pnlLogin" runat="server">
            <h3>Log in</h3>
            <table>
                <tr><td>User Id</td><td><asp:TextBox id="txtUserId" runat="server" /></td></tr>
                <tr><td>Password</td><td><asp:TextBox id="txtPassword" TextMode="Password" runat="server" /></td></tr>
                <tr><td></td><td><asp:Button id="btnLogin" Text="Log in" runat="server" /></td></tr>
            </table>
            <p><asp:Label id="lblMsg" ForeColor="Red" runat="server" /></p>
        </asp:Panel>
        <asp:Panel id="pnlMenu" runat="server" Visible="false">
            <p>Logged in as <asp:Label id="lblUser" runat="server" /> (<a href="/UI_login.aspx?LOGOUT=Y">log out</a>)</p>
            <h3>SAM</h3>
            <asp:Literal id="litMenu" runat="server" />
        </asp:Panel>
    </form>
</body>
</html>
