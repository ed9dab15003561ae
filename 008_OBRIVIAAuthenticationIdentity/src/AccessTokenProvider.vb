''' <summary>
''' Issues and reads OWIN bearer tokens whose text is the serialized authentication ticket itself.
''' Both receive paths only deserialize the incoming token back into a ticket. Async creation can,
''' when a setting enables it, reuse the user's latest token from a token table instead of
''' serializing a new ticket. It then publishes the chosen token in the OWIN environment and stores
''' only newly serialized tokens, together with an expiry and an issuer.
''' </summary>
Public Class AccessTokenProvider
    Implements Microsoft.Owin.Security.Infrastructure.IAuthenticationTokenProvider

    Public Sub Create(ByVal context As Microsoft.Owin.Security.Infrastructure.AuthenticationTokenCreateContext) Implements Microsoft.Owin.Security.Infrastructure.IAuthenticationTokenProvider.Create
        context.SetToken(context.SerializeTicket())
    End Sub

    Public Sub Receive(ByVal context As Microsoft.Owin.Security.Infrastructure.AuthenticationTokenReceiveContext) Implements Microsoft.Owin.Security.Infrastructure.IAuthenticationTokenProvider.Receive
        context.DeserializeTicket(context.Token)
    End Sub

    Public Async Function CreateAsync(ByVal context As Microsoft.Owin.Security.Infrastructure.AuthenticationTokenCreateContext) As Task Implements Microsoft.Owin.Security.Infrastructure.IAuthenticationTokenProvider.CreateAsync
        Dim token As String = Nothing
        ' The reuse setting is optional: when it is absent or false, token stays Nothing and a
        ' fresh ticket serialization is used.
        If Config.AppSettings.Contains(My.Resources.Settings.RETURN_LATEST_TOKEN_IF_IN_TABLE) = True Then
            If CBool(Config.AppSettings(My.Resources.Settings.RETURN_LATEST_TOKEN_IF_IN_TABLE).Value) = True Then
                token = AspNetUsers_Tokens.GetLatestToken(context.Ticket.Identity.Name)
            End If
        End If
        Dim OAuthtoken As String = If(IsNothing(token), context.SerializeTicket(), token)
        ' The token is kept for the refresh-token provider of this request before storing, so it is set even if the
        ' insert fails (in the request's OWIN environment: a System.Web host keeps the request headers read-only).
        context.OwinContext.Set(My.Resources.Settings.ACCESS_TOKEN_NAME, OAuthtoken)
        Dim tokenIssuedBy As String = My.Resources.Settings.CONTAINING_ASSEMBLY
        ' The issuer defaults to the containing-assembly resource value and is overridden by the
        ' request header when present.
        If context.Request.Headers.ContainsKey(My.Resources.Settings.TOKEN_ISSUED_BY) Then
            tokenIssuedBy = context.Request.Headers(My.Resources.Settings.TOKEN_ISSUED_BY)
        End If
        context.SetToken(OAuthtoken)
        ' Unlike the reuse setting, the expiry setting is read without a Contains check, so it
        ' must exist and be numeric; for example, "30" gives now plus 30 minutes.
        Dim OAuthExpiration As Date = Date.Now.AddMinutes(CDbl(Config.AppSettings(My.Resources.Settings.OAUTH_TOKEN_EXPIRATION).Value))
        Try
            ' A reused token is not inserted again, so the table keeps one row per serialized
            ' token.
            If IsNothing(token) Then
                AspNetUsers_Tokens.InsertToken(OAuthtoken, context.Ticket.Identity.Name, OAuthExpiration, tokenIssuedBy)
            End If
            context.SetToken(OAuthtoken)
        Catch ex As System.Exception

        End Try
    End Function

    Public Async Function ReceiveAsync(ByVal context As Microsoft.Owin.Security.Infrastructure.AuthenticationTokenReceiveContext) As Task Implements Microsoft.Owin.Security.Infrastructure.IAuthenticationTokenProvider.ReceiveAsync
        context.DeserializeTicket(context.Token)
    End Function
End Class
