<%@ Control Language="VB" Inherits="MinoLix.Web.UI.GenericPopupMobile" %>
<asp:Panel ID="pnlPopup" runat="server" Visible="false">
    <h3><asp:Literal ID="litTitle" runat="server" /></h3>
    <p><asp:Literal ID="litMessage" runat="server" /></p>
    <asp:Button ID="btnOK" runat="server" Text="OK" />
</asp:Panel>
