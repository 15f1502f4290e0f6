''' <summary>
''' On every load, this page writes a fixed version caption into the vers label; it also exposes the
''' current request's profile and application instance, cast to their generated types.
''' </summary>
Public Class About
    Inherits System.Web.UI.Page

    Protected WithEvents vers As Global.System.Web.UI.WebControls.Label

    Protected ReadOnly Property Profile() As Global.System.Web.Profile.DefaultProfile
        Get
            Return CType(Me.Context.Profile, Global.System.Web.Profile.DefaultProfile)
        End Get
    End Property

    Protected ReadOnly Property ApplicationInstance() As Global.ASP.global_asax
        Get
            Return CType(Me.Context.ApplicationInstance, Global.ASP.global_asax)
        End Get
    End Property

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
    ' The caption is a literal set again on each request, including postbacks, so changing the
    ' displayed version means editing this string.
    vers.Text = "Регистрация документов организации 4.3 версия MS SQL (Web клиент)"
    End Sub

End Class
