' Filters three document grids by status and by user scope, and streams stored files to the
' browser as downloads. Changing DropDownList3 reads the login9 row for Session("usverr"), a
' second login9 row keyed by that row's parent value, and an organisation number from rekv matched
' on DropDownList2. It leaves these values in session keys, rewrites the SelectCommand of
' SqlDataSource1 to 3 over the tables vx, ish and vnu, and rebinds GridView1 to 3. The viv flag
' from login9 decides whether each list is narrowed to rows whose pop1 to pop5 equal @uusa or
' @adda. Four button handlers each look up rows by an id kept in session, send the first non-null
' byte column as an attachment and end the response.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web
Imports System
Imports System.Linq
Imports System.IO
Imports System.Text
Imports Microsoft.VisualBasic
Imports Npgsql
Imports System.Data
Imports System.Configuration

Partial Public Class _Default
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Runs three lookups on one connection, then picks one of eight query sets: four filter
    ''' values, each with or without the pop restriction. The connection is gone before the grids
    ''' rebind, because the grids' data sources run the new SelectCommand text themselves when
    ''' DataBind is called.
    ''' </summary>
    Protected Sub DropDownList3_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles DropDownList3.SelectedIndexChanged
        Dim orgNumber As Decimal
        ' These defaults survive when login9 has no row for the session value: restricted stays
        ' True, so the narrowed queries are used, and the default groupKey becomes the key of the
        ' second lookup.
        Dim groupKey As String = "не задан"
        Dim restricted As Boolean = True
        orgNumber = 1
        ' Starts at 1 and is overwritten only when rekv has a row matching DropDownList2, so an
        ' unmatched selection leaves 1.
        Session("baas") = orgNumber
        ' Cleared on every filter change, before any lookup runs.
        Session("serr") = ""

        Dim connString As String = GetConnectionStringByName("DefaultConnection")
        Using conn As New NpgsqlConnection(connString)

            ' If several rows share this text, each Read overwrites the same session keys and
            ' locals, so the last row read wins.
            Dim command As New NpgsqlCommand("SELECT parent, viv FROM login9 where text = @usverr;", conn)
            command.Parameters.AddWithValue("usverr", Convert.ToString(Session("usverr")))
            conn.Open()
            Dim DR As NpgsqlDataReader = command.ExecuteReader
            If DR.HasRows Then
                Do While DR.Read
                    Console.WriteLine(DR.GetString(0) & vbTab & DR.GetBoolean(1))
                    Session("aab") = DR.GetString(0)
                    groupKey = DR.GetString(0)
                    ' viv True sends the method to the branches that add the pop1 to pop5
                    ' condition; False lists the whole organisation.
                    restricted = DR.GetBoolean(1)
                    Session("vivas") = DR.GetBoolean(1)
                Loop
            Else
                Console.WriteLine("No rows found.")
            End If
            ' Each reader is closed before the next command runs, since an Npgsql connection
            ' allows one open reader at a time.
            DR.Close()
            ' Uses the parent value read above as the key, limited to rows whose parent is '0_'.
            ' With no match, Session("aad") is not reset and keeps whatever it held before.
            command = New NpgsqlCommand("SELECT text, parent FROM login9 where key = @key and parent = '0_' ;", conn)
            command.Parameters.AddWithValue("key", groupKey)
            DR = command.ExecuteReader
            If DR.HasRows Then
                Do While DR.Read
                    Console.WriteLine(DR.GetString(0) & vbTab & DR.GetString(1))
                    Session("aad") = DR.GetString(0)
                Loop
            Else
                Console.WriteLine("No rows found.")
            End If
            DR.Close()
            ' Matches naim against DropDownList2's current selection. GetDecimal expects nn to
            ' come back as a numeric value.
            command = New NpgsqlCommand("SELECT nn FROM rekv where naim=@naim;", conn)
            command.Parameters.AddWithValue("naim", DropDownList2.SelectedValue)
            DR = command.ExecuteReader
            If DR.HasRows Then
                Do While DR.Read
                    Console.WriteLine(DR.GetDecimal(0))
                    Session("baas") = DR.GetDecimal(0)
                Loop
            Else
                Console.WriteLine("No rows found.")
            End If
            DR.Close()
            conn.Close()
            ' The four tests are separate Ifs, but their values differ, so at most one applies.
            ' Any other value leaves all three SelectCommands as they were, and the grids rebind
            ' with them.
            If DropDownList3.SelectedValue = "Все" Then
                If Not restricted Then
                    ' Dates are stored as DD.MM.YYYY text. CASE turns an empty date text into
                    ' 01.01.1900, so to_date never gets an empty string and undated rows sort as the
                    ' oldest. nmm is nmestonah read as a number of up to ten digits, so it sorts
                    ' numerically rather than as text. With restricted False, every document of
                    ' organisation @bassa is listed.
                    SqlDataSource1.SelectCommand = "SELECT *, " & _
                   "(CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, " & _
                   "(CASE WHEN  dkk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dkk0, 'DD.MM.YYYY') END) AS dkk, " & _
                   "to_number(nmestonah, '9999999999') AS nmm FROM vx WHERE org= @bassa ORDER BY nom DESC"
                    ' ish and vnu use dsk0 where vx uses dkk0 and sort by nomis instead of nom;
                    ' the date and nmm expressions are otherwise the same.
                    SqlDataSource2.SelectCommand = "SELECT *, " & _
                   "(CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, " & _
                   "(CASE WHEN  dsk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dsk0, 'DD.MM.YYYY') END) AS dsk, " & _
                   "to_number(nmestonah, '9999999999') AS nmm FROM ish WHERE org= @bassa ORDER BY nomis DESC"
                    SqlDataSource3.SelectCommand = "SELECT *, " & _
                    "(CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, " & _
                    "(CASE WHEN  dsk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dsk0, 'DD.MM.YYYY') END) AS dsk, " & _
                    "to_number(nmestonah, '9999999999') AS nmm FROM vnu WHERE org= @bassa ORDER BY nomis DESC"
                Else
                    ' A row qualifies if any one of pop1 to pop5 equals @uusa or @adda: ten
                    ' equality tests OR-ed inside the org condition. For example, a row whose pop3
                    ' equals @adda is listed even when no column equals @uusa.
                    SqlDataSource1.SelectCommand = "SELECT *, " & _
                   "(CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, " & _
                   "(CASE WHEN  dkk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dkk0, 'DD.MM.YYYY') END) AS dkk, " & _
                   "to_number(nmestonah, '9999999999') AS nmm FROM vx WHERE org= @bassa and (pop1= @uusa or pop2= @uusa or pop3= @uusa or pop4= @uusa or pop5= @uusa" & _
                   " or pop1= @adda or pop2= @adda or pop3= @adda or pop4= @adda or pop5= @adda) ORDER BY nom DESC"
                    SqlDataSource2.SelectCommand = "SELECT *, " & _
                   "(CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, " & _
                   "(CASE WHEN  dsk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dsk0, 'DD.MM.YYYY') END) AS dsk, " & _
                   "to_number(nmestonah, '9999999999') AS nmm FROM ish WHERE org= @bassa and (pop1= @uusa or pop2= @uusa or pop3= @uusa or pop4= @uusa or pop5= @uusa" & _
                   " or pop1= @adda or pop2= @adda or pop3= @adda or pop4= @adda or pop5= @adda) ORDER BY nomis DESC"
                    SqlDataSource3.SelectCommand = "SELECT *, " & _
                    "(CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, " & _
                    "(CASE WHEN  dsk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dsk0, 'DD.MM.YYYY') END) AS dsk, " & _
                    "to_number(nmestonah, '9999999999') AS nmm FROM vnu WHERE org= @bassa and (pop1= @uusa or pop2= @uusa or pop3= @uusa or pop4= @uusa or pop5= @uusa" & _
                    " or pop1= @adda or pop2= @adda or pop3= @adda or pop4= @adda or pop5= @adda) ORDER BY nomis DESC"
                End If
            End If
            ' Keeps vx rows with an empty dsnk0 and ish and vnu rows with an empty datisp0. Only
            ' an empty text qualifies: = '' is not true for NULL, so rows holding NULL there drop
            ' out.
            If DropDownList3.SelectedValue = "Не исполненные" Then
                If Not restricted Then
                    SqlDataSource1.SelectCommand = "SELECT *, " & _
                   "(CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, " & _
                   "(CASE WHEN  dkk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dkk0, 'DD.MM.YYYY') END) AS dkk, " & _
                   "to_number(nmestonah, '9999999999') AS nmm FROM vx WHERE dsnk0='' and org= @bassa ORDER BY nom DESC"
                    SqlDataSource2.SelectCommand = "SELECT *, " & _
                   "(CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, " & _
                   "(CASE WHEN  dsk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dsk0, 'DD.MM.YYYY') END) AS dsk, " & _
                   "to_number(nmestonah, '9999999999') AS nmm FROM ish WHERE datisp0='' and org= @bassa ORDER BY nomis DESC"
                    SqlDataSource3.SelectCommand = "SELECT *, " & _
                    "(CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, " & _
                    "(CASE WHEN  dsk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dsk0, 'DD.MM.YYYY') END) AS dsk, " & _
                    "to_number(nmestonah, '9999999999') AS nmm FROM vnu WHERE datisp0='' and org= @bassa ORDER BY nomis DESC"
                Else
                    SqlDataSource1.SelectCommand = "SELECT *, " & _
                   "(CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, " & _
                   "(CASE WHEN  dkk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dkk0, 'DD.MM.YYYY') END) AS dkk, " & _
                   "to_number(nmestonah, '9999999999') AS nmm FROM vx WHERE dsnk0='' and org= @bassa and (pop1= @uusa or pop2= @uusa or pop3= @uusa or pop4= @uusa or pop5= @uusa" & _
                   " or pop1= @adda or pop2= @adda or pop3= @adda or pop4= @adda or pop5= @adda) ORDER BY nom DESC"
                    SqlDataSource2.SelectCommand = "SELECT *, " & _
                   "(CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, " & _
                   "(CASE WHEN  dsk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dsk0, 'DD.MM.YYYY') END) AS dsk, " & _
                   "to_number(nmestonah, '9999999999') AS nmm FROM ish WHERE datisp0='' and org= @bassa and (pop1= @uusa or pop2= @uusa or pop3= @uusa or pop4= @uusa or pop5= @uusa" & _
                   " or pop1= @adda or pop2= @adda or pop3= @adda or pop4= @adda or pop5= @adda) ORDER BY nomis DESC"
                    SqlDataSource3.SelectCommand = "SELECT *, " & _
                    "(CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, " & _
                    "(CASE WHEN  dsk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dsk0, 'DD.MM.YYYY') END) AS dsk, " & _
                    "to_number(nmestonah, '9999999999') AS nmm FROM vnu WHERE datisp0='' and org= @bassa and (pop1= @uusa or pop2= @uusa or pop3= @uusa or pop4= @uusa or pop5= @uusa" & _
                    " or pop1= @adda or pop2= @adda or pop3= @adda or pop4= @adda or pop5= @adda) ORDER BY nomis DESC"
                End If
            End If
            ' Keeps rows whose boolean flag is TRUE, ktr for vx and kon for ish and vnu. Rows
            ' where the flag is FALSE or NULL drop out.
            If DropDownList3.SelectedValue = "На контроле" Then
                If Not restricted Then
                    SqlDataSource1.SelectCommand = "SELECT *, " & _
                   "(CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, " & _
                   "(CASE WHEN  dkk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dkk0, 'DD.MM.YYYY') END) AS dkk, " & _
                   "to_number(nmestonah, '9999999999') AS nmm FROM vx WHERE ktr=TRUE and org= @bassa ORDER BY nom DESC"
                    SqlDataSource2.SelectCommand = "SELECT *, " & _
                   "(CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, " & _
                   "(CASE WHEN  dsk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dsk0, 'DD.MM.YYYY') END) AS dsk, " & _
                   "to_number(nmestonah, '9999999999') AS nmm FROM ish WHERE kon=TRUE and org= @bassa ORDER BY nomis DESC"
                    SqlDataSource3.SelectCommand = "SELECT *, " & _
                    "(CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, " & _
                    "(CASE WHEN  dsk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dsk0, 'DD.MM.YYYY') END) AS dsk, " & _
                    "to_number(nmestonah, '9999999999') AS nmm FROM vnu WHERE kon=TRUE and org= @bassa ORDER BY nomis DESC"
                Else
                    SqlDataSource1.SelectCommand = "SELECT *, " & _
                   "(CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, " & _
                   "(CASE WHEN  dkk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dkk0, 'DD.MM.YYYY') END) AS dkk, " & _
                   "to_number(nmestonah, '9999999999') AS nmm FROM vx WHERE ktr=TRUE and org= @bassa and (pop1= @uusa or pop2= @uusa or pop3= @uusa or pop4= @uusa or pop5= @uusa" & _
                   " or pop1= @adda or pop2= @adda or pop3= @adda or pop4= @adda or pop5= @adda) ORDER BY nom DESC"
                    SqlDataSource2.SelectCommand = "SELECT *, " & _
                   "(CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, " & _
                   "(CASE WHEN  dsk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dsk0, 'DD.MM.YYYY') END) AS dsk, " & _
                   "to_number(nmestonah, '9999999999') AS nmm FROM ish WHERE kon=TRUE and org= @bassa and (pop1= @uusa or pop2= @uusa or pop3= @uusa or pop4= @uusa or pop5= @uusa" & _
                   " or pop1= @adda or pop2= @adda or pop3= @adda or pop4= @adda or pop5= @adda) ORDER BY nomis DESC"
                    SqlDataSource3.SelectCommand = "SELECT *, " & _
                    "(CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, " & _
                    "(CASE WHEN  dsk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dsk0, 'DD.MM.YYYY') END) AS dsk, " & _
                    "to_number(nmestonah, '9999999999') AS nmm FROM vnu WHERE kon=TRUE and org= @bassa and (pop1= @uusa or pop2= @uusa or pop3= @uusa or pop4= @uusa or pop5= @uusa" & _
                    " or pop1= @adda or pop2= @adda or pop3= @adda or pop4= @adda or pop5= @adda) ORDER BY nomis DESC"
                End If
            End If
            ' Opposite of the empty-date filter: dsnk0 or datisp0 must be non-empty. A NULL fails
            ' both <> '' and = '', so such a row appears under neither of these two values, only
            ' under the first one.
            If DropDownList3.SelectedValue = "Исполненные" Then
                If Not restricted Then
                    SqlDataSource1.SelectCommand = "SELECT *, " & _
                   "(CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, " & _
                   "(CASE WHEN  dkk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dkk0, 'DD.MM.YYYY') END) AS dkk, " & _
                   "to_number(nmestonah, '9999999999') AS nmm FROM vx WHERE dsnk0<>'' and org= @bassa ORDER BY nom DESC"
                    SqlDataSource2.SelectCommand = "SELECT *, " & _
                   "(CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, " & _
                   "(CASE WHEN  dsk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dsk0, 'DD.MM.YYYY') END) AS dsk, " & _
                   "to_number(nmestonah, '9999999999') AS nmm FROM ish WHERE datisp0<>'' and org= @bassa ORDER BY nomis DESC"
                    SqlDataSource3.SelectCommand = "SELECT *, " & _
                    "(CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, " & _
                    "(CASE WHEN  dsk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dsk0, 'DD.MM.YYYY') END) AS dsk, " & _
                    "to_number(nmestonah, '9999999999') AS nmm FROM vnu WHERE datisp0<>'' and org= @bassa ORDER BY nomis DESC"
                Else
                    SqlDataSource1.SelectCommand = "SELECT *, " & _
                   "(CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, " & _
                   "(CASE WHEN  dkk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dkk0, 'DD.MM.YYYY') END) AS dkk, " & _
                   "to_number(nmestonah, '9999999999') AS nmm FROM vx WHERE dsnk0<>'' and org= @bassa and (pop1= @uusa or pop2= @uusa or pop3= @uusa or pop4= @uusa or pop5= @uusa" & _
                   " or pop1= @adda or pop2= @adda or pop3= @adda or pop4= @adda or pop5= @adda) ORDER BY nom DESC"
                    SqlDataSource2.SelectCommand = "SELECT *, " & _
                   "(CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, " & _
                   "(CASE WHEN  dsk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dsk0, 'DD.MM.YYYY') END) AS dsk, " & _
                   "to_number(nmestonah, '9999999999') AS nmm FROM ish WHERE datisp0<>'' and org= @bassa and (pop1= @uusa or pop2= @uusa or pop3= @uusa or pop4= @uusa or pop5= @uusa" & _
                   " or pop1= @adda or pop2= @adda or pop3= @adda or pop4= @adda or pop5= @adda) ORDER BY nomis DESC"
                    SqlDataSource3.SelectCommand = "SELECT *, " & _
                    "(CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, " & _
                    "(CASE WHEN  dsk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dsk0, 'DD.MM.YYYY') END) AS dsk, " & _
                    "to_number(nmestonah, '9999999999') AS nmm FROM vnu WHERE datisp0<>'' and org= @bassa and (pop1= @uusa or pop2= @uusa or pop3= @uusa or pop4= @uusa or pop5= @uusa" & _
                    " or pop1= @adda or pop2= @adda or pop3= @adda or pop4= @adda or pop5= @adda) ORDER BY nomis DESC"
                End If
            End If
        End Using
        ' Binding after the Using block makes each grid query its data source with the
        ' SelectCommand chosen above.
        GridView1.DataBind()
        GridView2.DataBind()
        GridView3.DataBind()
        ' Written only after all three binds, so if a bind throws, the previously stored filter
        ' stays in session.
        Session("filter") = DropDownList3.SelectedValue
    End Sub

    ''' <summary>
    ''' Returns Nothing when no connectionStrings entry has this name. Every caller in this class
    ''' passes the result straight to NpgsqlConnection without checking it.
    ''' </summary>
    Private Shared Function GetConnectionStringByName(ByVal name As String) As String
        ' Assume failure.
        Dim returnValue As String = Nothing

        ' Look for the name in the connectionStrings section.
        Dim settings As System.Configuration.ConnectionStringSettings = System.Configuration.ConfigurationManager.ConnectionStrings(name)

        ' If found, return the connection string.
        If Not settings Is Nothing Then
            returnValue = settings.ConnectionString
        End If
        Return returnValue
    End Function

    ''' <summary>
    ''' Button8 download: sends fotvx.foto0 from the first row whose dopn equals Session("nfnf") and
    ''' has non-null bytes, using that row's put text as the file name.
    ''' </summary>
    Protected Sub SaveFileFSFile(ByVal sender As Object, ByVal e As EventArgs) Handles Button8.Click
        ' Set before any query, so it holds 1 even when no file is sent.
        Session("nunu") = 1
        Dim connString As String = GetConnectionStringByName("DefaultConnection")
        Using conn As New NpgsqlConnection(connString)

            Dim command As New NpgsqlCommand("SELECT fstream FROM nast;", conn)
            conn.Open()
            Dim DR As NpgsqlDataReader = command.ExecuteReader
            If DR.HasRows Then
                Do While DR.Read
                    Console.WriteLine(DR.GetBoolean(0))
                Loop
            Else
                Console.WriteLine("No rows found.")
            End If
            DR.Close()

            ' Str renders the session number in invariant culture, with a leading space for
            ' non-negative values: 42 gives "dopn =  42;". A fractional value uses a period
            ' whatever the server locale.
            command = New NpgsqlCommand("SELECT foto0, put FROM fotvx where dopn = " & Str(Session("nfnf")) & ";", conn)

            DR = command.ExecuteReader()

            Dim httpResponse As System.Web.HttpResponse = Response
            Dim s As String

            ' Rows are tried in reader order. A row whose foto0 is NULL is only logged, so the
            ' first row with bytes is the one sent.
            If DR.HasRows Then

                Do While DR.Read()
                    ' put is read before the NULL test because it names the file both in the log
                    ' line and in the header.
                    s = DR.GetString(1)
                    If DR.IsDBNull(0) Then
                        Console.WriteLine("{0} is unavailable.", s)
                    Else
                        ' Clear drops page output buffered so far, so the body holds only the file
                        ' bytes. Buffer keeps everything until End flushes it.
                        httpResponse.Clear()
                        httpResponse.Buffer = True
                        httpResponse.ContentType = "application/octet-stream"
                        ' The stored name goes into the header untrimmed, percent-encoded as UTF-8
                        ' in filename*, so spaces, commas and non-Latin letters arrive intact.
                        httpResponse.AddHeader("content-disposition", "attachment;filename*=UTF-8''" & Uri.EscapeDataString(s))
                        ' An empty Charset keeps ASP.NET from appending a charset parameter to the
                        ' octet-stream content type.
                        httpResponse.Charset = ""
                        ' Asks browsers and proxies not to keep a copy of the file.
                        httpResponse.Cache.SetCacheability(System.Web.HttpCacheability.NoCache)
                        ' The cast requires foto0 to come back as a byte array, which is how
                        ' Npgsql returns a bytea column.
                        httpResponse.BinaryWrite(CType(DR.GetValue(0), Byte()))
                        ' Response.End stops the request by raising ThreadAbortException. The
                        ' loop, DR.Close and conn.Close are skipped and no later row is sent,
                        ' while the Using block still disposes the connection.
                        httpResponse.End()
                    End If

                Loop
            Else
                ' Nothing is written here, and the postback renders the page as usual. The same
                ' happens when every matching row has a NULL foto0.
                Console.WriteLine("No records returned.")
            End If

            DR.Close()
            conn.Close()
        End Using

    End Sub

    ''' <summary>
    ''' Button1 download: same steps as the Button8 handler, but reads from fotis.
    ''' </summary>
    Protected Sub SaveFileFS1File(ByVal sender As Object, ByVal e As EventArgs) Handles Button1.Click
        Session("nunu") = 1
        Dim connString As String = GetConnectionStringByName("DefaultConnection")
        Using conn As New NpgsqlConnection(connString)

            Dim command As New NpgsqlCommand("SELECT fstream FROM nast;", conn)
            conn.Open()
            Dim DR As NpgsqlDataReader = command.ExecuteReader
            If DR.HasRows Then
                Do While DR.Read
                    Console.WriteLine(DR.GetBoolean(0))
                Loop
            Else
                Console.WriteLine("No rows found.")
            End If
            DR.Close()

            ' The same Session("nfnf") id as in the Button8 handler, so one id selects a row in
            ' fotis instead of fotvx.
            command = New NpgsqlCommand("SELECT foto0, put FROM fotis where dopn = " & Str(Session("nfnf")) & ";", conn)

            DR = command.ExecuteReader()

            Dim httpResponse As System.Web.HttpResponse = Response
            Dim s As String

            If DR.HasRows Then

                Do While DR.Read()
                    s = DR.GetString(1)
                    If DR.IsDBNull(0) Then
                        Console.WriteLine("{0} is unavailable.", s)
                    Else
                        httpResponse.Clear()
                        httpResponse.Buffer = True
                        httpResponse.ContentType = "application/octet-stream"
                        httpResponse.AddHeader("content-disposition", "attachment;filename*=UTF-8''" & Uri.EscapeDataString(s))
                        httpResponse.Charset = ""
                        httpResponse.Cache.SetCacheability(System.Web.HttpCacheability.NoCache)
                        httpResponse.BinaryWrite(CType(DR.GetValue(0), Byte()))
                        ' Ends the request after the first file is written, exactly as in the
                        ' Button8 handler.
                        httpResponse.End()
                    End If

                Loop
            Else
                Console.WriteLine("No records returned.")
            End If

            DR.Close()
            conn.Close()
        End Using
    End Sub

    ''' <summary>
    ''' Button2 download: same steps again, reading from fotvnu.
    ''' </summary>
    Protected Sub SaveFileFS2File(ByVal sender As Object, ByVal e As EventArgs) Handles Button2.Click

        Session("nunu") = 1

        Dim connString As String = GetConnectionStringByName("DefaultConnection")
        Using conn As New NpgsqlConnection(connString)

            Dim command As New NpgsqlCommand("SELECT fstream FROM nast;", conn)
            conn.Open()
            Dim DR As NpgsqlDataReader = command.ExecuteReader
            If DR.HasRows Then
                Do While DR.Read
                    Console.WriteLine(DR.GetBoolean(0))

                Loop
            Else
                Console.WriteLine("No rows found.")
            End If
            DR.Close()

            ' Keyed by dopn from Session("nfnf"), like the fotvx and fotis handlers.
            command = New NpgsqlCommand("SELECT foto0, put FROM fotvnu where dopn = " & Str(Session("nfnf")) & ";", conn)

            DR = command.ExecuteReader()

            Dim httpResponse As System.Web.HttpResponse = Response
            Dim s As String

            If DR.HasRows Then

                Do While DR.Read()
                    s = DR.GetString(1)
                    If DR.IsDBNull(0) Then
                        Console.WriteLine("{0} is unavailable.", s)
                    Else
                        httpResponse.Clear()
                        httpResponse.Buffer = True
                        httpResponse.ContentType = "application/octet-stream"
                        httpResponse.AddHeader("content-disposition", "attachment;filename*=UTF-8''" & Uri.EscapeDataString(s))
                        httpResponse.Charset = ""
                        httpResponse.Cache.SetCacheability(System.Web.HttpCacheability.NoCache)
                        httpResponse.BinaryWrite(CType(DR.GetValue(0), Byte()))
                        ' Only the first matching row with non-null bytes reaches the browser.
                        httpResponse.End()
                    End If

                Loop
            Else
                Console.WriteLine("No records returned.")
            End If

            DR.Close()
            conn.Close()
        End Using
    End Sub

    ''' <summary>
    ''' Button3 download: unlike the other three, it takes its key from a separate session entry and
    ''' a different column.
    ''' </summary>
    Protected Sub SaveFileFS3File(ByVal sender As Object, ByVal e As EventArgs) Handles Button3.Click
        Session("nunu") = 1
        Dim connString As String = GetConnectionStringByName("DefaultConnection")
        Using conn As New NpgsqlConnection(connString)

            Dim command As New NpgsqlCommand("SELECT fstream FROM nast;", conn)
            conn.Open()
            Dim DR As NpgsqlDataReader = command.ExecuteReader
            If DR.HasRows Then
                Do While DR.Read
                    Console.WriteLine(DR.GetBoolean(0))
                Loop
            Else
                Console.WriteLine("No rows found.")
            End If
            DR.Close()

            ' Matches nono against Session("nfnfp"), not Session("nfnf"), so it can point at a
            ' different row than the other handlers. The file name comes from the pdf column.
            command = New NpgsqlCommand("SELECT foto0, pdf FROM vxpril where nono = " & Str(Session("nfnfp")) & ";", conn)

            DR = command.ExecuteReader()

            Dim httpResponse As System.Web.HttpResponse = Response
            Dim s As String

            If DR.HasRows Then

                Do While DR.Read()
                    ' pdf plays the part that put plays in the other tables: it names the file in
                    ' the log line and in the header.
                    s = DR.GetString(1)
                    If DR.IsDBNull(0) Then
                        Console.WriteLine("{0} is unavailable.", s)
                    Else
                        httpResponse.Clear()
                        httpResponse.Buffer = True
                        httpResponse.ContentType = "application/octet-stream"
                        httpResponse.AddHeader("content-disposition", "attachment;filename*=UTF-8''" & Uri.EscapeDataString(s))
                        httpResponse.Charset = ""
                        httpResponse.Cache.SetCacheability(System.Web.HttpCacheability.NoCache)
                        httpResponse.BinaryWrite(CType(DR.GetValue(0), Byte()))
                        ' The response ends here, so the reader and connection are released by the
                        ' Using block's disposal, not by the Close calls below.
                        httpResponse.End()
                    End If

                Loop
            Else
                Console.WriteLine("No records returned.")
            End If

            DR.Close()
            conn.Close()
        End Using
    End Sub
End Class
