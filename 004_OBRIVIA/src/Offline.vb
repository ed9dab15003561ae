Imports OBRIVIA.Processing
Imports OBRIVIA.UI
Imports OBRIVIA.Utilities
Imports OBRIVIA.Utilities.General
Imports System.Text.RegularExpressions
Imports System.Web.Script.Serialization
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

''' <summary>
''' Serves the offline side of a mobile app through shared functions that report through a ByRef
''' ProcessManager.ProcessHelper, setting Success and LastException and returning Success instead of
''' letting exceptions escape. Devices upload table pages with sysOfflineSendTable, which stages
''' them through stored procedures. SyncData, called directly or through SyncDataCollection, later
''' folds a staged sync entity's rows into three JSON strings via AppendByTable and runs the app's
''' data definition process with them. It then handles documents and images and marks the entity
''' synchronized. GetAppConfig and GetAPPDataSchema build the configuration and schema the device
''' downloads, translating and resolving values on the way. The other functions send push messages,
''' return resource files as Base64, store recognition images and bulk-insert location points, and
''' the nested classes give the shapes of the JSON exchanged.
''' </summary>
Public Class Offline

    ''' <summary>
    ''' Shared by every caller in the process, this lock serializes only the init stored procedure
    ''' in sysOfflineSendTable, so concurrent page uploads run the init one at a time while the
    ''' table-page procedure runs outside the lock.
    ''' </summary>
    Public Shared LockCreateSync As New Object

    ''' <summary>
    ''' Stores one page of one table's JSON for a sync whose id the caller already holds. It first
    ''' runs the init procedure with sync id, app, user and sync type, then the table procedure with
    ''' the page. Entity is not read. A failure in either call ends in Ret.LastException with a
    ''' False result.
    ''' </summary>
    Public Shared Function sysOfflineSendTable(ByVal Entity As Objects.EntityObject, ByVal AppName As String, ByVal JsonValue As String, ByVal SyncId As String, ByVal TableName As String, ByVal UserName As String, ByVal PageNumber As Integer, ByVal SyncType As Object, ByRef Ret As ProcessManager.ProcessHelper) As Boolean
        ' el syncid, se creo al iniciar el sync...
        Try
            Dim _dm As New Data.DataManager(Config.FULLCON, False, Nothing)
            ' The sync type defaults to the name of the Sync member of eSysSetsOfflineType and is
            ' replaced by SyncType.ToString only for a non-blank value, so Nothing or blank keeps
            ' the default.
            Dim _SyncType As String = eSysSetsOfflineType.Sync.ToString()
            If Not Util.IsBlank(SyncType) Then _SyncType = SyncType.ToString()
            ' si el sync type es Sync || update
            Dim _BC As New Utilities.General.BaseCollection
            _BC.Add(él.eSyncId, SyncId)
            _BC.Add(él.eAppName, AppName)
            _BC.Add(él.eUserName, UserName)
            _BC.Add(él.eSyncType, _SyncType)

            SyncLock LockCreateSync
                _dm.ExecuteStored(él.eSysOfflineReceiveInit, _BC)
                ' The DataManager records failures in LastException instead of throwing, so each
                ' call is followed by a check that rethrows into the outer Catch.
                If Not _dm.LastException Is Nothing Then Throw _dm.LastException
            End SyncLock

            ' A fresh collection is built instead of extending the first one, so the table
            ' procedure receives exactly the seven values added below, with the sync type
            ' repeated.
            _BC = New Utilities.General.BaseCollection
            _BC.Add(él.eSyncId, SyncId)
            _BC.Add(él.eAppName, AppName)
            _BC.Add(él.eUserName, UserName)
            _BC.Add(él.eTable, TableName)
            _BC.Add(él.ePageNumber, PageNumber)
            _BC.Add(él.eJsonValue, JsonValue)
            _BC.Add(él.eSyncType, _SyncType)

            ' This call runs outside the lock, so once their init calls have finished, several
            ' pages can be stored at the same time.
            _dm.ExecuteStored(él.eSysOfflineReceiveTable, _BC)
            If Not _dm.LastException Is Nothing Then Throw _dm.LastException

            Ret.Success = True
        Catch ex As Exception
            Ret.Success = False
            Ret.LastException = ex
        End Try

        Return Ret.Success

    End Function

    ''' <summary>
    ''' Loads the app configuration for the user in Ret.ConfToken (Entity is not read) from one
    ''' stored procedure that returns several result sets. It then rewrites values in place: titles
    ''' and markers go through the Translator, file-backed scripts and texts are read from disk, the
    ''' fallback logo is embedded as Base64, user variables are expanded, and the allowed-apps
    ''' filter is replaced by the rows it selects. The loops index Ret.Data by fixed table names and
    ''' expect each of those tables to be returned.
    ''' </summary>
    Public Shared Function GetAppConfig(ByVal Entity As Objects.EntityObject, ByVal AppName As String, ByVal SyncType As Object, ByRef Ret As ProcessManager.ProcessHelper) As Boolean
        Dim _usrId As String
        Dim _userName As String
        Dim _FALLBACKLogo As String
        Dim _dsFALLBACKLogo As String
        Dim _dm As Data.DataManager
        Dim _ds As DataSet

        Try
            ' by default poner estos valores
            _usrId = él.Vacío
            _userName = él.Vacío
            _FALLBACKLogo = él.Vacío
            Dim _SyncType As String = eSysSetsOfflineType.Sync.ToString()
            If Not Util.IsBlank(SyncType) Then _SyncType = SyncType.ToString()

            ' Entity user es el usuario a quien se le sincronizan los datos...
            _usrId = Ret.ConfToken.UserSecurity.UserId
            ' The user comes from the token's security context, not from Entity, so the
            ' configuration is that of the caller.
            _userName = Ret.ConfToken.UserSecurity.UserName

            _dm = New Data.DataManager(Config.FULLCON, False)
            _ds = New DataSet
            Dim _SPName As String
            Dim _BC As BaseCollection
            Dim _DT As DataTable
            Dim _Translator As Localization.Translator


            _SPName = él.eSysApConfig
            _BC = New BaseCollection
            _BC.Add(él.eAppName, AppName)
            _BC.Add(él.eUserId, _usrId)
            _BC.Add(él.eUserName, _userName)
            _BC.Add(él.eSyncType, _SyncType)

            ' The command timeout is passed as the fourth argument, and every table the procedure
            ' returns is added to _ds.
            _dm.ExecuteStoredResult(_SPName, _BC, _ds, él.eCommandTimeout)

            ' Usar el traductor para traducir todos los TITLE
            For Each _DT In _ds.Tables
                ' Each result set becomes a list of row collections keyed by its table name. The
                ' loops that follow assign into these same row collections, so their changes reach
                ' the caller through Ret.Data.
                Ret.Data.Add(_DT.TableName, Utilities.SQL.SQLUtilities.DataTableToList(_DT, Ret.ConfToken))
            Next

            ' One Translator is created here and reused by every translation below.
            _Translator = New Localization.Translator()

            ' For each form-order row, the title and form name are translated in the child-tabs
            ' area.
            For Each _BC In Ret.Data(él.eTableFormOrder)
                _BC(él.eTitle) = _Translator.Translate(_BC(él.eTitle).ToString, Localization.eTranslation_Areas.ChildTabs)
                _BC(él.eForm) = _Translator.Translate(_BC(él.eForm).ToString, Localization.eTranslation_Areas.ChildTabs)
            Next


            ' The fallback logo is touched only when mobile config has at least one row. Its
            ' stored value is a path that is mapped to a physical file and replaced by that file's
            ' Base64 only if the file exists. Otherwise the mapped path stays in the row.
            If Ret.Data(él.eTableMobileConfig).count <> 0 Then
                _FALLBACKLogo = Ret.Data(él.eTableMobileConfig)(0)(él.eFallBackLogo)
                _FALLBACKLogo = Ret.ConfToken.MapPath(_FALLBACKLogo)
                If IO.File.Exists(_FALLBACKLogo) Then
                    Using fs As IO.FileStream = New IO.FileStream(_FALLBACKLogo, IO.FileMode.Open)
                        ' Reads the whole file into memory in one call before encoding it.
                        _dsFALLBACKLogo = Convert.ToBase64String(New IO.BinaryReader(fs).ReadBytes(fs.Length))
                        fs.Close()
                    End Using
                    Ret.Data(él.eTableMobileConfig)(0)(él.eFallBackLogo) = _dsFALLBACKLogo
                End If
            End If


            ' In each properties row, the S column is translated in the Properties area, and the
            ' I, field and field-value columns go through TranslateMarker only.
            For Each _BC In Ret.Data(él.eTableProperties)
                _BC(él.S) = _Translator.Translate(_BC(él.S).ToString, Localization.eTranslation_Areas.Properties)
                _BC(él.I) = _Translator.TranslateMarker(_BC(él.I).ToString)
                _BC(él.eField) = _Translator.TranslateMarker(_BC(él.eField).ToString)
                _BC(él.eFieldValue) = _Translator.TranslateMarker(_BC(él.eFieldValue).ToString)

                ' Uses And rather than AndAlso, so both IsBlank calls run. When both the entity
                ' and the entity name are set, a collection of the named object's parent parses
                ' the entity string and the parsed result replaces it.
                If Not Util.IsBlank(_BC(él.eEntity)) And Not Util.IsBlank(_BC(él.eEntityName)) Then
                    Dim _Col = New Objects.EntityCollection(Ret.ConfToken.ObjectsConfiguration(_BC(él.eEntityName)).ParentName, Ret.ConfToken)
                    _BC(él.eEntity) = _Col.ParseString(_BC(él.eEntity), False)
                End If
            Next

            For Each _BC In Ret.Data(él.eTableCustomFieldValues)

                ' A row flagged as a callback loads its script from the mapped file named in its
                ' JS file-name column, with markers translated. Other rows translate their inline
                ' script. ContainsKey lets rows without the flag column skip reading it, and
                ' AndAlso keeps the flag from being read in that case.
                If CBool(_BC.ContainsKey(él.eIsfxCallBack) AndAlso _BC(él.eIsfxCallBack)) Then

                    _BC(él.eJSFunction) = _Translator.TranslateMarker(My.Computer.FileSystem.ReadAllText(Ret.ConfToken.MapPath(_BC(él.eJSFileName))))

                Else
                    _BC(él.eJSFunction) = _Translator.TranslateMarker(_BC(él.eJSFunction).ToString)
                End If

            Next
            For Each _BC In Ret.Data(él.eTableCustomFieldText)

                ' Same pattern for text, but file content is taken raw, without the marker
                ' translation the inline text receives.
                If _BC.ContainsKey(él.eIsFileText) AndAlso _BC(él.eIsFileText) Then
                    _BC(él.eTextContent) = My.Computer.FileSystem.ReadAllText(Ret.ConfToken.MapPath(_BC(él.eFileName)))
                Else
                    _BC(él.eTextContent) = _Translator.TranslateMarker(_BC(él.eTextContent).ToString)
                End If

            Next

            ' Obtener toda la data de Images Config
            Ret.Data(él.eTableMobileImageConfig) = New Objects.EntityCollection(él.GFLX_Mob_ImagesConfig, él.GFLX_Mob_ImagesConfig & AppName & él.Sync, Ret.ConfToken).GetDataView(él.CondAll)

            ' replazar el titulo de Custom fields
            For Each _BC In Ret.Data(él.eTableCustomFieldValues)
                _BC(él.I) = _Translator.TranslateMarker(_BC(él.I).ToString)
                _BC(él.eField) = _Translator.TranslateMarker(_BC(él.eField).ToString)

            Next

            ' Push, form and global-call rows have non-blank strings expanded by ParseDefaultVars
            ' with the current user's variables, and blank values are left as they are.
            For Each _BC In Ret.Data(él.eTableSendPush)
                If Not Util.IsBlank(_BC(él.eToString)) Then
                    _BC(él.eToString) = Ret.ConfToken.UserSecurity.ParseDefaultVars(_BC(él.eToString))
                End If
            Next

            For Each _BC In Ret.Data(él.eTableForms)
                If Not Util.IsBlank(_BC(él.eResourceName)) Then
                    _BC(él.eResourceName) = Ret.ConfToken.UserSecurity.ParseDefaultVars(_BC(él.eResourceName))
                End If

            Next

            For Each _BC In Ret.Data(él.eTableGlobalCall)
                If Not Util.IsBlank(_BC(él.eResourceName)) Then
                    _BC(él.eResourceName) = Ret.ConfToken.UserSecurity.ParseDefaultVars(_BC(él.eResourceName))
                End If

            Next

            ' Only the first allowed-apps row is used. Its value is a filter condition, and when
            ' it is non-blank it is replaced by the data view of mobile roles for this user
            ' selected with that condition.
            If Not Util.IsBlank(Ret.Data(él.eTableAllowedApps)(0)(él.eValue)) Then
                Dim _Col As Objects.EntityCollection = New Objects.EntityCollection(él.GFLX_Mobile_Roles, él.GFLX_Mobile_Roles & _usrId & él.Sync, Ret.ConfToken)
                Dim _Where = Ret.Data(él.eTableAllowedApps)(0)(él.eValue)

                Ret.Data(él.eTableAllowedApps)(0)(él.eValue) = _Col.GetDataView(_Where)
            End If


            Ret.Success = True
        Catch ex As Exception
            Ret.LastException = ex
            Ret.Success = False
        End Try

        Return Ret.Success
    End Function

    ''' <summary>
    ''' Runs SyncData on each entity in order and stops at the first failure. It rethrows with the
    ''' failing row's sync id formatted into the message, followed by the inner failure's message.
    ''' Rows processed earlier keep their updates. An empty collection succeeds with no work.
    ''' </summary>
    Public Shared Function SyncDataCollection(ByVal Entity As Objects.EntityCollection, ByRef Ret As ProcessManager.ProcessHelper, Optional OnlyDocs As Boolean = False) As Boolean
        Try
            If Entity.Count > 0 Then
                For Each _dataRow As Objects.EntityObject In Entity
                    If Not SyncData(_dataRow, Ret, OnlyDocs) Then Throw New ArgumentException(String.Format(él.eEntityProcessHasFail, _dataRow(él.eSyncId)) & Ret.LastException.Message)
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
    ''' Pushes one staged sync to the app's data process. It reads up to 5000 staged rows, splits
    ''' them with three filters into JSON strings and runs the process of the app's data definition
    ''' with them. A process failure is stamped on Entity and in Ret rather than thrown. Document
    ''' and image handling follows, with its failures downgraded to a warning. Entity is then marked
    ''' synchronized and saved even when the process failed.
    ''' </summary>
    Public Shared Function SyncData(ByVal Entity As Objects.EntityObject, ByRef Ret As ProcessManager.ProcessHelper, Optional OnlyDocs As Boolean = False) As Boolean
        Try
            Ret.Success = True
            Dim _DataTable As DataTable
            Dim _DataView As DataView
            Dim _sbNew As New System.Text.StringBuilder
            Dim _sbUpdate As New System.Text.StringBuilder
            Dim _sbDelete As New System.Text.StringBuilder

            Dim _params As KeyValuePairs()
            ' The data definition is looked up by app name. A blank full name stops the sync with
            ' an error before anything is sent.
            Dim _entDD As Objects.EntityObject = New Objects.EntityObject(él.Data_DataDefinition, String.Format(él.eObjectWhereNameGreen, Entity(él.eAppName)), Ret.ConfToken)
            If Util.IsBlank(_entDD(él.eFullName)) Then
                Throw New ArgumentException(él.eERRORCanTFindransactionSource & Entity(él.eAppName))
            End If
            Dim _Pm As New ProcessManager(_entDD(él.eFullName), Ret.ConfToken)
            Dim _pmret As ProcessManager.ProcessHelper

            ' Only the first page of at most 5000 related rows is read, so rows beyond that are
            ' not part of this run.
            _DataTable = Entity.RelatedObjects(él.eTableName).GetPageData(0, 5000, False, él.CondFull_MOBInjection, False, False)
            _DataView = New DataView(_DataTable)

            ' With OnlyDocs set, the new-rows buffer stays empty and is sent as DBNull, so only
            ' the update and delete buffers reach the process.
            If Not OnlyDocs Then AppendByTable(_sbNew, _DataView, él.CondNINJ)
            AppendByTable(_sbUpdate, _DataView, él.CondNMOD)
            AppendByTable(_sbDelete, _DataView, él.CondNDEL)

            ' An empty buffer becomes DBNull.Value, so the process gets a null parameter instead
            ' of empty text. The order matters: later code reads the update buffer as _params(1)
            ' and the delete buffer as _params(2).
            _params = {New KeyValuePairs(él.eJsonValue, IIf(_sbNew.ToString = él.Vacío, DBNull.Value, _sbNew.ToString)),
                                 New KeyValuePairs(él.eValueU, IIf(_sbUpdate.ToString = él.Vacío, DBNull.Value, _sbUpdate.ToString)),
                                 New KeyValuePairs(él.eValueD, IIf(_sbDelete.ToString = él.Vacío, DBNull.Value, _sbDelete.ToString))}


            _pmret = _Pm.run(Entity, _params, True)

            ' A failed process does not throw here. The error goes onto the entity and into Ret,
            ' and the method goes on so that the entity is still saved.
            If _pmret.Success Then
                Entity(él.eIsSyncError) = False
                Entity(él.eLastSendError) = DBNull.Value
            Else
                Entity(él.eIsSyncError) = True
                Entity(él.eLastSendError) = _pmret.LastException.Message
                Ret.Success = False
                Ret.LastException = _pmret.LastException
            End If

            Try

                ' Each step below is switched on by a table from this DataManager having at least
                ' one row.
                Dim _DataManager As Data.DataManager = New Data.DataManager(Config.FULLCON, False, Nothing)
                ' Procesar los adjuntos ...
                ' procesar el estado de los adjuntos y de las fotos 
                If _DataManager.DataTable(él.eIsOBJDocsEnable).Rows.Count > 0 Then
                    ' Staged documents are written to disk from their Base64, then the staging
                    ' table is cleared with one SQL statement. If a write throws, the clearing
                    ' statement is skipped and the staged rows remain.
                    Dim _DocCol = New Objects.EntityCollection(él.ADMIN_Docs, Ret.ConfToken)
                    Dim _DT = _DocCol.GetDataView(él.CondSinTabla, 0, 5000, él.Vacío, él.Vacío)

                    ' Inseert docs
                    For Each _row As DataRow In _DT.Rows
                        saveFileFromBase64String(_row(él.eDocB64).ToString, _row(él.eFileRelPath).ToString, _row(él.eFileName).ToString)
                    Next
                    _DocCol.DataManager.ExecuteSql(él.SQLDleteDocTable)

                End If
                ' Procesar resultado de is update.....

                If Ret.Success AndAlso _DataManager.DataTable(él.eIsOBJDocsUpdateEnable).Rows.Count > 0 AndAlso Not Util.IsBlank(_params(2).Value) Then

                    ' Runs only when the data process succeeded. The JSON of the third parameter,
                    ' built from the delete-filter rows, is parsed as an object. Its child named
                    ' like the document entity type holds the list of documents, and the loop
                    ' stops after that child.
                    Dim _json As JObject = JsonConvert.DeserializeObject(Of Object)(_params(2).Value)
                    For Each _Doc As Object In _json.Children
                        If _Doc.Name = él.eEntityTypeOBRIVIADoc Then
                            ' copiar los documentos de la entidad.....y asignarlos 
                            Dim _serializer As New JavaScriptSerializer() With {
     .MaxJsonLength = Int32.MaxValue}
                            ' The serializer's maximum length is raised because document entries
                            ' carry whole files as Base64.
                            Dim _items As List(Of MobileDocument) = _serializer.Deserialize(Of List(Of MobileDocument))(_Doc.Value.ToString)
                            For Each _itemdoc As MobileDocument In _items
                                Dim _objectName = _itemdoc.ObjectName
                                ' The object name is looked up through a query, and a non-blank
                                ' result replaces the name passed to the document manager.
                                Dim _objectId = _DataManager.GetValue(String.Format(él.eQueryByEntGUID, _itemdoc.ObjectName.ToString))
                                If Not Util.IsBlank(_objectId) Then
                                    _objectName = _objectId
                                End If

                                ' Flags arrive as strings, and "true" or "1" counts as set. An
                                ' entry flagged both inserted and deleted is inserted first and
                                ' then removed.
                                If _itemdoc._isInserted = "true" OrElse _itemdoc._isInserted.ToLower = "1" Then
                                    ' Text matching the data-URL pattern is stripped, so the
                                    ' manager receives bare Base64.
                                    _itemdoc.B64 = Regex.Replace(_itemdoc.B64, él.eURLBase64Regex, String.Empty)
                                    DocumentManager.SetDocumentELVAVEL(_objectName, _itemdoc.ObjectId, _itemdoc.Name, él.GFLX_Doc_Inserts, _itemdoc.B64, Nothing, Nothing, Nothing, él.eDocSource, _itemdoc.CategoryId, False, False, Ret.ConfToken, él.Vacío)
                                End If
                                If _itemdoc._isDeleted = "true" OrElse _itemdoc._isDeleted.ToLower = "1" Then
                                    DocumentManager.RemoveDocument(_itemdoc.DocGuid, _objectName, _itemdoc.ObjectId)
                                End If

                                _itemdoc = Nothing
                            Next
                            Exit For
                        End If
                    Next

                End If


                ' Recognition images follow the same staged pattern as documents, with their own
                ' collection, condition and clearing statement.
                If _DataManager.DataTable(él.eIsOBJImageEnable).Rows.Count > 0 Then
                    Dim _RecImgCol = New Objects.EntityCollection(él.ADMIN_Recognition_Images_Upl, Ret.ConfToken)
                    Dim _DT = _RecImgCol.GetDataView(él.CondSinTablaIm, 0, 5000, él.Vacío, él.Vacío)

                    ' Inseert docs
                    For Each _row As DataRow In _DT.Rows
                        saveFileFromBase64String(_row(él.eDocB64).ToString, _row(él.eFileRelPath).ToString, _row(él.eFileName).ToString)
                    Next
                    _RecImgCol.DataManager.ExecuteSql(él.SQLDleteDocTableIm)

                End If


                'image
                If Ret.Success AndAlso _DataManager.DataTable(él.eIsOBJImageUpdateEnable).Rows.Count > 0 AndAlso Not Util.IsBlank(_params(1).Value) Then

                    ' The image branch reads the second parameter (the update buffer) and the
                    ' image entity type. Apart from that it mirrors the document branch, with the
                    ' lookup formatted by the entity-GUID query.
                    Dim _json As JObject = JsonConvert.DeserializeObject(Of Object)(_params(1).Value)
                    For Each _Doc As Object In _json.Children
                        If _Doc.Name = él.eEntityTypeOBRIVIAImage Then
                            ' copiar los documentos de la entidad.....y asignarlos 
                            Dim _serializer As New JavaScriptSerializer() With {
     .MaxJsonLength = Int32.MaxValue}
                            Dim _items As List(Of MobileImage) = _serializer.Deserialize(Of List(Of MobileImage))(_Doc.Value.ToString)

                            For Each _itemdoc As MobileImage In _items
                                Dim _objectName = _itemdoc.ObjectName
                                Dim _objectId = _DataManager.GetValue(String.Format(él.eEntGuid, _itemdoc.ObjectName.ToString))
                                If Not Util.IsBlank(_objectId) Then
                                    _objectName = _objectId
                                End If

                                If _itemdoc._isInserted = "true" OrElse _itemdoc._isInserted.ToLower = "1" Then
                                    _itemdoc.B64 = Regex.Replace(_itemdoc.B64, él.eURLBase64Regex, String.Empty)
                                    ImageManager.SetImageELVAVEL(_objectName, _itemdoc.ObjectId, _itemdoc.Name, _itemdoc.B64, False, Ret.ConfToken, _itemdoc.ImageClassId, _itemdoc.CreationDate, _itemdoc.Descrip)
                                End If
                                If _itemdoc._isDeleted = "true" OrElse _itemdoc._isDeleted.ToLower = "1" Then
                                    ImageManager.RemoveImage(_itemdoc.ImageId, _objectName)
                                End If

                                _itemdoc = Nothing
                            Next
                            Exit For
                        End If
                    Next
                End If

            Catch ex As Exception
                ' Any document or image failure becomes a warning and is written as the entity's
                ' last error, replacing a process error stored above. Ret.Success is left as it
                ' was.
                Ret.WarningMessage = él.ExceptionSyncDocError & ex.Message
                Entity(él.eLastSendError) = Ret.WarningMessage
            End Try

            ' Reached whatever the process result, so a failed sync is still marked synchronized,
            ' with its error flag set. The sync date is read from the database through the
            ' entity's DataManager.
            Entity(él.eIsSynchronized) = True
            Entity(él.eSyncDate) = Entity.DataManager.GetValue(él.Data_GetFechaSyncWeb)
            ' A failed save sets Success to False and replaces any earlier LastException.
            If Not Entity.Update(True, Nothing, Nothing) Then
                Ret.LastException = Entity.LastException
                Ret.Success = False
            End If

            Return Ret.Success
        Catch ex As Exception
            Ret.Success = False
            Ret.LastException = ex
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Builds the schema a device needs for one app. A process lists the app's objects and data
    ''' views. For each object, table columns come from the configured properties, with key fields
    ''' flagged primary. Each view listed for the object and present in its configuration gets its
    ''' columns from the database view schema and its primary keys from the view settings.
    ''' </summary>
    Public Shared Function GetAPPDataSchema(ByVal Entity As Objects.EntityObject, ByRef Ret As ProcessManager.ProcessHelper) As Boolean
        Try

            Dim _Pmapp As ProcessManager
            _Pmapp = New ProcessManager(él.Data_GetAppFullSchema, Ret.ConfToken)
            Dim _params As KeyValuePairs() = {New KeyValuePairs(él.eAppName, Entity(él.eAppName))}
            ' The Data of the returned helper holds the objects and data-views tables read below.
            Dim _retapp As ProcessManager.ProcessHelper = _Pmapp.run(Entity, _params, True)
            Dim _new_retapp As List(Of MobileObjectSchema) = New List(Of MobileObjectSchema)
            Dim _retapptable As Object
            Dim _ObjectSchema As MobileObjectSchema
            Dim _PropertySchema As MobilePropertySchema
            Dim _TablePropertySchema As MobileTableSchema
            Dim _EntityCol As Objects.EntityCollection
            Dim _fieldData As List(Of SQL.SQLUtilities.FieldData)

            ' Properties data
            For Each _retapptable In _retapp.Data(él.eTableObjects)
                _ObjectSchema = New MobileObjectSchema With {
                  .ObjectName = _retapptable(él.eObjectType),
                  .Table = New MobileTableSchema With {
                         .TableName = _retapptable(él.eTable)
                  }
                 }

                ' Obtener las propiedades ...
                _ObjectSchema.Table.Properties = New List(Of MobilePropertySchema)
                ' Every object name must exist in ObjectsConfiguration, and each property with
                ' definition and keys becomes one column.
                For Each _prop As Objects.Settings.ObjectProperty In Ret.ConfToken.ObjectsConfiguration(_ObjectSchema.ObjectName).PropertiesWithDefinitionAndKeys.Values
                    _PropertySchema = New MobilePropertySchema With {
                        .PropertyName = _prop.Name,
                        .IsPrimary = Ret.ConfToken.ObjectsConfiguration(_ObjectSchema.ObjectName).KeyFields.Contains(_prop.Name),
                        .DataType = _prop.DataType.ToString()
                     }
                    _ObjectSchema.Table.Properties.Add(_PropertySchema)
                Next

                ' Views data
                _ObjectSchema.Views = New List(Of MobileTableSchema)
                ' All view rows are scanned for each object. A view is kept only when its object
                ' type matches and the object's configuration lists it.
                For Each _objvew As Object In _retapp.Data(él.eTableDataViews)
                    If _ObjectSchema.ObjectName = _objvew(él.eObjectType) Then
                        If Ret.ConfToken.ObjectsConfiguration(_ObjectSchema.ObjectName).DataViews.Contains(_objvew(él.eTable)) Then
                            _TablePropertySchema = New MobileTableSchema With {
                                .TableName = _objvew(él.eTable)
                            }
                            _TablePropertySchema.Properties = New List(Of MobilePropertySchema)
                            ' A listed view with no settings stops the whole schema with an error
                            ' naming the view.
                            If Ret.ConfToken.ObjectsConfiguration(_ObjectSchema.ObjectName).DataViews(_objvew(él.eTable)) Is Nothing Then Throw New Exception(él.NoDataViewSetting & _objvew(él.eTable))
                            Dim _PKey() = Ret.ConfToken.ObjectsConfiguration(_ObjectSchema.ObjectName).DataViews(_objvew(él.eTable)).PrimaryKeys
                            _EntityCol = New Objects.EntityCollection(Ret.ConfToken.ObjectsConfiguration(_ObjectSchema.ObjectName).ParentName, Ret.ConfToken)
                            ' Any failure reading the view schema, including a Nothing result, is
                            ' rethrown with the view name and the original as inner exception, so
                            ' one broken view fails the call.
                            Try
                                _fieldData = _EntityCol.GetDataViewSchema(_objvew(él.eTable))
                                If _fieldData Is Nothing Then Throw New Exception(él.ExcepSameValue & _objvew(él.eTable))
                                For Each _field As SQL.SQLUtilities.FieldData In _fieldData
                                    _PropertySchema = New MobilePropertySchema With {
                                        .PropertyName = _field.FieldName,
                                        .IsPrimary = _PKey.Contains(_field.FieldName),
                                        .DataType = _field.FieldType
                                     }
                                    _TablePropertySchema.Properties.Add(_PropertySchema)
                                Next

                                _ObjectSchema.Views.Add(_TablePropertySchema)
                            Catch ex As Exception
                                Throw New Exception(él.ExcepSameValue & _objvew(él.eTable), ex)
                            End Try
                        End If
                    End If
                Next

                _new_retapp.Add(_ObjectSchema)

            Next

            ' Ret.Data is replaced, so anything the caller placed in it is dropped and only the
            ' object schema list is returned.
            Ret.Data = New Utilities.General.BaseCollection
            Ret.Data.Add(él.eDataObjectSchema, _new_retapp)

            Ret.Success = True
            Return Ret.Success
        Catch ex As Exception
            Ret.LastException = ex
            Ret.Success = False
            Return Ret.Success
        End Try
    End Function


    ''' <summary>
    ''' Sends every pending push returned by the pending-push procedure, one service call per row.
    ''' Each outcome is recorded through the update procedure with the row's identifying values and
    ''' either an error text or DBNull. A failing send is caught per row, so one bad device does not
    ''' stop the rest.
    ''' </summary>
    Public Shared Function SendAllPushMessages(ByRef Ret As ProcessManager.ProcessHelper) As Boolean
        Try
            Dim _AppId As String
            Dim _dm As Data.DataManager

            Dim _dt As DataTable

            ' The app id is read from the app setting whose key is the send-push table name, and a
            ' blank value stops the call before any database work.
            _AppId = Config.AppSettings(él.eTableSendPush).Value
            If Util.IsBlank(_AppId) Then Throw New Exceptions.LocalizedException(él.R_NO_APPGUID, Exceptions.LocalizedException.SeverityTypes.Private, Nothing)

            ' Uses the token's configuration connection and database type, while the other
            ' functions here use FULLCON.
            _dm = New Data.DataManager(Ret.ConfToken.ConfConnString, Ret.ConfToken.ConfDBType)
            _dt = New DataTable

            _dm.ExecuteStoredResult("AD_sel_PushPending", New BaseCollection, _dt)
            If _dt.Rows.Count > 0 Then
                For Each _row As DataRow In _dt.Rows
                    Dim _bc As New BaseCollection
                    _bc.Add(él.eEntityGUID, _row(él.eEntityGUID))
                    _bc.Add(él.eSysId, _row(él.eSysId))
                    _bc.Add(él.eOBJType, _row(él.eOBJType))
                    _bc.Add(él.eValue, _row(él.eValue))
                    _bc.Add(él.eActionJsFunction, _row(él.eActionJsFunction))
                    Try
                        Dim _pushClient As New PushService.AhoraPushServiceFCMClient
                        Dim _arrToken As String() = New String() {_row(él.eDeviceToken)}
                        ' Compared with SendPushMessage, the device id goes in the slot that gets
                        ' the text there and the push data in the slot that gets jscode. Each call
                        ' targets a single token.
                        Dim _retval As PushService.returnClass = _pushClient.SendMessageFCM(_arrToken, _row(él.eDevicePlatform), _row(él.eEntityGUID), _row(él.eTitle), _row(él.eDeviceID),
                                                                       _row(él.ePushData), _row(él.eCausesSync), _AppId, 60, False)

                        ' A non-blank error from the service is stored, and otherwise DBNull
                        ' clears the send error.
                        If Not Util.IsBlank(_retval.ErrorMsg) Then
                            _bc.Add(él.eSendError, _retval.ErrorMsg)
                        Else
                            _bc.Add(él.eSendError, DBNull.Value)
                        End If

                        _dm.ExecuteStored("AD_upd_PushPending", _bc)
                    Catch ex2 As Exception
                        ' If the send throws, its message is recorded as the send error for that
                        ' row.
                        _bc.Add(él.eSendError, ex2.Message)
                        _dm.ExecuteStored("AD_upd_PushPending", _bc)
                    End Try

                Next
            End If
            Ret.Success = True

        Catch ex As Exception
            Ret.LastException = ex
            Ret.Success = False
        End Try

        Return Ret.Success
    End Function

    ''' <summary>
    ''' Sends one push to one token with the caller's values, converting jscode to text. The
    ''' service's return value is not read, so only a thrown exception makes the call fail.
    ''' </summary>
    Public Shared Function SendPushMessage(ByVal token As String, ByVal platform As String, ByVal id As String, ByVal title As String, ByVal text As String, ByVal jscode As Object, ByVal causesSync As Boolean, ByRef Ret As ProcessManager.ProcessHelper) As Boolean
        Try
            Dim _AppId As String = Config.AppSettings(él.eTableSendPush).Value
            If Util.IsBlank(_AppId) Then Throw New Exceptions.LocalizedException(él.PushServiceNotConfigure, Exceptions.LocalizedException.SeverityTypes.Private, Nothing)

            ' Send De Push Notificaiones aqui....
            Dim _pushClient As New PushService.AhoraPushServiceFCMClient
            Dim _arrToken As String() = New String() {token}
            _pushClient.SendMessageFCM(_arrToken, platform, id, title, text, jscode.ToString(), causesSync, _AppId, 60, False)


            Ret.Success = True
        Catch ex As Exception
            Ret.Success = False
            Ret.LastException = ex
        End Try

        Return Ret.Success
    End Function

    ''' <summary>
    ''' Returns a resource file as Base64 with its MIME type. The path depends on the root path type
    ''' of the Value property of the application-resources object. "0" maps the name under the
    ''' document path. "1" prefixes the configured root with user variables expanded. The absolute
    ''' type keeps the name as given, and any other type maps it from the application root. The read
    ''' runs under impersonation, which Finally undoes.
    ''' </summary>
    Public Shared Function GetAPPFileResource(ByVal Entity As Objects.EntityObject, ByRef Ret As ProcessManager.ProcessHelper) As Boolean
        Dim _Impersonate As Security.Impersonate = New Security.Impersonate
        Try
            Dim _propSchema = Ret.ConfToken.ObjectsConfiguration(él.ADMIN_ApplicationResources).Properties(él.Value)
            Dim _fn As String = Entity(él.eResourceFileName)
            Dim _B64Doc As String = él.Vacío
            Select Case _propSchema.RootPathType
                Case "0"
                    _fn = Ret.ConfToken.MapDocumentPath(_fn)
                Case "1"
                    Dim _rp As String = _propSchema.RootPath
                    ' Example: a root of C:\Res with no variables and a file name a.pdf gives
                    ' C:\Res\a.pdf once the separator is added.
                    If Not _rp.EndsWith("\") Then _rp += "\"
                    _fn = Ret.ConfToken.UserSecurity.ParseDefaultVars(_rp) & _fn
                Case él.eRootPathTypeAbsolute
                Case Else
                    _fn = Ret.ConfToken.MapPath(_fn)
            End Select

            _Impersonate.startImpersonation()

            Dim _MimeType As String
            ' A missing file is not an error: the Base64 keeps its initial value and the call
            ' still succeeds.
            If My.Computer.FileSystem.FileExists(_fn) Then
                Using fs As IO.FileStream = New IO.FileStream(_fn, IO.FileMode.Open)

                    _B64Doc = Convert.ToBase64String(New IO.BinaryReader(fs).ReadBytes(fs.Length))
                    fs.Close()
                End Using

            End If
            ' The MIME type comes from the file name. If the lookup throws, the PDF type is used
            ' instead.
            Try
                _MimeType = System.Web.MimeMapping.GetMimeMapping(_fn)
                Ret.Data.Add(él.eMimeType, _MimeType)
            Catch ex As Exception
                Ret.Data.Add(él.eMimeType, "application/pdf")
            End Try
            Ret.Data.Add(él.eB64, _B64Doc)
            Ret.Success = True
        Catch ex As Exception
            Ret.LastException = ex
            Ret.Success = False
        Finally
            _Impersonate.undoImpersonation()
        End Try
        Return Ret.Success
    End Function

    ''' <summary>
    ''' Stores a recognition image through ImageRecognitionManager. Entity is not used, and
    ''' exceptions go to Ret.LastException.
    ''' </summary>
    Public Shared Function SetRecognitionImage(ByVal Entity As Objects.EntityObject, ByVal ObjectName As String, ByVal ObjectId As String, ByVal Name As String, ByVal Base64 As String, ByVal ImageClassId As String, ByRef Ret As ProcessManager.ProcessHelper) As Boolean
        Try
            ImageRecognitionManager.SetImage(ObjectName, ObjectId, Name, Base64, False, Ret.ConfToken, ImageClassId)
            Ret.Success = True
        Catch ex As Exception
            Ret.LastException = ex
            Ret.Success = False
        End Try
        Return Ret.Success
    End Function


    ''' <summary>
    ''' Stores a batch of device locations in a single stored-procedure call with a table parameter.
    ''' It does so only when the application's allowed-apps list contains one specific app name or
    ''' the current user name, compared in lower case, is one specific account. Otherwise it returns
    ''' False with an app-not-allowed exception and stores nothing.
    ''' </summary>
    Public Shared Function SendLocationData(ByVal Locations As Object, ByVal UserId As String, ByRef Ret As ProcessManager.ProcessHelper) As Boolean

        Try

            ' The allowed list is read from ASP.NET application state, so this needs a current
            ' HttpContext.
            Dim _AllowedApps As List(Of String) = CType(System.Web.HttpContext.Current.ApplicationInstance.Application("AllowedApps"), List(Of String))
            If (Not _AllowedApps Is Nothing AndAlso _AllowedApps.Count > 0 AndAlso _AllowedApps.Contains("FLEXY GO")) OrElse Ret.ConfToken.UserSecurity.UserName.ToLower = "siteminder" Then

                Dim _DataManager As Data.DataManager = New Data.DataManager(Config.FULLCON, False, Nothing)

                Dim _jsonArray As JArray = Locations

                Dim _lstLocations As List(Of Location) = New List(Of Location)

                For Each _jObj As JToken In _jsonArray
                    Dim _location As Location = New Location()
                    ' Decimal points are turned into commas and the values stay strings, so a
                    ' longitude of -3.7 is kept as "-3,7".
                    _location.Longitude = _jObj.SelectToken("coords.longitude").ToString.Replace(".", ",")
                    _location.Latitude = _jObj.SelectToken("coords.latitude").ToString.Replace(".", ",")
                    _location.Speed = _jObj.SelectToken("coords.speed").ToString.Replace(".", ",")

                    ' Accuracy is converted with CInt and ends as an Integer, unlike the other
                    ' readings.
                    _location.Accuracy = CInt(_jObj.SelectToken("coords.accuracy").ToString)
                    _location.Altitude = _jObj.SelectToken("coords.altitude").ToString.Replace(".", ",")

                    ' The parsed timestamp is converted from UTC to the server's local time zone.
                    _location.Date = TimeZoneInfo.ConvertTimeFromUtc(DateTime.Parse(_jObj.SelectToken("timestamp").ToString()), TimeZoneInfo.Local)

                    _location.ActivityType = _jObj.SelectToken("activity_type").ToString

                    _location.Battery = _jObj.SelectToken("battery_level").ToString.Replace(".", ",")
                    ' The user id comes from the token's security context, and the UserId
                    ' parameter is not read.
                    _location.UserId = Ret.ConfToken.UserSecurity.UserId

                    _lstLocations.Add(_location)
                Next


                ' Insertar !!!! de una vez 
                Dim _BC As BaseCollection = New BaseCollection()
                ' The list is turned into a DataTable so all points go in a single call. A False
                ' result rethrows the DataManager's LastException.
                _BC.Add(él.ePLocations, Utilities.SQL.SQLUtilities.ArrayToDatatable(_lstLocations))

                If Not _DataManager.ExecuteStored(él.GD_ins_MobileLocations, _BC) Then Throw _DataManager.LastException

                Ret.Success = True
            Else
                ' Mandar un mensaje especial para que se termine la aplicacion 
                Ret.LastException = New ArgumentException(él.eAppNotAllowed)
                Ret.Success = False
            End If


        Catch ex As Exception
            Ret.LastException = ex
            Ret.Success = False
        End Try

        Return Ret.Success
    End Function

    ''' <summary>
    ''' One location point as stored. Its readings other than Accuracy are held as the comma-decimal
    ''' strings built in SendLocationData.
    ''' </summary>
    <Serializable>
    Public Class Location
        Public Property [Date] As DateTime
        Public Property Latitude As String
        Public Property Longitude As String
        Public Property Altitude As String
        Public Property Accuracy As Integer
        Public Property Speed As String

        Public Property ActivityType As String
        Public Property Battery As String
        Public Property UserId As String
    End Class
#Region "Entidades Sync"
#Region "Sync Entities GD_App_ObjSchema"
    ''' <summary>
    ''' Schema that GetAPPDataSchema returns for one object: its base table plus the data views
    ''' configured for it.
    ''' </summary>
    <Serializable>
    Public Class MobileObjectSchema
        Public ObjectName As String
        Public Table As MobileTableSchema
        Public Views As List(Of MobileTableSchema)
    End Class
    ''' <summary>
    ''' One table or view with its columns.
    ''' </summary>
    Public Class MobileTableSchema
        Public TableName As String
        Public Properties As List(Of MobilePropertySchema)
    End Class
    ''' <summary>
    ''' One column. DataType is the property's data type name, or for views the field type from the
    ''' view schema.
    ''' </summary>
    Public Class MobilePropertySchema
        Public PropertyName As String
        Public DataType As String
        Public IsPrimary As Boolean
    End Class
#End Region

    ''' <summary>
    ''' One document entry in the sync JSON, filled by JavaScriptSerializer by property name.
    ''' SyncData compares its string flags with "true" or "1".
    ''' </summary>
    <Serializable>
    Public Class MobileDocument
        Public Property DocGuid As String
        Public Property ObjectName As String
        Public Property ObjectId As String
        Public Property ObjectGUID As String
        Public Property Name As String
        Public Property Description As String
        Public Property CategoryId As String
        Public Property CreationDate As String
        Public Property URL As String
        Public Property B64 As String
        'Flags 
        Public Property _isInserted As String
        Public Property _isUpdated As String
        Public Property _isDeleted As String

        Public Property _syncDate As String
        Public Property _readyToSend As Integer
        Public Property _lastSendError As String
        Public Property _insertDate As String
        Public Property _updatedDate As String
        Public Property _deletedDate As String
        Public Property _rowguid As String
    End Class


    ''' <summary>
    ''' Image counterpart of MobileDocument. In addition to the shared fields, SyncData reads
    ''' ImageId, ImageClassId, CreationDate and Descrip.
    ''' </summary>
    Public Class MobileImage
        Public Property ImageId As String
        Public Property ObjectName As String
        Public Property ObjectId As String
        Public Property ObjectGUID As String
        Public Property Name As String
        Public Property Descrip As String
        Public Property ImageClassId As String
        Public Property MainImage As String
        Public Property OrderNumber As String
        Public Property CreationDate As String
        Public Property URL As String
        Public Property B64 As String
        'Flags 
        Public Property _isInserted As String
        Public Property _isUpdated As String
        Public Property _isDeleted As String

        Public Property _syncDate As String
        Public Property _readyToSend As Integer
        Public Property _lastSendError As String
        Public Property _insertDate As String
        Public Property _updatedDate As String
        Public Property _deletedDate As String
        Public Property _rowguid As String
    End Class
#End Region


#Region "Helpers"

    ''' <summary>
    ''' Appends to sb the JSON rows of view that filter selects: one statement for each table, the rows of a table
    ''' added to its statement.
    ''' </summary>
    Private Shared Sub AppendByTable(sb As System.Text.StringBuilder, view As DataView, filter As String)
        Dim _TableName As String = él.Vacío
        ' Setting RowFilter changes the caller's view and replaces the previous filter, so each of
        ' the three calls in SyncData sees only its own rows.
        view.RowFilter = filter
        ' When no row matches, sb stays empty, and SyncData turns that into DBNull.
        If view.Count = 0 Then Return
        For Each _Row As DataRowView In view
            ' Rows are grouped by consecutive table value. Example: rows A,[x], A,[y] and B,[z]
            ' give insert-into A with "[x", the add separator with "y", the next-statement prefix
            ' for B with "[z", then the end text. Rows of one table that are not adjacent start a
            ' second statement for it.
            If _TableName = él.Vacío Then
                sb.Append(él.eInsertInto & _Row(él.eTable) & él.TermIn)
                sb.Append(_Row(él.eJsonValue).ToString.TrimEnd("]"c))
                _TableName = _Row(él.eTable)
            ElseIf _TableName <> _Row(él.eTable) Then
                sb.Append(él.eInsertIntoNext & _Row(él.eTable) & él.TermIn)
                sb.Append(_Row(él.eJsonValue).ToString.TrimEnd("]"c))
                _TableName = _Row(él.eTable)
            Else
                sb.Append(él.eAddQuery + _Row(él.eJsonValue).ToString.TrimStart("["c).TrimEnd("]"c))
            End If
        Next
        sb.Append(él.eEndQuery)
    End Sub


    ''' <summary>
    ''' Decodes the Base64 before impersonating, so bad input fails without touching the file
    ''' system. Under impersonation, which Finally undoes, it creates the directory if needed and
    ''' creates or overwrites the file.
    ''' </summary>
    Private Shared Sub saveFileFromBase64String(ByVal Base64 As String, ByVal Path As String, ByVal FileName As String)
        ' Guardar los Base64 Temporales
        Dim _Impersonate As Security.Impersonate = New Security.Impersonate()

        Try
            Dim fileBytes As Byte() = Convert.FromBase64String(Base64)
            _Impersonate.startImpersonation()

            If Not IO.Directory.Exists(Path) Then IO.Directory.CreateDirectory(Path)
            ' The separator is added after the directory check, so a path without a trailing
            ' backslash still receives the file inside that directory.
            If Not Path.EndsWith("\") Then Path += "\"

            Dim stream As New IO.FileStream(Path + FileName, IO.FileMode.Create)
            stream.Write(fileBytes, 0, fileBytes.Length)
            stream.Close()
            stream.Dispose()

        Catch ex As Exception
            Throw ex
        Finally
            _Impersonate.undoImpersonation()
        End Try

    End Sub

    ''' <summary>
    ''' Devuelve los comentarios de los errores de ejecucion de reglas...
    ''' </summary>
    ''' <param name="Ret">El comentario del error</param>
    ''' <returns>indica si Funciono o no la ejecucion del setDefaultJS...</returns>
    Public Shared Function SetDefaultJSFunction(ByVal aSender As ProcessManager.FormSender, ByRef Ret As ProcessManager.ProcessHelper) As List(Of ProcessManager.FormAction)
        Try
            ' Builds one FormAction for the JS function field. The field is enabled only when a
            ' file name is filled in. A blank script is then set to a default script built from
            ' the app name and the file name.
            Dim _formAction As New ProcessManager.FormAction

            _formAction.PropertyName = él.eJSFunction ' it is the same for all FormAction(s)

            _formAction.changeEnabled = True ' Enable the visual element
            ' The app name, with the given text removed, becomes the identifier placed into the
            ' script parts.
            Dim EntGuid As String = aSender.FormValues(él.eAppName).ToString.Replace(él.eSQLColumnsToStringS, String.Empty)
            If Util.IsBlank(aSender.FormValues(él.eFileName)) Then
                _formAction.newEnabled = False
            Else
                _formAction.newEnabled = True
                ' add the sef default js function 
                If Util.IsBlank(aSender.FormValues(él.eJSFunction)) Then
                    _formAction.changeValue = True

                    ' Joins eight fixed parts with the identifier in each gap, followed by the
                    ' file name from the fourth gap on. A non-blank script is left unchanged
                    ' because changeValue is not set for it.
                    _formAction.newValue = él.eJSDefaultPart1 & EntGuid & él.eJSDefaultPart2 & EntGuid & él.eJSDefaultPart3 & EntGuid & él.eJSDefaultPart4 & EntGuid & "," & aSender.FormValues(él.eFileName) & él.eJSDefaultPart5 & EntGuid & "," & aSender.FormValues(él.eFileName) & él.eJSDefaultPart6 & EntGuid & "," & aSender.FormValues(él.eFileName) & él.eJSDefaultPart7 & EntGuid & "," & aSender.FormValues(él.eFileName) & él.eJSDefaultPart8

                End If

            End If

            Ret.Success = True
            Return New List(Of ProcessManager.FormAction) From {_formAction}
        Catch ex As Exception
            Ret.Success = False
            Ret.LastException = ex
            Return Nothing
        End Try

    End Function


#End Region


End Class
