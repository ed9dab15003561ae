<%@ Page Language="C#" AutoEventWireup="false" Inherits="OBRIVIA.Index" %>
<!DOCTYPE html>
<html>
<head>
    <title><%= getProjectName() %></title>
    <%= getFavIcon() %>
    <%= getCssScripts() %>
    <%= System.Web.Optimization.Styles.Render(jsNotOptimized.Path, jscssnocache.Path) %>
    <%= getSkinCss() %>
    <%= getInterfaceCss() %>
</head>
<body>
    <%= getMainNavPanel() %>
    <%= getMainMenu() %>
    <%= getJsScripts() %>
    <%= System.Web.Optimization.Scripts.Render(jsplgnnocache.Path, jsnocache.Path) %>
    <%= getSkinScripts() %>
    <%= getInterfaceScripts() %>
    <%= getInitScripts() %>
    <%= getMissingFiles() %>
    <%= getDatabaseScriptJobErrors() %>
</body>
</html>
