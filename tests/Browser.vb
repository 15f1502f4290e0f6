Imports System.IO
Imports System.Net
Imports System.Net.Http
Imports Npgsql

''' <summary>
''' Drives the running site (SITE_URL) as a browser does: keeps the session cookie, follows no
''' redirect by itself, and posts the page's form back with its hidden fields, text boxes and lists.
''' </summary>
Public Class Browser
    Private Shared ReadOnly Site As New Uri(If(Environment.GetEnvironmentVariable("SITE_URL"), "http://127.0.0.1:8081/"))
    Private ReadOnly client As New HttpClient(New HttpClientHandler With {.CookieContainer = New CookieContainer(), .AllowAutoRedirect = False})
    Private page As Uri = Site

    Public Sub New()
        client.DefaultRequestHeaders.UserAgent.ParseAdd("Mozilla/5.0 (X11; Linux x86_64) AppleWebKit/537.36 (KHTML, like Gecko) Chrome/120.0 Safari/537.36")
    End Sub
    Public Html As String = ""
    Public Status As HttpStatusCode
    Public Location As String
    Public Body As Byte()
    Public Disposition As String

    Public Function Open(url As String) As Browser
        Return Send(New HttpRequestMessage(HttpMethod.Get, New Uri(Site, url)))
    End Function

    ''' <summary>Opens the address and follows the redirects that the site answers with.</summary>
    Public Function Visit(url As String) As Browser
        Open(url)
        While Status = HttpStatusCode.Found
            Open(Location)
        End While
        Return Me
    End Function

    ''' <summary>Posts the form of the current page; names and values in pairs change or add fields.</summary>
    Public Function Post(ParamArray pairs() As String) As Browser
        Dim form As New Dictionary(Of String, String)
        For Each m As Match In Regex.Matches(Html, "<input\b[^>]*>")
            Dim type = Attr(m.Value, "type"), name = Attr(m.Value, "name")
            If name IsNot Nothing AndAlso (type = "hidden" OrElse type = "text" OrElse type = "password") Then form(name) = If(Attr(m.Value, "value"), "")
        Next
        For Each m As Match In Regex.Matches(Html, "<select name=""([^""]+)""[^>]*>(.*?)</select>", RegexOptions.Singleline)
            Dim opt = Regex.Match(m.Groups(2).Value, "<option selected=""selected"" value=""([^""]*)""")
            If Not opt.Success Then opt = Regex.Match(m.Groups(2).Value, "<option[^>]* value=""([^""]*)""")
            If opt.Success Then form(m.Groups(1).Value) = WebUtility.HtmlDecode(opt.Groups(1).Value)
        Next
        For i = 0 To pairs.Length - 1 Step 2
            form(pairs(i)) = pairs(i + 1)
        Next
        Dim action = WebUtility.HtmlDecode(Regex.Match(Html, "<form [^>]*action=""([^""]*)""").Groups(1).Value)
        Return Send(New HttpRequestMessage(HttpMethod.Post, New Uri(page, action)) With {.Content = New FormUrlEncodedContent(form)})
    End Function

    Public Function SignIn(user As String, password As String) As Browser
        Open("Account/Login.aspx")
        Return Post("TextBox1", user, "TextBox2", password, "Button1", "Войти")
    End Function

    ''' <summary>Changes an AutoPostBack list as a browser does.</summary>
    Public Function Choose(list As String, value As String) As Browser
        Return Post("__EVENTTARGET", list, list, value)
    End Function

    Public ReadOnly Property Title As String
        Get
            Return Regex.Match(Html, "<title>\s*(.*?)\s*</title>", RegexOptions.Singleline).Groups(1).Value
        End Get
    End Property

    ''' <summary>The record keys that the rows of the shown list open.</summary>
    Public ReadOnly Property Keys As String()
        Get
            Return Regex.Matches(Html, "Default\.aspx\?id=(\d+)").Select(Function(m) m.Groups(1).Value).ToArray()
        End Get
    End Property

    Public Function Label(id As String) As String
        Dim m = Regex.Match(Html, "<span id=""" & id & """[^>]*>(.*?)</span>")
        Return If(m.Success, WebUtility.HtmlDecode(m.Groups(1).Value), Nothing)
    End Function

    ''' <summary>The text of a shown button, Nothing when the page has none of that name.</summary>
    Public Function Button(name As String) As String
        Dim m = Regex.Match(Html, "<input type=""submit"" name=""" & name & """ value=""([^""]*)""")
        Return If(m.Success, WebUtility.HtmlDecode(m.Groups(1).Value), Nothing)
    End Function

    Public Function Options(list As String) As String()
        Dim m = Regex.Match(Html, "<select name=""" & list & """[^>]*>(.*?)</select>", RegexOptions.Singleline)
        Return Regex.Matches(m.Groups(1).Value, "value=""([^""]*)""").Select(Function(o) WebUtility.HtmlDecode(o.Groups(1).Value)).ToArray()
    End Function

    Public Function Shows(id As String) As Boolean
        Return Html.Contains("id=""" & id & """")
    End Function

    Private Function Send(request As HttpRequestMessage) As Browser
        Using response = client.Send(request)
            Status = response.StatusCode
            Location = response.Headers.Location?.ToString()
            Body = response.Content.ReadAsByteArrayAsync().Result
            Dim values As Headers.HeaderStringValues
            Disposition = If(response.Content.Headers.NonValidated.TryGetValues("Content-Disposition", values), values.ToString(), Nothing)
            If Disposition Is Nothing Then Html = Text.Encoding.UTF8.GetString(Body) : page = request.RequestUri
        End Using
        Return Me
    End Function

    Private Shared Function Attr(tag As String, name As String) As String
        Dim m = Regex.Match(tag, "\b" & name & "=""([^""]*)""")
        Return If(m.Success, WebUtility.HtmlDecode(m.Groups(1).Value), Nothing)
    End Function
End Class

''' <summary>Loads data.sql into the test database (TEST_DB) once, before the tests.</summary>
Public Class TestData
    Public Sub New()
        Execute(File.ReadAllText(Path.Combine(AppContext.BaseDirectory, "data.sql")))
    End Sub

    ''' <summary>Runs SQL on the test database, for a test that arranges rows of its own.</summary>
    Public Shared Sub Execute(sql As String)
        Using cn As New NpgsqlConnection(Environment.GetEnvironmentVariable("TEST_DB"))
            cn.Open()
            Using cmd As New NpgsqlCommand(sql, cn)
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub
End Class

<CollectionDefinition("site")>
Public Class SiteCollection
    Implements ICollectionFixture(Of TestData)
End Class
