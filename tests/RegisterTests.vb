''' <summary>Default.aspx: the document register's lists.</summary>
<Collection("site")>
Public Class RegisterTests
    Private Shared Function Admin() As Browser
        ' After sign-in the register opens on the incoming list of the first organisation.
        Return New Browser().SignIn("admin", "pw1").Visit("Default.aspx")
    End Function

    <Fact>
    Public Sub SignedOutShowsTheSignInLinkAndNoList()
        ' A new Browser holds no cookie, so the page is seen signed out.
        Dim b = New Browser().Visit("Default.aspx")
        Assert.Equal("Вход не выполнен", b.Title)
        Assert.Contains("<a id=""loginLink"" href=""Account/Login.aspx"">", b.Html)
        Assert.False(b.Shows("Panel2"))
        Assert.Empty(b.Keys)
    End Sub

    <Fact>
    Public Sub UnrestrictedUserListsEveryIncomingDocumentOfTheOrganisation()
        Dim b = Admin()
        ' Options returns every value attribute inside the select, in page order.
        Assert.Equal({"Входящие", "Исходящие", "Внутренние"}, b.Options("DropDownList1"))
        Assert.Equal("Альфа", b.Options("DropDownList2")(0))
        ' Rows come in descending key order.
        Assert.Equal({"5", "4", "3", "2", "1"}, b.Keys)
    End Sub

    <Fact>
    Public Sub RestrictedUserListsDocumentsNamingTheUserOrTheGroup()
        ' The clerk's type list is cut to the types the clerk has rights to.
        Dim b = New Browser().SignIn("clerk", "pw2").Visit("Default.aspx")
        Assert.Equal({"Входящие", "Исходящие"}, b.Options("DropDownList1"))
        Assert.Equal({"4", "3"}, b.Keys)
    End Sub

    <Fact>
    Public Sub UserWithoutRightsToAnyTypeGetsThePageWithNoList()
        ' Open rather than Visit, so the status of the page itself is checked and no redirect is
        ' followed.
        Dim b = New Browser().SignIn("reader", "pw4").Open("Default.aspx")
        Assert.Equal(200, CInt(b.Status))
        Assert.Empty(b.Options("DropDownList1"))
        Assert.False(b.Shows("GridView1"))
        ' Opening a record answers with a redirect. Following its Location once must still give a
        ' page with status 200.
        Assert.Equal(200, CInt(b.Open("Default.aspx?id=1").Open(b.Location).Status))
    End Sub

    <Fact>
    Public Sub ChangingTheTypeListsOutgoingAndInternalDocuments()
        ' Each type has its own grid id, which tells which list is shown.
        Dim b = Admin().Choose("DropDownList1", "Исходящие")
        Assert.True(b.Shows("GridView2"))
        Assert.Equal({"2", "1"}, b.Keys)
        b.Choose("DropDownList1", "Внутренние")
        Assert.True(b.Shows("GridView3"))
        Assert.Equal({"1"}, b.Keys)
    End Sub

    <Fact>
    Public Sub ChangingTheOrganisationListsItsDocuments()
        ' Бета has more than ten records, so only the first ten keys show here. The remaining two
        ' appear on page 2 in PageAndSortComeBackOnTheNextVisit.
        Dim b = Admin().Choose("DropDownList2", "Бета")
        Assert.Equal({"112", "111", "110", "109", "108", "107", "106", "105", "104", "103"}, b.Keys)
    End Sub

    <Theory>
    <InlineData("Не исполненные", "5,4,3,2")>
    <InlineData("На контроле", "2")>
    <InlineData("Исполненные", "1")>
    <InlineData("Все", "5,4,3,2,1")>
    Public Sub EachStatusFilterListsTheDocumentsOfItsRule(filter As String, keys As String)
        Dim b = Admin()
        ' For Все the list is first switched to another filter, so that choosing Все posts a
        ' different value from the one already shown.
        If filter = "Все" Then b.Choose("DropDownList3", "Исполненные")
        Assert.Equal(keys.Split(","c), b.Choose("DropDownList3", filter).Keys)
    End Sub

    <Fact>
    Public Sub SearchListsMatchesUntilTheFilterChanges()
        Dim b = Admin().Post("TextBox1", "Уникальная", "Button22", "Найти")
        Assert.Equal({"5"}, b.Keys)
        ' A sort postback keeps the search result.
        Assert.Equal({"5"}, b.Post("__EVENTTARGET", "GridView1", "__EVENTARGUMENT", "Sort$nom").Keys)
        ' Changing the filter drops the search, but the ascending sort by nom from the step before
        ' still orders the rows.
        Assert.Equal({"2", "3", "4", "5"}, b.Choose("DropDownList3", "Не исполненные").Keys)
    End Sub

    <Fact>
    Public Sub AnEmptiedSearchListsEveryDocument()
        ' A search of a lone apostrophe lists the same rows as no search at all.
        Assert.Equal({"5", "4", "3", "2", "1"}, Admin().Post("TextBox1", "'", "Button22", "Найти").Keys)
    End Sub

    <Fact>
    Public Sub PageAndSortComeBackOnTheNextVisit()
        Dim b = Admin().Choose("DropDownList2", "Бета")
        ' Sorting by nmm reverses the default order, so the first page holds 101 to 110.
        Assert.Equal({"101", "102", "103", "104", "105", "106", "107", "108", "109", "110"},
                     b.Post("__EVENTTARGET", "GridView1", "__EVENTARGUMENT", "Sort$nmm").Keys)
        Assert.Equal({"111", "112"}, b.Post("__EVENTTARGET", "GridView1", "__EVENTARGUMENT", "Page$2").Keys)
        ' A plain GET with no form still returns page 2 with the nmm sort, so both are kept
        ' between requests.
        Assert.Equal({"111", "112"}, b.Visit("Default.aspx").Keys)
    End Sub

    <Fact>
    Public Sub WithoutOrganisationOneTheLowestNamedOrganisationIsPicked()
        ' Every existing organisation number is raised by 10, so organisations 3 and 7 become the
        ' lowest. Number 3 must win, and it gets two documents.
        TestData.Execute("UPDATE rekv SET nn = nn + 10; INSERT INTO rekv (nn, naim) VALUES (3, 'Северный завод'), (7, 'Южная база');" &
            "INSERT INTO vx (nom, org, nmestonah, datt0) VALUES (301, 3, '1', '01.05.2026'), (302, 3, '2', '02.05.2026'), (701, 7, '1', '03.05.2026')")
        Try
            Dim b = Admin()
            Assert.Equal(200, CInt(b.Status))
            Assert.Contains("<option selected=""selected"" value=""Северный завод"">", b.Html)
            Assert.Equal({"302", "301"}, b.Keys)
        Finally
            ' Finally undoes the changes in reverse order even when an assert fails, because all
            ' tests in the collection share this database.
            TestData.Execute("DELETE FROM vx WHERE org IN (3, 7); DELETE FROM rekv WHERE nn IN (3, 7); UPDATE rekv SET nn = nn - 10")
        End Try
    End Sub
End Class
