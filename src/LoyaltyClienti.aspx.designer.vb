Partial Public Class LoyaltyClienti

    '''<summary>
    '''Controllo RadCodeBlock1.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents RadCodeBlock1 As Global.Telerik.Web.UI.RadCodeBlock

    '''<summary>
    '''Controllo RadAjaxManager1.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents RadAjaxManager1 As Global.Telerik.Web.UI.RadAjaxManager

    '''<summary>
    '''Controllo RadAjaxLoadingPanel1.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents RadAjaxLoadingPanel1 As Global.Telerik.Web.UI.RadAjaxLoadingPanel

    '''<summary>
    '''Controllo rwDlgWarn.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents rwDlgWarn As Global.Telerik.Web.UI.RadWindow

    '''<summary>
    '''Controllo imgDlgWarn.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents imgDlgWarn As Global.System.Web.UI.WebControls.Image

    '''<summary>
    '''Controllo lblDlgWarn.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents lblDlgWarn As Global.Telerik.Web.UI.RadLabel

    '''<summary>
    '''Controllo rbDlgWarnConferma.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents rbDlgWarnConferma As Global.Telerik.Web.UI.RadButton

    '''<summary>
    '''Controllo rwDlgQuestion.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents rwDlgQuestion As Global.Telerik.Web.UI.RadWindow

    '''<summary>
    '''Controllo imgDlgQuestion.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents imgDlgQuestion As Global.System.Web.UI.WebControls.Image

    '''<summary>
    '''Controllo lblDlgQuestion.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents lblDlgQuestion As Global.Telerik.Web.UI.RadLabel

    '''<summary>
    '''Controllo rbDlgQuestionYes.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents rbDlgQuestionYes As Global.Telerik.Web.UI.RadButton

    '''<summary>
    '''Controllo rbDlgQuestionNo.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents rbDlgQuestionNo As Global.Telerik.Web.UI.RadButton

    '''<summary>
    '''Controllo rwFilter.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents rwFilter As Global.Telerik.Web.UI.RadWindow

    '''<summary>
    '''Controllo lblFilterCardCode.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents lblFilterCardCode As Global.Telerik.Web.UI.RadLabel

    '''<summary>
    '''Controllo txtFilterCardCode.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents txtFilterCardCode As Global.Telerik.Web.UI.RadTextBox

    '''<summary>
    '''Controllo lblFilterNome.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents lblFilterNome As Global.Telerik.Web.UI.RadLabel

    '''<summary>
    '''Controllo txtFilterNome.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents txtFilterNome As Global.Telerik.Web.UI.RadTextBox

    '''<summary>
    '''Controllo lblFilterCognome.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents lblFilterCognome As Global.Telerik.Web.UI.RadLabel

    '''<summary>
    '''Controllo txtFilterCognome.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents txtFilterCognome As Global.Telerik.Web.UI.RadTextBox

    '''<summary>
    '''Controllo lblFilterPuntoVendita.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents lblFilterPuntoVendita As Global.Telerik.Web.UI.RadLabel

    '''<summary>
    '''Controllo ddlFilterPuntiVendita.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents ddlFilterPuntiVendita As Global.Telerik.Web.UI.RadComboBox

    '''<summary>
    '''Controllo lblFilterCategoria.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents lblFilterCategoria As Global.Telerik.Web.UI.RadLabel

    '''<summary>
    '''Controllo ddlFilterCategoriaFid.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents ddlFilterCategoriaFid As Global.Telerik.Web.UI.RadComboBox

    '''<summary>
    '''Controllo lblFilterCircuito.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents lblFilterCircuito As Global.Telerik.Web.UI.RadLabel

    '''<summary>
    '''Controllo ddlFilterCircuitoFid.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents ddlFilterCircuitoFid As Global.Telerik.Web.UI.RadComboBox

    '''<summary>
    '''Controllo lblFilterNumTel.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents lblFilterNumTel As Global.Telerik.Web.UI.RadLabel

    '''<summary>
    '''Controllo txtFilterNumTel.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents txtFilterNumTel As Global.Telerik.Web.UI.RadTextBox

    '''<summary>
    '''Controllo lblFilterEMail.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents lblFilterEMail As Global.Telerik.Web.UI.RadLabel

    '''<summary>
    '''Controllo txtFilterEMail.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents txtFilterEMail As Global.Telerik.Web.UI.RadTextBox

    '''<summary>
    '''Controllo rbFilterApplica.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents rbFilterApplica As Global.Telerik.Web.UI.RadButton

    '''<summary>
    '''Controllo rbFilterPulisci.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents rbFilterPulisci As Global.Telerik.Web.UI.RadButton

    '''<summary>
    '''Controllo rwCustomer.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents rwCustomer As Global.Telerik.Web.UI.RadWindow

    '''<summary>
    '''Controllo lblPageTitle.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents lblPageTitle As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controllo tbMain.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents tbMain As Global.Telerik.Web.UI.RadToolBar

    '''<summary>
    '''Controllo i0.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents i0 As Global.Telerik.Web.UI.RadToolBarButton

    '''<summary>
    '''Controllo i1.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents i1 As Global.Telerik.Web.UI.RadToolBarButton

    '''<summary>
    '''Controllo i2.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents i2 As Global.Telerik.Web.UI.RadToolBarButton

    '''<summary>
    '''Controllo i3.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents i3 As Global.Telerik.Web.UI.RadToolBarButton

    '''<summary>
    '''Controllo i4.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents i4 As Global.Telerik.Web.UI.RadToolBarButton

    '''<summary>
    '''Controllo i5.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents i5 As Global.Telerik.Web.UI.RadToolBarButton

    '''<summary>
    '''Controllo i6.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents i6 As Global.Telerik.Web.UI.RadToolBarButton

    '''<summary>
    '''Controllo i7.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents i7 As Global.Telerik.Web.UI.RadToolBarButton

    '''<summary>
    '''Controllo i8.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents i8 As Global.Telerik.Web.UI.RadToolBarButton

    '''<summary>
    '''Controllo rgClienti.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents rgClienti As Global.Telerik.Web.UI.RadGrid
End Class
