<%@ WebHandler Language="C#" Class="OBRIVIA.Download" %>
