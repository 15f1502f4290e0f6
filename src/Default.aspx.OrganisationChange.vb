' Reloads the three document grids when the organisation in DropDownList2 changes, after reading
' access data and the organisation number from PostgreSQL. The handler resets several Session
' values and finds the login9 row whose text equals Session("usverr") to get a group key and the
' restricted flag. It then reads a second login9 row by that key and maps the chosen organisation
' name to its rekv number in Session("baas"). DropDownList3 picks one of four filters, and
' restricted decides whether rows must also match @uusa or @adda in pop1 to pop5. The new
' SelectCommand strings are set on SqlDataSource1 to 3, GridView1 to 3 are rebound, and the chosen
' name is saved in Session.
Imports Npgsql
Imports System.Data
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Partial Public Class _Default
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' All database reads finish and the connection closes before any SelectCommand changes, and
    ''' the grids are rebound last, so each grid queries with the command chosen in this call.
    ''' </summary>
    Protected Sub DropDownList2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles DropDownList2.SelectedIndexChanged

        ' These four Session values are reset on each organisation change, before any lookup, so
        ' values stored under these keys for the previous organisation do not carry over; dese
        ' becomes SortDirection.Descending, matching the DESC order of every query below.
        Session("pepe") = 0
        Session("serr") = ""
        Session("sese") = ""
        Session("dese") = SortDirection.Descending

        Dim orgNumber As Decimal

        ' These defaults apply when no login9 row matches the user. restricted stays True, so an
        ' unknown user gets the restricted queries. groupKey stays "не задан" and is used as the key
        ' in the second lookup.
        Dim groupKey As String = "не задан"
        Dim restricted As Boolean = True

        ' This is the fallback organisation number. It is written to Session("baas") at once and
        ' stays there when the rekv lookup finds no row, e.g. a name missing from rekv leaves baas
        ' = 1.
        orgNumber = 1

        Session("baas") = orgNumber

        ' One connection serves all three lookups in turn. Each reader is closed before the next
        ' ExecuteReader because Npgsql allows one open reader per connection at a time.
        Using con As New NpgsqlConnection(GetConnectionStringByName("DefaultConnection"))
            Dim col1 As New NpgsqlCommand("SELECT parent, viv FROM login9 where text = @usverr;", con)
            ' A missing usverr Session value becomes an empty string, so the query then matches
            ' only login9 rows whose text is empty.
            col1.Parameters.AddWithValue("@usverr", CStr(If(Session("usverr"), "")))
            con.Open()
            Dim dr1 As NpgsqlDataReader = col1.ExecuteReader
            If dr1.HasRows Then
                ' With several matching login9 rows, the last row read sets aab, groupKey,
                ' restricted and vivas. A NULL in parent or viv makes GetString or GetBoolean throw.
                Do While dr1.Read()
                    ' Console output goes to the server process console only; nothing written here
                    ' reaches the page.
                    Console.WriteLine(dr1.GetString(0) & vbTab & dr1.GetBoolean(1))
                    Session("aab") = dr1.GetString(0)
                    groupKey = dr1.GetString(0)
                    restricted = dr1.GetBoolean(1)
                    Session("vivas") = dr1.GetBoolean(1)
                Loop
            Else
                Console.WriteLine("No rows found.")
            End If
            dr1.Close()
            ' Looks up rows whose key equals groupKey and whose parent is the literal '0_'. The
            ' last match's text becomes Session("aad"), and with no match aad keeps whatever value
            ' the Session already held.
            col1 = New NpgsqlCommand("SELECT text, parent FROM login9 where key = @dostup and parent = '0_' ;", con)
            col1.Parameters.AddWithValue("@dostup", groupKey)
            dr1 = col1.ExecuteReader
            If dr1.HasRows Then
                Do While dr1.Read()
                    Console.WriteLine(dr1.GetString(0) & vbTab & dr1.GetString(1))
                    Session("aad") = dr1.GetString(0)
                Loop
            Else
                Console.WriteLine("No rows found.")
            End If

            dr1.Close()

            col1 = New NpgsqlCommand("SELECT nn FROM rekv where naim=@naim;", con)
            ' The lookup key is the displayed organisation value. nn must be numeric for
            ' GetDecimal, and when several rekv rows share the name, the last one read wins.
            col1.Parameters.AddWithValue("@naim", If(DropDownList2.SelectedValue, ""))
            dr1 = col1.ExecuteReader
            If dr1.HasRows Then
                Do While dr1.Read()
                    Console.WriteLine(dr1.GetDecimal(0))
                    Session("baas") = dr1.GetDecimal(0)
                Loop
            Else
                Console.WriteLine("No rows found.")
            End If

            dr1.Close()
            ' Closing here, before the Using ends, releases the connection early; the rest of the
            ' block only assigns SQL strings and opens no reader.
            con.Close()


            ' Four separate If blocks compare DropDownList3 with fixed strings by exact match, so
            ' a value outside these four leaves all three SelectCommand properties as they were
            ' before this call.
            If (DropDownList3.SelectedValue = "Все") Then

                ' When restricted is False, every document of the organisation is listed. Otherwise
                ' a row must have @uusa or @adda in one of pop1 to pop5.
                If restricted = False Then

                    ' In each query, an empty datt0, dkk0 or dsk0 is replaced with 01.01.1900
                    ' before to_date, so '15.03.2020' gives that date and '' gives 1900-01-01,
                    ' which sorts before real dates. nmestonah goes through to_number with a
                    ' ten-digit mask, e.g. '42' gives 42, so nmm holds a number.
                    SqlDataSource1.SelectCommand = "SELECT *, (CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, (CASE WHEN  dkk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dkk0, 'DD.MM.YYYY') END) AS dkk, to_number(nmestonah, '9999999999') AS nmm FROM vx WHERE org= @bassa ORDER BY nom DESC"
                    SqlDataSource2.SelectCommand = "SELECT *, (CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, (CASE WHEN  dsk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dsk0, 'DD.MM.YYYY') END) AS dsk, to_number(nmestonah, '9999999999') AS nmm FROM ish WHERE org= @bassa ORDER BY nomis DESC"
                    SqlDataSource3.SelectCommand = "SELECT *, (CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, (CASE WHEN  dsk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dsk0, 'DD.MM.YYYY') END) AS dsk, to_number(nmestonah, '9999999999') AS nmm FROM vnu WHERE org= @bassa ORDER BY nomis DESC"
                Else

                    ' These queries keep the same columns as the unrestricted ones. The ten OR
                    ' terms admit a row when either parameter equals any of pop1 to pop5, e.g. a
                    ' row with only pop4 = @adda is listed, and a row with neither value in any
                    ' pop column is not.
                    SqlDataSource1.SelectCommand = "SELECT *, (CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, (CASE WHEN  dkk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dkk0, 'DD.MM.YYYY') END) AS dkk, to_number(nmestonah, '9999999999') AS nmm FROM vx WHERE org= @bassa and (pop1= @uusa or pop2= @uusa or pop3= @uusa or pop4= @uusa or pop5= @uusa or pop1= @adda or pop2= @adda or pop3= @adda or pop4= @adda or pop5= @adda) ORDER BY nom DESC"
                    SqlDataSource2.SelectCommand = "SELECT *, (CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, (CASE WHEN  dsk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dsk0, 'DD.MM.YYYY') END) AS dsk, to_number(nmestonah, '9999999999') AS nmm FROM ish WHERE org= @bassa and (pop1= @uusa or pop2= @uusa or pop3= @uusa or pop4= @uusa or pop5= @uusa or pop1= @adda or pop2= @adda or pop3= @adda or pop4= @adda or pop5= @adda) ORDER BY nomis DESC"
                    SqlDataSource3.SelectCommand = "SELECT *, (CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, (CASE WHEN  dsk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dsk0, 'DD.MM.YYYY') END) AS dsk, to_number(nmestonah, '9999999999') AS nmm FROM vnu WHERE org= @bassa and (pop1= @uusa or pop2= @uusa or pop3= @uusa or pop4= @uusa or pop5= @uusa or pop1= @adda or pop2= @adda or pop3= @adda or pop4= @adda or pop5= @adda) ORDER BY nomis DESC"
                End If
            End If

            ' vx rows count here when dsnk0 is empty, and ish and vnu rows when datisp0 is empty.
            ' A NULL in those columns matches neither this filter nor "Исполненные", because
            ' comparisons with NULL are never true in SQL.
            If (DropDownList3.SelectedValue = "Не исполненные") Then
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


            ' This filter tests a boolean flag, named ktr in vx and kon in ish and vnu; rows where
            ' the flag is false or NULL are left out.
            If (DropDownList3.SelectedValue = "На контроле") Then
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


            ' For non-empty values this is the complement of "Не исполненные": dsnk0 or datisp0
            ' must hold a non-empty string.
            If (DropDownList3.SelectedValue = "Исполненные") Then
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
        End Using

        ' Rebinding must follow the SelectCommand changes above, so each grid runs the command
        ' chosen in this call with the @bassa, @uusa and @adda values its data source supplies.
        GridView1.DataBind()
        GridView2.DataBind()
        GridView3.DataBind()

        ' organ and orgaa are set only after the grids bind, so if a lookup or bind throws, both
        ' keep their earlier values.
        Session("organ") = "Yes"

        ' orgName is declared outside this method. It and Session("orgaa") keep the selected
        ' display name, while Session("baas") keeps the numeric key from rekv.
        orgName = DropDownList2.SelectedValue

        Session("orgaa") = orgName


    End Sub

End Class
