<%@ Page Language="C#" AutoEventWireup="false" Inherits="OBRIVIA.RedSys" %>
<!DOCTYPE html>
<html>
<head>
    <title>Payment notification</title>
</head>
<body>
    <form id="form1" runat="server">
        <asp:Label ID="InfoText" runat="server" />
    </form>
</body>
</html>
