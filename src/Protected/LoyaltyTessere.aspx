<%@ Page Language="vb" AutoEventWireup="false" MasterPageFile="~/Site.Master" CodeBehind="../LoyaltyTessere.aspx.vb" Inherits="CronoWEB.LoyaltyTessere" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <telerik:RadCodeBlock ID="RadCodeBlock1" runat="server">
        <script type="text/javascript">
            function Show(id) { $find(id).show(); }
            function tbMain_ButtonClicking(sender, args) {
                var v = args.get_item().get_value();
                if (v == 'ExportExcel') return;
                args.set_cancel(true);
                if (v == 'Filter') Show('<%= rwFilter.ClientID %>');
                else if (v == 'Replace') Show('<%= rwReplaceCard.ClientID %>');
                else if (v == 'ManualPoints') Show('<%= rwManualPoints.ClientID %>');
                else if (v == 'Close') window.location = '<%= ResolveUrl("~/Default.aspx") %>';
                else if (v == 'Edit') {
                    var s = document.querySelector('input[name="<%= rgTessere.UniqueID %>$sel"]:checked');
                    if (s) {
                        var w = $find('<%= rwCard.ClientID %>');
                        w.setUrl('LoyaltyTessera.aspx?ID=' + s.value + '&IDUtente=<%= IDUtente %>&Language=<%= LinguaUtente %>'); w.show();
                    } else {
                        var m = document.getElementById('hfMsg_WarnSelTessFidEdit').value, d = $find('<%= rwDlgWarn.ClientID %>');
                        document.getElementById('<%= lblDlgWarn.ClientID %>').innerHTML = m;
                        d.setSize(60 + parseInt(document.getElementById('hfMsg_WarnSelTessFidEditWidth').value), 130); d.show();
                    }
                }
            }
            function FilterPulisci() {
                var f = document.getElementById('<%= rwFilter.ClientID %>').querySelectorAll('input[type=text],select');
                for (var i = 0; i < f.length; i++) { if (f[i].tagName == 'SELECT') f[i].selectedIndex = 0; else f[i].value = ''; }
            }
            function CloseDlg(sender) { var e = sender; while (e.getAttribute('data-rad') != 'w') e = e.parentNode; $find(e.id).close(); }
            function DlgMsgClosed() {
                var op = document.getElementById('<%= hfCodOperazione.ClientID %>').value;
                if (op == '1') Show('<%= rwReplaceCard.ClientID %>');
                else if (op == '2') Show('<%= rwManualPoints.ClientID %>');
            }
            function CardClosed() { __doPostBack('', ''); }
            document.addEventListener('change', function (e) { if (e.target.id == '<%= ddlManualPointsRaccolte.ClientID %>' && !e.target.value) e.stopPropagation(); }, true);
            if (<%= (Request.Form("__EVENTTARGET") = ddlManualPointsRaccolte.UniqueID).ToString().ToLower() %>) window.addEventListener('load', function () { Show('<%= rwManualPoints.ClientID %>'); });
        </script>
    </telerik:RadCodeBlock>
    <telerik:RadAjaxManager ID="RadAjaxManager1" runat="server" />
    <telerik:RadAjaxLoadingPanel ID="RadAjaxLoadingPanel1" runat="server" />
    <telerik:RadAjaxLoadingPanel ID="RadAjaxLoadingPanel2" runat="server" />
    <asp:HiddenField ID="hfCodOperazione" runat="server" />
    <telerik:RadWindow ID="rwDlgWarn" runat="server" Modal="true" EnableViewState="false">
        <ContentTemplate>
            <asp:Image ID="imgDlgWarn" runat="server" ImageUrl="~/Images/Dialogs/Warning48.png" />
            <telerik:RadLabel ID="lblDlgWarn" runat="server" /><br />
            <telerik:RadButton ID="rbDlgWarnConferma" runat="server" Text="OK" AutoPostBack="false" OnClientClicked="CloseDlg" />
        </ContentTemplate>
    </telerik:RadWindow>
    <telerik:RadWindow ID="rwDlgMsg" runat="server" Modal="true" EnableViewState="false" OnClientClose="DlgMsgClosed">
        <ContentTemplate>
            <asp:Image ID="imgDlgMsg" runat="server" />
            <telerik:RadLabel ID="lblDlgMsg" runat="server" /><br />
            <telerik:RadButton ID="rbDlgMsgConferma" runat="server" Text="OK" AutoPostBack="false" OnClientClicked="CloseDlg" />
        </ContentTemplate>
    </telerik:RadWindow>
    <telerik:RadWindow ID="rwFilter" runat="server" Modal="true" Width="420" Height="290">
        <ContentTemplate>
            <table>
                <tr><td><telerik:RadLabel ID="lblFilterCodiceTessera" runat="server" /></td><td><telerik:RadTextBox ID="txtFilterCodTessera" runat="server" /></td></tr>
                <tr><td><telerik:RadLabel ID="lblFilterNome" runat="server" /></td><td><telerik:RadTextBox ID="txtFilterNome" runat="server" /></td></tr>
                <tr><td><telerik:RadLabel ID="lblFilterCognome" runat="server" /></td><td><telerik:RadTextBox ID="txtFilterCognome" runat="server" /></td></tr>
                <tr><td><telerik:RadLabel ID="lblFilterCategoria" runat="server" /></td><td><telerik:RadComboBox ID="ddlFilterCategoriaFid" runat="server" AppendDataBoundItems="true"><Items><telerik:RadComboBoxItem /></Items></telerik:RadComboBox></td></tr>
                <tr><td><telerik:RadLabel ID="lblFilterCircuito" runat="server" /></td><td><telerik:RadComboBox ID="ddlFilterCircuitoFid" runat="server" AppendDataBoundItems="true"><Items><telerik:RadComboBoxItem /></Items></telerik:RadComboBox></td></tr>
                <tr><td><telerik:RadLabel ID="lblFilterPuntoVendita" runat="server" /></td><td><telerik:RadComboBox ID="ddlFilterPuntiVendita" runat="server" AppendDataBoundItems="true"><Items><telerik:RadComboBoxItem /></Items></telerik:RadComboBox></td></tr>
            </table>
            <telerik:RadButton ID="rbFilterApplica" runat="server" />
            <telerik:RadButton ID="rbFilterPulisci" runat="server" AutoPostBack="false" OnClientClicked="FilterPulisci" />
        </ContentTemplate>
    </telerik:RadWindow>
    <telerik:RadWindow ID="rwCard" runat="server" Modal="true" Width="520" Height="480" NavigateUrl="~/Protected/LoyaltyTessera.aspx" OnClientClose="CardClosed" />
    <telerik:RadWindow ID="rwReplaceCard" runat="server" Modal="true" Width="380" Height="170">
        <ContentTemplate>
            <table>
                <tr><td><telerik:RadLabel ID="lblOldCardCode" runat="server" /></td><td><telerik:RadTextBox ID="txtOldCardCode" runat="server" /></td></tr>
                <tr><td><telerik:RadLabel ID="lblNewCardCode" runat="server" /></td><td><telerik:RadTextBox ID="txtNewCardCode" runat="server" /></td></tr>
            </table>
            <telerik:RadButton ID="rbReplaceConfirm" runat="server" />
        </ContentTemplate>
    </telerik:RadWindow>
    <telerik:RadWindow ID="rwManualPoints" runat="server" Modal="true" Width="440" Height="290">
        <ContentTemplate>
            <table>
                <tr><td><telerik:RadLabel ID="lblManualPointsCardCode" runat="server" /></td><td><telerik:RadTextBox ID="txtManualPointsCardCode" runat="server" /></td></tr>
                <tr><td><telerik:RadLabel ID="lblManualPointsPunti" runat="server" /></td><td><telerik:RadNumericTextBox ID="numManualPointsPunti" runat="server" /></td></tr>
                <tr><td><telerik:RadLabel ID="lblManualPointsPuntoVendita" runat="server" /></td><td><telerik:RadComboBox ID="ddlManualPointsPuntiVendita" runat="server" AppendDataBoundItems="true"><Items><telerik:RadComboBoxItem /></Items></telerik:RadComboBox></td></tr>
                <tr><td><telerik:RadLabel ID="lblManualPointsRaccolta" runat="server" /></td><td><telerik:RadComboBox ID="ddlManualPointsRaccolte" runat="server" AppendDataBoundItems="true" AutoPostBack="true"><Items><telerik:RadComboBoxItem /></Items></telerik:RadComboBox></td></tr>
                <tr><td><telerik:RadLabel ID="lblManualPointsAccumulatore" runat="server" /></td><td><telerik:RadComboBox ID="ddlManualPointsAccumulatori" runat="server" Enabled="false" /></td></tr>
                <tr><td><telerik:RadLabel ID="lblManualPointsNota" runat="server" Text="Note" /></td><td><telerik:RadTextBox ID="txtManualPointsNota" runat="server" /></td></tr>
            </table>
            <telerik:RadButton ID="rbManualPointConfirm" runat="server" />
        </ContentTemplate>
    </telerik:RadWindow>
    <h3><asp:Label ID="lblPageTitle" runat="server" /></h3>
    <telerik:RadToolBar ID="tbMain" runat="server" OnClientButtonClicking="tbMain_ButtonClicking">
        <Items>
            <telerik:RadToolBarButton ID="i0" Value="Filter" />
            <telerik:RadToolBarButton ID="i1" IsSeparator="true" />
            <telerik:RadToolBarButton ID="i2" Value="Edit" />
            <telerik:RadToolBarButton ID="i3" Value="Replace" />
            <telerik:RadToolBarButton ID="i4" Value="ManualPoints" />
            <telerik:RadToolBarButton ID="i5" Value="ExportExcel" />
            <telerik:RadToolBarButton ID="i6" IsSeparator="true" />
            <telerik:RadToolBarButton ID="i7" Value="Close" />
        </Items>
    </telerik:RadToolBar>
    <telerik:RadGrid ID="rgTessere" runat="server">
        <ClientSettings><Selecting AllowRowSelect="true" /></ClientSettings>
        <MasterTableView DataKeyNames="IDTessFid">
            <DetailTables>
                <telerik:GridTableView Name="AccumulatoreFidelity_Saldo" DataKeyNames="IDSaldoAccumulatoreTessFid" />
            </DetailTables>
        </MasterTableView>
    </telerik:RadGrid>
</asp:Content>
