Imports OBRIVIA.Data
Imports OBRIVIA.Exceptions
Imports OBRIVIA.Filtering
Imports OBRIVIA.Objects.Settings
Imports OBRIVIA.Utilities.General
Imports OBRIVIA.Utilities.SQL
Imports OBRIVIA.Web
Imports OBRIVIA.Caching
Imports System.Web.Mvc
Imports System.Web
Imports System.Web.SessionState
Imports System.Text
Imports OBRIVIA.Controlers.UI
Imports OBRIVIA.Processing.ProcessManager
Imports OBRIVIA.Environment
Imports Resources

Namespace Controlers.UI

  ''' <summary>
  ''' ReadOnly session state lets ASP.NET run this controller's requests without taking the
  ''' exclusive per-session lock. Several of these Ajax calls from one browser session can therefore
  ''' run in parallel, but none of them may write to the session.
  ''' </summary>
  <SessionState(SessionStateBehavior.ReadOnly)>
  Public Class SysController
    Inherits ElvavelController

    ''' <summary>
    ''' One presence entry per combination of userId, moduleName, objectName and objectWhere.
    ''' IsObserverModule builds these entries, refreshes lastView on every poll and drops an entry
    ''' once lastView is more than four seconds old.
    ''' </summary>
    Public Class moduleObserver
      Public Property userId As String
      Public Property userName As String
      Public Property moduleName As String
      Public Property objectName As String
      Public Property objectWhere As String
      Public Property lastView As Date
    End Class

    ''' <summary>
    ''' Shared across every request and user for the life of the application. Inside this class it
    ''' is changed only within SyncLock observersLock, and callers receive a copy of it rather than
    ''' the list itself.
    ''' </summary>
    Public Shared Property observersUsers As New System.Collections.Generic.List(Of moduleObserver)
    ''' <summary>
    ''' Guards every read and write of observersUsers in IsObserverModule. Concurrent requests can
    ''' reach that method because session state is read-only.
    ''' </summary>
    Friend Shared ReadOnly observersLock As New Object

    ''' <summary>
    ''' Creates a configuration object in several steps. It checks the designer flag, the insert
    ''' right and the license values, then copies the posted pairs into a BaseCollection. It may
    ''' create a physical table, runs three guard queries, calls a stored procedure, clears the
    ''' caches and returns the rows that procedure produced.
    ''' </summary>
    <BlacklistCheck()>
    <Compress()>
    Function createObject(ByVal StoredParams() As KeyValuePairs) As ActionResult
      ' Both managers are declared outside the Try so the Finally can close whichever of them was
      ' actually opened, including on early returns and on thrown errors.
      Dim mt As DataManager = Nothing
      Dim dm As DataManager = Nothing
      Dim base As New BaseCollection
      Try
        ' A caller who is not a designer gets a security error payload straight away, and nothing
        ' is logged for it.
        If ConfToken.UserSecurity.IsDesigner = False Then
          Return Json(AjaxError.AjaxSecurityException(StringTable.CachedString799(), StringTable.CachedString800(), Response))
        End If

        If ConfToken.UserSecurity.IsDesigner = True Then
          ' The insert right is read from the settings of one fixed configuration object, not from
          ' the object being created. Without that right the call fails with the localized error
          ' thrown in the matching Else branch.
          If ConfToken.ObjectsConfiguration(StringTable.CachedString801()).CanInsert Then
            ' The license lookup casts the live ApplicationInstance to Global_asax, so it is
            ' skipped under a mock HTTP context. When it runs, the call is refused only if both
            ' license values convert to True.
            If Web.HttpContextManager.IsMockContext = False Then
              If CBool(DirectCast(System.Web.HttpContext.Current.ApplicationInstance, Global_asax).GetSharedCache(Nothing).GetLicenseValue(StringTable.GetString672(), Nothing)) AndAlso CBool(DirectCast(System.Web.HttpContext.Current.ApplicationInstance, Global_asax).GetSharedCache(Nothing).GetLicenseValue(StringTable.CachedString802(), Nothing)) Then
                'Exception se TABLE i Registres estiguin blacklisted per acces a red
                Throw New InvalidOperationException(StringTable.CachedString803())
              End If
            End If

            ' A Nothing value is stored as DBNull.Value so the stored procedure receives a
            ' database NULL. Every posted key is copied, including the control keys read below.
            For Each param In StoredParams
              If param.Value Is Nothing Then
                base.Add(param.Key, DBNull.Value)
              Else
                base.Add(param.Key, param.Value)
              End If
            Next

            ' dm uses the connection string whose id is one of the posted values, so the table
            ' creation and the guard queries run against that database. mt, opened later, uses a
            ' fixed connection id instead.
            dm = New DataManager(ConfToken.UserSecurity.ConnectionStrings(base.Item(StringTable.CachedString804()).ToString))
            ' A table is created first only when both the name value and the field list are
            ' non-blank. The field list is split on '|', and every field becomes an Int32
            ' FieldSettings for the table sName.
            If Util.IsBlank(base.Item(StringTable.CachedString805())) = False AndAlso Util.IsBlank(base.Item(StringTable.CachedString806())) = False Then
              Dim sName As String = base.Item(StringTable.CachedString805()).ToString
              Dim sFields As String = base.Item(StringTable.CachedString806()).ToString
              Dim fc As New Data.FieldSettingsCollection
              For Each s In sFields.Split("|"c)
                ' The fourth argument is True only when the list holds exactly one field. For
                ' example, "Id" gives one field with True, while "Id|Code" gives two fields that
                ' both get False.
                Dim fs As New Data.FieldSettings(dm, s, True, IIf(sFields.Split("|"c).Count = 1, True, False), _
                                                 False, GetType(Integer), False, sName, -1, False, System.Data.DbType.Int32, 0, 0)
                fc.Add(fs)
              Next
              ' CreateTable reports failure through its Boolean result and keeps the error in
              ' LastException. Rethrowing that error sends it to the common catch, which logs it
              ' and returns it to the client.
              If Not dm.CreateTable(sName, fc) Then
                Throw dm.LastException
              End If
            Else
              ' When no table is created, a different posted value must be present, because it
              ' names the entity that the guard queries check next.
              If Util.IsBlank(base.Item(StringTable.CachedString807())) = True Then
                Throw New LocalizedException(StringTable.CachedString808(),
                                             LocalizedException.SeverityTypes.eError, Nothing)
              End If
            End If

            ' The stored procedure that registers the object runs on this fixed connection id,
            ' which is the same id the error log uses as its connection argument.
            mt = New DataManager(ConfToken.UserSecurity.ConnectionStrings(StringTable.CachedText23()))

            Dim sqlDelete = StringTable.CachedString810()
            Dim sqlUpdate = StringTable.CachedString809()
            Dim sqlExcept = StringTable.CachedString811()
            ' Single quotes are doubled before the entity name is appended to the three query
            ' texts. For example, O'Neil becomes O''Neil, so the value stays inside one quoted
            ' literal.
            Dim sEntity As String = base.Item(StringTable.CachedString807()).ToString.Replace("'", "''")
            'funcio que comprova els registres de la taula a clonar
            If Convert.ToBoolean(dm.GetValue(sqlUpdate & sEntity & StringTable.CachedText165())) = True AndAlso
               Convert.ToInt16(dm.GetValue(sqlExcept & sEntity & StringTable.CachedText165())) = 0 Then
              ' Creation is refused when the first guard query returns true and the second returns
              ' a count of zero. The count result is converted with Convert.ToInt16, so it must
              ' fit in a 16-bit integer.
              Throw New LocalizedException(StringTable.CachedString812(),
                                         LocalizedException.SeverityTypes.eError, Nothing)
            End If

            ' Creation is also refused when the delete guard returns true and no field list was
            ' posted. A DBNull field value converts with ToString to an empty string, so it counts
            ' as blank here.
            If Convert.ToBoolean(dm.GetValue(sqlDelete & sEntity & StringTable.CachedText165())) = True AndAlso
              Util.IsBlank(base.Item(StringTable.CachedString806()).ToString) = True Then
              Throw New LocalizedException(StringTable.CachedString813(),
                                          LocalizedException.SeverityTypes.eError, Nothing)
            End If

            ' Receives the result set of the registering stored procedure. That table becomes the
            ' JSON response.
            Dim dt As New System.Data.DataTable

            ' The whole BaseCollection is passed as the procedure's parameters, including the
            ' control keys used above.
            If mt.ExecuteStoredResult(StringTable.CachedString814(),
                                      base,
                                      dt) Then
              ' Once registration succeeds, both the shared cache and the per-user session store
              ' are cleared, so later requests do not see configuration cached before the new
              ' object existed.
              Caching.MyCache.Clear()
              Web.MySession.Clear()
              Return Json(SQLUtilities.DataTableToList(dt, ConfToken))
            Else
              ' The manager reports failure through a False result and keeps the error in
              ' LastException. Rethrowing it sends it through the same logging path as every other
              ' error.
              Throw mt.LastException
            End If
          Else
            Throw New LocalizedException(StringTable.CachedString815(), LocalizedException.SeverityTypes.eError, Nothing)
          End If
        Else
          Throw New LocalizedException(StringTable.CachedString800(), LocalizedException.SeverityTypes.eError, Nothing)
        End If
      Catch ex As Exception
        ' Every error in this method is logged at error severity with the current user's name and
        ' id, and is then returned to the client as an Ajax error payload instead of an HTTP
        ' failure.
        Sentinel.logControllerErrors(ex, Sentinel.eErrorSeverity.eError, StringTable.CachedString816(), StringTable.CachedText56(), StringTable.CachedText56(), StringTable.CachedText23(), StringTable.CachedString817(), ConfToken.UserSecurity.UserName, ConfToken.UserSecurity.UserId, StringTable.CachedText56())
        Return Json(AjaxError.AjaxException(StringTable.CachedString818(), ex, Response))
      Finally
        ' Runs on every exit path, including the early security return, so each manager that was
        ' opened gets closed exactly once.
        If mt IsNot Nothing Then mt.Close()
        If dm IsNot Nothing Then dm.Close()
      End Try

    End Function

    ''' <summary>
    ''' Applies an update to a configuration object. It follows the same pattern as createObject: a
    ''' designer gate, a right read from the same fixed configuration object (CanUpdate here), a
    ''' parameter copy with DBNull for Nothing, and one stored procedure on the fixed connection. On
    ''' success it clears the caches and returns True.
    ''' </summary>
    <BlacklistCheck()>
    <Compress()>
    Function updateObject(ByVal StoredParams() As KeyValuePairs) As ActionResult
      Dim mt As DataManager = Nothing
      Dim base As New BaseCollection

      Try
        If ConfToken.UserSecurity.IsDesigner = False Then
          Return Json(AjaxError.AjaxSecurityException(StringTable.CachedString799(), StringTable.CachedString819(), Response))
        End If

        If ConfToken.UserSecurity.IsDesigner = True Then
          If ConfToken.ObjectsConfiguration(StringTable.CachedString801()).CanUpdate Then


            ' This method uses only one connection. Unlike createObject, it makes no table changes
            ' and runs no guard queries before the procedure.
            mt = New DataManager(ConfToken.UserSecurity.ConnectionStrings(StringTable.CachedText23()))

            ' Nothing is sent as DBNull.Value so the procedure receives a database NULL for that
            ' parameter.
            For Each param In StoredParams
              If param.Value Is Nothing Then
                base.Add(param.Key, DBNull.Value)
              Else
                base.Add(param.Key, param.Value)
              End If
            Next

            ' ExecuteStored returns no rows, only a success flag. A False result means the error
            ' is waiting in LastException.
            If mt.ExecuteStored(StringTable.CachedString820(), base) Then
              ' Caches are cleared only after a successful update, so a failed call leaves the
              ' cached configuration in place.
              Caching.MyCache.Clear()
              Web.MySession.Clear()
              Return Json(True)
            Else
              Throw mt.LastException
            End If
          Else
            Throw New LocalizedException(StringTable.CachedString821(), LocalizedException.SeverityTypes.eError, Nothing)
          End If
        Else
          Throw New LocalizedException(StringTable.CachedString819(), LocalizedException.SeverityTypes.eError, Nothing)
        End If
      Catch ex As Exception
        ' The log entry differs from createObject's only in the action text, so the two methods
        ' can be told apart in the error log.
        Sentinel.logControllerErrors(ex, Sentinel.eErrorSeverity.eError, StringTable.CachedString816(), StringTable.CachedText56(), StringTable.CachedText56(), StringTable.CachedText23(), StringTable.CachedString822(), ConfToken.UserSecurity.UserName, ConfToken.UserSecurity.UserId, StringTable.CachedText56())
        Return Json(AjaxError.AjaxException(StringTable.CachedString823(), ex, Response))

      Finally
        ' Closes the single manager whether the update succeeded, failed or returned early.
        If mt IsNot Nothing Then mt.Close()

      End Try

    End Function

    ''' <summary>
    ''' Changes skin variables in memory only. Values are written into the shared GlobalVars.Skins
    ''' entry, and saveSkinCacheVars is the call that stores them, while resetSkinCacheVars reloads
    ''' the caches.
    ''' </summary>
    <BlacklistCheck()>
    <Compress()>
    Function setSkinCacheVars(ByVal VarValues() As KeyValuePairs, Optional ByVal SkinId As String = "") As ActionResult
      Try
        If ConfToken.UserSecurity.IsDesigner = False Then
          Return Json(AjaxError.AjaxSecurityException(StringTable.CachedString799(), StringTable.CachedString824(), Response))
        End If

        If ConfToken.UserSecurity.IsDesigner = True Then
          ' A blank SkinId falls back to the skin of the designer's active interface, so callers
          ' may omit it to edit the skin they are currently viewing.
          If Util.IsBlank(SkinId) Then
            SkinId = ConfToken.UserSecurity.Profile.ActiveInterface.Skin
          End If

          ' GlobalVars.Skins is process-wide, so every other session that uses this skin sees an
          ' edited value at once.
          Dim itemSkin As Environment.Skin = GlobalVars.Skins(SkinId)

          ' Only keys the skin already defines are changed, and unknown keys are skipped without
          ' an error. Values are applied in array order, so when a later pair fails, the pairs
          ' before it stay applied.
          For Each kvp In VarValues
            If itemSkin.Variables.Keys.Contains(kvp.Key) Then
              itemSkin.Variables(kvp.Key).VarValue = kvp.Value.ToString
            End If
          Next
          Return Json(True)
        Else
          Throw New LocalizedException(StringTable.CachedString824(), LocalizedException.SeverityTypes.eError, Nothing)
        End If

      Catch ex As Exception
        ' Skin errors are logged at info severity, while the create and update methods log at
        ' error severity.
        Sentinel.logControllerErrors(ex, Sentinel.eErrorSeverity.eInfo, StringTable.CachedString816(), StringTable.CachedText56(), StringTable.CachedText56(), StringTable.CachedText23(), StringTable.CachedString825(), ConfToken.UserSecurity.UserName, ConfToken.UserSecurity.UserId, StringTable.CachedText56())
        Return Json(AjaxError.AjaxException(StringTable.CachedString826(), ex, Response))
      End Try

    End Function

    ''' <summary>
    ''' Stores the current in-memory variables of a skin (blank SkinId means the active interface's
    ''' skin) through updateCachedVars, using the configuration database's connection string and
    ''' database type. Its result goes to the client as it is.
    ''' </summary>
    <Compress()>
    <BlacklistCheck()>
    Function saveSkinCacheVars(Optional ByVal SkinId As String = "") As ActionResult
      Try
        If ConfToken.UserSecurity.IsDesigner = False Then
          Return Json(AjaxError.AjaxSecurityException(StringTable.CachedString799(), StringTable.CachedString824(), Response))
        End If

        If ConfToken.UserSecurity.IsDesigner = True Then
          If Util.IsBlank(SkinId) Then
            SkinId = ConfToken.UserSecurity.Profile.ActiveInterface.Skin
          End If

          ' The skin is taken from the same shared collection that setSkinCacheVars edits, so this
          ' call stores exactly the values set by earlier calls.
          Dim itemSkin As Environment.Skin = GlobalVars.Skins(SkinId)

          Return Json(itemSkin.updateCachedVars(ConfToken.ConfConnString, ConfToken.ConfDBType))
        Else
          Throw New LocalizedException(StringTable.CachedString824(), LocalizedException.SeverityTypes.eError, Nothing)
        End If

      Catch ex As Exception
        Sentinel.logControllerErrors(ex, Sentinel.eErrorSeverity.eInfo, StringTable.CachedString816(), StringTable.CachedText56(), StringTable.CachedText56(), StringTable.CachedText23(), StringTable.CachedString827(), ConfToken.UserSecurity.UserName, ConfToken.UserSecurity.UserId, StringTable.CachedText56())
        Return Json(AjaxError.AjaxException(StringTable.CachedString828(), ex, Response))
      End Try

    End Function

    ''' <summary>
    ''' Designer-only trigger for SysProcess.ReloadCache. A fresh ProcessHelper is passed in, and
    ''' the reload's result is returned as JSON.
    ''' </summary>
    <Compress()>
    <BlacklistCheck()>
    Function resetSkinCacheVars() As ActionResult
      Try
        If ConfToken.UserSecurity.IsDesigner = False Then
          Return Json(AjaxError.AjaxSecurityException(StringTable.CachedString799(), StringTable.CachedString829(), Response))
        End If

        If ConfToken.UserSecurity.IsDesigner = True Then
          ' A new ProcessHelper is created for each call. No state is carried between reloads.
          Dim pgr As New ProcessHelper
          Return Json(SysProcess.ReloadCache(Nothing, pgr))
        Else
          Throw New LocalizedException(StringTable.CachedString829(), LocalizedException.SeverityTypes.eError, Nothing)
        End If

      Catch ex As Exception
        Sentinel.logControllerErrors(ex, Sentinel.eErrorSeverity.eInfo, StringTable.CachedString816(), StringTable.CachedText56(), StringTable.CachedText56(), StringTable.CachedText23(), StringTable.CachedString830(), ConfToken.UserSecurity.UserName, ConfToken.UserSecurity.UserId, StringTable.CachedText56())
        Return Json(AjaxError.AjaxException(StringTable.CachedString831(), ex, Response))
      End Try

    End Function

    ''' <summary>
    ''' Returns the current user's search criteria that match FindString for one object, or for all
    ''' objects when ObjectName is blank. No designer check is made.
    ''' </summary>
    <Compress()>
    <BlacklistCheck()>
    Function SearchObjects(ByVal FindString As String, ByVal EnableCount As Boolean, ByVal ObjectName As String) As ActionResult
      Dim d As BaseCollection
      Try

        ' A blank object name is replaced by the fixed text that the other log calls use as their
        ' blank argument, before it reaches GetSearchCriterias.
        If Util.IsBlank(ObjectName) Then
          ObjectName = StringTable.CachedText56()
        End If

        d = Search.GetSearchCriterias(ConfToken.UserSecurity.UserId, FindString, ObjectName)

        'Posem a zero el count
        If EnableCount Then
          For Each se As SearchCriteria In d.Values
            se.Count = 0
          Next
        End If

        Return Json(d)

      Catch ex As Exception
        ' FindString is added to the log detail so the failing search text can be found in the
        ' log.
        Sentinel.logControllerErrors(ex, Sentinel.eErrorSeverity.eWarning, StringTable.CachedString816(), ObjectName, StringTable.CachedText56(), StringTable.CachedText23(), StringTable.CachedString832(), ConfToken.UserSecurity.UserName, ConfToken.UserSecurity.UserId, StringTable.CachedString833() & FindString)
        Return Json(AjaxError.AjaxException(StringTable.CachedString834(), ex, Response))
      End Try
    End Function

    ''' <summary>
    ''' Loads the current user's saved search-criteria settings, keyed by the user id from the
    ''' configuration token.
    ''' </summary>
    <Compress()>
    <BlacklistCheck()>
    Function getUserSearchSettings() As ActionResult
      Dim d As BaseCollection
      Try
        d = Search.GetUserSearchCriteriaSettings(ConfToken.UserSecurity.UserId)

        Return Json(d)

      Catch ex As Exception
        Sentinel.logControllerErrors(ex, Sentinel.eErrorSeverity.eWarning, StringTable.CachedString816(), StringTable.CachedText56(), StringTable.CachedText56(), StringTable.CachedText23(), StringTable.CachedString835(), ConfToken.UserSecurity.UserName, ConfToken.UserSecurity.UserId, StringTable.CachedText56())
        Return Json(AjaxError.AjaxException(StringTable.CachedString836(), ex, Response))

      End Try
    End Function

    ''' <summary>
    ''' Stores the order of the user's search criteria. The posted pairs are turned into a DataTable
    ''' by ArrayToDatatable before being handed to the search layer.
    ''' </summary>
    <Compress()>
    <BlacklistCheck()>
    Function saveUserSearchSettingsOrder(ByVal OrderedObjects() As KeyValuePairs) As ActionResult
      Try
        Return Json(Search.SaveUserSearchCriteriaOrder(ConfToken.UserSecurity.UserId, SQLUtilities.ArrayToDatatable(OrderedObjects)))
      Catch ex As Exception
        Sentinel.logControllerErrors(ex, Sentinel.eErrorSeverity.eWarning, StringTable.CachedString816(), StringTable.CachedText56(), StringTable.CachedText56(), StringTable.CachedText23(), StringTable.CachedString837(), ConfToken.UserSecurity.UserName, ConfToken.UserSecurity.UserId, StringTable.CachedText56())
        Return Json(AjaxError.AjaxException(StringTable.CachedString837(), ex, Response))
      End Try
    End Function

    ''' <summary>
    ''' Stores whether a single search criterion, identified by SearchId, is checked for the current
    ''' user.
    ''' </summary>
    <Compress()>
    <BlacklistCheck()>
    Function saveUserSearchSettingsCheck(ByVal SearchId As String, ByVal Checked As Boolean) As ActionResult
      Try
        Return Json(Search.SaveUserSearchCriteriaCheck(ConfToken.UserSecurity.UserId, SearchId, Checked))
      Catch ex As Exception
        Sentinel.logControllerErrors(ex, Sentinel.eErrorSeverity.eWarning, StringTable.CachedString816(), StringTable.CachedText56(), StringTable.CachedText56(), StringTable.CachedText23(), StringTable.CachedString838(), ConfToken.UserSecurity.UserName, ConfToken.UserSecurity.UserId, StringTable.CachedText56())
        Return Json(AjaxError.AjaxException(StringTable.CachedString838(), ex, Response))
      End Try
    End Function

    ''' <summary>
    ''' Reports whether configuration object ObjectName1 considers ObjectName2 related through
    ''' AreParents. Either name being blank short-circuits to False without touching the
    ''' configuration.
    ''' </summary>
    <Compress()>
    <BlacklistCheck()>
    Function AreParents(ByVal ObjectName1 As String, ByVal ObjectName2 As String) As ActionResult
      If Util.IsBlank(ObjectName1) OrElse Util.IsBlank(ObjectName2) Then Return Json(False)
      ' This lookup is outside any Try, so an error here reaches the MVC pipeline instead of being
      ' turned into an Ajax error payload.
      Dim objs As ObjectSettings = ConfToken.ObjectsConfiguration(ObjectName1)

      Return Json(objs.AreParents(ObjectName2))
    End Function

    ''' <summary>
    ''' Returns the properties and related objects of an object for a designer UI.
    ''' </summary>
    <Compress()>
    <BlacklistCheck()>
    Function getRelatedObjetsAndProps(ByVal ObjectName As String) As ActionResult
      Try
        Dim RelatedObjs As New ObjRelatedHelper
        Dim os = ConfToken.ObjectsConfiguration(ObjectName)
        ' A collection object is replaced by its DefaultChild, so the properties and relations
        ' returned belong to the child's settings. Only one level is resolved.
        If os.IsCollection Then os = ConfToken.ObjectsConfiguration(os.DefaultChild)
        RelatedObjs.Properties = os.PropertiesWithDefinition
        RelatedObjs.RelatedObjects = os.RelatedObjects
        Return Json(RelatedObjs)
      Catch ex As Exception
        Sentinel.logControllerErrors(ex, Sentinel.eErrorSeverity.eWarning, StringTable.CachedString816(), ObjectName, StringTable.CachedText56(), StringTable.CachedText23(), StringTable.CachedString839(), ConfToken.UserSecurity.UserName, ConfToken.UserSecurity.UserId, StringTable.CachedText56())
        Return Json(AjaxError.AjaxException(StringTable.CachedString840(), ex, Response))
      End Try
    End Function

    ''' <summary>
    ''' Serializable container that lets getRelatedObjetsAndProps return the properties and the
    ''' related objects in one JSON object.
    ''' </summary>
    <Serializable()>
    Public Class ObjRelatedHelper
      Public RelatedObjects As ObjectRelationsSettingsCollection
      Public Properties As ObjectPropertyCollection
    End Class

    ''' <summary>
    ''' Returns the settings of one data view, or JSON False when none matches.
    ''' </summary>
    <Compress()>
    <BlacklistCheck()>
    Function getView(ByVal ObjectName As String, ByVal ViewName As String) As ActionResult
      Try
        Dim defaultV As ObjectDataViewSettings = Nothing
        ' With a blank ViewName, the first view flagged IsDefault in the DataViews enumeration
        ' order is chosen. When several views are flagged, only that first one counts.
        If Util.IsBlank(ViewName) Then
          For Each settings In ConfToken.ObjectsConfiguration(ObjectName).DataViews.Values
            If settings.IsDefault Then
              defaultV = settings
              Exit For
            End If
          Next
        Else
          ' A named view is checked with Contains first, so an unknown name gives False instead of
          ' an indexer error.
          If ConfToken.ObjectsConfiguration(ObjectName).DataViews.Contains(ViewName) Then
            defaultV = ConfToken.ObjectsConfiguration(ObjectName).DataViews(ViewName)
          End If
        End If
        If defaultV IsNot Nothing Then
          Return Json(defaultV)
        Else
          Return Json(False)
        End If
      Catch ex As Exception
        Sentinel.logControllerErrors(ex, Sentinel.eErrorSeverity.eWarning, StringTable.CachedString816(), ObjectName, StringTable.CachedText56(), StringTable.CachedText23(), StringTable.CachedString841(), ConfToken.UserSecurity.UserName, ConfToken.UserSecurity.UserId, StringTable.CachedString842() & ViewName)
        Return Json(AjaxError.AjaxException(StringTable.CachedString843(), ex, Response))
      End Try
    End Function

    ''' <summary>
    ''' Gathers what a filter editor needs: the saved filters of an object plus two lookup lists
    ''' that come from one stored procedure call.
    ''' </summary>
    <BlacklistCheck()>
    <Compress()>
    Function getFilters(ByVal ObjectName As String) As ActionResult
      Dim dm As DataManager = Nothing
      Try
        Dim o As New FilterManagerHelper
        Dim d As New System.Data.DataSet
        dm = New DataManager(ConfToken.UserSecurity.ConnectionStrings(StringTable.CachedText23()))
        ' The fourth argument names the result table inside the DataSet. Later lines read the two
        ' lookup tables back from the DataSet by their own names.
        dm.ExecuteStoredResult(StringTable.CachedString844(), New BaseCollection, d, StringTable.CachedString845())
        ' A Nothing or empty object name yields an empty SearchSettingsCollection, while the
        ' lookup lists are still loaded.
        If ObjectName Is Nothing OrElse ObjectName.Length = 0 Then
          o.Filters = New SearchSettingsCollection
        Else
          o.Filters = Global.OBRIVIA.UI.List.LoadFilters(ObjectName)
        End If
        o.Types = SQLUtilities.DataTableToList(d.Tables(StringTable.CachedString846()), ConfToken)
        o.FilterTypes = SQLUtilities.DataTableToList(d.Tables(StringTable.CachedString847()), ConfToken)

        Return Json(o)
      Catch ex As Exception
        Sentinel.logControllerErrors(ex, Sentinel.eErrorSeverity.eWarning, StringTable.CachedString816(), ObjectName, StringTable.CachedText56(), StringTable.CachedText23(), StringTable.CachedString848(), ConfToken.UserSecurity.UserName, ConfToken.UserSecurity.UserId, StringTable.CachedText56())
        Return Json(AjaxError.AjaxException(StringTable.CachedString849(), ex, Response))
      Finally
        If dm IsNot Nothing Then dm.Close()
      End Try
    End Function

    ''' <summary>
    ''' Serializable JSON payload for getFilters. Types and FilterTypes are rows converted to lists
    ''' of BaseCollection.
    ''' </summary>
    <Serializable()>
    Public Class FilterManagerHelper
      Public Filters As SearchSettingsCollection
      Public Types As List(Of BaseCollection)
      Public FilterTypes As List(Of BaseCollection)
    End Class

    ''' <summary>
    ''' Creates or updates a saved filter through one stored procedure, reloads the filter settings
    ''' of the affected object and returns the filter id as text.
    ''' </summary>
    <Compress()>
    <BlacklistCheck()>
    Function saveFilter(ByVal SearchId As String, ByVal FilterName As String, ByVal ObjectName As String,
                        ByVal [Type] As String, ByVal Generic As Boolean, ByVal Properties() As FilterSaveHelper) As ActionResult
      Dim dm As DataManager = Nothing
      Try
        dm = New DataManager(ConfToken.UserSecurity.ConnectionStrings(StringTable.CachedText23()))
        Dim bc As New BaseCollection
        ' Starts as the posted object and becomes its DefaultChild when the object is a
        ' collection. Filter settings are reloaded on that target after the save.
        Dim sTableToReload As String = ObjectName

        ' When the lower-cased SearchId contains the marker text, the id is sent as DBNull, which
        ' marks a new filter. Any other value is sent as the id of an existing filter.
        If SearchId.ToLower.Contains(StringTable.CachedString850()) = True Then
          bc.Add(StringTable.CachedString851(), DBNull.Value)
        Else
          bc.Add(StringTable.CachedString851(), SearchId)
        End If
        bc.Add(StringTable.CachedString852(), FilterName)
        bc.Add(StringTable.GetString467(), ObjectName)
        bc.Add(StringTable.CachedText369(), [Type])
        bc.Add(StringTable.CachedString853(), Generic)
        bc.Add(StringTable.CachedText171(), ConfToken.UserSecurity.UserId)
        ' The property definitions travel to the procedure as a DataTable built from the posted
        ' FilterSaveHelper array.
        bc.Add(StringTable.CachedString854(), SQLUtilities.ArrayToDatatable(Properties))

        If ConfToken.ObjectsConfiguration(ObjectName).IsCollection Then
          sTableToReload = ConfToken.ObjectsConfiguration(ObjectName).DefaultChild
        End If
        ' The save must succeed before any cache is touched. A failed save leaves the loaded
        ' filter settings unchanged.
        If dm.ExecuteStored(StringTable.CachedString855(), bc) Then
          'Reload cachés
          ConfToken.ObjectsConfiguration.Reload(sTableToReload, ObjectSettings.eReloadType.FilterSettingsOnly)
          ' Called straight after Reload, with its result discarded, so the current user's search
          ' settings are worked out again from the reloaded data.
          ConfToken.ObjectsConfiguration(sTableToReload).SearchSettings(ConfToken.UserSecurity)

          ' Returns whatever the id entry of bc holds after the procedure. If the procedure leaves
          ' a new filter's DBNull there, the client receives an empty string.
          Return Json(bc.Item(StringTable.CachedString851()).ToString)
        Else
          Throw dm.LastException
        End If
      Catch ex As Exception
        Sentinel.logControllerErrors(ex, Sentinel.eErrorSeverity.eWarning, StringTable.CachedString816(), ObjectName, StringTable.CachedText56(), StringTable.CachedText23(), StringTable.CachedString856(), ConfToken.UserSecurity.UserName, ConfToken.UserSecurity.UserId, StringTable.CachedString857() & FilterName)
        Return Json(AjaxError.AjaxException(StringTable.CachedString858(), ex, Response))
      Finally
        If dm IsNot Nothing Then dm.Close()
      End Try
    End Function

    ''' <summary>
    ''' Stores or previews a data view. Blank SQL is generated from Properties, and the SQL is
    ''' always checked with testView first. A blank Mode or one particular Mode value saves it and
    ''' returns the reloaded view, while any other Mode returns the SQL without saving.
    ''' </summary>
    <Compress()>
    <BlacklistCheck()>
    Function saveView(ByVal ObjectName As String, ByVal ViewName As String, ByVal Mode As String, ByVal Properties() As FilterSaveHelper, ByVal SQL As String) As ActionResult
      Dim mt As DataManager = Nothing
      Try
        If ConfToken.UserSecurity.IsDesigner = False Then
          Return Json(AjaxError.AjaxSecurityException(StringTable.CachedString799(), StringTable.CachedString859(), Response))
        End If

        If ConfToken.UserSecurity.IsDesigner = True Then
          mt = New DataManager(ConfToken.UserSecurity.ConnectionStrings(StringTable.CachedText23()))
          Dim base As New BaseCollection

          ' Supplied SQL takes precedence. Properties are used to build SQL only when SQL is
          ' blank, and then they must not be Nothing.
          If Util.IsBlank(SQL) Then SQL = getSqlFromProps(ObjectName, Properties)

          ' testView either returns True or throws, so an invalid query leaves through the catch
          ' block, and the empty Else branch is never reached.
          If testView(ObjectName, SQL) Then
            If Util.IsBlank(Mode) Or Mode = StringTable.CachedString860() Then
              base.Add(StringTable.GetString467(), ObjectName)
              base.Add(StringTable.CachedString861(), ViewName)
              ' The view name is sent under two parameter keys.
              base.Add(StringTable.CachedText112(), ViewName)
              base.Add(StringTable.CachedString862(), SQL)
              ' The property table is sent only when Properties were posted. Hand-written SQL can
              ' be saved without them.
              If Properties IsNot Nothing Then base.Add(StringTable.CachedString863(), SQLUtilities.ArrayToDatatable(Properties))
              If mt.ExecuteStored(StringTable.CachedString864(), base) = True Then

                ' Only view settings of the object are reloaded, so DataViews(ViewName) on the
                ' next line returns the row just stored.
                ConfToken.ObjectsConfiguration.Reload(ObjectName, ObjectSettings.eReloadType.ViewSettingsOnly)

                Return Json(ConfToken.ObjectsConfiguration(ObjectName).DataViews(ViewName))
              Else
                Throw mt.LastException
              End If
            Else
              ' Preview path: the generated or supplied SQL is returned as it is, and no database
              ' write happens.
              Return Json(SQL)
            End If

          Else 'Se comprueba en function testView
          End If
        Else
          Throw New LocalizedException(StringTable.CachedString859(), LocalizedException.SeverityTypes.eError, Nothing)
        End If

      Catch ex As Exception
        Sentinel.logControllerErrors(ex, Sentinel.eErrorSeverity.eWarning, StringTable.CachedString816(), ObjectName, StringTable.CachedText56(), StringTable.CachedText23(), StringTable.CachedString865(), ConfToken.UserSecurity.UserName, ConfToken.UserSecurity.UserId, StringTable.CachedString842() & ViewName)
        Return Json(AjaxError.AjaxException(StringTable.CachedString866(), ex, Response))
      Finally
        If mt IsNot Nothing Then mt.Close()
      End Try
    End Function

    ''' <summary>
    ''' Designer-only check of view SQL. It returns True when testView passes, and otherwise logs
    ''' the SQL at info severity and returns the error.
    ''' </summary>
    <Compress()>
    <BlacklistCheck()>
    Function validateView(ByVal ObjectName As String, ByVal SQL As String) As ActionResult
      Try
        If ConfToken.UserSecurity.IsDesigner = False Then
          Return Json(AjaxError.AjaxSecurityException(StringTable.CachedString799(), StringTable.CachedString859(), Response))
        End If
        testView(ObjectName, SQL)
        Return Json(True)
      Catch ex As Exception
        Sentinel.logControllerErrors(ex, Sentinel.eErrorSeverity.eInfo, StringTable.CachedString816(), ObjectName, StringTable.CachedText56(), StringTable.CachedText23(), StringTable.CachedString867(), ConfToken.UserSecurity.UserName, ConfToken.UserSecurity.UserId, StringTable.CachedString868() & SQL)
        Return Json(AjaxError.AjaxException(StringTable.CachedString869(), ex, Response))
      End Try
    End Function
    ''' <summary>
    ''' Runs SQL against the object's own connection and checks that every key field of the object
    ''' appears as a result column. It returns True or throws, and never returns False.
    ''' </summary>
    <BlacklistCheck()>
    <Compress()>
    Public Shared Function testView(ByVal ObjectName As String, ByVal SQL As String) As Boolean
      ' The connection comes from the object's ConnStringId through the current user's connection
      ' strings, not from the fixed configuration connection.
      Dim dm As New DataManager(ConfToken.UserSecurity.ConnectionStrings(ConfToken.ObjectsConfiguration(ObjectName).ConnStringId))
      Try
      ' Default-variable substitution by ParseDefaultVars happens only when the SQL contains the
      ' marker text.
      If SQL.Contains(StringTable.CachedString870()) Then
        SQL = ConfToken.UserSecurity.ParseDefaultVars(SQL)
      End If
      Dim DT As New System.Data.DataTable
      ' TestSql fills DT with the result's columns. On failure its error is rethrown from
      ' LastException.
      If dm.TestSql(SQL, DT, Nothing) Then
        'Ens asegurem que totes las CK existeixin
        For Each k In ConfToken.ObjectsConfiguration(ObjectName).Keys.Values
          ' For example, if the object's key is "Id" and the SQL only selects "Name", the call
          ' throws with "Id" as its argument. saveView therefore never stores a view that lacks a
          ' key column.
          If Not DT.Columns.Contains(k.FieldName) Then
            Throw New LocalizedException(StringTable.CachedString871(), k.FieldName)
          End If
        Next
        Return True
      Else
        Throw dm.LastException
      End If
      Finally
        ' The connection is closed on both the success path and the throwing path.
        dm.Close()
      End Try
    End Function

    ''' <summary>
    ''' Builds a SELECT statement for an object from a list of properties. Key fields are selected
    ''' first, then one column per property under its Label. Joins are added for multi-step object
    ''' paths, and lookup subqueries for list-type properties whose display and value fields differ.
    ''' </summary>
    Public Shared Function getSqlFromProps(ByVal ObjectName As String, ByVal Properties() As FilterSaveHelper) As String
      Try
        Dim sSql As String = StringTable.CachedText56()
        Dim sFrom As New StringBuilder
        Dim sFields As New StringBuilder
        ' Prefix for the generated lookup aliases. Together with cont it gives one alias per
        ' lookup subquery.
        Dim sPreAlias As String = StringTable.CachedString872()
        Dim os As ObjectSettings = ConfToken.ObjectsConfiguration(ObjectName)
        ' Records which parent/child joins have already been emitted. It is seeded with the root
        ' object so its table is not joined twice.
        Dim AliasObj As New ArrayList
        Dim cont As Integer = 1
        ' Every column name already selected (key field names and labels). It is used to reject a
        ' Label that would produce a duplicate column.
        Dim allFields As New List(Of String)

        ' This manager is used only for quote characters and QuoteName. No statement is executed
        ' through it.
        Dim dm As New DataManager(os.ConnStringId, False, Nothing)

        AliasObj.Add(ObjectName)

        ' Each key field is formatted from its own TableName and FieldName between the
        ' connection's quote characters, separated by the list separator text after the first one.
        For Each It In os.Keys.Values
          If Not Util.IsBlank(sFields.ToString) Then sFields.Append(StringTable.CachedText386())
          sFields.Append(String.Format(dm.OpenQuote & StringTable.CachedString873() & dm.CloseQuote & StringTable.CachedText336() & dm.OpenQuote & StringTable.CachedString874() & dm.CloseQuote, _
                                     It.TableName, It.FieldName))
          allFields.Add(It.FieldName)
        Next

        For Each prop In Properties

          ' A label equal to a key field or to an earlier label throws. For example, with key
          ' "Id", labels "Name" and then "Id" fail on the second property, and so would two
          ' properties both labelled "Total".
          If allFields.Contains(prop.Label) = True Then
            Throw New LocalizedException(StringTable.CachedString875(), prop.Label)
          End If

          ' A path containing the marker is split on '|' and walked in consecutive pairs. For
          ' example, "A|B|C" gives the joins A to B and then B to C.
          If prop.ObjectPath.Contains(StringTable.CachedString876()) = True Then
            Dim Path() As String = prop.ObjectPath.ToString.Split("|"c)
            For y As Integer = 0 To Path.Count - 2
              Dim ObjP As String = Path(y)
              Dim ObjC As String = Path(y + 1)
              Dim CurrentAlias As String = ObjP & StringTable.CachedString876() & ObjC
              ' The pair key built from parent, marker and child ensures that several properties
              ' sharing one path produce each join only once.
              If Not AliasObj.Contains(CurrentAlias) Then
                Dim osC As ObjectSettings = ConfToken.ObjectsConfiguration(ObjC)
                Dim osP As ObjectSettings = ConfToken.ObjectsConfiguration(ObjP)
                ' The relation is found on the parent's RelatedObjects using the child's
                ' ParentName. Its Relation text is a '|' list of parent=child field pairs, each of
                ' which becomes one join condition.
                Dim Relations As ObjectRelationsSettings = osP.RelatedObjects(osC.ParentName)
                Dim sRel As New StringBuilder
                Dim realTableName As String = StringTable.CachedText56()

                For Each rel In Relations.Relation.Split("|"c)
                  If Not Util.IsBlank(sRel.ToString) Then
                    sRel.Append(StringTable.CachedString877())
                  End If
                  Dim ParentKeyName As String = StringTable.CachedText56()
                  Dim ChildKeyName As String = StringTable.CachedText56()

                  ' A side that starts with the marker text is used verbatim. Any other side is
                  ' quoted as a field of the parent's table and schema.
                  If rel.Split("="c)(0).StartsWith(StringTable.CachedText165()) Then
                    ParentKeyName = rel.Split("="c)(0)
                  Else
                    ParentKeyName = dm.QuoteName(osP.TableName, rel.Split("="c)(0), osP.Schema, osP.ConnStringId)
                  End If
                  If rel.Split("="c)(1).StartsWith(StringTable.CachedText165()) Then
                    ChildKeyName = rel.Split("="c)(1)
                  Else
                    ' The child side's table comes from the child property's own TableName. When
                    ' set, it replaces osC.TableName as the joined table, and if there are several
                    ' pairs, the last one wins.
                    realTableName = osC.Properties(rel.Split("="c)(1)).TableName
                    ChildKeyName = dm.QuoteName(osC.Properties(rel.Split("="c)(1)).TableName, rel.Split("="c)(1), osC.Schema, osC.ConnStringId)
                  End If
                  sRel.Append(StringTable.GetString573() & ParentKeyName _
                              & StringTable.CachedText338() & ChildKeyName)
                Next

                ' Writes one join clause for the target table with the collected conditions, then
                ' any extra joins Search.getAditionalJoins adds for that table, and finally
                ' records the pair as emitted.
                sFrom.Append(String.Format(StringTable.CachedString878(), dm.QuoteName(IIf(Util.IsBlank(realTableName), osC.TableName, realTableName).ToString, osC.Schema, osC.ConnStringId), sRel.ToString) & StringTable.CachedText158())
                sFrom.Append(Search.getAditionalJoins(IIf(Util.IsBlank(realTableName), osC.TableName, realTableName).ToString, osC, dm))
                AliasObj.Add(CurrentAlias)
              End If
            Next
          End If

          ' The property is resolved on prop.ObjectName, which may be a related object rather than
          ' the root. Its column is taken from that object's table unless a lookup alias replaces
          ' it.
          Dim OP As ObjectProperty = ConfToken.ObjectsConfiguration(prop.ObjectName).Properties(prop.PropertyName)
          Dim tbname As String = ConfToken.ObjectsConfiguration(prop.ObjectName).TableName
          ' For the two lookup control types, a lookup is joined only when the display field
          ' differs from the value field. When the two are equal, the plain column branch below is
          ' used.
          If OP.ControlType = StringTable.CachedString879() OrElse OP.ControlType = StringTable.CachedString880() Then
            If Not OP.SQLDisplayField = OP.SQLValueField Then
              ' Each lookup gets a fresh alias. For example, the first lookup gets the prefix
              ' followed by 1, and the second the prefix followed by 2.
              tbname = sPreAlias & cont.ToString
              ' The property's own SQL sentence is embedded as a derived table with ORDER BY
              ' removed. It is joined on its value field against the property's column in
              ' OP.TableName.
              Dim sPSql As String = String.Format(StringTable.CachedString881() & dm.QuoteName(StringTable.CachedString874()) & StringTable.CachedString882() _
                  & dm.QuoteName(StringTable.CachedString874()) & StringTable.CachedText336() _
                  & dm.QuoteName(StringTable.CachedString883()) & StringTable.CachedText338() _
                  & dm.QuoteName(StringTable.CachedString884()) & StringTable.CachedText336() _
                  & dm.QuoteName(StringTable.CachedString885()) & StringTable.GetString573(), _
                  SQLUtilities.RemoveOrderBy(OP._SQlSentence), tbname, OP.SQLValueField, OP.TableName, OP.Name)
              sFrom.Append(sPSql)

              ' Every '|' entry of the WhereSentence is one left=right pair. It adds a condition
              ' between the alias column on the left and the property table's column on the right.
              If Not Util.IsBlank(OP.WhereSentence) Then
                Dim wherecond As String() = OP.WhereSentence.Split("|"c)
                For Each ww In wherecond
                  sFrom.Append(String.Format(StringTable.CachedString886() & dm.OpenQuote & StringTable.CachedString873() & dm.CloseQuote & StringTable.CachedText336() & dm.OpenQuote & StringTable.CachedString874() & dm.CloseQuote & StringTable.CachedText338() & dm.OpenQuote & StringTable.CachedString883() & dm.CloseQuote & StringTable.CachedText336() & dm.OpenQuote & StringTable.CachedString884() & dm.CloseQuote & StringTable.GetString573(), tbname, ww.Split("="c)(0), OP.TableName, ww.Split("="c)(1)))
                Next
              End If

              sFrom.Append(StringTable.CachedText158())

              If Not Util.IsBlank(sFields.ToString) Then sFields.Append(StringTable.CachedText386())
              ' For a lookup, the selected column is the alias's display field under the
              ' property's label, not the stored value.
              sFields.Append(String.Format(dm.OpenQuote & StringTable.CachedString873() & dm.CloseQuote & StringTable.CachedText336() & dm.OpenQuote & StringTable.CachedString874() & dm.CloseQuote & StringTable.CachedString887() & dm.OpenQuote & StringTable.CachedString883() & dm.CloseQuote & StringTable.CachedText56(), tbname, OP.SQLDisplayField, prop.Label))
              cont += 1
              allFields.Add(prop.Label)
              ' Skips the plain column append below, so a lookup property contributes exactly one
              ' column.
              Continue For
            End If
          End If

          If Not Util.IsBlank(sFields.ToString) Then sFields.Append(StringTable.CachedText386())
          ' A plain property selects its own column from its own table, quoted, under the
          ' property's label.
          sFields.Append(String.Format(dm.OpenQuote & StringTable.CachedString873() & dm.CloseQuote & StringTable.CachedText336() & dm.OpenQuote & StringTable.CachedString874() & dm.CloseQuote & StringTable.CachedString887() & dm.OpenQuote & StringTable.CachedString883() & dm.CloseQuote, ConfToken.ObjectsConfiguration(prop.ObjectName).Properties(prop.PropertyName).TableName, prop.PropertyName, prop.Label))

          allFields.Add(prop.Label)

        Next

        ' The final text joins four parts in order: the formatted head with the fields and the
        ' quoted root table, the root's additional joins, and then every join collected in sFrom.
        sSql = sSql & String.Format(StringTable.CachedString888(), sFields.ToString, dm.QuoteName(os.TableName)) & StringTable.CachedText158()
        sSql = sSql & Search.getAditionalJoins(os.TableName, os, dm)
        sSql = sSql & sFrom.ToString & StringTable.CachedText158()

        Return sSql

      Catch ex As Exception
        ' Any failure, including the label collisions above, is rethrown as a LocalizedException
        ' that carries the original exception and the object name.
        Throw New LocalizedException(ex, StringTable.CachedString889(), ObjectName)
      End Try
    End Function

    ''' <summary>
    ''' One posted property description. getSqlFromProps reads ObjectName, PropertyName, ObjectPath
    ''' and Label, and the whole array is also sent to stored procedures as a DataTable.
    ''' </summary>
    <Serializable()>
    Public Class FilterSaveHelper
      Public Property ObjectName As String
      Public Property PropertyName As String
      Public Property ObjectPath As String
      Public Property Size As Integer
      Public Property Order As Integer
      Public Property Label As String
      Public Property PropertySearchType As String
    End Class

    ''' <summary>
    ''' Compares the running version with the latest known one. The latest version and the time of
    ''' the last check are kept in app settings, and the update service is called only when forced,
    ''' when no version is stored or when the interval has passed. Errors end up in ErrorMessage,
    ''' never as an Ajax error.
    ''' </summary>
    <BlacklistCheck()>
    <Compress()>
    Function getVersion(force As Boolean) As ActionResult
      Dim vInfo As New VersionHelper
      vInfo.ErrorMessage = StringTable.CachedText56()
      Try
        Dim appVersion As System.Version = GlobalVars.Version
        Dim lastVersion As System.Version = Nothing
        Dim intervalSecs As Integer = 0
        ' Starts at the OLE Automation zero date, so without a stored check time the elapsed
        ' seconds exceed any configured interval.
        Dim lastCheck As DateTime = DateTime.FromOADate(0)


        ' With the feature setting off, the latest version equals the running one, so IsUpdated is
        ' True and no service call is made.
        If CBool(Config.AppSettings(StringTable.CachedString890()).Value) Then

          Dim tag As String = Config.AppSettings(StringTable.CachedString891()).Value
          If tag Is Nothing OrElse tag.Length = 0 Then Throw New ArgumentException(StringTable.CachedString892())

          Dim defaultProfile As String = Config.AppSettings(StringTable.CachedString893()).Value
          If defaultProfile Is Nothing Then Throw New ArgumentException(StringTable.CachedString894())

          If Config.AppSettings(StringTable.CachedString895()) Is Nothing Then Throw New ArgumentException(StringTable.CachedString896())

          ' Interval in seconds. For example, with 3600 and a last check 7200 seconds ago,
          ' DateDiff gives 7200, which is greater than 3600, so the service is asked again.
          intervalSecs = CInt(Config.AppSettings(StringTable.CachedString895()).Value)

          If Config.AppSettings.Contains(StringTable.CachedString897()) AndAlso Config.AppSettings(StringTable.CachedString897()).Value <> StringTable.CachedText56() Then
            ' The time is stored as a DateTime.ToBinary long and read back with
            ' DateTime.FromBinary.
            lastCheck = DateTime.FromBinary(CLng(Config.AppSettings(StringTable.CachedString897()).Value))
          End If

          If Config.AppSettings(StringTable.CachedString898()) IsNot Nothing AndAlso Config.AppSettings(StringTable.CachedString898()) IsNot Nothing AndAlso Config.AppSettings(StringTable.CachedString898()).Value.Length > 0 Then
            lastVersion = New System.Version(Config.AppSettings(StringTable.CachedString898()).Value)
          End If

          Dim bInclude As Boolean = False
          ' The include flag is True only when the setting exists and its lower-cased value equals
          ' the fixed comparison text.
          If Config.AppSettings.ContainsKey(StringTable.CachedString899()) AndAlso Config.AppSettings(StringTable.CachedString899()).Value.ToLower = StringTable.CachedText1() Then bInclude = True

          If force OrElse lastVersion Is Nothing OrElse DateDiff(DateInterval.Second, lastCheck, Now) > intervalSecs Then

            ' The check time is saved before the service call, so a failed call also counts as a
            ' check and is not repeated until the interval passes again, unless force is set.
            Config.AppSettings(StringTable.CachedString897()).Value = Now.ToBinary.ToString

            Dim checkInfo As ObriViaServices.AutoUpdaterCheckInfo = Nothing
            Try

              Using client As New ObriViaServices.AutoUpdaterServiceClient

                client.Open()
                checkInfo = client.checkVersion(tag, defaultProfile, appVersion.ToString, bInclude)
                client.Close()

              End Using
              ' The service's answer is parsed as System.Version and stored, so later calls within
              ' the interval reuse it without a remote call.
              lastVersion = New System.Version(checkInfo.LastVersion)

              Config.AppSettings(StringTable.CachedString898()).Value = lastVersion.ToString
            Catch ex As Exception
              ' When the service cannot be reached, the latest version becomes the running
              ' version, so IsUpdated is True and the cause goes into ErrorMessage.
              lastVersion = appVersion
              vInfo.ErrorMessage = StringTable.CachedString900() & ex.Message
            End Try
          End If
        Else
          lastVersion = appVersion
        End If

        vInfo.CurrentVersion = appVersion.ToString
        vInfo.LastVersion = lastVersion.ToString
        ' System.Version compares each component as a number. For example, 2.10.0 is greater than
        ' 2.1.0, so a build 2.1.0 is reported as not updated against 2.10.0.
        vInfo.IsUpdated = (appVersion >= lastVersion)

      Catch ex As Exception
        ' On an unexpected error, the version fields keep whatever was set before it, and that may
        ' be Nothing.
        vInfo.ErrorMessage = StringTable.CachedString901() & ex.Message
      End Try

      Return Json(vInfo)
    End Function

    ''' <summary>
    ''' Returns the current version check, the versions known to the update service for this site
    ''' and the pending review changes for the running version. When the feature setting is off, it
    ''' returns just True.
    ''' </summary>
    <BlacklistCheck()>
    <Compress()>
    Function getInstalledVersions() As ActionResult
      Try
        Dim tag As String = Config.AppSettings(StringTable.CachedText178()).Value
        Dim vName As String = GlobalVars.VersionStr

        If Not CBool(Config.AppSettings(StringTable.CachedString890()).Value) Then Return Json(True)

        Dim defaultProfile As String = Config.AppSettings(StringTable.CachedString891()).Value
        If defaultProfile Is Nothing OrElse defaultProfile.Length = 0 Then Throw New ArgumentException(StringTable.CachedString902())

        Dim defaultServer As String = Config.AppSettings(StringTable.CachedString893()).Value
        If defaultServer Is Nothing Then Throw New ArgumentException(StringTable.CachedString903())

        Dim versionInfo As New VersionListHelper
        Dim siteName As String = System.Web.Hosting.HostingEnvironment.SiteName
        Dim appVirtual As String = System.Web.Hosting.HostingEnvironment.ApplicationVirtualPath
        ' Calls getVersion(True) directly and casts its JsonResult data back. Each call here
        ' therefore forces a remote check and saves a new check time.
        Dim qresult As VersionHelper = DirectCast(DirectCast(getVersion(True), JsonResult).Data, VersionHelper)

        If tag Is Nothing OrElse tag.Length = 0 Then Throw New ArgumentException(StringTable.CachedString904())
        If vName Is Nothing OrElse vName.Length = 0 Then Throw New ArgumentException(StringTable.CachedString905())
        If siteName Is Nothing OrElse siteName.Length = 0 Then Throw New ArgumentException(StringTable.CachedString906())

        Dim vList As ObriViaServices.VersionInfo() = Nothing
        Using client As New ObriViaServices.AutoUpdaterServiceClient
          client.Open()
          vList = client.getInstalledVersions(tag, defaultProfile, defaultServer, vName, siteName, appVirtual)
          client.Close()
        End Using

        ' current reflects the forced check, including its ErrorMessage, while versions holds the
        ' list returned by the service.
        versionInfo.current = qresult
        versionInfo.versions = vList
        versionInfo.pendingReviewChanges = GetPendingReview(vName)

        Return Json(versionInfo)

      Catch ex As Exception
        Sentinel.logControllerErrors(ex, Sentinel.eErrorSeverity.eInfo, StringTable.CachedString816(), StringTable.CachedText56(), StringTable.CachedText56(), StringTable.CachedText23(), StringTable.CachedString907(), ConfToken.UserSecurity.UserName, ConfToken.UserSecurity.UserId, StringTable.CachedText56())
        Return Json(AjaxError.AjaxException(StringTable.CachedString908(), ex, Response))
      End Try
    End Function

    ''' <summary>
    ''' Loads the differences awaiting review for a version through a stored procedure. It returns
    ''' Nothing, not an empty list, when there are none, and rethrows errors as
    ''' InvalidOperationException with the message text only.
    ''' </summary>
    Private Function GetPendingReview(ByVal crVersion As String) As Generic.List(Of VersionPendingChangeHelper)
      Dim dm As DataManager = Nothing
      Try

        dm = New DataManager(ConfToken.UserSecurity.ConnectionStrings(StringTable.CachedText23()))
        Dim params As New BaseCollection
        params.Add(StringTable.CachedString922(), crVersion)

        Dim ds As New System.Data.DataSet

        dm.ExecuteStoredResult(StringTable.CachedString923(), params, ds, StringTable.CachedString924())

        ' A result without tables, or a named table with zero rows, gives Nothing, which the
        ' client receives as null.
        If ds.Tables.Count = 0 OrElse ds.Tables(StringTable.CachedString924()).Rows.Count = 0 Then Return Nothing

        ' Each row becomes a VersionPendingChangeHelper through DataTableToTypedList.
        Return SQLUtilities.DataTableToTypedList(Of VersionPendingChangeHelper)(ds.Tables(StringTable.CachedString924()))

      Catch ex As Exception
        Throw New InvalidOperationException(StringTable.CachedString925() & ex.Message)
      Finally
        ' Closed before the caller goes on to build the response.
        If dm IsNot Nothing Then dm.Close()
      End Try
    End Function

    ''' <summary>
    ''' Asks the update service to remove an installed version of this site. It sends the filter
    ''' tag, the site name, the physical and virtual paths, the server setting, the current version
    ''' name and the target version.
    ''' </summary>
    <BlacklistCheck()>
    <Compress()>
    Function deleteVersion(version As String) As ActionResult

      Try

        If ConfToken.UserSecurity.IsDesigner = False Then
          Return Json(AjaxError.AjaxSecurityException(StringTable.CachedString799(), StringTable.CachedString909(), Response))
        End If

        If ConfToken.UserSecurity.IsDesigner = True Then

          Dim vName As String = GlobalVars.VersionStr
          Dim siteName As String = System.Web.Hosting.HostingEnvironment.SiteName
          Dim appVirtual As String = System.Web.Hosting.HostingEnvironment.ApplicationVirtualPath
          Dim appPhysical As String = System.Web.Hosting.HostingEnvironment.ApplicationPhysicalPath
          Dim filterTag As String = Config.AppSettings(StringTable.CachedText178()).Value

          Dim defaultServer As String = Config.AppSettings(StringTable.CachedString891()).ToString
          If defaultServer Is Nothing OrElse defaultServer.Length = 0 Then Throw New ArgumentException(StringTable.CachedString892())

          ' The service call is synchronous. Any service error goes to the catch and is logged
          ' with the requested version.
          Using client As New ObriViaServices.AutoUpdaterServiceClient
            client.Open()
            client.deleteVersion(filterTag, siteName, appPhysical, appVirtual, defaultServer, vName, version)
            client.Close()
          End Using

          Return Json(True)
        Else
          Throw New LocalizedException(StringTable.CachedString909(), LocalizedException.SeverityTypes.eError, Nothing)

        End If

      Catch ex As Exception
        Sentinel.logControllerErrors(ex, Sentinel.eErrorSeverity.eInfo, StringTable.CachedString816(), StringTable.CachedText56(), StringTable.CachedText56(), StringTable.CachedText23(), StringTable.CachedString910(), ConfToken.UserSecurity.UserName, ConfToken.UserSecurity.UserId, StringTable.CachedString911() & version)
        Return Json(AjaxError.AjaxException(StringTable.CachedString912(), ex, Response))

      End Try

    End Function

    ''' <summary>
    ''' Stores the reviewer's decision for each revised difference with one parameterized update per
    ''' change, then calls a stored procedure for the version with a False flag. No transaction is
    ''' opened here, so updates already made stay in place if a later one fails.
    ''' </summary>
    <Compress()>
    <BlacklistCheck()>
    Function updateChanges(version As String, changes As Generic.List(Of VersionPendingChangeHelper)) As ActionResult
      Dim dm As DataManager = Nothing
      Try

        If ConfToken.UserSecurity.IsDesigner = False Then
          Return Json(AjaxError.AjaxSecurityException(StringTable.CachedString799(), StringTable.CachedString909(), Response))
        End If

        If ConfToken.UserSecurity.IsDesigner = True Then

          dm = New DataManager(ConfToken.UserSecurity.ConnectionStrings(StringTable.CachedText23()))

          ' Changes whose Revised flag is not set are skipped.
          For Each change As VersionPendingChangeHelper In changes
            If change.Revised Then
              Dim update As String = StringTable.CachedString913()
              Dim params As New Generic.List(Of System.Data.Common.DbParameter)
              params.Add(dm.Parameter(StringTable.CachedString914(), change.ActionId))
              Dim mValue As Object = DBNull.Value
              ' The manual value is sent only for ApplyManualValue. For example, ApplyUserValue
              ' with ManualValue "x" still sends DBNull.
              If change.ActionId = eDifferenceActionType.ApplyManualValue Then mValue = change.ManualValue
              params.Add(dm.Parameter(StringTable.CachedString915(), mValue))
              params.Add(dm.Parameter(StringTable.CachedString916(), change.DifId))

              ' Zero affected rows counts as a failure, so a DifId that matches no row stops the
              ' loop and the final procedure is not called.
              If dm.ExecuteSql(update, params) <= 0 Then
                Throw New InvalidOperationException(StringTable.CachedString917() & dm.LastException.ToString)
              End If

            End If
          Next

          Dim params2 As New BaseCollection
          params2.Add(StringTable.GetString736(), version)
          params2.Add(StringTable.CachedString918(), False)
          ' Runs only after every revised change has been written.
          If dm.ExecuteStored(StringTable.CachedString919(), params2) Then
            Return Json(True)
          Else
            Throw dm.LastException
          End If
        Else
          Throw New LocalizedException(StringTable.CachedString909(), LocalizedException.SeverityTypes.eError, Nothing)
        End If

      Catch ex As Exception
        Sentinel.logControllerErrors(ex, Sentinel.eErrorSeverity.eInfo, StringTable.CachedString816(), StringTable.CachedText56(), StringTable.CachedText56(), StringTable.CachedText23(), StringTable.CachedString920(), ConfToken.UserSecurity.UserName, ConfToken.UserSecurity.UserId, StringTable.CachedString911() & version)
        Return Json(AjaxError.AjaxException(StringTable.CachedString921(), ex, Response))
      Finally
        If dm IsNot Nothing Then dm.Close()
      End Try
    End Function

    ''' <summary>
    ''' Reviewer decisions for a pending difference. They are sent to the database as their numeric
    ''' values, so changing a number changes what gets stored.
    ''' </summary>
    Public Enum eDifferenceActionType
      ApplyVersionValue = 0
      ApplyUserValue = 1
      ApplyManualValue = 2
    End Enum

    ''' <summary>
    ''' JSON result of getVersion, also embedded in VersionListHelper.current. ErrorMessage is empty
    ''' when the check succeeded.
    ''' </summary>
    <Serializable()>
    Public Class VersionHelper
      Public Property CurrentVersion As String
      Public Property LastVersion As String
      Public Property IsUpdated As Boolean
      Public Property ErrorMessage As String
    End Class

    ''' <summary>
    ''' One pending difference. It is filled from the review table and posted back to updateChanges,
    ''' where only DifId, ActionId, ManualValue and Revised are read.
    ''' </summary>
    <Serializable()>
    Public Class VersionPendingChangeHelper
      Public Property DifId As String
      Public Property TableName As String
      Public Property FieldName As String
      Public Property RowKey As String
      Public Property OldValue As String
      Public Property UserValue As String
      Public Property NewValue As String
      Public Property ManualValue As String
      Public Property ActionId As eDifferenceActionType
      Public Property Revised As Boolean

    End Class

    ''' <summary>
    ''' Response of getInstalledVersions. pendingReviewChanges is Nothing when nothing awaits
    ''' review.
    ''' </summary>
    <Serializable()>
    Public Class VersionListHelper
      Public Property current As VersionHelper
      Public Property versions As ObriViaServices.VersionInfo()
      Public Property pendingReviewChanges As Generic.List(Of VersionPendingChangeHelper)
    End Class

    ''' <summary>
    ''' Asks the update service to make a given installed version the active one for this site. It
    ''' sends the environment paths, the profile and server settings and the force flag.
    ''' </summary>
    <BlacklistCheck()>
    <Compress()>
    Function setActiveVersion(version As String, force As Boolean) As ActionResult

      Try

        If ConfToken.UserSecurity.IsDesigner = False Then
          Return Json(AjaxError.AjaxSecurityException(StringTable.CachedString799(), StringTable.CachedString909(), Response))
        End If

        If ConfToken.UserSecurity.IsDesigner = True Then

          Dim vName As String = GlobalVars.VersionStr
          Dim siteName As String = System.Web.Hosting.HostingEnvironment.SiteName
          Dim appVirtual As String = System.Web.Hosting.HostingEnvironment.ApplicationVirtualPath
          Dim appPhysical As String = System.Web.Hosting.HostingEnvironment.ApplicationPhysicalPath
          Dim filterTag As String = Config.AppSettings(StringTable.CachedText178()).Value
          Dim defaultProfile As String = Config.AppSettings(StringTable.CachedString891()).Value
          ' An empty profile setting stops the call before the service is contacted.
          If defaultProfile Is Nothing OrElse defaultProfile.Length = 0 Then Throw New ArgumentException(StringTable.CachedString892())

          Dim defaultServer As String = Config.AppSettings(StringTable.CachedString893()).Value

          Using client As New ObriViaServices.AutoUpdaterServiceClient
            client.Open()
            client.setCurrentVersion(filterTag, siteName, appPhysical, appVirtual, defaultProfile, defaultServer, vName, version, force)
            client.Close()
          End Using

          Return Json(True)
        Else
          Throw New LocalizedException(StringTable.CachedString909(), LocalizedException.SeverityTypes.eError, Nothing)

        End If


      Catch ex As Exception
        Sentinel.logControllerErrors(ex, Sentinel.eErrorSeverity.eInfo, StringTable.CachedString816(), StringTable.CachedText56(), StringTable.CachedText56(), StringTable.CachedText23(), StringTable.CachedString926(), ConfToken.UserSecurity.UserName, ConfToken.UserSecurity.UserId, StringTable.CachedString911() & version)
        Return Json(AjaxError.AjaxException(StringTable.CachedString912(), ex, Response))
      End Try
    End Function

    ''' <summary>
    ''' Starts an update to a given version unless one is already running. The service's progress
    ''' state is read first, then the request goes out on the same client.
    ''' </summary>
    <BlacklistCheck()>
    <Compress()>
    Function updateNewVersion(Version As String, Force As Boolean) As ActionResult
      Try

        If ConfToken.UserSecurity.IsDesigner = False Then
          Return Json(AjaxError.AjaxSecurityException(StringTable.CachedString799(), StringTable.CachedString909(), Response))
        End If

        If ConfToken.UserSecurity.IsDesigner = True Then


          Using client As New ObriViaServices.AutoUpdaterServiceClient
            client.Open()
            ' While the service reports Working, the call returns True without starting a second
            ' update. The idle, finished and waiting states allow a new start, and any other state
            ' throws.
            Select Case client.checkUpdateProgress.State
              Case ObriViaServices.AutoUpdaterState.eStateWorking
                client.Close()
                Return Json(True)

              Case ObriViaServices.AutoUpdaterState.eStateIdle, ObriViaServices.AutoUpdaterState.eStateFinishedOk, ObriViaServices.AutoUpdaterState.eStateFinishedError, ObriViaServices.AutoUpdaterState.eStateWaitingForResponse
                Dim vName As String = GlobalVars.VersionStr
                Dim isAlive As Boolean = CBool(Config.AppSettings(StringTable.CachedString890()).Value)
                Dim tag As String = Config.AppSettings(StringTable.CachedText178()).Value

                ' With the feature setting off, an update request is refused.
                If isAlive = False Then Throw New ArgumentException(StringTable.CachedString927())

                'Framework Configuration Settings
                Dim defaultServer As String = Config.AppSettings(StringTable.CachedString891()).Value
                If defaultServer Is Nothing OrElse defaultServer.Length = 0 Then Throw New ArgumentException(StringTable.CachedString892())
                Dim defaultProfile As String = Config.AppSettings(StringTable.CachedString893()).Value
                If defaultProfile Is Nothing Then Throw New ArgumentException(StringTable.CachedString894())

                'Environment
                Dim siteName As String = System.Web.Hosting.HostingEnvironment.SiteName
                Dim appPhysical As String = System.Web.Hosting.HostingEnvironment.ApplicationPhysicalPath
                Dim appVirtual As String = System.Web.Hosting.HostingEnvironment.ApplicationVirtualPath

                Dim bInclude As Boolean = False
                ' Same include rule as in getVersion: the setting must exist and its lower-cased
                ' value must equal the fixed comparison text.
                If Config.AppSettings.ContainsKey(StringTable.CachedString899()) AndAlso Config.AppSettings(StringTable.CachedString899()).Value.ToLower = StringTable.CachedText1() Then bInclude = True

                ' The service starts the update and returns. checkUpdateProgress is the call that
                ' reports how it is going.
                client.UpdateNewVersion(tag, siteName, appPhysical, appVirtual, defaultServer, defaultProfile, vName, Version, Force, bInclude)
                client.Close()

                Return Json(True)

              Case Else
                Throw New InvalidOperationException(StringTable.CachedString928())
            End Select
          End Using

        Else
          Throw New LocalizedException(StringTable.CachedString909(), LocalizedException.SeverityTypes.eError, Nothing)

        End If

      Catch ex As Exception
        Sentinel.logControllerErrors(ex, Sentinel.eErrorSeverity.eInfo, StringTable.CachedString816(), StringTable.CachedText56(), StringTable.CachedText56(), StringTable.CachedText23(), StringTable.CachedString929(), ConfToken.UserSecurity.UserName, ConfToken.UserSecurity.UserId, StringTable.CachedString911() & Version)
        Return Json(AjaxError.AjaxException(StringTable.CachedString930(), ex, Response))
      End Try
    End Function

    ''' <summary>
    ''' Polls the update service and copies its state, status, last error, progress and status text
    ''' into a plain serializable object for the client.
    ''' </summary>
    <Compress()>
    <BlacklistCheck()>
    Function checkUpdateProgress() As ActionResult

      Try

        Dim info As New UpdateHelper
        Dim result As ObriViaServices.AutoUpdaterUpdateInfo = Nothing

        Using client As New ObriViaServices.AutoUpdaterServiceClient
          client.Open()
          result = client.checkUpdateProgress()
          client.Close()
        End Using

        ' The service state is stored in an Integer property, so the client receives its numeric
        ' value.
        info.CurrentState = result.State
        info.CurrentStatus = result.Status
        info.ErrorMessage = result.LastError
        info.Progress = result.Progress
        info.StatusText = result.StatusText

        Return Json(info)
      Catch ex As Exception
        Sentinel.logControllerErrors(ex, Sentinel.eErrorSeverity.eInfo, StringTable.CachedString816(), StringTable.CachedText56(), StringTable.CachedText56(), StringTable.CachedText23(), StringTable.CachedString931(), ConfToken.UserSecurity.UserName, ConfToken.UserSecurity.UserId, StringTable.CachedText56())
        Return Json(AjaxError.AjaxException(StringTable.CachedString932(), ex, Response))
      End Try
    End Function

    ''' <summary>
    ''' JSON result of checkUpdateProgress. State and status are exposed as integers.
    ''' </summary>
    <Serializable()>
    Public Class UpdateHelper
      Public Property CurrentStatus As Integer
      Public Property CurrentState As Integer
      Public Property ErrorMessage As String
      Public Property Progress As Integer
      Public Property StatusText As String

    End Class

    ''' <summary>
    ''' Lightweight poll endpoint with no blacklist or designer check. It returns the
    ''' maintenance-mode setting when present, and otherwise a helper whose field is null.
    ''' </summary>
    <Compress()>
    Function IsConnectionAlive() As ActionResult

      Try
        Dim conn As New ConnectionHelper

        If Config.AppSettings.ContainsKey(StringTable.CachedString933()) Then conn.maintenanceMode = Config.AppSettings(StringTable.CachedString933()).Value

        Return Json(conn)
      Catch ex As Exception
        Return Json(AjaxError.AjaxException(StringTable.CachedString934(), ex, Me.Response))
      End Try

    End Function

    ''' <summary>
    ''' Sent as JSON. maintenanceMode stays Nothing when the setting is absent.
    ''' </summary>
    Public Class ConnectionHelper
      Public maintenanceMode As String = Nothing
    End Class

    ''' <summary>
    ''' Presence tracking for users viewing the same module, object and filter. Each poll registers
    ''' or refreshes the caller, removes stale entries and returns every current observer.
    ''' </summary>
    <Compress()>
    Function IsObserverModule(ByVal UserId As String, ByVal ModuleName As String, ByVal ObjectName As String, ByVal ObjectWhere As String) As ActionResult

      ' Built from the fixed connection id before the Try, and closed in the Finally.
      Dim dm As New DataManager(StringTable.CachedText23(), False, Nothing)
      Try

        Dim dt As Date = Date.Now
        Dim listObservers As New List(Of moduleObserver)

        ' A Nothing UserId becomes an empty string, and its single quotes are doubled before it is
        ' placed in the query text. A Nothing result later becomes an empty user name.
        Dim userName As Object = dm.GetValue(String.Format(StringTable.CachedString935(), If(UserId, String.Empty).Replace("'", "''")))

        SyncLock observersLock
        ' A first poll only adds an entry. Stale entries are removed only when the caller already
        ' had one.
        If observersUsers.Exists(Function(s) s.userId = UserId AndAlso s.moduleName = ModuleName AndAlso s.objectName = ObjectName AndAlso s.objectWhere = ObjectWhere) = False Then
          'afegir
          observersUsers.Add(New moduleObserver() With {.userId = UserId, .userName = If(userName, String.Empty).ToString, .moduleName = ModuleName, .objectName = ObjectName, .objectWhere = ObjectWhere, .lastView = dt})
        Else
          'actualitzar data
          If observersUsers.Find(Function(s) s.moduleName = ModuleName AndAlso s.objectName = ObjectName AndAlso s.objectWhere = ObjectWhere AndAlso s.userId = UserId) IsNot Nothing Then
            ' The caller's entry is refreshed before pruning, so the caller itself is never
            ' removed by this poll.
            observersUsers.Find(Function(s) s.moduleName = ModuleName AndAlso s.objectName = ObjectName AndAlso s.objectWhere = ObjectWhere AndAlso s.userId = UserId).lastView = dt
          End If

          'eliminar usuaris que fa mes de 4 segons que no demanen
          listObservers = observersUsers.FindAll(Function(s) s.lastView.AddSeconds(4) < dt)
          ' For example, polling at time t with entries last seen at t-5 and t-2 removes the
          ' first, because t-5+4 is before t, and keeps the second, because t-2+4 is after t.
          If listObservers.Count > 0 Then
            For Each element In listObservers
              observersUsers.Remove(element)
            Next
          End If

        End If

        ' A copy is returned because the JSON is written after this method ends, when the lock is
        ' released and other requests may be changing the shared list.
        Return Json(New List(Of moduleObserver)(observersUsers))
        End SyncLock

      Catch ex As Exception
        Return Json(AjaxError.AjaxException(StringTable.CachedString936(), ex, Me.Response))
      Finally
        ' The lookup connection is closed after the lock has been released, on every exit path.
        If dm IsNot Nothing Then dm.Close()
      End Try

    End Function


  End Class

End Namespace
