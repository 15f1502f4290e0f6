<%@ Page AutoEventWireup="false" Inherits="About" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <meta charset="utf-8" />
    <title>О программе</title>
</head>
<body>
    <form id="form1" runat="server">
        <h2>О программе</h2>
        <p><asp:Label ID="vers" runat="server" /></p>
        <p><a href="Default.aspx">На главную</a></p>
    </form>
</body>
</html>
