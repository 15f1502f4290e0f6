<%@ Page AutoEventWireup="false" Inherits="Contact" %>
<!DOCTYPE html>
<html>
<head>
    <meta charset="utf-8" />
    <title>Контакты</title>
</head>
<body>
    <h2>Контакты</h2>
    <p>По вопросам работы сайта обращайтесь к администратору вашей организации.</p>
    <p><a href="Default.aspx">На главную</a></p>
</body>
</html>
