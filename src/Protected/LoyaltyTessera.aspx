<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="../LoyaltyTessera.aspx.vb" Inherits="CronoWEB.LoyaltyTessera" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <meta charset="utf-8" />
    <title></title>
    <style>body { font-family: Segoe UI, Arial, sans-serif; font-size: 13px; } td { padding: 2px 6px; }</style>
    <script type="text/javascript">
        function CloseDlgMsg() { $find('rwDlgMsg').close(); }
    </script>
</head>
<body>
    <form id="form1" runat="server">
        <telerik:RadScriptManager ID="RadScriptManager1" runat="server" />
        <telerik:RadWindow ID="rwDlgMsg" runat="server" Modal="true">
            <ContentTemplate>
                <asp:Image ID="imgDlgMsg" runat="server" />
                <telerik:RadLabel ID="lblDlgMsg" runat="server" /><br />
                <telerik:RadButton ID="rbDlgMsgConferma" runat="server" Text="OK" AutoPostBack="false" OnClientClicked="CloseDlgMsg" />
            </ContentTemplate>
        </telerik:RadWindow>
        <h3><telerik:RadLabel ID="lblInfo" runat="server" /></h3>
        <table>
            <tr><td><telerik:RadLabel ID="lblPuntoVendita" runat="server" /></td><td><telerik:RadComboBox ID="ddlPuntiVendita" runat="server" /></td></tr>
            <tr><td><telerik:RadLabel ID="lblStato" runat="server" /></td><td><telerik:RadComboBox ID="ddlStato" runat="server" /></td></tr>
            <tr><td><telerik:RadLabel ID="lblCategoria" runat="server" /></td><td><telerik:RadComboBox ID="ddlCategoria" runat="server" /></td></tr>
            <tr><td><telerik:RadLabel ID="lblCircuito" runat="server" /></td><td><telerik:RadComboBox ID="ddlCircuito" runat="server" /></td></tr>
            <tr><td><telerik:RadLabel ID="lblCreazione" runat="server" /></td><td><telerik:RadLabel ID="lblCreazioneInfo" runat="server" /></td></tr>
            <tr><td><telerik:RadLabel ID="lblEmissione" runat="server" /></td><td><telerik:RadLabel ID="lblEmissioneInfo" runat="server" /></td></tr>
            <tr><td><telerik:RadLabel ID="lblScadenza" runat="server" /></td><td><telerik:RadDatePicker ID="rdpScadenza" runat="server" /></td></tr>
            <tr><td><telerik:RadLabel ID="lblPrimaSpesa" runat="server" /></td><td><telerik:RadLabel ID="lblPrimaSpesaInfo" runat="server" /></td></tr>
            <tr><td><telerik:RadLabel ID="lblUltimaSpesa" runat="server" /></td><td><telerik:RadLabel ID="lblUltimaSpesaInfo" runat="server" /></td></tr>
            <tr><td><telerik:RadLabel ID="lblTesseraMadre" runat="server" /></td><td><telerik:RadLabel ID="lblTesseraMadreInfo" runat="server" /></td></tr>
        </table>
        <telerik:RadButton ID="rbSave" runat="server" />
    </form>
</body>
</html>
