Imports System.Globalization
Imports System.Web
Imports System.Web.Mvc
Imports System.Web.SessionState
Imports OBRIVIA.Exceptions
Imports OBRIVIA.Objects
Imports OBRIVIA.Objects.Settings
Imports OBRIVIA.User.Interface
Imports OBRIVIA.Utilities.General
Imports OBRIVIA.Utilities.SQL
Imports OBRIVIA.Utilities.SQL.SQLUtilities
Imports OBRIVIA.Web

Namespace Controlers.UI

    ''' <summary>
    ''' Serves AJAX requests that read, create, update and delete configured entities and
    ''' collections, and that fetch their process menus, data views, row counts, column names, HTML
    ''' templates and basic configuration as JSON. Most public actions delegate to a Friend Shared
    ''' helper that builds an EntityObject or EntityCollection from GlobalVars.ConfToken, checks its
    ''' permission flags, and logs failures through Sentinel before rethrowing, and the action then
    ''' turns the exception into an AjaxError payload. Results travel in EntityHelper or
    ''' TemplateHelper. The read-only session attribute lets requests of one session run side by
    ''' side, and Json is called without AllowGet, so GET requests are refused.
    ''' </summary>
    <System.Web.Mvc.SessionState(SessionStateBehavior.ReadOnly)> _
    Public Class EntityController
        Inherits ElvavelController

        ''' <summary>
        ''' Page size used by GetView and GetTemplate when the client sends a blank PageSize. For
        ''' example, a blank PageSize with Page also blank reads page C_ONE holding up to 5000 rows.
        ''' </summary>
        Private Const DefaultPageSize As Integer = 5000

#Region " AJAX Methods"
        ''' <summary>
        ''' Entity
        ''' </summary>
        ''' <param name="ObjectName"></param>
        ''' <param name="ObjectWhere"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>

        <CompressAttribute()> _
        <BlacklistCheckAttribute()> _
        Function Read(ByVal ObjectName As String _
                      , ByVal ObjectWhere As String) As ActionResult
            ' Read only wraps GetEntityProperties, which logs and rethrows on failure. Any
            ' exception is therefore caught here once and returned as JSON instead of an HTTP
            ' error page.
            Try
                Return Json(GetEntityProperties(ObjectName, ObjectWhere))
            Catch ex As Exception
                ' AjaxError.AjaxException receives the Response so it can shape the HTTP response
                ' alongside the error object that goes back to the client.
                Return Json(AjaxError.AjaxException(LNG.GetErrGettingDataFrom, ex, Response))
            End Try
        End Function

        ''' <summary>
        ''' EntityHelper
        ''' </summary>
        ''' <remarks></remarks>
        <Serializable()>
        Public Class EntityHelper

            ''' <summary>
            ''' Properties
            ''' </summary>
            ''' <remarks></remarks>
            Public Properties As BasicPropertyCollection

            ''' <summary>
            ''' ObjectName
            ''' </summary>
            ''' <remarks></remarks>
            Public ObjectName As String

            ''' <summary>
            ''' ObjectWhere
            ''' </summary>
            ''' <remarks></remarks>
            Public ObjectWhere As String

            ''' <summary>
            ''' JSCode
            ''' </summary>
            ''' <remarks></remarks>
            Public JSCode As String

            ''' <summary>
            ''' WarningMessage
            ''' </summary>
            ''' <remarks></remarks>
            Public WarningMessage As String

            ''' <summary>
            ''' SuccessMessage
            ''' </summary>
            ''' <remarks></remarks>
            Public SuccessMessage As String

            ''' <summary>
            ''' LastProcessName
            ''' </summary>
            ''' <remarks></remarks>
            Public LastProcessName As String
            ''' <summary>
            ''' LastAfterProcessName
            ''' </summary>
            ''' <remarks></remarks>
            Public LastAfterProcessName As String

        End Class

        ''' <summary>
        ''' Read
        ''' </summary>
        ''' <param name="ObjectName"></param>
        ''' <param name="ObjectWhere"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Friend Shared Function GetEntityProperties(ByVal ObjectName As String _
                                         , ByVal ObjectWhere As String) As EntityHelper

            ' ConnSTId starts as C_REF_CON_DEFAULT so the log call in the Catch block still has a
            ' value when the EntityObject constructor fails before its configuration can be read.
            Dim ConnSTId As String = C_REF_CON_DEFAULT
            Try
                ' A missing where clause is replaced by C_REF_CON_DEFAULT before it reaches the
                ' EntityObject constructor and the error log, so neither receives Nothing.
                If ObjectWhere Is Nothing Then ObjectWhere = C_REF_CON_DEFAULT
                ' The entity is loaded with the configuration token of the current request, which
                ' carries the user whose rights CanView reflects below.
                Dim Entity As New OBRIVIA.Objects.EntityObject(ObjectName, ObjectWhere, GlobalVars.ConfToken)

                ' Captured right after construction so any later failure, including the permission
                ' check, is logged against the entity's own connection string id.
                ConnSTId = Entity.Configuration.ConnStringId

                ' Viewing rights are checked before any property values are copied, so a user
                ' without access receives no data, only the localized no-access error.
                If Not Entity.CanView Then Throw New InvalidOperationException(LNG.GetErrNoAccessToObject)

                Dim EntityHelp As New EntityHelper

                ' The helper carries only Properties here. ObjectName, ObjectWhere, JSCode and the
                ' message fields stay Nothing, because a plain read runs no process.
                EntityHelp.Properties = Entity.BasicProperties(C_REF_CON_DEFAULT, True)

                ' Values are rewritten in place inside the collection the helper already holds, so
                ' no copy is made and the loop returns nothing of its own.
                For Each o As Settings.BasicProperty In EntityHelp.Properties.Values
                    ' The runtime type name is lowercased and tested with Contains, and each blank
                    ' value is skipped before its type is read. DateTime values become UTC; for
                    ' example, on a server at UTC+2 an unspecified-kind 10:00 is sent as 08:00
                    ' UTC. TimeSpan values become text, so 1 hour 30 minutes becomes "01:30:00".
                    ' Byte arrays, matched by exact type name, become Base64, so three bytes give
                    ' four characters.
                    If Not Util.IsBlank(o.Value) AndAlso o.Value.GetType().ToString.ToLower.Contains(C_TYPE_DATETIME) Then
                        'Datetime :: Encode to UTC
                        o.Value = CDate(o.Value).ToUniversalTime

                    ElseIf Not Util.IsBlank(o.Value) AndAlso o.Value.GetType().ToString.ToLower.Contains(C_TYPE_TIMESPAN) Then
                        'Timespan :: Encode to string
                        o.Value = CType(o.Value, TimeSpan).ToString()

                    ElseIf Not Util.IsBlank(o.Value) AndAlso o.Value.GetType().ToString.ToLower = C_TYPE_BINARY Then
                        'Binary :: Encode to Base64String
                        o.Value = Convert.ToBase64String(CType(o.Value, Byte()), 0, CType(o.Value, Byte()).Length)

                    End If
                Next

                ' The returned helper is what Read serializes to JSON.
                Return EntityHelp

            Catch ex As Exception
                ' Logs the object name, where clause, connection id and current user before the
                ' exception leaves, so each failure is recorded once at this level.
                OBRIVIA.Environment.Sentinel.logControllerErrors(ex, Environment.Sentinel.eErrorSeverity.Error, LNG.GetControllerErrorLocationText, ObjectName, ObjectWhere, ConnSTId, LNG.GetErrGettingObject, GlobalVars.ConfToken.UserSecurity.UserName, GlobalVars.ConfToken.UserSecurity.UserId, C_REF_CON_DEFAULT)
                ' Rethrown so the calling action, or another Friend caller, still sees the failure
                ' and can answer with its own message.
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Insert
        ''' </summary>
        ''' <param name="ObjectName"></param>
        ''' <param name="Properties"></param>
        ''' <param name="LastProcessName"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <BlacklistCheckAttribute()> _
        <CompressAttribute()> _
        Function Insert(ByVal ObjectName As String,
                        ByVal Properties As KeyValuePairs(),
                        Optional ByVal LastProcessName As String = Nothing,
                        Optional ByVal LastAfterProcessName As String = Nothing) As ActionResult

            ' Delegates to InsertEntity. The optional process names go through unchanged and are
            ' handed to Entity.Insert.
            Try
                Return Json(InsertEntity(ObjectName, Properties, LastProcessName, LastAfterProcessName))
            Catch ex As Exception
                ' Failures already logged inside InsertEntity come back to the client as an
                ' AjaxError payload under the adding-object message.
                Return Json(AjaxError.AjaxException(LNG.GetErrAddingObject, ex, Response))
            End Try
        End Function

        ''' <summary>
        ''' Insert a new object.
        ''' </summary>
        ''' <param name="ObjectName"></param>
        ''' <param name="Properties"></param>
        ''' <param name="LastProcessName"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Friend Shared Function InsertEntity(ByVal ObjectName As String,
                                         ByVal Properties As KeyValuePairs(),
                                         Optional ByVal LastProcessName As String = Nothing,
                                         Optional ByVal LastAfterProcessName As String = Nothing) As EntityHelper

            ' Same default as in GetEntityProperties, so a constructor failure still has a
            ' connection id to log.
            Dim ConnSTId As String = C_REF_CON_DEFAULT
            Try

                ' Built without a where clause, so the object starts empty and is filled only from
                ' the posted key/value pairs.
                Dim Entity As New EntityObject(ObjectName, GlobalVars.ConfToken)
                ConnSTId = Entity.Configuration.ConnStringId

                'Properties
                For Each key As KeyValuePairs In Properties

                    ' A posted value is written only when its property is not client read-only and
                    ' the user can both edit and view it; any other posted key is skipped
                    ' silently. Every branch below looks the property up again by the same key.
                    If Not Entity.Properties()(key.Key).ClientReadOnly AndAlso Entity.Properties()(key.Key).CanEdit AndAlso Entity.Properties()(key.Key).CanView Then
                        ' Blank input is stored as DBNull.Value, so clearing a field on the client
                        ' sets the column to NULL instead of trying to convert an empty value.
                        If Util.IsBlank(key.Value) Then
                            Entity.Item(key.Key) = DBNull.Value

                        ElseIf Entity.Properties()(key.Key).DataType.ToString.ToLower = C_TYPE_GUID Then
                            ' Guid.Parse throws on malformed text, and the Catch block below logs
                            ' that and rethrows it.
                            Entity(key.Key) = Guid.Parse(key.Value.ToString)

                        ElseIf Entity.Properties()(key.Key).DataType.ToString.ToLower = C_TYPE_TIMESPAN Then
                            ' TryParse only validates the text so the user gets the localized
                            ' invalid-time-span message instead of a raw format error; the value
                            ' actually stored comes from the invariant-culture Parse in the Else
                            ' branch.
                            Dim r As New TimeSpan
                            If Not TimeSpan.TryParse(key.Value.ToString, r) Then
                                Throw New LocalizedException(LNG.GetInvalidTimeSpanValue, LocalizedException.SeverityTypes.Error, Nothing)
                            Else
                                ' Parsing with InvariantCulture keeps the stored value independent
                                ' of the server culture, for example "01:30:00" always gives 1
                                ' hour 30 minutes.
                                Entity(key.Key) = TimeSpan.Parse(key.Value.ToString, CultureInfo.InvariantCulture)
                            End If

                        ElseIf Entity.Properties()(key.Key).DataType.ToString.ToLower.Contains(C_TYPE_DATETIME) Then
                            ' Each C_DETAILS_DEVIDER in the posted text is replaced by
                            ' C_REF_CON_DEFAULT before CDate reads it; CDate follows the current
                            ' culture and throws when the result is not a date.
                            Dim d As Date = CDate(key.Value.ToString.Replace(C_DETAILS_DEVIDER, C_REF_CON_DEFAULT))
                            ' The parsed date is converted to the exact type named by the
                            ' property's DataType, resolved through Type.GetType, so the entity
                            ' receives the type it declares.
                            Entity.Item(key.Key) = Convert.ChangeType(d, System.Type.GetType(Entity.Properties()(key.Key).DataType), CultureInfo.InvariantCulture)

                        ElseIf Entity.Properties()(key.Key).DataType.ToString.ToLower = C_TYPE_BINARY Then
                            'Binary :: Decode from Base64String
                            If key.Value.ToString.StartsWith(C_DATA_URL_PREFIX) Then
                                ' A value sent as a data URL is cut to the text that starts seven
                                ' characters after the C_DATA_URL_BASE64 marker, so only the
                                ' payload reaches FromBase64String.
                                key.Value = key.Value.ToString.Substring(key.Value.ToString.IndexOf(C_DATA_URL_BASE64) + 7)
                            End If
                            ' Convert.FromBase64String throws a FormatException on text that is
                            ' not valid Base64; that error is logged and rethrown like the others.
                            Entity.Item(key.Key) = Convert.FromBase64String(key.Value.ToString)

                        Else
                            ' Every other type is converted with InvariantCulture to the type
                            ' named by DataType. For example, "12.5" posted for a System.Decimal
                            ' property gives 12.5 even on a server whose culture uses a comma as
                            ' the decimal separator.
                            Entity.Item(key.Key) = Convert.ChangeType(key.Value, System.Type.GetType(Entity.Properties()(key.Key).DataType), CultureInfo.InvariantCulture)
                        End If
                    End If
                Next

                'security Insert
                If ObjectName.ToLower.Equals(C_DEF_OBJECT_USER) OrElse ObjectName.ToLower.Equals(C_DEF_OBJECT_APPUSER) Then

                    ' Applies only to the two user object names. License values are read from the
                    ' application's shared cache and converted with CBool; when both the
                    ' add-protect and the management-protect values are True, the insert is
                    ' refused before anything is written.
                    If CBool(CType(System.Web.HttpContext.Current.ApplicationInstance, Global_asax).GetSharedCache(Nothing).GetLicenseValue(C_AS_USER_SECURITY_ADD_PROTECT, Nothing)) Then
                        If CBool(CType(System.Web.HttpContext.Current.ApplicationInstance, Global_asax).GetSharedCache(Nothing).GetLicenseValue(C_AS_USER_MANAGEMENT_PROTECT, Nothing)) Then
                            Throw New InvalidOperationException(LNG.GetErrUserManagementProtected)
                        End If
                    End If

                    ' A second test against the same add-protect value: when it and the
                    ' C_AS_USER_SECURITY_CAN_ADD value are both True, the insert is refused with
                    ' the cannot-add-user message.
                    If CBool(CType(System.Web.HttpContext.Current.ApplicationInstance, Global_asax).GetSharedCache(Nothing).GetLicenseValue(C_AS_USER_SECURITY_ADD_PROTECT, Nothing)) Then
                        If CBool(CType(System.Web.HttpContext.Current.ApplicationInstance, Global_asax).GetSharedCache(Nothing).GetLicenseValue(C_AS_USER_SECURITY_CAN_ADD, Nothing)) Then
                            Throw New InvalidOperationException(LNG.GetErrCantAddUser)
                        End If
                    End If

                End If

                ' The insert right is checked only after every posted value has been converted, so
                ' conversion errors surface before the permission error.
                If Entity.CanInsert Then
                    ' Insert returns False rather than throwing on failure; the Else branch then
                    ' rethrows the entity's own LastException so the real cause is logged.
                    If Entity.Insert(True, LastProcessName, LastAfterProcessName) Then
                        'Add to the helper to recognize the update
                        Dim EntityHelp As New EntityHelper
                        ' Properties are read back after the insert, so values filled in while
                        ' saving come back to the client together with the posted ones.
                        EntityHelp.Properties = Entity.BasicProperties(C_REF_CON_DEFAULT, True)
                        ' KeyWhereString identifies the new record; the client can pass it back as
                        ' ObjectWhere to Read, Update or Delete the same record.
                        EntityHelp.ObjectWhere = Entity.KeyWhereString
                        EntityHelp.ObjectName = Entity.Name
                        'add response
                        EntityHelp.JSCode = Entity.LastReturnValues.JSCode
                        ' The process names and messages reported by the insert are copied so the
                        ' client can chain the next process and show warnings or success text.
                        EntityHelp.LastProcessName = Entity.LastReturnValues.LastProcessName
                        EntityHelp.LastAfterProcessName = Entity.LastReturnValues.LastAfterProcessName
                        EntityHelp.WarningMessage = Entity.LastReturnValues.WarningMessage
                        EntityHelp.SuccessMessage = Entity.LastReturnValues.SuccessMessage

                        'add formats.
                        If Not Util.IsBlank(EntityHelp.JSCode) Then
                            ' Dates are reformatted with GetDateModelForGoTo and booleans turned
                            ' to text only when the insert returned JavaScript to run; otherwise
                            ' the values are sent as read.
                            EntityHelp.Properties = ConvertPropertyValues(EntityHelp.Properties)
                        End If
                        'return
                        Return EntityHelp
                    Else
                        ' Reached when Insert reports failure without throwing.
                        Throw Entity.LastException
                    End If
                Else
                    ' Raised when the user has no right to create this object, after values were
                    ' set on the entity but before anything was saved.
                    Throw New InvalidOperationException(LNG.GetErrObjectCantBeCreated)
                End If

            Catch ex As Exception
                ' The where clause is logged as C_REF_CON_DEFAULT because an insert has no
                ' existing record to name.
                OBRIVIA.Environment.Sentinel.logControllerErrors(ex, Environment.Sentinel.eErrorSeverity.Error, LNG.GetControllerErrorLocationText, ObjectName, C_REF_CON_DEFAULT, ConnSTId, LNG.GetErrAddObject, GlobalVars.ConfToken.UserSecurity.UserName, GlobalVars.ConfToken.UserSecurity.UserId, C_REF_CON_DEFAULT)
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Format properties
        ''' </summary>
        ''' <param name="cl">cl</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Friend Shared Function ConvertPropertyValues(ByVal cl As BasicPropertyCollection) As BasicPropertyCollection
            ' The collection is changed in place and also returned, so callers may assign the
            ' result or ignore it.
            For Each pr As BasicProperty In cl.Values
                If Not Util.IsBlank(pr.Value) Then
                    ' Matched by lowercased runtime type name; blank values were skipped above, so
                    ' GetType is never called on a missing value.
                    If pr.Value.GetType().ToString.ToLower.Contains(C_TYPE_DATETIME) Then
                        ' Format turns the date into a string using the GetDateModelForGoTo
                        ' pattern, replacing the date object in the property.
                        pr.Value = Format(pr.Value, GetDateModelForGoTo)
                    ElseIf pr.Value.GetType().ToString.ToLower.Contains(C_TYPE_BOOLEAN) Then
                        ' Booleans become their .NET text form, "True" or "False".
                        pr.Value = pr.Value.ToString
                    End If
                End If
            Next
            ' The same collection instance that was passed in.
            Return cl
        End Function

        ''' <summary>
        ''' Update
        ''' </summary>
        ''' <param name="ObjectName"></param>
        ''' <param name="ObjectWhere"></param>
        ''' <param name="Properties"></param>
        ''' <param name="LastProcessName"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <BlacklistCheckAttribute()> _
        <CompressAttribute()> _
        Function Update(ByVal ObjectName As String,
                        ByVal ObjectWhere As String,
                        ByVal Properties As KeyValuePairs(),
                        Optional ByVal LastProcessName As String = Nothing,
                        Optional ByVal LastAfterProcessName As String = Nothing) As ActionResult

            ' Delegates to UpdateEntity and reports failures with the editing-commit message
            ' rather than the adding message Insert uses.
            Try
                Return Json(UpdateEntity(ObjectName, ObjectWhere, Properties, LastProcessName, LastAfterProcessName))
            Catch ex As Exception
                ' UpdateEntity has already logged the failure; only the client reply is built
                ' here.
                Return Json(AjaxError.AjaxException(LNG.GetEditingCommitError, ex, Response))
            End Try
        End Function

        ''' <summary>
        ''' Update an object
        ''' </summary>
        ''' <param name="ObjectName"></param>
        ''' <param name="ObjectWhere"></param>
        ''' <param name="Properties"></param>
        ''' <param name="LastProcessName"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Friend Shared Function UpdateEntity(ByVal ObjectName As String,
                                         ByVal ObjectWhere As String,
                                         ByVal Properties As KeyValuePairs(),
                                         Optional ByVal LastProcessName As String = Nothing,
                                         Optional ByVal LastAfterProcessName As String = Nothing) As EntityHelper

            ' Same default as in the other helpers so the log has a connection id even if loading
            ' fails.
            Dim ConnSTId As String = C_REF_CON_DEFAULT
            Try

                ' Unlike InsertEntity, the entity is loaded through ObjectWhere, so the posted
                ' pairs overwrite fields of the existing record and unposted fields keep their
                ' stored values.
                Dim Entity As New EntityObject(ObjectName, ObjectWhere, GlobalVars.ConfToken)
                ConnSTId = Entity.Configuration.ConnStringId

                'Properties
                For Each key As KeyValuePairs In Properties

                    ' Writes follow the same rules as InsertEntity: only client-editable, editable
                    ' and viewable properties take posted values, and every type branch converts
                    ' exactly as it does there.
                    If Not Entity.Properties()(key.Key).ClientReadOnly AndAlso Entity.Properties()(key.Key).CanEdit AndAlso Entity.Properties()(key.Key).CanView Then
                        If Util.IsBlank(key.Value) Then
                            ' A blank posted value clears the column to NULL on update as well.
                            Entity.Item(key.Key) = DBNull.Value

                        ElseIf Entity.Properties()(key.Key).DataType.ToString.ToLower = C_TYPE_GUID Then
                            ' A malformed Guid throws here before any save is attempted.
                            Entity(key.Key) = Guid.Parse(key.Value.ToString)

                        ElseIf Entity.Properties()(key.Key).DataType.ToString.ToLower = C_TYPE_TIMESPAN Then
                            ' The same validate-then-parse pattern as in InsertEntity: a failed
                            ' TryParse gives the localized error and the stored value comes from
                            ' the invariant Parse.
                            Dim r As New TimeSpan
                            If Not TimeSpan.TryParse(key.Value.ToString, r) Then
                                Throw New LocalizedException(LNG.GetInvalidTimeSpanValue, LocalizedException.SeverityTypes.Error, Nothing)
                            Else
                                ' Stored with the invariant culture, matching InsertEntity.
                                Entity(key.Key) = TimeSpan.Parse(key.Value.ToString, CultureInfo.InvariantCulture)
                            End If

                        ElseIf Entity.Properties()(key.Key).DataType.ToString.ToLower.Contains(C_TYPE_DATETIME) Then
                            ' The divider is replaced and the text parsed with CDate, as in
                            ' InsertEntity.
                            Dim d As Date = CDate(key.Value.ToString.Replace(C_DETAILS_DEVIDER, C_REF_CON_DEFAULT))
                            ' The date is converted to the property's declared type before
                            ' assignment.
                            Entity.Item(key.Key) = Convert.ChangeType(d, System.Type.GetType(Entity.Properties()(key.Key).DataType), CultureInfo.InvariantCulture)

                        ElseIf Entity.Properties()(key.Key).DataType.ToString.ToLower = C_TYPE_BINARY Then
                            'Binary :: Decode from Base64String
                            If key.Value.ToString.StartsWith(C_DATA_URL_PREFIX) Then
                                ' The data URL is cut to the text after the marker, as in
                                ' InsertEntity.
                                key.Value = key.Value.ToString.Substring(key.Value.ToString.IndexOf(C_DATA_URL_BASE64) + 7)
                            End If
                            ' Invalid Base64 throws here and is logged by the Catch block.
                            Entity.Item(key.Key) = Convert.FromBase64String(key.Value.ToString)

                        Else
                            ' Remaining types are converted with the invariant culture, matching
                            ' the insert path.
                            Entity.Item(key.Key) = Convert.ChangeType(key.Value, System.Type.GetType(Entity.Properties()(key.Key).DataType), CultureInfo.InvariantCulture)
                        End If

                    End If
                Next

                ' The update right is tested after the values are applied in memory; when it fails
                ' nothing is saved and the changes are dropped with the entity.
                If Entity.CanUpdate Then
                    ' False means the save failed without throwing; the Else branch rethrows the
                    ' entity's own LastException.
                    If Entity.Update(True, LastProcessName, LastAfterProcessName) Then
                        'Add to the helper to recognize the update
                        Dim EntityHelp As New EntityHelper

                        ' Properties are read again after saving so the client sees the record as
                        ' stored.
                        EntityHelp.Properties = Entity.BasicProperties(C_REF_CON_DEFAULT, True)
                        ' KeyWhereString is sent back so the client keeps addressing the same
                        ' record, even if the save changed the key fields.
                        EntityHelp.ObjectWhere = Entity.KeyWhereString
                        EntityHelp.ObjectName = Entity.Name
                        'add response
                        EntityHelp.JSCode = Entity.LastReturnValues.JSCode
                        ' Copies the process names and messages from the update result for the
                        ' client to act on.
                        EntityHelp.LastProcessName = Entity.LastReturnValues.LastProcessName
                        EntityHelp.LastAfterProcessName = Entity.LastReturnValues.LastAfterProcessName
                        EntityHelp.WarningMessage = Entity.LastReturnValues.WarningMessage
                        EntityHelp.SuccessMessage = Entity.LastReturnValues.SuccessMessage

                        'add formats.
                        If Not Util.IsBlank(EntityHelp.JSCode) Then
                            ' Applies the same date and boolean formatting as InsertEntity, only
                            ' when JSCode came back non-blank.
                            EntityHelp.Properties = ConvertPropertyValues(EntityHelp.Properties)
                        End If

                        ' The helper that Update serializes to JSON.
                        Return EntityHelp
                    Else
                        ' Surfaces the cause recorded by the failed update.
                        Throw Entity.LastException
                    End If
                Else
                    ' Raised when the user may not update this object.
                    Throw New InvalidOperationException(LNG.GetErrObjectCantBeUpdated)
                End If

            Catch ex As Exception
                ' Logs the where clause that was being updated along with the user and connection
                ' id.
                OBRIVIA.Environment.Sentinel.logControllerErrors(ex, Environment.Sentinel.eErrorSeverity.Error, LNG.GetControllerErrorLocationText, ObjectName, ObjectWhere, ConnSTId, LNG.GetErrUpdatingObject, GlobalVars.ConfToken.UserSecurity.UserName, GlobalVars.ConfToken.UserSecurity.UserId, C_REF_CON_DEFAULT)
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Delete
        ''' </summary>
        ''' <param name="ObjectName"></param>
        ''' <param name="ObjectWhere"></param>
        ''' <param name="LastProcessName"></param>
        ''' <param name="LastAfterProcessName"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <BlacklistCheckAttribute()> _
        <CompressAttribute()> _
        Function Delete(ByVal ObjectName As String _
                        , ByVal ObjectWhere As String _
                        , Optional ByVal LastProcessName As String = Nothing _
                        , Optional ByVal LastAfterProcessName As String = Nothing) As ActionResult

            ' The object's configuration decides whether a whole collection or a single record is
            ' deleted.
            Try
                ' Looking up an unknown ObjectName throws inside the Try, so the client gets the
                ' deleting-object error.
                If GlobalVars.ConfToken.ObjectsConfiguration(ObjectName).IsCollection Then
                    ' Collection deletes take no process names; LastProcessName and
                    ' LastAfterProcessName are ignored on this path.
                    Return Json(DeleteCollection(ObjectName, ObjectWhere))
                Else
                    ' Single-record deletes forward both optional process names to DeleteEntity.
                    Return Json(DeleteEntity(ObjectName, ObjectWhere, LastProcessName, LastAfterProcessName))
                End If

            Catch ex As Exception
                ' Both helpers log before rethrowing except for DeleteCollection's blank-where
                ' check, which throws before its Try block and is reported here without a log
                ' entry.
                Return Json(AjaxError.AjaxException(LNG.GetErrorDeletingObject, ex, Response))
            End Try
        End Function

        ''' <summary>
        ''' Delete
        ''' </summary>
        ''' <param name="ObjectName"></param>
        ''' <param name="ObjectWhere"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Friend Shared Function DeleteEntity(ByVal ObjectName As String,
                                         ByVal ObjectWhere As String,
                                         Optional ByVal LastProcessName As String = Nothing,
                                         Optional ByVal LastAfterProcessName As String = Nothing) As EntityHelper

            ' Default connection id so the log is filled even when loading fails.
            Dim ConnSTId As String = C_REF_CON_DEFAULT
            Try

                ' The record to delete is loaded through ObjectWhere.
                Dim Entity As New EntityObject(ObjectName, ObjectWhere, GlobalVars.ConfToken)
                ConnSTId = Entity.Configuration.ConnStringId

                ' Deletion goes ahead when the user holds the delete right, or, even without it,
                ' when a where clause was given and the loaded entity reports IsNew.
                If Entity.CanDelete OrElse (Not Util.IsBlank(ObjectWhere) AndAlso Entity.IsNew) Then

                    ' Delete returns False on failure instead of throwing; the Else branch
                    ' rethrows the recorded LastException.
                    If Entity.Delete(True, LastProcessName, LastAfterProcessName) Then
                        'add response
                        Return New EntityHelper With {.JSCode = Entity.LastReturnValues.JSCode,
                                                            .LastProcessName = Entity.LastReturnValues.LastProcessName,
                                                            .LastAfterProcessName = Entity.LastReturnValues.LastAfterProcessName,
                                                            .WarningMessage = Entity.LastReturnValues.WarningMessage,
                                                            .SuccessMessage = Entity.LastReturnValues.SuccessMessage}
                    Else
                        ' Surfaces the cause recorded by the failed delete.
                        Throw Entity.LastException
                    End If
                Else
                    ' Raised when neither delete condition above holds.
                    Throw New InvalidOperationException(LNG.GetErrObjectCantBeDeleted)
                End If

            Catch ex As Exception
                ' Logs the where clause of the record that was to be deleted.
                OBRIVIA.Environment.Sentinel.logControllerErrors(ex, Environment.Sentinel.eErrorSeverity.Error, LNG.GetControllerErrorLocationText, ObjectName, ObjectWhere, ConnSTId, LNG.GetErrDeletingObject, GlobalVars.ConfToken.UserSecurity.UserName, GlobalVars.ConfToken.UserSecurity.UserId, C_REF_CON_DEFAULT)
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Delete a collection
        ''' </summary>
        ''' <param name="ObjectName"></param>
        ''' <param name="ObjectWhere"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Friend Shared Function DeleteCollection(ByVal ObjectName As String _
                                              , ByVal ObjectWhere As String) As EntityHelper
            ' Default connection id for the log, as in the other helpers.
            Dim ConnSTId As String = C_REF_CON_DEFAULT
            ' A blank where clause is refused before anything is loaded, so this helper never
            ' deletes a whole collection without a filter. The check sits outside the Try block,
            ' so it is not logged here.
            If Util.IsBlank(ObjectWhere) Then Throw New InvalidOperationException(LNG.GetErrDeletingCollection)
            Try

                ' The collection is built from ObjectWhere, which selects the rows to delete.
                Dim Entity As New EntityCollection(ObjectName, ObjectWhere, GlobalVars.ConfToken)

                ConnSTId = Entity.Configuration.ConnStringId

                ' Rights are taken from the configuration of the collection's DefaultChild, the
                ' object type of its rows, not from the collection itself.
                If GlobalVars.ConfToken.ObjectsConfiguration(Entity.Configuration.DefaultChild).CanDelete Then

                    ' Delete is called with False; it returns False on failure and the error is
                    ' then read from the collection's DataManager.
                    If Entity.Delete(False) Then
                        ' An empty helper is returned, since a collection delete reports no
                        ' process names or messages.
                        Return New EntityHelper
                    Else
                        ' For a collection the failure is kept on DataManager, not on the
                        ' collection as in DeleteEntity.
                        Throw Entity.DataManager.LastException
                    End If
                Else
                    ' Raised when the child object may not be deleted.
                    Throw New InvalidOperationException(LNG.GetErrObjectCantBeDeleted)
                End If

            Catch ex As Exception
                ' Logs the collection name and where clause of the attempted delete.
                OBRIVIA.Environment.Sentinel.logControllerErrors(ex, Environment.Sentinel.eErrorSeverity.Error, LNG.GetControllerErrorLocationText, ObjectName, ObjectWhere, ConnSTId, LNG.GetErrDeletingObject, GlobalVars.ConfToken.UserSecurity.UserName, GlobalVars.ConfToken.UserSecurity.UserId, C_REF_CON_DEFAULT)
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' GetProcList
        ''' </summary>
        ''' <param name="ObjectName"></param>
        ''' <param name="ObjectWhere"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <BlacklistCheckAttribute()> _
        <CompressAttribute()> _
        Function GetProcesses(ByVal ObjectName As String _
                            , ByVal ObjectWhere As String _
                            , ByVal Options As String _
                            , Optional ByVal Defaults As KeyValuePairs() = Nothing) As ActionResult
            ' Default connection id so the log is filled when loading fails.
            Dim ConnSTId As String = C_REF_CON_DEFAULT
            Try

                ' Declared as IEntity so single objects and collections share the NavigationNode
                ' and Configuration calls below.
                Dim oConfig As IEntity

                ' The object's configuration decides which implementation is built; both take the
                ' same name, where clause and token.
                If Not GlobalVars.ConfToken.ObjectsConfiguration(ObjectName).IsCollection Then
                    oConfig = New EntityObject(ObjectName, ObjectWhere, GlobalVars.ConfToken)
                Else
                    oConfig = New EntityCollection(ObjectName, ObjectWhere, GlobalVars.ConfToken)
                End If

                ' Captured before the navigation nodes are built, so failures while building them
                ' are logged with the right connection.
                ConnSTId = oConfig.Configuration.ConnStringId

                ' Filled with one node per requested process kind and returned as JSON.
                Dim navlist As New User.Interface.UserNavigateNodes.NavigationNodes

                ' A blank Options returns every kind at once, in a fixed order: process, static
                ' process, dynamic process, then parent.
                If Util.IsBlank(Options) Then
                    ' Only the process and static-process nodes receive the Defaults pairs; the
                    ' dynamic-process and parent nodes are built with Nothing.
                    navlist.Add(oConfig.NavigationNode(UserNavigateNodes.eNodeType.Process, Defaults))
                    navlist.Add(oConfig.NavigationNode(UserNavigateNodes.eNodeType.StaticProcess, Defaults))
                    navlist.Add(oConfig.NavigationNode(UserNavigateNodes.eNodeType.DynamicProcess, Nothing))
                    navlist.Add(oConfig.NavigationNode(UserNavigateNodes.eNodeType.Parent, Nothing))
                Else
                    ' Otherwise Options is lowercased and compared with C_PROC, C_STATIC_PROC and
                    ' C_DYNAMIC_PROC; a value matching none of them returns an empty list, not an
                    ' error.
                    If Options.ToLower = C_PROC Then
                        navlist.Add(oConfig.NavigationNode(UserNavigateNodes.eNodeType.Process, Defaults))
                    ElseIf Options.ToLower = C_STATIC_PROC Then
                        navlist.Add(oConfig.NavigationNode(UserNavigateNodes.eNodeType.StaticProcess, Defaults))
                    ElseIf Options.ToLower = C_DYNAMIC_PROC Then
                        navlist.Add(oConfig.NavigationNode(UserNavigateNodes.eNodeType.DynamicProcess, Nothing))
                    End If
                End If

                ' Serialized as a JSON array of the collected nodes.
                Return Json(navlist)
            Catch ex As Exception
                ' Unlike Read, Insert, Update and Delete, this action logs its own failures
                ' because it calls no helper.
                OBRIVIA.Environment.Sentinel.logControllerErrors(ex, Environment.Sentinel.eErrorSeverity.Error, LNG.GetControllerErrorLocationText, ObjectName, ObjectWhere, ConnSTId, LNG.GetErrGettingProcesses, GlobalVars.ConfToken.UserSecurity.UserName, GlobalVars.ConfToken.UserSecurity.UserId, C_REF_CON_DEFAULT)
                ' The client receives the reading-view-processes message inside the AjaxError
                ' payload.
                Return Json(AjaxError.AjaxException(LNG.GetErrorReadingViewProcesses, ex, Response))
            End Try

        End Function

        ''' <summary>
        ''' Read
        ''' </summary>
        ''' <param name="ObjectName"></param>
        ''' <param name="ObjectWhere"></param>
        ''' <param name="ViewName"></param>
        ''' <param name="Page"></param>
        ''' <param name="PageSize"></param>
        ''' <param name="Filter"></param>
        ''' <param name="OrderBy"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>

        <BlacklistCheckAttribute()> _
        <CompressAttribute()> _
        Function GetView(ByVal ObjectName As String _
                         , ByVal ObjectWhere As String _
                         , ByVal ViewName As String _
                         , ByVal Page As String _
                         , ByVal PageSize As String _
                         , ByVal Filter As String _
                         , ByVal OrderBy As String _
                         , Optional ByVal WithDescrips As Boolean = False) As ActionResult
            ' Default connection id, replaced by the entity's own once a read has succeeded.
            Dim ConnSTId As String = C_REF_CON_DEFAULT
            Try
                ' Missing arguments get defaults before use: blank Page becomes C_ONE and blank
                ' PageSize becomes DefaultPageSize, so a request without paging reads the first
                ' page of up to 5000 rows. Filter and OrderBy fall back to C_REF_CON_DEFAULT.
                If ObjectWhere Is Nothing Then ObjectWhere = C_REF_CON_DEFAULT
                If Util.IsBlank(Page) Then Page = C_ONE
                If Util.IsBlank(PageSize) Then PageSize = DefaultPageSize.ToString
                If Util.IsBlank(Filter) Then Filter = C_REF_CON_DEFAULT
                If Util.IsBlank(OrderBy) Then OrderBy = C_REF_CON_DEFAULT

                ' Without a view name the object's own data is read; with one, the named data view
                ' is queried.
                If Util.IsBlank(ViewName) Then
                    If GlobalVars.ConfToken.ObjectsConfiguration(ObjectName).IsCollection Then
                        Dim Entity As New EntityCollection(ObjectName, ObjectWhere, GlobalVars.ConfToken)
                        ' CInt throws on non-numeric Page or PageSize; the Catch block logs that
                        ' and returns it as an AjaxError payload. WithDescrips is passed through
                        ' only on this path.
                        Dim tableCol As DataTable = Entity.GetPageData(CInt(Page), CInt(PageSize), Filter, WithDescrips, OrderBy, False, False)
                        ConnSTId = Entity.Configuration.ConnStringId
                        Return Json(DataTableToList(tableCol, GlobalVars.ConfToken))
                    Else
                        Dim Entity As New EntityObject(ObjectName, ObjectWhere, GlobalVars.ConfToken)
                        ' The viewing right is checked before reading a single record's data.
                        If Not Entity.CanView Then Throw New InvalidOperationException(LNG.GetErrNoAccessToObject)
                        ' When the entity reports IsNew, no record is read and no view is logged.
                        If Not Entity.IsNew Then
                            ' Only the first table of the returned DataSet is sent; paging, filter
                            ' and order do not apply to a single record.
                            Dim tableView As DataTable = Entity.GetData.Tables(0)
                            ConnSTId = Entity.Configuration.ConnStringId
                            'log data view
                            Entity.LogView()
                            Return Json(DataTableToList(tableView, GlobalVars.ConfToken))
                        Else
                            ' An empty list serializes to an empty JSON array, so the client gets
                            ' no rows instead of an error.
                            Return Json(New List(Of BaseCollection))
                        End If
                    End If
                Else
                    ' The same split by object kind, now reading through the named data view with
                    ' paging, filter and order applied.
                    If GlobalVars.ConfToken.ObjectsConfiguration(ObjectName).IsCollection Then
                        Dim Entity As New EntityCollection(ObjectName, ObjectWhere, GlobalVars.ConfToken)
                        ' The collection's GetDataView takes no extra arguments beyond paging,
                        ' filter and order.
                        Dim tableCol As DataTable = Entity.GetDataView(ViewName, CInt(Page), CInt(PageSize), Filter, OrderBy)
                        ConnSTId = Entity.Configuration.ConnStringId
                        Return Json(DataTableToList(tableCol, GlobalVars.ConfToken))
                    Else
                        Dim Entity As New EntityObject(ObjectName, ObjectWhere, GlobalVars.ConfToken)
                        ' The object's GetDataView takes two more arguments, passed here as
                        ' C_REF_CON_DEFAULT and Nothing.
                        Dim tableView As DataTable = Entity.GetDataView(ViewName, CInt(Page), CInt(PageSize), Filter, OrderBy, C_REF_CON_DEFAULT, Nothing)
                        ConnSTId = Entity.Configuration.ConnStringId
                        'log data view
                        Entity.LogView()
                        Return Json(DataTableToList(tableView, GlobalVars.ConfToken))
                    End If
                End If

            Catch ex As Exception
                ' Logs with ConnSTId, which still holds its default when the failure happened
                ' before a read finished.
                OBRIVIA.Environment.Sentinel.logControllerErrors(ex, Environment.Sentinel.eErrorSeverity.Error, LNG.GetControllerErrorLocationText, ObjectName, ObjectWhere, ConnSTId, LNG.GetErrGettingDataView, GlobalVars.ConfToken.UserSecurity.UserName, GlobalVars.ConfToken.UserSecurity.UserId, C_REF_CON_DEFAULT)
                ' Returned as JSON so the client gets the reading-view error message.
                Return Json(AjaxError.AjaxException(LNG.GetErrorDataReadingView, ex, Response))
            End Try

        End Function

        ''' <summary>
        ''' Get number of registers on a view
        ''' </summary>
        ''' <param name="ObjectName"></param>
        ''' <param name="ObjectWhere"></param>
        ''' <param name="ViewName"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <CompressAttribute()> _
        <BlacklistCheckAttribute()> _
        Function GetViewCount(ByVal ObjectName As String _
                         , ByVal ObjectWhere As String _
                         , ByVal ViewName As String _
                         , ByVal Filter As String) As ActionResult
            Dim ConnSTId As String = C_REF_CON_DEFAULT
            Try
                ' A missing where clause is replaced before the entity is built; ViewName and
                ' Filter are passed through as sent.
                If ObjectWhere Is Nothing Then ObjectWhere = C_REF_CON_DEFAULT

                ' The count comes from GetDataViewCount on a collection or a single object,
                ' depending on the object's configuration.
                If GlobalVars.ConfToken.ObjectsConfiguration(ObjectName).IsCollection Then
                    Dim Entity As New EntityCollection(ObjectName, ObjectWhere, GlobalVars.ConfToken)
                    ConnSTId = Entity.Configuration.ConnStringId
                    ' The count is returned as plain JSON.
                    Return Json(Entity.GetDataViewCount(ViewName, Filter))
                Else
                    Dim Entity As New EntityObject(ObjectName, ObjectWhere, GlobalVars.ConfToken)
                    ConnSTId = Entity.Configuration.ConnStringId
                    ' A single object answers the same call, so the client reads the count the
                    ' same way for either kind.
                    Return Json(Entity.GetDataViewCount(ViewName, Filter))
                End If

            Catch ex As Exception
                ' Logs the count failure with the object, where clause and user.
                OBRIVIA.Environment.Sentinel.logControllerErrors(ex, Environment.Sentinel.eErrorSeverity.Error, LNG.GetControllerErrorLocationText, ObjectName, ObjectWhere, ConnSTId, LNG.GetErrGettingDataViewCount, GlobalVars.ConfToken.UserSecurity.UserName, GlobalVars.ConfToken.UserSecurity.UserId, C_REF_CON_DEFAULT)
                Return Json(AjaxError.AjaxException(LNG.GetErrorReadingViewCount, ex, Response))
            End Try
        End Function

        ''' <summary>
        ''' This function grab only the column names from elvavel views.
        ''' </summary>
        ''' <param name="ObjectName">Object to get the view from.</param>
        ''' <param name="ViewName">View name.</param>
        ''' <returns>JSON string.</returns>
        ''' <remarks></remarks>
        <CompressAttribute()> _
        <BlacklistCheckAttribute()> _
        Function GetViewColumnsNames(ByVal ObjectName As String, ByVal ViewName As String) As ActionResult
            Try

                ' For a collection, the column names come from its child object, so ObjectName is
                ' replaced by the child's name before the entity is built.
                If GlobalVars.ConfToken.ObjectsConfiguration(ObjectName).IsCollection Then
                    Dim objectCollection As New EntityCollection(ObjectName, GlobalVars.ConfToken)
                    ' ChildConfiguration names the object type of the collection's rows.
                    ObjectName = objectCollection.ChildConfiguration.ObjectName
                End If

                ' Create the object.
                Dim objectEntity As New EntityObject(ObjectName, GlobalVars.ConfToken)
                ' Get the data.

                Return Json(objectEntity.GetViewColumnsNames(ViewName))

            Catch ex As Exception
                ' No Sentinel log is written for this action; the error only goes back to the
                ' client.
                Return Json(AjaxError.AjaxException(LNG.GetErrGettingViewColumnsNames, ex, Response))
            End Try
        End Function

#Region " Templates HTML"

        ''' <summary>
        ''' GetTemplateByType
        ''' </summary>
        ''' <param name="ObjectName"></param>
        ''' <param name="ObjectWhere"></param>
        ''' <param name="TemplateType"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <BlacklistCheckAttribute()> _
        <CompressAttribute()> _
        Function GetTemplateByType(ByVal ObjectName As String _
                            , ByVal ObjectWhere As String _
                            , ByVal TemplateType As String _
                            , ByVal Page As String _
                            , ByVal PageSize As String _
                            , ByVal Filter As String _
                            , ByVal OrderBy As String) As ActionResult
            Try
                ' Both required arguments are checked before any loading, so a missing one yields
                ' a localized error naming what is needed.
                If Util.IsBlank(ObjectName) Then Throw New LocalizedException(LNG.GetNeedObject, LocalizedException.SeverityTypes.Error, Nothing)
                If Util.IsBlank(TemplateType) Then Throw New LocalizedException(LNG.GetNeedTemplateType, LocalizedException.SeverityTypes.Error, Nothing)

                ' The template type selects the template; TemplateId is passed as
                ' C_REF_CON_DEFAULT and the paging arguments go through unchanged for GetTemplate
                ' to default.
                Return Json(GetTemplate(ObjectName:=ObjectName,
                                        ObjectWhere:=ObjectWhere,
                                        TemplateId:=C_REF_CON_DEFAULT,
                                        TemplateType:=TemplateType,
                                        Page:=Page,
                                        PageSize:=PageSize,
                                        Filter:=Filter,
                                        OrderBy:=OrderBy))
            Catch ex As Exception
                ' C_ERROR is logged as the connection id because this action builds no entity
                ' whose connection it could read.
                OBRIVIA.Environment.Sentinel.logControllerErrors(ex, Environment.Sentinel.eErrorSeverity.Error, LNG.GetControllerErrorLocationText, ObjectName, ObjectWhere, C_ERROR, LNG.GetErrObjectTemplates, GlobalVars.ConfToken.UserSecurity.UserName, GlobalVars.ConfToken.UserSecurity.UserId, C_REF_CON_DEFAULT)
                Return Json(AjaxError.AjaxException(LNG.GetErrorGettingTemplate, ex, Response))
            End Try
        End Function

        ''' <summary>
        ''' GetTemplateById
        ''' </summary>
        ''' <param name="ObjectName"></param>
        ''' <param name="ObjectWhere"></param>
        ''' <param name="TemplateId"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <CompressAttribute()> _
        <BlacklistCheckAttribute()> _
        Function GetTemplateById(ByVal ObjectName As String _
                          , ByVal ObjectWhere As String _
                          , ByVal TemplateId As String _
                          , ByVal Page As String _
                          , ByVal PageSize As String _
                          , ByVal Filter As String _
                          , ByVal OrderBy As String) As ActionResult
            Try
                If Util.IsBlank(ObjectName) Then Throw New LocalizedException(LNG.GetNeedObject, LocalizedException.SeverityTypes.Error, Nothing)
                ' Here the template id is required instead of the type.
                If Util.IsBlank(TemplateId) Then Throw New LocalizedException(LNG.GetNeedTemplate, LocalizedException.SeverityTypes.Error, Nothing)

                ' TemplateType is passed as C_REF_CON_DEFAULT, so the template is found by its id.
                Return Json(GetTemplate(ObjectName:=ObjectName,
                                        ObjectWhere:=ObjectWhere,
                                        TemplateId:=TemplateId,
                                        TemplateType:=C_REF_CON_DEFAULT,
                                        Page:=Page,
                                        PageSize:=PageSize,
                                        Filter:=Filter,
                                        OrderBy:=OrderBy))
            Catch ex As Exception
                ' Logged like GetTemplateByType, with C_ERROR as the connection id.
                OBRIVIA.Environment.Sentinel.logControllerErrors(ex, Environment.Sentinel.eErrorSeverity.Error, LNG.GetControllerErrorLocationText, ObjectName, ObjectWhere, C_ERROR, LNG.GetErrObjectTemplateById, GlobalVars.ConfToken.UserSecurity.UserName, GlobalVars.ConfToken.UserSecurity.UserId, C_REF_CON_DEFAULT)
                Return Json(AjaxError.AjaxException(LNG.GetErrGettingTemplate, ex, Response))
            End Try
        End Function

        ''' <summary>
        ''' Gets a template from the configuration and returns a collection of html
        ''' </summary>
        ''' <param name="ObjectName">Name of the object to get the template from</param>
        ''' <param name="ObjectWhere">sql where clause</param>
        ''' <param name="TemplateId">Template id</param>
        ''' <param name="TemplateType">type of template</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function GetTemplate(ByVal ObjectName As String _
                                     , ByVal ObjectWhere As String _
                                     , ByVal TemplateId As String _
                                     , ByVal TemplateType As String _
                                     , ByVal Page As String _
                                     , ByVal PageSize As String _
                                     , ByVal Filter As String _
                                     , ByVal OrderBy As String) As TemplateHelper

            ' Both references start as Nothing; only the one matching the object's kind is set.
            Dim objEntity As EntityObject = Nothing
            Dim objCollection As EntityCollection = Nothing
            Dim objTemplate As Settings.Template

            Try
                ' Repeated from the calling actions so GetTemplate also refuses a blank object
                ' name when reached directly.
                If Util.IsBlank(ObjectName) Then Throw New LocalizedException(LNG.GetNeedObject, LocalizedException.SeverityTypes.Error, Nothing)
                ' Defaults mirror GetView: blank Page becomes C_ONE, blank PageSize becomes
                ' DefaultPageSize, and blank Filter and OrderBy become C_REF_CON_DEFAULT.
                If ObjectWhere Is Nothing Then ObjectWhere = C_REF_CON_DEFAULT
                If Util.IsBlank(Page) Then Page = C_ONE
                If Util.IsBlank(PageSize) Then PageSize = DefaultPageSize.ToString
                If Util.IsBlank(Filter) Then Filter = C_REF_CON_DEFAULT
                If Util.IsBlank(OrderBy) Then OrderBy = C_REF_CON_DEFAULT

                Dim isColl As Boolean = False
                ' isColl remembers which branch was taken so the data read below uses the matching
                ' object.
                If GlobalVars.ConfToken.ObjectsConfiguration(ObjectName).IsCollection Then
                    objCollection = New EntityCollection(ObjectName, ObjectWhere, GlobalVars.ConfToken)
                    isColl = True
                    ' With no id, the first template of the requested type is used; if that type
                    ' has no template, Values(0) throws and the Catch block reports it as a
                    ' template reading error.
                    If Util.IsBlank(TemplateId) Then
                        ' Get the first template of the type
                        objTemplate = objCollection.GetTemplateList(TemplateType).Values(0)
                    Else
                        ' Get the template by its id
                        objTemplate = objCollection.GetTemplate(TemplateId)
                    End If
                Else
                    ' For a single object the viewing right is checked before any template is
                    ' read.
                    objEntity = New EntityObject(ObjectName, ObjectWhere, GlobalVars.ConfToken)

                    ' Check the user rights
                    If Not objEntity.CanView Then Throw New InvalidOperationException(LNG.GetErrNoAccessToObject)

                    ' Get the templates
                    If Util.IsBlank(TemplateId) Then
                        ' Get the first template of the type
                        objTemplate = objEntity.GetTemplateList(TemplateType).Values(0)
                    Else
                        ' Get the template by its id
                        objTemplate = objEntity.GetTemplate(TemplateId)
                    End If

                End If

                ' A template's own where sentence narrows the data: it replaces a blank filter or
                ' is appended to an existing one.
                If Not Util.IsBlank(objTemplate.WhereSentence) Then
                    If Util.IsBlank(Filter) Then
                        ' A blank request filter is replaced by the template's where sentence
                        ' alone.
                        Filter = objTemplate.WhereSentence
                    Else
                        ' For example, a filter "A" with a template where "B" becomes "A", then
                        ' C_AND, then "B", then C_SCLS, all joined as text.
                        Filter = Filter & C_AND & objTemplate.WhereSentence & C_SCLS
                    End If
                End If

                ' Gets the data from the template
                Dim data As DataTable
                ' Data is read from the collection or the object, matching the branch taken above.
                If isColl Then
                    If Util.IsBlank(objTemplate.DataViewName) Then
                        ' A collection template without a data view reads the collection's own
                        ' paged data, without descriptions.
                        data = objCollection.GetPageData(CInt(Page), CInt(PageSize), Filter, False, OrderBy, False, False)
                    Else
                        data = objCollection.GetDataView(objTemplate.DataViewName, CInt(Page), CInt(PageSize), Filter, OrderBy)
                    End If
                Else
                    ' An object template with a data view reads that view using the combined
                    ' filter.
                    If Not Util.IsBlank(objTemplate.DataViewName) Then
                        data = objEntity.GetDataView(objTemplate.DataViewName, CInt(Page), CInt(PageSize), Filter, OrderBy, C_REF_CON_DEFAULT, Nothing)
                    Else
                        ' Without a data view the object's first table is used, and paging, filter
                        ' and order are ignored.
                        data = objEntity.GetData.Tables(0)
                    End If
                End If

                ' Returns the template html and data
                Dim retobj As New TemplateHelper

                ' The client receives the template itself together with its rows.
                retobj.Template = objTemplate
                ' Rows are turned into a list and passed through OBRIVIA.UI.List.SetTableDataKeys
                ' with the requested object name before being returned.
                retobj.TemplateData = OBRIVIA.UI.List.SetTableDataKeys(DataTableToList(data, GlobalVars.ConfToken), ObjectName, False)

                Return retobj

            Catch ex As Exception
                ' Every failure, including missing rights, is wrapped in a LocalizedException
                ' carrying the reading-template message, with the original exception kept inside.
                Throw New LocalizedException(ex, LNG.GetErrorReadingTemplate, LocalizedException.SeverityTypes.Error, Nothing)
            Finally
                ' The local references are cleared whether the method returns or throws.
                objCollection = Nothing
                objEntity = Nothing
                objTemplate = Nothing
            End Try
        End Function

        ''' <summary>
        ''' Template Helper
        ''' </summary>
        ''' <remarks></remarks>
        <Serializable()>
        Public Class TemplateHelper
            ''' <summary>
            ''' The template picked by id or as the first of its type.
            ''' </summary>
            Public Template As Settings.Template
            ''' <summary>
            ''' The rows read for that template, already passed through SetTableDataKeys.
            ''' </summary>
            Public TemplateData As List(Of BaseCollection)
        End Class

#End Region

        ''' <summary>
        ''' getConfig
        ''' </summary>
        ''' <param name="ObjectName"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Function getConfig(ByVal ObjectName As String) As ActionResult
            Try

                ' A collection is answered with the configuration of its DefaultChild, the object
                ' type of its rows.
                If GlobalVars.ConfToken.ObjectsConfiguration(ObjectName).IsCollection Then
                    ' ObjectName is replaced, so the log in the Catch block names the child when
                    ' the failure happens later.
                    ObjectName = GlobalVars.ConfToken.ObjectsConfiguration(ObjectName).DefaultChild
                End If


                ' Only the basic configuration from getObjBasicConfig is serialized, not the whole
                ' configuration object.
                Return Json(GlobalVars.ConfToken.ObjectsConfiguration(ObjectName).getObjBasicConfig)

            Catch ex As Exception
                ' C_ERROR stands in the connection field because no entity is built here.
                OBRIVIA.Environment.Sentinel.logControllerErrors(ex, Environment.Sentinel.eErrorSeverity.Error, LNG.GetControllerErrorLocationText, ObjectName, C_REF_CON_DEFAULT, C_ERROR, LNG.GetErrGettingObjectConfiguration, GlobalVars.ConfToken.UserSecurity.UserName, GlobalVars.ConfToken.UserSecurity.UserId, C_REF_CON_DEFAULT)
                Return Json(AjaxError.AjaxException(LNG.GetErrGettingConfiguration, ex, Response))
            End Try
        End Function
#End Region

    End Class


End Namespace
