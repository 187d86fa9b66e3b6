Option Strict On
Option Explicit On


Partial Public Class LoyaltyTessera

    '''<summary>
    '''Controllo form1.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo spostandola dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''Controllo RadScriptManager1.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo spostandola dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents RadScriptManager1 As Global.Telerik.Web.UI.RadScriptManager

    '''<summary>
    '''Controllo rwDlgMsg.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo spostandola dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents rwDlgMsg As Global.Telerik.Web.UI.RadWindow

    '''<summary>
    '''Controllo imgDlgMsg.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo spostandola dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents imgDlgMsg As Global.System.Web.UI.WebControls.Image

    '''<summary>
    '''Controllo lblDlgMsg.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo spostandola dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents lblDlgMsg As Global.Telerik.Web.UI.RadLabel

    '''<summary>
    '''Controllo rbDlgMsgConferma.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo spostandola dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents rbDlgMsgConferma As Global.Telerik.Web.UI.RadButton

    '''<summary>
    '''Controllo lblInfo.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo spostandola dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents lblInfo As Global.Telerik.Web.UI.RadLabel

    '''<summary>
    '''Controllo lblPuntoVendita.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo spostandola dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents lblPuntoVendita As Global.Telerik.Web.UI.RadLabel

    '''<summary>
    '''Controllo ddlPuntiVendita.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo spostandola dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents ddlPuntiVendita As Global.Telerik.Web.UI.RadComboBox

    '''<summary>
    '''Controllo lblStato.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo spostandola dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents lblStato As Global.Telerik.Web.UI.RadLabel

    '''<summary>
    '''Controllo ddlStato.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo spostandola dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents ddlStato As Global.Telerik.Web.UI.RadComboBox

    '''<summary>
    '''Controllo lblCategoria.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo spostandola dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents lblCategoria As Global.Telerik.Web.UI.RadLabel

    '''<summary>
    '''Controllo ddlCategoria.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo spostandola dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents ddlCategoria As Global.Telerik.Web.UI.RadComboBox

    '''<summary>
    '''Controllo lblCircuito.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo spostandola dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents lblCircuito As Global.Telerik.Web.UI.RadLabel

    '''<summary>
    '''Controllo ddlCircuito.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo spostandola dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents ddlCircuito As Global.Telerik.Web.UI.RadComboBox

    '''<summary>
    '''Controllo lblCreazione.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo spostandola dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents lblCreazione As Global.Telerik.Web.UI.RadLabel

    '''<summary>
    '''Controllo lblCreazioneInfo.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo spostandola dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents lblCreazioneInfo As Global.Telerik.Web.UI.RadLabel

    '''<summary>
    '''Controllo lblEmissione.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo spostandola dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents lblEmissione As Global.Telerik.Web.UI.RadLabel

    '''<summary>
    '''Controllo lblEmissioneInfo.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo spostandola dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents lblEmissioneInfo As Global.Telerik.Web.UI.RadLabel

    '''<summary>
    '''Controllo lblScadenza.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo spostandola dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents lblScadenza As Global.Telerik.Web.UI.RadLabel

    '''<summary>
    '''Controllo rdpScadenza.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo spostandola dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents rdpScadenza As Global.Telerik.Web.UI.RadDatePicker

    '''<summary>
    '''Controllo lblPrimaSpesa.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo spostandola dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents lblPrimaSpesa As Global.Telerik.Web.UI.RadLabel

    '''<summary>
    '''Controllo lblPrimaSpesaInfo.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo spostandola dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents lblPrimaSpesaInfo As Global.Telerik.Web.UI.RadLabel

    '''<summary>
    '''Controllo lblUltimaSpesa.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo spostandola dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents lblUltimaSpesa As Global.Telerik.Web.UI.RadLabel

    '''<summary>
    '''Controllo lblUltimaSpesaInfo.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo spostandola dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents lblUltimaSpesaInfo As Global.Telerik.Web.UI.RadLabel

    '''<summary>
    '''Controllo lblTesseraMadre.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo spostandola dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents lblTesseraMadre As Global.Telerik.Web.UI.RadLabel

    '''<summary>
    '''Controllo lblTesseraMadreInfo.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo spostandola dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents lblTesseraMadreInfo As Global.Telerik.Web.UI.RadLabel

    '''<summary>
    '''Controllo rbSave.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo spostandola dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents rbSave As Global.Telerik.Web.UI.RadButton
End Class
