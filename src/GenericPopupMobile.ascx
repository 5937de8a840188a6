<%@ Control AutoEventWireup="false" Inherits="GenericPopupMobile" %>
<asp:Panel ID="pnlPopup" runat="server" Visible="false">
    <h2><asp:Label ID="lblTitle" runat="server" /></h2>
    <p><asp:Label ID="lblMessage" runat="server" /></p>
    <asp:Button ID="btnOK" runat="server" Text="OK" CausesValidation="false" />
</asp:Panel>
