<%@ WebHandler Language="C#" Class="OBRIVIA.context" %>
