Imports Microsoft.AspNet.Identity
Imports Microsoft.AspNet.Identity.EntityFramework
Imports Microsoft.AspNet.Identity.Owin
Imports Microsoft.Owin.Security
Imports Microsoft.Owin.Security.Cookies
Imports Microsoft.Owin.Security.Infrastructure
Imports Microsoft.Owin.Security.OAuth
Imports Owin
Imports System.Data.Entity
Imports System.Security.Claims
Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Web
Imports System.Net
Imports Microsoft.Owin
Imports System.Net.Mail

''' <summary>
''' Sets up the OWIN sign-in pipeline with per-request database, user-manager and sign-in-manager
''' instances and an identity cookie. The cookie name may get a suffix read from the database. An
''' OAuth authorization server with bearer authentication is added only when an app setting selects
''' the database token type. Authorization codes pass between CreateAuthenticationCode and
''' ReceiveAuthenticationCode through the shared AccessTokens dictionary, keyed by code.
''' ConfigureAuth is the only code here that assigns the shared OAuthOptions.
''' </summary>
Public Class Startup
    Private Shared m_OAuthOptions As OAuthAuthorizationServerOptions
    ''' <summary>
    ''' Holds each issued authorization code with its serialized ticket, compared ordinally so codes
    ''' are case-sensitive. It is shared by all requests, so it is a concurrent dictionary. It lives
    ''' only in this process's memory, so codes are lost on restart and are not seen by other
    ''' servers.
    ''' </summary>
    Private Shared ReadOnly AccessTokens As New Concurrent.ConcurrentDictionary(Of String, String)(StringComparer.Ordinal)

    ''' <summary>
    ''' Only ConfigureAuth assigns this, and only when the database token type is configured;
    ''' otherwise it stays Nothing.
    ''' </summary>
    Public Shared Property OAuthOptions As OAuthAuthorizationServerOptions
        Get
            Return m_OAuthOptions
        End Get
        Private Set(value As OAuthAuthorizationServerOptions)
            m_OAuthOptions = value
        End Set
    End Property

    ' Para obtener más información sobre cómo configurar la autenticación, consulte http://go.microsoft.com/fwlink/?LinkId=301864
    Public Shared Sub ConfigureAuth(app As IAppBuilder)
        ' Configurar el contexto de base de datos, el administrador de usuarios y el administrador de inicio de sesión para usar una instancia única por solicitud
        app.CreatePerOwinContext(Of ApplicationDbContext)(AddressOf ApplicationDbContext.Create)
        app.CreatePerOwinContext(Of ApplicationUserManager)(AddressOf ApplicationUserManager.Create)
        app.CreatePerOwinContext(Of ApplicationSignInManager)(AddressOf ApplicationSignInManager.Create)

        ' Permitir que la aplicación use una cookie para almacenar información del usuario que inicia sesión
        Dim CookieName As String = elvavelAccountCodes.CookieName
        ' Any failure while reading the suffix, such as a missing connection string or a failing
        ' query, keeps the base cookie name. For example, a query result of 42 gives CookieName,
        ' then CookieNameSeparator, then 42.
        Try
            Dim _strconn As System.Configuration.ConnectionStringSettings = System.Web.Configuration.WebConfigurationManager.ConnectionStrings(elvavelAccountCodes.ConnectionStringNameGlobalConfig)
            Using _cn = OBRIVIA.Utilities.SQL.DbProvider.CreateConnection(_strconn)
                Using _cm = OBRIVIA.Utilities.SQL.DbProvider.CreateCommand(elvavelAccountCodes.ESETCODE_ROW, _cn)
                    _cn.Open()
                    ' ExecuteScalar gives Nothing when no row comes back. A DBNull result turns
                    ' into an empty string through ToString, so the length check skips it as well.
                    Dim _esetcode As Object = _cm.ExecuteScalar
                    If Not _esetcode Is Nothing AndAlso _esetcode.ToString.Length > 0 Then CookieName = CookieName & elvavelAccountCodes.CookieNameSeparator & _esetcode.ToString
                End Using
            End Using
        Catch ex As Exception

        End Try

        Dim options As CookieAuthenticationOptions = New CookieAuthenticationOptions() With {.CookieName = CookieName}
        options.AuthenticationType = elvavelAccountCodes.AuthenticationType
        ' Every 30 minutes the cookie's security stamp is checked against the user's; if the stamp
        ' still matches, the identity is rebuilt through GenerateUserIdentityAsync.
        options.Provider = New CookieAuthenticationProvider() With {
            .OnValidateIdentity = SecurityStampValidator.OnValidateIdentity(Of ApplicationUserManager, ApplicationUser)(
                validateInterval:=TimeSpan.FromMinutes(30),
                regenerateIdentity:=Function(manager, user) user.GenerateUserIdentityAsync(manager))
        }
        ' External logins are converted into this same authentication type, so they end up in the
        ' cookie configured above.
        app.SetDefaultSignInAsAuthenticationType(elvavelAccountCodes.AuthenticationType)

        app.UseCookieAuthentication(options)
        app.UseExternalSignInCookie(elvavelAccountCodes.ExternalCookie)

        ' Only the setting value is lowercased, so RevelatorToken_Database must itself be
        ' lowercase to match. If the setting is absent, no OAuth endpoints are registered.
        If Config.AppSettings.Contains(elvavelAccountCodes.s_RevelatorTokenType) AndAlso Config.AppSettings(elvavelAccountCodes.s_RevelatorTokenType).Value.ToString.ToLower = elvavelAccountCodes.RevelatorToken_Database Then

            ' The expiry setting is read as minutes, so "90" gives 1.5 hours. AllowInsecureHttp is
            ' on only when its setting is present and equals "true" in any letter case.
            OAuthOptions = New OAuthAuthorizationServerOptions() With {
                .AuthorizeEndpointPath = New PathString(elvavelAccountCodes.AuthorizeEndpointPath),
                .TokenEndpointPath = New PathString(elvavelAccountCodes.TokenEndpointPath),
                .AccessTokenExpireTimeSpan = TimeSpan.FromMinutes(CDbl(Config.AppSettings(elvavelAccountCodes.s_AccessTokenExpireTimeSpan).Value)),
                .ApplicationCanDisplayErrors = True,
                .AllowInsecureHttp = Config.AppSettings.Contains(elvavelAccountCodes.s_AllowInsecureHttp) AndAlso Config.AppSettings(elvavelAccountCodes.s_AllowInsecureHttp).Value.ToString.ToLower = "true",
                .Provider = New ApplicationOAuthProvider(),
                .AuthorizationCodeProvider = New AuthenticationTokenProvider() With {
                    .OnCreate = AddressOf CreateAuthenticationCode,
                    .OnReceive = AddressOf ReceiveAuthenticationCode
                },
                .RefreshTokenProvider = New BasicRefreshTokenProvider(),
                .AccessTokenProvider = New AccessTokenProvider()
            }

            app.UseOAuthAuthorizationServer(OAuthOptions)
            app.UseOAuthBearerTokens(OAuthOptions)
            app.UseOAuthBearerAuthentication(New OAuthBearerAuthenticationOptions() With {
                .Provider = New QueryStringOAuthBearerProvider()
            })

        End If
    End Sub

    Private Shared Sub CreateAuthenticationCode(context As AuthenticationTokenCreateContext)
        ' The code is a fresh GUID formatted with Guid_toString, and the ticket being authorized
        ' is serialized and stored under it.
        context.SetToken(Guid.NewGuid().ToString(elvavelAccountCodes.Guid_toString))
        AccessTokens(context.Token) = context.SerializeTicket()
    End Sub

    Private Shared Sub ReceiveAuthenticationCode(context As AuthenticationTokenReceiveContext)
        Dim accessToken As String = Nothing

        ' TryRemove makes each code usable once: a repeated or unknown code finds no entry, so no
        ' ticket is deserialized.
        If AccessTokens.TryRemove(context.Token, accessToken) Then
            context.DeserializeTicket(accessToken)
        End If

    End Sub

End Class
