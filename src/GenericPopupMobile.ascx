<%@ Control Language="C#" Inherits="GenericPopupMobile" %>
<asp:Panel ID="pnlPopup" runat="server" Visible="false" EnableViewState="false">
    <div class="popupTitle"><asp:Label ID="lblTitle" runat="server" /></div>
    <div class="popupMessage"><asp:Literal ID="litMessage" runat="server" /></div>
    <input id="btnOk" runat="server" type="button" value="OK" onclick="this.parentNode.style.display='none';" />
</asp:Panel>
