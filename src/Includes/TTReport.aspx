<%@ Page Inherits="WELNONO.TTReport" %>
<%-- Stands in for the report viewer the screens open on Print: the printed record as plain tables. --%>
<!DOCTYPE html>
<html>
<head>
    <title>Report</title>
</head>
<body onload="window.print()">
    <form id="frmReport" runat="server">
        <asp:Literal id="litReport" runat="server" />
    </form>
</body>
</html>
