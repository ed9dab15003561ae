<%@ Page Language="C#" AutoEventWireup="false" Inherits="OBRIVIA.login1" %>
<%@ Register TagPrefix="uc" TagName="Links" Src="~/LoginLinks.ascx" %>
<!DOCTYPE html>
<html>
<head>
    <title>Login</title>
    <uc:Links ID="Links" runat="server" />
</head>
<body>
    <form id="form1" runat="server">
        <asp:TextBox ID="UserName" runat="server" />
        <asp:RequiredFieldValidator ID="UserNameRequired" runat="server" ControlToValidate="UserName" />
        <asp:TextBox ID="Password" runat="server" TextMode="Password" />
        <asp:RequiredFieldValidator ID="PasswordRequired" runat="server" ControlToValidate="Password" />
        <asp:CheckBox ID="RememberMe" runat="server" />
        <asp:Label ID="RememberMeLabel" runat="server" AssociatedControlID="RememberMe" />
        <asp:LinkButton ID="MainButton" runat="server" />
        <asp:HyperLink ID="RegisterHyperLink" runat="server" />
        <asp:HyperLink ID="ForgotPasswordHyperLink" runat="server" />
        <asp:LinkButton ID="azureAADLogin" runat="server" CausesValidation="false" />
    </form>
</body>
</html>
