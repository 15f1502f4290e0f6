<%@ Page AutoEventWireup="false" Inherits="Account_Login" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <meta charset="utf-8" />
    <title>Вход</title>
</head>
<body>
    <form id="form1" runat="server">
        <h2>Вход</h2>
        <p>Имя пользователя<br /><asp:TextBox ID="TextBox1" runat="server" /></p>
        <p>Пароль<br /><asp:TextBox ID="TextBox2" runat="server" TextMode="Password" /></p>
        <p><asp:Button ID="Button1" runat="server" Text="Войти" /></p>
        <p><asp:Label ID="Label1" runat="server" ForeColor="Red" /></p>
        <p><a href="../Default.aspx">На главную</a></p>
    </form>
</body>
</html>
