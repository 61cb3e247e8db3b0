<%@ Page Inherits="WELNONO.TTErrPage" %>
<!DOCTYPE html>
<html>
<head>
    <title>Error</title>
    <script type="text/javascript" src="/Includes/TTScript.js"></script>
</head>
<body>
    <form id="frmErrPage" runat="server">
        <h3>The request could not be completed</h3>
        <pre><asp:Label id="lblErrMsg" runat="server" /></pre>
        <p><a href="/UI_login.aspx">Back to the screens</a></p>
    </form>
</body>
</html>
