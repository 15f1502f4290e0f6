Imports System
Imports System.Data
Imports System.Configuration
Imports Npgsql

Partial Public Class Account_Login
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' On the first load of the page, the two session keys that mark a signed-in user are cleared,
    ''' so opening this page signs the current user out.
    ''' </summary>
    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
     If IsPostBack = False Then
      Session.Remove("identy")
      Session.Remove("usverr")
      TextBox1.Focus()
     End If
    End Sub

    ''' <summary>
    ''' Sign-in succeeds when a login9 row matches the cleaned login, its trimmed psw equals the
    ''' cleaned password, and its webo flag is true. The session then gets "identy" = "Yes" and the
    ''' login name in "usverr".
    ''' </summary>
    Protected Sub trylogin(sender As Object, e As EventArgs) Handles Button1.Click
     Dim login As String
     Dim pass As String
     login = Trim(TextBox1.Text)
     login = Replace(login, "'", "")
     login = Replace(login, "»", "")
     login = Replace(login, "«", "")
     login = Replace(login, "--", "")
     login = Replace(login, "%", "")
     login = Replace(login, "*", "")
     login = Replace(login, " from", "")
     login = Replace(login, " FROM", "")
     login = Replace(login, "select ", "")
     login = Replace(login, "SELECT ", "")
     login = Replace(login, "update ", "")
     login = Replace(login, "UPDATE ", "")
     login = Replace(login, "drop ", "")
     login = Replace(login, "DROP ", "")
     pass = Trim(TextBox2.Text)
     pass = Replace(pass, "'", "")
     pass = Replace(pass, "»", "")
     pass = Replace(pass, "«", "")
     pass = Replace(pass, "--", "")
     pass = Replace(pass, "%", "")
     pass = Replace(pass, "*", "")
     pass = Replace(pass, " from", "")
     pass = Replace(pass, " FROM", "")
     pass = Replace(pass, "select ", "")
     pass = Replace(pass, "SELECT ", "")
     pass = Replace(pass, "update ", "")
     pass = Replace(pass, "UPDATE ", "")
     pass = Replace(pass, "drop ", "")
     pass = Replace(pass, "DROP ", "")
     Using cn As New NpgsqlConnection(GetConnectionStringByName("DefaultConnection"))
      Dim cmd As New NpgsqlCommand("SELECT text, psw, webo FROM login9 where text = @login;", cn)
      cmd.Parameters.AddWithValue("login", login & "")
      Dim logincheck As String
      Dim access As Boolean
      Dim dr As NpgsqlDataReader
      cn.Open()
      dr = cmd.ExecuteReader()
       ' An unknown login and a wrong password show the same message.
       If dr.HasRows Then
        While dr.Read()
         Console.WriteLine(dr.GetString(0) & vbTab & dr.GetBoolean(2))
         ' A NULL in psw or webo makes GetString or GetBoolean throw here.
         logincheck = Trim(dr.GetString(1))
         access = dr.GetBoolean(2)
         If logincheck = pass And (access = True) Then
          Session.Item("identy") = "Yes"
          Session.Item("usverr") = login
          ' Redirect with one argument ends the request by raising ThreadAbortException. The loop
          ' and the Close calls below are skipped, but the Using block still disposes the
          ' connection.
          Response.Redirect("~/Default.aspx")
         Else
          Label1.Text = "Неправильные имя пользователя или пароль!"
         End If
        End While
       Else
        Console.WriteLine("No rows found.")
        Label1.Text = "Неправильные имя пользователя или пароль!"
       End If
      dr.Close()
      cn.Close()

     End Using
    End Sub

    ''' <summary>
    ''' This returns Nothing when no connection string with that name is configured.
    ''' </summary>
    Private Shared Function GetConnectionStringByName(ByVal name As String) As String

      Dim ReturnValue As String = Nothing

      Dim settings As ConnectionStringSettings = ConfigurationManager.ConnectionStrings(name)

      If Not (settings Is Nothing) Then ReturnValue = settings.ConnectionString

      Return ReturnValue
     End Function
End Class
