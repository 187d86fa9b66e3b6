' Code-behind for a tile start page that, on the first request only, fills two tile labels with
' localized text looked up through a PageMethods helper in the user's session language.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Imports Telerik.Web.UI
Imports TPBase.Tessere

Public Class Main
    Inherits System.Web.UI.Page

    Protected WithEvents RadTileList1 As Global.Telerik.Web.UI.RadTileList
    Protected WithEvents Image8 As Global.System.Web.UI.WebControls.Image
    Protected WithEvents lblLoyaltyClienti As Global.Telerik.Web.UI.RadLabel
    Protected WithEvents Image1 As Global.System.Web.UI.WebControls.Image
    Protected WithEvents lblLoyaltyTessere As Global.Telerik.Web.UI.RadLabel
    Protected WithEvents Image2 As Global.System.Web.UI.WebControls.Image
    Protected WithEvents lblReports As Global.Telerik.Web.UI.RadLabel

    Private _PageMethods As New PageMethods

    Private Sub InitUI()
        ' The language is read once and reused for both lookups, so both labels always use the
        ' same language.
        Dim mylingua As TPBase.Enumerati.CodLingua = _PageMethods.GetLinguaUtente(Session)
        lblLoyaltyClienti.Text = _PageMethods.GetLocString(10000085, mylingua, Session)
        lblLoyaltyTessere.Text = _PageMethods.GetLocString(10000084, mylingua, Session)
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Runs only on the initial request, not on postbacks, so the lookups happen once per page
        ' visit.
        If Not IsPostBack Then
            InitUI()
        End If
    End Sub
End Class
