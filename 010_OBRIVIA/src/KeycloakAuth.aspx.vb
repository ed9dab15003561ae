Imports OBRIVIA.Authentication.Identity
Imports Microsoft.AspNet.Identity.Owin
Imports RestSharp
Imports System.Web

''' <summary>
''' Page that runs an OpenID authorization-code flow. Depending on the CachedText2 query value, it
''' either signs a local user in from the provider's answer or stores a provider token for the user
''' already signed in.
''' </summary>
Public Class AzureAuth
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' The flow runs when the CachedText0 app setting exists and its lower-cased value equals
    ''' CachedText1, or when the CachedText2 query value is non-blank; otherwise it throws. Any
    ''' exception from the whole flow, including token, user-info or provisioning failures, is shown
    ''' as text in lblText rather than as an error page.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            If (Config.AppSettings.Contains(Global.Resources.StringTable.CachedText0()) AndAlso Config.AppSettings(Global.Resources.StringTable.CachedText0()).Value.ToString.ToLower = Global.Resources.StringTable.CachedText1()) OrElse Not OBRIVIA.Utilities.General.Util.IsBlank(Request.QueryString(Global.Resources.StringTable.CachedText2())) Then
                ' The code is read with CachedText3, the same name GetTokenFromCode posts it
                ' under. When that query value is absent, OpenIdAuth receives Nothing and
                ' redirects to the provider instead of exchanging a code.
                OpenIdAuth(Request.QueryString(Global.Resources.StringTable.CachedText3()))
            Else
                Throw New ArgumentException(Global.Resources.StringTable.CachedText4())
            End If
        Catch ex As Exception
            lblText.Text = ex.Message
        End Try
    End Sub

    ''' <summary>
    ''' Only redirects to a fixed target; the flow itself starts from Page_Load.
    ''' </summary>
    Protected Sub LogIn(sender As Object, e As EventArgs) Handles MainButton.Click
        Response.Redirect(Global.Resources.StringTable.CachedText5())

    End Sub

    ''' <summary>
    ''' Builds the logout URL and hands it back through Ret.JSCode as script for the caller to run.
    ''' The settings are read directly from Config, so nothing restored from a session affects it,
    ''' and it reports success without contacting the provider.
    ''' </summary>
    Public Shared Function LogOut(ByVal Entity As Objects.EntityObject, ByRef Ret As Processing.ProcessManager.ProcessHelper) As Boolean
        Dim AzureResource As String = Config.AppSettings.Item(Global.Resources.StringTable.CachedText6()).Value
        Dim KeycloakClient As String = Config.AppSettings.Item(Global.Resources.StringTable.CachedText7()).Value
        Dim KeycloakTenantId As String = Config.AppSettings.Item(Global.Resources.StringTable.CachedText8()).Value
        Dim KeycloakLogoutUrl As String = Config.AppSettings.Item(Global.Resources.StringTable.CachedText9()).Value

        ' These are the placeholders that OpenIdAuth also fills in, so the login, token and logout
        ' templates share one substitution syntax.
        KeycloakLogoutUrl = KeycloakLogoutUrl.Replace(Global.Resources.StringTable.CachedText10(), KeycloakTenantId).Replace(Global.Resources.StringTable.CachedText11(), KeycloakClient).Replace(Global.Resources.StringTable.CachedText12(), AzureResource)

        Ret.JSCode = String.Format(Global.Resources.StringTable.CachedText13(), KeycloakLogoutUrl)
        Ret.Success = True
        Return True
    End Function

    ''' <summary>
    ''' Accepts a server certificate only when SslPolicyErrors is None, so any chain, name or
    ''' availability error rejects the connection.
    ''' </summary>
    Public Shared Function ValidateServerCertificate(ByVal sender As Object, ByVal certificate As System.Security.Cryptography.X509Certificates.X509Certificate, ByVal chain As System.Security.Cryptography.X509Certificates.X509Chain, ByVal sslPolicyErrors As System.Net.Security.SslPolicyErrors) As Boolean
        Return sslPolicyErrors = System.Net.Security.SslPolicyErrors.None
    End Function

    ''' <summary>
    ''' Posts a form with a grant type, the code, the redirect URL and the client credentials, then
    ''' returns the parsed JSON body. OpenIdAuth passes the same substituted KeycloakRedirectUri
    ''' here that it puts into the login URL.
    ''' </summary>
    Public Function GetTokenFromCode(tokenEndpoint As String,
                code As String, redirecturl As String, clientid As String, clientesecret As String) As Dictionary(Of String, Object)

        Dim cli As RestClient = New RestClient(tokenEndpoint)
        cli.Timeout = -1
        Dim req As RestRequest = New RestRequest(Method.POST)

        req.AddParameter(Global.Resources.StringTable.CachedText14(), Global.Resources.StringTable.CachedText15())
        req.AddParameter(Global.Resources.StringTable.CachedText3(), code)
        req.AddParameter(Global.Resources.StringTable.CachedText16(), redirecturl)
        req.AddParameter(Global.Resources.StringTable.CachedText17(), clientid)
        req.AddParameter(Global.Resources.StringTable.CachedText18(), clientesecret)
        Dim resp As IRestResponse = cli.Execute(req)
        ' Transport failures surface as ErrorException. A response whose JSON holds the
        ' CachedText19 key is turned into an exception below, with that entry's text as the
        ' message.
        If Not resp.ErrorException Is Nothing Then
            Throw resp.ErrorException
        End If
        Dim answer As Dictionary(Of String, Object) = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(resp.Content)

        If answer.ContainsKey(Global.Resources.StringTable.CachedText19()) Then
            Throw New Exception(answer(Global.Resources.StringTable.CachedText19()).ToString)
        End If
        Return answer
    End Function

    ''' <summary>
    ''' Resolves a value in this order: authParams, then a non-blank query value, then a non-blank
    ''' app setting. The first two sources found are added to authParams, so a later call with the
    ''' same collection returns the cached value. A lower-cased key equal to CachedText20 falls back
    ''' to CachedText21, which is not cached; any other key throws.
    ''' </summary>
    Public Function getValue(ByVal key As String, ByRef authParams As OBRIVIA.Utilities.General.BaseCollection) As String
        If authParams.ContainsKey(key) Then
            Return authParams(key).ToString()
        Else
            If Not OBRIVIA.Utilities.General.Util.IsBlank(Request.QueryString(key)) Then
                authParams.Add(key, Request.QueryString(key))
                Return Request.QueryString(key)
            Else
                If Config.AppSettings.ContainsKey(key) AndAlso Not OBRIVIA.Utilities.General.Util.IsBlank(Config.AppSettings(key)) Then
                    authParams.Add(key, Config.AppSettings(key).Value)
                    Return Config.AppSettings(key).Value
                Else
                    If key.ToString.ToLower = Global.Resources.StringTable.CachedText20() Then
                        Return Global.Resources.StringTable.CachedText21()
                    Else
                        Throw New ArgumentException(Global.Resources.StringTable.CachedText22() + key)
                    End If
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Reads app settings only and ignores the query string. It assigns through the indexer, so an
    ''' entry restored from the session is overwritten by the current configuration rather than
    ''' causing a duplicate Add.
    ''' </summary>
    Private Function getConfiguredValue(ByVal key As String, ByRef authParams As OBRIVIA.Utilities.General.BaseCollection) As String
        If Config.AppSettings.ContainsKey(key) AndAlso Not OBRIVIA.Utilities.General.Util.IsBlank(Config.AppSettings(key)) Then
            authParams(key) = Config.AppSettings(key).Value
            Return Config.AppSettings(key).Value
        End If
        Throw New ArgumentException(Global.Resources.StringTable.CachedText22() + key)
    End Function

    ''' <summary>
    ''' Stores a token through the CachedText35 stored procedure, keyed by user id and token type.
    ''' The CachedText27 entry is required, because a missing key throws KeyNotFoundException. Two
    ''' optional entries are copied only when present. A false result from ExecuteStored becomes an
    ''' InvalidOperationException with a translated message.
    ''' </summary>
    Public Sub SaveToken(tokentype As String, userid As String, token As Dictionary(Of String, Object))
        Dim dm As Data.DataManager = New Data.DataManager(Global.Resources.StringTable.CachedText23(), False, Nothing)
        Dim translator As New Localization.Translator
        Dim parameters As New OBRIVIA.Utilities.General.BaseCollection
        parameters.Add(Global.Resources.StringTable.CachedText24(), userid)
        parameters.Add(Global.Resources.StringTable.CachedText25(), tokentype)
        parameters.Add(Global.Resources.StringTable.CachedText26(), token(Global.Resources.StringTable.CachedText27()).ToString)
        If token.ContainsKey(Global.Resources.StringTable.CachedText28()) Then
            parameters.Add(Global.Resources.StringTable.CachedText29(), token(Global.Resources.StringTable.CachedText28()).ToString)
        End If
        If token.ContainsKey(Global.Resources.StringTable.CachedText30()) Then
            parameters.Add(Global.Resources.StringTable.CachedText31(), token(Global.Resources.StringTable.CachedText30()).ToString)
        End If
        If token.ContainsKey(Global.Resources.StringTable.CachedText32()) Then
            ' Converts a lifetime in seconds into an absolute time: a value of 300 read at
            ' 10:00:00 is stored as 10:05:00.
            parameters.Add(Global.Resources.StringTable.CachedText33(), DateAdd(DateInterval.Second, CType(token(Global.Resources.StringTable.CachedText32()), Double), Date.Now))
        End If
        parameters.Add(Global.Resources.StringTable.CachedText34(), DBNull.Value)
        If Not dm.ExecuteStored(Global.Resources.StringTable.CachedText35(), parameters) Then

            Throw New InvalidOperationException(translator.Translate(Global.Resources.StringTable.CachedText36(), Localization.eTranslation_Areas.tArea_Depending))
        End If
    End Sub

    ''' <summary>
    ''' Sends the access token as a header value made of CachedText38 followed by the token, then
    ''' applies the same error handling as GetTokenFromCode.
    ''' </summary>
    Public Function GetUserInfo(userEndpoint As String, bearer As String) As Dictionary(Of String, Object)
        Dim cli As RestClient = New RestClient(userEndpoint)
        cli.Timeout = -1
        Dim req As RestRequest = New RestRequest(Method.GET)

        req.AddHeader(Global.Resources.StringTable.CachedText37(), Global.Resources.StringTable.CachedText38() + bearer)
        Dim resp As IRestResponse = cli.Execute(req)
        If Not resp.ErrorException Is Nothing Then
            Throw resp.ErrorException
        End If
        Dim answer As Dictionary(Of String, Object) = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(resp.Content)

        If answer.ContainsKey(Global.Resources.StringTable.CachedText19()) Then
            Throw New Exception(answer(Global.Resources.StringTable.CachedText19()).ToString)
        End If
        Return answer
    End Function

    ''' <summary>
    ''' With a blank CachedText2 value it signs in: without a code it redirects to the provider;
    ''' with a code it exchanges it, reads user info, and finds or provisions the local user. With a
    ''' non-blank value it links a token: the first leg parks authParams in the session and
    ''' redirects, and the callback with a code saves the token for the current user.
    ''' </summary>
    Public Sub OpenIdAuth(code As String)

        Dim authParams As New OBRIVIA.Utilities.General.BaseCollection
        ' Restores the authParams parked by the first leg of the linking flow, so values that
        ' getValue took from the query on that leg are still known on the callback. The ConfToken
        ' check runs first; without it the collection stays empty.
        If Not OBRIVIA.Utilities.General.Util.IsBlank(Request.QueryString(Global.Resources.StringTable.CachedText2())) AndAlso Web.GlobalVars.ConfToken IsNot Nothing AndAlso Web.MySession.UserSession(Web.GlobalVars.ConfToken.UserSecurity.UserName).ContainsKey(Request.QueryString(Global.Resources.StringTable.CachedText2())) Then
            authParams = CType(Web.MySession.UserSession(Web.GlobalVars.ConfToken.UserSecurity.UserName)(Request.QueryString(Global.Resources.StringTable.CachedText2())), OBRIVIA.Utilities.General.BaseCollection)
        End If
        ' getConfiguredValue overwrites restored entries with current settings, while getValue
        ' keeps restored values for the account type and tenant.
        Dim AzureResource As String = getConfiguredValue(Global.Resources.StringTable.CachedText6(), authParams)
        Dim KeycloakRedirectUri As String = getConfiguredValue(Global.Resources.StringTable.CachedText39(), authParams)
        Dim accounttype As String = getValue(Global.Resources.StringTable.CachedText25(), authParams)
        ' The redirect URI is completed before it is placed into the login URL and the token
        ' request, so both carry the same value.
        KeycloakRedirectUri = KeycloakRedirectUri.Replace(Global.Resources.StringTable.CachedText12(), AzureResource)


        Dim KeycloakSecret As String = Config.AppSettings(Global.Resources.StringTable.CachedText40()).Value
        Dim KeycloakClient As String = Config.AppSettings(Global.Resources.StringTable.CachedText7()).Value
        ' The tenant id is URL-escaped because it is inserted into URLs and may come from the
        ' query string or the session.
        Dim KeycloakTenantId As String = System.Uri.EscapeDataString(getValue(Global.Resources.StringTable.CachedText8(), authParams))
        Dim KeycloakLoginUrl As String = getConfiguredValue(Global.Resources.StringTable.CachedText41(), authParams)
        KeycloakLoginUrl = KeycloakLoginUrl.Replace(Global.Resources.StringTable.CachedText10(), KeycloakTenantId).Replace(Global.Resources.StringTable.CachedText11(), KeycloakClient).Replace(Global.Resources.StringTable.CachedText42(), KeycloakRedirectUri)
        Dim KeycloakGetTokenEndPoint As String = getConfiguredValue(Global.Resources.StringTable.CachedText43(), authParams)
        KeycloakGetTokenEndPoint = KeycloakGetTokenEndPoint.Replace(Global.Resources.StringTable.CachedText10(), KeycloakTenantId)
        Dim KeycloakLogoutUrl As String = getConfiguredValue(Global.Resources.StringTable.CachedText9(), authParams).Replace(Global.Resources.StringTable.CachedText10(), KeycloakTenantId).Replace(Global.Resources.StringTable.CachedText11(), KeycloakClient).Replace(Global.Resources.StringTable.CachedText12(), AzureResource)
        Dim KeycloakGetUserInfoEndPoint As String = Config.AppSettings(Global.Resources.StringTable.CachedText44()).Value.Replace(Global.Resources.StringTable.CachedText10(), KeycloakTenantId)
        If OBRIVIA.Utilities.General.Util.IsBlank(Request.QueryString(Global.Resources.StringTable.CachedText2())) Then
            If code IsNot Nothing Then

                Dim manager = Context.GetOwinContext().GetUserManager(Of ApplicationUserManager)()
                Dim token As Dictionary(Of String, Object) = GetTokenFromCode(KeycloakGetTokenEndPoint,
                    code, KeycloakRedirectUri, KeycloakClient, KeycloakSecret)
                Dim bearer As String = token(Global.Resources.StringTable.CachedText27()).ToString
                Dim userinfo As Dictionary(Of String, Object) = GetUserInfo(KeycloakGetUserInfoEndPoint, bearer)
                ' The local user is matched on the CachedText45 user-info field as an email or
                ' user name; a missing field throws KeyNotFoundException.
                Dim user As ApplicationUser = manager.FindByEmailOrUserName(userinfo(Global.Resources.StringTable.CachedText45()).ToString)

                If user IsNot Nothing Then
                    LogUser(user, token)
                Else
                    ' Provisioning happens only when this setting, lower-cased, equals
                    ' CachedText1, the same test used in Page_Load. The process runs under a
                    ' ConfToken created for CachedText47.
                    If Config.AppSettings(Global.Resources.StringTable.CachedText46()).Value.ToString.ToLower = Global.Resources.StringTable.CachedText1() Then
                        Dim tk As Configuration.Tokens.ConfToken = Web.GlobalVars.CreateConfToken(Global.Resources.StringTable.CachedText47())
                        Dim pm As Processing.ProcessManager = New Processing.ProcessManager(Config.AppSettings((Global.Resources.StringTable.CachedText48())).Value, tk)
                        ' The bound 0 declares an array of exactly one element, which holds the
                        ' whole userinfo dictionary.
                        Dim KeyValues() As Utilities.General.KeyValuePairs = New Utilities.General.KeyValuePairs(0) {}

                        KeyValues(0) = New Utilities.General.KeyValuePairs(Global.Resources.StringTable.CachedText49(), userinfo)

                        Dim eo As Objects.EntityObject = New Objects.EntityObject(Global.Resources.StringTable.CachedText50(), tk)
                        Dim ret As Processing.ProcessManager.ProcessHelper = pm.run(eo, KeyValues, True)
                        If ret.Success Then
                            ' Success is confirmed by looking the user up again; if the process
                            ' reports success but no user is found, that raises an exception.
                            user = manager.FindByEmailOrUserName(userinfo(Global.Resources.StringTable.CachedText45()).ToString)
                            If user IsNot Nothing Then
                                LogUser(user, token)
                            Else
                                Throw New InvalidOperationException(Global.Resources.StringTable.CachedText51())
                            End If

                        Else
                            ' The process's own exception propagates to Page_Load, which displays
                            ' its message.
                            Throw ret.LastException
                        End If
                    Else
                        Throw New InvalidOperationException(Global.Resources.StringTable.CachedText52())
                    End If
                End If
            Else
                ' First visit with no code. The Uri constructor throws if the substituted template
                ' is not an absolute URI.
                Dim uri As System.Uri = New System.Uri(KeycloakLoginUrl)
                Response.Redirect(uri.AbsoluteUri)
            End If
        Else
            If code Is Nothing Then
                Dim key As String = Request.QueryString(Global.Resources.StringTable.CachedText2())
                ' This branch needs a signed-in user, because Web.GlobalVars.ConfToken is used
                ' without a check. The parked entry is keyed by the CachedText2 value.
                CType(Web.MySession.UserSession(Web.GlobalVars.ConfToken.UserSecurity.UserName), Dictionary(Of String, Object))(key) = authParams
                ' The key is appended after CachedText53, so the callback again has a non-blank
                ' CachedText2 value and, now with a code, reaches the Else branch below.
                Dim uri As System.Uri = New System.Uri(KeycloakLoginUrl & Global.Resources.StringTable.CachedText53() & key)
                Response.Redirect(uri.AbsoluteUri)
            Else
                ' The session entry is removed before the exchange, so a failed exchange cannot
                ' reuse it and linking must restart from the first leg.
                CType(Web.MySession.UserSession(Web.GlobalVars.ConfToken.UserSecurity.UserName), Dictionary(Of String, Object)).Remove(Request.QueryString(Global.Resources.StringTable.CachedText2()))
                Dim manager = Context.GetOwinContext().GetUserManager(Of ApplicationUserManager)()
                Dim token As Dictionary(Of String, Object) = GetTokenFromCode(KeycloakGetTokenEndPoint,
                    code, KeycloakRedirectUri, KeycloakClient, KeycloakSecret)
                ' The token is stored under the account type resolved through getValue, possibly
                ' from the restored session values. The user id comes from the signed-in user, not
                ' from the provider.
                SaveToken(accounttype, Web.GlobalVars.ConfToken.UserSecurity.UserId, token)
                Page.ClientScript.RegisterStartupScript(Me.GetType, Global.Resources.StringTable.CachedText54(), Global.Resources.StringTable.CachedText55(), True)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Signs the user in by user name through DirectSignIn and logs the attempt whatever the
    ''' result. On success it stores the token under CachedText21, the same type getValue falls back
    ''' to, and then redirects to the return URL taken from the CachedText57 query value. On failure
    ''' the exception carries loginMessage, which starts as CachedText56 and is passed to
    ''' DirectSignIn.
    ''' </summary>
    Public Sub LogUser(user As ApplicationUser, token As Dictionary(Of String, Object))
        Dim login As New Authentication.LoginService
        Dim loginMessage As String = Global.Resources.StringTable.CachedText56()
        Dim res As SignInStatus = login.DirectSignIn(user.UserName, True, False, loginMessage)
        login1.Log_User(res, user.UserName)
        If res = SignInStatus.Success Then
            SaveToken(Global.Resources.StringTable.CachedText21(), user.Id, token)
            Authentication.Identity.IdentityHelper.RedirectToReturnUrl(Request.QueryString(Global.Resources.StringTable.CachedText57()), Response, False, Context)
        Else
            Throw New InvalidOperationException(loginMessage)
        End If
    End Sub
End Class
