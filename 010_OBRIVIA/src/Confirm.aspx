<%@ Page Language="C#" AutoEventWireup="false" Inherits="OBRIVIA.Confirm" %>
<%@ Register TagPrefix="uc" TagName="Links" Src="~/LoginLinks.ascx" %>
<!DOCTYPE html>
<html>
<head>
    <title>Confirm</title>
    <uc:Links ID="Links" runat="server" />
</head>
<body>
    <form id="form1" runat="server">
        <asp:PlaceHolder ID="PassPanel" runat="server">
            <asp:TextBox ID="Password" runat="server" TextMode="Password" />
            <asp:RequiredFieldValidator ID="PasswordRequired" runat="server" ControlToValidate="Password" Display="Dynamic" />
            <asp:TextBox ID="ConfirmPassword" runat="server" TextMode="Password" />
            <asp:RequiredFieldValidator ID="ConfirmPasswordRequired" runat="server" ControlToValidate="ConfirmPassword" Display="Dynamic" />
            <asp:CompareValidator ID="ValidatorPassword" runat="server" ControlToValidate="ConfirmPassword" ControlToCompare="Password" Display="Dynamic" />
            <asp:LinkButton ID="MainButton" runat="server" />
            <asp:HyperLink ID="GotoLogin" runat="server" NavigateUrl="~/login1.aspx" />
        </asp:PlaceHolder>
        <asp:PlaceHolder ID="successPanel" runat="server" Visible="false">
            <asp:Label ID="ThanksMessage" runat="server" />
            <asp:HyperLink ID="loginBtn" runat="server" NavigateUrl="~/login1.aspx" />
        </asp:PlaceHolder>
        <asp:PlaceHolder ID="errorPanel" runat="server" Visible="false" />
    </form>
</body>
</html>
