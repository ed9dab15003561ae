<%@ Page Language="C#" AutoEventWireup="false" Inherits="OBRIVIA.AzureAuth" %>
<%@ Register TagPrefix="uc" TagName="Links" Src="~/LoginLinks.ascx" %>
<!DOCTYPE html>
<html>
<head>
    <title>Sign in</title>
    <uc:Links ID="Links" runat="server" />
</head>
<body>
    <form id="form1" runat="server">
        <asp:Label ID="lblText" runat="server" />
        <asp:LinkButton ID="MainButton" runat="server" />
    </form>
</body>
</html>
