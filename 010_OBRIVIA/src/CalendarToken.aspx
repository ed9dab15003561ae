<%@ Page Language="C#" AutoEventWireup="false" Inherits="OBRIVIA.CalendarToken" %>
<!DOCTYPE html>
<html>
<head>
    <title>Calendar token</title>
</head>
<body>
    <asp:Label ID="TokenText" runat="server" />
    <asp:Label ID="Scope" runat="server" />
</body>
</html>
