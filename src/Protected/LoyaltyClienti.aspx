<%@ Page Language="vb" AutoEventWireup="false" MasterPageFile="~/Site.Master" CodeBehind="../LoyaltyClienti.aspx.vb" Inherits="CronoWEB.LoyaltyClienti" ValidateRequest="false" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <telerik:RadCodeBlock ID="RadCodeBlock1" runat="server">
        <script type="text/javascript">
            function hf(n) { return document.getElementById(n).value; }
            function ShowDlg(w, lbl, msg) {
                document.getElementById(lbl).innerHTML = hf(msg);
                var d = $find(w); d.setSize(60 + parseInt(hf(msg + 'Width')), 130); d.show();
            }
            function SelIDs() {
                var a = [], s = document.getElementsByName('<%= rgClienti.UniqueID %>$sel');
                for (var i = 0; i < s.length; i++) if (s[i].checked) a.push(s[i].value);
                return a;
            }
            function OpenCustomer(id) {
                var w = $find('<%= rwCustomer.ClientID %>');
                w.setUrl('LoyaltyCliente.aspx?ID=' + id + '&IDUtente=<%= IDUtente %>&Language=<%= LinguaUtente %>'); w.show();
            }
            function tbMain_ButtonClicking(sender, args) {
                var v = args.get_item().get_value(), ids = SelIDs();
                if (v == 'ExportExcel') return;
                args.set_cancel(true);
                if (v == 'Filter') $find('<%= rwFilter.ClientID %>').show();
                else if (v == 'New') OpenCustomer(-1);
                else if (v == 'Close') window.location = '<%= ResolveUrl("~/Default.aspx") %>';
                else if (ids.length == 0) ShowDlg('<%= rwDlgWarn.ClientID %>', '<%= lblDlgWarn.ClientID %>', v == 'Edit' ? 'hfMsg_WarnSelClienteFidEdit' : 'hfMsg_WarnSelClienteFidDel');
                else if (v == 'Edit') OpenCustomer(ids[0]);
                else if (v == 'Del') ShowDlg('<%= rwDlgQuestion.ClientID %>', '<%= lblDlgQuestion.ClientID %>', 'hfMsg_ConfirmClienteDel');
            }
            function FilterPulisci() {
                var f = document.getElementById('<%= rwFilter.ClientID %>').querySelectorAll('input[type=text],select');
                for (var i = 0; i < f.length; i++) { if (f[i].tagName == 'SELECT') f[i].selectedIndex = 0; else f[i].value = ''; }
            }
            function CloseDlg(sender) { var e = sender; while (e.getAttribute('data-rad') != 'w') e = e.parentNode; $find(e.id).close(); }
            function CustomerClosed() { __doPostBack('', ''); }
        </script>
    </telerik:RadCodeBlock>
    <telerik:RadAjaxManager ID="RadAjaxManager1" runat="server" />
    <telerik:RadAjaxLoadingPanel ID="RadAjaxLoadingPanel1" runat="server" />
    <telerik:RadWindow ID="rwDlgWarn" runat="server" Modal="true">
        <ContentTemplate>
            <asp:Image ID="imgDlgWarn" runat="server" ImageUrl="~/Images/Dialogs/Warning48.png" />
            <telerik:RadLabel ID="lblDlgWarn" runat="server" /><br />
            <telerik:RadButton ID="rbDlgWarnConferma" runat="server" Text="OK" AutoPostBack="false" OnClientClicked="CloseDlg" />
        </ContentTemplate>
    </telerik:RadWindow>
    <telerik:RadWindow ID="rwDlgQuestion" runat="server" Modal="true">
        <ContentTemplate>
            <asp:Image ID="imgDlgQuestion" runat="server" ImageUrl="~/Images/Dialogs/Warning48.png" />
            <telerik:RadLabel ID="lblDlgQuestion" runat="server" /><br />
            <telerik:RadButton ID="rbDlgQuestionYes" runat="server" Text="OK" />
            <telerik:RadButton ID="rbDlgQuestionNo" runat="server" Text="X" AutoPostBack="false" OnClientClicked="CloseDlg" />
        </ContentTemplate>
    </telerik:RadWindow>
    <telerik:RadWindow ID="rwFilter" runat="server" Modal="true" Width="420" Height="330">
        <ContentTemplate>
            <table>
                <tr><td><telerik:RadLabel ID="lblFilterCardCode" runat="server" /></td><td><telerik:RadTextBox ID="txtFilterCardCode" runat="server" /></td></tr>
                <tr><td><telerik:RadLabel ID="lblFilterNome" runat="server" /></td><td><telerik:RadTextBox ID="txtFilterNome" runat="server" /></td></tr>
                <tr><td><telerik:RadLabel ID="lblFilterCognome" runat="server" /></td><td><telerik:RadTextBox ID="txtFilterCognome" runat="server" /></td></tr>
                <tr><td><telerik:RadLabel ID="lblFilterPuntoVendita" runat="server" /></td><td><telerik:RadComboBox ID="ddlFilterPuntiVendita" runat="server" AppendDataBoundItems="true"><Items><telerik:RadComboBoxItem /></Items></telerik:RadComboBox></td></tr>
                <tr><td><telerik:RadLabel ID="lblFilterCategoria" runat="server" /></td><td><telerik:RadComboBox ID="ddlFilterCategoriaFid" runat="server" AppendDataBoundItems="true"><Items><telerik:RadComboBoxItem /></Items></telerik:RadComboBox></td></tr>
                <tr><td><telerik:RadLabel ID="lblFilterCircuito" runat="server" /></td><td><telerik:RadComboBox ID="ddlFilterCircuitoFid" runat="server" AppendDataBoundItems="true"><Items><telerik:RadComboBoxItem /></Items></telerik:RadComboBox></td></tr>
                <tr><td><telerik:RadLabel ID="lblFilterNumTel" runat="server" /></td><td><telerik:RadTextBox ID="txtFilterNumTel" runat="server" /></td></tr>
                <tr><td><telerik:RadLabel ID="lblFilterEMail" runat="server" /></td><td><telerik:RadTextBox ID="txtFilterEMail" runat="server" /></td></tr>
            </table>
            <telerik:RadButton ID="rbFilterApplica" runat="server" />
            <telerik:RadButton ID="rbFilterPulisci" runat="server" AutoPostBack="false" OnClientClicked="FilterPulisci" />
        </ContentTemplate>
    </telerik:RadWindow>
    <telerik:RadWindow ID="rwCustomer" runat="server" Modal="true" Width="980" Height="640" NavigateUrl="~/Protected/LoyaltyCliente.aspx" OnClientClose="CustomerClosed" />
    <h3><asp:Label ID="lblPageTitle" runat="server" /></h3>
    <telerik:RadToolBar ID="tbMain" runat="server" OnClientButtonClicking="tbMain_ButtonClicking">
        <Items>
            <telerik:RadToolBarButton ID="i0" Value="Filter" />
            <telerik:RadToolBarButton ID="i1" IsSeparator="true" />
            <telerik:RadToolBarButton ID="i2" Value="New" />
            <telerik:RadToolBarButton ID="i3" Value="Del" />
            <telerik:RadToolBarButton ID="i4" Value="Edit" />
            <telerik:RadToolBarButton ID="i5" IsSeparator="true" />
            <telerik:RadToolBarButton ID="i6" Value="ExportExcel" />
            <telerik:RadToolBarButton ID="i7" IsSeparator="true" />
            <telerik:RadToolBarButton ID="i8" Value="Close" />
        </Items>
    </telerik:RadToolBar>
    <telerik:RadGrid ID="rgClienti" runat="server">
        <ClientSettings><Selecting AllowRowSelect="true" /></ClientSettings>
        <MasterTableView DataKeyNames="IDClienteFid">
            <DetailTables>
                <telerik:GridTableView Name="TesseraFidelity" DataKeyNames="IDTessFid" />
            </DetailTables>
        </MasterTableView>
    </telerik:RadGrid>
</asp:Content>
