<%@ Page Language="C#" AutoEventWireup="false" Inherits="OBRIVIA.ManagePassword" %>
<%@ Register TagPrefix="uc" TagName="Links" Src="~/LoginLinks.ascx" %>
<!DOCTYPE html>
<html>
<head>
    <title>Change password</title>
    <uc:Links ID="Links" runat="server" />
</head>
<body>
    <form id="form1" runat="server">
        <asp:TextBox ID="CurrentPassword" runat="server" TextMode="Password" />
        <asp:RequiredFieldValidator ID="CurrentpwdRequired" runat="server" ControlToValidate="CurrentPassword" Display="Dynamic" />
        <asp:TextBox ID="NewPassword" runat="server" TextMode="Password" />
        <asp:RequiredFieldValidator ID="PasswordRequired" runat="server" ControlToValidate="NewPassword" Display="Dynamic" />
        <asp:TextBox ID="ConfirmPassword" runat="server" TextMode="Password" />
        <asp:RequiredFieldValidator ID="ConfirmPasswordRequired" runat="server" ControlToValidate="ConfirmPassword" Display="Dynamic" />
        <asp:CompareValidator ID="ValidatorPassword" runat="server" ControlToValidate="ConfirmPassword" ControlToCompare="NewPassword" Display="Dynamic"
            ErrorMessage="The password and its confirmation do not match." />
        <asp:LinkButton ID="MainButton" runat="server" />
        <asp:HyperLink ID="GotoLogin" runat="server" NavigateUrl="~/login1.aspx" />
    </form>
</body>
</html>
