Imports System.Web.Security
Imports Npgsql

Partial Public Class Account_Login
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Protected WithEvents TextBox1 As Global.System.Web.UI.WebControls.TextBox

    Protected WithEvents TextBox2 As Global.System.Web.UI.WebControls.TextBox

    Protected WithEvents Label1 As Global.System.Web.UI.WebControls.Label

    Protected WithEvents Button1 As Global.System.Web.UI.WebControls.Button

    ''' <summary>
    ''' Win32 Sleep blocks the thread serving this request for the given number of milliseconds.
    ''' </summary>
    Private Declare Ansi Sub Sleep Lib "kernel32" (ByVal dwMilliseconds As Long)

    Public Sub New()
    End Sub

    Protected ReadOnly Property Profile() As Global.System.Web.Profile.DefaultProfile
        Get
            Return CType(Me.Context.Profile, Global.System.Web.Profile.DefaultProfile)
        End Get
    End Property

    Protected ReadOnly Property ApplicationInstance() As Global.ASP.global_asax
        Get
            ' CType throws InvalidCastException when the running application instance is not of
            ' the global_asax type.
            Return CType(Me.Context.ApplicationInstance, Global.ASP.global_asax)
        End Get
    End Property

End Class
