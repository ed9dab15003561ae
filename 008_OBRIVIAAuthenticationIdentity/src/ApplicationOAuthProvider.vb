Imports Microsoft.Owin.Security.OAuth
Imports System.Security.Claims
Imports System.Security.Principal
Imports Microsoft.Owin.Security
Imports Microsoft.Owin.Security.Infrastructure
Imports Microsoft.AspNet.Identity.EntityFramework
Imports OBRIVIA.Utilities.General
Imports System.Configuration
Imports OBRIVIA.Utilities.SQL
Imports System.Web.Configuration

''' <summary>
''' OWIN OAuth server provider that answers CORS preflight calls to the token endpoint, validates
''' redirect URIs and clients, issues identities for password and client-credential grants, and
''' creates authorization codes. A user must pass both the Identity store check in AuthRepository
''' and a direct database query through the IsValidUser overloads.
''' </summary>
Public Class ApplicationOAuthProvider
    Inherits OAuthAuthorizationServerProvider

    Public Overrides Function MatchEndpoint(context As OAuthMatchEndpointContext) As Task

        ' A preflight OPTIONS call to the token endpoint is answered here with the CORS headers
        ' and status 200. RequestCompleted stops the pipeline, so the base provider never treats
        ' the preflight as a token request.
        If context.OwinContext.Request.Method = "OPTIONS" AndAlso context.IsTokenEndpoint Then
            context.OwinContext.Response.Headers.Add(CRS_Headers_ctrl, {CRS_Token_ctrl})
            context.OwinContext.Response.Headers.Add(access_control_headers_ctrl, {Access_Control_Allow_Origin_ctrl, Access_Control_Allow_Methods_ctrl, Access_Control_Expose_Headers_ctrl, Access_Control_Allow_Credential_ctrl})
            context.OwinContext.Response.Headers.Add(Access_Control_Allow_Origin_ctrl, New String() {Config.AppSettings(cms_site_ctrl).Value.ToString})
            context.OwinContext.Response.StatusCode = 200
            context.RequestCompleted()
            Return Task.FromResult(Of Object)(Nothing)
        End If

        ' Any other request uses the default endpoint matching.
        Return MyBase.MatchEndpoint(context)
    End Function

    Public Overrides Function ValidateClientRedirectUri(context As OAuthValidateClientRedirectUriContext) As Task
        ' The allow-origin header is added before the check, so a rejected response carries it
        ' too.
        context.OwinContext.Response.Headers.Add(Access_Control_Allow_Origin_ctrl, {Config.AppSettings(cms_site_ctrl).Value.ToString})
        ' The configured site has its trailing slash trimmed and then one slash added back. For a
        ' setting "S/", the prefix is "S/", so "S/cb" is validated but "Sx/cb" is not. A null
        ' redirect URI leaves the context unvalidated, and the middleware then rejects the
        ' request.
        If context.RedirectUri IsNot Nothing AndAlso context.RedirectUri.StartsWith(Config.AppSettings(cms_site_ctrl).Value.ToString.TrimEnd("/"c) & "/", StringComparison.OrdinalIgnoreCase) Then context.Validated()
        Return Task.FromResult(0)
    End Function

    Public Overrides Function ValidateClientAuthentication(context As OAuthValidateClientAuthenticationContext) As Task
        context.OwinContext.Response.Headers.Add(Access_Control_Allow_Origin_ctrl, {Config.AppSettings(cms_site_ctrl).Value.ToString})

        Dim userName As String = Nothing
        Dim password As String = Nothing

        ' Credentials are checked only when a "silent" parameter is present; without it the client
        ' is validated directly.
        If context.Parameters("silent") IsNot Nothing Then
            ' The Basic header is tried first and form fields second; either one fills userName
            ' and password through ByRef.
            If context.TryGetBasicCredentials(userName, password) OrElse context.TryGetFormCredentials(userName, password) Then
                ' The two-argument overload compares the password against the value stored in the
                ' database.
                If IsValidUser(userName, password) Then
                    context.Validated()
                Else
                    context.SetError(invalid_grant_ctrl)
                End If
            Else
                context.SetError(invalid_grant_ctrl)
            End If
        Else
            context.Validated()
        End If

        Return Task.FromResult(Of Object)(Nothing)
    End Function

    Public Overrides Async Function GrantResourceOwnerCredentials(Context As OAuthGrantResourceOwnerCredentialsContext) As Task
        Dim userName As String = ctrl__String_empty
        Dim pass As String = ctrl__String_empty
        Dim credentials As String
        Dim data() As Byte

        Using _repo As AuthRepository = New AuthRepository()

            ' Credentials come from the grant's username and password fields when both are set.
            ' Otherwise they come from the custom header: its first six characters are dropped,
            ' the rest is Base64-decoded as UTF-8, and the result is split at the first
            ' ctrl__String_semi_colon. The part before it is the user name and the rest is the
            ' password, so a password may itself contain the separator.
            If Not Util.IsBlank(Context.UserName) AndAlso Not Util.IsBlank(Context.Password) Then
                userName = Context.UserName
                pass = Context.Password
            ElseIf Not Util.IsBlank(Context.Request.Headers(send_secure_authorization_headers_ctrl)) AndAlso Context.Request.Headers(send_secure_authorization_headers_ctrl).StartsWith(pre_send_secure_authorization_headers_ctrl) Then
                credentials = Context.Request.Headers(send_secure_authorization_headers_ctrl).Substring(6)
                data = Convert.FromBase64String(credentials)
                credentials = Text.ASCIIEncoding.UTF8.GetString(data)
                userName = credentials.Substring(0, credentials.IndexOf(ctrl__String_semi_colon))
                pass = credentials.Substring(credentials.IndexOf(ctrl__String_semi_colon) + 1)
            Else
                Context.SetError(invalid_grant_ctrl, ctrl__grand_credentials_err)
                Return
            End If

            ' UserManager.FindAsync checks the user and password in the Identity store. The
            ' one-argument IsValidUser must also find the name in the database, and either failure
            ' returns the same error.
            Dim user As IdentityUser = Await _repo.FindUser(userName, pass)
            'Validating user and Database access
            If user Is Nothing OrElse Not Me.IsValidUser(userName) Then
                Context.SetError(invalid_grant_ctrl, ctrl__invaliduser_err)
                Return
            End If
        End Using

        ' The identity holds only the name claim, under the options' authentication type. It is
        ' built after the repository is disposed, because it needs nothing but userName.
        Dim identity As ClaimsIdentity = New ClaimsIdentity(Context.Options.AuthenticationType)
        identity.AddClaim(New Claim(Name_ctrl, userName))
        Context.Validated(identity)
    End Function

    Public Overrides Function GrantClientCredentials(ByVal context As OAuthGrantClientCredentialsContext) As Task
        ' The identity is named after the client id and gets one ctrl__AppValue claim per
        ' requested scope. For example, scopes "a" and "b" give two claims.
        Dim oAuthIdentity = New GenericIdentity(context.ClientId, OAuthDefaults.AuthenticationType)
        Dim claims = context.Scope.[Select](Function(x) New Claim(ctrl__AppValue, x))
        Dim claimsIdentity = New ClaimsIdentity(oAuthIdentity, claims)
        context.Validated(claimsIdentity)
        Return Task.FromResult(Of Integer)(0)
    End Function

    ''' <summary>
    ''' Returns properties holding a single Name_ctrl entry for the given user name.
    ''' </summary>
    Public Shared Function CreateProperties(userName As String) As AuthenticationProperties
        Dim data As IDictionary(Of String, String) = New Dictionary(Of String, String) From {
            {Name_ctrl, userName}
        }
        Return New AuthenticationProperties(data)
    End Function

    Public Overrides Async Function AuthorizeEndpoint(ByVal context As OAuthAuthorizeEndpointContext) As Task
        Dim uriRet As String
        ' An authenticated caller gets a code. Anyone else is sent to ApiConst.AccessUri with the
        ' escaped current URL appended, so they can return here after signing in.
        If context.Request.User IsNot Nothing AndAlso context.Request.User.Identity.IsAuthenticated Then

            uriRet = context.Request.Query(ApiConst.RedirectUriName)
            Dim clientId As String = context.Request.Query(ApiConst.clientId)
            Dim identity As ClaimsIdentity = CType(context.Request.User.Identity, ClaimsIdentity)

            Dim props As New AuthenticationProperties(New Dictionary(Of String, String) From
            {
                {ApiConst.clientId, clientId},
                {ApiConst.RedirectUriName, uriRet}
            })

            props.IssuedUtc = DateTimeOffset.UtcNow
            ' The code's lifetime runs from now for the options' AuthorizationCodeExpireTimeSpan.
            props.ExpiresUtc = DateTimeOffset.UtcNow.Add(context.Options.AuthorizationCodeExpireTimeSpan)

            Dim authenticationTicket = New AuthenticationTicket(identity, props)
            Dim authorizationCode = New AuthenticationTokenCreateContext(context.OwinContext,
                                                                         context.Options.AuthorizationCodeFormat,
                                                                         authenticationTicket)

            ' CreateAsync sets authorizationCode.Token through the configured provider, and the
            ' redirect below reads it only after the await.
            Await context.Options.AuthorizationCodeProvider.CreateAsync(authorizationCode)

            ' The target URL joins the redirect URI, ApiConst.AccessToken, the escaped code,
            ' ApiConst.andSign and the state query value as received.
            context.Response.Redirect(uriRet & ApiConst.AccessToken & Uri.EscapeDataString(authorizationCode.Token) & ApiConst.andSign & context.Request.Query(ApiConst.state))
        Else
            context.Response.Redirect(ApiConst.AccessUri & Uri.EscapeDataString(context.Request.Uri.ToString()))
        End If
        ' Marks the request as handled in both branches, so the middleware does not go on
        ' processing it.
        context.RequestCompleted()
    End Function

    ''' <summary>
    ''' Converts the scalar result of the user-name query to Boolean. Any exception, such as a
    ''' missing connection string, a failed connection or a result that cannot be converted, returns
    ''' False.
    ''' </summary>
    Private Function IsValidUser(uname As String) As Boolean
        Dim _valid As Boolean = False
        Try
            Dim conn_string As ConnectionStringSettings = WebConfigurationManager.ConnectionStrings(CS_CONN_NAME)

            Using conn = DbProvider.CreateConnection(conn_string)      ' Create oSqlConnection 
                ' Single quotes in the name are doubled before it is formatted into the command
                ' text.
                Using cmd = DbProvider.CreateCommand(String.Format(user_name_obrivia_users_ctrl, Replace(uname, "'", "''")), conn) ' Creates a SqlCommand of type text 

                    conn.Open()        ' Open the connection 
                    _valid = CBool(cmd.ExecuteScalar())
                End Using
            End Using
        Catch ex As Exception
            _valid = False
        End Try

        Return _valid
    End Function

    ''' <summary>
    ''' Returns True only when the scalar read for the user matches pass as a string; any exception
    ''' returns False.
    ''' </summary>
    Private Function IsValidUser(uname As String, pass As String) As Boolean
        Dim _valid As Boolean = False
        Try
            Dim conn_string As ConnectionStringSettings = WebConfigurationManager.ConnectionStrings(CS_CONN_NAME)

            Using conn = DbProvider.CreateConnection(conn_string)      ' Create oSqlConnection 
                Using cmd = DbProvider.CreateCommand(String.Format(password_where_user_name_obrivia_users_ctrl, Replace(uname, "'", "''")), conn) ' Creates a SqlCommand of type text 
                    conn.Open()        ' Open the connection 
                    If CStr(cmd.ExecuteScalar()) = pass Then
                        _valid = True
                    End If
                End Using
            End Using
        Catch ex As Exception
            _valid = False
        End Try

        Return _valid
    End Function

End Class
