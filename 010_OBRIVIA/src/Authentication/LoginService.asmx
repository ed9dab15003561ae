<%@ WebService Language="C#" Class="OBRIVIA.Authentication.LoginService" %>
