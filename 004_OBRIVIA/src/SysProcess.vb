Imports System.IO
Imports System.IO.Compression
Imports System.Net.Mail
Imports System.Net.Mime
Imports System.Threading

Imports OBRIVIA.Caching
Imports OBRIVIA.Configuration
Imports OBRIVIA.Data
Imports OBRIVIA.Exceptions
Imports OBRIVIA.Localization
Imports OBRIVIA.Objects
Imports OBRIVIA.Objects.Settings
Imports OBRIVIA.Processing
Imports OBRIVIA.Processing.ProcessManager
Imports OBRIVIA.Security
Imports OBRIVIA.UI
Imports OBRIVIA.Utilities
Imports OBRIVIA.Utilities.General
Imports OBRIVIA.Utilities.General.Util
Imports OBRIVIA.Utilities.SQL
Imports OBRIVIA.Web

Imports ObriVia.SignalR.Events

''' <summary>
''' Shared process entry points with no instance state. Most take the current EntityObject and a
''' ProcessHelper named Ret, and report through it: Ret.Success, Ret.LastException for the caught
''' exception, and a Boolean return that matches Ret.Success. Output for the browser goes into
''' Ret.JSCode, Ret.SuccessMessage, Ret.WarningMessage or Ret.Data. The form-dependency functions
''' instead return a list of FormAction, or Nothing on error. UpdateImage, RemoveImage,
''' RemoveDocument and SendSelectedDocuments record the error in Ret and then rethrow it wrapped in
''' a LocalizedException.
''' </summary>
Public Class SysProcess

    ''' <summary>
    ''' Stores or clears the maintenance date in the system setting row and then broadcasts it to
    ''' all users through a SignalR event. A blank MaintenanceDate clears the value. Any other date
    ''' is first shifted by the whole-hour gap between the client's clock and server UTC.
    ''' </summary>
    Public Shared Function ToggleMaintenanceMode(ByVal Entity As OBRIVIA.Objects.EntityObject, ByVal MaintenanceDate As DateTime?, ByVal currentClientTime As DateTime?, ByRef Ret As OBRIVIA.Processing.ProcessManager.ProcessHelper) As Boolean
        Try
            Dim evh As New ObriVia.SignalR.Events.EventHelper
            evh.EventClass = EventHelper.eEventClass.Process
            evh.EventType = EventHelper.eEventType.Executed

            ' masterIdentity names the event the clients react to. detailIdentity carries the
            ' payload, which is the formatted maintenance date or Nothing.
            evh.masterIdentity = OBRIVIA_APP_MESSAGES.APP_MESSAGE_SHOW_SYSTEM_MESSAGE_EVENT

            Dim ObjSetting As OBRIVIA.Objects.EntityObject
            If OBRIVIA.Utilities.General.Util.IsBlank(MaintenanceDate) Then
                ' A blank date leaves detailIdentity as Nothing. That Nothing is what gets written
                ' into the setting below, and it also selects the disabling text for the snackbar.
                evh.detailIdentity = Nothing
            Else

                ' Now is converted to UTC, then formatted with one app format and parsed back with
                ' another. The client time gets the same string round trip two lines down.
                Dim dNow = Now
                dNow = dNow.ToUniversalTime()

                Dim stToUpdate = dNow.ToString(OBRIVIA_APP_SETTINGS.FAS_DATETIME_FULL_STRING_1)
                Dim UCTTime = DateTime.ParseExact(stToUpdate, OBRIVIA_APP_SETTINGS.FAS_DATETIME_FULL_STRING_4, Nothing)

                stToUpdate = CDate(currentClientTime).ToString(OBRIVIA_APP_SETTINGS.FAS_DATETIME_FULL_STRING_1)
                Dim UserDate = DateTime.ParseExact(stToUpdate, OBRIVIA_APP_SETTINGS.FAS_DATETIME_FULL_STRING_4, Nothing)

                ' HourDiff is the whole-hour gap from server UTC to the client's clock; UTC 10:00
                ' against a client 12:00 gives 2. currentClientTime must carry a value whenever
                ' MaintenanceDate is set. Reading .Value on an empty nullable throws, and the
                ' Catch then reports failure.
                Dim HourDiff As Integer = CInt(DateDiff(DateInterval.Hour, UCTTime, currentClientTime.Value))

                ' Subtracting HourDiff moves the client-entered date onto UTC. With HourDiff 2, a
                ' maintenance date entered as 18:00 is stored and broadcast as 16:00, in the app's
                ' date-time message format.
                evh.detailIdentity = CDate(MaintenanceDate).AddHours(HourDiff * -1).ToString(OBRIVIA_APP_MESSAGES.APP_MESSAGE_DATE_TIME_FORMAT)
            End If
            ' The setting row is loaded by the maintenance-date key with the caller's ConfToken.
            ' Its VALUE_1 field receives the date string, or Nothing when maintenance is being
            ' switched off.
            ObjSetting = New EntityObject(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_SYS_SETTING, OBRIVIA_APP_PARAMETERS.APP_PARAMETER_MAINTENANCE_DATE, Ret.ConfToken)
            ObjSetting(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_VALUE_1) = evh.detailIdentity
            ' The broadcast and the snackbar script happen only after the setting has been saved.
            ' When Update returns False, the setting's own LastException is handed back unchanged.
            If ObjSetting.Update(True, Nothing, Nothing) Then
                Call FireGenericAllUserEvent(evh)
                ' With a blank detail the snackbar template gets the disabling text. Otherwise it
                ' gets the date wrapped between two ENDING_CHAR marks, so a stored date D becomes
                ' ENDING_CHAR & D & ENDING_CHAR.
                Ret.JSCode = String.Format(OBRIVIA_APP_MESSAGES.APP_MESSAGE_SHOW_SNACKBAR, IIf(IsBlank(evh.detailIdentity), OBRIVIA_APP_MESSAGES.APP_MESSAGE_DISABLING_MAINTENANCE_MODE, OBRIVIA_APP_MESSAGES.APP_MESSAGE_ENDING_CHAR & evh.detailIdentity & OBRIVIA_APP_MESSAGES.APP_MESSAGE_ENDING_CHAR))
                Ret.Success = True
                Return True
            Else
                Ret.LastException = ObjSetting.LastException
                Ret.Success = False
                Return False
            End If
        Catch ex As Exception
            Ret.Success = False
            Ret.LastException = ex
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Refresh one User Screen
    ''' </summary>
    ''' <param name="Entity"></param>
    ''' <param name="UserName">User Name for Basic users or empty for Designer</param>
    ''' <param name="Ret"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function RefreshScreen(ByVal Entity As OBRIVIA.Objects.EntityObject, ByVal UserName As String, ByRef Ret As OBRIVIA.Processing.ProcessManager.ProcessHelper) As Boolean
        Try
            Dim evh As New ObriVia.SignalR.Events.EventHelper
            evh.EventClass = EventHelper.eEventClass.Process
            evh.EventType = EventHelper.eEventType.Executed

            evh.masterIdentity = OBRIVIA_APP_MESSAGES.APP_MESSAGE_REFRESH_SCREEN_EVENT

            ' A blank UserName broadcasts the refresh event to all users. Any other value sends it
            ' only to that user through FireGenericUserIDEvent. Either way the event carries
            ' nothing beyond its masterIdentity.
            If IsBlank(UserName) Then
                Call FireGenericAllUserEvent(evh)
            Else
                Call FireGenericUserIDEvent(evh, UserName)
            End If

            ' The only failure path is an exception. Success is set as soon as the event call
            ' returns.
            Ret.Success = True
            Return True
        Catch ex As Exception
            Ret.Success = False
            Ret.LastException = ex
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Save the API Auth Key and Key in DB as notification auth proof
    ''' </summary>
    ''' <param name="Entity"></param>
    ''' <param name="WebhookId">Key from current web-server</param>
    ''' <param name="Request">Clients current web info</param>
    ''' <param name="Ret"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function SaveObriviaAuth(ByVal Entity As OBRIVIA.Objects.EntityObject, ByVal WebhookId As String, ByVal Request As Object, ByRef Ret As OBRIVIA.Processing.ProcessManager.ProcessHelper) As Boolean
        ' Request is declared as Object, so its headers member is resolved by late binding at run
        ' time. An object without a usable headers indexer therefore fails with an exception that
        ' lands in the Catch.
        Dim Coll As OBRIVIA.Utilities.General.BaseCollection
        Try
            ' The key and expires headers are both mandatory. Each missing one raises its own
            ' ArgumentException, which the Catch copies into Ret.LastException.
            If IsBlank(Request.headers("key")) Then
                Throw New ArgumentException(OBRIVIA_APP_MESSAGES.APP_MESSAGE_STATUS_BEARER_AUTH_NO_KEY)
            End If
            If IsBlank(Request.headers("expires")) Then
                Throw New ArgumentException(OBRIVIA_APP_MESSAGES.APP_MESSAGE_STATUS_BEARER_AUTH_NO_EXPIRES)
            End If

            'Get Auth Settings Object
            Dim ObjAuthSettings As New EntityObject(OBRIVIA_APP_SETTINGS.FAS_BEARER_AUTH_SETTING, Ret.ConfToken)
            ' The DataManager is built from the ConfToken's own connection string and database
            ' type, not from a named connection.
            Dim DataManager As New OBRIVIA.Data.DataManager(Ret.ConfToken.ConfConnString, Ret.ConfToken.ConfDBType)
            Coll = New OBRIVIA.Utilities.General.BaseCollection
            ' The User header becomes the row id and the setting name is fixed to the bearer
            ' marker. The stored procedure decides how a row already present for that id is
            ' handled.
            Coll.Add(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_ID, Request.headers("User"))
            Coll.Add(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_SETTING_NAME, OBRIVIA_APP_MESSAGES.APP_MESSAGE_AUTH_BEARER)
            Coll.Add(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_AUTH_KEY, Request.headers("key"))
            Coll.Add(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_VALUE_2, Request.headers("type"))
            Coll.Add(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_VALUE_3, DBNull.Value)
            Coll.Add(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_VALUE_4, DBNull.Value)
            ' VALUE_5 holds an absolute expiry: the expires header is taken as a number of seconds
            ' and added to the server's local Now. For example, expires 3600 received at 10:00
            ' stores 11:00. A non-numeric header makes the late-bound conversion throw.
            Coll.Add(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_VALUE_5, DateAdd(DateInterval.Second, Request.headers("expires"), Now))
            ' WebhookId goes into the apps-name column, so each stored key is tied to the
            ' WebhookId given by the caller.
            Coll.Add(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_APPS_NAME, WebhookId)
            DataManager.ExecuteStored(OBRIVIA_PROCEDURES.OBRIVIA_SP_INSERT_REPLACE_REQUEST_AUTH, Coll)

            ' Errors from ExecuteStored are detected through the manager's LastException.
            ' Rethrowing it here jumps to the Catch, so the notification below is skipped when the
            ' row was not written.
            If Not DataManager.LastException Is Nothing Then
                Throw DataManager.LastException
            End If

            ' After the row is saved, the user named in the User header receives an Info event.
            ' Its sender dictionary holds the webhook id and the key, under the
            ' update-webhook-configuration event name.
            Dim Sender As New ObriVia.SignalR.Events.EventHelper(EventHelper.eEventClass.Process, EventHelper.eEventType.Info)
            Dim Info As New Dictionary(Of String, Object)
            Info.Add(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_APPS_NAME, WebhookId)
            Info.Add(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_AUTH_KEY, Request.headers("key"))
            Sender.sender = Info
            Sender.masterIdentity = OBRIVIA_APP_MESSAGES.APP_GO_UPDATE_WEBHOOK_CONFIGURATION
            FireGenericUserIDEvent(Sender, Request.headers("User"))
            Ret.Success = True

        Catch ex As Exception
            Ret.Success = False
            Ret.LastException = ex
        End Try

        ' Both the Try path and the Catch set Ret.Success, so it is read back here. It is True
        ' only when the row was written and the event call returned without an exception.
        Return Ret.Success
    End Function
    ''' <summary>
    ''' Reload cache.
    ''' </summary>
    ''' <param name="Entity">Entity.</param>
    ''' <param name="Ret">ProcessHelper.</param>
    Public Shared Function ReloadCache(ByVal Entity As OBRIVIA.Objects.EntityObject, ByRef Ret As OBRIVIA.Processing.ProcessManager.ProcessHelper) As Boolean
        Try
            ' Clears the shared cache first and then the session store. ChangeCurrentUserLang and
            ' ChangeCurrentUserMode call this after their SQL update, passing a throwaway
            ' ProcessHelper.
            Call MyCache.Clear()
            Call MySession.Clear()
            Ret.Success = True
            ' This success message is the only thing that sets ReloadCache apart from
            ' ReloadQuietCache.
            Ret.SuccessMessage = OBRIVIA_APP_MESSAGES.APP_MESSAGE_RELOAD_CACHE
            Return True
        Catch ex As Exception
            Ret.Success = False
            Ret.LastException = ex
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Reload cache quiet (no return).
    ''' </summary>
    ''' <param name="Entity">Entity.</param>
    ''' <param name="Ret">ProcessHelper.</param>
    Public Shared Function ReloadQuietCache(ByVal Entity As OBRIVIA.Objects.EntityObject, ByRef Ret As OBRIVIA.Processing.ProcessManager.ProcessHelper) As Boolean
        Try
            ' Clears the same two stores as ReloadCache but leaves Ret.SuccessMessage untouched,
            ' so the caller has no extra text to report.
            Call MyCache.Clear()
            Call MySession.Clear()
            Ret.Success = True
            Return True
        Catch ex As Exception
            Ret.Success = False
            Ret.LastException = ex
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Change defaultVariables.
    ''' </summary>
    ''' <param name="Entity">Entity.</param>
    ''' <param name="Ret">ProcessHelper.</param>
    Public Shared Function UpdateContextVar(ByVal Entity As OBRIVIA.Objects.EntityObject, ByVal contextName As String, ByVal Value As String, ByRef Ret As OBRIVIA.Processing.ProcessManager.ProcessHelper) As Boolean
        Try
            ' The user's DefaultVars dictionary is changed in place. The Dictionary indexer setter
            ' overwrites an existing contextName and adds a missing one, so both cases succeed.
            ' The stored value is always the string passed in.
            CType(Ret.ConfToken.UserSecurity.DefaultVars, Dictionary(Of String, Object))(contextName) = Value
            ' The script carries the new value to the client. With contextName Lang and Value en,
            ' the result is UPDATE_CONTEXT_VAR & Lang & GO_SEPARATOR & en & ENDING_CHAR. Both
            ' parts are concatenated exactly as given.
            Ret.JSCode = OBRIVIA_APP_MESSAGES.APP_MESSAGE_GO_UPDATE_CONTEXT_VAR + contextName + OBRIVIA_APP_MESSAGES.APP_MESSAGE_GO_SEPARATOR + Value + OBRIVIA_APP_MESSAGES.APP_MESSAGE_ENDING_CHAR
            Ret.Success = True
            Return True
        Catch ex As Exception
            Ret.Success = False
            Ret.LastException = ex
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Clone Dev Object.
    ''' </summary>
    ''' <param name="Entity">Entity.</param>
    ''' <param name="Ret">ProcessHelper.</param>
    Public Shared Function CloneObject(ByVal Entity As OBRIVIA.Objects.EntityObject,
                                       ByRef Ret As OBRIVIA.Processing.ProcessManager.ProcessHelper,
                                       ByVal ObjID As String,
                                       ByVal NewObjID As String,
                                       ByVal NewObjDescrip As String,
                                       ByVal NewCollectionID As String,
                                       ByVal NewCollectionDescrip As String,
                                       ByVal Relationships As Boolean,
                                       ByVal Properties As Boolean,
                                       ByVal PropertiesDependencies As Boolean,
                                       ByVal Views As Boolean,
                                       ByVal Templates As Boolean,
                                       ByVal Presets As Boolean,
                                       ByVal Search As Boolean,
                                       ByVal ImageSettings As Boolean,
                                       ByVal DocumentSettings As Boolean) As Boolean
        Dim Coll As OBRIVIA.Utilities.General.BaseCollection
        Try

            Coll = New BaseCollection

            ' OID names the source object. ONID and NODID carry the new object's id and
            ' description, and CID and CDESCRIPT its collection. Each Boolean flag then goes into
            ' its own parameter, and the stored procedure decides what each flag makes it copy.
            Coll.Add(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_OID, ObjID)
            Coll.Add(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_ONID, NewObjID)
            Coll.Add(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_NODID, NewObjDescrip)
            Coll.Add(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_CID, NewCollectionID)
            Coll.Add(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_CDESCRIPT, NewCollectionDescrip)
            Coll.Add(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_REL, Relationships)
            Coll.Add(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_PRO, Properties)
            Coll.Add(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_PROD, PropertiesDependencies)
            Coll.Add(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_VIE, Views)
            Coll.Add(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_TEMPL, Templates)
            Coll.Add(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_SEA, Search)
            Coll.Add(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_SIS, ImageSettings)
            Coll.Add(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_SDS, DocumentSettings)
            ' A False return means the clone procedure failed. Its exception is taken from the
            ' entity's DataManager, and the caches are left as they were.
            If Not Entity.DataManager.ExecuteStored(OBRIVIA_QUERIES.OBRIVIA_SP_CLONE_PROCESS, Coll) Then
                Ret.Success = False
                Ret.LastException = Entity.DataManager.LastException
                Return False
            End If

            ' The cache and session are cleared only after a successful clone, so cached object
            ' configuration is dropped only once the new object exists in the database.
            Call MyCache.Clear()
            Call MySession.Clear()

            ' The script reloads the configuration of NewObjID, which is placed between the two
            ' reload message fragments.
            Ret.JSCode = OBRIVIA_APP_MESSAGES.ASP_MESSAGE_GO_RELOAD_OBJECT_CONFIGURATION + NewObjID + OBRIVIA_APP_MESSAGES.ASP_MESSAGE_GO_RELOAD_OBJECT_2
            Ret.Success = True
            Ret.SuccessMessage = OBRIVIA_APP_MESSAGES.APP_MESSAGE_OBJECT_ALREADY_CLONED
            Return True
        Catch ex As Exception
            Ret.Success = False
            Ret.LastException = ex
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Test process for unit tests.
    ''' </summary>
    ''' <param name="Entity">Entity.</param>
    ''' <param name="Ret">ProcessHelper.</param>
    Public Shared Function Gipe_Test_Add3(ByVal Entity As OBRIVIA.Objects.EntityObject, ByRef FirstNumber As Decimal, ByRef Ret As OBRIVIA.Processing.ProcessManager.ProcessHelper) As Boolean
        Try
            ' FirstNumber is passed ByRef, so the caller's own variable changes, for example from
            ' 4.5 to 7.5. Only a value near Decimal.MaxValue would overflow, and the
            ' OverflowException would land in the Catch.
            FirstNumber += 3
            Ret.Success = True
            Return True
        Catch ex As Exception
            Ret.Success = False
            Ret.LastException = ex
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Change profile for admin.
    ''' </summary>
    ''' <param name="Entity">Entity.</param>
    ''' <param name="Ret">ProcessHelper.</param>
    Public Shared Function ChangeAdminProfile(ByVal Entity As OBRIVIA.Objects.EntityObject, ByVal NewProfile As String, ByRef Ret As OBRIVIA.Processing.ProcessManager.ProcessHelper) As Boolean
        Try
            ' The profile is switched on the live UserSecurity held by Ret.ConfToken, so the
            ' change applies to the current session. Success is reported whenever ChangeProfile
            ' returns without throwing.
            Ret.ConfToken.UserSecurity.ChangeProfile(NewProfile)
            Ret.Success = True
            Ret.SuccessMessage = OBRIVIA_APP_MESSAGES.APP_MESSAGE_PROFILE_CHANGED
            Dim ApplicationDir = System.Web.Hosting.HostingEnvironment.ApplicationPhysicalPath
            ' The script reloads the entity screen starting from the root, so the page is rebuilt
            ' after the profile switch.
            Ret.JSCode = OBRIVIA_APP_MESSAGES.APP_MESSAGE_RELOAD_ENTITY_SCREEN_FROM_ROOT
            Return True
        Catch ex As Exception
            Ret.Success = False
            Ret.LastException = ex
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Change Lang of actual user.
    ''' </summary>
    ''' <param name="Entity">Entity.</param>
    ''' <param name="Ret">ProcessHelper.</param>
    Public Shared Function ChangeCurrentUserLang(ByVal Entity As OBRIVIA.Objects.EntityObject, ByVal NewCultureId As String, ByRef Ret As OBRIVIA.Processing.ProcessManager.ProcessHelper) As Boolean
        Dim DM As OBRIVIA.Data.DataManager
        ' A fresh DataManager on the named data connection is opened for this one update. The
        ' Finally closes it on both the success path and the error path.
        DM = New OBRIVIA.Data.DataManager(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_DATA_CONNECTION_STRING, False, Nothing)
        Try
            ' Single quotes in the culture id are doubled before it is formatted into the SQL
            ' text, so ab'c is sent as ab''c. The user id comes from the session token.
            DM.ExecuteSql(String.Format(OBRIVIA_QUERIES.OBRIVIA_SQL_UPDATE_USER_LANG, Replace(NewCultureId, "'", "''"), Ret.ConfToken.UserSecurity.UserId))
            Dim Retorno = New OBRIVIA.Processing.ProcessManager.ProcessHelper
            ' ReloadCache gets its own ProcessHelper, so its success message cannot overwrite the
            ' language-changed message set on Ret just below.
            Call ReloadCache(Nothing, Retorno)
            Ret.Success = True
            Ret.SuccessMessage = OBRIVIA_APP_MESSAGES.APP_MESSAGE_LANGUAGE_CHANGED
            Ret.JSCode = OBRIVIA_APP_MESSAGES.APP_MESSAGE_RELOAD_ENTITY_SCREEN
            Return True
        Catch ex As Exception
            Ret.Success = False
            Ret.LastException = ex
            Return False
        Finally
            DM.Close()
        End Try
    End Function
    ''' <summary>
    ''' Change actual user into producer or designer mode.
    ''' </summary>
    ''' <param name="Entity">Entity.</param>
    ''' <param name="Ret">ProcessHelper.</param>
    Public Shared Function ChangeCurrentUserMode(ByVal Entity As OBRIVIA.Objects.EntityObject, ByRef Ret As OBRIVIA.Processing.ProcessManager.ProcessHelper) As Boolean
        Dim DM As OBRIVIA.Data.DataManager
        DM = New OBRIVIA.Data.DataManager(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_DATA_CONNECTION_STRING, False, Nothing)
        Try
            ' The current mode is read from the database, not from the session, so the toggle
            ' below always starts from the stored value.
            Dim CurrentMode = DM.GetValue(String.Format(OBRIVIA_QUERIES.OBRIVIA_SQL_GET_USER_MODE, Ret.ConfToken.UserSecurity.UserId)).ToString
            ' The mode toggles. A blank stored mode becomes the developer marker, and any
            ' non-blank value becomes empty, so two calls in a row bring the user back to the
            ' starting mode.
            If IsBlank(CurrentMode) Then
                CurrentMode = OBRIVIA_APP_MESSAGES.APP_MESSAGE_AS_DEVELOPER
            Else
                CurrentMode = OBRIVIA_APP_MESSAGES.APP_MESSAGE_EMPTY
            End If
            ' The new mode is always one of the two app constants, and it is formatted together
            ' with the session user id into the update statement.
            DM.ExecuteSql(String.Format(OBRIVIA_QUERIES.OBRIVIA_SQL_UPDATE_USER_MODE, CurrentMode, Ret.ConfToken.UserSecurity.UserId))
            Dim Retorno = New OBRIVIA.Processing.ProcessManager.ProcessHelper
            ' After the update, the cache and session are cleared and the screen is reloaded, so
            ' the page is rebuilt under the new mode.
            Call ReloadCache(Nothing, Retorno)
            Ret.Success = True
            Ret.JSCode = OBRIVIA_APP_MESSAGES.APP_MESSAGE_RELOAD_ENTITY_SCREEN
            Return True
        Catch ex As Exception
            Ret.Success = False
            Ret.LastException = ex
            Return False
        Finally
            DM.Close()
        End Try
    End Function
    ''' <summary>
    ''' Fills the missing translation entries for culture Lang through the GoogleTranslate helper
    ''' and reports how many were filled. OriginId is passed through unchanged.
    ''' </summary>
    Public Shared Function TranslateTo(ByVal Entity As OBRIVIA.Objects.EntityObject, ByVal Lang As String, ByRef Ret As OBRIVIA.Processing.ProcessManager.ProcessHelper, ByVal OriginId As Integer) As Boolean
        Try
            Dim CountTranslated As Integer = 0
            ' The API key is read from the app settings dictionary. A missing key makes Item throw
            ' KeyNotFoundException, which ends in the Catch. The helper returns a count of
            ' translated entries.
            CountTranslated = GoogleTranslate.TranslateAllEmptyEntriesForCulture(Lang, CType(Config.AppSettings, Dictionary(Of String, Config.Setting)).Item(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_GOOGLE_API_KEY).Value.ToString, OriginId)
            Ret.Success = True
            ' The count fills placeholder {0} of the TRANSLATION_DONE template; for example, 12
            ' entries produce the template text with 12 in place of {0}.
            Ret.SuccessMessage = String.Format(OBRIVIA_APP_MESSAGES.APP_MESSAGE_TRANSLATION_DONE, CountTranslated)
            Return True
        Catch ex As Exception
            Ret.Success = False
            Ret.LastException = ex
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Blocks the thread that calls it for about 61 seconds. The loop runs from 0 to 60 inclusive,
    ''' sleeping 1000 ms on each pass.
    ''' </summary>
    Public Shared Sub FuncionAsincrona()
        For ContFA = 0 To 60
            Thread.Sleep(1000)
        Next
    End Sub

    ''' <summary>
    ''' UpdateObj.
    ''' </summary>
    ''' <param name="Entity">Entity.</param>
    ''' <param name="Ret">ProcessHelper.</param>
    Public Shared Function UpdateObj(ByVal Entity As OBRIVIA.Objects.EntityObject, ByVal Ret As OBRIVIA.Processing.ProcessManager.ProcessHelper) As Boolean
        Try
            ' Without update rights the call stops here and returns False, with a critical
            ' no-update-permission exception placed in Ret.LastException.
            If Not Entity.CanUpdate Then
                Ret.LastException = New OBRIVIA.Exceptions.LocalizedException(APP_MSG_NO_UPD_PERMITS, Exceptions.LocalizedException.SeverityTypes.Critic, Nothing)
                Return False
            End If

            If Entity.UpdateProcess(ObjectSettings.eUpdateType.Standard, OBRIVIA_APP_MESSAGES.APP_MESSAGE_EMPTY) Then
                ' Task.Run starts myAsyncFunction on a thread-pool thread, and this method does
                ' not wait for it. Success is reported right away while the background task is
                ' still sleeping.
                System.Threading.Tasks.Task.Run(Sub() myAsyncFunction())
                Ret.Success = True
                Return True
            Else
                Ret.Success = False
                Ret.LastException = Entity.LastException
                Return False
            End If
        Catch ex As Exception
            Ret.Success = False
            Ret.LastException = ex
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Same loop as FuncionAsincrona: 61 sleeps of 1000 ms, about one minute in all. Here it runs
    ''' on the pool thread started by UpdateObj.
    ''' </summary>
    Public Shared Sub myAsyncFunction()
        For ContFA = 0 To 60
            Thread.Sleep(1000)
        Next
    End Sub

    ''' <summary>
    ''' Translate text only.
    ''' </summary>
    ''' <param name="Entity">Entity.</param>
    ''' <param name="Text">Text to translate.</param>
    ''' <param name="Lang">Language.</param>
    ''' <param name="Ret">ProcessHelper.</param>
    Public Shared Function TranslateTextTo(ByVal Entity As OBRIVIA.Objects.EntityObject, ByVal Text As String, ByVal Lang As String, ByRef Ret As OBRIVIA.Processing.ProcessManager.ProcessHelper) As Boolean
        Try
            ' An empty Text returns False at once and leaves Ret untouched. In that case
            ' Ret.Success keeps whatever value it had before the call.
            If Text = OBRIVIA_APP_MESSAGES.APP_MESSAGE_EMPTY Then
                Return False
            End If
            ' TranslateText takes a list, so the single text is wrapped in a one-item list. Its
            ' result goes into Ret.JSCode as the value handed back to the client.
            Dim String2Trad As List(Of String) = New List(Of String)
            String2Trad.Add(Text)
            Ret.JSCode = OBRIVIA.Localization.GoogleTranslate.TranslateText(String2Trad, Lang, CType(Config.AppSettings, Dictionary(Of String, Config.Setting)).Item(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_GOOGLE_API_KEY).Value.ToString)
            Ret.Success = True
            Return True
        Catch ex As Exception
            Ret.Success = False
            Ret.LastException = ex
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Insert or update an object.
    ''' </summary>
    ''' <param name="Entity">Entity.</param>
    ''' <param name="Ret">ProcessHelper.</param>
    Public Shared Function InsertOrUpdateProcess(ByVal Entity As OBRIVIA.Objects.EntityObject, ByRef Ret As OBRIVIA.Processing.ProcessManager.ProcessHelper) As Boolean
        Try
            ' Only a user in designer mode may save processes. Anyone else gets a critical
            ' no-dev-mode exception and the call returns False before anything is written.
            If Not Ret.ConfToken.UserSecurity.IsDesigner Then
                Ret.LastException = New OBRIVIA.Exceptions.LocalizedException(OBRIVIA_APP_MESSAGES.APP_MSG_NO_DEV_MODE, Exceptions.LocalizedException.SeverityTypes.Critic, Nothing)
                Return False
            End If

            'When saving a process of type Function (6) with code, its assembly is generated
            If Entity(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_PROCESS_TYPE) = 6 And Not IsBlank(Entity(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_CODE)) Then
                ' The assembly is generated before the insert or update. If generation throws, the
                ' Catch reports it and the process row is not saved. And does not short-circuit,
                ' so the code field is also checked for other process types.
                Call ProcessManager.generateAssemblyFromCode(CStr(Entity(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_CODE)), Ret.ConfToken.MapPath(APP_PARAMETER_OBRIVIA_ASSEMBLIES_PATH))
            End If

            ' A new entity needs insert rights and goes through InsertProcess with its own table
            ' name. An existing one needs update rights and goes through UpdateProcess. In both
            ' cases a False result copies the entity's LastException into Ret.
            If Entity.IsNew Then
                If Not Entity.CanInsert Then
                    Ret.LastException = New OBRIVIA.Exceptions.LocalizedException(APP_MSG_NO_INS_PERMITS, Exceptions.LocalizedException.SeverityTypes.Critic, Nothing)
                    Return False
                End If
                If Not Entity.InsertProcess(Entity.TableName, ObjectSettings.eUpdateType.Standard, OBRIVIA_APP_MESSAGES.APP_MESSAGE_EMPTY) Then
                    Ret.Success = False
                    Ret.LastException = Entity.LastException
                    Return False
                End If
            Else
                If Not Entity.CanUpdate Then
                    Ret.LastException = New OBRIVIA.Exceptions.LocalizedException(APP_MSG_NO_UPD_PERMITS, Exceptions.LocalizedException.SeverityTypes.Critic, Nothing)
                    Return False
                End If
                If Not Entity.UpdateProcess(ObjectSettings.eUpdateType.Standard, OBRIVIA_APP_MESSAGES.APP_MESSAGE_EMPTY) Then
                    Ret.Success = False
                    Ret.LastException = Entity.LastException
                    Return False
                End If
            End If
            Ret.Success = True
            Return Ret.Success
        Catch ex As Exception
            Ret.Success = False
            Ret.LastException = ex
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Create Dev Process Parameters to the datamodel for JS StandardProcess Definition.
    ''' </summary>
    ''' <param name="Entity">Entity.</param>
    ''' <param name="Ret">Process helper.</param>
    Public Shared Function CreateProcessParameters(ByVal Entity As OBRIVIA.Objects.EntityObject, ByRef Ret As OBRIVIA.Processing.ProcessManager.ProcessHelper) As Boolean
        Try
            ' The parameter list is produced by the same ProcessManager routine used when a
            ' standard process runs. The resulting parameter definitions therefore match what a
            ' run of that process would expect.
            Dim Translator As New OBRIVIA.Localization.Translator
            'Load JS Parameters using the same code that is used to create standard process.
            'Just reuse that code.
            Dim PM As New ProcessManager(Entity(APP_PARAMETER_OBJECT_NAME).ToString, Entity.ConfToken)
            ' GetParamList fills Coll with the process's parameters, reading its assembly from the
            ' mapped assemblies path. A False result leads to the no-DLL error in the Else branch.
            Dim Coll As New OBRIVIA.Utilities.General.BaseCollection
            If PM.GetParamList(Coll, Ret.ConfToken.MapPath(APP_PARAMETER_OBRIVIA_ASSEMBLIES_PATH)) Then
                ' The process-owner entry is removed before saving, so it is not stored as a
                ' parameter row.
                If Coll.ContainsKey(APP_PARAMETER_PROCESS_OWNER) Then Coll.Remove(APP_PARAMETER_PROCESS_OWNER)
                ' The process type is read from the entity, converted through its string form to
                ' Integer, and cast to eProcessType. The connection id comes from the
                ' ProcessManager's own config.
                saveProcessParamTable(Entity(APP_PARAMETER_OBJECT_NAME).ToString, Coll, CType(CInt(Entity(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_PROCESS_TYPE).ToString), OBRIVIA.Objects.Settings.eProcessType), PM.Config.ConnStringId, Entity.ConfToken)
                Ret.Success = True
                ' The saved message is formatted with the number of parameters left after the
                ' owner was removed; three remaining parameters give 3.
                Ret.SuccessMessage = String.Format(APP_MESSAGE_PARAMETER_SAVED, Coll.Count)
            Else
                Ret.Success = False
                Ret.LastException = New OBRIVIA.Exceptions.LocalizedException(APP_MESSAGE_PARAMETER_NO_DLL, OBRIVIA.Exceptions.LocalizedException.SeverityTypes.Critic, Nothing)
            End If
            ' True is returned on both branches. Only Ret.Success tells the caller whether any
            ' parameters were saved.
            Return True
        Catch ex As Exception
            Ret.Success = False
            Ret.LastException = ex
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Writes one parameter-definition row per BasicParam in Coll, creating missing rows and
    ''' refreshing existing ones. Unlike the public functions, it reports failure by throwing rather
    ''' than through a ProcessHelper.
    ''' </summary>
    Private Shared Sub saveProcessParamTable(ByVal processName As String, ByVal Coll As OBRIVIA.Utilities.General.BaseCollection, ByVal ProcessType As OBRIVIA.Objects.Settings.eProcessType, ByVal ConnStringId As String, ByVal ConfToken As OBRIVIA.Configuration.Tokens.ConfToken)
        ' A collection that is Nothing or empty writes nothing and raises no error.
        If Not Coll Is Nothing AndAlso Coll.Count > 0 Then
            Try
                ' pCount becomes the ORDER of each row and grows only after a successful save.
                ' Since any failure throws, it always equals the item's position, so parameters A,
                ' B and C get 0, 1 and 2.
                Dim pCount As Integer = 0
                For Each item As OBRIVIA.Processing.ProcessManager.BasicParam In Coll.Values
                    Dim LastParam As Boolean = False
                    ' LastParam is True only for the item whose Name equals the key of the last
                    ' entry in Coll. It is passed as the first argument of Insert or Update, so in
                    ' a normal run only the final row gets True. Item names must match their keys
                    ' for this to hold.
                    If item.Name = System.Linq.Enumerable.Last(Coll).Key Then LastParam = True
                    ' The row is loaded by a key built from processName and the parameter name.
                    ' IsNew decides between the full insert and the partial update below.
                    Dim Entity As New OBRIVIA.Objects.EntityObject(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_STANDARD_PROCESS_PARAMETERS, String.Format(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_PROCESS_WITH_STANDARD_PARAMS_ITEM, processName, item.Name), ConfToken)

                    If Entity.IsNew Then
                        'Always set when we are changing the form and no ID provided (other case we are duplicating register)
                        'Both cases have no owner
                        Entity(APP_PARAMETER_OBJECT_NAME) = processName
                        ' The connection id is written only when one was supplied; otherwise the
                        ' field is left unset.
                        If Not IsBlank(ConnStringId) Then Entity(APP_PARAMETER_CONNECTION_ID) = ConnStringId
                        Entity(APP_PARAMETER_PARAMETER_NAME) = item.Name
                        Entity(APP_PARAMETER_DATA_TYPE) = item.ParamType
                        Entity(APP_PARAMETER_MAX_LENGTH) = 0
                        Entity(APP_PARAMETER_ORDER) = pCount
                        ' A new row gets a full definition: TYPE_ID 4, history kept, max length 0,
                        ' caption equal to the name, required, not unique. The item's ControlType
                        ' is stored in the PROCESS_TYPE field.
                        Entity(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_TYPE_ID) = 4
                        Entity(APP_PARAMETER_KEEP_HISTORY) = 1
                        Entity(APP_PARAMETER_CAPTION) = item.Name
                        Entity(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_PROCESS_TYPE) = item.ControlType
                        Entity(APP_PARAMETER_UNIQUE_KEY) = False
                        Entity(APP_PARAMETER_REQUIRED) = True
                        ' If Insert fails, the entity's exception is wrapped with the upper-cased
                        ' parameter name as the message argument. The outer Catch then wraps it
                        ' once more.
                        If Entity.Insert(LastParam, Nothing, Nothing) Then
                            pCount += 1
                        Else
                            Throw New OBRIVIA.Exceptions.LocalizedException(Entity.LastException, APP_MESSAGE_PROCESS_WITH_PARAMS_ITEM_INSERTED, New String() {item.Name.ToUpper})
                        End If

                    Else
                        'When adding / removing a paramerter to a custom process.
                        Entity(APP_PARAMETER_DATA_TYPE) = item.ParamType
                        ' An existing row gets only its data type, length, order, TYPE_ID and
                        ' history flag refreshed. The caption, required flag, unique flag and
                        ' control type stay as stored.
                        Entity(APP_PARAMETER_MAX_LENGTH) = 0
                        Entity(APP_PARAMETER_ORDER) = pCount
                        Entity(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_TYPE_ID) = 4
                        Entity(APP_PARAMETER_KEEP_HISTORY) = 1

                        If Entity.Update(LastParam, Nothing, Nothing) Then
                            pCount += 1
                        Else
                            Throw New OBRIVIA.Exceptions.LocalizedException(Entity.LastException, APP_MESSAGE_PROCESS_WITH_PARAMS_ITEM_INSERTED, New String() {item.Name.ToUpper})
                        End If
                    End If
                Next
            Catch ex As Exception
                ' Every failure leaves through this wrap, so callers see a single critical
                ' LocalizedException with the detail in its inner exception. Rows saved before the
                ' failing one are not reverted here.
                Throw New OBRIVIA.Exceptions.LocalizedException(ex, APP_MSG_UNKW_ERROR_SAVE_PARAM, OBRIVIA.Exceptions.LocalizedException.SeverityTypes.Critic, Nothing)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Update media info on the file storage setting.
    ''' </summary>
    ''' <param name="Entity">Entity to apply the action.</param>
    Public Shared Function UpdateImage(ByVal Entity As OBRIVIA.Objects.EntityObject, ByRef Ret As OBRIVIA.Processing.ProcessManager.ProcessHelper) As Boolean
        Try
            ' Without update rights the function returns False without setting any exception in
            ' Ret.
            If Entity.CanUpdate Then
                'Actualitzar informacio algun camp de la configuracio de l'objecte.
                Dim ObjectName = Replace(Entity(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_OBJECT).ToString, "'", "''")
                ' Object, property and image names have their single quotes doubled, because all
                ' three are formatted into the SQL statements below.
                Dim PropertyName = Replace(Entity(OBRIVIA_FO_PROPERTY_OBJECT_NAME).ToString, "'", "''")
                Dim KV_ImageName = Replace(Entity(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_IMAGE_NAME).ToString, "'", "''")
                ' OldListOrder and oldVisible are the values on the entity being saved.
                ' DBListOrder and DBVisible come from the gallery queries, which run before
                ' UpdateProcess. Convert.ToInt16 throws OverflowException for values above 32767.
                Dim OldListOrder = Convert.ToInt16(Entity(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_LIST_ORDER))
                Dim oldVisible = Convert.ToBoolean(Entity(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_IMAGE_IS_VISIBLE))
                Dim DBListOrder As Short = Convert.ToInt16(Entity.DataManager.GetValue(String.Format(OBRIVIA_QUERIES.OBRIVIA_SQL_GET_GALLERY_LIST_ORDER, ObjectName)))
                Dim DBVisible As Boolean = Convert.ToBoolean(Entity.DataManager.GetValue(String.Format(OBRIVIA_QUERIES.OBRIVIA_SQL_GET_GALLERY_IS_VISIBLE, ObjectName)))

                If Entity.UpdateProcess(ObjectSettings.eUpdateType.Standard, Nothing) Then
                    ' When the entity's visibility matches the database nothing else happens. If
                    ' the entity is visible and the database is not, VISIBLE_1 runs. In the
                    ' opposite case VISIBLE_2 runs only when the next-list-order query returns 0.
                    If oldVisible = DBVisible Then
                        'Dont do anything
                    Else
                        If oldVisible Then
                            Entity.DataManager.ExecuteSql(String.Format(OBRIVIA_QUERIES.OBRIVIA_SQL_UPDATE_IMAGE_SETTING_VISIBLE_1, PropertyName, KV_ImageName, ObjectName))
                        Else
                            'First get the next image list order.
                            If Convert.ToInt16(Entity.DataManager.GetValue(String.Format(OBRIVIA_QUERIES.OBRIVIA_SQL_GET_GALLERY_NEXT_LIST_ORDER, PropertyName, KV_ImageName))) = 0 Then
                                Entity.DataManager.ExecuteSql(String.Format(OBRIVIA_QUERIES.OBRIVIA_SQL_UPDATE_IMAGE_SETTING_VISIBLE_2, PropertyName, KV_ImageName, ObjectName))
                            End If
                        End If
                    End If
                    ' A changed order picks a direction and a range, with the lower number always
                    ' first. Entity 2 against stored 5 gives MOVING_BACKWARD and 2 MOVING_TO 5.
                    ' Entity 5 against stored 2 gives MOVING_FORWARD and the same range, 2
                    ' MOVING_TO 5.
                    If Not OldListOrder = DBListOrder Then
                        Dim Move As String
                        Dim message As String
                        If OldListOrder < DBListOrder Then
                            Move = OBRIVIA_APP_MESSAGES.APP_MESSAGE_MOVING_BACKWARD
                            message = OldListOrder & OBRIVIA_APP_MESSAGES.APP_MESSAGE_MOVING_TO & DBListOrder
                        Else
                            Move = OBRIVIA_APP_MESSAGES.APP_MESSAGE_MOVING_FORWARD
                            message = DBListOrder & OBRIVIA_APP_MESSAGES.APP_MESSAGE_MOVING_TO & OldListOrder
                        End If
                        ' The direction, property, image, object and range are formatted into a
                        ' single update statement in that order.
                        Entity.DataManager.ExecuteSql(String.Format(OBRIVIA_QUERIES.OBRIVIA_SQL_UPDATE_IMAGE_SETTING_LIST_ORDER, Move, PropertyName, KV_ImageName, ObjectName, message))
                    End If
                    Ret.Success = True
                    Return True
                Else
                    Ret.Success = False
                    Return False
                End If
            Else
                Ret.Success = False
                Return False
            End If
        Catch ex As Exception
            ' Unlike most functions here, the error is recorded in Ret and then rethrown wrapped
            ' in a critical LocalizedException, so the caller receives an exception rather than
            ' False.
            Ret.Success = False
            Ret.LastException = ex
            Throw New OBRIVIA.Exceptions.LocalizedException(ex, APP_MESSAGE_DYNAMIC_CODE_ERROR_UPDATE_IMAGE, Exceptions.LocalizedException.SeverityTypes.Critic, Nothing)
        End Try
    End Function

    ''' <summary>
    ''' Resets Flex settings for Image and its depending stuff.
    ''' </summary>
    ''' <param name="Entity">Entity to apply the action.</param>
    Public Shared Function RemoveImage(ByVal Entity As OBRIVIA.Objects.EntityObject, ByVal Ret As OBRIVIA.Processing.ProcessManager.ProcessHelper) As Boolean
        Try
            ' The removal itself is done by ImageManager, using the object name and the property
            ' name. Errors are recorded and rethrown in the same way as in UpdateImage.
            ImageManager.RemoveImage(Entity(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_OBJECT).ToString, Entity(OBRIVIA_FO_PROPERTY_OBJECT_NAME).ToString)
            Ret.Success = True
            Return True
        Catch ex As Exception
            Ret.Success = False
            Ret.LastException = ex
            Throw New OBRIVIA.Exceptions.LocalizedException(ex, OBRIVIA_APP_MESSAGES.APP_MESSAGE_DYNAMIC_CODE_ERROR_REMOVE_IMAGE, Exceptions.LocalizedException.SeverityTypes.Critic, Nothing)
        End Try
    End Function

    ''' <summary>
    ''' Resets Flex settings for Document and its depending stuff.
    ''' </summary>
    ''' <param name="Entity">Entity to apply the action.</param>
    Public Shared Function RemoveDocument(ByVal Entity As OBRIVIA.Objects.EntityObject, ByVal Ret As OBRIVIA.Processing.ProcessManager.ProcessHelper) As Boolean
        Try
            ' DocumentManager receives the files location, the property name, and the document
            ' name taken from the IMAGE_NAME field.
            DocumentManager.RemoveDocument(Entity(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_FILES_LOCATION).ToString, Entity(OBRIVIA_FO_PROPERTY_OBJECT_NAME).ToString, Entity(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_IMAGE_NAME).ToString)
            Ret.Success = True
            Return True
        Catch ex As Exception
            Ret.Success = False
            Ret.LastException = ex
            Throw New OBRIVIA.Exceptions.LocalizedException(ex, OBRIVIA_APP_MESSAGES.APP_MESSAGE_DYNAMIC_CODE_ERROR_REMOVE_IMAGE, Exceptions.LocalizedException.SeverityTypes.Critic, Nothing)
        End Try
    End Function

    ''' <summary>
    ''' Sends the Selected documents via email.
    ''' </summary>
    ''' <param name="CC">Copy to user.</param>
    Public Shared Function SendSelectedDocuments(ByRef Ret As OBRIVIA.Processing.ProcessManager.ProcessHelper, ByVal ObjectName As String, ByVal ObjectId As String, ByVal Attachments As String, ByVal mailTo As String, ByVal mailSubject As String, ByVal mailBody As String, Optional ByVal CC As Object = "") As Boolean
        ' The translator is created before the Try so that the Catch can use it to translate the
        ' failure message as well.
        Dim ObjTrans As New OBRIVIA.Localization.Translator
        Try
            ' The attachments, addresses and texts are passed on unchanged, and DocumentManager
            ' does the actual sending. CC defaults to an empty string when omitted.
            DocumentManager.sendSelectedDocuments(ObjectName, ObjectId, Attachments, mailTo, mailSubject, mailBody, CC)
            Ret.SuccessMessage = ObjTrans.Translate(OBRIVIA_APP_MESSAGES.APP_MESSAGE_MESSAGE_SUCCESSFULLY_SENT, OBRIVIA.Localization.eTranslation_Areas.LogSystem)
            Ret.Success = True
            Return True
        Catch ex As Exception
            Ret.Success = False
            Ret.LastException = ex
            ' A send failure is recorded in Ret and then rethrown wrapped, with the translated
            ' not-sent text as its message.
            Throw New OBRIVIA.Exceptions.LocalizedException(ex, ObjTrans.Translate(OBRIVIA_APP_MESSAGES.APP_MESSAGE_MESSAES_NOT_SENT, OBRIVIA.Localization.eTranslation_Areas.LogSystem), Exceptions.LocalizedException.SeverityTypes.Critic, Nothing)
        End Try
    End Function


    ''' <summary>
    ''' Sets the SQL context of the data connection after login.
    ''' </summary>
    Public Shared Function AfterLoginERPValneLin(ByVal Entity As OBRIVIA.Objects.EntityObject, ByRef Ret As OBRIVIA.Processing.ProcessManager.ProcessHelper) As Boolean
        Try
            ' Users whose mode, lower-cased, equals ERP_FREEWARE_USERMODE skip all context setup
            ' and still succeed. Only the user's value is lower-cased, so the constant has to be
            ' lower case for a match.
            If Not CType(Entity.ConfToken.UserSecurity.DefaultVars, Dictionary(Of String, Object))(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_USER_MODE).ToString.ToLower = ERP_FREEWARE_USERMODE Then
                ' Both default variables must exist and be non-blank. A missing key makes Item
                ' throw KeyNotFoundException, and a blank value raises an ArgumentException with
                ' its own message key.
                If IsBlank(CType(Entity.ConfToken.UserSecurity.DefaultVars, Dictionary(Of String, Object)).Item("Default_SQL_Ejercicio")) Then Throw New ArgumentException("Elrara.Error.User.DefaultEjercicioInvalid")
                If IsBlank(CType(Entity.ConfToken.UserSecurity.DefaultVars, Dictionary(Of String, Object)).Item("Default_SQL_Empresa")) Then Throw New ArgumentException("Elrara.Error.User.DefaultEmpresaInvalid")
                ' The data connection's SQLContext is replaced with the list from AfterLoginERP.
                ' That list is built from the project name, with Default_SQL_Ejercicio as
                ' reference and Default_SQL_Empresa as subreference.
                CType(Entity.ConfToken.UserSecurity.ConnectionStrings, Dictionary(Of String, OBRIVIA.Data.UserConnection))(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_CONEXION_DATOS).SQLContext =
                    AfterLoginERP(CType(Config.AppSettings, Dictionary(Of String, Config.Setting)).Item(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_PROJECT_NAME).Value.ToString, CType(Entity.ConfToken.UserSecurity.DefaultVars, Dictionary(Of String, Object)).Item("Default_SQL_Ejercicio"), CType(Entity.ConfToken.UserSecurity.DefaultVars, Dictionary(Of String, Object)).Item("Default_SQL_Empresa"), OBRIVIA_APP_PARAMETERS.APP_PARAMETER_CONEXION_DATOS)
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
    ''' Sets the SQL context of the data connection after login in Portal
    ''' </summary>
    Public Shared Function AfterLoginERPValneLinPortal(ByVal Entity As OBRIVIA.Objects.EntityObject, ByRef Ret As OBRIVIA.Processing.ProcessManager.ProcessHelper) As Boolean
        Try
            If Not CType(Entity.ConfToken.UserSecurity.DefaultVars, Dictionary(Of String, Object))(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_USER_MODE).ToString.ToLower = ERP_FREEWARE_USERMODE Then
                ' Same flow as AfterLoginERPValneLin but without the default-variable checks.
                ' Reference and subreference are fixed at 0, which AfterLoginERP receives as the
                ' strings "0".
                CType(Entity.ConfToken.UserSecurity.ConnectionStrings, Dictionary(Of String, OBRIVIA.Data.UserConnection))(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_CONEXION_DATOS).SQLContext =
                    AfterLoginERP(CType(Config.AppSettings, Dictionary(Of String, Config.Setting)).Item(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_PROJECT_NAME).Value.ToString, 0, 0, OBRIVIA_APP_PARAMETERS.APP_PARAMETER_CONEXION_DATOS)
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
    ''' Gets the SQL context for the data connection after user login.
    ''' </summary>
    Public Shared Function AfterLoginERP(ByVal ProjectName As String, ByVal Reference As String, ByVal Subreference As String, Optional ByVal cnnString As String = "DataConnectionString") As ArrayList
        ' Returns one ArrayList entry per row of the stored procedure's result, in row order, each
        ' taken from the SQL context column. An empty result gives an empty list.
        Dim retConfig As New ArrayList
        ' The manager opens the named connection cnnString, which defaults to
        ' "DataConnectionString".
        Dim Manager As DataManager = New DataManager(cnnString, False, Nothing)

        Dim dt As New DataTable
        Dim Coll As New OBRIVIA.Utilities.General.BaseCollection
        Coll.Add(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_PROJECT_NAME, ProjectName)
        Coll.Add(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_REFERENCE, Reference)
        Coll.Add(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_SUBREFERENCE, Subreference)
        Dim res As Boolean = True
        ' res starts True and is checked only when ExecuteStoredResult returns False.
        If Manager.ExecuteStoredResult(OBRIVIA_QUERIES.OBRIVIA_SP_GET_CONFIG_CONN_STRING_ERP, Coll, dt, res) Then
            For Each oRow As DataRow In dt.Rows
                retConfig.Add(oRow(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_SQL_CONTEXT))
            Next
            Return retConfig
        Else
            ' On failure, res False raises the check-parameters error. Any other failure raises
            ' the contact-support error with the manager's LastException as the inner exception.
            If Not res Then Throw New InvalidOperationException("Ptk.Text.Error.CheckProcParams")
            Throw New InvalidOperationException(OBRIVIA_APP_MESSAGES.APP_MESSAGE_CONTACT_SUPPORT, Manager.LastException)
        End If
    End Function


    ''' <summary>
    ''' Runs the default after user logoff.
    ''' </summary>
    Public Shared Function AfterLogoffERPValneLin(ByVal Entity As OBRIVIA.Objects.EntityObject, ByRef Ret As OBRIVIA.Processing.ProcessManager.ProcessHelper) As Boolean
        Try
            If Not CType(Entity.ConfToken.UserSecurity.DefaultVars, Dictionary(Of String, Object))(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_USER_MODE).ToString.ToLower = ERP_FREEWARE_USERMODE Then
                ' Unlike AfterLoginERP, this manager is built from the user's own data connection
                ' object, the one whose SQLContext was set at login.
                Dim Manager As DataManager = New DataManager(CType(Entity.ConfToken.UserSecurity.ConnectionStrings, Dictionary(Of String, UserConnection))(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_CONEXION_DATOS))
                Dim dT As New DataTable
                Dim Coll As New OBRIVIA.Utilities.General.BaseCollection
                ' A blank year or company default raises an InvalidOperationException with its own
                ' message key before the procedure runs.
                If IsBlank(CType(Entity.ConfToken.UserSecurity.DefaultVars, Dictionary(Of String, Object)).Item("Default_SQL_Ejercicio")) Then Throw New InvalidOperationException("Ptk.Text.Error.UserYearInvalid")
                If IsBlank(CType(Entity.ConfToken.UserSecurity.DefaultVars, Dictionary(Of String, Object)).Item("Default_SQL_Empresa")) Then Throw New InvalidOperationException("Ptk.Text.Error.UserCustomerInvalid")

                ' The project name from app settings, plus the reference and subreference, become
                ' the parameters of the _RM procedure. Its result table is not read; only a
                ' successful call matters.
                Coll.Add(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_PROJECT_NAME, CType(Config.AppSettings, Dictionary(Of String, Config.Setting)).Item(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_PROJECT_NAME).Value.ToString)
                If Not IsBlank(CType(Entity.ConfToken.UserSecurity.DefaultVars, Dictionary(Of String, Object)).Item("Default_SQL_Ejercicio")) Then Coll.Add(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_REFERENCE, CType(Entity.ConfToken.UserSecurity.DefaultVars, Dictionary(Of String, Object)).Item("Default_SQL_Ejercicio"))
                If Not IsBlank(CType(Entity.ConfToken.UserSecurity.DefaultVars, Dictionary(Of String, Object)).Item("Default_SQL_Empresa")) Then Coll.Add(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_SUBREFERENCE, CType(Entity.ConfToken.UserSecurity.DefaultVars, Dictionary(Of String, Object)).Item("Default_SQL_Empresa"))
                Dim res As Boolean = True
                ' Failures are handled as in AfterLoginERP: res False gives the check-parameters
                ' error, and anything else gives contact-support with the inner exception.
                If Not Manager.ExecuteStoredResult(OBRIVIA_QUERIES.OBRIVIA_SP_GET_CONFIG_CONN_STRING_ERP_RM, Coll, dT, res) Then
                    If Not res Then Throw New InvalidOperationException("Ptk.Text.Error.CheckProcParams")
                    Throw New InvalidOperationException(OBRIVIA_APP_MESSAGES.APP_MESSAGE_CONTACT_SUPPORT, Manager.LastException)
                End If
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
    ''' Scripts the Database and saves the scripts to a folder or returns a downloadable zip.
    ''' </summary>
    ''' <param name="Entity">Entity to apply the action.</param>
    Public Shared Function ScriptDatabase(ByVal Entity As OBRIVIA.Objects.IEntity, ByVal OriginId As Object, ByVal Mode As String, ByVal DownloadZip As Boolean, ByRef Ret As OBRIVIA.Processing.ProcessManager.ProcessHelper) As Boolean
        Try
            ' The entity's own DataManager gets its Timeout set to 600, and that value stays on
            ' the manager after this call.
            Dim DM As DataManager = Entity.Datamanager
            DM.Timeout = 600
            Dim SPName = OBRIVIA_QUERIES.OBRIVIA_SP_DATABASE_SCRIPT_ALL
            ' Mode is compared in lower case. Only the data-only mode switches procedures;
            ' data-and-schema mode and any unrecognized mode use the full script procedure.
            Select Case Mode.ToLower
                Case OBRIVIA_APP_PARAMETERS.APP_PARAMETER_SCRIPT_DATA_AND_SCHEMA
                    SPName = OBRIVIA_QUERIES.OBRIVIA_SP_DATABASE_SCRIPT_ALL
                Case OBRIVIA_APP_PARAMETERS.APP_PARAMETER_SCRIPT_DATA_ONLY
                    SPName = OBRIVIA_QUERIES.OBRIVIA_SP_DATABASE_SCRIPT_DATA_ONLY
            End Select
            ' Only an Integer OriginId adds a filter: 7 appends the WHERE fragment followed by 7
            ' to SPName. A Long, a numeric string or Nothing leaves the procedure text without a
            ' filter.
            If Not OriginId Is Nothing AndAlso TypeOf OriginId Is Integer Then
                SPName &= OBRIVIA_APP_MESSAGES.APP_MESSAGE_STATEMENT_WHERE & OriginId
            End If
            ' DataSet returns each result set as its own table. Every table is expected to carry a
            ' name and a script in its first row.
            Dim DS As DataSet = DM.DataSet(SPName)
            If Not DM.LastException Is Nothing Then
                Ret.Success = False
                Ret.LastException = DM.LastException
                Return False
            End If
            ' A call that returns no tables at all is reported as a no-data error instead of
            ' producing an empty zip or folder.
            If DS.Tables.Count = 0 Then
                Ret.Success = False
                Ret.LastException = New Exception(OBRIVIA_APP_MESSAGES.APP_MESSAGE_REPORTS_NO_DATA_TO_DISPLAY)
                Return False
            End If

            ' DownloadZip sends a zip at once. Otherwise the scripts are written to a server
            ' folder, and that path itself falls back to the zip when no usable folder is found.
            If DownloadZip Then
                Call DownloadFileAsZip(Entity, DS, Ret)
            Else
                Call displayDBScriptResult(Entity, DS, Ret)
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
    ''' Packs each table's script into one in-memory zip, writes it under the download path, and
    ''' sets Ret.JSCode to redirect the browser to a one-time download link.
    ''' </summary>
    Private Shared Sub DownloadFileAsZip(ByVal Entity As OBRIVIA.Objects.IEntity, ByVal ds As DataSet, ByVal Ret As OBRIVIA.Processing.ProcessManager.ProcessHelper)
        'Iterating the DataSet Table's Collection
        Using compressedFileStream = New MemoryStream()
            ' leaveOpen True keeps the MemoryStream alive after the archive is disposed. The
            ' archive must be disposed first so its central directory gets written, which is why
            ' the copy to disk happens after this inner Using ends.
            Using zipArchive = New ZipArchive(compressedFileStream, ZipArchiveMode.Create, True)
                For Each dt As DataTable In ds.Tables
                    ' Each table contributes one .sql entry from row 0 only, named after the
                    ' lower-cased name field. Tables with no rows, a blank name or a blank script
                    ' are skipped.
                    If dt.Rows.Count > 0 AndAlso Not IsBlank(dt.Rows(0).Item(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_FIELD_NAME)) AndAlso Not IsBlank(dt.Rows(0).Item(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_DATA_SCRIPT)) Then
                        Dim zipEntry = zipArchive.CreateEntry(dt.Rows(0).Item(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_FIELD_NAME).ToString.ToLower & OBRIVIA_APP_PARAMETERS.APP_PARAMETER_SQL_EXTENSION)
                        Using entryStream = zipEntry.Open()
                            ' UTF8Encoding(True) writes a byte order mark at the start of every
                            ' script entry.
                            Using sw = New StreamWriter(entryStream, New System.Text.UTF8Encoding(True))
                                sw.Write(dt.Rows(0).Item(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_DATA_SCRIPT))
                            End Using
                        End Using
                    End If
                Next
            End Using
            'compressedFileStream is zipped
            Dim ServerFilePath = HttpContextManager.Current.Request.MapPath(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_DOWNLOAD_PATH)
            ' The file name is the script prefix, the date and time of Now in the app formats with
            ' the separator between them, and the zip extension. A file with that exact name is
            ' deleted before writing.
            Dim FileName = OBRIVIA_APP_PARAMETERS.APP_PARAMETER_SCRIPT_FILE & Format(Now, OBRIVIA_APP_PARAMETERS.APP_PARAMETER_SCRIPT_FILE_DATE_FORMAT) & OBRIVIA_APP_PARAMETERS.APP_PARAMETER_TIME_SEPARATOR & Format(Now, OBRIVIA_APP_PARAMETERS.APP_PARAMETER_SCRIPT_FILE_TIME_FORMAT) & OBRIVIA_APP_PARAMETERS.APP_PARAMETER_SCRIPT_FILE_ZIP_EXTENSION
            If Not Directory.Exists(ServerFilePath) Then Call Directory.CreateDirectory(ServerFilePath)
            If File.Exists(ServerFilePath & FileName) Then File.Delete(ServerFilePath & FileName)
            ' The MemoryStream is rewound to 0 before CopyTo, because the archive left its
            ' position at the end and CopyTo starts from the current position.
            Using fs As New System.IO.FileStream(ServerFilePath & FileName, IO.FileMode.Create)
                compressedFileStream.Seek(0, IO.SeekOrigin.Begin)
                compressedFileStream.CopyTo(fs)
            End Using

            ' The download is flagged DeleteAfterDownload, and the script redirects the browser to
            ' the link resolved through the ConfToken.
            Dim ObjDownLoad As New Utilities.Download
            ObjDownLoad.Path = ServerFilePath & FileName
            ObjDownLoad.DeleteAfterDownload = True
            Ret.JSCode = String.Format(OBRIVIA_APP_MESSAGES.APP_MESSAGE_REDIRECT_TO_DOWNLOAD_FILE, Entity.ConfToken.ResolveUrl(ObjDownLoad.GetLink(False, Nothing)))

        End Using
    End Sub
    ''' <summary>
    ''' Chooses a server folder for the scripts and writes one .sql file per table. When no folder
    ''' can be found, it sets a warning and hands the same DataSet to DownloadFileAsZip.
    ''' </summary>
    Private Shared Sub displayDBScriptResult(ByVal Entity As OBRIVIA.Objects.IEntity, ByVal ds As DataSet, ByVal Ret As OBRIVIA.Processing.ProcessManager.ProcessHelper)
        Dim tr As New OBRIVIA.Localization.Translator
        Dim SaveFolder As String
        Dim CanSave As Boolean = True
        ' A non-blank save-folder app setting is mapped and used as it is, with no existence
        ' check, so CanSave stays True.
        If Config.AppSettings.Contains(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_SAVING_SCRIPT_SETTINGS_KEY) AndAlso Not IsBlank(CType(Config.AppSettings, Dictionary(Of String, Config.Setting)).Item(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_SAVING_SCRIPT_SETTINGS_KEY).Value) Then
            SaveFolder = Ret.ConfToken.MapPath(CType(Config.AppSettings, Dictionary(Of String, Config.Setting)).Item(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_SAVING_SCRIPT_SETTINGS_KEY).Value)
        Else
            ' Without that setting, the default path is mapped and a trailing backslash removed.
            ' The candidate is then the parent plus the folder name plus SCRIPT_FILE_SUFIX;
            ' X:\a\b\c\ gives X:\a\b\c followed by SCRIPT_FILE_SUFIX.
            SaveFolder = Ret.ConfToken.MapPath(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_SAVING_SCRIPT_DEFAULT_PATH)
            If SaveFolder.EndsWith(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_BACKLASH) Then SaveFolder = SaveFolder.Remove(SaveFolder.Length - 1)
            Dim FolderName = Path.GetFileName(SaveFolder)
            Dim GrandParent = Directory.GetParent(SaveFolder)
            If Not IsBlank(GrandParent) Then
                SaveFolder = GrandParent.FullName & OBRIVIA_APP_PARAMETERS.APP_PARAMETER_BACKLASH & FolderName & OBRIVIA_APP_PARAMETERS.APP_PARAMETER_SCRIPT_FILE_SUFIX
                If Not Directory.Exists(SaveFolder) Then
                    ' When that folder is missing, the search climbs two more levels from the
                    ' parent and appends SUFFIX2. For X:\a\b\c the parent is X:\a\b, so the second
                    ' candidate is X:\ followed by SUFFIX2. A missing folder or running out of
                    ' parents sets CanSave False.
                    GrandParent = GrandParent.Parent
                    If Not IsBlank(GrandParent) Then
                        GrandParent = GrandParent.Parent
                        If Not IsBlank(GrandParent) Then
                            SaveFolder = GrandParent.FullName & OBRIVIA_APP_PARAMETERS.APP_PARAMETER_SCRIPT_FILE_SUFIX2
                            If Not Directory.Exists(SaveFolder) Then
                                CanSave = False
                            End If
                        Else
                            CanSave = False
                        End If
                    Else
                        CanSave = False
                    End If
                End If
            Else
                CanSave = False
            End If
        End If
        Dim msg As String
        If CanSave Then
            ' A trailing backslash is added when missing, because file paths are built by plain
            ' concatenation.
            If Not SaveFolder.EndsWith(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_BACKLASH) Then SaveFolder += OBRIVIA_APP_PARAMETERS.APP_PARAMETER_BACKLASH
            For Each dt As DataTable In ds.Tables
                ' Files follow the same row-0 rule as the zip entries. An existing file is deleted
                ' before the new one is created, and each file starts with a UTF-8 byte order
                ' mark.
                If dt.Rows.Count > 0 AndAlso Not IsBlank(dt.Rows(0).Item(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_FIELD_NAME)) AndAlso Not IsBlank(dt.Rows(0).Item(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_DATA_SCRIPT)) Then
                    Dim filePath As String = SaveFolder + dt.Rows(0).Item(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_FIELD_NAME).ToString.ToLower & OBRIVIA_APP_PARAMETERS.APP_PARAMETER_SQL_EXTENSION
                    If File.Exists(filePath) Then File.Delete(filePath)
                    Using stream As Stream = File.Create(filePath)
                        Using sw = New StreamWriter(stream, New System.Text.UTF8Encoding(True))
                            sw.Write(dt.Rows(0).Item(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_DATA_SCRIPT))
                        End Using
                    End Using
                End If
            Next
            ' The message is the translated folder-selected text followed by the folder path,
            ' shown through the SHOWMESSAGE script wrapper.
            msg = tr.Translate(OBRIVIA_APP_MESSAGES.APP_MESSAGE_FOLDER_SELECTED, OBRIVIA.Localization.eTranslation_Areas.LogSystem) & SaveFolder
            Ret.JSCode = OBRIVIA_APP_MESSAGES.APP_MESSAGE_SHOWMESSAGE + msg + OBRIVIA_APP_MESSAGES.APP_MESSAGE_SHOWMESSAGE_END
        Else
            ' The warning is set before falling back to the zip, so the response carries both the
            ' warning and the download redirect.
            Ret.WarningMessage = tr.Translate(OBRIVIA_APP_MESSAGES.APP_MESSAGE_CANT_SAVE_FILES, OBRIVIA.Localization.eTranslation_Areas.LogSystem)
            Call DownloadFileAsZip(Entity, ds, Ret)
        End If
    End Sub

    ''' <summary>
    ''' Sends a plain text mail.
    ''' </summary>
    ''' <param name="Entity">Entity to give support.</param>
    ''' <param name="EMail">Mail receiver.</param>
    ''' <param name="subject">Mail subject.</param>
    ''' <param name="Body">Mail Body.</param>
    Public Shared Function SendMail(ByVal Entity As OBRIVIA.Objects.EntityObject, ByVal EMail As String, ByVal subject As String, ByVal Body As String, ByRef Ret As OBRIVIA.Processing.ProcessManager.ProcessHelper) As Boolean
        ' The MailMessage is created outside the Try so that the outer Finally can dispose it on
        ' every path.
        Dim Mail As New MailMessage
        Try
            ' With an entity, the subject and body are run through ParseString first. Without one,
            ' they are sent as given.
            If Not Entity Is Nothing Then
                subject = Entity.ParseString(subject, False)
                Body = Entity.ParseString(Body, False)
            End If
            Mail.Subject = subject
            ' A list with semicolons is split, trimmed and stripped of empty parts, so "a@x;
            ' ;b@y;" gives two recipients. A single address goes in unchanged. An invalid address
            ' makes MailAddressCollection throw FormatException, which ends in the Catch.
            If EMail.Contains(CHAR_SEMICOLON) Then
                Dim vecEmails As String()

                vecEmails = EMail.Split(";"c)
                For Each address As String In vecEmails
                    If Trim(address).Length > 0 Then
                        Mail.To.Add(Trim(address))
                    End If
                Next
            Else
                Mail.To.Add(EMail)
            End If

            Dim smtpClient As New SmtpClient
            Dim MailAccount As EmailAccount
            MailAccount = Nothing
            ' The logged-in session's token supplies the mail account first, and the entity's
            ' token second. With neither, SmtpClient keeps its defaults and Mail.From is not set
            ' here.
            If OBRIVIA.Web.GlobalVars.IsLoggedIn AndAlso Not IsBlank(OBRIVIA.Web.GlobalVars.ConfToken) Then
                MailAccount = OBRIVIA.Web.GlobalVars.ConfToken.UserSecurity.EmailAccountSettings
            ElseIf Not IsBlank(Entity) AndAlso Not IsBlank(Entity.ConfToken) Then
                MailAccount = Entity.ConfToken.UserSecurity.EmailAccountSettings
            End If

            If Not MailAccount Is Nothing Then
                smtpClient.Host = MailAccount.SMTPHost
                smtpClient.Credentials = New System.Net.NetworkCredential(MailAccount.UserName, MailAccount.MailPassword)
                smtpClient.Port = MailAccount.SMTPPort 'Puerto del servidor
                smtpClient.EnableSsl = MailAccount.UseSSL
                Dim strFromAddress As String = MailAccount.Account
                Dim strFromDisplayName As String = MailAccount.VisibleName

                Mail.From = New MailAddress(strFromAddress, strFromDisplayName)
            End If

            ' The body is attached as a plain-text alternate view, and IsBodyHtml is False.
            Dim myalternateView As AlternateView = AlternateView.CreateAlternateViewFromString(Body, Nothing, MediaTypeNames.Text.Plain)
            Mail.AlternateViews.Add(myalternateView)
            Mail.IsBodyHtml = False
            ' The inner Finally disposes the SMTP client even when Send throws. The exception
            ' still travels on to the outer Catch.
            Try
                smtpClient.Send(Mail)
            Finally
                smtpClient.Dispose()
            End Try
            Ret.Success = True
            Ret.SuccessMessage = String.Format(OBRIVIA_APP_MESSAGES.APP_MESSAGE_MAIL_SENT)
            Return True
        Catch ex As Exception
            Ret.Success = False
            Ret.LastException = ex
            Return False
        Finally
            Mail.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Form-load hook. It returns one FormAction per key field that must be made editable, an empty
    ''' list when there is none, or Nothing on error.
    ''' </summary>
    Public Shared Function UnlockKeyFieldsLoadProcess(ByVal aSender As ProcessManager.FormSender, ByRef Ret As OBRIVIA.Processing.ProcessManager.ProcessHelper) As List(Of FormAction)
        Try
            Dim Entity As EntityObject = aSender.Entity
            Dim List = New System.Collections.Generic.List(Of ProcessManager.FormAction)
            ' Only a new entity unlocks keys, and only the key fields whose form value is blank.
            ' Filled keys, and every key of an existing entity, get no action.
            If Entity.IsNew Then
                For Each ItemName In Entity.KeyCollection.Keys
                    If IsBlank(aSender.FormValues(ItemName)) Then
                        List.Add(New ProcessManager.FormAction With {.PropertyName = ItemName,
                                                                            .changeEnabled = True,
                                                                            .newEnabled = True})
                    End If
                Next
            End If
            Ret.Success = True
            Return List
        Catch ex As Exception
            Ret.Success = False
            Ret.LastException = ex
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Form-dependency hook. It returns the FormActions for the properties that depend on the one
    ''' just changed. A blank PropertyName means the form is loading, so every block below runs;
    ''' otherwise only the blocks whose trigger list names that property. Actions are appended in
    ''' block order, and one property can receive several actions.
    ''' </summary>
    Public Shared Function ProcessDependeciesTimeline(ByVal aSender As ProcessManager.FormSender, ByRef Ret As OBRIVIA.Processing.ProcessManager.ProcessHelper) As List(Of FormAction)
        Try

            Dim lista As New List(Of FormAction)
            Dim PropertiesList As New List(Of String)

            ' After a change of object, and on load, six SQL properties get new SQL. Each is the
            ' configured sentence of that property with a WHERE filter on the form's object id
            ' added by AddWhere, quotes doubled, and the default vars then parsed in.
            If IsBlank(aSender.PropertyName) OrElse aSender.PropertyName = OBRIVIA_FO_PROPERTY_OBJECT_NAME Then
                'Execute when object has changed or changes programmatically from timeline
                PropertiesList.AddRange({OBRIVIA_APP_PARAMETERS.APP_PARAMETER_SQL_SENTENCE,
                                         OBRIVIA_APP_PARAMETERS.APP_PARAMETER_SQL_SENTENCE_LIST,
                                         OBRIVIA_APP_PARAMETERS.APP_PARAMETER_SQL_SENTENCE_DEFAULT,
                                         OBRIVIA_APP_PARAMETERS.APP_PARAMETER_SQL_SENTENCE_QUERY,
                                         OBRIVIA_APP_PARAMETERS.APP_PARAMETER_FILTER_SQL,
                                         OBRIVIA_APP_PARAMETERS.APP_PARAMETER_SQL_SENTENCE_LIST_ITEM})
                For Each item In PropertiesList
                    lista.Add(New ProcessManager.FormAction With {.PropertyName = item,
                                                                  .changeSQL = True,
                                                                  .newSQL = Web.GlobalVars.ConfToken.UserSecurity.ParseDefaultVars(SQLUtilities.AddWhere(Web.GlobalVars.ConfToken.ObjectsConfiguration(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_OBRIVIA_OBJECT).Properties(item)._SQlSentence, OBRIVIA_APP_PARAMETERS.APP_PARAMETER_WHERE_OIDIS & Convert.ToString(aSender.FormValues(OBRIVIA_FO_PROPERTY_OBJECT_NAME)).Replace("'", "''") & OBRIVIA_APP_MESSAGES.APP_MESSAGE_ENDING_CHAR, True))})
                Next
            End If
            If IsBlank(aSender.PropertyName) OrElse aSender.PropertyName = OBRIVIA_FO_PROPERTY_OBJECT_NAME OrElse aSender.PropertyName = OBRIVIA_APP_PARAMETERS.APP_PARAMETER_SQL_SENTENCE OrElse aSender.PropertyName = OBRIVIA_APP_PARAMETERS.APP_PARAMETER_SQL_SENTENCE_LIST Then

                ' Column lists need an object, so a blank object name skips this whole block.
                ' MainObj is loaded from the form's object name.
                If Not IsBlank(aSender.FormValues(OBRIVIA_FO_PROPERTY_OBJECT_NAME)) Then
                    Dim MainObj = New OBRIVIA.Objects.EntityObject(aSender.FormValues(OBRIVIA_FO_PROPERTY_OBJECT_NAME).ToString, Web.GlobalVars.ConfToken)
                    ' Sentence-dependent properties get their column names from the form's SQL
                    ' sentence. When that sentence is blank, or the object itself just changed,
                    ' Nothing is passed instead. The second argument is each target property's
                    ' SQLValueField.
                    If IsBlank(aSender.PropertyName) OrElse aSender.PropertyName = OBRIVIA_FO_PROPERTY_OBJECT_NAME OrElse aSender.PropertyName = OBRIVIA_APP_PARAMETERS.APP_PARAMETER_SQL_SENTENCE Then
                        PropertiesList.Clear()

                        PropertiesList.AddRange({OBRIVIA_APP_PARAMETERS.APP_PARAMETER_ID_PARENT,
                                                     OBRIVIA_APP_PARAMETERS.APP_PARAMETER_PARENT_OBJECT_NAME,
                                                     OBRIVIA_APP_PARAMETERS.APP_PARAMETER_SQL_VALUE_DESCR,
                                                     OBRIVIA_APP_PARAMETERS.APP_PARAMETER_SQL_FIELD_DESC
                                                    })
                        For Each item In PropertiesList
                            lista.Add(New ProcessManager.FormAction With {.PropertyName = item,
                                                                          .changeSQL = True,
                                                                          .newSqlItems = MainObj.GetViewColumnsNames(If(IsBlank(aSender.FormValues(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_SQL_SENTENCE)) OrElse aSender.PropertyName = OBRIVIA_FO_PROPERTY_OBJECT_NAME, Nothing, aSender.FormValues(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_SQL_SENTENCE).ToString), Web.GlobalVars.ConfToken.ObjectsConfiguration(OBRIVIA_APP_MESSAGES.APP_MESSAGE_CONFIG_OBJECT_PROPERTY).Properties(item).SQLValueField)})
                        Next
                    End If
                    ' Same pattern for the list-dependent properties, this time driven by
                    ' SQL_SENTENCE_LIST.
                    If IsBlank(aSender.PropertyName) OrElse aSender.PropertyName = OBRIVIA_FO_PROPERTY_OBJECT_NAME OrElse aSender.PropertyName = OBRIVIA_APP_PARAMETERS.APP_PARAMETER_SQL_SENTENCE_LIST Then
                        PropertiesList.Clear()

                        PropertiesList.AddRange({OBRIVIA_APP_PARAMETERS.APP_PARAMETER_WHERE,
                                                     OBRIVIA_APP_PARAMETERS.APP_PARAMETER_SQL_LIST_ITEM,
                                                     OBRIVIA_APP_PARAMETERS.APP_PARAMETER_SQL_LOOKUP_QUERY_ITEM_FIELD,
                                                     OBRIVIA_APP_PARAMETERS.APP_PARAMETER_SQL_LIST_LABEL,
                                                     OBRIVIA_APP_PARAMETERS.APP_PARAMETER_SQL_LOOKUP_QUERY_LABEL_FIELD,
                                                     OBRIVIA_APP_PARAMETERS.APP_PARAMETER_SQL_LIST_GRID,
                                                     OBRIVIA_APP_PARAMETERS.APP_PARAMETER_SQL_LOOKUP_QUERY_GRID_FIELD,
                                                     OBRIVIA_APP_PARAMETERS.APP_PARAMETER_SEARCH_BY})
                        For Each item In PropertiesList
                            lista.Add(New ProcessManager.FormAction With {.PropertyName = item,
                                                                          .changeSQL = True,
                                                                          .newSqlItems = MainObj.GetViewColumnsNames(If(IsBlank(aSender.FormValues(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_SQL_SENTENCE_LIST)) OrElse aSender.PropertyName = OBRIVIA_FO_PROPERTY_OBJECT_NAME, Nothing, aSender.FormValues(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_SQL_SENTENCE_LIST).ToString), Web.GlobalVars.ConfToken.ObjectsConfiguration(OBRIVIA_APP_MESSAGES.APP_MESSAGE_CONFIG_OBJECT_PROPERTY).Properties(item).SQLValueField)})
                        Next
                    End If
                End If

            End If

            ' AndAlso binds tighter than OrElse, so visibility reads (Not IsView) OrElse (LookupDb
            ' AndAlso IsView). The field is visible when the object is not a view, or is a view
            ' with LookupDb. Convert.ToBoolean turns Nothing into False and throws on DBNull,
            ' which makes the function return Nothing.
            If IsBlank(aSender.PropertyName) OrElse aSender.PropertyName = OBRIVIA_APP_PARAMETERS.APP_PARAMETER_IS_VIEW OrElse aSender.PropertyName = OBRIVIA_APP_PARAMETERS.APP_PARAMETER_WITH_VIEW_LOOKUPDB Then
                PropertiesList.Clear()
                PropertiesList.AddRange({OBRIVIA_APP_PARAMETERS.APP_PARAMETER_SQL_SENTENCE_DEFAULT, OBRIVIA_APP_PARAMETERS.APP_PARAMETER_SQL_SENTENCE_QUERY, OBRIVIA_APP_PARAMETERS.APP_PARAMETER_FILTER_SQL})
                For Each item In PropertiesList
                    ' FILTER_SQL gets the visibility change only; its required flag is left alone.
                    lista.Add(New ProcessManager.FormAction With {.PropertyName = item,
                                                                  .changeVisibility = True,
                                                                  .newVisibility = (Not Convert.ToBoolean(aSender.FormValues(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_IS_VIEW))) OrElse Convert.ToBoolean(aSender.FormValues(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_WITH_VIEW_LOOKUPDB)) AndAlso Convert.ToBoolean(aSender.FormValues(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_IS_VIEW)),
                                                                  .changeRequired = item <> OBRIVIA_APP_PARAMETERS.APP_PARAMETER_FILTER_SQL,
                                                                  .newRequired = (Not Convert.ToBoolean(aSender.FormValues(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_IS_VIEW))) OrElse Convert.ToBoolean(aSender.FormValues(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_WITH_VIEW_LOOKUPDB)) AndAlso Convert.ToBoolean(aSender.FormValues(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_IS_VIEW))
                                                              })
                Next
                ' The table name and label field are shown only when IsView and LookupDb are both
                ' True.
                PropertiesList.Clear()
                PropertiesList.AddRange({OBRIVIA_APP_PARAMETERS.APP_PARAMETER_DATA_SOURCE_TABLE_NAME, OBRIVIA_APP_PARAMETERS.APP_PARAMETER_SQL_LOOKUP_QUERY_LABEL_FIELD})
                For Each item In PropertiesList
                    lista.Add(New ProcessManager.FormAction With {.PropertyName = item,
                                                                  .changeVisibility = True,
                                                                  .newVisibility = Convert.ToBoolean(aSender.FormValues(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_WITH_VIEW_LOOKUPDB)) AndAlso Convert.ToBoolean(aSender.FormValues(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_IS_VIEW))
                                                              })
                Next
            End If
            ' These fields are shown and required only when IsView and SqlLookup are both True.
            ' Value description, field description and where-parent change visibility but keep
            ' their required flag.
            If IsBlank(aSender.PropertyName) OrElse aSender.PropertyName = OBRIVIA_APP_PARAMETERS.APP_PARAMETER_IS_VIEW OrElse aSender.PropertyName = OBRIVIA_APP_PARAMETERS.APP_PARAMETER_WITH_SQL_LOOKUP Then
                PropertiesList.Clear()
                PropertiesList.AddRange({OBRIVIA_APP_PARAMETERS.APP_PARAMETER_DATA_SOURCE_TYPE, OBRIVIA_APP_PARAMETERS.APP_PARAMETER_SQL_SENTENCE, OBRIVIA_APP_PARAMETERS.APP_PARAMETER_ID_PARENT, OBRIVIA_APP_PARAMETERS.APP_PARAMETER_PARENT_OBJECT_NAME,
                                         OBRIVIA_APP_PARAMETERS.APP_PARAMETER_SQL_VALUE_DESCR, OBRIVIA_APP_PARAMETERS.APP_PARAMETER_SQL_FIELD_DESC, OBRIVIA_APP_PARAMETERS.APP_PARAMETER_WHERE_PARENT, OBRIVIA_APP_PARAMETERS.APP_PARAMETER_SQL_LIST_ITEM})
                For Each item In PropertiesList
                    lista.Add(New ProcessManager.FormAction With {.PropertyName = item,
                                                                  .changeVisibility = True,
                                                                  .newVisibility = Convert.ToBoolean(aSender.FormValues(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_IS_VIEW)) AndAlso Convert.ToBoolean(aSender.FormValues(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_WITH_SQL_LOOKUP)),
                                                                  .changeRequired = item <> OBRIVIA_APP_PARAMETERS.APP_PARAMETER_SQL_VALUE_DESCR AndAlso item <> OBRIVIA_APP_PARAMETERS.APP_PARAMETER_SQL_FIELD_DESC AndAlso item <> OBRIVIA_APP_PARAMETERS.APP_PARAMETER_WHERE_PARENT,
                                                                  .newRequired = Convert.ToBoolean(aSender.FormValues(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_IS_VIEW)) AndAlso Convert.ToBoolean(aSender.FormValues(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_WITH_SQL_LOOKUP))
                                                              })
                Next
            End If
            ' The list-item field combines both rules. IsView False with SqlLookup True makes it
            ' visible and required. IsView True, LookupDb False and SqlLookup True hides it and
            ' drops the requirement.
            If IsBlank(aSender.PropertyName) OrElse aSender.PropertyName = OBRIVIA_APP_PARAMETERS.APP_PARAMETER_IS_VIEW OrElse aSender.PropertyName = OBRIVIA_APP_PARAMETERS.APP_PARAMETER_WITH_VIEW_LOOKUPDB OrElse aSender.PropertyName = OBRIVIA_APP_PARAMETERS.APP_PARAMETER_WITH_SQL_LOOKUP Then
                lista.Add(New ProcessManager.FormAction With {.PropertyName = OBRIVIA_APP_PARAMETERS.APP_PARAMETER_SQL_SENTENCE_LIST_ITEM,
                                                                   .changeVisibility = True,
                                                                   .newVisibility = ((Not Convert.ToBoolean(aSender.FormValues(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_IS_VIEW))) OrElse Convert.ToBoolean(aSender.FormValues(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_WITH_VIEW_LOOKUPDB)) AndAlso Convert.ToBoolean(aSender.FormValues(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_IS_VIEW))) AndAlso Convert.ToBoolean(aSender.FormValues(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_WITH_SQL_LOOKUP)),
                                                                   .changeRequired = True,
                                                                   .newRequired = ((Not Convert.ToBoolean(aSender.FormValues(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_IS_VIEW))) OrElse Convert.ToBoolean(aSender.FormValues(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_WITH_VIEW_LOOKUPDB)) AndAlso Convert.ToBoolean(aSender.FormValues(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_IS_VIEW))) AndAlso Convert.ToBoolean(aSender.FormValues(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_WITH_SQL_LOOKUP))
                                                                  })
            End If
            ' The uses-query flag is shown only when LookupDb and SqlLookup are both True.
            If IsBlank(aSender.PropertyName) OrElse aSender.PropertyName = OBRIVIA_APP_PARAMETERS.APP_PARAMETER_WITH_VIEW_LOOKUPDB OrElse aSender.PropertyName = OBRIVIA_APP_PARAMETERS.APP_PARAMETER_WITH_SQL_LOOKUP Then
                lista.Add(New ProcessManager.FormAction With {.PropertyName = OBRIVIA_APP_PARAMETERS.APP_PARAMETER_DOES_USES_QUERY,
                                                              .changeVisibility = True,
                                                              .newVisibility = Convert.ToBoolean(aSender.FormValues(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_WITH_VIEW_LOOKUPDB)) AndAlso Convert.ToBoolean(aSender.FormValues(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_WITH_SQL_LOOKUP))
                                                             })
            End If
            ' The lookup query fields need all three flags. LookupDb and SqlLookup True with
            ' DoesUsesQuery False hides them and makes them optional.
            If IsBlank(aSender.PropertyName) OrElse aSender.PropertyName = OBRIVIA_APP_PARAMETERS.APP_PARAMETER_WITH_VIEW_LOOKUPDB OrElse aSender.PropertyName = OBRIVIA_APP_PARAMETERS.APP_PARAMETER_WITH_SQL_LOOKUP OrElse aSender.PropertyName = OBRIVIA_APP_PARAMETERS.APP_PARAMETER_DOES_USES_QUERY Then
                PropertiesList.Clear()
                PropertiesList.AddRange({OBRIVIA_APP_PARAMETERS.APP_PARAMETER_SQL_LOOKUP_QUERY, OBRIVIA_APP_PARAMETERS.APP_PARAMETER_SQL_LOOKUP_QUERY_LOOKUP_ITEM_FIELD})
                For Each item In PropertiesList
                    lista.Add(New ProcessManager.FormAction With {.PropertyName = item,
                                                                  .changeVisibility = True,
                                                                  .newVisibility = Convert.ToBoolean(aSender.FormValues(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_WITH_VIEW_LOOKUPDB)) AndAlso Convert.ToBoolean(aSender.FormValues(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_WITH_SQL_LOOKUP)) AndAlso Convert.ToBoolean(aSender.FormValues(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_DOES_USES_QUERY)),
                                                                  .changeRequired = True,
                                                                  .newRequired = Convert.ToBoolean(aSender.FormValues(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_WITH_VIEW_LOOKUPDB)) AndAlso Convert.ToBoolean(aSender.FormValues(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_WITH_SQL_LOOKUP)) AndAlso Convert.ToBoolean(aSender.FormValues(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_DOES_USES_QUERY))
                                                              })
                Next
            End If
            Ret.Success = True
            Return lista

        Catch ex As Exception
            Ret.Success = False
            Ret.LastException = ex
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Runs the offline clone procedure for AppName and ObjectName on the named data connection. It
    ''' passes back any script found in the result and clears the cache and session on success.
    ''' </summary>
    Public Shared Function OfflineCloneObject(ByVal Entity As OBRIVIA.Objects.EntityObject,
                                              ByVal AppName As String,
                                              ByVal ObjectName As String,
                                              ByVal Properties As String,
                                              ByVal NewObjectName As String,
                                              ByVal NewCollectionName As String,
                                              ByRef Ret As OBRIVIA.Processing.ProcessManager.ProcessHelper) As Boolean
        Dim DM As OBRIVIA.Data.DataManager
        ' A fresh DataManager is opened for this call, and the Finally closes it on every path.
        DM = New OBRIVIA.Data.DataManager(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_DATA_CONNECTION_STRING, False, Nothing)
        Try
            Dim Coll As New OBRIVIA.Utilities.General.BaseCollection
            Call Coll.Add(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_APPS_NAME, AppName)
            Call Coll.Add(OBRIVIA_FO_PROPERTY_OBJECT_NAME, ObjectName)
            Call Coll.Add(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_PRO, Properties)
            Call Coll.Add(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_NEW_OBJECT_NAME, NewObjectName)
            Call Coll.Add(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_NEW_COLLECTION_NAME, NewCollectionName)
            Dim ds As System.Data.DataSet
            ds = New System.Data.DataSet
            ' ExecuteStoredResult fills ds with all result sets; APP_PARAMETER_CODE is passed as
            ' its fourth argument.
            If DM.ExecuteStoredResult(OBRIVIA_QUERIES.APP_QUERY_OF_CLONE_PROCESS_FILES_NEW, Coll, ds, OBRIVIA_APP_PARAMETERS.APP_PARAMETER_CODE) Then
                If ds.Tables.Count > 0 Then
                    ' Each table's first row is checked, and the loaded-data-sets column wins over
                    ' the loaded-collections column. Later tables overwrite earlier ones, so the
                    ' last matching table decides Ret.JSCode.
                    For Each dt As DataTable In ds.Tables
                        If dt.Rows.Count > 0 Then
                            If dt.Columns.Contains(OBRIVIA_FO_PROPERTY_LOADED_DATA_SETS_PRO__PROPERTY) AndAlso Not IsBlank(dt.Rows(0).Item(OBRIVIA_FO_PROPERTY_LOADED_DATA_SETS_PRO__PROPERTY)) Then
                                Ret.JSCode = dt.Rows(0).Item(OBRIVIA_FO_PROPERTY_LOADED_DATA_SETS_PRO__PROPERTY).ToString
                            ElseIf dt.Columns.Contains(APP_PARAMETER_PROPERTIES_LOADED_COLLECTIONS) AndAlso Not IsBlank(dt.Rows(0).Item(APP_PARAMETER_PROPERTIES_LOADED_COLLECTIONS)) Then
                                Ret.JSCode = dt.Rows(0).Item(APP_PARAMETER_PROPERTIES_LOADED_COLLECTIONS).ToString
                            End If
                        End If
                    Next
                End If
                ' The cache and session are cleared only when the procedure succeeded, even if no
                ' table held a script.
                Call MyCache.Clear()
                Call MySession.Clear()
                Ret.Success = True
            Else
                ' A failure that left no manager exception behind is given a generic
                ' stored-procedure error, so Ret.LastException is set in both cases.
                If IsBlank(DM.LastException) Then
                    Ret.Success = False
                    Ret.LastException = New OBRIVIA.Exceptions.LocalizedException(APP_MESSAGE_PARAMETER_ERROR_RUNNING_STORED, OBRIVIA.Exceptions.LocalizedException.SeverityTypes.Critic, Nothing)
                Else
                    Ret.Success = False
                    Ret.LastException = DM.LastException
                End If
            End If
            Return Ret.Success
        Catch ex As Exception
            Ret.Success = False
            Ret.LastException = ex
            Return False
        Finally
            DM.Close()
        End Try
    End Function

    ''' <summary>
    ''' Sends a Push/Notify event with a fixed message to all users when Username is blank, or to
    ''' that user otherwise. There is no Try, so any exception from the event calls goes straight to
    ''' the caller.
    ''' </summary>
    Public Shared Function TestSignalRProcess(ByVal Entity As OBRIVIA.Objects.EntityObject, ByVal Username As Object, ByRef Ret As OBRIVIA.Processing.ProcessManager.ProcessHelper) As Boolean

        'Enviem un missatge a tots els usuaris o a un usuari

        Dim evh As New EventHelper(EventHelper.eEventClass.Push, EventHelper.eEventType.Notify)
        Dim sender As New Dictionary(Of String, Object)
        sender.Add(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_MESSAGE_VALUE, APP_MESSAGE_SIGNAL_R)
        evh.sender = sender
        evh.masterIdentity = APP_PARAMETER_SIGNAL_REPUSH_MESSAGE
        If IsBlank(Username) Then
            FireGenericAllUserEvent(evh)
        Else
            FireGenericUserEvent(evh, Username)
        End If

        Ret.Success = True
        Return True

    End Function
    Public Shared Function WebApiIsEnabled(ByVal Entity As OBRIVIA.Objects.EntityObject, ByRef Ret As OBRIVIA.Processing.ProcessManager.ProcessHelper) As Boolean
        ' The Web API setting row is loaded, and CBool on its VALUE_1 decides whether the server
        ' is probed at all.
        Dim ObjeSetting = New EntityObject(APP_PARAMETER_SYS_SETTING, APP_PARAMETER_WEB_API_ENABLED, Ret.ConfToken)
        If CBool(ObjeSetting(APP_PARAMETER_VALUE_1)) Then
            Try
                ' A request to the test API URL checks the server. On success True is added to the
                ' existing Ret.Data, which therefore must already exist. The WebException branches
                ' build a new collection instead.
                Dim request = System.Net.WebRequest.Create(New Uri(Ret.ConfToken.ResolveUrlFullPath(APP_SERVER_URL_TEST_API)))
                request.GetResponse()
                Ret.Data.Add(OBRIVIA_APP_MESSAGES.APP_PARAMETER_USER_SERVER_IS_ON, True)
            Catch ex As System.Net.WebException
                ' Any HTTP error other than 404, for example 401 or 500, still counts as a running
                ' server. A 404, or no response at all such as a refused connection or timeout,
                ' counts as off. Only WebException is caught.
                If ex.Response IsNot Nothing AndAlso CType(ex.Response, System.Net.HttpWebResponse).StatusCode <> System.Net.HttpStatusCode.NotFound Then
                    Ret.Data = New BaseCollection
                    Ret.Data.Add(OBRIVIA_APP_MESSAGES.APP_PARAMETER_USER_SERVER_IS_ON, True)
                Else
                    Ret.Data = New BaseCollection
                    Ret.Data.Add(OBRIVIA_APP_MESSAGES.APP_PARAMETER_USER_SERVER_IS_ON, False)
                End If
            End Try
        Else
            ' When the setting is off, the result is False without any request.
            Ret.Data = New BaseCollection
            Ret.Data.Add(OBRIVIA_APP_MESSAGES.APP_PARAMETER_USER_SERVER_IS_ON, False)
        End If
        Ret.Success = True
        Return True
    End Function
    ''' <summary>
    ''' Saves the Web API on/off setting, optionally renames the API folders and requests a page,
    ''' and then asks the client to reload the screen.
    ''' </summary>
    Public Shared Function EnableWebApi(ByVal Entity As OBRIVIA.Objects.EntityObject, ByVal Enable As Boolean, ByVal RefreshApplication As Boolean, ByRef Ret As OBRIVIA.Processing.ProcessManager.ProcessHelper) As Boolean
        Try
            ' The setting is saved first. If saving fails, a critical exception worded with
            ' enabled or disabled is thrown and reaches the Catch.
            Dim ObjectSetting = New EntityObject(APP_PARAMETER_SYS_SETTING, APP_PARAMETER_WEB_API_ENABLED, Ret.ConfToken)
            ObjectSetting(APP_PARAMETER_VALUE_1) = Enable
            If ObjectSetting.Update(True, Nothing, Nothing) Then
                ' With RefreshApplication, any failure in the rename-and-request sequence becomes
                ' only a warning. The saved setting stands and Success is still True.
                If RefreshApplication Then
                    Try
                        ' The steps run in order: rename WEB_API_FOLDER to the off name, request
                        ' the default path and ignore its errors, rename WEB_API_FOLDER_2 to the
                        ' on name, then request again. A failure after the first rename leaves the
                        ' folders in that intermediate state.
                        My.Computer.FileSystem.RenameFile(Ret.ConfToken.MapPath(APP_PARAMETER_WEB_API_FOLDER), APP_PARAMETER_OFF_WEB_API_FOLDER)
                        Try
                            System.Net.WebRequest.Create(Ret.ConfToken.ResolveUrlFullPath(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_SAVING_SCRIPT_DEFAULT_PATH)).GetResponse()
                        Catch ex_1 As Exception
                        End Try
                        My.Computer.FileSystem.RenameFile(Ret.ConfToken.MapPath(APP_PARAMETER_WEB_API_FOLDER_2), APP_PARAMETER_ON_WEB_API_FOLDER)
                        System.Net.WebRequest.Create(Ret.ConfToken.ResolveUrlFullPath(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_SAVING_SCRIPT_DEFAULT_PATH)).GetResponse()
                    Catch ex As Exception
                        Ret.WarningMessage = APP_MESSAGE_WEB_API_WARNING
                    End Try
                End If
            Else
                Throw New OBRIVIA.Exceptions.LocalizedException(APP_MESSAGE_WEB_API & IIf(Enable, APP_MESSAGE_ENABLED, APP_MESSAGE_DISABLED).ToString & OBRIVIA_APP_MESSAGES.APP_MESSAGE_SETTING_SUFFIX, OBRIVIA.Exceptions.LocalizedException.SeverityTypes.Critic, Nothing)
            End If
            ' The success text is the on or off constant followed by the setting suffix.
            Ret.JSCode = OBRIVIA_APP_MESSAGES.APP_MESSAGE_RELOAD_ENTITY_SCREEN
            Ret.SuccessMessage = IIf(Enable, OBRIVIA_APP_MESSAGES.APP_PARAMETER_USER_SERVER_IS_ON, OBRIVIA_APP_MESSAGES.APP_PARAMETER_USER_SERVER_IS_OFF).ToString & OBRIVIA_APP_MESSAGES.APP_MESSAGE_SETTING_SUFFIX
            Ret.Success = True
            Return True
        Catch ex As Exception
            Ret.LastException = ex
            Ret.Success = False
            Return False
        End Try
    End Function

    Public Shared Function EnableOfflineRequirements(ByVal Entity As OBRIVIA.Objects.EntityObject, ByRef Ret As OBRIVIA.Processing.ProcessManager.ProcessHelper) As Boolean
        Try
            ' WithErrors collects failures so that all 14 inserts are attempted. Any failure
            ' raises one exception at the end, and the rows that did insert remain.
            Dim WithErrors As Boolean = False
            ' Each row is loaded by its key, filled in and inserted. The Insert result only sets
            ' WithErrors.
            Dim Obje_EntityObject = New EntityObject(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_MENU_OPTION_SPLIT_BUTTON, OBRIVIA_APP_PARAMETERS.APP_PARAMETER_SAVE_OFFLINE_OBJECT_TT, Ret.ConfToken)
            Obje_EntityObject(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_OBJECT_NAME) = OBRIVIA_APP_PARAMETERS.APP_PARAMETER_SAVE_OFFLINE
            Obje_EntityObject(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_IS_ENABLED) = True
            If Not Obje_EntityObject.Insert(True, Nothing, Nothing) Then WithErrors = True

            Obje_EntityObject = New EntityObject(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_MENU_OPTION_SPLIT_BUTTON, OBRIVIA_APP_PARAMETERS.APP_PARAMETER_LOAD_OFFLINE_OBJECT_TT, Ret.ConfToken)
            Obje_EntityObject(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_OBJECT_NAME) = OBRIVIA_APP_PARAMETERS.APP_PARAMETER_LOAD_OFFLINE
            Obje_EntityObject(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_IS_ENABLED) = True
            If Not Obje_EntityObject.Insert(True, Nothing, Nothing) Then WithErrors = True

            Obje_EntityObject = New EntityObject(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_MENU_OPTION_SPLIT_BUTTON, OBRIVIA_APP_PARAMETERS.APP_PARAMETER_OFFLINE_LOADED_OBJECT_TT, Ret.ConfToken)
            Obje_EntityObject(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_OBJECT_NAME) = OBRIVIA_APP_PARAMETERS.APP_PARAMETER_LATEST_OFFLINE_DRAFT
            Obje_EntityObject(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_IS_ENABLED) = True
            If Not Obje_EntityObject.Insert(True, Nothing, Nothing) Then WithErrors = True


            ' The grid-object button row also sets CHECK_DESIGNER to True, unlike the split-button
            ' rows.
            Obje_EntityObject = New EntityObject(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_ACTION_BUTTON_GRID_OBJECTS, OBRIVIA_APP_PARAMETERS.APP_PARAMETER_CLONE_PROCESS_FILES_NEW_TT, Ret.ConfToken)
            Obje_EntityObject(OBRIVIA_FO_PROPERTY_OBJECT_NAME) = OBRIVIA_APP_PARAMETERS.APP_PARAMETER_FO_BUTTONS
            Obje_EntityObject(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_IS_ENABLED) = True
            Obje_EntityObject(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_CHECK_DESIGNER) = True
            If Not Obje_EntityObject.Insert(True, Nothing, Nothing) Then WithErrors = True

            Obje_EntityObject = New EntityObject(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_MENU_OPTION_SPLIT_BUTTON, OBRIVIA_APP_PARAMETERS.APP_PARAMETER_SCRIPT_QUERY_VIEW_DATA_TT, Ret.ConfToken)
            Obje_EntityObject(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_OBJECT_NAME) = OBRIVIA_APP_PARAMETERS.APP_PARAMETER_TO_SCRIPT_GENERATOR
            Obje_EntityObject(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_IS_ENABLED) = True
            If Not Obje_EntityObject.Insert(True, Nothing, Nothing) Then WithErrors = True

            Obje_EntityObject = New EntityObject(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_MENU_OPTION_SPLIT_BUTTON, OBRIVIA_APP_PARAMETERS.APP_PARAMETER_OBRIVIA_OBJECTS_DESIGN, Ret.ConfToken)
            Obje_EntityObject(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_OBJECT_NAME) = OBRIVIA_APP_PARAMETERS.APP_PARAMETER_ON_BUTTON_CLICK
            Obje_EntityObject(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_IS_ENABLED) = True
            If Not Obje_EntityObject.Insert(True, Nothing, Nothing) Then WithErrors = True

            Obje_EntityObject = New EntityObject(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_MENU_OPTION_SPLIT_BUTTON, OBRIVIA_APP_PARAMETERS.APP_PARAMETER_VIEW_DATA_TABLE_TT, Ret.ConfToken)
            Obje_EntityObject(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_OBJECT_NAME) = OBRIVIA_APP_PARAMETERS.APP_PARAMETER_VIEW_DATA_TABLE
            Obje_EntityObject(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_IS_ENABLED) = True
            If Not Obje_EntityObject.Insert(True, Nothing, Nothing) Then WithErrors = True

            Obje_EntityObject = New EntityObject(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_MENU_OPTION_SPLIT_BUTTON, OBRIVIA_APP_PARAMETERS.APP_PARAMETER_SCRIPT_QUERY_VIEW_DATA_TT_1, Ret.ConfToken)
            Obje_EntityObject(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_OBJECT_NAME) = OBRIVIA_APP_PARAMETERS.APP_PARAMETER_SQLV_DATA
            Obje_EntityObject(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_IS_ENABLED) = True
            If Not Obje_EntityObject.Insert(True, Nothing, Nothing) Then WithErrors = True

            Obje_EntityObject = New EntityObject(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_MENU_OPTION_SPLIT_BUTTON, OBRIVIA_APP_PARAMETERS.APP_PARAMETER_BTNRELOAD_TT, Ret.ConfToken)
            Obje_EntityObject(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_OBJECT_NAME) = OBRIVIA_APP_PARAMETERS.APP_PARAMETER_BTNRELOAD
            Obje_EntityObject(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_IS_ENABLED) = True
            If Not Obje_EntityObject.Insert(True, Nothing, Nothing) Then WithErrors = True


            ' The offline setting row stores the button key name with IS_OFFLINE set to True.
            Obje_EntityObject = New EntityObject(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_OFFLINE_SETTING_OBJECT, OBRIVIA_APP_PARAMETERS.APP_PARAMETER_OFFLINE_SETTING_TT, Ret.ConfToken)
            Obje_EntityObject(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_KEY_NAME) = OBRIVIA_APP_PARAMETERS.APP_PARAMETER_FO_BUTTON_
            Obje_EntityObject(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_IS_OFFLINE) = True
            If Not Obje_EntityObject.Insert(True, Nothing, Nothing) Then WithErrors = True


            ' Four grid-property buttons follow, each with its own process name and target object.
            Obje_EntityObject = New EntityObject(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_ACTION_BUTTON_GRID_PROPERTIES, OBRIVIA_APP_PARAMETERS.APP_PARAMETER_OFFLINE_BUTTON_1_TT, Ret.ConfToken)
            Obje_EntityObject(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_PROCESS_NAME) = OBRIVIA_APP_PARAMETERS.APP_PARAMETER_OFFLINE_BUTTON_1_PROCESS
            Obje_EntityObject(OBRIVIA_FO_PROPERTY_OBJECT_NAME) = OBRIVIA_APP_PARAMETERS.APP_PARAMETER_OFFLINE_BUTTON_1_OBJECT
            Obje_EntityObject(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_IS_ENABLED) = True
            If Not Obje_EntityObject.Insert(True, Nothing, Nothing) Then WithErrors = True

            Obje_EntityObject = New EntityObject(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_ACTION_BUTTON_GRID_PROPERTIES, OBRIVIA_APP_PARAMETERS.APP_PARAMETER_OFFLINE_BUTTON_2_TT, Ret.ConfToken)
            Obje_EntityObject(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_PROCESS_NAME) = OBRIVIA_APP_PARAMETERS.APP_PARAMETER_OFFLINE_BUTTON_2_PROCESS
            Obje_EntityObject(OBRIVIA_FO_PROPERTY_OBJECT_NAME) = OBRIVIA_APP_PARAMETERS.APP_PARAMETER_OFFLINE_BUTTON_2_OBJECT
            Obje_EntityObject(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_IS_ENABLED) = True
            If Not Obje_EntityObject.Insert(True, Nothing, Nothing) Then WithErrors = True

            Obje_EntityObject = New EntityObject(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_ACTION_BUTTON_GRID_PROPERTIES, OBRIVIA_APP_PARAMETERS.APP_PARAMETER_OFFLINE_BUTTON_3_TT, Ret.ConfToken)
            Obje_EntityObject(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_PROCESS_NAME) = OBRIVIA_APP_PARAMETERS.APP_PARAMETER_OFFLINE_BUTTON_3_PROCESS
            Obje_EntityObject(OBRIVIA_FO_PROPERTY_OBJECT_NAME) = OBRIVIA_APP_PARAMETERS.APP_PARAMETER_OFFLINE_BUTTON_3_OBJECT
            Obje_EntityObject(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_IS_ENABLED) = True
            If Not Obje_EntityObject.Insert(True, Nothing, Nothing) Then WithErrors = True

            Obje_EntityObject = New EntityObject(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_ACTION_BUTTON_GRID_PROPERTIES, OBRIVIA_APP_PARAMETERS.APP_PARAMETER_OFFLINE_BUTTON_4_TT, Ret.ConfToken)
            Obje_EntityObject(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_PROCESS_NAME) = OBRIVIA_APP_PARAMETERS.APP_PARAMETER_OFFLINE_BUTTON_4_PROCESS
            Obje_EntityObject(OBRIVIA_FO_PROPERTY_OBJECT_NAME) = OBRIVIA_APP_PARAMETERS.APP_PARAMETER_OFFLINE_BUTTON_4_OBJECT
            Obje_EntityObject(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_IS_ENABLED) = True
            If Not Obje_EntityObject.Insert(True, Nothing, Nothing) Then WithErrors = True

            ' The same fixed message key is used no matter which inserts failed.
            If WithErrors Then
                Throw New OBRIVIA.Exceptions.LocalizedException(APP_MESSAGE_SAME_OFFLINE_REQ_CONFIG, OBRIVIA.Exceptions.LocalizedException.SeverityTypes.Critic, Nothing)
            End If
            Ret.SuccessMessage = APP_MESSAGE_OFFLINE_REQ_CONF_CHANGED
            Ret.Success = True
            Return True
        Catch ex As Exception
            Ret.LastException = ex
            Ret.Success = False
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Reads the stored settings for ReportName, asks EmbedService for an embed configuration, and
    ''' returns the embed URL, access token and id in a new Ret.Data.
    ''' </summary>
    Public Shared Function GetPowerBISettings(ByVal Entity As OBRIVIA.Objects.EntityObject, ByVal ReportName As String, ByRef Ret As OBRIVIA.Processing.ProcessManager.ProcessHelper) As Boolean
        Try
            Dim workspaceId As String = OBRIVIA_APP_MESSAGES.APP_MESSAGE_EMPTY
            Dim reportId As String = OBRIVIA_APP_MESSAGES.APP_MESSAGE_EMPTY
            Dim workspaceCollection As String = OBRIVIA_APP_MESSAGES.APP_MESSAGE_EMPTY
            ' Visual Basic names are case-insensitive, so this call resolves to the private
            ' getPowerBISettings by its five-argument signature. The three strings come back
            ' through ByRef and stay empty when their queries are blank.
            getPowerBISettings(ReportName, Ret.ConfToken, workspaceCollection, workspaceId, reportId)
            'Create an object of type EmbedService.
            Dim service As New PowerBI.Services.EmbedService()
            ' datos is a Visual Basic Collection that EmbedReport fills. Reading a key it did not
            ' add throws, and that exception lands in the Catch.
            Dim datos = New Collection
            'Call the EmbedReport function of the EmbedService to get the embedded report for the configuration details.
            If service.EmbedReport(workspaceCollection, datos, workspaceId, reportId) Then
                ' Ret.Data is replaced by a new collection holding exactly the three embed values.
                Ret.Data = New BaseCollection
                Ret.Data.Add(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_EMBED_URL, datos(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_EMBED_URL))
                Ret.Data.Add(APP_PARAMETER_ACCESS_TOKEN, datos(APP_PARAMETER_ACCESS_TOKEN))
                Ret.Data.Add(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_ID, datos(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_ID))
                Ret.Success = True
                Return True
            Else
                'Flag the service error if any error while generating the embed configuration.
                Ret.LastException = New ArgumentException(service.EmbedConfig.ErrorMessage)
                Ret.Success = False
                Return False
            End If
        Catch ex As Exception
            ' Every exception is wrapped in a critical embed-config error, with the original kept
            ' as the inner exception.
            Ret.LastException = New OBRIVIA.Exceptions.LocalizedException(ex, OBRIVIA_APP_MESSAGES.APP_POWER_BI_ERROR_EMBED_CONFIG, OBRIVIA.Exceptions.LocalizedException.SeverityTypes.Critic, Nothing)
            Ret.Success = False
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Fills the workspace collection, workspace id and report id for one report from its settings
    ''' row, running the stored id queries on the data connection.
    ''' </summary>
    Private Shared Sub getPowerBISettings(ByVal ReportName As String, ByVal ConfToken As OBRIVIA.Configuration.Tokens.ConfToken, ByRef WorkspaceCollection As String, ByRef WorkspaceId As String, ByRef ReportId As String)
        Dim DM As OBRIVIA.Data.DataManager = New OBRIVIA.Data.DataManager(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_DATA_CONNECTION_STRING, False, Nothing)
        Try
            ' The settings row is loaded through a filter built from the report name, with its
            ' quotes doubled.
            Dim ReportSetting As New OBRIVIA.Objects.EntityObject(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_POWER_BI_REPORTS, OBRIVIA_APP_PARAMETERS.APP_PARAMETER_POWER_BI_REPORT_FILTER & Replace(ReportName, "'", "''") & OBRIVIA_APP_MESSAGES.APP_MESSAGE_ENDING_CHAR, ConfToken)
            WorkspaceCollection = ReportSetting(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_WORKSPACE_COLLECTION).ToString
            ' Each id comes from an SQL query stored in the setting, with default vars parsed in,
            ' run through GetValue. A blank query leaves the ByRef value as it was passed.
            If Not IsBlank(ReportSetting(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_WORKSPACE_ID_QUERY).ToString) Then
                WorkspaceId = CStr(DM.GetValue(ConfToken.UserSecurity.ParseDefaultVars(ReportSetting(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_WORKSPACE_ID_QUERY).ToString)))
            End If
            If Not IsBlank(ReportSetting(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_REPORT_ID_QUERY).ToString) Then
                ReportId = CStr(DM.GetValue(ConfToken.UserSecurity.ParseDefaultVars(ReportSetting(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_REPORT_ID_QUERY).ToString)))
            End If
        Catch ex As Exception
            ' Any failure is replaced by a critical settings error; the original exception is not
            ' attached to it.
            Throw New OBRIVIA.Exceptions.LocalizedException(OBRIVIA_APP_MESSAGES.APP_POWER_BI_ERROR_SETTINGS, OBRIVIA.Exceptions.LocalizedException.SeverityTypes.Critic, Nothing)
        Finally
            If Not DM Is Nothing Then DM.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Form-dependency hook for the connection field. It returns the configuration names of the
    ''' chosen connection as new items for the field-name property.
    ''' </summary>
    Public Shared Function ProcessDependeciesConnString(ByVal aSender As ProcessManager.FormSender, ByRef Ret As OBRIVIA.Processing.ProcessManager.ProcessHelper) As List(Of FormAction)
        Try
            Dim lista As New List(Of FormAction)
            Dim PropertiesList As New List(Of String)
            Dim dt As New DataTable
            Dim ls_value As New List(Of BaseCollection)
            'Get the list of connections defined by the client.
            If aSender.PropertyName = OBRIVIA_APP_PARAMETERS.APP_PARAMETER_CONNECTION_ID AndAlso Not IsBlank(aSender.FormValues(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_CONNECTION_ID)) Then
                ' The manager opens the connection whose id is the value selected on the form.
                Dim Data As DataManager = New DataManager(aSender.FormValues(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_CONNECTION_ID).ToString, False, Nothing)
                dt = Data.DataTable(OBRIVIA_QUERIES.OBRIVIA_SQL_GET_CONFIGURATION)
                For Each row As DataRow In dt.Rows
                    ' Each row becomes an item with two keys. The value key is the SQLValueField
                    ' of FIELD_NAME in the values-from-query configuration and holds the NAME
                    ' column; the second key holds the description column.
                    ls_value.Add(New BaseCollection From {
                            {Web.GlobalVars.ConfToken.ObjectsConfiguration(APP_PARAMETER_VALUES_FROM_QUERY).Properties(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_FIELD_NAME).SQLValueField, row(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_NAME)},
                            {OBRIVIA_APP_PARAMETERS.APP_PARAMETER_DESCRIPTION_FIELD, row(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_DESCRIPTION_FIELD)}
                        })
                Next
                PropertiesList.AddRange({OBRIVIA_APP_PARAMETERS.APP_PARAMETER_FIELD_NAME})

                ' A single action replaces the SQL items of the field-name property with the list
                ' just built.
                lista.Add(New ProcessManager.FormAction With {
                .PropertyName = OBRIVIA_APP_PARAMETERS.APP_PARAMETER_FIELD_NAME,
                .changeSQL = True,
                .newSqlItems = ls_value
            })
            End If

            Ret.Success = True
            Return lista
        Catch ex As Exception
            Ret.Success = False
            Ret.LastException = ex
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Saves a new photo for a user record when the caller is that user or an administrator, and
    ''' otherwise answers with a translated warning.
    ''' </summary>
    Public Shared Function ChangePhoto(ByVal Entity As OBRIVIA.Objects.EntityObject, ByVal Photo As String, ByRef Ret As OBRIVIA.Processing.ProcessManager.ProcessHelper) As Boolean
        Try
            'Only the user himself or an administrator can change the photo, otherwise a warning is shown
            If Entity.ConfToken.UserSecurity.UserId.Equals(Entity.Item(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_USER_ID)) OrElse Entity.ConfToken.UserSecurity.RoleId = OBRIVIA_APP_PARAMETERS.APP_PARAMETER_SECURITY_ROLE_ADMIN Then
                ' The photo string is written into the entity and saved through UpdateProcess. A
                ' failed save returns the entity's exception.
                Entity.Item(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_USER_PHOTO) = Photo
                If Entity.UpdateProcess(ObjectSettings.eUpdateType.Standard, OBRIVIA_APP_MESSAGES.APP_MESSAGE_EMPTY) Then
                    Ret.Success = True
                    Return True
                Else
                    Ret.LastException = Entity.LastException
                    Ret.Success = False
                    Return False
                End If
            Else
                ' A refusal comes back as a warning with Success True, so the client shows a
                ' message rather than an error.
                Ret.WarningMessage = OBRIVIA.Web.GlobalVars.WebTranslator.Translate(APP_MESSAGE_CHANGE_OWN_USER_PICTURE, OBRIVIA.Localization.eTranslation_Areas.LogSystem)
                Ret.Success = True
                Return True
            End If
        Catch ex As Exception
            Ret.Success = False
            Ret.LastException = ex
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Update User Profile.
    ''' </summary>
    ''' <param name="Entity">Entity.</param>
    ''' <param name="Ret">ProcessHelper.</param>
    Public Shared Function UpdateUser(ByVal Entity As OBRIVIA.Objects.EntityObject, ByVal Ret As OBRIVIA.Processing.ProcessManager.ProcessHelper) As Boolean
        Try
            If Not Entity.CanUpdate Then
                Ret.LastException = New OBRIVIA.Exceptions.LocalizedException(APP_MSG_NO_UPD_PERMITS, Exceptions.LocalizedException.SeverityTypes.Critic, Nothing)
                Return False
            End If

            If Entity.UpdateProcess(ObjectSettings.eUpdateType.Standard, OBRIVIA_APP_MESSAGES.APP_MESSAGE_EMPTY) Then
                ' The cache and session are cleared only after the user record has been saved.
                Call MyCache.Clear()
                Call MySession.Clear()
                Ret.Success = True
                Return True
            Else
                Ret.Success = False
                Ret.LastException = Entity.LastException
                Return False
            End If
        Catch ex As Exception
            Ret.Success = False
            Ret.LastException = ex
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Insert Import Framework Setting.
    ''' </summary>
    ''' <param name="Entity">Entity.</param>
    ''' <param name="Ret">ProcessHelper.</param>
    Public Shared Function InsertImportSetting(ByVal Entity As OBRIVIA.Objects.EntityObject, ByVal Ret As OBRIVIA.Processing.ProcessManager.ProcessHelper) As Boolean
        Try
            If Not Entity.CanInsert Then
                Ret.LastException = New OBRIVIA.Exceptions.LocalizedException(APP_MSG_NO_INS_PERMITS, Exceptions.LocalizedException.SeverityTypes.Critic, Nothing)
                Return False
            End If

            If Entity.InsertProcess(Entity.TableName, ObjectSettings.eUpdateType.Standard, OBRIVIA_APP_MESSAGES.APP_MESSAGE_EMPTY) Then
                Call MyCache.Clear()
                Call MySession.Clear()
                ' The script reloads the import agent's configuration by agent id, followed by the
                ' reload-from-root fragment; the update variant ends with the reload-entity
                ' fragment.
                Ret.JSCode = OBRIVIA_APP_MESSAGES.APP_MESSAGE_RELOAD_IMPORT_AGENT_CONFIG + Entity(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_AGENT_ID).ToString + OBRIVIA_APP_MESSAGES.APP_MESSAGE_RELOAD_ENTITY_FROM_OBRIVIA
                Ret.Success = True
                Return True
            End If
            ' This point is reached only when InsertProcess returned False.
            Ret.Success = False
            Ret.LastException = Entity.LastException
            Return False
        Catch ex As Exception
            Ret.Success = False
            Ret.LastException = ex
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Udpate Import Framework Setting.
    ''' </summary>
    ''' <param name="Entity">Entity.</param>
    ''' <param name="Ret">ProcessHelper.</param>
    Public Shared Function UpdateImportSetting(ByVal Entity As OBRIVIA.Objects.EntityObject, ByVal Ret As OBRIVIA.Processing.ProcessManager.ProcessHelper) As Boolean
        Try
            If Not Entity.CanUpdate Then
                Ret.LastException = New OBRIVIA.Exceptions.LocalizedException(APP_MSG_NO_UPD_PERMITS, Exceptions.LocalizedException.SeverityTypes.Critic, Nothing)
                Return False
            End If

            If Entity.UpdateProcess(ObjectSettings.eUpdateType.Standard, OBRIVIA_APP_MESSAGES.APP_MESSAGE_EMPTY) Then
                Call MyCache.Clear()
                Call MySession.Clear()
                ' Same reload script as the insert, but ending with the reload-entity fragment.
                Ret.JSCode = OBRIVIA_APP_MESSAGES.APP_MESSAGE_RELOAD_IMPORT_AGENT_CONFIG + Entity(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_AGENT_ID).ToString + OBRIVIA_APP_MESSAGES.APP_MESSAGE_RELOAD_ENTITY
                Ret.Success = True
                Return True
            Else
                Ret.Success = False
                Ret.LastException = Entity.LastException
                Return False
            End If
        Catch ex As Exception
            Ret.Success = False
            Ret.LastException = ex
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Deletes the import process.
    ''' </summary>
    ''' <param name="Entity">Entity to apply the action.</param>
    Public Shared Function DeleteImportSetting(ByVal Entity As OBRIVIA.Objects.EntityObject, ByVal Ret As OBRIVIA.Processing.ProcessManager.ProcessHelper) As Boolean
        Try
            If Not Entity.CanDelete Then
                ' Without delete rights the function returns False with a critical exception under
                ' the APP_MESSAGE_OBRIVIA_AD_MODEL_USERS key.
                Ret.LastException = New OBRIVIA.Exceptions.LocalizedException(APP_MESSAGE_OBRIVIA_AD_MODEL_USERS, Exceptions.LocalizedException.SeverityTypes.Critic, Nothing)
                Return False
            End If
            ' The row is deleted before the folders. If a folder delete then throws, Ret reports
            ' failure although the row is already gone. The agent id and name are read from the
            ' entity after the delete.
            If Entity.DeleteProcess(Entity.TableName, ObjectSettings.eUpdateType.Standard, OBRIVIA_APP_MESSAGES.APP_MESSAGE_EMPTY) Then
                'Delete files. Import Templates and Log
                Dim imp = New Impersonate
                ' File work runs under impersonation, and the Finally undoes it even when a folder
                ' delete throws.
                imp.startImpersonation()
                Try
                    'Check the dorectories.
                    Dim DirLog = Entity.DataManager.GetValue(OBRIVIA_APP_MESSAGES.APP_MESSAGE_GO_IMPORT_LOG_DIR + Entity.Name.ToString + OBRIVIA_APP_MESSAGES.APP_MESSAGE_GO_IMPORT_LOG_DIR_).ToString.Replace(OBRIVIA_APP_MESSAGES.APP_MESSAGE_REPLACE_PATTERN, Entity(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_AGENT_ID).ToString)
                    Dim DirTemplate = Entity.DataManager.GetValue(OBRIVIA_APP_MESSAGES.APP_MESSAGE_GO_IMPORT_TEMPLATE_DIR).ToString.Replace(OBRIVIA_APP_MESSAGES.APP_MESSAGE_REPLACE_PATTERN, Entity(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_AGENT_ID).ToString)
                    ' Each folder is deleted recursively, and only when it exists, so a missing
                    ' folder is not an error.
                    If Directory.Exists(Ret.ConfToken.MapPath(DirLog)) Then
                        Directory.Delete(Ret.ConfToken.MapPath(DirLog), True)
                    End If
                    If Directory.Exists(Ret.ConfToken.MapPath(DirTemplate)) Then
                        Directory.Delete(Ret.ConfToken.MapPath(DirTemplate), True)
                    End If
                Finally
                    imp.undoImpersonation()
                End Try
                Call MyCache.Clear()
                Call MySession.Clear()
                Ret.JSCode = OBRIVIA_APP_MESSAGES.APP_MESSAGE_GO_IMPORTS_SCREEN
                Ret.Success = True
                Return True
            Else
                Ret.Success = False
                Ret.LastException = Entity.LastException
                Return False
            End If
        Catch ex As Exception
            Ret.Success = False
            Ret.LastException = ex
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Updates the local storage setting and notifies its user.
    ''' </summary>
    ''' <param name="Entity">Entity to apply the action.</param>
    Public Shared Function UpdateLocalStorage(ByVal Entity As OBRIVIA.Objects.EntityObject, ByVal Ret As OBRIVIA.Processing.ProcessManager.ProcessHelper) As Boolean
        Try
            If Not Entity.CanUpdate Then
                Ret.LastException = New OBRIVIA.Exceptions.LocalizedException(APP_MSG_NO_UPD_PERMITS, Exceptions.LocalizedException.SeverityTypes.Critic, Nothing)
                Return False
            End If

            If Entity.UpdateProcess(ObjectSettings.eUpdateType.Standard, OBRIVIA_APP_MESSAGES.APP_MESSAGE_EMPTY) Then
                ' After the update, the local storage setting is looked up through a filter on its
                ' key name, with quotes doubled. Its USER_ID decides who receives the
                ' notification.
                Dim CustomEntity = New EntityObject(APP_MESSAGE_LOCALSTORAGE_SETTING, OBRIVIA_APP_MESSAGES.ASP_MESSAGE_GO_CLEAR_LOCALSTORAGE & Replace(CStr(Entity(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_KEY_NAME)), "'", "''") & OBRIVIA_APP_MESSAGES.APP_MESSAGE_ENDING_CHAR, Ret.ConfToken)
                ' The payload carries the key name, plain text, base64 and value-2 fields of the
                ' updated entity.
                Dim Info As New Dictionary(Of String, Object) From {
                    {OBRIVIA_APP_PARAMETERS.APP_PARAMETER_KEY_NAME, Entity(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_KEY_NAME)},
                    {OBRIVIA_APP_PARAMETERS.APP_PARAMETER_PLAIN_TEXT, Entity(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_PLAIN_TEXT)},
                    {OBRIVIA_APP_PARAMETERS.APP_PARAMETER_BASE64, Entity(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_BASE64)},
                    {OBRIVIA_APP_MESSAGES.APP_MESSAGE_LOCALSTORAGE_SETTING_VALUE_2, Entity(OBRIVIA_APP_MESSAGES.APP_MESSAGE_LOCALSTORAGE_SETTING_VALUE_2)}
                }
                ' A Push/Notify event under the local-storage name goes only to the user found in
                ' CustomEntity.
                Call FireGenericUserEvent(New EventHelper(EventHelper.eEventClass.Push, EventHelper.eEventType.Notify) With {
                        .sender = Info,
                        .masterIdentity = OBRIVIA_APP_MESSAGES.APP_MESSAGE_LOCAL_STORAGE
                    }, CStr(CustomEntity(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_USER_ID)))
                Ret.Success = True
                Return True
            Else
                Ret.Success = False
                Ret.LastException = Entity.LastException
                Return False
            End If
        Catch ex As Exception
            Ret.Success = False
            Ret.LastException = ex
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Deletes the local storage setting and notifies its user.
    ''' </summary>
    ''' <param name="Entity">Entity to apply the action.</param>
    Public Shared Function DeleteLocalStorage(ByVal Entity As OBRIVIA.Objects.EntityObject, ByVal Ret As OBRIVIA.Processing.ProcessManager.ProcessHelper) As Boolean
        Try
            If Not Entity.CanDelete Then
                Ret.LastException = New OBRIVIA.Exceptions.LocalizedException(APP_MESSAGE_OBRIVIA_AD_MODEL_USERS, Exceptions.LocalizedException.SeverityTypes.Critic, Nothing)
                Return False
            End If
            If Entity.DeleteProcess(Entity.TableName, ObjectSettings.eUpdateType.Standard, OBRIVIA_APP_MESSAGES.APP_MESSAGE_EMPTY) Then
                ' The same lookup runs after the delete, so the setting's user id must still be
                ' readable once the entity row is gone.
                Dim CustomEntity = New EntityObject(APP_MESSAGE_LOCALSTORAGE_SETTING, OBRIVIA_APP_MESSAGES.ASP_MESSAGE_GO_CLEAR_LOCALSTORAGE & Replace(CStr(Entity(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_KEY_NAME)), "'", "''") & OBRIVIA_APP_MESSAGES.APP_MESSAGE_ENDING_CHAR, Ret.ConfToken)
                ' The delete payload has no value-2 field; it carries only the key name, plain
                ' text and base64 values.
                Dim Info As New Dictionary(Of String, Object) From {
                    {OBRIVIA_APP_PARAMETERS.APP_PARAMETER_KEY_NAME, Entity(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_KEY_NAME)},
                    {OBRIVIA_APP_PARAMETERS.APP_PARAMETER_PLAIN_TEXT, Entity(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_PLAIN_TEXT)},
                    {OBRIVIA_APP_PARAMETERS.APP_PARAMETER_BASE64, Entity(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_BASE64)}
                }
                Call FireGenericUserEvent(New EventHelper(EventHelper.eEventClass.Push, EventHelper.eEventType.Notify) With {
                        .sender = Info,
                        .masterIdentity = OBRIVIA_APP_MESSAGES.APP_MESSAGE_DELETE_LOCAAL_STORAGE
                    }, CStr(CustomEntity(OBRIVIA_APP_PARAMETERS.APP_PARAMETER_USER_ID)))
                Ret.Success = True
                Return True
            Else
                Ret.Success = False
                Ret.LastException = Entity.LastException
                Return False
            End If
        Catch ex As Exception
            Ret.Success = False
            Ret.LastException = ex
            Return False
        End Try
    End Function

End Class
