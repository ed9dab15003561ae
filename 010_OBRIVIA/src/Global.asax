<%@ Application Inherits="OBRIVIA.Global_asax" Language="C#" %>
