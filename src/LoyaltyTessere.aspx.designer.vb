Option Strict On
Option Explicit On


Partial Public Class LoyaltyTessere

    '''<summary>
    '''Controllo RadCodeBlock1.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione di campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents RadCodeBlock1 As Global.Telerik.Web.UI.RadCodeBlock

    '''<summary>
    '''Controllo RadAjaxManager1.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione di campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents RadAjaxManager1 As Global.Telerik.Web.UI.RadAjaxManager

    '''<summary>
    '''Controllo RadAjaxLoadingPanel1.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione di campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents RadAjaxLoadingPanel1 As Global.Telerik.Web.UI.RadAjaxLoadingPanel

    '''<summary>
    '''Controllo RadAjaxLoadingPanel2.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione di campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents RadAjaxLoadingPanel2 As Global.Telerik.Web.UI.RadAjaxLoadingPanel

    '''<summary>
    '''Controllo rwDlgWarn.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione di campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents rwDlgWarn As Global.Telerik.Web.UI.RadWindow

    '''<summary>
    '''Controllo imgDlgWarn.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione di campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents imgDlgWarn As Global.System.Web.UI.WebControls.Image

    '''<summary>
    '''Controllo lblDlgWarn.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione di campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents lblDlgWarn As Global.Telerik.Web.UI.RadLabel

    '''<summary>
    '''Controllo rbDlgWarnConferma.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione di campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents rbDlgWarnConferma As Global.Telerik.Web.UI.RadButton

    '''<summary>
    '''Controllo rwDlgMsg.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione di campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents rwDlgMsg As Global.Telerik.Web.UI.RadWindow

    '''<summary>
    '''Controllo imgDlgMsg.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione di campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents imgDlgMsg As Global.System.Web.UI.WebControls.Image

    '''<summary>
    '''Controllo lblDlgMsg.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione di campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents lblDlgMsg As Global.Telerik.Web.UI.RadLabel

    '''<summary>
    '''Controllo rbDlgMsgConferma.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione di campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents rbDlgMsgConferma As Global.Telerik.Web.UI.RadButton

    '''<summary>
    '''Controllo rwFilter.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione di campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents rwFilter As Global.Telerik.Web.UI.RadWindow

    '''<summary>
    '''Controllo lblFilterCodiceTessera.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione di campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents lblFilterCodiceTessera As Global.Telerik.Web.UI.RadLabel

    '''<summary>
    '''Controllo txtFilterCodTessera.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione di campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents txtFilterCodTessera As Global.Telerik.Web.UI.RadTextBox

    '''<summary>
    '''Controllo lblFilterNome.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione di campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents lblFilterNome As Global.Telerik.Web.UI.RadLabel

    '''<summary>
    '''Controllo txtFilterNome.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione di campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents txtFilterNome As Global.Telerik.Web.UI.RadTextBox

    '''<summary>
    '''Controllo lblFilterCognome.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione di campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents lblFilterCognome As Global.Telerik.Web.UI.RadLabel

    '''<summary>
    '''Controllo txtFilterCognome.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione di campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents txtFilterCognome As Global.Telerik.Web.UI.RadTextBox

    '''<summary>
    '''Controllo lblFilterCategoria.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione di campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents lblFilterCategoria As Global.Telerik.Web.UI.RadLabel

    '''<summary>
    '''Controllo ddlFilterCategoriaFid.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione di campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents ddlFilterCategoriaFid As Global.Telerik.Web.UI.RadComboBox

    '''<summary>
    '''Controllo lblFilterCircuito.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione di campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents lblFilterCircuito As Global.Telerik.Web.UI.RadLabel

    '''<summary>
    '''Controllo ddlFilterCircuitoFid.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione di campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents ddlFilterCircuitoFid As Global.Telerik.Web.UI.RadComboBox

    '''<summary>
    '''Controllo lblFilterPuntoVendita.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione di campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents lblFilterPuntoVendita As Global.Telerik.Web.UI.RadLabel

    '''<summary>
    '''Controllo ddlFilterPuntiVendita.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione di campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents ddlFilterPuntiVendita As Global.Telerik.Web.UI.RadComboBox

    '''<summary>
    '''Controllo rbFilterApplica.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione di campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents rbFilterApplica As Global.Telerik.Web.UI.RadButton

    '''<summary>
    '''Controllo rbFilterPulisci.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione di campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents rbFilterPulisci As Global.Telerik.Web.UI.RadButton

    '''<summary>
    '''Controllo rwCard.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione di campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents rwCard As Global.Telerik.Web.UI.RadWindow

    '''<summary>
    '''Controllo rwReplaceCard.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione di campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents rwReplaceCard As Global.Telerik.Web.UI.RadWindow

    '''<summary>
    '''Controllo lblOldCardCode.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione di campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents lblOldCardCode As Global.Telerik.Web.UI.RadLabel

    '''<summary>
    '''Controllo txtOldCardCode.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione di campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents txtOldCardCode As Global.Telerik.Web.UI.RadTextBox

    '''<summary>
    '''Controllo lblNewCardCode.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione di campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents lblNewCardCode As Global.Telerik.Web.UI.RadLabel

    '''<summary>
    '''Controllo txtNewCardCode.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione di campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents txtNewCardCode As Global.Telerik.Web.UI.RadTextBox

    '''<summary>
    '''Controllo rbReplaceConfirm.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione di campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents rbReplaceConfirm As Global.Telerik.Web.UI.RadButton

    '''<summary>
    '''Controllo rwManualPoints.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione di campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents rwManualPoints As Global.Telerik.Web.UI.RadWindow

    '''<summary>
    '''Controllo lblManualPointsCardCode.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione di campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents lblManualPointsCardCode As Global.Telerik.Web.UI.RadLabel

    '''<summary>
    '''Controllo txtManualPointsCardCode.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione di campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents txtManualPointsCardCode As Global.Telerik.Web.UI.RadTextBox

    '''<summary>
    '''Controllo lblManualPointsPunti.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione di campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents lblManualPointsPunti As Global.Telerik.Web.UI.RadLabel

    '''<summary>
    '''Controllo numManualPointsPunti.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione di campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents numManualPointsPunti As Global.Telerik.Web.UI.RadNumericTextBox

    '''<summary>
    '''Controllo lblManualPointsPuntoVendita.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione di campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents lblManualPointsPuntoVendita As Global.Telerik.Web.UI.RadLabel

    '''<summary>
    '''Controllo ddlManualPointsPuntiVendita.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione di campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents ddlManualPointsPuntiVendita As Global.Telerik.Web.UI.RadComboBox

    '''<summary>
    '''Controllo lblManualPointsRaccolta.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione di campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents lblManualPointsRaccolta As Global.Telerik.Web.UI.RadLabel

    '''<summary>
    '''Controllo ddlManualPointsRaccolte.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione di campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents ddlManualPointsRaccolte As Global.Telerik.Web.UI.RadComboBox

    '''<summary>
    '''Controllo lblManualPointsAccumulatore.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione di campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents lblManualPointsAccumulatore As Global.Telerik.Web.UI.RadLabel

    '''<summary>
    '''Controllo ddlManualPointsAccumulatori.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione di campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents ddlManualPointsAccumulatori As Global.Telerik.Web.UI.RadComboBox

    '''<summary>
    '''Controllo lblManualPointsNota.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione di campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents lblManualPointsNota As Global.Telerik.Web.UI.RadLabel

    '''<summary>
    '''Controllo txtManualPointsNota.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione di campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents txtManualPointsNota As Global.Telerik.Web.UI.RadTextBox

    '''<summary>
    '''Controllo rbManualPointConfirm.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione di campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents rbManualPointConfirm As Global.Telerik.Web.UI.RadButton

    '''<summary>
    '''Controllo hfCodOperazione.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione di campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents hfCodOperazione As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''Controllo lblPageTitle.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione di campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents lblPageTitle As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controllo tbMain.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione di campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents tbMain As Global.Telerik.Web.UI.RadToolBar

    '''<summary>
    '''Controllo i0.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione di campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents i0 As Global.Telerik.Web.UI.RadToolBarButton

    '''<summary>
    '''Controllo i1.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione di campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents i1 As Global.Telerik.Web.UI.RadToolBarButton

    '''<summary>
    '''Controllo i2.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione di campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents i2 As Global.Telerik.Web.UI.RadToolBarButton

    '''<summary>
    '''Controllo i3.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione di campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents i3 As Global.Telerik.Web.UI.RadToolBarButton

    '''<summary>
    '''Controllo i4.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione di campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents i4 As Global.Telerik.Web.UI.RadToolBarButton

    '''<summary>
    '''Controllo i5.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione di campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents i5 As Global.Telerik.Web.UI.RadToolBarButton

    '''<summary>
    '''Controllo i6.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione di campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents i6 As Global.Telerik.Web.UI.RadToolBarButton

    '''<summary>
    '''Controllo i7.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione di campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents i7 As Global.Telerik.Web.UI.RadToolBarButton

    '''<summary>
    '''Controllo rgTessere.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione di campo dal file del designer al file code-behind.
    '''</remarks>
    Protected WithEvents rgTessere As Global.Telerik.Web.UI.RadGrid
End Class
