<%@ Page Language="vb" AutoEventWireup="false" MasterPageFile="~/Site.Master" CodeBehind="../LogFlussi.aspx.vb" Inherits="CronoWEB.LogFlussi" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <telerik:RadCodeBlock ID="RadCodeBlock1" runat="server">
        <script type="text/javascript">
            function tbMain_ButtonClicking(sender, args) {
                args.set_cancel(true);
                if (args.get_item().get_value() == 'Filter') $find('<%= rwFiltro.ClientID %>').show();
            }
            function FilterClear() {
                var f = document.getElementById('<%= rwFiltro.ClientID %>').querySelectorAll('input,select');
                for (var i = 0; i < f.length; i++) { if (f[i].tagName == 'SELECT') f[i].selectedIndex = 0; else if (f[i].type != 'button') f[i].value = ''; }
            }
        </script>
    </telerik:RadCodeBlock>
    <asp:Label ID="lblPageTitle" runat="server" Text="Log flussi" Font-Bold="true" Font-Size="16px" />
    <telerik:RadToolBar ID="tbMain" runat="server" OnClientButtonClicking="tbMain_ButtonClicking">
        <Items>
            <telerik:RadToolBarButton ID="i0" Value="Filter" Text="Filtro" />
        </Items>
    </telerik:RadToolBar>
    <telerik:RadWindow ID="rwFiltro" runat="server" Title="Filtro" Width="430px" Height="190px">
        <ContentTemplate>
            <table>
                <tr><td><asp:Label ID="Label7" runat="server" Text="Punto vendita" /></td>
                    <td><telerik:RadMultiColumnComboBox ID="ddlFilterPuntiVendita" runat="server" /></td></tr>
                <tr><td><asp:Label ID="Label1" runat="server" Text="Tipo log" /></td>
                    <td><telerik:RadComboBox ID="ddlFilterLogTipo" runat="server">
                        <Items>
                            <telerik:RadComboBoxItem Text="Tutti" Value="" />
                            <telerik:RadComboBoxItem Text="Errori" Value="1" />
                            <telerik:RadComboBoxItem Text="Cancellazione flussi da VPN" Value="2" />
                        </Items>
                    </telerik:RadComboBox></td></tr>
                <tr><td><asp:Label ID="Label2" runat="server" Text="Dal" /></td>
                    <td><telerik:RadDatePicker ID="dtFilterDataInizio" runat="server" /></td></tr>
                <tr><td><asp:Label ID="Label3" runat="server" Text="Al" /></td>
                    <td><telerik:RadDatePicker ID="dtFilterDataFine" runat="server" /></td></tr>
            </table>
            <telerik:RadButton ID="btnFilterApply" runat="server" Text="Applica" />
            <telerik:RadButton ID="btnFilterClear" runat="server" Text="Pulisci" AutoPostBack="false" OnClientClicked="FilterClear" />
        </ContentTemplate>
    </telerik:RadWindow>
    <telerik:RadGrid ID="gridLogs" runat="server" AllowPaging="true" AllowCustomPaging="true" PageSize="20">
        <MasterTableView DataKeyNames="IDLogFlusso" />
    </telerik:RadGrid>
</asp:Content>
