Imports OBRIVIA.Objects
Imports OBRIVIA.Utilities
Imports OBRIVIA.Web
Imports System.Net
Imports System.Web
Imports System.Web.Http
Imports System.Web.Http.Controllers
Imports System.Web.Http.Filters
Imports OBRIVIA.Utilities.SQL
Imports System.Web.Http.ModelBinding
Imports Newtonsoft.Json.Linq
Imports OBRIVIA.Utilities.General
Imports OBRIVIA.Objects.Settings
Imports OBRIVIA.Localization
Imports OBRIVIA.Data
Imports OBRIVIA.Environment
Imports OBRIVIA.Authentication.Identity
Imports System.Globalization

Namespace WebApiControllers

    ''' <summary>
    ''' Exposes the configured business objects over REST: paged lists, schemas, data views,
    ''' single-entity read/insert/update/delete, process execution and the current user's context
    ''' variables. Each entity action looks up ObjectSettings in GlobalVars.ConfToken, swaps a
    ''' collection for its DefaultChild settings, and checks a WebAPI permission flag before handing
    ''' off to EntityCollection, Controlers.UI.EntityController or ProcessManager. Id and filter
    ''' arguments become a where string through GetObjectWhere and GetEntityWhere, JSON bodies
    ''' become KeyValuePairs through PrepareJSonData, and entity results are reshaped into
    ''' WebApiHelper by GetEntityResponse. Every action carries TokenAuthorize and BlackListFilter,
    ''' so the token check and the block/warn argument checks both run before any action body.
    ''' </summary>
    Public Class WA_EntityController
        Inherits ApiController

        ''' <summary>
        ''' Default page size for GetCollection and GetView when the caller omits pagesize.
        ''' </summary>
        Friend Const Const_PageSize As Integer = 5000

        ' GET.

        Public Sub New()

        End Sub

        ''' <summary>
        ''' Name resolution differs by branch and leaves settings and name pointing at different
        ''' objects. Asked for collection "Items" with DefaultChild "Item", settings become Item and
        ''' ObjectName stays Items. Asked for "Item", settings stay Item and ObjectName becomes its
        ''' ParentName. In both cases the permission check reads the item's settings and
        ''' EntityCollection receives the parent collection name.
        ''' </summary>
        <HttpGet>
        <Route("webapi/list/{ObjectName}")>
        <BlackListFilter>
        <TokenAuthorize>
        Public Function GetCollection(ByVal ObjectName As String, Optional ByVal filter As String = "", Optional ByVal page As Integer = 0,
                                   Optional ByVal pagesize As Integer = Const_PageSize, Optional ByVal orderBy As String = "",
                                   Optional ByVal withDescrips As Boolean = True, Optional ByVal IsDefined As Boolean = False) As IHttpActionResult

            Dim _objSettings As ObjectSettings = GlobalVars.ConfToken.ObjectsConfiguration.AllObjects.Item(ObjectName)

            If _objSettings.IsCollection Then
                _objSettings = GlobalVars.ConfToken.ObjectsConfiguration.AllObjects(_objSettings.DefaultChild)
            Else
                ObjectName = GlobalVars.ConfToken.ObjectsConfiguration.AllObjects.Item(ObjectName).ParentName
            End If

            ' Fails with 401 and a message naming the collection, not the item whose flag was
            ' checked.
            If Not _objSettings.WebAPICanViewCollection Then
                Return Content(HttpStatusCode.Unauthorized, "Current user can't view collection " + ObjectName)
            End If

            Dim _eColl As New EntityCollection(ObjectName, filter, GlobalVars.ConfToken)
            ' GetPageData returns a DataTable, which DataTableToList turns into a list so Ok can
            ' serialize it; withDescrips and IsDefined pass straight through from the query
            ' string.
            Return Ok(SQLUtilities.DataTableToList(_eColl.GetPageData(page, pagesize, withDescrips, orderBy, False, IsDefined), GlobalVars.ConfToken))

        End Function

        ''' <summary>
        ''' Returns the table name, properties with their definitions and keys, and key fields.
        ''' Labels are translated before serializing. For a collection, ObjectName is renamed to the
        ''' default child, so the 401 and error messages name the child.
        ''' </summary>
        <HttpGet>
        <TokenAuthorize>
        <Route("webapi/schema/{ObjectName}")>
        <BlackListFilter>
        Public Function GetEntitySchema(ByVal ObjectName As String) As IHttpActionResult
            Try

                Dim _tl As New Localization.Translator
                Dim _objSettings As ObjectSettings = GlobalVars.ConfToken.ObjectsConfiguration.AllObjects.Item(ObjectName)

                If _objSettings.IsCollection Then
                    _objSettings = GlobalVars.ConfToken.ObjectsConfiguration.AllObjects(_objSettings.DefaultChild)
                    ObjectName = _objSettings.ObjectName
                End If

                If Not _objSettings.WebAPICanView Then
                    Return Content(HttpStatusCode.Unauthorized, "Current user can't view entity " + ObjectName)
                End If

                ' ReSharper disable once InconsistentNaming
                Dim _objSchema As New ObjectSchemaHelper
                _objSchema.TableName = _objSettings.TableName
                _objSchema.Properties = _objSettings.PropertiesWithDefinitionAndKeys
                _objSchema.KeyFields = _objSettings.KeyFields

                ' Each property's Label is replaced in place with its translation from the General
                ' area before the object is serialized.
                For Each _oProp In _objSchema.Properties
                    _oProp.Value.Label = _tl.Translate(_oProp.Value.Label, eTranslation_Areas.General)
                Next

                Return Json(_objSchema)
            Catch ex As Exception
                ' Rethrows with the method name and object name prefixed and the original kept as
                ' the inner exception. The CRUD actions below instead turn errors into a 500
                ' response.
                Throw New Exception("WebAPIController::GetEntitySchema:" & ObjectName & ":" & ex.Message, ex)
            End Try

        End Function

        ''' <summary>
        ''' Resolves names the same way as GetCollection. Permission comes from the named DataView's
        ''' own WebApiCanView flag on the item settings, not from the object-level flag.
        ''' </summary>
        <HttpGet>
        <TokenAuthorize>
        <Route("webapi/schema/{ObjectName}/{ViewName}")>
        <BlackListFilter>
        Public Function GetViewSchema(ByVal ObjectName As String, ByVal ViewName As String) As IHttpActionResult
            Try

                Dim _objSettings As ObjectSettings = GlobalVars.ConfToken.ObjectsConfiguration.AllObjects.Item(ObjectName)

                If _objSettings.IsCollection Then
                    _objSettings = GlobalVars.ConfToken.ObjectsConfiguration.AllObjects(_objSettings.DefaultChild)
                Else
                    ObjectName = GlobalVars.ConfToken.ObjectsConfiguration.AllObjects.Item(ObjectName).ParentName
                End If

                ' An unknown ViewName fails in this lookup and reaches the Catch below.
                If Not _objSettings.DataViews(ViewName).WebApiCanView Then
                    Return Content(HttpStatusCode.Unauthorized, "Current user can't view DataView " + ViewName)
                End If

                Dim _eColl As New EntityCollection(ObjectName, GlobalVars.ConfToken)

                Return Ok(_eColl.GetDataViewSchema(ViewName))

            Catch ex As Exception
                Throw New Exception("WebAPIController::GetEntitySchema:" & ViewName & ":" & ex.Message, ex)
            End Try


        End Function

        ''' <summary>
        ''' Same name resolution and DataView permission check as GetViewSchema. Returns one page of
        ''' the view's rows, with filter and orderBy applied by GetDataView.
        ''' </summary>
        <HttpGet>
        <Route("webapi/list/{ObjectName}/{ViewName}")>
        <BlackListFilter>
        <TokenAuthorize>
        Public Function GetView(ByVal ObjectName As String, ByVal ViewName As String, Optional ByVal filter As String = "",
                               Optional ByVal page As Integer = 0,
                               Optional ByVal pagesize As Integer = Const_PageSize, Optional ByVal orderBy As String = "") As IHttpActionResult

            Dim _objSettings As ObjectSettings = GlobalVars.ConfToken.ObjectsConfiguration.AllObjects.Item(ObjectName)

            If _objSettings.IsCollection Then
                _objSettings = GlobalVars.ConfToken.ObjectsConfiguration.AllObjects(_objSettings.DefaultChild)
            Else
                ObjectName = GlobalVars.ConfToken.ObjectsConfiguration.AllObjects.Item(ObjectName).ParentName
            End If

            If Not _objSettings.DataViews(ViewName).WebApiCanView Then
                Return Content(HttpStatusCode.Unauthorized, "Current user can't view DataView " + ViewName)
            End If

            Dim _eColl As New EntityCollection(ObjectName, GlobalVars.ConfToken)
            Return Ok(SQLUtilities.DataTableToList(_eColl.GetDataView(ViewName, page, pagesize, filter, orderBy), GlobalVars.ConfToken))

        End Function

        ''' <summary>
        ''' Reads one entity located by filter or Id (see GetObjectWhere). Any failure, including a
        ''' missing Id and filter, becomes a 500 whose body is the exception message.
        ''' </summary>
        <HttpGet>
        <TokenAuthorize>
        <BlackListFilter>
        <Route("webapi/object/{ObjectName}/{Id?}")>
        Public Function GetEntity(ByVal ObjectName As String, Optional ByVal Id As String = "", Optional ByVal filter As String = "") As IHttpActionResult

            Try
                Dim _objSettings As ObjectSettings = GlobalVars.ConfToken.ObjectsConfiguration.AllObjects.Item(ObjectName)

                If _objSettings.IsCollection Then
                    _objSettings = GlobalVars.ConfToken.ObjectsConfiguration.AllObjects(_objSettings.DefaultChild)
                    ObjectName = _objSettings.ObjectName
                End If

                If Not _objSettings.WebAPICanView Then
                    Return Content(HttpStatusCode.Unauthorized, "Current user can't view entity " + ObjectName)
                End If

                ' GetObjectWhere runs with the already-resolved child name, so its collection
                ' check sees the child's settings.
                Return Ok(GetEntityResponse(Controlers.UI.EntityController.GetEntityProperties(ObjectName, GetObjectWhere(ObjectName, Id, filter))))
            Catch ex As Exception
                Return Content(HttpStatusCode.InternalServerError, ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Inserts a new entity from the JSON body. No where clause is built, and the body's
        ''' top-level properties become the field values.
        ''' </summary>
        <HttpPost>
        <TokenAuthorize>
        <Route("webapi/object/{ObjectName}")>
        <BlackListFilter>
        Public Function InsertEntity(ByVal ObjectName As String, <FromBody> ByVal data As JObject) As IHttpActionResult

            Try
                Dim _objSettings As ObjectSettings = GlobalVars.ConfToken.ObjectsConfiguration.AllObjects.Item(ObjectName)

                If _objSettings.IsCollection Then
                    _objSettings = GlobalVars.ConfToken.ObjectsConfiguration.AllObjects(_objSettings.DefaultChild)
                    ObjectName = _objSettings.ObjectName
                End If

                If Not _objSettings.WebAPICanInsert Then
                    Return Content(HttpStatusCode.Unauthorized, "Current user can't view entity " + ObjectName)
                End If


                ' A missing body reaches InsertEntity as Nothing, because PrepareJSonData returns
                ' Nothing for a null JObject.
                Return Ok(GetEntityResponse(Controlers.UI.EntityController.InsertEntity(ObjectName, PrepareJSonData(data), Nothing, Nothing)))
            Catch ex As Exception
                Return Content(HttpStatusCode.InternalServerError, ex.Message)
            End Try

        End Function

        ''' <summary>
        ''' Requires WebAPICanEdit. The target rows come from filter or Id, and the new values come
        ''' from the body's top-level properties.
        ''' </summary>
        <HttpPut>
        <TokenAuthorize>
        <Route("webapi/object/{ObjectName}/{Id?}")>
        <BlackListFilter>
        Public Function UpdateEntity(ByVal ObjectName As String, <FromBody> ByVal data As JObject, Optional ByVal Id As String = "", Optional ByVal filter As String = "") As IHttpActionResult

            Try
                Dim _objSettings As ObjectSettings = GlobalVars.ConfToken.ObjectsConfiguration.AllObjects.Item(ObjectName)

                If _objSettings.IsCollection Then
                    _objSettings = GlobalVars.ConfToken.ObjectsConfiguration.AllObjects(_objSettings.DefaultChild)
                    ObjectName = _objSettings.ObjectName
                End If

                If Not _objSettings.WebAPICanEdit Then
                    Return Content(HttpStatusCode.Unauthorized, "Current user can't view entity " + ObjectName)
                End If

                Return Ok(GetEntityResponse(Controlers.UI.EntityController.UpdateEntity(ObjectName, GetObjectWhere(ObjectName, Id, filter), PrepareJSonData(data), Nothing, Nothing)))
            Catch ex As Exception
                Return Content(HttpStatusCode.InternalServerError, ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Requires WebAPICanDelete. The target comes from filter or Id, with the same precedence
        ''' and errors as GetEntity.
        ''' </summary>
        <HttpDelete>
        <TokenAuthorize>
        <Route("webapi/object/{ObjectName}/{Id?}")>
        <BlackListFilter>
        Public Function DeleteEntity(ByVal ObjectName As String, Optional ByVal Id As String = "", Optional ByVal filter As String = "") As IHttpActionResult

            Try
                Dim _objSettings As ObjectSettings = GlobalVars.ConfToken.ObjectsConfiguration.AllObjects.Item(ObjectName)

                If _objSettings.IsCollection Then
                    _objSettings = GlobalVars.ConfToken.ObjectsConfiguration.AllObjects(_objSettings.DefaultChild)
                    ObjectName = _objSettings.ObjectName
                End If

                If Not _objSettings.WebAPICanDelete Then
                    Return Content(HttpStatusCode.Unauthorized, "Current user can't view entity " + ObjectName)
                End If

                Return Ok(GetEntityResponse(Controlers.UI.EntityController.DeleteEntity(ObjectName, GetObjectWhere(ObjectName, Id, filter), Nothing, Nothing)))
            Catch ex As Exception
                Return Content(HttpStatusCode.InternalServerError, ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Permission comes from the process configuration, not from any object. ObjectName is
        ''' optional and is not resolved to a child. When it is blank, GetObjectWhere returns an
        ''' empty where, so the process gets no row selection.
        ''' </summary>
        <HttpPost>
        <TokenAuthorize>
        <Route("webapi/exec/{ProcessName}/{ObjectName?}/{Id?}")>
        <BlackListFilter>
        Public Function ExecProcess(ByVal ProcessName As String, <FromBody> ByVal data As JObject, Optional ByVal ObjectName As String = "", Optional ByVal Id As String = "", Optional ByVal filter As String = "") As IHttpActionResult

            Try
                Dim _Proc As New ProcessConfig(ProcessName)

                If Not _Proc.WebApiCanView Then
                    Return Content(HttpStatusCode.Unauthorized, "Current user can't exec process " + ProcessName)
                End If

                Return Ok(Processing.ProcessManager.execProcess(ProcessName, ObjectName, GetObjectWhere(ObjectName, Id, filter), PrepareJSonData(data), GlobalVars.ConfToken))
            Catch ex As Exception
                Return Content(HttpStatusCode.InternalServerError, ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Copies the user's DefaultVars key/value pairs, index by index, into a new BaseCollection
        ''' and returns them as JSON.
        ''' </summary>
        <HttpGet>
        <TokenAuthorize>
        <Route("webapi/context")>
        <BlackListFilter>
        Public Function GetCurrentContext() As IHttpActionResult


            Dim _basecoll As New BaseCollection
            Dim _keys As BaseCollection = GlobalVars.ConfToken.UserSecurity.DefaultVars
            For _i = 0 To _keys.Count - 1
                _basecoll.Add(_keys.Keys(_i), _keys.Values(_i))
            Next

            Return Json(_basecoll)

        End Function

#Region "Private Methods"
        ''' <summary>
        ''' Builds the where clause for an entity request. A non-blank filter wins over Id.
        ''' Otherwise Id is turned into a key comparison by GetEntityWhere. With neither, an empty
        ''' where is allowed only for objects configured as collections. Anything else throws, which
        ''' the callers turn into a 500.
        ''' </summary>
        Private Function GetObjectWhere(ByVal ObjectName As String, ByVal Id As String, ByVal filter As String) As String

            Dim _Where As String = ""

            ' A blank ObjectName (for example, ExecProcess without an object) skips all checks and
            ' yields an empty where.
            If Util.IsBlank(ObjectName) Then Return _Where

            If Not Util.IsBlank(filter) Then
                _Where = filter
            ElseIf Not Util.IsBlank(Id) Then
                _Where = GetEntityWhere(ObjectName, Id)
            ElseIf GlobalVars.ConfToken.ObjectsConfiguration.Item(ObjectName).IsCollection() Then
                _Where = "" 'Collections can be called without Id. All items will be retrieved
            Else
                Throw New ArgumentException("Please provide filter or Id parameter")
            End If


            Return _Where


        End Function

        ''' <summary>
        ''' Only objects with exactly one key field can be addressed by Id; zero or several keys
        ''' throw. The result has the form quoted table "." quoted field "=" value.
        ''' </summary>
        Private Function GetEntityWhere(ByVal ObjectName As String, ByVal Id As String) As String

            Dim _where As String = ""
            If GlobalVars.ConfToken.ObjectsConfiguration.Item(ObjectName).Keys.Count = 1 Then
                Dim _oField As FieldSettings = GlobalVars.ConfToken.ObjectsConfiguration.Item(ObjectName).Keys.Values(0)
                ' The DataManager is used here only for the identifier quote characters of the
                ' object's connection.
                Dim _SQLData As New Data.DataManager(GlobalVars.ConfToken.ObjectsConfiguration.Item(ObjectName).ConnStringId, False, Nothing)

                ' Field types whose name contains "char" or "string" (case-insensitive) are
                ' compared as text. The Id is wrapped in single quotes with embedded quotes
                ' doubled, so a'b becomes 'a''b'.
                If _oField.FieldType.ToString.ToLower.Contains("char") OrElse _oField.FieldType.ToString.ToLower.Contains("string") Then
                    _where = _SQLData.OpenQuote & _oField.TableName & _SQLData.CloseQuote & "." & _SQLData.OpenQuote & _oField.FieldName & _SQLData.CloseQuote & "='" & Id.Replace("'", "''") & "'"
                Else
                    Dim _number As Double
                    ' NumberStyles.Float with the invariant culture accepts signs, a decimal
                    ' point, exponents and surrounding whitespace, but not thousands separators.
                    ' "12.5" and "1e3" pass, "12,5" throws. The parsed number is discarded and the
                    ' original Id text goes into the clause.
                    If Not Double.TryParse(Id, NumberStyles.Float, CultureInfo.InvariantCulture, _number) Then
                        Throw New ArgumentException("Id parameter must be numeric")
                    End If
                    _where = _SQLData.OpenQuote & _oField.TableName & _SQLData.CloseQuote & "." & _SQLData.OpenQuote & _oField.FieldName & _SQLData.CloseQuote & "=" & Id
                End If

                Return _where

            Else
                Throw New ArgumentException("Entity can't be called without filter")
            End If


        End Function

        ''' <summary>
        ''' Turns each top-level property of the body, in order, into one KeyValuePairs. Value keeps
        ''' the JToken as-is, so nested objects are not flattened. A null body gives Nothing, and an
        ''' empty object gives a zero-length array, because the upper bound is -1.
        ''' </summary>
        Private Function PrepareJSonData(ByVal data As JObject) As KeyValuePairs()
            If data Is Nothing Then Return Nothing

            Dim _keypairs(data.Properties.Count - 1) As KeyValuePairs

            For i = 0 To data.Properties.Count - 1
                Dim prop As JProperty = data.Properties(i)
                _keypairs(i) = New KeyValuePairs()
                _keypairs(i).Value = prop.Value
                _keypairs(i).Key = prop.Name
            Next

            Return _keypairs
        End Function


        ''' <summary>
        ''' Shape returned by GetEntitySchema; its public fields are what Json serializes.
        ''' </summary>
        Public Class ObjectSchemaHelper
            ' ReSharper disable once InconsistentNaming
            Public TableName As String
            ' ReSharper disable once InconsistentNaming
            Public Properties As ObjectPropertyCollection
            ' ReSharper disable once InconsistentNaming
            Public KeyFields As ArrayList
        End Class

        ''' <summary>
        ''' Response shape for the entity actions. Properties is keyed by property name and stays
        ''' Nothing when the source entity has no properties.
        ''' </summary>
        <Serializable()>
        Public Class WebApiHelper

            Public Properties As Dictionary(Of String, WebApiPropertyHelper)
            ' ReSharper disable once InconsistentNaming
            Public ObjectName As String
            ' ReSharper disable once InconsistentNaming
            Public ObjectWhere As String
            ' ReSharper disable once InconsistentNaming
            Public JavaScript As String
            ' ReSharper disable once InconsistentNaming
            Public Message As String
        End Class

        ''' <summary>
        ''' Text and Value are declared without a type, so they are Object and carry whatever the
        ''' entity holds through to the serializer.
        ''' </summary>
        Public Class WebApiPropertyHelper
            Public Text
            Public Value
            Public Label As String
        End Class

        ''' <summary>
        ''' Copies the entity's name, where clause, warning message and script, then adds one
        ''' property entry per property. Dictionary.Add throws if two properties share a Name.
        ''' </summary>
        Private Function GetEntityResponse(oEntity As OBRIVIA.Controlers.UI.EntityController.EntityHelper) As WebApiHelper
            Dim WebApiHelper As New WebApiHelper
            WebApiHelper.ObjectName = oEntity.ObjectName
            WebApiHelper.ObjectWhere = oEntity.ObjectWhere
            WebApiHelper.Message = oEntity.WarningMessage
            WebApiHelper.JavaScript = oEntity.JSCode

            If oEntity.Properties IsNot Nothing Then
                WebApiHelper.Properties = New Dictionary(Of String, WebApiPropertyHelper)
                For Each prop In oEntity.Properties.Values
                    WebApiHelper.Properties.Add(prop.Name, New WebApiPropertyHelper With {
                                                .Label = prop.Label,
                                                .Value = prop.Value,
                                                .Text = prop.Text
                        })
                Next
            End If

            Return WebApiHelper
        End Function

#End Region

        ''' <summary>
        ''' Runs before the action with the action name and bound arguments, checking them against
        ''' two lists loaded from string-table entries. A failed check against the first list logs
        ''' High severity with the user and throws, so the action never runs. A failed check against
        ''' the second only logs Medium severity and lets the request continue. Because the block
        ''' check comes first, a blocked request is never warning-logged.
        ''' </summary>
        Friend Class BlackListFilterAttribute
            Inherits ActionFilterAttribute

            Public Overrides Sub OnActionExecuting(ByVal actionContext As HttpActionContext)
                Dim _actionName As String = actionContext.ActionDescriptor.ActionName
                Dim _arguments As IDictionary(Of String, Object) = actionContext.ActionArguments

                Dim _blockList As New BlackList(Global.Resources.StringTable.CachedText66())
                If Not _blockList.Check(_actionName, _arguments) Then
                    Sentinel.logBlackListErrors(_actionName, _arguments, Sentinel.eErrorSeverity.High, GlobalVars.ConfToken.UserSecurity.UserName, GlobalVars.ConfToken.UserSecurity.UserId, _blockList.LastError)
                    Throw New ArgumentException(Global.Resources.StringTable.CachedText67())
                End If

                Dim _warnList As New BlackList(Global.Resources.StringTable.CachedText68())
                If Not _warnList.Check(_actionName, _arguments) Then
                    Sentinel.logBlackListErrors(_actionName, _arguments, Sentinel.eErrorSeverity.Medium, GlobalVars.ConfToken.UserSecurity.UserName, GlobalVars.ConfToken.UserSecurity.UserId, _warnList.LastError)
                End If
            End Sub

        End Class

        ''' <summary>
        ''' The OnAuthorization and HandleUnauthorizedRequest overrides only defer to
        ''' AuthorizeAttribute. The added rule lives in IsAuthorized.
        ''' </summary>
        Public Class TokenAuthorizeAttribute
            Inherits AuthorizeAttribute

            Public Overrides Sub OnAuthorization(ByVal actionContext As HttpActionContext)
                MyBase.OnAuthorization(actionContext)
            End Sub

            Protected Overrides Sub HandleUnauthorizedRequest(ByVal actionContext As HttpActionContext)
                MyBase.HandleUnauthorizedRequest(actionContext)
            End Sub

            ''' <summary>
            ''' Only when an Authorization header is present, its parameter (the part after the
            ''' scheme) must equal some stored AccessToken; the scheme itself is not compared.
            ''' Without a header, the token check is skipped and only the base check decides.
            ''' </summary>
            Protected Overrides Function IsAuthorized(ByVal actionContext As HttpActionContext) As Boolean
                If actionContext.Request.Headers.Authorization IsNot Nothing Then
                    Dim _found As Boolean = False
                    ' Holds the lock on the shared token list for the whole scan, so it doesn't
                    ' race with other code that locks the same object while changing it.
                    SyncLock AspNetUsers_Tokens.Items
                        For Each _token In AspNetUsers_Tokens.Items
                            If _token.AccessToken = actionContext.Request.Headers.Authorization.Parameter Then
                                _found = True
                            End If
                        Next
                    End SyncLock
                    If Not _found Then
                        Return False
                    End If
                End If

                ' Even with a matching token, the base AuthorizeAttribute check must still pass.
                Return MyBase.IsAuthorized(actionContext)
            End Function

        End Class

    End Class

End Namespace
