' Drives the sign-in page. On every load it applies database translations for a configured
' culture, shows or hides the Azure AD button and the register link from app settings. On a first,
' non-postback request it then does one of three things: signs out an already logged-in user,
' completes a sign-in from the current claims or Windows identity, or redirects to the Azure
' sign-in URL. The main button screens the typed credentials against two blacklists before calling
' PasswordSignIn. Every sign-in outcome from PerformLogin and LogIn goes through Log_User, which
' records it via a stored procedure, and success ends in a redirect to the query-string return
' URL.
Imports System.Data.Common
Imports OBRIVIA.Authentication
Imports OBRIVIA.Authentication.Identity
Imports OBRIVIA.Caching
Imports OBRIVIA.Data
Imports OBRIVIA.Environment
Imports OBRIVIA.Utilities
Imports OBRIVIA.Utilities.General
Imports OBRIVIA.Web
Imports OBRIVIA.Web.UI
Imports Resources

Partial Class login1
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Runs on postbacks too, so translation, button visibility and link setup are rebuilt on every
    ''' request; only the sign-in branching further down is limited to the first request.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        'Translate all the data within the form
        If Not Util.IsBlank(Config.AppSettings(StringTable.CachedText58()).Value) Then
            TranslateLogin(Config.AppSettings(StringTable.CachedText58()).Value)
        End If
        ' The Azure button text is replaced only when the setting exists and is non-blank.
        If Config.AppSettings.Contains(StringTable.CachedText137()) AndAlso Not Util.IsBlank(Config.AppSettings(StringTable.CachedText137()).Value.ToString) Then
            azureAADLogin.Text = Config.AppSettings(StringTable.CachedText137()).Value.ToString
        End If
        ' The Azure button is visible only when the setting exists and its lower-cased value
        ' equals CachedText1; a missing setting hides it.
        If Config.AppSettings.Contains(StringTable.CachedText0()) AndAlso Config.AppSettings(StringTable.CachedText0()).Value.ToString.ToLower = StringTable.CachedText1() Then
            azureAADLogin.Visible = True
        Else
            azureAADLogin.Visible = False
        End If

        ' When this setting is missing, only the register link is hidden; the forgot-password link
        ' then keeps the URL from its markup.
        If Config.AppSettings.Contains(StringTable.CachedText138()) Then
            RegisterHyperLink.NavigateUrl = Config.AppSettings(StringTable.CachedText139()).Value

            ' CBool converts the setting text, so a value that is not a valid Boolean or number
            ' makes this line throw.
            RegisterHyperLink.Visible = CBool(Config.AppSettings(StringTable.CachedText138()).Value)

            ForgotPasswordHyperLink.NavigateUrl = StringTable.CachedText61()
        Else
            RegisterHyperLink.Visible = False
        End If

        ' The return URL is encoded so it can be appended to the register link as a single query
        ' value; when it is absent, UrlEncode returns Nothing and the link is left unchanged.
        Dim encodedReturnUrl As String = System.Web.HttpUtility.UrlEncode(Request.QueryString(StringTable.CachedText57()))
        If Not String.IsNullOrEmpty(encodedReturnUrl) Then
            RegisterHyperLink.NavigateUrl = RegisterHyperLink.NavigateUrl + StringTable.CachedText140() + encodedReturnUrl
        End If

        ' Only the initial request decides how to sign in; postbacks are handled by the button
        ' events.
        If Not Me.Page.IsPostBack Then 'No es un petición post
            ' For a logged-in user, a blank CachedText27 query value means a fresh visit. The
            ' session is ended, and the page then redirects to Azure when the URL does not contain
            ' CachedText141 and the redirect setting equals CachedText1.
            If GlobalVars.IsLoggedIn Then
                If Util.IsBlank(Request.QueryString(StringTable.CachedText27())) Then
                    'El usuario ya esta logeado. Hay que hacer logout.
                    Dim oLoginService As New LoginService
                    oLoginService.logOut()

                    If Not Request.Url.ToString().ToLower().Contains(StringTable.CachedText141()) AndAlso
                        Config.AppSettings.Contains(StringTable.CachedText142()) AndAlso
                        Not Util.IsBlank(Config.AppSettings(StringTable.CachedText142()).Value) AndAlso
                       Config.AppSettings(StringTable.CachedText142()).Value.ToLower = StringTable.CachedText1() Then
                        AzureRedirect()
                    End If
                Else 'Hay Query string
                    ' With the query value present, the first identity of the claims principal
                    ' supplies the user name for the access-token sign-in; it is skipped when that
                    ' name equals CachedText56.
                    If TypeOf Context.User Is System.Security.Claims.ClaimsPrincipal AndAlso
                        DirectCast(Context.User, System.Security.Claims.ClaimsPrincipal).Identities.Count > 0 AndAlso
                       DirectCast(Context.User, System.Security.Claims.ClaimsPrincipal).Identities(0).Name <> StringTable.CachedText56() Then
                        PerformLogin(DirectCast(Context.User, System.Security.Claims.ClaimsPrincipal).Identities(0).Name, LoginType.Estandar)
                    End If
                End If
            Else
                'Si ya hemos logado via LDAP, sólo hace falta hacer la petición de login contra obrivia
                If Utilities.General.Security.getWinowsIdentity(Context.User) IsNot Nothing AndAlso Config.AppSettings.Contains(StringTable.CachedText143()) AndAlso
                    Not Util.IsBlank(Config.AppSettings(StringTable.CachedText143()).Value) AndAlso
                    Config.AppSettings(StringTable.CachedText143()).Value.ToLower = StringTable.CachedText1() Then
                    ' The Windows identity name becomes the user name, and PerformLogin's LDAP
                    ' branch passes CachedText56 in place of a typed password.
                    Dim sName As String = Utilities.General.Security.getWinowsIdentity(Context.User).Name
                    PerformLogin(sName, LoginType.LDAP)
                Else
                    ' This is the same Azure auto-redirect rule as above; the URL check stops it
                    ' when the request URL already contains CachedText141.
                    If Not Request.Url.ToString().ToLower().Contains(StringTable.CachedText141()) AndAlso
                        Config.AppSettings.Contains(StringTable.CachedText142()) AndAlso
                        Not Util.IsBlank(Config.AppSettings(StringTable.CachedText142()).Value) AndAlso
                        Config.AppSettings(StringTable.CachedText142()).Value.ToLower = StringTable.CachedText1() Then
                        AzureRedirect()
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Signs in without a typed password. LDAP goes through PasswordSignIn, while Estandar goes
    ''' through AccessTokenSignIn with the CachedText27 query value; AzureAAD is rejected with an
    ''' exception. strMessage is handed to the service but never displayed by this method.
    ''' </summary>
    Private Sub PerformLogin(ByVal sUsername As String, ByVal oLoginType As LoginType)
        Dim strMessage As String = Nothing 'Se inicia vacio y se carga cuando falla
        Dim oLoginService As New LoginService
        Dim oStatus As Microsoft.AspNet.Identity.Owin.SignInStatus

        'Se verifica si se hace un login directo con LDAP o con user y password de obrivia
        Select Case oLoginType
            Case LoginType.LDAP
                oStatus = oLoginService.PasswordSignIn(sUsername, StringTable.CachedText56(), False, True, strMessage)
            Case LoginType.AzureAAD
                Throw New Exception(StringTable.CachedText144())
            Case LoginType.Estandar
                oStatus = oLoginService.AccessTokenSignIn(sUsername, Request.QueryString(StringTable.CachedText27()), True, False, strMessage, True)
        End Select

        ' Every outcome is logged, success or not, before any redirect is issued.
        Log_User(oStatus, sUsername)

        If oStatus = Microsoft.AspNet.Identity.Owin.SignInStatus.Success Then
            IdentityHelper.RedirectToReturnUrl(Request.QueryString(StringTable.CachedText57()), Response, False, Context)
        Else
            ' After a failed LDAP sign-in, the access-token sign-in is tried with the same user
            ' name. Its status is neither logged nor checked, so no redirect follows from here.
            If oLoginType = LoginType.LDAP Then 'Sólo si autentifica por LDAP puede realizar el login como estandar para reconstruir el access token
                oLoginService.AccessTokenSignIn(sUsername, Request.QueryString(StringTable.CachedText27()), True, False, strMessage, True)
            End If
        End If


    End Sub

    Protected Sub azureAADLogin_Click(sender As Object, e As EventArgs) Handles azureAADLogin.Click

        AzureRedirect()

    End Sub

    ''' <summary>
    ''' Builds the Azure sign-in URL by putting the client-id setting in place of the CachedText12
    ''' placeholder in the URL template setting. Neither setting is checked for existence first.
    ''' </summary>
    Public Sub AzureRedirect()
        Dim strClientId As String, strURL As String

        strClientId = Config.AppSettings(StringTable.CachedText6()).Value
        strURL = Config.AppSettings(StringTable.CachedText39()).Value
        strURL = strURL.Replace(StringTable.CachedText12(), strClientId)
        ' The one-argument Redirect ends the response, so nothing after an AzureRedirect call in
        ' Page_Load runs.
        Response.Redirect(strURL)

    End Sub

    ''' <summary>
    ''' IsValid reflects the page validators; when it is false, the handler does nothing and shows
    ''' no message.
    ''' </summary>
    Protected Sub LogIn(ByVal sender As Object, ByVal e As EventArgs) Handles MainButton.Click

        Try
            If IsValid Then
                ' The blacklist check runs before any sign-in attempt. A global-list hit throws,
                ' which the Catch below handles, so PasswordSignIn is never reached for that
                ' input.
                CheckBlackList(StringTable.CachedText127(), New Dictionary(Of String, Object) From {
                               {StringTable.CachedText122(), UserName.Text},
                               {StringTable.CachedText63(), Password.Text}}, UserName.Text)

                Dim oLoginService As New LoginService
                Dim strMessage As String = Nothing 'Se inicia vacio y se carga cuando falla

                Dim oStatus As Microsoft.AspNet.Identity.Owin.SignInStatus
                oStatus = oLoginService.PasswordSignIn(UserName.Text, Password.Text, RememberMe.Checked, True, strMessage)

                Log_User(oStatus, UserName.Text)

                ' Success, LockedOut and RequiresVerification each return early; any other status,
                ' such as Failure, falls through to the error message below.
                Select Case oStatus
                    Case Microsoft.AspNet.Identity.Owin.SignInStatus.Success 'OK login
                        IdentityHelper.RedirectToReturnUrl(Request.QueryString(StringTable.CachedText57()), Response, False, Context)
                        Return
                    Case Microsoft.AspNet.Identity.Owin.SignInStatus.LockedOut
                        OBRIVIA.Web.UI.Page.DisplayErrorMessage(Me.Page, StringTable.CachedText128(), TranslateLoginMessages(Config.AppSettings(StringTable.CachedText58()).Value, StringTable.CachedText129()))
                        Return
                    Case Microsoft.AspNet.Identity.Owin.SignInStatus.RequiresVerification
                        ' Format fills placeholder 0 with the raw return URL and placeholder 1
                        ' with the remember-me flag, and the True argument ends the response.
                        Response.Redirect(String.Format(StringTable.CachedText145(), Request.QueryString(StringTable.CachedText57()), RememberMe.Checked), True)
                        Return
                End Select

                ' When the service left no message, a translated generic text for key
                ' CachedText130 is used instead.
                If strMessage Is Nothing Then
                    strMessage = TranslateLoginMessages(Config.AppSettings(StringTable.CachedText58()).Value, StringTable.CachedText130())
                End If
                OBRIVIA.Web.UI.Page.DisplayErrorMessage(Me.Page, StringTable.CachedText128(), strMessage)
            End If
        Catch ex As Exception

            ' Exceptions with exactly this HResult are swallowed with no message; any other
            ' exception shows its Message text.
            If ex.HResult <> -2146233040 Then
                OBRIVIA.Web.UI.Page.DisplayErrorMessage(Me.Page, StringTable.CachedText131(), ex.Message)
            End If

        End Try


    End Sub

    ''' <summary>
    ''' Reviews the blacklist to see if they are authorized to access.
    ''' </summary>
    ''' <param name="FunctionName">Name of the function.</param>
    ''' <param name="Params">The parameters.</param>
    Public Sub CheckBlackList(FunctionName As String, Params As IDictionary(Of String, Object), Username As String)

        ' The two lists are checked in order. A failing global list is logged as CRITICAL and
        ' aborts with an InvalidOperationException, while a failing basic list is only logged as
        ' MEDIUM and the sign-in proceeds.
        Dim oGlobalBlackList As New BlackList(StringTable.CachedText66())

        If Not oGlobalBlackList.Check(FunctionName, Params) Then
            Sentinel.logBlackListErrors(FunctionName, Params, Sentinel.eErrorSeverity.CRITICAL, Username, StringTable.CachedText56(), oGlobalBlackList.LastError)

            Throw New InvalidOperationException(StringTable.CachedText67())
        End If

        Dim oBasicBlackList As New BlackList(StringTable.CachedText68())

        If Not oBasicBlackList.Check(FunctionName, Params) Then
            Sentinel.logBlackListErrors(FunctionName, Params, Sentinel.eErrorSeverity.MEDIUM, Username, StringTable.CachedText56(), oBasicBlackList.LastError)
        End If

    End Sub

    ''' <summary>
    ''' Shared, so it reads request data from HttpContext.Current rather than from the page.
    ''' Statuses map to numbers: Success 1, Failure 0, LockedOut -1, RequiresVerification 2; any
    ''' other status keeps the Integer default of 0.
    ''' </summary>
    Public Shared Sub Log_User(result As Microsoft.AspNet.Identity.Owin.SignInStatus, Username As String)
        ' Any failure while logging, including database errors, is caught and ignored, so the
        ' sign-in flow continues regardless.
        Try

            Dim oDataMgr As New DataManager(StringTable.CachedText23(), False, Nothing)
            Dim sSP As String

            Dim oArgs As New BaseCollection
            Dim result_num As Integer

            Select Case result
                Case Microsoft.AspNet.Identity.Owin.SignInStatus.Success 'OK login
                    result_num = 1
                Case Microsoft.AspNet.Identity.Owin.SignInStatus.Failure
                    result_num = 0
                Case Microsoft.AspNet.Identity.Owin.SignInStatus.LockedOut
                    result_num = -1
                Case Microsoft.AspNet.Identity.Owin.SignInStatus.RequiresVerification
                    result_num = 2
            End Select

            ' UserLanguages can be Nothing or empty. Only the first entry is stored, lower-cased
            ' (for example "en-US" becomes "en-us"); otherwise an empty string is stored.
            Dim userLanguages As String() = System.Web.HttpContext.Current.Request.UserLanguages

            oArgs.Add(StringTable.CachedText122(), Username)
            oArgs.Add(StringTable.CachedText132(), System.Web.HttpContext.Current.Request.UserHostAddress)
            oArgs.Add(StringTable.CachedText133(), System.Web.HttpContext.Current.Request.Browser.Browser)
            oArgs.Add(StringTable.CachedText134(), If(userLanguages IsNot Nothing AndAlso userLanguages.Length > 0 AndAlso userLanguages(0) IsNot Nothing, userLanguages(0).ToLower(), String.Empty))
            oArgs.Add(StringTable.CachedText135(), result = Microsoft.AspNet.Identity.Owin.SignInStatus.Success)
            oArgs.Add(StringTable.CachedText146(), result_num)
            ' CachedText147 starts as False and is read back after the stored procedure runs; when
            ' it comes back true, the cached item CachedText148 is removed.
            oArgs.Add(StringTable.CachedText147(), False)
            sSP = StringTable.CachedText136()
            oDataMgr.ExecuteStored(sSP, oArgs)
            If CBool(oArgs(StringTable.CachedText147())) Then
                MyCache.RemoveItem(StringTable.CachedText148())
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Selects the PerformLogin branch; AzureAAD is declared, but PerformLogin throws for it.
    ''' </summary>
    Public Enum LoginType
        Estandar = 0
        LDAP = 1
        AzureAAD = 2
    End Enum

#Region "Translate"

    ''' <summary>
    ''' Formats CultureId into the CachedText69 query, then matches each row's CachedText70 value to
    ''' a control key and copies the CachedText77 text into it. The two inputs get it as attribute
    ''' CachedText76, and the button, label and forgot link get it as Text. Rows with unmatched keys
    ''' are ignored, and the function always returns True.
    ''' </summary>
    Function TranslateLogin(ByVal CultureId As String) As Boolean
        'Get the translate data
        Dim oDataMgr As New DataManager(StringTable.CachedText23(), False, Nothing)

        Dim strSQL = String.Format(StringTable.CachedText69(), CultureId)

        Dim oDt As DataTable = oDataMgr.DataTable(strSQL)

        For Each oRow As DataRow In oDt.Rows
            Select Case oRow(StringTable.CachedText70()).ToString
                Case StringTable.CachedText122()
                    UserName.Attributes(StringTable.CachedText76()) = oRow(StringTable.CachedText77()).ToString
                Case StringTable.CachedText63()
                    Password.Attributes(StringTable.CachedText76()) = oRow(StringTable.CachedText77()).ToString
                Case StringTable.CachedText149()
                    MainButton.Text = oRow(StringTable.CachedText77()).ToString
                Case StringTable.CachedText150()
                    RememberMeLabel.Text = oRow(StringTable.CachedText77()).ToString
                Case StringTable.CachedText151()
                    ForgotPasswordHyperLink.Text = oRow(StringTable.CachedText77()).ToString
            End Select
        Next
        Return True
    End Function

    ''' <summary>
    ''' Returns the translation of Message for CultureId, falling back to Message itself when the
    ''' culture is blank or the lookup yields a blank value. For example, a key with no translation
    ''' row comes back unchanged.
    ''' </summary>
    Function TranslateLoginMessages(ByVal CultureId As String, ByVal Message As String) As String
        Dim oDataMgr As New DataManager(StringTable.CachedText23(), False, Nothing)
        Dim retStr As String
        Dim rStr As String = Nothing
        If Not Util.IsBlank(CultureId) Then
            rStr = CStr(oDataMgr.GetValue(String.Format(StringTable.CachedText81(), CultureId, Message)))

            If Util.IsBlank(rStr) Then
                rStr = Message
            End If
            retStr = rStr

        Else
            retStr = Message
        End If

        Return retStr
    End Function
#End Region

End Class
