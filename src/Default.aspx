<%@ Page Language="vb" AutoEventWireup="false" MasterPageFile="~/Site.Master" CodeBehind="Default.aspx.vb" Inherits="CronoWEB.Main" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <telerik:RadTileList ID="RadTileList1" runat="server">
        <Groups>
            <telerik:TileGroup>
                <telerik:RadContentTemplateTile NavigateUrl="~/Protected/LoyaltyClienti.aspx">
                    <ContentTemplate>
                        <asp:Image ID="Image8" runat="server" ImageUrl="~/Images/Tile.png" />
                        <telerik:RadLabel ID="lblLoyaltyClienti" runat="server" />
                    </ContentTemplate>
                </telerik:RadContentTemplateTile>
                <telerik:RadContentTemplateTile NavigateUrl="~/Protected/LoyaltyTessere.aspx">
                    <ContentTemplate>
                        <asp:Image ID="Image1" runat="server" ImageUrl="~/Images/Tile.png" />
                        <telerik:RadLabel ID="lblLoyaltyTessere" runat="server" />
                    </ContentTemplate>
                </telerik:RadContentTemplateTile>
                <telerik:RadContentTemplateTile NavigateUrl="~/Protected/Reports.aspx">
                    <ContentTemplate>
                        <asp:Image ID="Image2" runat="server" ImageUrl="~/Images/Tile.png" />
                        <telerik:RadLabel ID="lblReports" runat="server" Text="Report" />
                    </ContentTemplate>
                </telerik:RadContentTemplateTile>
            </telerik:TileGroup>
        </Groups>
    </telerik:RadTileList>
</asp:Content>
