<%@ Page Language="C#" AutoEventWireup="false" Inherits="OBRIVIA.MailToken" %>
<!DOCTYPE html>
<html>
<head>
    <title>Mail token</title>
</head>
<body>
    <asp:Label ID="TokenText" runat="server" />
</body>
</html>
