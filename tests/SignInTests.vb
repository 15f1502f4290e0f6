''' <summary>Account/Login.aspx, About.aspx and Contact.aspx.</summary>
<Collection("site")>
Public Class SignInTests
    ''' <summary>
    ''' Label1 shows this same text for every refused sign-in.
    ''' </summary>
    Private Const Refused = "Неправильные имя пользователя или пароль!"

    <Fact>
    Public Sub SignInWithWebAccessOpensTheRegister()
        Dim b = New Browser().SignIn("admin", "pw1")
        Assert.Equal(302, CInt(b.Status))
        ' Location is a path from the site root, which Open resolves against SITE_URL.
        Assert.Equal("/Default.aspx", b.Location)
        Assert.Equal("Пользователь admin", b.Visit("Default.aspx").Title)
    End Sub

    <Theory>
    <InlineData("admin", "wrong")>
    <InlineData("nobody", "pw1")>
    <InlineData("blocked", "pw3")>
    <InlineData("", "")>
    Public Sub SignInIsRefused(user As String, password As String)
        ' An empty name and password still post the form and get the same refusal.
        Dim b = New Browser().SignIn(user, password)
        Assert.Equal(200, CInt(b.Status))
        Assert.Equal(Refused, b.Label("Label1"))
        Assert.Equal("Вход не выполнен", b.Visit("Default.aspx").Title)
    End Sub

    <Fact>
    Public Sub OpeningTheSignInPageSignsOut()
        Dim b = New Browser().SignIn("admin", "pw1")
        b.Visit("Account/Login.aspx")
        ' The AutoFocus script shows that the sign-in form was rendered.
        Assert.Contains("WebForm_AutoFocus('TextBox1')", b.Html)
        ' Opening the sign-in page ended the session, so the register is seen signed out.
        b.Visit("Default.aspx")
        Assert.Equal("Вход не выполнен", b.Title)
        Assert.False(b.Shows("GridView1"))
    End Sub

    <Fact>
    Public Sub AboutShowsTheVersionAndContactOpens()
        Dim b = New Browser().Visit("About.aspx")
        ' The vers label is only checked for its start, so any text after it passes.
        Assert.StartsWith("Регистрация документов организации", b.Label("vers"))
        Assert.Equal(200, CInt(b.Visit("Contact.aspx").Status))
        Assert.Equal("Контакты", b.Title)
    End Sub
End Class
