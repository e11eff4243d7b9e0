<%@ Page Language="VB" Inherits="mobile_CydeTec_user_survey3" %>
<%@ Register TagPrefix="uc" TagName="GenericPopupMobile" Src="~/MinoLix/Web/UI/GenericPopupMobile.ascx" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <meta name="viewport" content="width=device-width, initial-scale=1" />
</head>
<body>
    <form id="form1" runat="server">
        <asp:ScriptManager ID="ScriptManager1" runat="server" />
        <asp:UpdatePanel ID="upSurvey" runat="server">
            <ContentTemplate>
                <asp:Label ID="lblFactors" runat="server" />
                <asp:CheckBoxList ID="cblFactors" runat="server" />
                <asp:Button ID="btnBack" runat="server" Text="Back" />
                <asp:Button ID="btnNext" runat="server" Text="Next" />
                <uc:GenericPopupMobile ID="ModalPopup" runat="server" />
            </ContentTemplate>
        </asp:UpdatePanel>
        <asp:UpdateProgress ID="uprStep1" runat="server" AssociatedUpdatePanelID="upSurvey">
            <ProgressTemplate>Please wait...</ProgressTemplate>
        </asp:UpdateProgress>
    </form>
</body>
</html>
