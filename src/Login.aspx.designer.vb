Option Strict On
Option Explicit On


Partial Public Class Login

    '''<summary>
    '''RadCodeBlock1 controllo.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione del campo dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents RadCodeBlock1 As Global.Telerik.Web.UI.RadCodeBlock

    '''<summary>
    '''RadAjaxManager1 controllo.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione del campo dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents RadAjaxManager1 As Global.Telerik.Web.UI.RadAjaxManager

    '''<summary>
    '''RadAjaxLoadingPanel1 controllo.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione del campo dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents RadAjaxLoadingPanel1 As Global.Telerik.Web.UI.RadAjaxLoadingPanel

    '''<summary>
    '''rwDlgMsg controllo.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione del campo dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents rwDlgMsg As Global.Telerik.Web.UI.RadWindow

    '''<summary>
    '''imgDlgMsg controllo.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione del campo dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents imgDlgMsg As Global.System.Web.UI.WebControls.Image

    '''<summary>
    '''lblDlgMsg controllo.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione del campo dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents lblDlgMsg As Global.Telerik.Web.UI.RadLabel

    '''<summary>
    '''rbDlgMsgConferma controllo.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione del campo dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents rbDlgMsgConferma As Global.Telerik.Web.UI.RadButton

    '''<summary>
    '''rwWait controllo.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione del campo dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents rwWait As Global.Telerik.Web.UI.RadWindow

    '''<summary>
    '''Panel1 controllo.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione del campo dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents Panel1 As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''lblWaitMsg controllo.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione del campo dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents lblWaitMsg As Global.Telerik.Web.UI.RadLabel

    '''<summary>
    '''rwLogin controllo.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione del campo dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents rwLogin As Global.Telerik.Web.UI.RadWindow

    '''<summary>
    '''img controllo.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione del campo dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents img As Global.System.Web.UI.WebControls.Image

    '''<summary>
    '''txtUserName controllo.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione del campo dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents txtUserName As Global.Telerik.Web.UI.RadTextBox

    '''<summary>
    '''txtUserPwd controllo.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione del campo dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents txtUserPwd As Global.Telerik.Web.UI.RadTextBox

    '''<summary>
    '''rbConferma controllo.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione del campo dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents rbConferma As Global.Telerik.Web.UI.RadButton
End Class
