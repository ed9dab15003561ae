<%@ Page Language="C#" AutoEventWireup="false" Inherits="OBRIVIA.ContactsToken" %>
<!DOCTYPE html>
<html>
<head>
    <title>Contacts token</title>
</head>
<body>
    <asp:Label ID="TokenText" runat="server" />
</body>
</html>
