''' <summary>Default.aspx: a record's details, its files and the downloads.</summary>
<Collection("site")>
Public Class RecordTests
    ''' <summary>Signs in, picks the type and opens the record as a click on its row does.</summary>
    Private Shared Function OpenRecord(user As String, password As String, type As String, key As String) As Browser
        ' Visit follows the redirect that the sign-in answers with, so the browser ends on the
        ' register page with the session cookie set.
        Dim b = New Browser().SignIn(user, password).Visit("Default.aspx")
        ' Choose posts the form back with __EVENTTARGET naming the list, as an AutoPostBack change
        ' does. Входящие is skipped because it is the list's first entry and needs no change.
        If type <> "Входящие" Then b.Choose("DropDownList1", type)
        ' The GET carries no form, so the chosen type has to come from what the site kept for this
        ' session cookie.
        Return b.Visit("Default.aspx?id=" & key)
    End Function

    <Fact>
    Public Sub OpeningARecordOfEachTypeShowsItsFields()
        Dim b = OpenRecord("admin", "pw1", "Входящие", "2")
        Assert.True(b.Shows("Panel4"))
        Assert.Equal("Отправитель 2", b.Label("Otprvx"))
        Assert.Equal("Да", b.Label("Ktrvx"))
        Assert.Equal("Ежемесячно", b.Label("Periodvx"))
        Assert.Equal("Открыть файл card.pdf", b.Button("Button9"))
        ' Each type has its own label ids and its own card-file button, so each type is checked
        ' against its own set.
        b = OpenRecord("admin", "pw1", "Исходящие", "1")
        Assert.Equal("Минфин, Налоговая", b.Label("Polis"))
        Assert.Equal("Да", b.Label("Konis"))
        Assert.Equal("Ежеквартально", b.Label("Periodis"))
        Assert.Equal("Открыть файл out.doc", b.Button("Button10"))
        b = OpenRecord("admin", "pw1", "Внутренние", "1")
        Assert.Equal("Директор", b.Label("Polvnu"))
        Assert.Equal("Нет", b.Label("Konvn"))
        Assert.Equal("Ежегодно", b.Label("Periodvn"))
        Assert.Equal("Открыть файл order.doc", b.Button("Button11"))
    End Sub

    <Theory>
    <InlineData("Входящие", "5", "3", "Panel4")>
    <InlineData("Исходящие", "2", "1", "Panel5")>
    Public Sub RestrictedUserOpensOnlyRecordsNamingThem(type As String, foreign As String, own As String, panel As String)
        ' The foreign key is a record the clerk is not named in. Instead of the record panel, the
        ' page falls back to the list, which is why Keys is not empty.
        Dim b = OpenRecord("clerk", "pw2", type, foreign)
        Assert.False(b.Shows(panel))
        Assert.NotEmpty(b.Keys)
        ' The same browser is reused, so the type chosen in OpenRecord still applies to the own
        ' record.
        Assert.True(b.Visit("Default.aspx?id=" & own).Shows(panel))
    End Sub

    <Theory>
    <InlineData("Входящие", "2", "if=11", "Button8", "scan-vx.jpg", "0b01")>
    <InlineData("Входящие", "2", "ip=13", "Button3", "pril-vx.pdf", "0d01")>
    <InlineData("Входящие", "2", "ig=14", "Button5", "other-vx.txt", "0e01")>
    <InlineData("Входящие", "2", "", "Button9", "card.pdf", "0201")>
    <InlineData("Исходящие", "1", "if=21", "Button1", "scan-is.jpg", "1501")>
    <InlineData("Исходящие", "1", "ig=22", "Button6", "other-is.txt", "1601")>
    <InlineData("Исходящие", "1", "", "Button10", "out.doc", "0101")>
    <InlineData("Внутренние", "1", "if=31", "Button2", "scan-vnu.jpg", "1f01")>
    <InlineData("Внутренние", "1", "ip=32", "Button4", "Приказ 1, копия.pdf", "2001")>
    <InlineData("Внутренние", "1", "ig=33", "Button7", "other-vnu.txt", "2101")>
    <InlineData("Внутренние", "1", "", "Button11", "order.doc", "0301")>
    Public Sub EachFileButtonSendsTheStoredBytes(type As String, key As String, link As String, button As String, name As String, bytes As String)
        Dim b = OpenRecord("admin", "pw1", type, key)
        ' The link adds a query parameter that selects one of the record's files. An empty link
        ' leaves only the record's own card-file button.
        If link <> "" Then b.Visit("Default.aspx?" & link)
        Assert.Equal("Открыть файл " & name, b.Button(button))
        ' The button's name and its shown text are posted, as a click sends them. The answer has a
        ' Content-Disposition header, so Send leaves Html and the current page as they were.
        b.Post(button, b.Button(button))
        ' FileNameStar reads the filename* parameter, which carries names that are not ASCII, such
        ' as the Cyrillic one.
        Assert.Equal(name, Net.Http.Headers.ContentDispositionHeaderValue.Parse(b.Disposition).FileNameStar)
        ' Each pair of hex digits becomes one byte, so four digits expect a body of exactly two
        ' bytes.
        Assert.Equal(Convert.FromHexString(bytes), b.Body)
    End Sub

    <Fact>
    Public Sub RestrictedUserGetsNoButtonForAFileOfAForeignRecord()
        Dim b = OpenRecord("clerk", "pw2", "Входящие", "3")
        ' Record 3 is the clerk's own record, but file 12 is not its file. Button returns Nothing
        ' when the page renders no such button.
        Assert.Null(b.Visit("Default.aspx?if=12").Button("Button8"))
    End Sub

    <Fact>
    Public Sub SwitchingTheTypeAfterOpeningARecordShowsTheNewList()
        ' The type is changed from the page of the open record, not from a fresh list page.
        Dim b = OpenRecord("admin", "pw1", "Входящие", "2").Choose("DropDownList1", "Исходящие")
        Assert.False(b.Shows("Panel4"))
        Assert.False(b.Shows("Panel5"))
        ' After the switch only the outgoing list is shown, with neither detail panel.
        Assert.Equal({"2", "1"}, b.Keys)
    End Sub
End Class
