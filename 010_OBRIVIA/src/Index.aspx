<%@ Page Language="C#" AutoEventWireup="false" Inherits="OBRIVIA.Index" %>
<!DOCTYPE html>
<html>
<head>
    <title><%= getProjectName() %></title>
    <%= getFavIcon() %>
    <%= getCssScripts() %>
    <%= getSkinCss() %>
    <%= getInterfaceCss() %>
</head>
<body>
    <%= getMainNavPanel() %>
    <%= getMainMenu() %>
    <%= getJsScripts() %>
    <%= getSkinScripts() %>
    <%= getInterfaceScripts() %>
    <%= getInitScripts() %>
    <%= getMissingFiles() %>
    <%= getDatabaseScriptJobErrors() %>
</body>
</html>
