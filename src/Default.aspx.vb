' Holds per-request state and server-control references for the page's code-behind: four private
' fields and Protected WithEvents fields that ASP.NET fills with the markup's controls by matching
' each field name to a control ID, so handlers can attach to them with Handles clauses.
Imports Npgsql
Partial Class _Default
    Inherits System.Web.UI.Page
#Region " deklaracii constant"
    ''' <summary>
    ''' ASP.NET builds a new page object for every request, so these fields start empty on each
    ''' postback unless something reloads them.
    ''' </summary>
    Private orgName As String
    ''' <summary>
    ''' A Boolean defaults to False.
    ''' </summary>
    Private restricted As Boolean
    Private searchtext As String
    ''' <summary>
    ''' As a Decimal, userBaseNumber starts at exact zero, not Nothing, so a check for "not yet set"
    ''' cannot tell it apart from a real zero.
    ''' </summary>
    Private userBaseNumber As Decimal

#End Region

    ''' <summary>
    ''' Each field name must match a control ID in the markup; a mismatched name stays Nothing and
    ''' fails on first use.
    ''' </summary>
    Protected WithEvents vers As System.Web.UI.WebControls.Label
    Protected WithEvents Panel10 As System.Web.UI.WebControls.Panel
    Protected WithEvents A1 As System.Web.UI.HtmlControls.HtmlAnchor
    Protected WithEvents loginLink As System.Web.UI.HtmlControls.HtmlAnchor
    Protected WithEvents Panel1 As System.Web.UI.WebControls.Panel
    Protected WithEvents TextBox1 As System.Web.UI.WebControls.TextBox
    Protected WithEvents Button22 As System.Web.UI.WebControls.Button
    Protected WithEvents SqlDataSource4 As System.Web.UI.WebControls.SqlDataSource
    Protected WithEvents Nomervx As System.Web.UI.WebControls.Label
    Protected WithEvents Datvx As System.Web.UI.WebControls.Label
    Protected WithEvents Nositvx As System.Web.UI.WebControls.Label
    Protected WithEvents Tipvx As System.Web.UI.WebControls.Label
    Protected WithEvents Otprvx As System.Web.UI.WebControls.Label
    Protected WithEvents Nishvx As System.Web.UI.WebControls.Label
    Protected WithEvents Datishvx As System.Web.UI.WebControls.Label
    Protected WithEvents Polvx As System.Web.UI.WebControls.Label
    Protected WithEvents Dop5vx As System.Web.UI.WebControls.Label
    Protected WithEvents Temavx As System.Web.UI.WebControls.Label
    Protected WithEvents Dop6vx As System.Web.UI.WebControls.Label
    Protected WithEvents Dapovx As System.Web.UI.WebControls.Label
    Protected WithEvents Dresolvx As System.Web.UI.WebControls.Label
    Protected WithEvents Dop4vx As System.Web.UI.WebControls.Label
    Protected WithEvents Nashinvx As System.Web.UI.WebControls.Label

    ''' <summary>
    ''' ASP.NET creates the page through this parameterless constructor on each request.
    ''' </summary>
    Public Sub New()
    End Sub

End Class
