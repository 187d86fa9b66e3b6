<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="../LoyaltyCliente.aspx.vb" Inherits="CronoWEB.LoyaltyCliente" ValidateRequest="false" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <meta charset="utf-8" />
    <title></title>
    <style>
        body { font-family: Segoe UI, Arial, sans-serif; font-size: 13px; margin: 4px; }
        fieldset { margin: 4px 0; } td { padding: 1px 4px; }
    </style>
</head>
<body>
    <form id="form1" runat="server">
        <telerik:RadScriptManager ID="RadScriptManager1" runat="server" />
        <telerik:RadCodeBlock ID="RadCodeBlock1" runat="server">
            <script type="text/javascript">
                function hf(n) { return document.getElementById(n).value; }
                function ShowDlg(w, lbl, msg) {
                    document.getElementById(lbl).innerHTML = hf(msg);
                    var d = $find(w); d.setSize(60 + parseInt(hf(msg + 'Width')), 130); d.show();
                }
                function tbCards_ButtonClicking(sender, args) {
                    args.set_cancel(true);
                    if (args.get_item().get_value() == 'Associa') { $find('<%= rwCardCode.ClientID %>').show(); return; }
                    var s = document.getElementsByName('<%= rgCards.UniqueID %>$sel'), n = 0;
                    for (var i = 0; i < s.length; i++) if (s[i].checked) n++;
                    if (n == 0) ShowDlg('<%= rwDlgWarn.ClientID %>', '<%= lblDlgWarn.ClientID %>', 'hfMsg_WarnSelTessFidRemove');
                    else ShowDlg('<%= rwDlgQuestion.ClientID %>', '<%= lblDlgQuestion.ClientID %>', 'hfMsg_ConfirmTessFidRemove');
                }
                function CloseDlg(sender) { var e = sender; while (e.getAttribute('data-rad') != 'w') e = e.parentNode; $find(e.id).close(); }
                window.onload = function () {
                    if (document.getElementById('<%= hfCodOperazione.ClientID %>').value == '1') {
                        $find('<%= rwCardCode.ClientID %>').show(); $find('<%= rwDlgMsg.ClientID %>').show();
                    }
                };
            </script>
        </telerik:RadCodeBlock>
        <telerik:RadAjaxManager ID="RadAjaxManager1" runat="server" />
        <telerik:RadAjaxLoadingPanel ID="RadAjaxLoadingPanel1" runat="server" />
        <telerik:RadWindow ID="rwDlgMsg" runat="server" Modal="true" EnableViewState="false">
            <ContentTemplate>
                <asp:Image ID="imgDlgMsg" runat="server" />
                <telerik:RadLabel ID="lblDlgMsg" runat="server" /><br />
                <telerik:RadButton ID="rbDlgMsgConferma" runat="server" Text="OK" AutoPostBack="false" OnClientClicked="CloseDlg" />
            </ContentTemplate>
        </telerik:RadWindow>
        <telerik:RadWindow ID="rwDlgQuestion" runat="server" Modal="true">
            <ContentTemplate>
                <asp:Image ID="imgDlgQuestion" runat="server" ImageUrl="~/Images/Dialogs/Warning48.png" />
                <telerik:RadLabel ID="lblDlgQuestion" runat="server" /><br />
                <telerik:RadButton ID="rbDlgQuestionYes" runat="server" />
                <telerik:RadButton ID="rbDlgQuestionNo" runat="server" AutoPostBack="false" OnClientClicked="CloseDlg" />
            </ContentTemplate>
        </telerik:RadWindow>
        <telerik:RadWindow ID="rwDlgWarn" runat="server" Modal="true">
            <ContentTemplate>
                <asp:Image ID="imgDlgWarn" runat="server" ImageUrl="~/Images/Dialogs/Warning48.png" />
                <telerik:RadLabel ID="lblDlgWarn" runat="server" /><br />
                <telerik:RadButton ID="rbDlgWarnConferma" runat="server" Text="OK" AutoPostBack="false" OnClientClicked="CloseDlg" />
            </ContentTemplate>
        </telerik:RadWindow>
        <telerik:RadWindow ID="rwCardCode" runat="server" Modal="true" Width="320" Height="120">
            <ContentTemplate>
                <telerik:RadLabel ID="lblCardCode" runat="server" />
                <telerik:RadTextBox ID="txtCardCode" runat="server" />
                <telerik:RadButton ID="rbCardCodeConfirm" runat="server" />
            </ContentTemplate>
        </telerik:RadWindow>
        <asp:HiddenField ID="hfIDClienteFid" runat="server" />
        <asp:HiddenField ID="hfCodOperazione" runat="server" />
        <table>
            <tr><td><telerik:RadLabel ID="lblTitolo" runat="server" /></td><td><telerik:RadComboBox ID="ddlTitolo" runat="server" /></td>
                <td><telerik:RadLabel ID="lblNome" runat="server" /></td><td><telerik:RadTextBox ID="txtNome" runat="server" /></td>
                <td><telerik:RadLabel ID="lblCognome" runat="server" /></td><td><telerik:RadTextBox ID="txtCognome" runat="server" /></td></tr>
            <tr><td><telerik:RadLabel ID="lblSesso" runat="server" /></td><td><telerik:RadComboBox ID="ddlSesso" runat="server" /></td>
                <td><telerik:RadLabel ID="lblStatoCivile" runat="server" /></td><td><telerik:RadComboBox ID="ddlStatoCivile" runat="server" /></td>
                <td><telerik:RadLabel ID="lblIstruzione" runat="server" /></td><td><telerik:RadComboBox ID="ddlIstruzione" runat="server" /></td></tr>
            <tr><td><telerik:RadLabel ID="lblProfessione" runat="server" /></td><td><telerik:RadComboBox ID="ddlProfessione" runat="server" /></td>
                <td><telerik:RadLabel ID="lblNumTel" runat="server" /></td><td><telerik:RadTextBox ID="txtNumTel" runat="server" /></td>
                <td><telerik:RadLabel ID="lblNumTel2" runat="server" /></td><td><telerik:RadTextBox ID="txtNumTel2" runat="server" /></td></tr>
            <tr><td><telerik:RadLabel ID="lblNumTelMobile" runat="server" /></td><td><telerik:RadTextBox ID="txtNumTelMobile" runat="server" /></td>
                <td><telerik:RadLabel ID="lblEMail" runat="server" /></td><td><telerik:RadTextBox ID="txtEMail" runat="server" /></td>
                <td><telerik:RadLabel ID="lblNota" runat="server" /></td><td><telerik:RadTextBox ID="txtNota" runat="server" /></td></tr>
        </table>
        <fieldset><legend id="lgdResidenza" runat="server"></legend>
            <telerik:RadLabel ID="lblIndirizzo" runat="server" /> <telerik:RadTextBox ID="txtIndirizzo" runat="server" />
            <telerik:RadLabel ID="lblCitta" runat="server" /> <telerik:RadTextBox ID="txtCitta" runat="server" />
            <telerik:RadLabel ID="lblProv" runat="server" /> <telerik:RadTextBox ID="txtProv" runat="server" Width="40" />
            <telerik:RadLabel ID="lblCAP" runat="server" /> <telerik:RadTextBox ID="txtCAP" runat="server" Width="60" />
        </fieldset>
        <fieldset><legend id="lgdNascita" runat="server"></legend>
            <telerik:RadLabel ID="lblCittaNascita" runat="server" /> <telerik:RadTextBox ID="txtCittaNascita" runat="server" />
            <telerik:RadLabel ID="lblDataNascita" runat="server" /> <telerik:RadDatePicker ID="rdpDataNascita" runat="server" />
        </fieldset>
        <fieldset><legend id="lgConsensi" runat="server"></legend>
            <telerik:RadGrid ID="rgConsensi" runat="server">
                <MasterTableView DataKeyNames="IDConsensoFid" />
            </telerik:RadGrid>
        </fieldset>
        <fieldset><legend id="lgTessere" runat="server"></legend>
            <telerik:RadToolBar ID="tbCards" runat="server" OnClientButtonClicking="tbCards_ButtonClicking">
                <Items>
                    <telerik:RadToolBarButton ID="i0" Value="Associa" />
                    <telerik:RadToolBarButton ID="i1" Value="Dissocia" />
                </Items>
            </telerik:RadToolBar>
            <telerik:RadGrid ID="rgCards" runat="server" AllowMultiRowSelection="true">
                <MasterTableView DataKeyNames="IDTessFid" />
            </telerik:RadGrid>
        </fieldset>
        <telerik:RadButton ID="rbSave" runat="server" />
    </form>
</body>
</html>
