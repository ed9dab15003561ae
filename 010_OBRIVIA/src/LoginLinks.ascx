<%@ Control Language="C#" AutoEventWireup="false" Inherits="OBRIVIA.Links" %>
<%= getLoginFolder() %>
<%= getCustomized() %>
