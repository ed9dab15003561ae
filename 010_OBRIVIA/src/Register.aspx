<%@ Page Language="C#" AutoEventWireup="false" Inherits="OBRIVIA.Register" %>
<%@ Register TagPrefix="uc" TagName="Links" Src="~/LoginLinks.ascx" %>
<!DOCTYPE html>
<html>
<head>
    <title>Register</title>
    <uc:Links ID="Links" runat="server" />
</head>
<body>
    <form id="form1" runat="server">
        <asp:TextBox ID="Name" runat="server" />
        <asp:RequiredFieldValidator ID="RequiredFieldValidator1" runat="server" ControlToValidate="Name" Display="Dynamic" />
        <asp:TextBox ID="SurName" runat="server" />
        <asp:RequiredFieldValidator ID="RequiredFieldValidator2" runat="server" ControlToValidate="SurName" Display="Dynamic" />
        <asp:TextBox ID="Email" runat="server" TextMode="Email" />
        <asp:RequiredFieldValidator ID="emailRequired" runat="server" ControlToValidate="Email" Display="Dynamic" />
        <asp:RegularExpressionValidator ID="RegularExpressionValidatorEmail" runat="server" ControlToValidate="Email" ValidationExpression="^[^@\s]+@[^@\s]+\.[^@\s]+$" Display="Dynamic" />
        <asp:TextBox ID="UserName" runat="server" />
        <asp:RequiredFieldValidator ID="userNameRequired" runat="server" ControlToValidate="UserName" Display="Dynamic" />
        <asp:RegularExpressionValidator ID="RegularExpressionValidatorUserName" runat="server" ControlToValidate="UserName" ValidationExpression="^[A-Za-z0-9._-]+$" Display="Dynamic" />
        <asp:LinkButton ID="MainButton" runat="server" />
        <asp:Label ID="SuccesMessage" runat="server" Visible="false" />
        <asp:Label ID="ErrorMessage" runat="server" Visible="false" />
    </form>
</body>
</html>
