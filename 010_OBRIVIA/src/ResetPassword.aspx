<%@ Page Language="C#" AutoEventWireup="false" Inherits="OBRIVIA.ResetPassword" %>
<%@ Register TagPrefix="uc" TagName="Links" Src="~/LoginLinks.ascx" %>
<!DOCTYPE html>
<html>
<head>
    <title>Reset password</title>
    <uc:Links ID="Links" runat="server" />
</head>
<body>
    <form id="form1" runat="server">
        <asp:PlaceHolder ID="PassPanel" runat="server">
            <asp:TextBox ID="Email" runat="server" placeholder="E-mail" />
            <asp:RequiredFieldValidator ID="EmailRequired" runat="server" ControlToValidate="Email" Display="Dynamic" />
            <asp:TextBox ID="Password" runat="server" TextMode="Password" placeholder="New password" />
            <asp:RequiredFieldValidator ID="PasswordRequired" runat="server" ControlToValidate="Password" Display="Dynamic" />
            <asp:TextBox ID="ConfirmPassword" runat="server" TextMode="Password" placeholder="Confirm the password" />
            <asp:CompareValidator ID="ValidatorPassword" runat="server" ControlToValidate="ConfirmPassword" ControlToCompare="Password" Display="Dynamic"
                ErrorMessage="The password and its confirmation do not match." />
            <asp:LinkButton ID="MainButton" runat="server" Text="Reset the password" />
        </asp:PlaceHolder>
        <asp:PlaceHolder ID="successPanel" runat="server" Visible="false">
            <asp:Label ID="ThanksMessage" runat="server" Text="Your password is reset. You may sign in now." />
        </asp:PlaceHolder>
        <asp:HyperLink ID="GotoLogin" runat="server" NavigateUrl="~/login1.aspx" Text="Sign in" />
    </form>
</body>
</html>
