Imports OBRIVIA.Authentication.Identity
Imports OBRIVIA.Data
Imports OBRIVIA.Processing
Imports OBRIVIA.Utilities.General
Imports OBRIVIA.Web
Imports Microsoft.AspNet.Identity
Imports Microsoft.AspNet.Identity.EntityFramework
Imports Microsoft.AspNet.Identity.Owin
Imports Microsoft.Owin.Security
Imports System.Net.Mail
Imports System.Web
Imports System.Web.Security
Imports System.Web.Services
Imports OBRIVIA.Utilities
Imports OBRIVIA.Caching
Imports OBRIVIA.Web.Http.Common
Imports OBRIVIA.Utilities.Logging
Imports AppAccessors
Imports Resources

Namespace Authentication
''' <summary>
''' Summary description for LoginService
''' </summary>
<WebService(Namespace:="http://tempuri.org/")>
<WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)>
<Script.Services.ScriptService()>
<System.ComponentModel.ToolboxItem(False)>
Public Class LoginService
    Inherits WebService

    ''' <summary>
    ''' Web method with the session enabled. It checks the password through the sign-in manager,
    ''' which issues the authentication cookie on success. Only after that does it run the IP, lock
    ''' and license checks. Because the cookie already exists at that point, each check that rejects
    ''' the user calls logOut to undo the sign-in. errorMessage is set only by the lock and license
    ''' rejections. An IP rejection reaches the caller as an exception, not as a status.
    ''' </summary>
    <WebMethod(EnableSession:=True)>
    <BlacklistCheck>
    Public Function PasswordSignIn(userName As String, Password As String, RememberMe As Boolean, shouldLockOut As Boolean, ByRef errorMessage As String) As SignInStatus

        ' The user manager is used only to resolve the stored user name from what the caller
        ' typed.
        Dim objUserManager = Context.GetOwinContext().GetUserManager(Of ApplicationUserManager)()
        ' Every status other than Success is returned as is, with errorMessage left untouched.
        ' That includes lock-out or verification states raised by the sign-in manager.
        Dim result As SignInStatus = Context.GetOwinContext().GetUserManager(Of ApplicationSignInManager)().PasswordSignIn(userName, Password, RememberMe, True)

        If result = SignInStatus.Success Then
            ' Per-user session data is keyed by the name exactly as typed. It is cleared so values
            ' from an earlier login under that key are not reused.
            MySession.UserSession(userName).Clear()
            ' The conf token is built from the account's stored UserName, not the typed input. A
            ' login by email therefore yields the same token as a login by user name.
            Dim oConfToken As Configuration.Tokens.ConfToken = GlobalVars.CreateConfToken(objUserManager.FindByEmailOrUserName(userName).UserName)

            'CheckIPGroup.
            Try
                ' Any exception from the IP check, including the one raised here, goes to the
                ' Catch. The Catch signs out and rethrows it unchanged.
                If Not CheckIPFromUser(oConfToken.UserSecurity.UserName) Then
                    Throw New Exception(StringTable.CachedText152())
                End If
            Catch
                ' logOut runs before the rethrow so the cookie issued by the sign-in manager is
                ' removed even though the caller only sees the exception.
                Me.logOut()
                Throw
            End Try

            ' The lock flag comes from the freshly built conf token, not from the sign-in manager.
            ' A locked account therefore passes the password check and is reverted here to
            ' Failure.
            If oConfToken.UserSecurity.IsLocked Then
                Me.logOut()
                errorMessage = StringTable.CachedText153()
                result = SignInStatus.Failure
            End If

            ' This variable is passed to the second license lookup, which can fill in detail text
            ' for the message. If it stays Nothing, the coalescing below substitutes the fixed
            ' fallback text.
            Dim showLicenseInfo As String = Nothing

            ' Three conditions are joined with AndAlso. The first license value must be true, the
            ' second must be false, and the lowercased user name must differ from one fixed
            ' excluded name. Short-circuiting means the second lookup, and so showLicenseInfo,
            ' only runs when the first value is true.
            If CBool(CType(Context.ApplicationInstance, Global_asax).GetSharedCache(oConfToken).GetLicenseValue(StringTable.CachedText154(), Nothing)) AndAlso
                    Not CBool(CType(Context.ApplicationInstance, Global_asax).GetSharedCache(oConfToken).GetLicenseValue(StringTable.CachedText155(), showLicenseInfo)) AndAlso
                    userName.ToLower() <> StringTable.CachedText47() Then
                Me.logOut()
                ' The lowercased license detail, or the fallback when it is Nothing, is searched
                ' for a fixed substring. The result chooses between the two message layouts below.
                If If(showLicenseInfo, StringTable.CachedText56()).ToLower.Contains(StringTable.CachedText156()) Then
                    errorMessage = If(StringTable.CachedText157() & showLicenseInfo & StringTable.CachedText158(), StringTable.CachedText56())
                Else
                    ' The other layout wraps the license detail between two different fixed pieces
                    ' of text.
                    errorMessage = StringTable.CachedText159() & showLicenseInfo & StringTable.CachedText160()
                End If
                result = SignInStatus.Failure
            End If
        End If
        ' This session marker is written on every path, including failures, right before
        ' returning. HttpSessionState.Add replaces an existing value under the same key, so
        ' repeated calls do not fail.
        Context.Session.Add(StringTable.CachedText161(), StringTable.CachedText162())
        Return result

    End Function

    ''' <summary>
    ''' Signs a user in with no password check, so it is meant for server-side callers that have
    ''' already authenticated the person. Only the license rule is applied afterwards. The IP and
    ''' lock checks used by PasswordSignIn are not run here. The result starts as Success and
    ''' changes only when the license rule rejects the user.
    ''' </summary>
    Public Function DirectSignIn(username As String, RememberMe As Boolean, shouldLockOut As Boolean, ByRef errorMessage As String) As SignInStatus

        Dim objUserManager = Context.GetOwinContext().GetUserManager(Of ApplicationUserManager)()
        Dim objSignManager = Context.GetOwinContext().GetUserManager(Of ApplicationSignInManager)()
        Dim result As SignInStatus = SignInStatus.Success

        ' RememberMe is passed as both the persistent-cookie flag and the remember-browser flag.
        objSignManager.SignIn(objUserManager.FindByEmailOrUserName(username), RememberMe, RememberMe)
        MySession.UserSession(username).Clear()
        ' The user is looked up again to get the stored UserName for the conf token. The typed
        ' name is used only for the session key above.
        Dim oConfToken As Configuration.Tokens.ConfToken = GlobalVars.CreateConfToken(objUserManager.FindByEmailOrUserName(username).UserName)
        Dim showLicenseInfo As String = Nothing

        ' This is the same license condition as in PasswordSignIn. Here a rejection always uses
        ' the second message layout, without the substring test.
        If CBool(CType(Context.ApplicationInstance, Global_asax).GetSharedCache(oConfToken).GetLicenseValue(StringTable.CachedText154(), Nothing)) AndAlso
                   Not CBool(CType(Context.ApplicationInstance, Global_asax).GetSharedCache(oConfToken).GetLicenseValue(StringTable.CachedText155(), showLicenseInfo)) AndAlso
                   username.ToLower() <> StringTable.CachedText47() Then
            Me.logOut()
            errorMessage = StringTable.CachedText159() & showLicenseInfo & StringTable.CachedText160()
            result = SignInStatus.Failure
        End If

        Context.Session.Add(StringTable.CachedText161(), StringTable.CachedText162())
        Return result

    End Function

    ''' <summary>
    ''' Signs in with a bearer token by calling a sign-in manager overload that receives the token
    ''' alongside a fixed StringTable value in the password position. checkIsValid defaults to True.
    ''' Passing False skips the license rule entirely. No IP or lock check runs on this path.
    ''' shouldLockOut is forwarded to the sign-in manager.
    ''' </summary>
    Public Function AccessTokenSignIn(userName As String, bearerToken As String, RememberMe As Boolean, shouldLockOut As Boolean, ByRef errorMessage As String, Optional checkIsValid As Boolean = True) As SignInStatus

        Dim objUserManager = Context.GetOwinContext().GetUserManager(Of ApplicationUserManager)()
        Dim result As SignInStatus = Context.GetOwinContext().GetUserManager(Of ApplicationSignInManager)().PasswordSignIn(userName, StringTable.CachedText56(), RememberMe, shouldLockOut, bearerToken)

        If result = SignInStatus.Success Then
            MySession.UserSession(userName).Clear()
            Dim oConfToken As Configuration.Tokens.ConfToken = GlobalVars.CreateConfToken(objUserManager.FindByEmailOrUserName(userName).UserName)
            Dim showLicenseInfo As String = Nothing

            ' When checkIsValid is False, a successful token sign-in is returned as Success with
            ' errorMessage untouched.
            If checkIsValid Then
                If CBool(CType(Context.ApplicationInstance, Global_asax).GetSharedCache(oConfToken).GetLicenseValue(StringTable.CachedText154(), Nothing)) AndAlso
                  Not CBool(CType(Context.ApplicationInstance, Global_asax).GetSharedCache(oConfToken).GetLicenseValue(StringTable.CachedText155(), showLicenseInfo)) AndAlso
                  userName.ToLower() <> StringTable.CachedText47() Then
                    Me.logOut()
                    errorMessage = StringTable.CachedText159() & showLicenseInfo & StringTable.CachedText160()
                    result = SignInStatus.Failure
                End If
            End If
        End If

        ' This method is not a session-enabled web method, so Context.Session can be Nothing. The
        ' marker is written only when a session exists.
        If Context.Session IsNot Nothing Then
            Context.Session.Add(StringTable.CachedText161(), StringTable.CachedText162())
        End If
        Return result

    End Function

    ''' <summary>
    ''' Process hook that reports through Ret: it sets Ret.Success and, on failure,
    ''' Ret.LastException, then returns Ret.Success. Checks run in a fixed order: any blank field,
    ''' then new equal to repeat, then last different from new, then the identity change itself. For
    ''' example, new "abc" with repeat "abd" stops at the mismatch message and never reaches the
    ''' user manager.
    ''' </summary>
    Public Shared Function ChangePasswordProcess(Entity As Objects.EntityObject, LastPassword As String, NewPassword As String, RepeatPassword As String, Ret As ProcessManager.ProcessHelper) As Boolean

        ' No exception leaves this method. Every failure, including one from the user manager or
        ' the SQL call, ends up in Ret.
        Try
            'Check if all passwords has values.
            If NewPassword = StringTable.CachedText56() OrElse LastPassword = StringTable.CachedText56() OrElse RepeatPassword = StringTable.CachedText56() Then
                Ret.LastException = New Exceptions.LocalizedException(StringTable.CachedText163(), Exceptions.LocalizedException.SeverityTypes.[Error], Nothing)
                Ret.Success = False
            Else


                'Check if newpassword and repeatpassword are the same.
                If NewPassword = RepeatPassword Then

                    'Check if lastpassword and newpassword are different.
                    If LastPassword <> NewPassword Then
                        ' The manager comes from the current request's OWIN context. Without a
                        ' current request this line throws, and the Catch reports the exception
                        ' through Ret.
                        Dim manager = HttpContext.Current.GetOwinContext().GetUserManager(Of ApplicationUserManager)()
                        Dim signInManager = HttpContext.Current.GetOwinContext().[Get](Of ApplicationSignInManager)()
                        ' ChangePassword verifies LastPassword against the stored hash before
                        ' replacing it. The user id comes from Ret.ConfToken, so that token
                        ' decides whose password changes.
                        Dim result = manager.ChangePassword(Ret.ConfToken.UserSecurity.UserId, LastPassword, NewPassword)

                        If result.Succeeded Then
                            ' The connection string for the follow-up statement comes from the
                            ' global conf token's connection table under a fixed key, not from
                            ' Ret.ConfToken.
                            Dim lManager As New DataManager(GlobalVars.ConfToken.UserSecurity.ConnectionStrings(StringTable.CachedText23()))

                            ' The follow-up statement is built by placing the user id between two
                            ' fixed SQL fragments. It runs only after the identity change
                            ' succeeded. Success is set once it returns without throwing.
                            lManager.ExecuteSql(StringTable.CachedText164() & Ret.ConfToken.UserSecurity.UserId & StringTable.CachedText165())
                            Ret.Success = True
                        Else
                            ' Only the first identity error is kept, wrapped as an
                            ' ArgumentException.
                            Ret.LastException = New ArgumentException(result.Errors(0))
                            Ret.Success = False
                        End If


                    Else
                        ' The new password equals the current one. This uses the Error-severity
                        ' message specific to that case.
                        Ret.LastException = New Exceptions.LocalizedException(StringTable.CachedText166(), Exceptions.LocalizedException.SeverityTypes.[Error], Nothing)
                        Ret.Success = False
                    End If

                Else
                    ' The new password and its repeat differ. This message text is shared with
                    ' ChangePasswordAdmin and NewUser.
                    Ret.LastException = New Exceptions.LocalizedException(StringTable.CachedText167(), Exceptions.LocalizedException.SeverityTypes.[Error], Nothing)
                    Ret.Success = False
                End If
            End If
        Catch ex As Exception
            Ret.Success = False
            Ret.LastException = ex
        End Try

        Return Ret.Success
    End Function

    ''' <summary>
    ''' Unlocks an account by running a stored procedure with the user id. It first gets the license
    ''' manager and refuses the operation when a license flag is set. The outcome is reported
    ''' through Ret in the same way as ChangePasswordProcess.
    ''' </summary>
    Public Shared Function UnlockUser(Entity As Objects.EntityObject, UserId As String, Ret As ProcessManager.ProcessHelper) As Boolean
        Try
            Dim oCache As LicenseManager

            ' Outside a web request the license manager is read from MyCache under a fixed key. If
            ' it is missing, one is built and cached with a lifetime argument of 480.
            ' Ret.ConfToken is filled from the global token when missing, and that change remains
            ' visible to the caller.
            If System.Web.HttpContext.Current Is Nothing Then
                oCache = MyCache.GetItem(StringTable.CachedText168())
                If oCache Is Nothing Then
                    If Ret.ConfToken Is Nothing Then
                        Ret.ConfToken = GlobalVars.ConfToken
                    End If
                    oCache = New LicenseManager(Ret.ConfToken)
                    MyCache.AddItem(StringTable.CachedText168(), oCache, 480)
                End If
            Else
                ' Inside a request, the application's shared cache is used, requested with a
                ' Nothing token.
                oCache = CType(System.Web.HttpContext.Current.ApplicationInstance, Global_asax).GetSharedCache(Nothing)
            End If

            Dim licenseInfo As String = Nothing

            ' A true license flag throws. The Catch below turns this into Ret.Success = False,
            ' with the fixed message as LastException.
            If CBool(oCache.GetLicenseValue(StringTable.CachedText169(), licenseInfo)) Then
                Throw New InvalidOperationException(StringTable.CachedText170())
            End If


            ' The user id is bound as a named procedure parameter through the collection, not
            ' concatenated into text.
            Dim oMgr = New DataManager(GlobalVars.ConfToken.UserSecurity.ConnectionStrings(StringTable.CachedText23()))
            Dim coll As New BaseCollection

            coll.Add(StringTable.CachedText171(), UserId)

            oMgr.ExecuteStored(StringTable.CachedText172(), coll)
            ' Success means ExecuteStored returned without throwing. Its return value is not
            ' inspected.
            Ret.Success = True

        Catch ex As Exception
            Ret.Success = False
            Ret.LastException = ex
        End Try

        Return Ret.Success
    End Function

    ''' <summary>
    ''' Admin reset with no current password. It generates a reset token and immediately consumes
    ''' it, so the token never leaves the server. After a successful reset, one entity field is set
    ''' to 0 and saved through UpdateProcess. If the save fails, the new password is already in
    ''' effect and Ret carries the entity's exception.
    ''' </summary>
    Public Shared Function ChangePasswordAdmin(Entity As Objects.EntityObject, UserId As String, NewPassword As String, RepeatPassword As String, Ret As ProcessManager.ProcessHelper) As Boolean

        Try
            'Check if newpassword and repeatpassword are the same.
            If NewPassword = RepeatPassword Then

                Dim manager = HttpContext.Current.GetOwinContext().GetUserManager(Of ApplicationUserManager)()
                ' GeneratePasswordResetToken and ResetPassword must use the same manager and user
                ' id, or the token is rejected.
                Dim _token As String = manager.GeneratePasswordResetToken(UserId)
                Dim result = manager.ResetPassword(UserId, _token, NewPassword)

                If result.Succeeded Then
                    ' NewUser parses this same field key into MustChangePassword.
                    Entity(StringTable.CachedText173()) = 0
                    If Entity.UpdateProcess(Objects.Settings.ObjectSettings.eUpdateType.Standard, StringTable.CachedText56()) Then
                        Ret.Success = True
                    Else
                        Ret.LastException = Entity.LastException
                        Ret.Success = False
                    End If
                Else
                    Ret.LastException = New ArgumentException(result.Errors(0))
                    Ret.Success = False
                End If

            Else
                Ret.LastException = New Exceptions.LocalizedException(StringTable.CachedText167(), Exceptions.LocalizedException.SeverityTypes.[Error], Nothing)
                Ret.Success = False
            End If
        Catch ex As Exception
            Ret.Success = False
            Ret.LastException = ex
        End Try

        Return Ret.Success

    End Function

    ''' <summary>
    ''' Web method for the signed-in user, identified by the current request's identity. It returns
    ''' the IdentityResult directly to the client. On success it runs the same follow-up SQL as
    ''' ChangePasswordProcess and signs the user in again, so the authentication cookie is reissued
    ''' after the password and account data change. On failure, nothing else is touched.
    ''' </summary>
    <WebMethod(EnableSession:=True)>
    <BlacklistCheck>
    Public Function changePassword(currentPassword As String, newPassword As String, RememberMe As Boolean, shouldLockOut As Boolean) As Microsoft.AspNet.Identity.IdentityResult

        Dim manager = Context.GetOwinContext().GetUserManager(Of ApplicationUserManager)()
        Dim iAuth = Context.GetOwinContext().[Get](Of ApplicationSignInManager)()
        Dim result = manager.ChangePassword(Me.User.Identity.GetUserId(), currentPassword, newPassword)

        If result.Succeeded Then
            ' The user is reloaded after the change so the sign-in below uses the updated record.
            Dim appUser = manager.FindById(Me.User.Identity.GetUserId())
            Dim lManager As New DataManager(GlobalVars.ConfToken.UserSecurity.ConnectionStrings(StringTable.CachedText23()))

            lManager.ExecuteSql(StringTable.CachedText164() & appUser.Id & StringTable.CachedText165())
            ' The reissued cookie is always non-persistent, whatever RememberMe is.
            iAuth.SignIn(appUser, isPersistent:=False, rememberBrowser:=False)
        End If
        Return result


    End Function

    ''' <summary>
    ''' Ends the current sign-in. The sign-in methods also call it to revert a cookie they already
    ''' issued. First it optionally logs the session. Then it signs out of OWIN, clears and abandons
    ''' the ASP.NET session, clears MySession, expires two cookies and disables response caching.
    ''' </summary>
    <WebMethod(EnableSession:=True)>
    Public Sub logOut()
        'Creates log in database for the session time
        If Config.AppSettings.ContainsKey(StringTable.CachedText174()) AndAlso Not Util.IsBlank(Config.AppSettings(StringTable.CachedText174()).Value) AndAlso
            Utilities.General.Security.getIdentity(HttpContextManager.Current.GetOwinContext().Authentication.User) IsNot Nothing AndAlso
            Not Util.IsBlank(Utilities.General.Security.getIdentity(HttpContextManager.Current.GetOwinContext().Authentication.User).Name) AndAlso MySession.UserSession(Utilities.General.Security.getIdentity(HttpContextManager.Current.GetOwinContext().Authentication.User).Name).ContainsKey(StringTable.CachedText175()) Then
            'Creates Login Session
            Dim oLogger As New ProcessManager(Config.AppSettings(StringTable.CachedText174()).Value, GlobalVars.ConfToken)
            ' This session-log block runs only when all of these hold: the app setting naming the
            ' logging process exists and is non-blank, the current identity exists with a
            ' non-blank name, and that user's MySession entry holds a fixed key. The entity is
            ' loaded by formatting the global conf token's user name into a fixed template.
            Dim SessionEntity As New Objects.EntityObject(StringTable.CachedText50(), String.Format(StringTable.CachedText176(), GlobalVars.ConfToken.UserSecurity.UserName), GlobalVars.ConfToken)
            ' The process is run on that entity. It returns a helper whose Success and
            ' LastException are inspected below.
            Dim ret = oLogger.run(SessionEntity, Nothing, True)

            ' A failed session log is only written to the error log. It never stops the rest of
            ' the logout.
            If Not ret.Success Then
                Try
                    ' A fixed event id is the default. It is replaced by the app setting when
                    ' present, and a missing setting leaves the default.
                    Dim eventId As String = StringTable.CachedText177()
                    Try
                        eventId = Config.AppSettings(StringTable.CachedText178()).Value
                    Catch ex2 As Exception
                        'Do nothing
                    End Try
                    ' The whole logging attempt sits inside a Try, so a failure while logging the
                    ' failure is ignored as well.
                    Util.LogError(StringTable.CachedText179() & Config.AppSettings(StringTable.CachedText174()).Value & StringTable.CachedText180() & ret.LastException.Message.ToString, eventId)
                Catch ex As Exception
                    'If logging fails do nothing
                End Try
            End If
        End If

        ' Signs out only the authentication type named by the fixed string. Other authentication
        ' types in the OWIN context are left alone.
        Context.GetOwinContext().Authentication.SignOut(StringTable.CachedText181())
        ' Clear empties the session for the rest of this request. Abandon ends the session itself
        ' once the request completes.
        Session.Clear()
        Session.Abandon()
        MySession.Clear()

        'Removes the forms-authentication cookie and the claims cookie
        Dim formCookie As New HttpCookie(FormsAuthentication.FormsCookieName, StringTable.CachedText56())
        ' An expiry a year in the past tells the browser to delete the cookie with this name.
        formCookie.Expires = DateTime.Now.AddYears(-1)
        Context.Response.Cookies.Add(formCookie)
        Dim nuClaimCookie As New HttpCookie(StringTable.CachedText182(), StringTable.CachedText56())
        nuClaimCookie.Expires = DateTime.Now.AddYears(-1)
        ' HttpContext.Current.Response is the same response as Context.Response here, so both
        ' expired cookies go out together.
        HttpContext.Current.Response.Cookies.Add(nuClaimCookie)
        'Totally remove the cache. To avoid the back button
        Context.Response.Cache.SetCacheability(HttpCacheability.[NoCache])
        ' No-cache plus no-store stops the browser from serving authenticated pages from its cache
        ' after logout.
        Context.Response.Cache.SetNoStore()
    End Sub

    ''' <summary>
    ''' Creates an account from an entity's fields. It checks the license flag first, then builds
    ''' the user with an optional IP group and an optional password. If a password is supplied, it
    ''' must match its repeat and pass the password validator before being hashed. User names
    ''' containing a fixed marker are created already confirmed. Otherwise, when no password was
    ''' supplied, a confirmation email is sent after creation.
    ''' </summary>
    <WebMethod(EnableSession:=True)>
    <BlacklistCheck>
    Public Shared Function NewUser(Entity As Objects.EntityObject, Ret As ProcessManager.ProcessHelper) As Boolean

        Try
            Dim oCache As LicenseManager

            If System.Web.HttpContext.Current Is Nothing Then
                oCache = MyCache.GetItem(StringTable.CachedText168())
                If oCache Is Nothing Then
                    If Ret.ConfToken Is Nothing Then
                        Ret.ConfToken = GlobalVars.ConfToken
                    End If
                    oCache = New LicenseManager(Ret.ConfToken)
                    MyCache.AddItem(StringTable.CachedText168(), oCache, 480)
                End If
            Else
                oCache = CType(System.Web.HttpContext.Current.ApplicationInstance, Global_asax).GetSharedCache(Nothing)
            End If

            Dim licenseInfo As String = Nothing

            If CBool(oCache.GetLicenseValue(StringTable.CachedText169(), licenseInfo)) Then
                Throw New InvalidOperationException(StringTable.CachedText170())
            End If


            ' ToString on a missing field throws. The Catch reports that through Ret and returns
            ' False.
            Dim UserName As String = Entity(StringTable.CachedText122()).ToString(), userEmail As String = Entity(StringTable.CachedText82()).ToString()
            Dim userMng As ApplicationUserManager

            ' Without a request there is no OWIN context, so a manager is created directly with a
            ' Nothing options argument.
            If HttpContext.Current Is Nothing Then
                userMng = ApplicationUserManager.Create(Nothing)
            Else
                userMng = HttpContext.Current.GetOwinContext().GetUserManager(Of ApplicationUserManager)()
            End If
            ' Boolean.Parse accepts only "True" or "False" text, ignoring case and surrounding
            ' spaces. Any other value throws here and the creation is reported as failed.
            Dim appUser = New ApplicationUser() With {
                    .UserName = UserName,
                    .Email = userEmail,
                    .Avatar = Entity(StringTable.CachedText183()).ToString(),
                    .Name = Entity(StringTable.CachedText184()).ToString(),
                    .NickName = Entity(StringTable.CachedText185()).ToString(),
                    .PhoneNumber = Entity(StringTable.CachedText186()).ToString(),
                    .ProfileName = Entity(StringTable.CachedText187()).ToString(),
                    .RoleId = Entity(StringTable.CachedText188()).ToString(),
                    .Reference = Entity(StringTable.CachedText189()).ToString(),
                    .SubReference = Entity(StringTable.CachedText190()).ToString(),
                    .SurName = Entity(StringTable.CachedText191()).ToString(),
                    .CultureId = Entity(StringTable.CachedText192()).ToString(),
                    .MustChangePassword = Boolean.Parse(Entity(StringTable.CachedText173()).ToString())
                }
            ' IPGroup is set only for a non-blank value, so a blank field leaves the property at
            ' its default.
            If Not Util.IsBlank(Entity(StringTable.CachedText193())) Then
                appUser.IPGroup = Entity(StringTable.CachedText193()).ToString()
            End If
            Dim Password As String = Entity(StringTable.CachedText63()).ToString()
            ' When this flag is false, no hash is set and the user is created without a password.
            If CBool(Entity(StringTable.CachedText194())) Then
                'Check if passwordChange
                If Password <> Entity(StringTable.CachedText195()).ToString() Then
                    ' The repeat-mismatch message is reported here with Warning severity, while
                    ' the password-change methods use Error.
                    Ret.Success = False
                    Ret.LastException = New Exceptions.LocalizedException(StringTable.CachedText167(), Exceptions.LocalizedException.SeverityTypes.Warning, Nothing)
                    Return False
                Else
                    Dim validationResult As Task(Of IdentityResult)
                    ' Reading .Result blocks this thread until the async validator finishes.
                    validationResult = Utils.getPasswordValidator().ValidateAsync(Password)
                    If Not validationResult.Result.Succeeded Then
                        Ret.Success = False
                        Ret.LastException = New Exceptions.LocalizedException(validationResult.Result.Errors.FirstOrDefault, Exceptions.LocalizedException.SeverityTypes.Warning, Nothing)
                        Return False
                    Else
                        ' The hash is placed on the user object before Create. Create is called
                        ' without a password, so the validator above is the only password check.
                        Dim hash As String = New PasswordHasher().HashPassword(Password)
                        appUser.PasswordHash = hash
                    End If
                End If
            End If
            ' The same marker test is repeated below to decide whether to skip the confirmation
            ' mail.
            If UserName.Contains(StringTable.CachedText196()) Then
                appUser.EmailConfirmed = True
            End If

            Dim result = userMng.Create(appUser)
            If result.Succeeded Then
                ' Mail goes out only when no password was supplied and the name lacks the marker.
                ' For example, a user created with a password gets no mail.
                If Not CBool(Entity(StringTable.CachedText194())) AndAlso Not UserName.Contains(StringTable.CachedText196()) Then
                    'Send email to validate user.
                    Dim code = userMng.GenerateEmailConfirmationToken(appUser.Id)
                    Dim requestInfo As HttpRequest = Nothing
                    ' Outside a request, requestInfo stays Nothing, and the URL helper receives
                    ' Nothing.
                    If Not Util.IsBlank(HttpContext.Current) Then
                        requestInfo = HttpContext.Current.Request
                    End If
                    Dim callbackUrl = IdentityHelper.GetUserConfirmationRedirectUrl(code, appUser.Id, requestInfo)
                    ' UserName and callbackUrl are the first and second format arguments of both
                    ' the plain-text and HTML templates.
                    Dim body = String.Format(StringTable.CachedText197(), UserName, callbackUrl)
                    Dim htmlbody = String.Format(StringTable.CachedText198(), UserName, callbackUrl)

                    Mails.Mail.SendTemplateMail(userEmail, StringTable.CachedText199(), body, htmlbody, StringTable.CachedText200(), Nothing, StringTable.CachedText56(), Nothing, Entity, Nothing, Nothing, StringTable.CachedText56(), Nothing)
                End If

                Ret.Success = True
                Entity = New Objects.EntityObject(StringTable.CachedText50(), String.Format(StringTable.CachedText201(), appUser.Id), Ret.ConfToken)
                Return True
            Else
                Ret.Success = False
                ' Only the first identity error is kept, with Warning severity.
                Ret.LastException = New Exceptions.LocalizedException(result.Errors.FirstOrDefault(), Exceptions.LocalizedException.SeverityTypes.Warning, Nothing)
                Return False
            End If
        Catch ex As Exception
            Ret.Success = False
            Ret.LastException = ex
            Return False
        End Try


    End Function

    ''' <summary>
    ''' Creates an account from an external identity's claim dictionary and requires a current
    ''' request. After the license check, it returns early when the entity does not allow inserts.
    ''' Name and SurName each fall back to the value under the key also used for Email and UserName.
    ''' Profile, role and culture come from app settings. The account is created as already
    ''' confirmed.
    ''' </summary>
    Public Shared Function NewUserFromAAD(Entity As Objects.EntityObject, userInfo As Dictionary(Of String, Object), ByRef Ret As ProcessManager.ProcessHelper) As Boolean

        Try

            Dim licenseInfo As String = Nothing
            If CBool(CType(HttpContext.Current.ApplicationInstance, Global_asax).GetSharedCache(Nothing).GetLicenseValue(StringTable.CachedText169(), licenseInfo)) Then
                Throw New InvalidOperationException(StringTable.CachedText170())
            End If
            ' Returning here leaves the account uncreated. LastException holds the permission
            ' message.
            If Not Entity.CanInsert Then
                Ret.LastException = New Exceptions.LocalizedException(StringTable.CachedText202(), Exceptions.LocalizedException.SeverityTypes.Warning, Nothing)
                Return False
            End If

            Dim userManagment As ApplicationUserManager = HttpContext.Current.GetOwinContext().GetUserManager(Of ApplicationUserManager)()
            ' If the key used for Email and UserName is absent, Item throws KeyNotFoundException
            ' and the Catch reports it.
            Dim appUser = New ApplicationUser With {
                .Name = If(userInfo.ContainsKey(StringTable.CachedText203()), userInfo.Item(StringTable.CachedText203()).ToString(), userInfo.Item(StringTable.CachedText45()).ToString).ToString,
                .SurName = If(userInfo.ContainsKey(StringTable.CachedText204()), userInfo.Item(StringTable.CachedText204()).ToString(), userInfo.Item(StringTable.CachedText45()).ToString).ToString,
                .Email = userInfo.Item(StringTable.CachedText45()).ToString,
                .UserName = userInfo.Item(StringTable.CachedText45()).ToString,
                .Avatar = StringTable.CachedText205()
            }
            With appUser
                .ProfileName = Config.AppSettings(StringTable.CachedText206()).Value
                .RoleId = Config.AppSettings(StringTable.CachedText207()).Value
                .EmailConfirmed = True
                .CultureId = Config.AppSettings(StringTable.CachedText208()).Value
            End With
            Dim result = userManagment.Create(appUser)
            If Not result.Succeeded Then
                Ret.Success = False
                ' Identity errors are replaced by one fixed message, so the specific reason is not
                ' passed on.
                Ret.LastException = New Exception(StringTable.CachedText209())
                Return False
            End If
            ' MyCache and MySession are cleared as a whole, not per user, and only after a
            ' successful create.
            MyCache.Clear()
            MySession.Clear()
            Ret.Success = True
            Return True
        Catch ex As Exception
            Ret.Success = False
            Ret.LastException = ex
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Sends a fresh confirmation link for one user. The token is generated on the current
    ''' request's user manager and turned into a URL using that request. Both mail bodies use the
    ''' entity's field under a fixed key as the first template argument. Any exception, including
    ''' one from a missing field or no current request, is reported through Ret.
    ''' </summary>
    <WebMethod(EnableSession:=True)>
    <BlacklistCheck>
    Public Shared Function ResendConfirmationToken(Entity As Objects.EntityObject, Ret As ProcessManager.ProcessHelper) As Boolean
        Try
            Dim userId As String = Entity(StringTable.CachedText24()).ToString()
            Dim sendTo As String = Entity(StringTable.CachedText82()).ToString()
            Dim callbackUrl = IdentityHelper.GetUserConfirmationRedirectUrl(HttpContext.Current.GetOwinContext().GetUserManager(Of ApplicationUserManager)().GenerateEmailConfirmationToken(userId), userId, HttpContext.Current.Request)
            Dim body As String = String.Format(StringTable.CachedText197(), Entity(StringTable.CachedText210()).ToString(), callbackUrl)

            Dim htmlbody As String = String.Format(StringTable.CachedText198(), Entity(StringTable.CachedText210()).ToString(), callbackUrl)
            Mails.Mail.SendTemplateMail(sendTo, StringTable.CachedText199(), body, htmlbody, StringTable.CachedText200(), Nothing, StringTable.CachedText56(), Nothing, Entity, Nothing, Nothing, StringTable.CachedText56(), Nothing)
            Ret.Success = True
            Return True
        Catch ex As Exception
            Ret.Success = False
            Ret.LastException = ex
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Sends confirmation links for a collection, skipping items whose status field does not equal
    ''' a fixed value. An empty collection succeeds without sending anything. An exception mid-loop
    ''' stops the remaining items, while mails already sent stay sent and Ret reports failure.
    ''' </summary>
    Public Shared Function ResendConfirmationTokens(Entity As Objects.EntityCollection, Ret As ProcessManager.ProcessHelper) As Boolean
        Try


            Dim aspManager = HttpContext.Current.GetOwinContext().GetUserManager(Of ApplicationUserManager)()
            If Entity.Count > 0 Then
                For Each oObjUser As Objects.EntityObject In Entity
                    If oObjUser(StringTable.CachedText211()).ToString() = StringTable.CachedText212() Then
                        Dim userId As String = oObjUser(StringTable.CachedText24()).ToString()
                        Dim sendTo As String = oObjUser(StringTable.CachedText82()).ToString()
                        ' One user manager is reused to generate each user's token.
                        Dim callbackUrl = IdentityHelper.GetUserConfirmationRedirectUrl(aspManager.GenerateEmailConfirmationToken(userId), userId, HttpContext.Current.Request)
                        Dim body As String = String.Format(StringTable.CachedText197(), oObjUser(StringTable.CachedText210()).ToString(), callbackUrl)
                        Dim htmlbody As String = String.Format(StringTable.CachedText198(), oObjUser(StringTable.CachedText210()).ToString(), callbackUrl)

                        Mails.Mail.SendTemplateMail(sendTo, StringTable.CachedText199(), body, htmlbody, StringTable.CachedText200(), Nothing, StringTable.CachedText56(), Nothing, oObjUser, Nothing, Nothing, StringTable.CachedText56(), Nothing)
                    End If
                Next
            End If
            Ret.Success = True
            Return True
        Catch ex As Exception
            Ret.Success = False
            Ret.LastException = ex
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Asks a stored procedure whether the request's address is allowed for this user. The call's
    ''' success, a result flag and a returned table decide the outcome. Every path either returns
    ''' True or throws a LocalizedException.
    ''' </summary>
    Public Function CheckIPFromUser(ByVal UserName As String) As Boolean

        ' The connection is opened from a fixed key passed directly, not resolved through a conf
        ' token as the other methods do.
        Dim lManager As New DataManager(StringTable.CachedText23(), False, Nothing)
        Dim oParameters As New BaseCollection
        Dim dt As New DataTable
        Dim result As Boolean

        Try
            oParameters.Add(StringTable.CachedText122(), UserName)
            ' The address is the request's UserHostAddress, the client address as this server sees
            ' it.
            oParameters.Add(StringTable.CachedText132(), HttpContext.Current.Request.UserHostAddress)

            ' result and dt are read after the call as its outputs. For a successful call: result
            ' True with 0 rows throws, result True with 1 row returns True, and result False
            ' returns True regardless of rows.
            If (lManager.ExecuteStoredResult(StringTable.CachedText213(), oParameters, dt, result)) Then
                If result AndAlso dt.Rows.Count = 0 Then
                    Throw New Exceptions.LocalizedException(StringTable.CachedText214(), Exceptions.LocalizedException.SeverityTypes.Warning, Nothing)
                Else
                    Return True
                End If
            Else
                If result Then
                    ' When the call itself failed and result is True, the manager's last exception
                    ' is wrapped with a fixed message. With result False, a failed call still
                    ' returns True.
                    Throw New Exceptions.LocalizedException(lManager.LastException, StringTable.CachedText215(), Exceptions.LocalizedException.SeverityTypes.Warning, Nothing)
                End If
                Return True
            End If
        Catch ex As Exception
            ' Every exception, including the two thrown above, is rewrapped as a Warning that
            ' keeps only the message text. The original type and inner exception are dropped.
            Throw New Exceptions.LocalizedException(ex.Message, Exceptions.LocalizedException.SeverityTypes.Warning, Nothing)
        Finally
            ' Finally closes the connection on every path, including the Return statements inside
            ' the Try.
            lManager.Close()
        End Try

    End Function

End Class
End Namespace
