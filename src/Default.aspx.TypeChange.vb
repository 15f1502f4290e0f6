' Handles a change of DropDownList1 by showing the one grid that matches the chosen value,
' resetting several session values and rebuilding the queries behind all three grids. It first
' reads the user's login9 row to get a parent key and the viv flag, which decides whether lists
' are narrowed to the user's own rows. That parent then keys a second login9 lookup, and the
' DropDownList2 selection is looked up in rekv to give orgNumber, kept in Session("baas").
' DropDownList3 then picks one of four filters, each in a full and a narrowed form, for the vx,
' ish and vnu tables. All three grids are rebound at the end.
Imports System
Imports System.Linq
Imports System.Web.UI
Imports System.Web.UI.WebControls

Imports System.Data
Imports Npgsql

Partial Class _Default
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' The handler reads all three lists: DropDownList1 picks the visible grid, DropDownList2
    ''' supplies the naim looked up in rekv, and DropDownList3 picks the row filter. SqlDataSource1,
    ''' 2 and 3 receive queries on vx, ish and vnu.
    ''' </summary>
    Protected WithEvents DropDownList1 As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents DropDownList3 As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents DropDownList2 As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents GridView1 As Global.System.Web.UI.WebControls.GridView
    Protected WithEvents SqlDataSource1 As Global.System.Web.UI.WebControls.SqlDataSource
    Protected WithEvents GridView2 As Global.System.Web.UI.WebControls.GridView
    Protected WithEvents SqlDataSource2 As Global.System.Web.UI.WebControls.SqlDataSource
    Protected WithEvents GridView3 As Global.System.Web.UI.WebControls.GridView
    Protected WithEvents SqlDataSource3 As Global.System.Web.UI.WebControls.SqlDataSource
    Protected WithEvents Panel3 As Global.System.Web.UI.WebControls.Panel

    ''' <summary>
    ''' Each step depends on the one before it: the first login9 read gives the key for the second,
    ''' and the viv flag from that first read chooses which query text is assigned. The queries
    ''' therefore run in this order on one connection.
    ''' </summary>
    Protected Sub DropDownList1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles DropDownList1.SelectedIndexChanged
        ' Session("nini") is set to 0 here and again after the grids are rebound, so it is zero
        ' both before and after the work.
        Session("nini") = 0
        ' These are three separate checks. A value that matches none of them leaves every grid's
        ' visibility as it was on the previous request.
        If DropDownList1.SelectedValue = "Входящие" Then
            GridView1.Visible = True
            GridView2.Visible = False
            GridView3.Visible = False
        End If
        If DropDownList1.SelectedValue = "Исходящие" Then
            GridView1.Visible = False
            GridView2.Visible = True
            GridView3.Visible = False
        End If
        If DropDownList1.SelectedValue = "Внутренние" Then
            GridView1.Visible = False
            GridView2.Visible = False
            GridView3.Visible = True
        End If
        ' These resets run for every value of DropDownList1, including one that matched no grid
        ' above.
        Session("sese") = ""
        ' The SortDirection enum value itself is stored, not text.
        Session("dese") = SortDirection.Descending
        Session("serr") = ""
        ' Panel3 is shown and Panel4 to Panel6 are hidden no matter which value was chosen.
        Panel3.Visible = True
        Panel4.Visible = False
        Panel5.Visible = False
        Panel6.Visible = False
        Dim groupKey As String = "не задан"
        ' The defaults hold when no login9 row matches the user. Then groupKey stays "не задан" and
        ' feeds the second query as its key, and Session("aab") and Session("vivas") are not
        ' written at all.
        Dim restricted As Boolean = True
        ' The default of 1 goes into Session("baas") before any query runs. If the rekv lookup
        ' finds nothing, or a query throws first, Session("baas") keeps 1.
        Dim orgNumber As Decimal
        orgNumber = 1
        Session("baas") = orgNumber
        ' A single connection serves all three lookups in turn. Npgsql allows only one open reader
        ' per connection, so each reader is closed before the next ExecuteReader.
        Dim conn As NpgsqlConnection = New NpgsqlConnection(GetConnectionStringByName("DefaultConnection"))
        Try
            Dim sql As String = "SELECT parent, viv FROM login9 where text = @text;"
            Dim cmd As NpgsqlCommand = New NpgsqlCommand(sql, conn)
            ' A missing Session("usverr") is sent as the empty string, so the lookup then matches
            ' only rows whose text is empty.
            cmd.Parameters.AddWithValue("@text", If(CStr(Session("usverr")), ""))
            conn.Open()
            Dim reader As NpgsqlDataReader = cmd.ExecuteReader()
            If reader.HasRows() Then
                ' If several rows match, each pass overwrites the values, so the last row read
                ' decides groupKey, restricted and both session values.
                While reader.Read
                    Console.WriteLine(reader.GetString(0) & vbTab & reader.GetBoolean(1))
                    Session("aab") = reader.GetString(0)
                    groupKey = reader.GetString(0)
                    ' viv becomes the switch used for every query below: False selects the full
                    ' list and True the narrowed one.
                    restricted = reader.GetBoolean(1)
                    Session("vivas") = reader.GetBoolean(1)
                End While
            Else
                Console.WriteLine("No rows found.")
            End If
            reader.Close()
            ' This lookup must follow the first one because its key is the parent read there. Only
            ' rows whose parent is '0_' count. With no match, Session("aad") is not written.
            sql = "SELECT text, parent FROM login9 where key = @key and parent = '0_' ;"
            cmd = New NpgsqlCommand(sql, conn)
            ' groupKey is either the parent from the last matching row or the default set above.
            cmd.Parameters.AddWithValue("@key", If(groupKey, ""))
            reader = cmd.ExecuteReader()
            If reader.HasRows() Then
                While reader.Read
                    Console.WriteLine(reader.GetString(0) & vbTab & reader.GetString(1))
                    ' With several matches the last text read is the one kept.
                    Session("aad") = reader.GetString(0)

                End While
            Else
                Console.WriteLine("No rows found.")
            End If
            reader.Close()
            sql = "SELECT nn FROM rekv where naim=@naim;"
            cmd = New NpgsqlCommand(sql, conn)
            ' The naim sent is the current DropDownList2 selection, whatever it holds on this
            ' postback.
            cmd.Parameters.AddWithValue("@naim", If(DropDownList2.SelectedValue, ""))
            reader = cmd.ExecuteReader()
            If reader.HasRows() Then
                While reader.Read
                    Console.WriteLine(reader.GetDecimal(0))
                    ' nn replaces the default of 1. If several rekv rows share the naim, the last
                    ' one read wins.
                    Session("baas") = reader.GetDecimal(0)
                End While
            Else
                Console.WriteLine("No rows found.")
            End If
            reader.Close()
            conn.Close()

            ' The four values are tested separately, so a DropDownList3 value that matches none
            ' leaves all three SelectCommands unchanged. Every query adds the same derived
            ' columns: datt turns datt0 into a date, so '' gives 01.01.1900 and '15.03.2020' gives
            ' 2020-03-15, and nmm is nmestonah read as a number of up to ten digits, so '42' gives
            ' 42.
            If DropDownList3.SelectedValue = "Все" Then
                ' A viv of False shows every row of the organisation. Otherwise the list is cut to
                ' rows where one of pop1 to pop5 equals @uusa or @adda. A user with no login9 row
                ' keeps restricted True, so they get this narrower view.
                If restricted = False Then
                    ' vx differs from the other two tables: its second date comes from dkk0 rather
                    ' than dsk0, and it is ordered by nom rather than nomis. Newest numbers come
                    ' first in all three tables.
                    SqlDataSource1.SelectCommand = "SELECT *, (CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, (CASE WHEN  dkk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dkk0, 'DD.MM.YYYY') END) AS dkk, to_number(nmestonah, '9999999999') AS nmm FROM vx WHERE org= @bassa ORDER BY nom DESC"
                    SqlDataSource2.SelectCommand = "SELECT *, (CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, (CASE WHEN  dsk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dsk0, 'DD.MM.YYYY') END) AS dsk, to_number(nmestonah, '9999999999') AS nmm FROM ish WHERE org= @bassa ORDER BY nomis DESC"
                    SqlDataSource3.SelectCommand = "SELECT *, (CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, (CASE WHEN  dsk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dsk0, 'DD.MM.YYYY') END) AS dsk, to_number(nmestonah, '9999999999') AS nmm FROM vnu WHERE org= @bassa ORDER BY nomis DESC"
                Else
                    ' This is the narrowed form. It makes ten comparisons, @uusa and @adda each
                    ' against pop1 to pop5, and a row is kept if either value appears in any of
                    ' the five columns.
                    SqlDataSource1.SelectCommand = "SELECT *, (CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, (CASE WHEN  dkk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dkk0, 'DD.MM.YYYY') END) AS dkk, to_number(nmestonah, '9999999999') AS nmm FROM vx WHERE org= @bassa and (pop1= @uusa or pop2= @uusa or pop3= @uusa or pop4= @uusa or pop5= @uusa or pop1= @adda or pop2= @adda or pop3= @adda or pop4= @adda or pop5= @adda) ORDER BY nom DESC"
                    SqlDataSource2.SelectCommand = "SELECT *, (CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, (CASE WHEN  dsk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dsk0, 'DD.MM.YYYY') END) AS dsk, to_number(nmestonah, '9999999999') AS nmm FROM ish WHERE org= @bassa and (pop1= @uusa or pop2= @uusa or pop3= @uusa or pop4= @uusa or pop5= @uusa or pop1= @adda or pop2= @adda or pop3= @adda or pop4= @adda or pop5= @adda) ORDER BY nomis DESC"
                    SqlDataSource3.SelectCommand = "SELECT *, (CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, (CASE WHEN  dsk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dsk0, 'DD.MM.YYYY') END) AS dsk, to_number(nmestonah, '9999999999') AS nmm FROM vnu WHERE org= @bassa and (pop1= @uusa or pop2= @uusa or pop3= @uusa or pop4= @uusa or pop5= @uusa or pop1= @adda or pop2= @adda or pop3= @adda or pop4= @adda or pop5= @adda) ORDER BY nomis DESC"
                End If
            End If
            ' This filter keeps rows whose status column is the empty string. The column is dsnk0
            ' in vx and datisp0 in ish and vnu.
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
            ' This filter keeps flagged rows, testing ktr in vx and kon in ish and vnu. A NULL
            ' flag does not equal TRUE, so such rows are left out.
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
            ' This is the reverse of the "Не исполненные" filter on the same columns. A row whose
            ' column is NULL appears in neither list, because both = '' and <> '' evaluate to NULL
            ' for it.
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
        Finally
            ' conn is assigned before Try, so this check always passes. Dispose releases the
            ' connection even when a query throws, and the exception then skips the rebinding
            ' below.
            If conn IsNot Nothing Then
                conn.Dispose()
            End If
        End Try

        ' All three grids are rebound, hidden ones included, so each one runs the SelectCommand
        ' just assigned to it.
        GridView1.DataBind()
        GridView2.DataBind()
        GridView3.DataBind()
        ' The chosen DropDownList1 value is stored so that later requests in the session can see
        ' which list was selected.
        Session("jura0") = DropDownList1.SelectedValue
        ' These are reset after DataBind, so any change to Session("nini") made while the grids
        ' bind is overwritten with 0.
        Session("nini") = 0
        Session("pepe") = 0

    End Sub

End Class
