' Serves stored file contents from a PostgreSQL database as browser downloads, and turns the rows
' of several grids on the page into click links. Each download handler follows the same sequence.
' It marks the session, opens one connection, and reads every row of nast to the console. It then
' looks up a byte column and a file name keyed by a session value, and streams the first non-null
' bytes as an attachment, which ends the request. The Button4 to Button7 handlers read the name
' and the bytes from one row, while the Button9 to Button11 handlers read the name from one table
' and the bytes from a second table, both keyed by Session("nini"). The paging and sorting
' handlers only store the grid's requested page, sort column and direction in session for other
' code to act on.
Imports System
Imports System.Data
Imports Npgsql
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.IO
Partial Public Class _Default
    Inherits Page
    ''' <summary>
    ''' Handles Button4 by sending the file stored in vnpril for the record whose nono matches
    ''' Session("nfnfp").
    ''' </summary>
    Protected Sub SaveFileFS4File(sender As Object, e As EventArgs) Handles Button4.Click

        ' Set before the connection opens, so the flag stays in session even when the download
        ' below cuts the request short.
        Session("nunu") = 1



        Dim connString As String = GetConnectionStringByName("DefaultConnection")
        Using conn As New NpgsqlConnection(connString)

            Dim cmd As New NpgsqlCommand("SELECT fstream FROM nast;", conn)
            conn.Open()


            ' Reads every nast row and writes its first column, read as a Boolean, to the console;
            ' nothing from this query feeds the download.
            Dim dr As NpgsqlDataReader = cmd.ExecuteReader()
            If dr.HasRows Then
                While dr.Read()
                    Console.WriteLine(dr.GetBoolean(0))
                End While
            Else
                Console.WriteLine("No rows found.")
            End If
            ' Closed before cmd1 runs because an Npgsql connection allows only one open reader at
            ' a time, so the second ExecuteReader would fail while this one is open.
            dr.Close()


            Dim FileName As String = ""
            Dim cmd1 As New NpgsqlCommand("SELECT foto0, pdf FROM vnpril where nono = @id;", conn)
            ' Str turns the session number into text and Val reads it back as a Double, so 42
            ' becomes " 42" and then 42.0, and the parameter is sent as a double.
            cmd1.Parameters.AddWithValue("@id", Val(Str(Session("nfnfp"))))
            dr = cmd1.ExecuteReader()
            If dr.HasRows Then
                While dr.Read()
                    ' Column 1 holds the download name and is read before the null test, so the
                    ' console message can use it even when no bytes are stored.
                    FileName = dr.GetString(1)
                    ' A null byte column means nothing to send: the name is logged and the loop
                    ' moves on to the next matching row.
                    If dr.IsDBNull(0) Then
                        Console.WriteLine("{0} is unavailable.", FileName)
                    Else
                        ' Clearing discards page markup already buffered, so the body carries only
                        ' the file bytes.
                        Response.Clear()
                        Response.Buffer = True
                        Response.ContentType = "application/octet-stream"

                        ' The name is percent-encoded for the UTF-8 filename form, so a name such
                        ' as "report 1.pdf" is sent as report%201.pdf and non-ASCII names survive
                        ' the header.
                        Response.AddHeader("content-disposition", "attachment;filename*=UTF-8''" & Uri.EscapeDataString(FileName))
                        Response.Charset = ""

                        Response.Cache.SetCacheability(HttpCacheability.NoCache)

                        ' The stored value is cast straight to a byte array, so the column must
                        ' come back from Npgsql as binary data.
                        Response.BinaryWrite(CType(dr.GetValue(0), Byte()))
                        ' Response.End ends the request by throwing ThreadAbortException. As a
                        ' result, only the first row with stored bytes is sent, and the lines
                        ' after it never run, although the Using block still disposes the
                        ' connection.
                        Response.End()
                    End If
                End While
            Else
                ' With no matching row nothing is written, and the postback renders the page as
                ' usual.
                Console.WriteLine("No records returned.")


            End If
            dr.Close()

            ' Reached only when no file was sent.
            conn.Close()

        End Using


    End Sub

    '==============================================================================================================================

    Protected Sub SaveFileFS5File(sender As Object, e As EventArgs) Handles Button5.Click

        ' Same flow as the Button4 handler, but reads avxof by dopn using Session("nfnfg"), with
        ' foto1 as the file name column.
        Session("nunu") = 1



        Dim connString As String = GetConnectionStringByName("DefaultConnection")
        Using conn As New NpgsqlConnection(connString)

            Dim cmd As New NpgsqlCommand("SELECT fstream FROM nast;", conn)
            conn.Open()


            Dim dr As NpgsqlDataReader = cmd.ExecuteReader()
            If dr.HasRows Then
                While dr.Read()
                    Console.WriteLine(dr.GetBoolean(0))
                End While
            Else
                Console.WriteLine("No rows found.")
            End If
            dr.Close()


            Dim FileName As String = ""
            Dim cmd1 As New NpgsqlCommand("SELECT foto0, foto1 FROM avxof where dopn = @id;", conn)
            ' Key is converted the same way as in the Button4 handler, for example 42 becomes
            ' 42.0.
            cmd1.Parameters.AddWithValue("@id", Val(Str(Session("nfnfg"))))
            dr = cmd1.ExecuteReader()
            If dr.HasRows Then
                While dr.Read()
                    FileName = dr.GetString(1)
                    If dr.IsDBNull(0) Then
                        Console.WriteLine("{0} is unavailable.", FileName)
                    Else
                        Response.Clear()
                        Response.Buffer = True
                        Response.ContentType = "application/octet-stream"

                        Response.AddHeader("content-disposition", "attachment;filename*=UTF-8''" & Uri.EscapeDataString(FileName))
                        Response.Charset = ""

                        Response.Cache.SetCacheability(HttpCacheability.NoCache)

                        Response.BinaryWrite(CType(dr.GetValue(0), Byte()))
                        Response.End()
                    End If
                End While
            Else
                Console.WriteLine("No records returned.")


            End If
            dr.Close()

            conn.Close()

        End Using


    End Sub
    '==============================================================================================================================

    Protected Sub SaveFileFS6File(sender As Object, e As EventArgs) Handles Button6.Click

        ' Same flow as the Button5 handler against aisof, also keyed by Session("nfnfg") on dopn.
        Session("nunu") = 1



        Dim connString As String = GetConnectionStringByName("DefaultConnection")
        Using conn As New NpgsqlConnection(connString)

            Dim cmd As New NpgsqlCommand("SELECT fstream FROM nast;", conn)
            conn.Open()


            Dim dr As NpgsqlDataReader = cmd.ExecuteReader()
            If dr.HasRows Then
                While dr.Read()
                    Console.WriteLine(dr.GetBoolean(0))
                End While
            Else
                Console.WriteLine("No rows found.")
            End If
            dr.Close()


            Dim FileName As String = ""
            ' Only the table differs from the Button5 query, so both buttons pick their record
            ' from the same session key.
            Dim cmd1 As New NpgsqlCommand("SELECT foto0, foto1 FROM aisof where dopn = @id;", conn)
            cmd1.Parameters.AddWithValue("@id", Val(Str(Session("nfnfg"))))
            dr = cmd1.ExecuteReader()
            If dr.HasRows Then
                While dr.Read()
                    FileName = dr.GetString(1)
                    If dr.IsDBNull(0) Then
                        Console.WriteLine("{0} is unavailable.", FileName)
                    Else
                        Response.Clear()
                        Response.Buffer = True
                        Response.ContentType = "application/octet-stream"

                        Response.AddHeader("content-disposition", "attachment;filename*=UTF-8''" & Uri.EscapeDataString(FileName))
                        Response.Charset = ""

                        Response.Cache.SetCacheability(HttpCacheability.NoCache)

                        Response.BinaryWrite(CType(dr.GetValue(0), Byte()))
                        Response.End()
                    End If
                End While
            Else
                Console.WriteLine("No records returned.")


            End If
            dr.Close()

            conn.Close()

        End Using


    End Sub

    '===============================================================================================
    Protected Sub SaveFileFS7File(sender As Object, e As EventArgs) Handles Button7.Click

        ' Same flow as the Button5 handler against avnof, keyed by Session("nfnfg") on dopn.
        Session("nunu") = 1



        Dim connString As String = GetConnectionStringByName("DefaultConnection")
        Using conn As New NpgsqlConnection(connString)

            Dim cmd As New NpgsqlCommand("SELECT fstream FROM nast;", conn)
            conn.Open()


            Dim dr As NpgsqlDataReader = cmd.ExecuteReader()
            If dr.HasRows Then
                While dr.Read()
                    Console.WriteLine(dr.GetBoolean(0))
                End While
            Else
                Console.WriteLine("No rows found.")
            End If
            dr.Close()


            Dim FileName As String = ""
            Dim cmd1 As New NpgsqlCommand("SELECT foto0, foto1 FROM avnof where dopn = @id;", conn)
            cmd1.Parameters.AddWithValue("@id", Val(Str(Session("nfnfg"))))
            dr = cmd1.ExecuteReader()
            If dr.HasRows Then
                While dr.Read()
                    FileName = dr.GetString(1)
                    If dr.IsDBNull(0) Then
                        Console.WriteLine("{0} is unavailable.", FileName)
                    Else
                        Response.Clear()
                        Response.Buffer = True
                        Response.ContentType = "application/octet-stream"

                        Response.AddHeader("content-disposition", "attachment;filename*=UTF-8''" & Uri.EscapeDataString(FileName))
                        Response.Charset = ""

                        Response.Cache.SetCacheability(HttpCacheability.NoCache)

                        Response.BinaryWrite(CType(dr.GetValue(0), Byte()))
                        Response.End()
                    End If
                End While
            Else
                Console.WriteLine("No records returned.")


            End If
            dr.Close()

            conn.Close()

        End Using


    End Sub


    '-------------------------------------------------------------------------------------
    Protected Sub SaveFileFS9File(sender As Object, e As EventArgs) Handles Button9.Click

        ' Handles Button9 in two lookups, both keyed by Session("nini") on nom: the name comes
        ' from vx and the bytes from filevx.
        Session("nunu") = 1

        Dim connString As String = GetConnectionStringByName("DefaultConnection")
        Using conn As New NpgsqlConnection(connString)

            Dim cmd As New NpgsqlCommand("SELECT fstream FROM nast;", conn)
            conn.Open()

            Dim dr As NpgsqlDataReader = cmd.ExecuteReader()
            If dr.HasRows Then
                While dr.Read()
                    Console.WriteLine(dr.GetBoolean(0))
                End While
            Else
                Console.WriteLine("No rows found.")
            End If
            dr.Close()


            Dim FileName As String = ""
            ' If several vx rows match, the last one's foto2 becomes the name; if none match,
            ' FileName stays empty and any download goes out with an empty name.
            cmd = New NpgsqlCommand("SELECT foto2 FROM vx where nom = @id;", conn)
            cmd.Parameters.AddWithValue("@id", Val(Str(Session("nini"))))
            dr = cmd.ExecuteReader()
            FileName = ""
            If dr.HasRows Then
                While dr.Read()
                    FileName = dr.GetString(0)
                End While
            Else
                Console.WriteLine("No records returned.")
            End If
            dr.Close()

            ' Runs after the name lookup so that FileName is already set when the header is
            ' written; only the first non-null row is sent because the response ends there.
            cmd = New NpgsqlCommand("SELECT foto0 FROM filevx where nom = @id;", conn)
            cmd.Parameters.AddWithValue("@id", Val(Str(Session("nini"))))
            dr = cmd.ExecuteReader()
            If dr.HasRows Then
                While dr.Read()
                    If dr.IsDBNull(0) Then
                        Console.WriteLine("{0} is unavailable.", FileName)
                    Else
                        Response.Clear()
                        Response.Buffer = True
                        Response.ContentType = "application/octet-stream"

                        Response.AddHeader("content-disposition", "attachment;filename*=UTF-8''" & Uri.EscapeDataString(FileName))
                        Response.Charset = ""

                        Response.Cache.SetCacheability(HttpCacheability.NoCache)

                        Response.BinaryWrite(CType(dr.GetValue(0), Byte()))
                        Response.End()
                    End If
                End While

            Else
                Console.WriteLine("No records returned.")
            End If
            dr.Close()

            conn.Close()

        End Using

    End Sub

    '=============================================================================================================================

    Protected Sub SaveFileFS10File(sender As Object, e As EventArgs) Handles Button10.Click

        ' Mirrors the Button9 handler with ish for the name and fileis for the bytes, both matched
        ' on nomis.
        Session("nunu") = 1

        Dim connString As String = GetConnectionStringByName("DefaultConnection")
        Using conn As New NpgsqlConnection(connString)

            Dim cmd As New NpgsqlCommand("SELECT fstream FROM nast;", conn)
            conn.Open()

            Dim dr As NpgsqlDataReader = cmd.ExecuteReader()
            If dr.HasRows Then
                While dr.Read()
                    Console.WriteLine(dr.GetBoolean(0))
                End While
            Else
                Console.WriteLine("No rows found.")
            End If
            dr.Close()


            Dim FileName As String = ""
            ' If several rows match, the last one's name wins, the same as in the vx lookup.
            cmd = New NpgsqlCommand("SELECT foto2 FROM ish where nomis = @id;", conn)
            cmd.Parameters.AddWithValue("@id", Val(Str(Session("nini"))))
            dr = cmd.ExecuteReader()
            FileName = ""
            If dr.HasRows Then
                While dr.Read()
                    FileName = dr.GetString(0)
                End While
            Else
                Console.WriteLine("No records returned.")
            End If
            dr.Close()

            cmd = New NpgsqlCommand("SELECT foto0 FROM fileis where nomis = @id;", conn)
            cmd.Parameters.AddWithValue("@id", Val(Str(Session("nini"))))
            dr = cmd.ExecuteReader()
            If dr.HasRows Then
                While dr.Read()
                    If dr.IsDBNull(0) Then
                        Console.WriteLine("{0} is unavailable.", FileName)
                    Else
                        Response.Clear()
                        Response.Buffer = True
                        Response.ContentType = "application/octet-stream"

                        Response.AddHeader("content-disposition", "attachment;filename*=UTF-8''" & Uri.EscapeDataString(FileName))
                        Response.Charset = ""

                        Response.Cache.SetCacheability(HttpCacheability.NoCache)

                        Response.BinaryWrite(CType(dr.GetValue(0), Byte()))
                        Response.End()
                    End If
                End While

            Else
                Console.WriteLine("No records returned.")
            End If
            dr.Close()

            conn.Close()

        End Using

    End Sub

    '===============
    Protected Sub SaveFileFS11File(sender As Object, e As EventArgs) Handles Button11.Click

        ' Mirrors the Button9 handler with vnu for the name and filevnu for the bytes, both
        ' matched on nomis.
        Session("nunu") = 1

        Dim connString As String = GetConnectionStringByName("DefaultConnection")
        Using conn As New NpgsqlConnection(connString)

            Dim cmd As New NpgsqlCommand("SELECT fstream FROM nast;", conn)
            conn.Open()

            Dim dr As NpgsqlDataReader = cmd.ExecuteReader()
            If dr.HasRows Then
                While dr.Read()
                    Console.WriteLine(dr.GetBoolean(0))
                End While
            Else
                Console.WriteLine("No rows found.")
            End If
            dr.Close()


            Dim FileName As String = ""
            ' If no vnu row matches, FileName stays empty while the bytes from filevnu can still
            ' be sent.
            cmd = New NpgsqlCommand("SELECT foto2 FROM vnu where nomis = @id;", conn)
            cmd.Parameters.AddWithValue("@id", Val(Str(Session("nini"))))
            dr = cmd.ExecuteReader()
            FileName = ""
            If dr.HasRows Then
                While dr.Read()
                    FileName = dr.GetString(0)
                End While
            Else
                Console.WriteLine("No records returned.")
            End If
            dr.Close()

            cmd = New NpgsqlCommand("SELECT foto0 FROM filevnu where nomis = @id;", conn)
            cmd.Parameters.AddWithValue("@id", Val(Str(Session("nini"))))
            dr = cmd.ExecuteReader()
            If dr.HasRows Then
                While dr.Read()
                    If dr.IsDBNull(0) Then
                        Console.WriteLine("{0} is unavailable.", FileName)
                    Else
                        Response.Clear()
                        Response.Buffer = True
                        Response.ContentType = "application/octet-stream"

                        Response.AddHeader("content-disposition", "attachment;filename*=UTF-8''" & Uri.EscapeDataString(FileName))
                        Response.Charset = ""

                        Response.Cache.SetCacheability(HttpCacheability.NoCache)

                        Response.BinaryWrite(CType(dr.GetValue(0), Byte()))
                        Response.End()
                    End If
                End While

            Else
                Console.WriteLine("No records returned.")
            End If
            dr.Close()

            conn.Close()

        End Using

    End Sub
    '================

    Protected Sub GridView_RowDataBound(sender As Object, ByVal e As GridViewRowEventArgs)


        ' Shades the row whose first cell equals Session("nini") and makes each data row navigate
        ' to Default.aspx?id= plus its first cell. The idp value "0" stands when the session value
        ' is not above zero.
        Dim idp As String = "0"

        ' Str puts a leading space before a positive number, so Trim is needed for the match: 7
        ' becomes " 7" and then "7".
        If (Session("nini") > 0) Then
            idp = Trim(Str(Session("nini")))
        End If

        ' Runs for every row type, header included, and indexes cells 0 to 4, so each row needs
        ' five cells; a row whose first cell reads "7" gets all five shaded gray.
        If Trim(e.Row.Cells(0).Text) = idp Then
            e.Row.Cells(0).BackColor = Drawing.Color.LightGray
            e.Row.Cells(1).BackColor = Drawing.Color.LightGray
            e.Row.Cells(2).BackColor = Drawing.Color.LightGray
            e.Row.Cells(3).BackColor = Drawing.Color.LightGray
            e.Row.Cells(4).BackColor = Drawing.Color.LightGray
        End If

        ' Only data rows get hover and click behaviour, so the header and footer are left
        ' unchanged.
        If e.Row.RowType = DataControlRowType.DataRow Then


            ' The first cell's text goes into the URL unchanged, so a cell reading "15" links to
            ' Default.aspx?id=15.
            Dim itemX As String = e.Row.Cells(0).Text

            ' Hover changes the row's bgColor and leaving resets it to #efeeef, which applies to
            ' the shaded row too.
            e.Row.Attributes("onMouseOver") = "this.bgColor='wheat';"
            e.Row.Attributes("onMouseLeave") = "this.bgColor='#efeeef';"
            e.Row.Attributes("style") = "CURSOR: hand;"
            ' Clicking loads the page again with a GET request carrying the value, rather than
            ' posting back.
            e.Row.Attributes("onClick") = "window.location.href='Default.aspx?id=" & itemX & "';"

        End If


    End Sub

    ''' <summary>
    ''' Same link setup as GridView_RowDataBound without the highlight, passing the first cell under
    ''' the query key "if".
    ''' </summary>
    Protected Sub GridView_RowDataBoundF(ByVal sender As Object, ByVal e As GridViewRowEventArgs)

        If e.Row.RowType = DataControlRowType.DataRow Then

            Dim itemX As String = e.Row.Cells(0).Text


            e.Row.Attributes("onMouseOver") = "this.bgColor='wheat';"
            e.Row.Attributes("onMouseLeave") = "this.bgColor='#efeeef';"
            e.Row.Attributes("style") = "CURSOR: hand;"
            e.Row.Attributes("onClick") = "window.location.href='Default.aspx?if=" & itemX & "';"


        End If

    End Sub
    '=========

    Protected Sub GridView_RowDataBoundP(ByVal sender As Object, ByVal e As GridViewRowEventArgs)

        ' Same as GridView_RowDataBoundF, but the first cell travels under the query key "ip".
        If e.Row.RowType = DataControlRowType.DataRow Then

            Dim itemX As String = e.Row.Cells(0).Text


            e.Row.Attributes("onMouseOver") = "this.bgColor='wheat';"
            e.Row.Attributes("onMouseLeave") = "this.bgColor='#efeeef';"
            e.Row.Attributes("style") = "CURSOR: hand;"
            e.Row.Attributes("onClick") = "window.location.href='Default.aspx?ip=" & itemX & "';"


        End If

    End Sub

    ''' <summary>
    ''' Same as GridView_RowDataBoundF, but the first cell travels under the query key "ig".
    ''' </summary>
    Protected Sub GridView_RowDataBoundG(ByVal sender As Object, ByVal e As GridViewRowEventArgs)

        If e.Row.RowType = DataControlRowType.DataRow Then

            Dim itemX As String = e.Row.Cells(0).Text


            e.Row.Attributes("onMouseOver") = "this.bgColor='wheat';"
            e.Row.Attributes("onMouseLeave") = "this.bgColor='#efeeef';"
            e.Row.Attributes("style") = "CURSOR: hand;"
            e.Row.Attributes("onClick") = "window.location.href='Default.aspx?ig=" & itemX & "';"


        End If

    End Sub

    ''' <summary>
    ''' Leaves every row as it is.
    ''' </summary>
    Protected Sub GridView_RowDataBoundO(ByVal sender As Object, ByVal e As GridViewRowEventArgs)


    End Sub


    ''' <summary>
    ''' Only records the requested page: it does not set the grid's PageIndex or rebind, so the grid
    ''' changes page only if other code reads Session("pepe").
    ''' </summary>
    Public Sub DtGridView_PageIndexChanging(ByVal sender As Object, ByVal e As GridViewPageEventArgs)

        Dim pageIndex As Integer

        ' Get new page index from PageIndexChangingEventArgs
        pageIndex = e.NewPageIndex + 1
        ' Stored as a one-based string, so NewPageIndex 0 is saved as "1" and NewPageIndex 2 as
        ' "3"; readers must subtract one to get back a GridView index.
        Session("pepe") = pageIndex.ToString()

    End Sub

    ''' <summary>
    ''' Like the paging handler, this only records the request; sorting the data is left to whatever
    ''' reads these session keys.
    ''' </summary>
    Public Sub DtGridView_Sorting(ByVal sender As Object, ByVal e As GridViewSortEventArgs)

        ' Save new sorting column and direction.
        Session("sese") = e.SortExpression
        ' The SortDirection enum value is stored as is, not as text, so code that reads
        ' Session("dese") must cast it back.
        Session("dese") = e.SortDirection
    End Sub

End Class
