<%@ Page Language="C#" AutoEventWireup="false" Inherits="OBRIVIA.LicensePage" %>
<%@ Register TagPrefix="uc" TagName="Links" Src="~/LoginLinks.ascx" %>
<!DOCTYPE html>
<html>
<head>
    <title>Licence</title>
    <uc:Links ID="Links" runat="server" />
</head>
<body>
    <form id="form1" runat="server">
        <asp:Label ID="lblStatus" runat="server" />
        <asp:PlaceHolder ID="pnlUnlicensed" runat="server">
            <asp:Label ID="lblOfflineUnlicensedMsg" runat="server" />
            <asp:Label ID="lblOnlineUnlicensedMsg" runat="server" />
            <asp:Label ID="lblLicenseType" runat="server" />
            <asp:DropDownList ID="cboLicenseType" runat="server" AutoPostBack="true" />
            <asp:Label ID="lblLicenseRate" runat="server" />
            <asp:DropDownList ID="cboLicenseRate" runat="server" AutoPostBack="true" />
            <asp:Label ID="lblUsers" runat="server" />
            <asp:TextBox ID="txtUsers" runat="server" />
            <asp:PlaceHolder ID="pnlRequestCredentials" runat="server">
                <asp:Label ID="Label3" runat="server" />
                <asp:TextBox ID="txtRequestMail" runat="server" />
                <asp:Label ID="Label6" runat="server" />
                <asp:TextBox ID="txtRequestPassword" runat="server" TextMode="Password" />
                <asp:Label ID="lblRequestCompanyName" runat="server" />
                <asp:TextBox ID="txtRequestCompanyName" runat="server" />
                <asp:Label ID="lblRequestPhoneNumber" runat="server" />
                <asp:TextBox ID="txtRequestPhoneNumber" runat="server" />
            </asp:PlaceHolder>
            <asp:Label ID="lblRequest" runat="server" />
            <asp:TextBox ID="txtRequest" runat="server" TextMode="MultiLine" />
            <asp:CheckBox ID="chkLicenseData" runat="server" AutoPostBack="true" />
            <asp:LinkButton ID="btnGotoSetLicense" runat="server" CausesValidation="false" />
            <asp:LinkButton ID="btnGetLicense" runat="server" CausesValidation="false" />
        </asp:PlaceHolder>
        <asp:PlaceHolder ID="pnlRequested" runat="server">
            <asp:PlaceHolder ID="pnlRequestedOnline" runat="server">
                <asp:LinkButton ID="btnRefreshLicenseData" runat="server" CausesValidation="false" />
            </asp:PlaceHolder>
            <asp:PlaceHolder ID="pnlRequestedOffline" runat="server">
                <asp:Label ID="Label7" runat="server" />
                <asp:TextBox ID="txtLicenseData" runat="server" TextMode="MultiLine" />
                <asp:LinkButton ID="btnSetLicenseData" runat="server" CausesValidation="false" />
            </asp:PlaceHolder>
        </asp:PlaceHolder>
        <asp:PlaceHolder ID="notActivatedPanel" runat="server">
            <asp:PlaceHolder ID="notRequestedPanel" runat="server">
                <asp:CheckBox ID="chkActivationRegistered" runat="server" AutoPostBack="true" />
                <asp:PlaceHolder ID="pnlActivationNotRegistered" runat="server">
                    <asp:Label ID="Label10" runat="server" />
                    <asp:TextBox ID="txtActivateMail" runat="server" />
                    <asp:RequiredFieldValidator ID="reqtxtActivateMail" runat="server" ControlToValidate="txtActivateMail" ValidationGroup="activate" />
                    <asp:Label ID="Label11" runat="server" />
                    <asp:TextBox ID="txtActivatePassword" runat="server" TextMode="Password" />
                    <asp:RequiredFieldValidator ID="reqtxtActivatePassword" runat="server" ControlToValidate="txtActivatePassword" ValidationGroup="activate" />
                    <asp:Label ID="Label12" runat="server" />
                    <asp:TextBox ID="txtActivateConfirmPassword" runat="server" TextMode="Password" />
                    <asp:RequiredFieldValidator ID="reqtxtActivateConfirmPassword" runat="server" ControlToValidate="txtActivateConfirmPassword" ValidationGroup="activate" />
                    <asp:Label ID="Label13" runat="server" />
                    <asp:TextBox ID="txtActivateCompanyName" runat="server" />
                    <asp:RequiredFieldValidator ID="reqtxtActivateCompanyName" runat="server" ControlToValidate="txtActivateCompanyName" ValidationGroup="activate" />
                    <asp:Label ID="Label14" runat="server" />
                    <asp:TextBox ID="txtActivatePhoneNumber" runat="server" />
                    <asp:RequiredFieldValidator ID="reqtxtActivatePhoneNumber" runat="server" ControlToValidate="txtActivatePhoneNumber" ValidationGroup="activate" />
                </asp:PlaceHolder>
                <asp:PlaceHolder ID="pnlActivationRegistered" runat="server">
                    <asp:Label ID="Label1" runat="server" />
                    <asp:TextBox ID="txtEmail" runat="server" />
                    <asp:Label ID="Label5" runat="server" />
                    <asp:TextBox ID="txtPassword" runat="server" TextMode="Password" />
                </asp:PlaceHolder>
            </asp:PlaceHolder>
            <asp:PlaceHolder ID="requestedPanel" runat="server">
                <asp:Label ID="lblLicenseId" runat="server" />
                <asp:TextBox ID="txtLicenseId" runat="server" />
                <asp:Label ID="lblActivationCode" runat="server" />
                <asp:TextBox ID="txtLicenseCode" runat="server" />
                <asp:RequiredFieldValidator ID="reqLicenseCode" runat="server" ControlToValidate="txtLicenseCode" ValidationGroup="activate" />
            </asp:PlaceHolder>
            <asp:CheckBox ID="chkActivationCode" runat="server" AutoPostBack="true" />
            <asp:LinkButton ID="btnActivate" runat="server" ValidationGroup="activate" />
        </asp:PlaceHolder>
        <asp:PlaceHolder ID="activatedPanel" runat="server">
            <asp:PlaceHolder ID="validPanel" runat="server">
                <asp:Label ID="Label2" runat="server" />
                <asp:TextBox ID="txtActivatedId" runat="server" />
                <asp:Label ID="Label4" runat="server" />
                <asp:TextBox ID="txtActivatedCode" runat="server" />
                <asp:Label ID="Label17" runat="server" />
                <asp:TextBox ID="txtActivatedType" runat="server" />
                <asp:Label ID="Label16" runat="server" />
                <asp:TextBox ID="txtActivatedUsers" runat="server" />
                <asp:Label ID="lblModules" runat="server" />
                <asp:TextBox ID="txtModules" runat="server" TextMode="MultiLine" />
                <asp:PlaceHolder ID="pnlActivatedNonEvaluation" runat="server">
                    <asp:Label ID="Label15" runat="server" />
                    <asp:TextBox ID="txtActivatedRate" runat="server" />
                    <asp:Label ID="Label18" runat="server" />
                    <asp:TextBox ID="txtActivatedEndDate" runat="server" />
                </asp:PlaceHolder>
            </asp:PlaceHolder>
            <asp:PlaceHolder ID="invalidPanel" runat="server">
                <asp:Label ID="Label19" runat="server" />
                <asp:TextBox ID="txtInvalidReason" runat="server" TextMode="MultiLine" />
            </asp:PlaceHolder>
            <asp:LinkButton ID="btnModify" runat="server" CausesValidation="false" />
            <asp:LinkButton ID="btnRefresh" runat="server" CausesValidation="false" />
        </asp:PlaceHolder>
        <asp:LinkButton ID="btnReturn" runat="server" CausesValidation="false" />
    </form>
</body>
</html>
