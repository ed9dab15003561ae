<%@ Page Language="C#" AutoEventWireup="false" Inherits="OBRIVIA.Reports" %>
<!DOCTYPE html>
<html>
<head>
    <title>Report</title>
</head>
<body>
    <form id="form1" runat="server"></form>
</body>
</html>
