<%@ Page AutoEventWireup="false" Inherits="mobile_CydeTec_user_survey1" %>
<%@ Register TagPrefix="uc" TagName="GenericPopupMobile" Src="~/GenericPopupMobile.ascx" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <meta name="viewport" content="width=device-width" />
    <title></title>
</head>
<body>
    <form id="form1" runat="server">
        <asp:ScriptManager ID="ScriptManager1" runat="server" />
        <asp:UpdatePanel ID="upSurvey" runat="server">
            <ContentTemplate>
                <p><asp:Label ID="lblHowManyVehicles" runat="server" AssociatedControlID="ddlHowManyVehicles" /><br />
                    <asp:DropDownList ID="ddlHowManyVehicles" runat="server" />
                    <asp:RequiredFieldValidator runat="server" ControlToValidate="ddlHowManyVehicles" InitialValue="-1" EnableClientScript="false" Text="*" /></p>
                <p><asp:Label ID="lblAge" runat="server" AssociatedControlID="ddlAge" /><br />
                    <asp:DropDownList ID="ddlAge" runat="server" />
                    <asp:RequiredFieldValidator runat="server" ControlToValidate="ddlAge" InitialValue="-1" EnableClientScript="false" Text="*" /></p>
                <p><asp:Label ID="lblHowManyYears" runat="server" AssociatedControlID="ddlHowManyYears" /><br />
                    <asp:DropDownList ID="ddlHowManyYears" runat="server" />
                    <asp:RequiredFieldValidator runat="server" ControlToValidate="ddlHowManyYears" InitialValue="-1" EnableClientScript="false" Text="*" /></p>
                <p><asp:Label ID="lblHowManyTires" runat="server" AssociatedControlID="ddlHowManyTires" /><br />
                    <asp:DropDownList ID="ddlHowManyTires" runat="server" />
                    <asp:RequiredFieldValidator runat="server" ControlToValidate="ddlHowManyTires" InitialValue="-1" EnableClientScript="false" Text="*" /></p>
                <p><asp:Label ID="lblWhatTireBrand" runat="server" AssociatedControlID="ddlWhatTireBrand" /><br />
                    <asp:DropDownList ID="ddlWhatTireBrand" runat="server" />
                    <asp:RequiredFieldValidator runat="server" ControlToValidate="ddlWhatTireBrand" InitialValue="-1" EnableClientScript="false" Text="*" /></p>
                <p><asp:Label ID="lblHowDidYouHear" runat="server" AssociatedControlID="ddlHowDidYouHear" /><br />
                    <asp:DropDownList ID="ddlHowDidYouHear" runat="server" />
                    <asp:RequiredFieldValidator runat="server" ControlToValidate="ddlHowDidYouHear" InitialValue="-1" EnableClientScript="false" Text="*" /></p>
                <asp:Button ID="btnBack" runat="server" Text="Back" OnClick="btnBack_Click" CausesValidation="false" />
                <asp:Button ID="btnNext" runat="server" Text="Next" OnClick="btnNext_Click" />
                <uc:GenericPopupMobile ID="ModalPopup" runat="server" />
            </ContentTemplate>
        </asp:UpdatePanel>
        <asp:UpdateProgress ID="uprStep1" runat="server" AssociatedUpdatePanelID="upSurvey">
            <ProgressTemplate>Please wait...</ProgressTemplate>
        </asp:UpdateProgress>
    </form>
</body>
</html>
