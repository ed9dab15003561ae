<%@ Page Language="C#" AutoEventWireup="false" Inherits="OBRIVIA.ForgotPassword" %>
<%@ Register TagPrefix="uc" TagName="Links" Src="~/LoginLinks.ascx" %>
<!DOCTYPE html>
<html>
<head>
    <title>Forgot password</title>
    <uc:Links ID="Links" runat="server" />
</head>
<body>
    <form id="form1" runat="server">
        <asp:PlaceHolder ID="loginForm" runat="server">
            <asp:TextBox ID="Email" runat="server" />
            <asp:RequiredFieldValidator ID="EmailRequired" runat="server" ControlToValidate="Email" Display="Dynamic" />
            <asp:LinkButton ID="MainButton" runat="server" />
        </asp:PlaceHolder>
        <asp:PlaceHolder ID="DisplayEmail" runat="server" Visible="false" />
        <asp:HyperLink ID="GotoLogin" runat="server" NavigateUrl="~/login1.aspx" />
    </form>
</body>
</html>
