' Builds the page of a document registry on each load. For a user with Session("identy") = "Yes",
' it reads login9, usebases and login10 to get the group, base and per-type rights, drops document
' types without rights, and picks the organization whose rekv row applies. A request whose URL
' does not end in "aspx" stores a record or file id in Session, checked against pop1 to pop5 when
' restricted, and redirects to Default.aspx, and that second request shows the details and file
' buttons. Last, it sets the list queries for the filter or search and the sort columns, then
' binds the visible grid.
Imports Npgsql
Partial Public Class _Default
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Runs on every request, first load and postback alike. Many steps read Session keys written
    ''' on an earlier request, so the order of requests matters: a link request writes ids and
    ''' redirects, and the next request reads them. Each database step closes its reader before the
    ''' next command runs on the same connection, because Npgsql allows one open reader per
    ''' connection at a time.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' parvv holds the text after the last "=" of the URL, after the removals below, and is
        ' later turned into a number with CInt or CDec.
        Dim parvv As String
        ' orgNumber is copied into Session("baas") each time it changes, so the value left in the
        ' session is whatever the last matching usebases or rekv row gave.
        Dim orgNumber As Decimal
        ' These six strings stay empty unless a rekv row matches an organization name. Their only
        ' use is at the end, where they decide whether each grid sorts its number column as a
        ' number or as text.
        Dim pre1 As String = "", pre2 As String = "", pre3 As String = "", pos1 As String = "", pos2 As String = "", pos3 As String = ""
        ' rightsId is login9.usv for the user and selects the login10 rights rows. It stays 0 when
        ' the user has no login9 row, so the rights queries then look for usv 0.
        Dim rightsId As Decimal
        Dim defaultOrgName, groupKey As String
        Dim savedOrgName, filt As String
        ' One flag per document type. Each starts False and becomes True only when a login10 row
        ' grants it, so a missing rights row hides that type.
        Dim incomingAllowed, outgoingAllowed, internalAllowed As Boolean
        ' groupKey keeps this text when login9 has no row for the user. It is then the key used for
        ' the group lookup.
        groupKey = "не задан"
        ' restricted stays True unless login9 says otherwise, so a user with no login9 row gets the
        ' restricted lists and the ownership checks.
        restricted = True
        orgNumber = 1
        rightsId = 0
        incomingAllowed = False
        outgoingAllowed = False
        internalAllowed = False
        vers.Text = "Регистрация документов организации 4.4 версия PostgreSQL (Web клиент)"
        ' Session("baas") gets 1 at once, so it holds 1 until a usebases or rekv row replaces it
        ' later in this method.
        Session("baas") = orgNumber
        ' Only the exact text "Yes" counts as signed in. An unset key or any other value goes to
        ' the signed-out branch near the end, which touches no database.
        If Session("identy") = "Yes" Then
            ' The signed-in name from Session("usverr") is used for the title and copied to
            ' Session("uus"), and its companion number to Session("uusnom").
            Page.Title = "Пользователь " + Session("usverr")
            Session("uus") = Session("usverr")
            Session("uusnom") = Session("usverrnom")
            ' Panel2 is shown and Panel1 and Panel10 are hidden. The signed-out branch does the
            ' reverse.
            Panel1.Visible = False
            Panel10.Visible = False
            Panel2.Visible = True
            ' connect is opened once and serves the login9, login10 and rekv queries in turn, one
            ' reader at a time. The usebases lookup and all later lookups open connections of
            ' their own.
            Using connect As New NpgsqlConnection(GetConnectionStringByName("DefaultConnection"))
                ' One login9 row per user name gives the group key (parent), viv (copied to
                ' restricted), the rights id usv and nono. If several rows match, the last one read
                ' wins. GetString and GetBoolean throw on NULL, so these columns must be filled.
                Dim s As String = "SELECT parent, viv, usv, nono FROM login9 where text = @usverr;"
                Dim dbCmd As New NpgsqlCommand(s, connect)
                ' CStr of the session value joined with an empty string always gives a String, and
                ' an unset key gives "", so the parameter is never Nothing.
                dbCmd.Parameters.AddWithValue("@usverr", CStr(Session("usverr")) & "")
                connect.Open()
                Dim dataReader As NpgsqlDataReader = dbCmd.ExecuteReader()
                ' HasRows is tested only to log an empty result. The While loop alone would run
                ' zero times on an empty result, so both paths leave the variables the same.
                If dataReader.HasRows = True Then
                    While dataReader.Read()
                        ' Console.WriteLine writes to the server process console, not to the page.
                        ' Lines like this one only trace values and have no effect on the page.
                        Console.WriteLine(dataReader.GetString(0) & vbTab & dataReader.GetBoolean(1) & vbTab & dataReader.GetDecimal(2) & vbTab & dataReader.GetDecimal(3))
                        Session("aab") = dataReader.GetString(0)
                        groupKey = dataReader.GetString(0)
                        restricted = dataReader.GetBoolean(1)
                        rightsId = dataReader.GetDecimal(2)
                        ' nono becomes userBaseNumber, which selects the usebases row just below.
                        userBaseNumber = dataReader.GetDecimal(3)
                        ' Session("vivas") keeps the same flag as restricted for later requests.
                        Session("vivas") = dataReader.GetBoolean(1)
                    End While
                Else
                    Console.WriteLine("No rows found.")
                End If
                ' The reader must be closed before connect can run another command. The login9
                ' group query below reuses connect.
                dataReader.Close()

                ' This Using block closes connectf even if the query throws, so a failed base
                ' lookup does not leave a connection open.
                Using connectf As New NpgsqlConnection(GetConnectionStringByName("DefaultConnection"))

                    ' Str gives a leading space for non-negative numbers, for example Str(5) = "
                    ' 5", and Trim removes it. Only rows with vib TRUE count. With no such row,
                    ' orgNumber keeps its earlier value.
                    Dim cmd As New NpgsqlCommand("SELECT nono, naim, vib, nn FROM usebases WHERE vib=TRUE and nono=" & Trim(Str(userBaseNumber)), connectf)
                    connectf.Open()
                    Dim rd As NpgsqlDataReader = cmd.ExecuteReader()
                    If rd.HasRows Then
                        While rd.Read()
                            Console.WriteLine(rd.GetDecimal(0) & vbTab & rd.GetString(1) & vbTab & rd.GetBoolean(2) & vbTab & rd.GetDecimal(3))
                            ' nn of the matching usebases row becomes the organization number.
                            ' With several matches, the last one read decides.
                            orgNumber = rd.GetDecimal(3)
                            Session("baas") = orgNumber
                        End While
                    End If
                    rd.Close() : connectf.Close()
                End Using

                ' The group row is the login9 row whose key equals groupKey and whose parent is
                ' '0_'. Its trimmed text goes to Session("aad"), which the ownership checks below
                ' compare with pop1 to pop5. When no row matches, Session("aad") is not written
                ' here and keeps any value from an earlier request.
                Dim s0 As String = "SELECT text, parent FROM login9 where key = @key and parent = '0_' ;"
                dbCmd = New NpgsqlCommand(s0, connect)
                dbCmd.Parameters.AddWithValue("@key", groupKey)
                dataReader = dbCmd.ExecuteReader()
                If dataReader.HasRows = True Then
                    While dataReader.Read()
                        Console.WriteLine(dataReader.GetString(0) & vbTab & dataReader.GetString(1))
                        Session("aad") = Trim(dataReader.GetString(0))
                    End While
                Else
                    Console.WriteLine("No rows found.")
                End If
                dataReader.Close()

                ' Each rights query matches usv to rightsId and text to one type name, and kl is
                ' the grant flag. A user with no login9 row has rightsId 0, so the query reads the
                ' rows for usv 0.
                Dim jjf1 As String = "SELECT text, kl FROM login10 where usv = " & Str(rightsId) & " and text='Входящая корреспонденция' ;"
                dbCmd = New NpgsqlCommand(jjf1, connect)
                dataReader = dbCmd.ExecuteReader()
                If dataReader.HasRows = True Then
                    While dataReader.Read()
                        Console.WriteLine(dataReader.GetString(0) & vbTab & dataReader.GetBoolean(1))
                        ' With several matching rows, the kl of the last row read decides.
                        incomingAllowed = dataReader.GetBoolean(1)
                    End While
                Else
                    Console.WriteLine("No rows found.")
                End If
                dataReader.Close()

                Dim jjf2 As String = "SELECT text, kl FROM login10 where usv = " & Str(rightsId) & " and text='Исходящая корреспонденция' ;"
                dbCmd = New NpgsqlCommand(jjf2, connect)
                dataReader = dbCmd.ExecuteReader()
                If dataReader.HasRows = True Then
                    While dataReader.Read()
                        Console.WriteLine(dataReader.GetString(0) & vbTab & dataReader.GetBoolean(1))
                        outgoingAllowed = dataReader.GetBoolean(1)
                    End While
                Else
                    Console.WriteLine("No rows found.")
                End If
                dataReader.Close()

                Dim jjf3 As String = "SELECT text, kl FROM login10 where usv = " & Str(rightsId) & " and text='Внутренние документы' ;"
                dbCmd = New NpgsqlCommand(jjf3, connect)
                dataReader = dbCmd.ExecuteReader()
                If dataReader.HasRows = True Then
                    While dataReader.Read()
                        Console.WriteLine(dataReader.GetString(0) & vbTab & dataReader.GetBoolean(1))
                        internalAllowed = dataReader.GetBoolean(1)
                    End While
                Else
                    Console.WriteLine("No rows found.")
                End If
                dataReader.Close()

                ' Each type without a grant is removed from DropDownList1. Remove looks for an
                ' item whose text and value both equal the string and does nothing when there is
                ' none, so running this again on postbacks does not fail.
                If incomingAllowed = False Then : DropDownList1.Items.Remove("Входящие") : End If
                If outgoingAllowed = False Then : DropDownList1.Items.Remove("Исходящие") : End If
                If internalAllowed = False Then : DropDownList1.Items.Remove("Внутренние") : End If
                ' savedOrgName is read here, before the default-organization step can write
                ' Session("orgaa"). On the request that makes the default choice, it still holds
                ' the earlier value or Nothing.
                savedOrgName = Session("orgaa")

                ' The saved organization name is put back into DropDownList2 only on a first load,
                ' not on postbacks. An unset key and names of one character or less are ignored.
                If IsPostBack = False Then
                    If Len(Trim(savedOrgName)) > 1 Then
                        DropDownList2.SelectedValue = savedOrgName
                    End If
                End If
                dataReader.Close()

                ' Session("babba") becomes 1 once a default organization is chosen. An unset key
                ' compares as 0 here, so this step runs on every request until then.
                If Session("babba") <> 1 Then
                    Dim needsDefaultOrg As Decimal = 0
                    ' needsDefaultOrg becomes 1 only when rekv has no row with nn = 1. When that
                    ' row exists, no default organization is picked here. Only the presence of a
                    ' row matters; no column is read.
                    Dim s111 As String = "SELECT nn,pre1,pre2,pre3,pos1,pos2,pos3 FROM rekv where nn=1 ;"
                    dbCmd = New NpgsqlCommand(s111, connect)
                    dataReader = dbCmd.ExecuteReader()
                    If dataReader.HasRows = True Then
                        needsDefaultOrg = 0
                    Else
                        needsDefaultOrg = 1
                    End If
                    dataReader.Close()
                    If needsDefaultOrg = 1 Then
                        ' Rows arrive with the highest nn first. Each row whose name is longer than
                        ' one character overwrites the selection, so the lowest such nn is read last
                        ' and wins. orgNumber and Session("baas") end at the nn of the last row
                        ' read.
                        Dim b11 As String = "SELECT nn,pre1,pre2,pre3,pos1,pos2,pos3,naim FROM rekv ORDER BY nn DESC;"
                        dbCmd = New NpgsqlCommand(b11, connect)
                        dataReader = dbCmd.ExecuteReader()
                        If dataReader.HasRows Then
                            While dataReader.Read()
                                Console.WriteLine(dataReader.GetDecimal(0) & vbTab & dataReader.GetString(1) & vbTab & dataReader.GetString(2) & vbTab & dataReader.GetString(3) & vbTab & dataReader.GetString(4) & vbTab & dataReader.GetString(5) & vbTab & dataReader.GetString(6) & vbTab & dataReader.GetString(7))
                                orgNumber = dataReader.GetDecimal(0) : Session("baas") = orgNumber
                                ' On postbacks the loop still runs and moves orgNumber to the last
                                ' nn read, but DropDownList2 and Session("babba") are left alone.
                                If IsPostBack = False Then
                                    ' A row with a name of one character or less is skipped for
                                    ' the selection, but its nn still moves orgNumber on the line
                                    ' above.
                                    If Len(Trim(dataReader.GetString(7))) > 1 Then
                                        defaultOrgName = dataReader.GetString(7)
                                        DropDownList2.SelectedValue = defaultOrgName
                                        ' Once this is set, later requests skip the whole default
                                        ' step. Session("orgaa") then holds the chosen name for
                                        ' the next first load.
                                        Session("babba") = 1
                                        orgName = dataReader.GetString(7)
                                        Session("orgaa") = orgName
                                    End If
                                End If
                            End While
                        Else
                            ' An empty rekv table sets the organization number to 0.
                            orgNumber = 0 : Session("baas") = 0
                        End If
                        dataReader.Close()
                    End If
                End If

                ' The organization shown in DropDownList2 is looked up in rekv by name. A matching
                ' row sets the organization number and the six pre and pos strings. With no match,
                ' those values stay as they were.
                Dim ss As String = "SELECT nn,pre1,pre2,pre3,pos1,pos2,pos3 FROM rekv where naim=@naim;"
                dbCmd = New NpgsqlCommand(ss, connect)
                dbCmd.Parameters.AddWithValue("@naim", Trim(DropDownList2.SelectedValue))
                dataReader = dbCmd.ExecuteReader()
                If dataReader.HasRows = True Then
                    While dataReader.Read()
                        Console.WriteLine(dataReader.GetDecimal(0) & vbTab & dataReader.GetString(1) & vbTab & dataReader.GetString(2) & vbTab & dataReader.GetString(3) & vbTab & dataReader.GetString(4) & vbTab & dataReader.GetString(5) & vbTab & dataReader.GetString(6))
                        Session("baas") = dataReader.GetDecimal(0) : orgNumber = dataReader.GetDecimal(0)
                        pre1 = dataReader.GetString(1) : pre2 = dataReader.GetString(2) : pre3 = dataReader.GetString(3) : pos1 = dataReader.GetString(4) : pos2 = dataReader.GetString(5) : pos3 = dataReader.GetString(6)
                    End While
                Else
                    Console.WriteLine("No rows found.")
                End If
                dataReader.Close()

                ' The same lookup runs again with savedOrgName. Because it runs second, a match
                ' here overrides what the dropdown name gave. For example, if the dropdown name
                ' matches nn 2 and savedOrgName matches nn 5, orgNumber ends at 5. A blank or
                ' unknown savedOrgName leaves the dropdown's values in place.
                Dim ss1 As String = "SELECT nn,pre1,pre2,pre3,pos1,pos2,pos3 FROM rekv where naim=@naim;"
                dbCmd = New NpgsqlCommand(ss1, connect)
                dbCmd.Parameters.AddWithValue("@naim", Trim(savedOrgName))
                dataReader = dbCmd.ExecuteReader()
                If dataReader.HasRows = True Then
                    While dataReader.Read()
                        Console.WriteLine(dataReader.GetDecimal(0) & vbTab & dataReader.GetString(1) & vbTab & dataReader.GetString(2) & vbTab & dataReader.GetString(3) & vbTab & dataReader.GetString(4) & vbTab & dataReader.GetString(5) & vbTab & dataReader.GetString(6))
                        Session("baas") = dataReader.GetDecimal(0) : orgNumber = dataReader.GetDecimal(0)
                        pre1 = dataReader.GetString(1) : pre2 = dataReader.GetString(2) : pre3 = dataReader.GetString(3) : pos1 = dataReader.GetString(4) : pos2 = dataReader.GetString(5) : pos3 = dataReader.GetString(6)
                    End While
                Else
                    Console.WriteLine("No rows found.")
                End If
                dataReader.Close()
                connect.Close()
            End Using
            ' The full URL, query string included, supplies both the link value and linkKey below.
            Dim CurrentWebAddress As String = Request.Url.AbsoluteUri
            ' The link value is whatever follows the last "=" in the full URL. For
            ' ".../Default.aspx?id=42", equalsAt is the position of that "=", valueLength is 2 and
            ' parvv becomes "42". With no "=" in the URL, equalsAt is 0 and parvv is the whole URL.
            Dim equalsAt As Integer = InStrRev(CurrentWebAddress, "=")
            Dim valueLength As Integer = Len(CurrentWebAddress) - equalsAt
            parvv = Right(CurrentWebAddress, valueLength)
            ' Each Replace deletes every occurrence of its text from parvv, case-sensitively, in
            ' this order. A plain number such as "42" contains none of them and passes through
            ' unchanged. Text that is still not a number after the removals makes CInt or CDec
            ' throw an InvalidCastException further down.
            parvv = Replace(parvv, "'", "")
            parvv = Replace(parvv, "»", "")
            parvv = Replace(parvv, "«", "")
            parvv = Replace(parvv, "--", "")
            parvv = Replace(parvv, "%", "")
            parvv = Replace(parvv, "*", "")
            parvv = Replace(parvv, "+", "")
            parvv = Replace(parvv, "from", "")
            parvv = Replace(parvv, "FROM", "")
            parvv = Replace(parvv, "or", "")
            parvv = Replace(parvv, "OR", "")
            parvv = Replace(parvv, "and", "")
            parvv = Replace(parvv, "AND", "")
            parvv = Replace(parvv, "select", "")
            parvv = Replace(parvv, "SELECT", "")
            parvv = Replace(parvv, "union", "")
            parvv = Replace(parvv, "UNION", "")
            parvv = Replace(parvv, "where", "")
            parvv = Replace(parvv, "WHERE", "")
            parvv = Replace(parvv, "update", "")
            parvv = Replace(parvv, "UPDATE", "")
            parvv = Replace(parvv, "drop", "")
            parvv = Replace(parvv, "DROP", "")
            parvv = Replace(parvv, "table", "")
            parvv = Replace(parvv, "TABLE", "")
            ' linkKey is the three characters that end at that last "=". So "?id=42" gives "id=" and
            ' "?if=7" gives "if=". Only "id=", "if=", "ip=" and "ig=" are acted on below. With no
            ' "=" in the URL, linkKey is empty and matches none of them.
            Dim linkKey As String = Right(Left(CurrentWebAddress, equalsAt), 3)
            ' Session("jura0") holds the document type chosen on an earlier request. It is
            ' compared with the current DropDownList1 value to detect a change of type.
            Dim savedType As String = Session("jura0")
            If IsPostBack = False Then
                ' On a first load the saved type is put back only if it is one of the three known
                ' values. Any other value leaves the dropdown as it is.
                If savedType = "Входящие" Or savedType = "Исходящие" Or savedType = "Внутренние" Then
                    DropDownList1.SelectedValue = savedType
                End If
            Else
                ' On postback with a type other than the one in Session("jura0"), the key named by
                ' linkKey is set to 0. Each stored id belongs to one table only. An unchanged type
                ' leaves every key as it is.
                If savedType = DropDownList1.SelectedValue Then
                Else
                    If savedType = "Входящие" Or savedType = "Исходящие" Or savedType = "Внутренние" Then
                        If linkKey = "id=" Then Session("nini") = 0
                        If linkKey = "if=" Then Session("nfnf") = 0
                        If linkKey = "ip=" Then Session("nfnfp") = 0
                        If linkKey = "ig=" Then Session("nfnfg") = 0
                    End If
                End If
            End If
            ' Incoming branch. Each file key in Session that is above 0 has its stored file name
            ' looked up, and the matching button is shown. A key of 0 or an unset key hides that
            ' button.
            If DropDownList1.SelectedValue = "Входящие" Then
                If Session("nfnf") > 0 Then
                    Dim put7 As String = ""
                    ' Each file lookup opens its own connection, because connect was closed when
                    ' its Using block ended above.
                    Using connectr6 As New NpgsqlConnection(GetConnectionStringByName("DefaultConnection"))
                        ' The fotvx row whose dopn equals Session("nfnf") gives put as the file
                        ' name. With no row, put7 stays empty and Button8 reads just "Открыть файл
                        ' ".
                        Dim cmd6 As New NpgsqlCommand("SELECT put FROM fotvx where dopn = " & Str(Session("nfnf")) & ";", connectr6)
                        connectr6.Open()
                        Dim rd6 As NpgsqlDataReader = cmd6.ExecuteReader()
                        If rd6.HasRows Then
                            While rd6.Read()
                                put7 = rd6.GetString(0)
                            End While
                        Else
                            Console.WriteLine("No records returned.")
                        End If
                        rd6.Close() : connectr6.Close()
                    End Using
                    Button8.Text = "Открыть файл " + Trim(put7)
                    Button8.Visible = True
                    SetFocus(Button8)
                Else
                    Button8.Visible = False
                End If
                If Session("nfnfp") > 0 Then
                    Dim put7 As String = ""
                    Using connectr7 As New NpgsqlConnection(GetConnectionStringByName("DefaultConnection"))
                        ' The vxpril row whose nono equals Session("nfnfp") gives pdf as the file
                        ' name shown on Button3.
                        Dim cmd7 As New NpgsqlCommand("SELECT pdf FROM vxpril where nono = " & Str(Session("nfnfp")) & ";", connectr7)
                        connectr7.Open()
                        Dim rd7 As NpgsqlDataReader = cmd7.ExecuteReader()
                        If rd7.HasRows Then
                            While rd7.Read()
                                put7 = rd7.GetString(0)
                            End While
                        Else
                            Console.WriteLine("No records returned.")
                        End If
                        rd7.Close() : connectr7.Close()
                    End Using
                    Button3.Text = "Открыть файл " + Trim(put7)
                    Button3.Visible = True
                    SetFocus(Button3)
                Else
                    Button3.Visible = False
                End If
                If Session("nfnfg") > 0 Then
                    Dim put7 As String = ""
                    Using connectr8 As New NpgsqlConnection(GetConnectionStringByName("DefaultConnection"))
                        ' The avxof row whose dopn equals Session("nfnfg") gives foto1 as the file
                        ' name shown on Button5.
                        Dim cmd8 As New NpgsqlCommand("SELECT foto1 FROM avxof where dopn = " & Str(Session("nfnfg")) & ";", connectr8)
                        connectr8.Open()
                        Dim rd8 As NpgsqlDataReader = cmd8.ExecuteReader()
                        If rd8.HasRows Then
                            While rd8.Read()
                                put7 = rd8.GetString(0)
                            End While
                        Else
                            Console.WriteLine("No records returned.")
                        End If
                        rd8.Close() : connectr8.Close()
                    End Using
                    Button5.Text = "Открыть файл " + Trim(put7)
                    Button5.Visible = True
                    SetFocus(Button5)
                Else
                    Button5.Visible = False
                End If

                ' A URL ending in "aspx", such as ".../Default.aspx", marks the follow-up request
                ' that has no query string. A link such as ".../Default.aspx?id=42" ends in "=42",
                ' so it takes the Else branch, which stores ids and redirects.
                If Right(Request.Url.AbsoluteUri, 4) = "aspx" Then
                    ' Session("nini") above 0 names a vx record by nom. Panel4 is shown for its
                    ' details and Panel3, Panel5 and Panel6 are hidden.
                    If Session("nini") > 0 Then
                        Panel3.Visible = False
                        Panel4.Visible = True
                        Panel5.Visible = False
                        Panel6.Visible = False
                        ' Only the follow-up request reads vx details; the link request never
                        ' reaches this point.
                        Using connresp As New NpgsqlConnection(GetConnectionStringByName("DefaultConnection"))
                            ' The column order of this SELECT fixes the reader indexes below.
                            ' Index 17 is ktr (Boolean) and 18 is period (numeric), and every
                            ' other column is read as text.
                            Dim cmd As New NpgsqlCommand("SELECT nmestonah,datt0,nosit,tip,otpr,Nish,Datish0,Pol,Dop5,tema,Dop6,dapo0,Dresol0,Dop4,Nashin,Nashdat0,dkk0,ktr,period,Dsnk0,Otmet,Mestonah,Dop1,Dop2,Dop3,foto2 FROM vx where nom = " & Str(Session("nini")) & ";", connresp)
                            connresp.Open()
                            Dim rdd As NpgsqlDataReader = cmd.ExecuteReader()
                            If rdd.HasRows Then
                                While rdd.Read()
                                    Console.WriteLine(rdd.GetString(0) & vbTab & rdd.GetString(1) & vbTab & rdd.GetString(2) & vbTab & rdd.GetString(3) & vbTab & rdd.GetString(4) & vbTab & rdd.GetString(5) & vbTab & rdd.GetString(6) & vbTab & rdd.GetString(7) & vbTab & rdd.GetString(8) & vbTab & rdd.GetString(9) & vbTab & rdd.GetString(10) & vbTab & rdd.GetString(11) & vbTab & rdd.GetString(12) & vbTab & rdd.GetString(13) & vbTab & rdd.GetString(14) & vbTab & rdd.GetString(15) & vbTab & rdd.GetString(16) & vbTab & rdd.GetBoolean(17) & vbTab & rdd.GetDecimal(18) & vbTab & rdd.GetString(19) & vbTab & rdd.GetString(20) & vbTab & rdd.GetString(21) & vbTab & rdd.GetString(22) & vbTab & rdd.GetString(23) & vbTab & rdd.GetString(24) & vbTab & rdd.GetString(25))
                                    Nomervx.Text = rdd.GetString(0) : Datvx.Text = rdd.GetString(1) : Nositvx.Text = rdd.GetString(2) : Tipvx.Text = rdd.GetString(3) : Otprvx.Text = rdd.GetString(4) : Nishvx.Text = rdd.GetString(5) : Datishvx.Text = rdd.GetString(6) : Polvx.Text = rdd.GetString(7) : Dop5vx.Text = rdd.GetString(8)
                                    Temavx.Text = rdd.GetString(9) : Dop6vx.Text = rdd.GetString(10) : Dapovx.Text = rdd.GetString(11) : Dresolvx.Text = rdd.GetString(12) : Dop4vx.Text = rdd.GetString(13) : Nashinvx.Text = rdd.GetString(14) : Nashdatvx.Text = rdd.GetString(15) : Dkkvx.Text = rdd.GetString(16)

                                    ' ktr True shows "Да" and False shows "Нет".
                                    If rdd.GetBoolean(17) = True Then : Ktrvx.Text = "Да" : Else : Ktrvx.Text = "Нет" : End If
                                    ' period 0 to 3 map to the four schedule texts. Any other
                                    ' value leaves Periodvx.Text unchanged.
                                    If rdd.GetDecimal(18) = 0 Then : Periodvx.Text = "Разово" : End If
                                    If rdd.GetDecimal(18) = 1 Then : Periodvx.Text = "Ежемесячно" : End If
                                    If rdd.GetDecimal(18) = 2 Then : Periodvx.Text = "Ежеквартально" : End If
                                    If rdd.GetDecimal(18) = 3 Then : Periodvx.Text = "Ежегодно" : End If
                                    Dsnkvx.Text = rdd.GetString(19) : Otmetvx.Text = rdd.GetString(20) : Mestonahvx.Text = rdd.GetString(21) : Dop1vx.Text = rdd.GetString(22) : Dop2vx.Text = rdd.GetString(23) : Dop3vx.Text = rdd.GetString(24)
                                    ' A blank foto2 hides Panel7. Otherwise Button9 names the file
                                    ' and Panel7 is shown.
                                    If Trim(rdd.GetString(25)) = "" Then : Panel7.Visible = False : Else : Button9.Text = "Открыть файл " + Trim(rdd.GetString(25)) : Label1.Text = "Произвольный файл: " : Panel7.Visible = True : End If

                                End While
                            Else
                                Console.WriteLine("No rows found.")
                            End If
                            rdd.Close() : connresp.Close()
                        End Using
                    Else
                        ' A Session("nini") of 0 or unset shows Panel3 and stores an explicit 0 in
                        ' the key.
                        Panel3.Visible = True
                        Panel4.Visible = False
                        Panel5.Visible = False
                        Panel6.Visible = False
                        Session("nini") = 0
                    End If
                Else
                    ' A new link replaces any earlier file choice. All three file keys are cleared
                    ' first, so only the key named by linkKey can be non-zero after this request.
                    Session("nfnf") = 0 : Session("nfnfp") = 0 : Session("nfnfg") = 0
                    ' When restricted is False, the number from the link is stored with no ownership
                    ' check. This matches the lists below, which are not filtered by pop1 to pop5
                    ' in that case.
                    If restricted = False Then
                        ' CInt converts the cleaned value, so "?if=7" stores 7 in Session("nfnf").
                        ' A linkKey other than the four known ones stores nothing, but the request
                        ' still redirects.
                        If linkKey = "id=" Then Session("nini") = CInt(parvv)
                        If linkKey = "if=" Then Session("nfnf") = CInt(parvv)
                        If linkKey = "ip=" Then Session("nfnfp") = CInt(parvv)
                        If linkKey = "ig=" Then Session("nfnfg") = CInt(parvv)

                        ' Response.Redirect with one argument ends the current response, so
                        ' nothing after it runs on this request. The next request arrives at
                        ' Default.aspx and takes the branch above that reads the stored ids.
                        Response.Redirect("Default.aspx")
                    Else
                        ' Here restricted is True, so each id is stored only after a pop1 to pop5
                        ' check. For an id= link, the vx row whose nom equals the link value is
                        ' read directly.
                        If linkKey = "id=" Then
                            Using connresp As New NpgsqlConnection(GetConnectionStringByName("DefaultConnection"))
                                Dim cmd As New NpgsqlCommand("SELECT pop1, pop2, pop3, pop4, pop5 FROM vx where nom = @par;", connresp)
                                ' CDec turns the cleaned link text into the decimal that nom is
                                ' compared with.
                                cmd.Parameters.AddWithValue("@par", CDec(parvv))
                                connresp.Open()
                                Dim rdd As NpgsqlDataReader = cmd.ExecuteReader()
                                If rdd.HasRows Then
                                    While rdd.Read()
                                        Console.WriteLine(rdd.GetString(0) & vbTab & rdd.GetString(1) & vbTab & rdd.GetString(2) & vbTab & rdd.GetString(3) & vbTab & rdd.GetString(4))
                                        ' The id is kept when any of the five pop fields, trimmed,
                                        ' equals the user name in Session("usverr") or the group
                                        ' name in Session("aad"). Otherwise 0 is stored. When no
                                        ' vx row has that nom, Session("nini") is not written and
                                        ' keeps its earlier value.
                                        If Trim(rdd.GetString(0)) = Session("usverr") Or Trim(rdd.GetString(1)) = Session("usverr") Or Trim(rdd.GetString(2)) = Session("usverr") Or Trim(rdd.GetString(3)) = Session("usverr") Or Trim(rdd.GetString(4)) = Session("usverr") Or Trim(rdd.GetString(0)) = Session("aad") Or Trim(rdd.GetString(1)) = Session("aad") Or Trim(rdd.GetString(2)) = Session("aad") Or Trim(rdd.GetString(3)) = Session("aad") Or Trim(rdd.GetString(4)) = Session("aad") Then Session("nini") = CInt(parvv) Else Session("nini") = 0
                                    End While
                                Else
                                    Console.WriteLine("No rows found.")
                                End If
                                rdd.Close() : connresp.Close()
                            End Using
                        End If


                        ' For an if= link the file row is found first, then its record. fotvx.dopn
                        ' equal to the link value gives nnreg, the nom of the vx row whose pop
                        ' fields decide.
                        If linkKey = "if=" Then
                            Using connresp As New NpgsqlConnection(GetConnectionStringByName("DefaultConnection"))
                                Dim nom2 As Decimal
                                Dim cmd As New NpgsqlCommand("SELECT nnreg FROM fotvx where dopn = @par;", connresp)
                                cmd.Parameters.AddWithValue("@par", CDec(parvv))
                                connresp.Open()
                                Dim rdd As NpgsqlDataReader = cmd.ExecuteReader()
                                If rdd.HasRows Then
                                    While rdd.Read()
                                        Console.WriteLine(rdd.GetDecimal(0))
                                        ' nom2 starts at 0. With no fotvx row it stays 0 and the
                                        ' check reads the vx row with nom 0, so Session("nfnf")
                                        ' stays at the 0 set earlier unless such a row exists and
                                        ' matches.
                                        nom2 = rdd.GetDecimal(0)
                                    End While
                                Else
                                    Console.WriteLine("No rows found.")
                                End If
                                rdd.Close()

                                ' The nnreg from the first query, for example 15, becomes the vx
                                ' nom whose pop fields are compared with the user and group names.
                                cmd = New NpgsqlCommand("SELECT pop1, pop2, pop3, pop4, pop5 FROM vx where nom = " & Str(nom2) & ";", connresp)
                                rdd = cmd.ExecuteReader()
                                If rdd.HasRows Then
                                    While rdd.Read()
                                        Console.WriteLine(rdd.GetString(0) & vbTab & rdd.GetString(1) & vbTab & rdd.GetString(2) & vbTab & rdd.GetString(3) & vbTab & rdd.GetString(4))
                                        If Trim(rdd.GetString(0)) = Session("usverr") Or Trim(rdd.GetString(1)) = Session("usverr") Or Trim(rdd.GetString(2)) = Session("usverr") Or Trim(rdd.GetString(3)) = Session("usverr") Or Trim(rdd.GetString(4)) = Session("usverr") Or Trim(rdd.GetString(0)) = Session("aad") Or Trim(rdd.GetString(1)) = Session("aad") Or Trim(rdd.GetString(2)) = Session("aad") Or Trim(rdd.GetString(3)) = Session("aad") Or Trim(rdd.GetString(4)) = Session("aad") Then Session("nfnf") = CInt(parvv) Else Session("nfnf") = 0
                                    End While
                                Else
                                    Console.WriteLine("No rows found.")
                                End If
                                rdd.Close() : connresp.Close()
                            End Using
                        End If

                        ' An ip= link goes through vxpril: the row whose nono equals the link
                        ' value gives nomm, which is the vx record checked.
                        If linkKey = "ip=" Then
                            Using connresp As New NpgsqlConnection(GetConnectionStringByName("DefaultConnection"))
                                Dim nom2 As Decimal
                                Dim cmd As New NpgsqlCommand("SELECT nomm FROM vxpril where nono = @par;", connresp)
                                cmd.Parameters.AddWithValue("@par", CDec(parvv))
                                connresp.Open()
                                Dim rdd As NpgsqlDataReader = cmd.ExecuteReader()
                                If rdd.HasRows Then
                                    While rdd.Read()
                                        Console.WriteLine(rdd.GetDecimal(0))
                                        nom2 = rdd.GetDecimal(0)
                                    End While
                                Else
                                    Console.WriteLine("No rows found.")
                                End If
                                rdd.Close()

                                cmd = New NpgsqlCommand("SELECT pop1, pop2, pop3, pop4, pop5 FROM vx where nom = " & Str(nom2) & ";", connresp)
                                rdd = cmd.ExecuteReader()
                                If rdd.HasRows Then
                                    While rdd.Read()
                                        Console.WriteLine(rdd.GetString(0) & vbTab & rdd.GetString(1) & vbTab & rdd.GetString(2) & vbTab & rdd.GetString(3) & vbTab & rdd.GetString(4))
                                        If Trim(rdd.GetString(0)) = Session("usverr") Or Trim(rdd.GetString(1)) = Session("usverr") Or Trim(rdd.GetString(2)) = Session("usverr") Or Trim(rdd.GetString(3)) = Session("usverr") Or Trim(rdd.GetString(4)) = Session("usverr") Or Trim(rdd.GetString(0)) = Session("aad") Or Trim(rdd.GetString(1)) = Session("aad") Or Trim(rdd.GetString(2)) = Session("aad") Or Trim(rdd.GetString(3)) = Session("aad") Or Trim(rdd.GetString(4)) = Session("aad") Then Session("nfnfp") = CInt(parvv) Else Session("nfnfp") = 0
                                    End While
                                Else
                                    Console.WriteLine("No rows found.")
                                End If
                                rdd.Close() : connresp.Close()
                            End Using
                        End If

                        ' An ig= link goes through avxof: dopn gives nnreg, which is the vx record
                        ' checked.
                        If linkKey = "ig=" Then
                            Using connresp As New NpgsqlConnection(GetConnectionStringByName("DefaultConnection"))
                                Dim nom2 As Decimal
                                Dim cmd As New NpgsqlCommand("SELECT nnreg FROM avxof where dopn = @par;", connresp)
                                cmd.Parameters.AddWithValue("@par", CDec(parvv))
                                connresp.Open()
                                Dim rdd As NpgsqlDataReader = cmd.ExecuteReader()
                                If rdd.HasRows Then
                                    While rdd.Read()
                                        Console.WriteLine(rdd.GetDecimal(0))
                                        nom2 = rdd.GetDecimal(0)
                                    End While
                                Else
                                    Console.WriteLine("No rows found.")
                                End If
                                rdd.Close()

                                cmd = New NpgsqlCommand("SELECT pop1, pop2, pop3, pop4, pop5 FROM vx where nom = " & Str(nom2) & ";", connresp)
                                rdd = cmd.ExecuteReader()
                                If rdd.HasRows Then
                                    While rdd.Read()
                                        Console.WriteLine(rdd.GetString(0) & vbTab & rdd.GetString(1) & vbTab & rdd.GetString(2) & vbTab & rdd.GetString(3) & vbTab & rdd.GetString(4))
                                        If Trim(rdd.GetString(0)) = Session("usverr") Or Trim(rdd.GetString(1)) = Session("usverr") Or Trim(rdd.GetString(2)) = Session("usverr") Or Trim(rdd.GetString(3)) = Session("usverr") Or Trim(rdd.GetString(4)) = Session("usverr") Or Trim(rdd.GetString(0)) = Session("aad") Or Trim(rdd.GetString(1)) = Session("aad") Or Trim(rdd.GetString(2)) = Session("aad") Or Trim(rdd.GetString(3)) = Session("aad") Or Trim(rdd.GetString(4)) = Session("aad") Then Session("nfnfg") = CInt(parvv) Else Session("nfnfg") = 0
                                    End While
                                Else
                                    Console.WriteLine("No rows found.")
                                End If
                                rdd.Close() : connresp.Close()
                            End Using
                        End If

                        ' This redirect runs for every restricted link, whatever linkKey held, so
                        ' the stored ids are always read on the next request.
                        Response.Redirect("Default.aspx")
                    End If
                End If
            End If

            ' Outgoing branch: same flow as the incoming one, with ish records keyed by nomis and
            ' Panel5 for details. Two file kinds appear here: fotis on Button1 and aisof on
            ' Button6.
            If DropDownList1.SelectedValue = "Исходящие" Then
                If Session("nfnf") > 0 Then
                    Dim put7 As String = ""
                    Using connectr6 As New NpgsqlConnection(GetConnectionStringByName("DefaultConnection"))
                        Dim cmd6 As New NpgsqlCommand("SELECT put FROM fotis where dopn = " & Str(Session("nfnf")) & ";", connectr6)
                        connectr6.Open()
                        Dim rd6 As NpgsqlDataReader = cmd6.ExecuteReader()
                        If rd6.HasRows Then
                            While rd6.Read()
                                put7 = rd6.GetString(0)
                            End While
                        Else
                            Console.WriteLine("No records returned.")
                        End If
                        rd6.Close() : connectr6.Close()
                    End Using
                    Button1.Text = "Открыть файл " + Trim(put7)
                    Button1.Visible = True
                    SetFocus(Button1)
                Else
                    Button1.Visible = False
                End If
                If Session("nfnfg") > 0 Then
                    Dim put7 As String = ""
                    Using connectr8 As New NpgsqlConnection(GetConnectionStringByName("DefaultConnection"))
                        Dim cmd8 As New NpgsqlCommand("SELECT foto1 FROM aisof where dopn = " & Str(Session("nfnfg")) & ";", connectr8)
                        connectr8.Open()
                        Dim rd8 As NpgsqlDataReader = cmd8.ExecuteReader()
                        If rd8.HasRows Then
                            While rd8.Read()
                                put7 = rd8.GetString(0)
                            End While
                        Else
                            Console.WriteLine("No records returned.")
                        End If
                        rd8.Close() : connectr8.Close()
                    End Using
                    Button6.Text = "Открыть файл " + Trim(put7)
                    Button6.Visible = True
                    SetFocus(Button6)
                Else
                    Button6.Visible = False
                End If
                If Right(Request.Url.AbsoluteUri, 4) = "aspx" Then
                    If Session("nini") > 0 Then
                        Panel3.Visible = False
                        Panel4.Visible = False
                        Panel5.Visible = True
                        Panel6.Visible = False
                        Using connresp As New NpgsqlConnection(GetConnectionStringByName("DefaultConnection"))
                            ' Reader indexes follow this SELECT. Index 15 is kon (Boolean), 16 is
                            ' period (numeric), 22 to 25 are doppol1 to doppol4, and every other
                            ' column is read as text.
                            Dim cmd As New NpgsqlCommand("SELECT nmestonah,datt0,vxnom,dvxo0,nosit,tip,pol,nvxpol,dpol0,otprav,ispol,namdok,tema,Mestonah,dsk0,kon,period,datisp0,Dop1,Dop2,Dop3,foto2,doppol1,doppol2,doppol3,doppol4 FROM ish where nomis = " & Str(Session("nini")) & ";", connresp)
                            connresp.Open()
                            Dim rdd As NpgsqlDataReader = cmd.ExecuteReader()
                            If rdd.HasRows Then
                                While rdd.Read()
                                    Console.WriteLine(rdd.GetString(0) & vbTab & rdd.GetString(1) & vbTab & rdd.GetString(2) & vbTab & rdd.GetString(3) & vbTab & rdd.GetString(4) & vbTab & rdd.GetString(5) & vbTab & rdd.GetString(6) & vbTab & rdd.GetString(7) & vbTab & rdd.GetString(8) & vbTab & rdd.GetString(9) & vbTab & rdd.GetString(10) & vbTab & rdd.GetString(11) & vbTab & rdd.GetString(12) & vbTab & rdd.GetString(13) & vbTab & rdd.GetString(14) & vbTab & rdd.GetBoolean(15) & vbTab & rdd.GetDecimal(16) & vbTab & rdd.GetString(17) & vbTab & rdd.GetString(18) & vbTab & rdd.GetString(19) & vbTab & rdd.GetString(20) & vbTab & rdd.GetString(21) & vbTab & rdd.GetString(22) & vbTab & rdd.GetString(23) & vbTab & rdd.GetString(24) & vbTab & rdd.GetString(25))
                                    Nomeris.Text = rdd.GetString(0)
                                    Datis.Text = rdd.GetString(1)
                                    Nomvxis.Text = rdd.GetString(2)
                                    Datvxis.Text = rdd.GetString(3)
                                    Nositis.Text = rdd.GetString(4)
                                    Tipis.Text = rdd.GetString(5)
                                    ' Polis joins pol with each non-blank doppol1 to doppol4,
                                    ' trimmed and separated by ", ". For example, pol "A", doppol1
                                    ' "B", doppol2 "" and doppol3 "C" give "A, B, C".
                                    Dim pol1s As String = Trim(rdd.GetString(6))
                                    If Trim(rdd.GetString(22)) = "" Then Else pol1s = pol1s + ", " + Trim(rdd.GetString(22))
                                    If Trim(rdd.GetString(23)) = "" Then Else pol1s = pol1s + ", " + Trim(rdd.GetString(23))
                                    If Trim(rdd.GetString(24)) = "" Then Else pol1s = pol1s + ", " + Trim(rdd.GetString(24))
                                    If Trim(rdd.GetString(25)) = "" Then Else pol1s = pol1s + ", " + Trim(rdd.GetString(25))
                                    Polis.Text = pol1s
                                    Nvxpolis.Text = rdd.GetString(7)
                                    Dpolis.Text = rdd.GetString(8)
                                    Otpravis.Text = rdd.GetString(9)
                                    Ispolis.Text = rdd.GetString(10)
                                    Namdokis.Text = rdd.GetString(11)
                                    Temais.Text = rdd.GetString(12)
                                    Mestonahis.Text = rdd.GetString(13)
                                    Dskis.Text = rdd.GetString(14)
                                    If rdd.GetBoolean(15) = True Then : Konis.Text = "Да" : Else : Konis.Text = "Нет" : End If
                                    If rdd.GetDecimal(16) = 0 Then : Periodis.Text = "Разово" : End If
                                    If rdd.GetDecimal(16) = 1 Then : Periodis.Text = "Ежемесячно" : End If
                                    If rdd.GetDecimal(16) = 2 Then : Periodis.Text = "Ежеквартально" : End If
                                    If rdd.GetDecimal(16) = 3 Then : Periodis.Text = "Ежегодно" : End If
                                    Datispis.Text = rdd.GetString(17)
                                    Dop1is.Text = rdd.GetString(18)
                                    Dop2is.Text = rdd.GetString(19)
                                    Dop3is.Text = rdd.GetString(20)
                                    ' A blank foto2 hides Panel8. Otherwise Button10 names the
                                    ' file.
                                    If Trim(rdd.GetString(21)) = "" Then : Panel8.Visible = False : Else : Button10.Text = "Открыть файл " + Trim(rdd.GetString(21)) : Label2.Text = "Произвольный файл: " : Panel8.Visible = True : End If

                                End While
                            Else
                                Console.WriteLine("No rows found.")
                            End If
                            rdd.Close() : connresp.Close()
                        End Using
                    Else
                        Panel3.Visible = True
                        Panel4.Visible = False
                        Panel5.Visible = False
                        Panel6.Visible = False
                        Session("nini") = 0
                    End If
                Else
                    ' Only nfnf and nfnfg are cleared and set in this branch. An ip= link stores
                    ' nothing here, and Session("nfnfp") keeps its value.
                    Session("nfnf") = 0 : Session("nfnfg") = 0

                    If restricted = False Then
                        If linkKey = "id=" Then Session("nini") = CInt(parvv)
                        If linkKey = "if=" Then Session("nfnf") = CInt(parvv)
                        If linkKey = "ig=" Then Session("nfnfg") = CInt(parvv)

                        Response.Redirect("Default.aspx")
                    Else
                        If linkKey = "id=" Then
                            Using connresp As New NpgsqlConnection(GetConnectionStringByName("DefaultConnection"))
                                ' Ownership of an outgoing record is read from ish by nomis, with
                                ' the same pop1 to pop5 test as for incoming records.
                                Dim cmd As New NpgsqlCommand("SELECT pop1, pop2, pop3, pop4, pop5 FROM ish where nomis = @par;", connresp)
                                cmd.Parameters.AddWithValue("@par", CDec(parvv))
                                connresp.Open()
                                Dim rdd As NpgsqlDataReader = cmd.ExecuteReader()
                                If rdd.HasRows Then
                                    While rdd.Read()
                                        Console.WriteLine(rdd.GetString(0) & vbTab & rdd.GetString(1) & vbTab & rdd.GetString(2) & vbTab & rdd.GetString(3) & vbTab & rdd.GetString(4))
                                        If Trim(rdd.GetString(0)) = Session("usverr") Or Trim(rdd.GetString(1)) = Session("usverr") Or Trim(rdd.GetString(2)) = Session("usverr") Or Trim(rdd.GetString(3)) = Session("usverr") Or Trim(rdd.GetString(4)) = Session("usverr") Or Trim(rdd.GetString(0)) = Session("aad") Or Trim(rdd.GetString(1)) = Session("aad") Or Trim(rdd.GetString(2)) = Session("aad") Or Trim(rdd.GetString(3)) = Session("aad") Or Trim(rdd.GetString(4)) = Session("aad") Then Session("nini") = CInt(parvv) Else Session("nini") = 0
                                    End While
                                Else
                                    Console.WriteLine("No rows found.")
                                End If
                                rdd.Close() : connresp.Close()
                            End Using
                        End If

                        If linkKey = "if=" Then
                            Using connresp As New NpgsqlConnection(GetConnectionStringByName("DefaultConnection"))
                                Dim nom2 As Decimal
                                ' fotis.dopn gives nnreg, the nomis of the ish record whose pop
                                ' fields decide. With no fotis row, nom2 stays 0.
                                Dim cmd As New NpgsqlCommand("SELECT nnreg FROM fotis where dopn = @par;", connresp)
                                cmd.Parameters.AddWithValue("@par", CDec(parvv))
                                connresp.Open()
                                Dim rdd As NpgsqlDataReader = cmd.ExecuteReader()
                                If rdd.HasRows Then
                                    While rdd.Read()
                                        Console.WriteLine(rdd.GetDecimal(0))
                                        nom2 = rdd.GetDecimal(0)
                                    End While
                                Else
                                    Console.WriteLine("No rows found.")
                                End If
                                rdd.Close()

                                cmd = New NpgsqlCommand("SELECT pop1, pop2, pop3, pop4, pop5 FROM ish where nomis = " & Str(nom2) & ";", connresp)
                                rdd = cmd.ExecuteReader()
                                If rdd.HasRows Then
                                    While rdd.Read()
                                        Console.WriteLine(rdd.GetString(0) & vbTab & rdd.GetString(1) & vbTab & rdd.GetString(2) & vbTab & rdd.GetString(3) & vbTab & rdd.GetString(4))
                                        If Trim(rdd.GetString(0)) = Session("usverr") Or Trim(rdd.GetString(1)) = Session("usverr") Or Trim(rdd.GetString(2)) = Session("usverr") Or Trim(rdd.GetString(3)) = Session("usverr") Or Trim(rdd.GetString(4)) = Session("usverr") Or Trim(rdd.GetString(0)) = Session("aad") Or Trim(rdd.GetString(1)) = Session("aad") Or Trim(rdd.GetString(2)) = Session("aad") Or Trim(rdd.GetString(3)) = Session("aad") Or Trim(rdd.GetString(4)) = Session("aad") Then Session("nfnf") = CInt(parvv) Else Session("nfnf") = 0
                                    End While
                                Else
                                    Console.WriteLine("No rows found.")
                                End If
                                rdd.Close() : connresp.Close()
                            End Using
                        End If

                        If linkKey = "ig=" Then
                            Using connresp As New NpgsqlConnection(GetConnectionStringByName("DefaultConnection"))
                                Dim nom2 As Decimal
                                ' aisof is matched on dopn in the same way, giving the ish nomis
                                ' to check.
                                Dim cmd As New NpgsqlCommand("SELECT nnreg FROM aisof where dopn = @par;", connresp)
                                cmd.Parameters.AddWithValue("@par", CDec(parvv))
                                connresp.Open()
                                Dim rdd As NpgsqlDataReader = cmd.ExecuteReader()
                                If rdd.HasRows Then
                                    While rdd.Read()
                                        Console.WriteLine(rdd.GetDecimal(0))
                                        nom2 = rdd.GetDecimal(0)
                                    End While
                                Else
                                    Console.WriteLine("No rows found.")
                                End If
                                rdd.Close()

                                cmd = New NpgsqlCommand("SELECT pop1, pop2, pop3, pop4, pop5 FROM ish where nomis = " & Str(nom2) & ";", connresp)
                                rdd = cmd.ExecuteReader()
                                If rdd.HasRows Then
                                    While rdd.Read()
                                        Console.WriteLine(rdd.GetString(0) & vbTab & rdd.GetString(1) & vbTab & rdd.GetString(2) & vbTab & rdd.GetString(3) & vbTab & rdd.GetString(4))
                                        If Trim(rdd.GetString(0)) = Session("usverr") Or Trim(rdd.GetString(1)) = Session("usverr") Or Trim(rdd.GetString(2)) = Session("usverr") Or Trim(rdd.GetString(3)) = Session("usverr") Or Trim(rdd.GetString(4)) = Session("usverr") Or Trim(rdd.GetString(0)) = Session("aad") Or Trim(rdd.GetString(1)) = Session("aad") Or Trim(rdd.GetString(2)) = Session("aad") Or Trim(rdd.GetString(3)) = Session("aad") Or Trim(rdd.GetString(4)) = Session("aad") Then Session("nfnfg") = CInt(parvv) Else Session("nfnfg") = 0
                                    End While
                                Else
                                    Console.WriteLine("No rows found.")
                                End If
                                rdd.Close() : connresp.Close()
                            End Using
                        End If

                        Response.Redirect("Default.aspx")
                    End If
                End If
            End If

            ' Internal branch: vnu records keyed by nomis, Panel6 for details, and three file
            ' kinds: fotvnu on Button2, vnpril on Button4 and avnof on Button7.
            If DropDownList1.SelectedValue = "Внутренние" Then
                If Session("nfnf") > 0 Then
                    Dim put7 As String = ""
                    Using connectr6 As New NpgsqlConnection(GetConnectionStringByName("DefaultConnection"))
                        Dim cmd6 As New NpgsqlCommand("SELECT put FROM fotvnu where dopn = " & Str(Session("nfnf")) & ";", connectr6)
                        connectr6.Open()
                        Dim rd6 As NpgsqlDataReader = cmd6.ExecuteReader()
                        If rd6.HasRows Then
                            While rd6.Read()
                                put7 = rd6.GetString(0)
                            End While
                        Else
                            Console.WriteLine("No records returned.")
                        End If
                        rd6.Close() : connectr6.Close()
                    End Using
                    Button2.Text = "Открыть файл " + Trim(put7)
                    Button2.Visible = True
                    SetFocus(Button2)
                Else
                    Button2.Visible = False
                End If
                If Session("nfnfp") > 0 Then
                    Dim put7 As String = ""
                    Using connectr7 As New NpgsqlConnection(GetConnectionStringByName("DefaultConnection"))
                        Dim cmd7 As New NpgsqlCommand("SELECT pdf FROM vnpril where nono = " & Str(Session("nfnfp")) & ";", connectr7)
                        connectr7.Open()
                        Dim rd7 As NpgsqlDataReader = cmd7.ExecuteReader()
                        If rd7.HasRows Then
                            While rd7.Read()
                                put7 = rd7.GetString(0)
                            End While
                        Else
                            Console.WriteLine("No records returned.")
                        End If
                        rd7.Close() : connectr7.Close()
                    End Using
                    Button4.Text = "Открыть файл " + Trim(put7)
                    Button4.Visible = True
                    SetFocus(Button4)
                Else
                    Button4.Visible = False
                End If
                If Session("nfnfg") > 0 Then
                    Dim put7 As String = ""
                    Using connectr8 As New NpgsqlConnection(GetConnectionStringByName("DefaultConnection"))
                        Dim cmd8 As New NpgsqlCommand("SELECT foto1 FROM avnof where dopn = " & Str(Session("nfnfg")) & ";", connectr8)
                        connectr8.Open()
                        Dim rd8 As NpgsqlDataReader = cmd8.ExecuteReader()
                        If rd8.HasRows Then
                            While rd8.Read()
                                put7 = rd8.GetString(0)
                            End While
                        Else
                            Console.WriteLine("No records returned.")
                        End If
                        rd8.Close() : connectr8.Close()
                    End Using
                    Button7.Text = "Открыть файл " + Trim(put7)
                    Button7.Visible = True
                    SetFocus(Button7)
                Else
                    Button7.Visible = False
                End If

                If Right(Request.Url.AbsoluteUri, 4) = "aspx" Then
                    If Session("nini") > 0 Then
                        Panel3.Visible = False
                        Panel4.Visible = False
                        Panel5.Visible = False
                        Panel6.Visible = True
                        Using connresp As New NpgsqlConnection(GetConnectionStringByName("DefaultConnection"))
                            ' Reader indexes follow this SELECT. Index 12 is kon (Boolean), 13 is
                            ' period (numeric) and 19 is poluch, and every other column is read as
                            ' text.
                            Dim cmd As New NpgsqlCommand("SELECT nmestonah,datt0,vxnom,tip,pol,otprav,ispol,dapo0,nosit,tema,Mestonah,dsk0,kon,period,datisp0,Dop1,Dop2,Dop3,foto2,poluch FROM vnu where nomis = " & Str(Session("nini")) & ";", connresp)
                            connresp.Open()
                            Dim rdd As NpgsqlDataReader = cmd.ExecuteReader()
                            If rdd.HasRows Then
                                While rdd.Read()
                                    Console.WriteLine(rdd.GetString(0) & vbTab & rdd.GetString(1) & vbTab & rdd.GetString(2) & vbTab & rdd.GetString(3) & vbTab & rdd.GetString(4) & vbTab & rdd.GetString(5) & vbTab & rdd.GetString(6) & vbTab & rdd.GetString(7) & vbTab & rdd.GetString(8) & vbTab & rdd.GetString(9) & vbTab & rdd.GetString(10) & vbTab & rdd.GetString(11) & vbTab & rdd.GetBoolean(12) & vbTab & rdd.GetDecimal(13) & vbTab & rdd.GetString(14) & vbTab & rdd.GetString(15) & vbTab & rdd.GetString(16) & vbTab & rdd.GetString(17) & vbTab & rdd.GetString(18) & vbTab & rdd.GetString(19))
                                    Nomervnu.Text = rdd.GetString(0)
                                    Datvnu.Text = rdd.GetString(1)
                                    Dopnomvnu.Text = rdd.GetString(2)
                                    Tipvnu.Text = rdd.GetString(3)
                                    ' Polvnu takes poluch (index 19) and Rasprvnu takes pol (index
                                    ' 4), so these two labels do not follow column order.
                                    Polvnu.Text = rdd.GetString(19)
                                    Rasprvnu.Text = rdd.GetString(4)
                                    Otpravvn.Text = rdd.GetString(5)
                                    Ispolvn.Text = rdd.GetString(6)
                                    Dapovn.Text = rdd.GetString(7)
                                    Nositvn.Text = rdd.GetString(8)
                                    Temavn.Text = rdd.GetString(9)
                                    Mestonahvn.Text = rdd.GetString(10)
                                    Dskvn.Text = rdd.GetString(11)
                                    If rdd.GetBoolean(12) = True Then : Konvn.Text = "Да" : Else : Konvn.Text = "Нет" : End If
                                    If rdd.GetDecimal(13) = 0 Then : Periodvn.Text = "Разово" : End If
                                    If rdd.GetDecimal(13) = 1 Then : Periodvn.Text = "Ежемесячно" : End If
                                    If rdd.GetDecimal(13) = 2 Then : Periodvn.Text = "Ежеквартально" : End If
                                    If rdd.GetDecimal(13) = 3 Then : Periodvn.Text = "Ежегодно" : End If
                                    Datispvn.Text = rdd.GetString(14)
                                    Dop1vn.Text = rdd.GetString(15)
                                    Dop2vn.Text = rdd.GetString(16)
                                    Dop3vn.Text = rdd.GetString(17)
                                    ' A blank foto2 hides Panel9. Otherwise Button11 names the
                                    ' file.
                                    If Trim(rdd.GetString(18)) = "" Then : Panel9.Visible = False : Else : Button11.Text = "Открыть файл " + Trim(rdd.GetString(18)) : Label3.Text = "Произвольный файл: " : Panel9.Visible = True : End If

                                End While
                            Else
                                Console.WriteLine("No rows found.")
                            End If
                            rdd.Close() : connresp.Close()
                        End Using
                    Else
                        Panel3.Visible = True
                        Panel4.Visible = False
                        Panel5.Visible = False
                        Panel6.Visible = False
                        Session("nini") = 0
                    End If
                Else
                    ' As for incoming records, all three file keys are cleared before the one
                    ' named by linkKey is set.
                    Session("nfnf") = 0 : Session("nfnfp") = 0 : Session("nfnfg") = 0
                    If restricted = False Then
                        If linkKey = "id=" Then Session("nini") = CInt(parvv)
                        If linkKey = "if=" Then Session("nfnf") = CInt(parvv)
                        If linkKey = "ip=" Then Session("nfnfp") = CInt(parvv)
                        If linkKey = "ig=" Then Session("nfnfg") = CInt(parvv)

                        Response.Redirect("Default.aspx")
                    Else
                        If linkKey = "id=" Then
                            Using connresp As New NpgsqlConnection(GetConnectionStringByName("DefaultConnection"))
                                ' The internal record is checked in vnu by nomis, with the same
                                ' pop1 to pop5 test as the other types.
                                Dim cmd As New NpgsqlCommand("SELECT pop1, pop2, pop3, pop4, pop5 FROM vnu where nomis = @par;", connresp)
                                cmd.Parameters.AddWithValue("@par", CDec(parvv))
                                connresp.Open()
                                Dim rdd As NpgsqlDataReader = cmd.ExecuteReader()
                                If rdd.HasRows Then
                                    While rdd.Read()
                                        Console.WriteLine(rdd.GetString(0) & vbTab & rdd.GetString(1) & vbTab & rdd.GetString(2) & vbTab & rdd.GetString(3) & vbTab & rdd.GetString(4))
                                        If Trim(rdd.GetString(0)) = Session("usverr") Or Trim(rdd.GetString(1)) = Session("usverr") Or Trim(rdd.GetString(2)) = Session("usverr") Or Trim(rdd.GetString(3)) = Session("usverr") Or Trim(rdd.GetString(4)) = Session("usverr") Or Trim(rdd.GetString(0)) = Session("aad") Or Trim(rdd.GetString(1)) = Session("aad") Or Trim(rdd.GetString(2)) = Session("aad") Or Trim(rdd.GetString(3)) = Session("aad") Or Trim(rdd.GetString(4)) = Session("aad") Then Session("nini") = CInt(parvv) Else Session("nini") = 0
                                    End While
                                Else
                                    Console.WriteLine("No rows found.")
                                End If
                                rdd.Close() : connresp.Close()
                            End Using
                        End If

                        If linkKey = "if=" Then
                            Using connresp As New NpgsqlConnection(GetConnectionStringByName("DefaultConnection"))
                                Dim nom2 As Decimal
                                ' fotvnu.dopn gives nnreg, which is the vnu nomis to check.
                                Dim cmd As New NpgsqlCommand("SELECT nnreg FROM fotvnu where dopn = @par;", connresp)
                                cmd.Parameters.AddWithValue("@par", CDec(parvv))
                                connresp.Open()
                                Dim rdd As NpgsqlDataReader = cmd.ExecuteReader()
                                If rdd.HasRows Then
                                    While rdd.Read()
                                        Console.WriteLine(rdd.GetDecimal(0))
                                        nom2 = rdd.GetDecimal(0)
                                    End While
                                Else
                                    Console.WriteLine("No rows found.")
                                End If
                                rdd.Close()

                                cmd = New NpgsqlCommand("SELECT pop1, pop2, pop3, pop4, pop5 FROM vnu where nomis = " & Str(nom2) & ";", connresp)
                                rdd = cmd.ExecuteReader()
                                If rdd.HasRows Then
                                    While rdd.Read()
                                        Console.WriteLine(rdd.GetString(0) & vbTab & rdd.GetString(1) & vbTab & rdd.GetString(2) & vbTab & rdd.GetString(3) & vbTab & rdd.GetString(4))
                                        If Trim(rdd.GetString(0)) = Session("usverr") Or Trim(rdd.GetString(1)) = Session("usverr") Or Trim(rdd.GetString(2)) = Session("usverr") Or Trim(rdd.GetString(3)) = Session("usverr") Or Trim(rdd.GetString(4)) = Session("usverr") Or Trim(rdd.GetString(0)) = Session("aad") Or Trim(rdd.GetString(1)) = Session("aad") Or Trim(rdd.GetString(2)) = Session("aad") Or Trim(rdd.GetString(3)) = Session("aad") Or Trim(rdd.GetString(4)) = Session("aad") Then Session("nfnf") = CInt(parvv) Else Session("nfnf") = 0
                                    End While
                                Else
                                    Console.WriteLine("No rows found.")
                                End If
                                rdd.Close() : connresp.Close()
                            End Using
                        End If

                        If linkKey = "ip=" Then
                            Using connresp As New NpgsqlConnection(GetConnectionStringByName("DefaultConnection"))
                                Dim nom2 As Decimal
                                ' vnpril.nono gives nomm, which is the vnu nomis to check.
                                Dim cmd As New NpgsqlCommand("SELECT nomm FROM vnpril where nono = @par;", connresp)
                                cmd.Parameters.AddWithValue("@par", CDec(parvv))
                                connresp.Open()
                                Dim rdd As NpgsqlDataReader = cmd.ExecuteReader()
                                If rdd.HasRows Then
                                    While rdd.Read()
                                        Console.WriteLine(rdd.GetDecimal(0))
                                        nom2 = rdd.GetDecimal(0)
                                    End While
                                Else
                                    Console.WriteLine("No rows found.")
                                End If
                                rdd.Close()

                                cmd = New NpgsqlCommand("SELECT pop1, pop2, pop3, pop4, pop5 FROM vnu where nomis = " & Str(nom2) & ";", connresp)
                                rdd = cmd.ExecuteReader()
                                If rdd.HasRows Then
                                    While rdd.Read()
                                        Console.WriteLine(rdd.GetString(0) & vbTab & rdd.GetString(1) & vbTab & rdd.GetString(2) & vbTab & rdd.GetString(3) & vbTab & rdd.GetString(4))
                                        If Trim(rdd.GetString(0)) = Session("usverr") Or Trim(rdd.GetString(1)) = Session("usverr") Or Trim(rdd.GetString(2)) = Session("usverr") Or Trim(rdd.GetString(3)) = Session("usverr") Or Trim(rdd.GetString(4)) = Session("usverr") Or Trim(rdd.GetString(0)) = Session("aad") Or Trim(rdd.GetString(1)) = Session("aad") Or Trim(rdd.GetString(2)) = Session("aad") Or Trim(rdd.GetString(3)) = Session("aad") Or Trim(rdd.GetString(4)) = Session("aad") Then Session("nfnfp") = CInt(parvv) Else Session("nfnfp") = 0
                                    End While
                                Else
                                    Console.WriteLine("No rows found.")
                                End If
                                rdd.Close() : connresp.Close()
                            End Using
                        End If

                        If linkKey = "ig=" Then
                            Using connresp As New NpgsqlConnection(GetConnectionStringByName("DefaultConnection"))
                                Dim nom2 As Decimal
                                ' avnof.dopn gives nnreg, which is the vnu nomis to check.
                                Dim cmd As New NpgsqlCommand("SELECT nnreg FROM avnof where dopn = @par;", connresp)
                                cmd.Parameters.AddWithValue("@par", CDec(parvv))
                                connresp.Open()
                                Dim rdd As NpgsqlDataReader = cmd.ExecuteReader()
                                If rdd.HasRows Then
                                    While rdd.Read()
                                        Console.WriteLine(rdd.GetDecimal(0))
                                        nom2 = rdd.GetDecimal(0)
                                    End While
                                Else
                                    Console.WriteLine("No rows found.")
                                End If
                                rdd.Close()

                                cmd = New NpgsqlCommand("SELECT pop1, pop2, pop3, pop4, pop5 FROM vnu where nomis = " & Str(nom2) & ";", connresp)
                                rdd = cmd.ExecuteReader()
                                If rdd.HasRows Then
                                    While rdd.Read()
                                        Console.WriteLine(rdd.GetString(0) & vbTab & rdd.GetString(1) & vbTab & rdd.GetString(2) & vbTab & rdd.GetString(3) & vbTab & rdd.GetString(4))
                                        If Trim(rdd.GetString(0)) = Session("usverr") Or Trim(rdd.GetString(1)) = Session("usverr") Or Trim(rdd.GetString(2)) = Session("usverr") Or Trim(rdd.GetString(3)) = Session("usverr") Or Trim(rdd.GetString(4)) = Session("usverr") Or Trim(rdd.GetString(0)) = Session("aad") Or Trim(rdd.GetString(1)) = Session("aad") Or Trim(rdd.GetString(2)) = Session("aad") Or Trim(rdd.GetString(3)) = Session("aad") Or Trim(rdd.GetString(4)) = Session("aad") Then Session("nfnfg") = CInt(parvv) Else Session("nfnfg") = 0
                                    End While
                                Else
                                    Console.WriteLine("No rows found.")
                                End If
                                rdd.Close() : connresp.Close()
                            End Using
                        End If

                        ' This redirect runs for every restricted internal link, so the next
                        ' request reads the stored ids.
                        Response.Redirect("Default.aspx")
                    End If
                End If
            End If

            ' With no type selected, as when every type was removed for lack of rights, the record
            ' is cleared, and a page opened with a query string reloads without it.
            If DropDownList1.SelectedValue = "" Then
                ' Plain Default.aspx has no query string, so the redirected request does not
                ' redirect again and no loop forms.
                Session("nini") = 0
                If Request.QueryString.Count > 0 Then Response.Redirect("Default.aspx")
            End If

            ' Session("filter") holds the filter from an earlier request. On a first load it is
            ' put back into DropDownList3 only if it is one of the four known values.
            filt = Session("filter")
            If IsPostBack = False Then
                If filt = "Все" Or filt = "Не исполненные" Or filt = "На контроле" Or filt = "Исполненные" Then
                    DropDownList3.SelectedValue = filt
                End If
            End If

            ' An empty or unset Session("serr") means there is no search, and the list queries
            ' follow the DropDownList3 filter. Otherwise the search queries are used and the
            ' filter is ignored. Only the SelectCommand text is chosen here.
            If Session("serr") = "" Then
                ' If DropDownList3 holds none of the four filter values, none of the three
                ' commands is changed on this request.
                If DropDownList3.SelectedValue = "Все" Then
                    If restricted = False Then
                        ' Each list query adds three computed columns. datt and dkk (dsk for ish
                        ' and vnu) turn DD.MM.YYYY text into dates and map an empty string to
                        ' 01.01.1900, so to_date never receives empty text and such rows sort
                        ' before real dates. nmm is nmestonah as a number. With restricted False,
                        ' every row of organization @bassa is listed, newest number first.
                        SqlDataSource1.SelectCommand = "SELECT *, (CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, (CASE WHEN  dkk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dkk0, 'DD.MM.YYYY') END) AS dkk, to_number(nmestonah, '9999999999') AS nmm FROM vx WHERE org= @bassa ORDER BY nom DESC"
                        SqlDataSource2.SelectCommand = "SELECT *, (CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, (CASE WHEN  dsk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dsk0, 'DD.MM.YYYY') END) AS dsk, to_number(nmestonah, '9999999999') AS nmm FROM ish WHERE org= @bassa ORDER BY nomis DESC"
                        SqlDataSource3.SelectCommand = "SELECT *, (CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, (CASE WHEN  dsk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dsk0, 'DD.MM.YYYY') END) AS dsk, to_number(nmestonah, '9999999999') AS nmm FROM vnu WHERE org= @bassa ORDER BY nomis DESC"
                    Else
                        ' Restricted users see only rows where one of pop1 to pop5 equals @uusa or
                        ' @adda. The ten alternatives sit in parentheses so that org = @bassa
                        ' applies to all of them; without the parentheses, AND would bind only to
                        ' the first.
                        SqlDataSource1.SelectCommand = "SELECT *, (CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, (CASE WHEN  dkk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dkk0, 'DD.MM.YYYY') END) AS dkk, to_number(nmestonah, '9999999999') AS nmm FROM vx WHERE org= @bassa and (pop1= @uusa or pop2= @uusa or pop3= @uusa or pop4= @uusa or pop5= @uusa or pop1= @adda or pop2= @adda or pop3= @adda or pop4= @adda or pop5= @adda) ORDER BY nom DESC"
                        SqlDataSource2.SelectCommand = "SELECT *, (CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, (CASE WHEN  dsk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dsk0, 'DD.MM.YYYY') END) AS dsk, to_number(nmestonah, '9999999999') AS nmm FROM ish WHERE org= @bassa and (pop1= @uusa or pop2= @uusa or pop3= @uusa or pop4= @uusa or pop5= @uusa or pop1= @adda or pop2= @adda or pop3= @adda or pop4= @adda or pop5= @adda) ORDER BY nomis DESC"
                        SqlDataSource3.SelectCommand = "SELECT *, (CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, (CASE WHEN  dsk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dsk0, 'DD.MM.YYYY') END) AS dsk, to_number(nmestonah, '9999999999') AS nmm FROM vnu WHERE org= @bassa and (pop1= @uusa or pop2= @uusa or pop3= @uusa or pop4= @uusa or pop5= @uusa or pop1= @adda or pop2= @adda or pop3= @adda or pop4= @adda or pop5= @adda) ORDER BY nomis DESC"
                    End If
                End If

                ' The "Не исполненные" filter keeps incoming rows with empty dsnk0 and outgoing
                ' and internal rows with empty datisp0.
                If DropDownList3.SelectedValue = "Не исполненные" Then
                    If restricted = False Then
                        SqlDataSource1.SelectCommand = "SELECT *, (CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, (CASE WHEN  dkk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dkk0, 'DD.MM.YYYY') END) AS dkk, to_number(nmestonah, '9999999999') AS nmm FROM vx WHERE dsnk0='' and org= @bassa ORDER BY nom DESC"
                        SqlDataSource2.SelectCommand = "SELECT *, (CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, (CASE WHEN  dsk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dsk0, 'DD.MM.YYYY') END) AS dsk, to_number(nmestonah, '9999999999') AS nmm FROM ish WHERE datisp0='' and org= @bassa ORDER BY nomis DESC"
                        SqlDataSource3.SelectCommand = "SELECT *, (CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, (CASE WHEN  dsk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dsk0, 'DD.MM.YYYY') END) AS dsk, to_number(nmestonah, '9999999999') AS nmm FROM vnu WHERE datisp0='' and org= @bassa ORDER BY nomis DESC"
                    Else
                        SqlDataSource1.SelectCommand = "SELECT *, (CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, (CASE WHEN  dkk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dkk0, 'DD.MM.YYYY') END) AS dkk, to_number(nmestonah, '9999999999') AS nmm FROM vx WHERE dsnk0='' and org= @bassa and (pop1= @uusa or pop2= @uusa or pop3= @uusa or pop4= @uusa or pop5= @uusa or pop1= @adda or pop2= @adda or pop3= @adda or pop4= @adda or pop5= @adda) ORDER BY nom DESC"
                        SqlDataSource2.SelectCommand = "SELECT *, (CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, (CASE WHEN  dsk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dsk0, 'DD.MM.YYYY') END) AS dsk, to_number(nmestonah, '9999999999') AS nmm FROM ish WHERE datisp0='' and org= @bassa and (pop1= @uusa or pop2= @uusa or pop3= @uusa or pop4= @uusa or pop5= @uusa or pop1= @adda or pop2= @adda or pop3= @adda or pop4= @adda or pop5= @adda) ORDER BY nomis DESC"
                        SqlDataSource3.SelectCommand = "SELECT *, (CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, (CASE WHEN  dsk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dsk0, 'DD.MM.YYYY') END) AS dsk, to_number(nmestonah, '9999999999') AS nmm FROM vnu WHERE datisp0='' and org= @bassa and (pop1= @uusa or pop2= @uusa or pop3= @uusa or pop4= @uusa or pop5= @uusa or pop1= @adda or pop2= @adda or pop3= @adda or pop4= @adda or pop5= @adda) ORDER BY nomis DESC"
                    End If
                End If

                ' The "На контроле" filter keeps incoming rows with ktr TRUE and the other two
                ' types with kon TRUE.
                If DropDownList3.SelectedValue = "На контроле" Then
                    If restricted = False Then
                        SqlDataSource1.SelectCommand = "SELECT *, (CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, (CASE WHEN  dkk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dkk0, 'DD.MM.YYYY') END) AS dkk, to_number(nmestonah, '9999999999') AS nmm FROM vx WHERE ktr=TRUE and org= @bassa ORDER BY nom DESC"
                        SqlDataSource2.SelectCommand = "SELECT *, (CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, (CASE WHEN  dsk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dsk0, 'DD.MM.YYYY') END) AS dsk, to_number(nmestonah, '9999999999') AS nmm FROM ish WHERE kon=TRUE and org= @bassa ORDER BY nomis DESC"
                        SqlDataSource3.SelectCommand = "SELECT *, (CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, (CASE WHEN  dsk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dsk0, 'DD.MM.YYYY') END) AS dsk, to_number(nmestonah, '9999999999') AS nmm FROM vnu WHERE kon=TRUE and org= @bassa ORDER BY nomis DESC"
                    Else
                        SqlDataSource1.SelectCommand = "SELECT *, (CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, (CASE WHEN  dkk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dkk0, 'DD.MM.YYYY') END) AS dkk, to_number(nmestonah, '9999999999') AS nmm FROM vx WHERE ktr=TRUE and org= @bassa and (pop1= @uusa or pop2= @uusa or pop3= @uusa or pop4= @uusa or pop5= @uusa or pop1= @adda or pop2= @adda or pop3= @adda or pop4= @adda or pop5= @adda) ORDER BY nom DESC"
                        SqlDataSource2.SelectCommand = "SELECT *, (CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, (CASE WHEN  dsk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dsk0, 'DD.MM.YYYY') END) AS dsk, to_number(nmestonah, '9999999999') AS nmm FROM ish WHERE kon=TRUE and org= @bassa and (pop1= @uusa or pop2= @uusa or pop3= @uusa or pop4= @uusa or pop5= @uusa or pop1= @adda or pop2= @adda or pop3= @adda or pop4= @adda or pop5= @adda) ORDER BY nomis DESC"
                        SqlDataSource3.SelectCommand = "SELECT *, (CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, (CASE WHEN  dsk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dsk0, 'DD.MM.YYYY') END) AS dsk, to_number(nmestonah, '9999999999') AS nmm FROM vnu WHERE kon=TRUE and org= @bassa and (pop1= @uusa or pop2= @uusa or pop3= @uusa or pop4= @uusa or pop5= @uusa or pop1= @adda or pop2= @adda or pop3= @adda or pop4= @adda or pop5= @adda) ORDER BY nomis DESC"
                    End If
                End If

                ' The "Исполненные" filter is the reverse of "Не исполненные": the same text
                ' column must be non-empty.
                If DropDownList3.SelectedValue = "Исполненные" Then
                    If restricted = False Then
                        SqlDataSource1.SelectCommand = "SELECT *, (CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, (CASE WHEN  dkk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dkk0, 'DD.MM.YYYY') END) AS dkk, to_number(nmestonah, '9999999999') AS nmm FROM vx WHERE dsnk0<>'' and org= @bassa ORDER BY nom DESC"
                        SqlDataSource2.SelectCommand = "SELECT *, (CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, (CASE WHEN  dsk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dsk0, 'DD.MM.YYYY') END) AS dsk, to_number(nmestonah, '9999999999') AS nmm FROM ish WHERE datisp0<>'' and org= @bassa ORDER BY nomis DESC"
                        SqlDataSource3.SelectCommand = "SELECT *, (CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, (CASE WHEN  dsk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dsk0, 'DD.MM.YYYY') END) AS dsk, to_number(nmestonah, '9999999999') AS nmm FROM vnu WHERE datisp0<>'' and org= @bassa ORDER BY nomis DESC"
                    Else
                        SqlDataSource1.SelectCommand = "SELECT *, (CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, (CASE WHEN  dkk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dkk0, 'DD.MM.YYYY') END) AS dkk, to_number(nmestonah, '9999999999') AS nmm FROM vx WHERE dsnk0<>'' and org= @bassa and (pop1= @uusa or pop2= @uusa or pop3= @uusa or pop4= @uusa or pop5= @uusa or pop1= @adda or pop2= @adda or pop3= @adda or pop4= @adda or pop5= @adda) ORDER BY nom DESC"
                        SqlDataSource2.SelectCommand = "SELECT *, (CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, (CASE WHEN  dsk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dsk0, 'DD.MM.YYYY') END) AS dsk, to_number(nmestonah, '9999999999') AS nmm FROM ish WHERE datisp0<>'' and org= @bassa and (pop1= @uusa or pop2= @uusa or pop3= @uusa or pop4= @uusa or pop5= @uusa or pop1= @adda or pop2= @adda or pop3= @adda or pop4= @adda or pop5= @adda) ORDER BY nomis DESC"
                        SqlDataSource3.SelectCommand = "SELECT *, (CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, (CASE WHEN  dsk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dsk0, 'DD.MM.YYYY') END) AS dsk, to_number(nmestonah, '9999999999') AS nmm FROM vnu WHERE datisp0<>'' and org= @bassa and (pop1= @uusa or pop2= @uusa or pop3= @uusa or pop4= @uusa or pop5= @uusa or pop1= @adda or pop2= @adda or pop3= @adda or pop4= @adda or pop5= @adda) ORDER BY nomis DESC"
                    End If
                End If

            Else
                ' In the search queries, a row matches when @serch occurs anywhere in at least one
                ' listed text column. position() counts from 1 and returns 0 when the text is
                ' absent, so >0 means found, and the match is case-sensitive. For example, "12"
                ' matches nmestonah "0123".
                If restricted = False Then

                    ' The searched columns differ per table. vx includes otpr, datish0, dresol0,
                    ' nashin, nashdat0, dkk0 and otmet. ish and vnu include otprav, vxnom and
                    ' ispol; ish adds nvxpol, dpol0 and doppol1 to doppol4, and vnu adds dapo0 and
                    ' poluch.
                    SqlDataSource1.SelectCommand = "SELECT *, (CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, (CASE WHEN  dkk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dkk0, 'DD.MM.YYYY') END) AS dkk, to_number(nmestonah, '9999999999') AS nmm FROM vx WHERE org= @bassa and (position(@serch in nmestonah)>0 or position(@serch in datt0)>0 or position(@serch in nosit)>0 or position(@serch in tip)>0 or position(@serch in otpr)>0 or position(@serch in datish0)>0 or position(@serch in pol)>0 or position(@serch in tema)>0 or position(@serch in dresol0)>0 or position(@serch in nashin)>0 or position(@serch in nashdat0)>0 or position(@serch in dsnk0)>0 or position(@serch in mestonah)>0 or position(@serch in dop1)>0 or position(@serch in dop2)>0 or position(@serch in dop3)>0 or position(@serch in dop4)>0 or position(@serch in dop5)>0 or position(@serch in dop6)>0 or position(@serch in dkk0)>0 or position(@serch in otmet)>0) ORDER BY nom DESC"
                    SqlDataSource2.SelectCommand = "SELECT *, (CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, (CASE WHEN  dsk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dsk0, 'DD.MM.YYYY') END) AS dsk, to_number(nmestonah, '9999999999') AS nmm FROM ish WHERE org= @bassa and (position(@serch in nmestonah)>0 or position(@serch in datt0)>0 or position(@serch in nosit)>0 or position(@serch in tip)>0 or position(@serch in otprav)>0 or position(@serch in vxnom)>0 or position(@serch in pol)>0 or position(@serch in tema)>0 or position(@serch in ispol)>0 or position(@serch in dvxo0)>0 or position(@serch in datisp0)>0 or position(@serch in namdok)>0 or position(@serch in mestonah)>0 or position(@serch in dop1)>0 or position(@serch in dop2)>0 or position(@serch in dop3)>0 or position(@serch in dop4)>0 or position(@serch in dop5)>0 or position(@serch in dop6)>0 or position(@serch in dsk0)>0 or position(@serch in nvxpol)>0 or position(@serch in dpol0)>0 or position(@serch in doppol1)>0 or position(@serch in doppol2)>0 or position(@serch in doppol3)>0 or position(@serch in doppol4)>0) ORDER BY nomis DESC"
                    SqlDataSource3.SelectCommand = "SELECT *, (CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, (CASE WHEN  dsk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dsk0, 'DD.MM.YYYY') END) AS dsk, to_number(nmestonah, '9999999999') AS nmm FROM vnu WHERE org= @bassa and (position(@serch in nmestonah)>0 or position(@serch in datt0)>0 or position(@serch in nosit)>0 or position(@serch in tip)>0 or position(@serch in otprav)>0 or position(@serch in vxnom)>0 or position(@serch in pol)>0 or position(@serch in tema)>0 or position(@serch in ispol)>0 or position(@serch in dsk0)>0 or position(@serch in datisp0)>0 or position(@serch in dapo0)>0 or position(@serch in mestonah)>0 or position(@serch in dop1)>0 or position(@serch in dop2)>0 or position(@serch in dop3)>0 or position(@serch in dop4)>0 or position(@serch in dop5)>0 or position(@serch in dop6)>0 or position(@serch in poluch)>0) ORDER BY nomis DESC"
                Else
                    ' The restricted search adds the same pop1 to pop5 condition with AND, so a
                    ' row must match both the search and the ownership test.
                    SqlDataSource1.SelectCommand = "SELECT *, (CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, (CASE WHEN  dkk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dkk0, 'DD.MM.YYYY') END) AS dkk, to_number(nmestonah, '9999999999') AS nmm FROM vx WHERE org= @bassa and (position(@serch in nmestonah)>0 or position(@serch in datt0)>0 or position(@serch in nosit)>0 or position(@serch in tip)>0 or position(@serch in otpr)>0 or position(@serch in datish0)>0 or position(@serch in pol)>0 or position(@serch in tema)>0 or position(@serch in dresol0)>0 or position(@serch in nashin)>0 or position(@serch in nashdat0)>0 or position(@serch in dsnk0)>0 or position(@serch in mestonah)>0 or position(@serch in dop1)>0 or position(@serch in dop2)>0 or position(@serch in dop3)>0 or position(@serch in dop4)>0 or position(@serch in dop5)>0 or position(@serch in dop6)>0 or position(@serch in dkk0)>0 or position(@serch in otmet)>0) and (pop1= @uusa or pop2= @uusa or pop3= @uusa or pop4= @uusa or pop5= @uusa or pop1= @adda or pop2= @adda or pop3= @adda or pop4= @adda or pop5= @adda) ORDER BY nom DESC"
                    SqlDataSource2.SelectCommand = "SELECT *, (CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, (CASE WHEN  dsk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dsk0, 'DD.MM.YYYY') END) AS dsk, to_number(nmestonah, '9999999999') AS nmm FROM ish WHERE org= @bassa and (position(@serch in nmestonah)>0 or position(@serch in datt0)>0 or position(@serch in nosit)>0 or position(@serch in tip)>0 or position(@serch in otprav)>0 or position(@serch in vxnom)>0 or position(@serch in pol)>0 or position(@serch in tema)>0 or position(@serch in ispol)>0 or position(@serch in dvxo0)>0 or position(@serch in datisp0)>0 or position(@serch in namdok)>0 or position(@serch in mestonah)>0 or position(@serch in dop1)>0 or position(@serch in dop2)>0 or position(@serch in dop3)>0 or position(@serch in dop4)>0 or position(@serch in dop5)>0 or position(@serch in dop6)>0 or position(@serch in dsk0)>0 or position(@serch in nvxpol)>0 or position(@serch in dpol0)>0 or position(@serch in doppol1)>0 or position(@serch in doppol2)>0 or position(@serch in doppol3)>0 or position(@serch in doppol4)>0) and (pop1= @uusa or pop2= @uusa or pop3= @uusa or pop4= @uusa or pop5= @uusa or pop1= @adda or pop2= @adda or pop3= @adda or pop4= @adda or pop5= @adda) ORDER BY nomis DESC"
                    SqlDataSource3.SelectCommand = "SELECT *, (CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, (CASE WHEN  dsk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dsk0, 'DD.MM.YYYY') END) AS dsk, to_number(nmestonah, '9999999999') AS nmm FROM vnu WHERE org= @bassa and (position(@serch in nmestonah)>0 or position(@serch in datt0)>0 or position(@serch in nosit)>0 or position(@serch in tip)>0 or position(@serch in otprav)>0 or position(@serch in vxnom)>0 or position(@serch in pol)>0 or position(@serch in tema)>0 or position(@serch in ispol)>0 or position(@serch in dsk0)>0 or position(@serch in datisp0)>0 or position(@serch in dapo0)>0 or position(@serch in mestonah)>0 or position(@serch in dop1)>0 or position(@serch in dop2)>0 or position(@serch in dop3)>0 or position(@serch in dop4)>0 or position(@serch in dop5)>0 or position(@serch in dop6)>0 or position(@serch in poluch)>0) and (pop1= @uusa or pop2= @uusa or pop3= @uusa or pop4= @uusa or pop5= @uusa or pop1= @adda or pop2= @adda or pop3= @adda or pop4= @adda or pop5= @adda) ORDER BY nomis DESC"
                End If
            End If

        Else
            ' Signed-out requests get a fixed title, placeholder names in uus, aab and aad, and
            ' the login panels. pre1 to pos3 stay empty, so the sort columns below fall back to
            ' nmm.
            Page.Title = "Вход не выполнен"
            Session("uus") = "не задан"
            Session("aab") = "не задан"
            Session("aad") = "не задан"
            Panel1.Visible = True
            Panel10.Visible = True
            Panel2.Visible = False
        End If

        ' When pre1 and pos1 are both blank, column 1 of GridView1 sorts on nmm, numerically, so 9
        ' comes before 10. Otherwise it sorts on the text of nmestonah, where "10" comes before
        ' "9".
        If Len(Trim(pre1)) = 0 And Len(Trim(pos1)) = 0 Then
            GridView1.Columns.Item(1).SortExpression = "nmm"
        Else
            GridView1.Columns.Item(1).SortExpression = "nmestonah"
        End If

        ' The same rule, for GridView2, using pre2 and pos2.
        If Len(Trim(pre2)) = 0 And Len(Trim(pos2)) = 0 Then
            GridView2.Columns.Item(1).SortExpression = "nmm"
        Else
            GridView2.Columns.Item(1).SortExpression = "nmestonah"
        End If

        ' The same rule, for GridView3, using pre3 and pos3.
        If Len(Trim(pre3)) = 0 And Len(Trim(pos3)) = 0 Then
            GridView3.Columns.Item(1).SortExpression = "nmm"
        Else
            GridView3.Columns.Item(1).SortExpression = "nmestonah"
        End If

        ' Only the incoming grid is visible when that type is selected.
        If DropDownList1.SelectedValue = "Входящие" Then
            GridView1.Visible = True
            GridView2.Visible = False
            GridView3.Visible = False
            ' On a first load only, the sort and page saved in Session are restored.
            ' Session("sese") is the sort expression and is used only when longer than one
            ' character, and Session("dese") is its direction. Session("pepe") is a page number
            ' counted from 1, so 3 gives PageIndex 2, and 0 or unset keeps the current page.
            If IsPostBack = False Then
                If Len(Session("sese")) > 1 Then
                    GridView1.Sort(Session("sese"), Session("dese"))
                End If
                If Session("pepe") > 0 Then
                    GridView1.PageIndex = Session("pepe") - 1
                End If
            End If

            ' DataBind runs after the SelectCommand, sort and page are set above, so the grid
            ' shows the current filter or search on every load of this type.
            GridView1.DataBind()
        End If

        ' The outgoing grid follows the same restore-and-bind steps with GridView2.
        If DropDownList1.SelectedValue = "Исходящие" Then
            GridView1.Visible = False
            GridView2.Visible = True
            GridView3.Visible = False
            If IsPostBack = False Then
                If Len(Session("sese")) > 1 Then
                    GridView2.Sort(Session("sese"), Session("dese"))
                End If
                If Session("pepe") > 0 Then
                    GridView2.PageIndex = Session("pepe") - 1
                End If
            End If
            GridView2.DataBind()
        End If

        ' The internal grid follows the same restore-and-bind steps with GridView3.
        If DropDownList1.SelectedValue = "Внутренние" Then
            GridView1.Visible = False
            GridView2.Visible = False
            GridView3.Visible = True
            If IsPostBack = False Then
                If Len(Session("sese")) > 1 Then
                    GridView3.Sort(Session("sese"), Session("dese"))
                End If
                If Session("pepe") > 0 Then
                    GridView3.PageIndex = Session("pepe") - 1
                End If
            End If
            GridView3.DataBind()
        End If

        ' With no type available, as when all three were removed for lack of rights, every grid is
        ' hidden.
        If DropDownList1.SelectedValue = "" Then
            GridView1.Visible = False
            GridView2.Visible = False
            GridView3.Visible = False
        End If
    End Sub

End Class
