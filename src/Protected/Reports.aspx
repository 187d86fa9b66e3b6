<%@ Page Language="vb" AutoEventWireup="false" ValidateRequest="false" MasterPageFile="~/Site.Master" CodeBehind="../Reports.aspx.vb" Inherits="CronoWEB.Reports" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <telerik:RadCodeBlock ID="RadCodeBlock1" runat="server">
        <script type="text/javascript">
            var P = '<%= HiddenField1.ClientID %>'.replace('HiddenField1', '');
            var Steps = ['CardCode', 'RaccolteFid', 'PuntiVendita', 'DateInterval', 'DoubleDateInterval', 'ValueInterval'];
            function el(id) { return document.getElementById(P + id); }
            function hf(n) { return document.getElementById('hfMsg_RptWizard' + n).value; }
            function Rpt() { return el('HiddenField1').value; }
            function Step(s) {
                for (var i = 0; i < Steps.length; i++) $find(P + 'rwWizard' + Steps[i]).close();
                if (!s) return;
                el('lblWizard' + s + 'Info').innerHTML = hf(s + 'Info');
                var w = $find(P + 'rwWizard' + s);
                w.set_title(el('lbl' + Rpt()).innerHTML); w.show();
            }
            function Warn(s) {
                el('lblDlgWarn').innerHTML = hf(s + 'Warn');
                var d = $find(P + 'rwDlgWarn'); d.setSize(60 + parseInt(hf(s + 'WarnWidth')), 130); d.show();
                return false;
            }
            function StartRpt(id) { el('HiddenField1').value = id; Step(id == 'RptEstrattoContoTesseraFid' ? 'CardCode' : 'PuntiVendita'); }
            function AnySel(g) {
                var s = document.getElementsByName(g + '$sel');
                for (var i = 0; i < s.length; i++) if (s[i].checked) return true;
                return false;
            }
            function Period(a, b) { a = el(a).value; b = el(b).value; return a != '' && b != '' && a <= b; }
            function Num(id) { return parseFloat(el(id).value.replace(',', '.')); }
            function CardCodeNext() { if (el('txtWizardCardCode').value.trim() == '') Warn('CardCode'); else Step('RaccolteFid'); }
            function PuntiVenditaNext() {
                if (!AnySel('<%= rgWizardPuntiVendita.UniqueID %>')) Warn('PuntiVendita');
                else Step(Rpt() == 'RptClientiCrescitaFlessione' ? 'DoubleDateInterval' : 'DateInterval');
            }
            function DateIntervalNext() { if (Period('rdpWizardDateIntervalInizio', 'rdpWizardDateIntervalFine')) Step('ValueInterval'); else Warn('DateInterval'); }
            function Last(ok, s, args) { if (!ok) { args.set_cancel(true); Warn(s); } }
            function RaccolteFidNext(sender, args) { Last(AnySel('<%= rgWizardRaccolteFid.UniqueID %>'), 'RaccolteFid', args); }
            function DoubleDateIntervalNext(sender, args) {
                Last(Period('rdpWizardDoubleDateIntervalInizio1', 'rdpWizardDoubleDateIntervalFine1') && Period('rdpWizardDoubleDateIntervalInizio2', 'rdpWizardDoubleDateIntervalFine2'), 'DoubleDateInterval', args);
            }
            function ValueIntervalNext(sender, args) {
                var a = Num('rntbWizardValueIntervalInizio'), b = Num('rntbWizardValueIntervalFine');
                Last(!isNaN(a) && !isNaN(b) && a <= b, 'ValueInterval', args);
            }
            function Close() { Step(); }
            function ToCardCode() { Step('CardCode'); }
            function ToPuntiVendita() { Step('PuntiVendita'); }
            function ToDateInterval() { Step('DateInterval'); }
            function CloseWarn() { $find(P + 'rwDlgWarn').close(); }
        </script>
    </telerik:RadCodeBlock>
    <style>.wz { width: 100%; margin: 6px 0; } .wz td { padding: 2px 4px; } .wzB { text-align: right; }</style>
    <asp:HiddenField ID="HiddenField1" runat="server" />
    <telerik:RadWindow ID="rwDlgWarn" runat="server" Modal="true">
        <ContentTemplate>
            <asp:Image ID="imgDlgWarn" runat="server" ImageUrl="~/Images/Dialogs/Warning48.png" />
            <telerik:RadLabel ID="lblDlgWarn" runat="server" /><br />
            <telerik:RadButton ID="rbDlgWarnConferma" runat="server" Text="OK" AutoPostBack="false" OnClientClicked="CloseWarn" />
        </ContentTemplate>
    </telerik:RadWindow>
    <telerik:RadWindow ID="rwWizardCardCode" runat="server" Modal="true" Width="460px">
        <ContentTemplate>
            <asp:Panel ID="Panel1" runat="server">
                <asp:Image ID="Image1" runat="server" ImageUrl="~/Images/Dialogs/Info48.png" ImageAlign="Middle" />
                <asp:Label ID="lblWizardCardCodeInfo" runat="server" />
                <table class="wz"><tr><td><telerik:RadLabel ID="lblWizardCardCode" runat="server" /></td>
                    <td><telerik:RadTextBox ID="txtWizardCardCode" runat="server" /></td></tr></table>
            </asp:Panel>
            <div class="wzB">
                <telerik:RadButton ID="rbWizardCardCodePrev" runat="server" AutoPostBack="false" OnClientClicked="Close" />
                <telerik:RadButton ID="rbWizardCardCodeNext" runat="server" AutoPostBack="false" OnClientClicked="CardCodeNext" />
            </div>
        </ContentTemplate>
    </telerik:RadWindow>
    <telerik:RadWindow ID="rwWizardRaccolteFid" runat="server" Modal="true" Width="620px">
        <ContentTemplate>
            <asp:Image ID="Image2" runat="server" ImageUrl="~/Images/Dialogs/Info48.png" ImageAlign="Middle" />
            <asp:Label ID="lblWizardRaccolteFidInfo" runat="server" />
            <telerik:RadGrid ID="rgWizardRaccolteFid" runat="server" CssClass="RadGrid wz">
                <MasterTableView DataKeyNames="IDRaccoltaFid" />
            </telerik:RadGrid>
            <div class="wzB">
                <telerik:RadButton ID="rbWizardRaccolteFidPrev" runat="server" AutoPostBack="false" OnClientClicked="ToCardCode" />
                <telerik:RadButton ID="rbWizardRaccolteFidNext" runat="server" OnClientClicking="RaccolteFidNext" />
            </div>
        </ContentTemplate>
    </telerik:RadWindow>
    <telerik:RadWindow ID="rwWizardPuntiVendita" runat="server" Modal="true" Width="520px">
        <ContentTemplate>
            <asp:Image ID="Image3" runat="server" ImageUrl="~/Images/Dialogs/Info48.png" ImageAlign="Middle" />
            <asp:Label ID="lblWizardPuntiVenditaInfo" runat="server" />
            <telerik:RadGrid ID="rgWizardPuntiVendita" runat="server" CssClass="RadGrid wz">
                <MasterTableView DataKeyNames="IDPV" />
            </telerik:RadGrid>
            <div class="wzB">
                <telerik:RadButton ID="rbWizardPuntiVenditaPrev" runat="server" AutoPostBack="false" OnClientClicked="Close" />
                <telerik:RadButton ID="rbWizardPuntiVenditaNext" runat="server" AutoPostBack="false" OnClientClicked="PuntiVenditaNext" />
            </div>
        </ContentTemplate>
    </telerik:RadWindow>
    <telerik:RadWindow ID="rwWizardDateInterval" runat="server" Modal="true" Width="460px">
        <ContentTemplate>
            <asp:Panel ID="Panel3" runat="server">
                <asp:Image ID="Image5" runat="server" ImageUrl="~/Images/Dialogs/Info48.png" ImageAlign="Middle" />
                <asp:Label ID="lblWizardDateIntervalInfo" runat="server" />
                <table class="wz"><tr><td><telerik:RadLabel ID="lblWizardDateIntervalInizio" runat="server" /></td>
                    <td><telerik:RadDatePicker ID="rdpWizardDateIntervalInizio" runat="server" /></td>
                    <td><telerik:RadLabel ID="lblWizardDateIntervalFine" runat="server" /></td>
                    <td><telerik:RadDatePicker ID="rdpWizardDateIntervalFine" runat="server" /></td></tr></table>
            </asp:Panel>
            <div class="wzB">
                <telerik:RadButton ID="rbWizardDateIntervalPrev" runat="server" AutoPostBack="false" OnClientClicked="ToPuntiVendita" />
                <telerik:RadButton ID="rbWizardDateIntervalNext" runat="server" AutoPostBack="false" OnClientClicked="DateIntervalNext" />
            </div>
        </ContentTemplate>
    </telerik:RadWindow>
    <telerik:RadWindow ID="rwWizardDoubleDateInterval" runat="server" Modal="true" Width="460px">
        <ContentTemplate>
            <asp:Panel ID="Panel2" runat="server">
                <asp:Image ID="Image4" runat="server" ImageUrl="~/Images/Dialogs/Info48.png" ImageAlign="Middle" />
                <asp:Label ID="lblWizardDoubleDateIntervalInfo" runat="server" />
                <table class="wz"><tr><td>1</td><td><telerik:RadLabel ID="lblWizardDoubleDateIntervalInizio1" runat="server" /></td>
                    <td><telerik:RadDatePicker ID="rdpWizardDoubleDateIntervalInizio1" runat="server" /></td>
                    <td><telerik:RadLabel ID="lblWizardDoubleDateIntervalFine1" runat="server" /></td>
                    <td><telerik:RadDatePicker ID="rdpWizardDoubleDateIntervalFine1" runat="server" /></td></tr>
                    <tr><td>2</td><td><telerik:RadLabel ID="lblWizardDoubleDateIntervalInizio2" runat="server" /></td>
                    <td><telerik:RadDatePicker ID="rdpWizardDoubleDateIntervalInizio2" runat="server" /></td>
                    <td><telerik:RadLabel ID="lblWizardDoubleDateIntervalFine2" runat="server" /></td>
                    <td><telerik:RadDatePicker ID="rdpWizardDoubleDateIntervalFine2" runat="server" /></td></tr></table>
            </asp:Panel>
            <div class="wzB">
                <telerik:RadButton ID="rbWizardDoubleDateIntervalPrev" runat="server" AutoPostBack="false" OnClientClicked="ToPuntiVendita" />
                <telerik:RadButton ID="rbWizardDoubleDateIntervalNext" runat="server" OnClientClicking="DoubleDateIntervalNext" />
            </div>
        </ContentTemplate>
    </telerik:RadWindow>
    <telerik:RadWindow ID="rwWizardValueInterval" runat="server" Modal="true" Width="460px">
        <ContentTemplate>
            <asp:Panel ID="Panel4" runat="server">
                <asp:Image ID="Image6" runat="server" ImageUrl="~/Images/Dialogs/Info48.png" ImageAlign="Middle" />
                <asp:Label ID="lblWizardValueIntervalInfo" runat="server" />
                <table class="wz"><tr><td><telerik:RadLabel ID="lblWizardValueIntervalInizio" runat="server" /></td>
                    <td><telerik:RadNumericTextBox ID="rntbWizardValueIntervalInizio" runat="server" Width="90px" /></td>
                    <td><telerik:RadLabel ID="lblWizardValueIntervalFine" runat="server" /></td>
                    <td><telerik:RadNumericTextBox ID="rntbWizardValueIntervalFine" runat="server" Width="90px" /></td></tr></table>
            </asp:Panel>
            <div class="wzB">
                <telerik:RadButton ID="rbWizardValueIntervalPrev" runat="server" AutoPostBack="false" OnClientClicked="ToDateInterval" />
                <telerik:RadButton ID="rbWizardValueIntervalNext" runat="server" OnClientClicking="ValueIntervalNext" />
            </div>
        </ContentTemplate>
    </telerik:RadWindow>
    <asp:Label ID="lblPageTitle" runat="server" Font-Bold="true" Font-Size="16px" />
    <telerik:RadTileList ID="RadTileList1" runat="server">
        <Groups>
            <telerik:TileGroup>
                <telerik:RadContentTemplateTile NavigateUrl="~/Default.aspx">
                    <ContentTemplate>
                        <asp:Image ID="Image7" runat="server" ImageUrl="~/Images/Tile.png" />
                        <telerik:RadLabel ID="RadLabel1" runat="server" Text="Home" />
                    </ContentTemplate>
                </telerik:RadContentTemplateTile>
                <telerik:RadContentTemplateTile NavigateUrl="javascript:StartRpt('RptEstrattoContoTesseraFid')">
                    <ContentTemplate>
                        <asp:Image ID="Image8" runat="server" ImageUrl="~/Images/Tile.png" />
                        <telerik:RadLabel ID="lblRptEstrattoContoTesseraFid" runat="server" />
                    </ContentTemplate>
                </telerik:RadContentTemplateTile>
                <telerik:RadContentTemplateTile NavigateUrl="javascript:StartRpt('RptClientiCrescitaFlessione')">
                    <ContentTemplate>
                        <asp:Image ID="Image9" runat="server" ImageUrl="~/Images/Tile.png" />
                        <telerik:RadLabel ID="lblRptClientiCrescitaFlessione" runat="server" />
                    </ContentTemplate>
                </telerik:RadContentTemplateTile>
                <telerik:RadContentTemplateTile NavigateUrl="javascript:StartRpt('RptTessereAttivePeriodo')">
                    <ContentTemplate>
                        <asp:Image ID="Image10" runat="server" ImageUrl="~/Images/Tile.png" />
                        <telerik:RadLabel ID="lblRptTessereAttivePeriodo" runat="server" />
                    </ContentTemplate>
                </telerik:RadContentTemplateTile>
            </telerik:TileGroup>
        </Groups>
    </telerik:RadTileList>
</asp:Content>
