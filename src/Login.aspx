<%@ Page Language="vb" AutoEventWireup="false" MasterPageFile="~/Site.Master" CodeBehind="Login.aspx.vb" Inherits="CronoWEB.Login" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <telerik:RadCodeBlock ID="RadCodeBlock1" runat="server">
        <script type="text/javascript">
            function ShowWait() { $find("<%= rwWait.ClientID %>").show(); }
            function CloseDlgMsg() { $find("<%= rwDlgMsg.ClientID %>").close(); }
        </script>
    </telerik:RadCodeBlock>
    <telerik:RadAjaxManager ID="RadAjaxManager1" runat="server" />
    <telerik:RadAjaxLoadingPanel ID="RadAjaxLoadingPanel1" runat="server" />
    <telerik:RadWindow ID="rwLogin" runat="server" VisibleOnPageLoad="true" Width="360" Height="220">
        <ContentTemplate>
            <asp:Image ID="img" runat="server" ImageUrl="~/Images/Logo.png" />
            <telerik:RadTextBox ID="txtUserName" runat="server" />
            <telerik:RadTextBox ID="txtUserPwd" runat="server" TextMode="Password" />
            <telerik:RadButton ID="rbConferma" runat="server" OnClientClicked="ShowWait" />
        </ContentTemplate>
    </telerik:RadWindow>
    <telerik:RadWindow ID="rwDlgMsg" runat="server" Modal="true">
        <ContentTemplate>
            <asp:Image ID="imgDlgMsg" runat="server" />
            <telerik:RadLabel ID="lblDlgMsg" runat="server" />
            <br />
            <telerik:RadButton ID="rbDlgMsgConferma" runat="server" Text="OK" AutoPostBack="false" OnClientClicked="CloseDlgMsg" />
        </ContentTemplate>
    </telerik:RadWindow>
    <telerik:RadWindow ID="rwWait" runat="server" Modal="true" Width="300" Height="100">
        <ContentTemplate>
            <asp:Panel ID="Panel1" runat="server">
                <telerik:RadLabel ID="lblWaitMsg" runat="server" />
            </asp:Panel>
        </ContentTemplate>
    </telerik:RadWindow>
</asp:Content>
