''' <summary>
''' Exposes the current request's profile and application object as strongly typed read-only
''' properties by casting the untyped `Context` members.
''' </summary>
Public Class Contact
    Inherits System.Web.UI.Page
    Protected ReadOnly Property Profile As System.Web.Profile.DefaultProfile
        Get
            Return CType(Context.Profile, System.Web.Profile.DefaultProfile)
        End Get
    End Property
    Protected ReadOnly Property ApplicationInstance() As ASP.global_asax
        Get
            Return CType(Context.ApplicationInstance, ASP.global_asax)
        End Get
    End Property
End Class
