<%@ Page Language="C#" Inherits="mobile_Obsalia_user_step3" %>
<%@ Register TagPrefix="uc" TagName="GenericPopupMobile" Src="~/GenericPopupMobile.ascx" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <meta name="viewport" content="width=device-width, initial-scale=1" />
    <style>
        body { font-family: sans-serif; }
        .logobg { background: #f4f4f4; border-bottom: solid 1px LightGrey; border-top: solid 1px LightGrey; padding: 8px; }
        .logobgsel { background: #dcebf7; padding: 8px; }
        .michbtnbg { background: #0169b2; color: #fff; }
        .roundedCorners { border-radius: 6px; padding: 6px 16px; }
        .popup { position: fixed; top: 25%; left: 10%; right: 10%; background: #fff; border: solid 2px #b20101; padding: 12px; }
        .popupTitle { font-weight: bold; }
    </style>
</head>
<body>
<form id="form1" runat="server">
    <asp:ScriptManager ID="ScriptManager1" runat="server" />
    <asp:UpdatePanel ID="UpdatePanel2" runat="server">
        <Triggers>
            <asp:PostBackTrigger ControlID="btnUpload" />
            <asp:PostBackTrigger ControlID="lbtnReceipt1" />
            <asp:PostBackTrigger ControlID="lbtnReceipt2" />
            <asp:PostBackTrigger ControlID="lbtnReceipt3" />
        </Triggers>
        <ContentTemplate>
            <h2>Step 3: How will you send your receipts?</h2>
            <%-- The receipt rows start hidden. Mono keeps the markup's style and, after a postback, ignores a
                 value equal to it: upper case keeps it apart from the "none" that the Fax and Mail choices set. --%>
            <table>
                <tr>
                    <td id="tdOnline" runat="server" class="logobg">
                        <asp:LinkButton ID="lbtnOnline2" runat="server" OnClick="lbtnOnline_Click"><b>Online</b></asp:LinkButton><br />
                        <asp:LinkButton ID="lbtnOnline" runat="server" OnClick="lbtnOnline_Click">Upload your receipts here</asp:LinkButton>
                    </td>
                </tr>
                <tr id="trReceipt1" runat="server" style="display: NONE">
                    <td>Receipt 1:
                        <asp:FileUpload ID="flReceipt1" runat="server" />
                        <asp:LinkButton ID="lbtnReceipt1" runat="server" Visible="false" OnClick="accessFile">View receipt 1</asp:LinkButton>
                        <asp:ImageButton ID="ibtnDeleteReceipt1" runat="server" Visible="false" ImageUrl="~/delete.svg" AlternateText="Delete receipt 1" />
                    </td>
                </tr>
                <tr id="trReceipt2" runat="server" style="display: NONE">
                    <td>Receipt 2:
                        <asp:FileUpload ID="flReceipt2" runat="server" />
                        <asp:LinkButton ID="lbtnReceipt2" runat="server" Visible="false" OnClick="accessFile">View receipt 2</asp:LinkButton>
                        <asp:ImageButton ID="ibtnDeleteReceipt2" runat="server" Visible="false" ImageUrl="~/delete.svg" AlternateText="Delete receipt 2" />
                    </td>
                </tr>
                <tr id="trReceipt3" runat="server" style="display: NONE">
                    <td>Receipt 3:
                        <asp:FileUpload ID="flReceipt3" runat="server" />
                        <asp:LinkButton ID="lbtnReceipt3" runat="server" Visible="false" OnClick="accessFile">View receipt 3</asp:LinkButton>
                        <asp:ImageButton ID="ibtnDeleteReceipt3" runat="server" Visible="false" ImageUrl="~/delete.svg" AlternateText="Delete receipt 3" />
                    </td>
                </tr>
                <tr id="trReceipt4" runat="server" style="display: NONE">
                    <td>
                        <asp:Label ID="UploadStatusLabel1" runat="server" />
                        <asp:Label ID="UploadStatusLabel2" runat="server" />
                        <asp:Label ID="UploadStatusLabel3" runat="server" />
                    </td>
                </tr>
                <tr id="trReceipt5" runat="server" style="display: NONE">
                    <td><asp:Button ID="btnUpload" runat="server" Text="Upload" /></td>
                </tr>
                <tr>
                    <td id="tdFax" runat="server" class="logobg">
                        <asp:LinkButton ID="lbtnFax2" runat="server" OnClick="lbtnFax_Click"><b>Fax</b></asp:LinkButton><br />
                        <asp:LinkButton ID="lbtnFax" runat="server" OnClick="lbtnFax_Click">Fax your receipts</asp:LinkButton>
                    </td>
                </tr>
                <tr>
                    <td id="tdMail" runat="server" class="logobg">
                        <asp:LinkButton ID="lbtnMail2" runat="server" OnClick="lbtnMail_Click"><b>Mail</b></asp:LinkButton><br />
                        <asp:LinkButton ID="lbtnMail" runat="server" OnClick="lbtnMail_Click">Mail your receipts</asp:LinkButton>
                    </td>
                </tr>
            </table>
            <asp:Button ID="btnBack" runat="server" Text="Back" CssClass="roundedCorners" OnClick="btnBack_Click" />
            <asp:Button ID="btnSubmit" runat="server" Text="Submit" CssClass="roundedCorners" Enabled="false" OnClick="btnSubmit_Click" />
            <asp:HiddenField ID="hdOptIn" runat="server" Value="0" />
            <uc:GenericPopupMobile ID="ModalPopup" runat="server" />
        </ContentTemplate>
    </asp:UpdatePanel>
    <asp:UpdateProgress ID="UpdateProgress2" runat="server" AssociatedUpdatePanelID="UpdatePanel2">
        <ProgressTemplate>Please wait...</ProgressTemplate>
    </asp:UpdateProgress>
</form>
</body>
</html>
