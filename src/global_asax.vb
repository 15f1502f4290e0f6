Namespace ASP
    ''' <summary>
    ''' The site's application class, named by the pages' ApplicationInstance properties. The site
    ''' has no Global.asax file, so the host runs a plain HttpApplication.
    ''' </summary>
    Public Class global_asax
        Inherits System.Web.HttpApplication
    End Class
End Namespace
