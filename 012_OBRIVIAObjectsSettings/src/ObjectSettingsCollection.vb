Option Compare Text

Imports System.Runtime.Serialization
Imports OBRIVIA.Exceptions
Imports OBRIVIA.Utilities
Imports OBRIVIA.Utilities.General
Imports OBRIVIA.Data
Imports Newtonsoft.Json


''' <summary>
''' Collection of ObjectSettings keyed by ObjectName. Add and Remove report failure as False
''' instead of throwing, so callers must check the result.
''' </summary>
<Serializable()> _
Public Class ObjectSettingsCollection
    Inherits ClassCollection(Of ObjectSettings)

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Agregra un objeto del tipo ObjectSettings a la collección.
    ''' </summary>
    ''' <param name="aObjectSettings">Objeto de tipo ObjectSettings</param>
    ''' <returns>Retorna True si el objeto se agregó de manera exitosa, de lo contrario, False.</returns>
    Public Overloads Function Add(ByVal aObjectSettings As ObjectSettings) As Boolean
        Try
            ' A Nothing argument fails on ObjectName here and returns False, as does any
            ' exception from the base Add.
            MyBase.Add(aObjectSettings.ObjectName, aObjectSettings)
            Return True
        Catch ex As System.Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Elimina un objeto de tipo ObjectSettings de la colección.
    ''' </summary>
    ''' <param name="aObjectSettings">Objeto de tipo ObjectSettings</param>
    ''' <returns>Retorna True si el objeto se eliminó de forma exitosa, de lo contrario, False.</returns>
    Public Overloads Function Remove(ByVal aObjectSettings As ObjectSettings) As Boolean
        Try
            MyBase.Remove(aObjectSettings.ObjectName)
            Return True
        Catch ex As System.Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Elimina un objeto de la colección a través de su llave.
    ''' </summary>
    ''' <param name="ObjectName">Llave del ObjectSettings que se desea eliminar.</param>
    ''' <returns>Retorna True si el objeto se eliminó de forma exitosa, de lo contrario, False.</returns>
    Public Overloads Function Remove(ByVal ObjectName As String) As Boolean
        Try
            MyBase.Remove(ObjectName)
            Return True
        Catch ex As System.Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Indica si un objeto existe dentro de la colección a través de su llave.
    ''' </summary>
    ''' <param name="ObjectName">Indica si el objeto existe dentro de la colección.</param>
    ''' <returns></returns>
    Public Overloads Function Contains(ByVal ObjectName As String) As Boolean
        Try
            ' Any exception during the lookup is reported as False, the same as a missing key.
            Return Me.Keys.Contains(ObjectName)
        Catch ex As System.Exception
            Return False
        End Try
    End Function

End Class

''' <summary>
''' Clase que contiene la información de todos los objetos del sistema y sus configuraciones.
''' </summary>
<Serializable()>
Public Class SystemObjectSettings
    Inherits MarshalByRefObject
    Implements ISerializable


    Private _ConfConnString As String
    Private _ConfDbType As eDBType
    Private _InactiveObjOn As Boolean


    Protected Overridable Sub GetObjectData(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext)
        info.AddValue(Constants.ConfConnString, _ConfConnString)
        ' The enum is stored as Int32 and read back with GetInt32, so the write and the read
        ' must use the same type.
        info.AddValue(Constants.ConfDbType, CInt(_ConfDbType))
        info.AddValue(Constants.InactiveObjOn, _InactiveObjOn)
        ' An empty collection is not written at all. The deserialization constructor tolerates
        ' the missing entry, so the two must change together.
        If _ObjectSettingsCollection.Count > 0 Then
            info.AddValue(Constants.ObjectSettingsCollection, _ObjectSettingsCollection)
        End If
    End Sub

    ''' <summary>
    ''' The interface member forwards to an overridable method so that subclasses can add their
    ''' own values.
    ''' </summary>
    Private Sub ISerializable_GetObjectData(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
        GetObjectData(info, context)
    End Sub

    Protected Sub New(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext)
        _ConfConnString = info.GetString(Constants.ConfConnString)
        _ConfDbType = CType(info.GetInt32(Constants.ConfDbType), OBRIVIA.Data.eDBType)
        _InactiveObjOn = info.GetBoolean(Constants.InactiveObjOn)
        Try
            ' In VB, field initializers run in every constructor, including this one. When the
            ' entry is absent (an empty collection is never written), GetValue raises and the
            ' exception is swallowed. The field then keeps the empty collection created by its
            ' initializer.
            _ObjectSettingsCollection = CType(info.GetValue(Constants.ObjectSettingsCollection, GetType(ObjectSettingsCollection)), ObjectSettingsCollection)
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Serialización del objeto.
    ''' </summary>
    ''' <returns></returns>
    Public ReadOnly Property ToJSon As String
        Get
            Return JsonConvert.SerializeObject(Me)
        End Get
    End Property

    ''' <summary>
    ''' String de conexión a la base de datos de configuración de objetos.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    Public ReadOnly Property ConfConnString As String
        Get
            Return Me._ConfConnString
        End Get
    End Property

    ''' <summary>
    ''' Motor de base de datos de la base de datos de configuración de objetos.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    Public ReadOnly Property ConfDbType As eDBType
        Get
            Return Me._ConfDbType
        End Get
    End Property

    ''' <summary>
    ''' Atributo utilizado para determinar si las opciones de objetos inactivos se incluyen en la interfaz. NOTA: este parámetro está deshabilidatdo a partir de la versión 5, por lo que en realidad se incluye la opción del menú de toos modos.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    Public ReadOnly Property InactiveObjOn As Boolean
        Get
            Return Me._InactiveObjOn
        End Get
    End Property

    ''' <summary>
    ''' Holds both collection objects and child objects. IsCollection tells them apart.
    ''' </summary>
    Private _ObjectSettingsCollection As New ObjectSettingsCollection

    ''' <summary>
    ''' Crea un nuevo objeto de tipo SystemObjectSettings, en donde se cargan todas las configuraciones adicionales
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Crea un nuevo objeto de tipo SystemObjectSettings, en donde se cargan todas las configuraciones adicionales
    ''' </summary>
    Public Sub New(ByVal ConfConnString As String,
                   ByVal ConfDBType As eDBType,
                   Optional aInactiveObjOn As Boolean = False)
        ' The connection fields are set before LoadObjectSetttings because that method reads
        ' them. Any load failure surfaces as CantInitialize.
        Try
            _ConfConnString = ConfConnString
            _ConfDbType = ConfDBType
            _InactiveObjOn = aInactiveObjOn
            LoadObjectSetttings()
        Catch ex As System.Exception
            Throw New LocalizedException(ex, Constants.CantInitialize, LocalizedException.SeverityTypes.Additional, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Recarga toda la información de ObjectSettings
    ''' </summary>
    Public Sub Reload()
        Try
            ' The collection is cleared before the database is read. If the load fails, the
            ' collection keeps only the rows added before the failure.
            _ObjectSettingsCollection.Clear()
            LoadObjectSetttings()
        Catch ex As System.Exception
            Throw New LocalizedException(ex, Constants.CantReload, LocalizedException.SeverityTypes.Additional, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Recarga el objeto indicado en el parámetro ObjectName
    ''' </summary>
    ''' <param name="ObjectName"></param>
    Public Sub Reload(ByVal ObjectName As String)
        Try
            ' For a collection, the collection and its DefaultChild are reloaded together. For
            ' a child, the child and its ParentName are reloaded together. A name not yet
            ' known is simply loaded and added. If ParentName is blank, the second load gets a
            ' blank name, which is the same unfiltered query that Reload() runs.
            If _ObjectSettingsCollection.Contains(ObjectName) Then
                Dim ObjToReload As String = String.Empty
                Dim RelatedWithObjReload As String = String.Empty

                If _ObjectSettingsCollection.Item(ObjectName).IsCollection Then
                    ObjToReload = _ObjectSettingsCollection.Item(ObjectName).DefaultChild
                    RelatedWithObjReload = ObjectName
                Else
                    ObjToReload = ObjectName
                    RelatedWithObjReload = _ObjectSettingsCollection.Item(ObjectName).ParentName
                End If
                ' Remove returns False instead of throwing when the key is absent, so removing
                ' either name first is harmless even if it is not loaded.
                _ObjectSettingsCollection.Remove(ObjToReload)
                _ObjectSettingsCollection.Remove(RelatedWithObjReload)

                ' The child is loaded before its collection on purpose. Each load ends by
                ' linking every collection to its DefaultChild, and that link fails if the
                ' default child is not loaded yet. Loading in the other order would make the
                ' second step throw CantAssignDefaultChild.
                LoadObjectSetttings(ObjToReload)
                LoadObjectSetttings(RelatedWithObjReload)
            Else
                LoadObjectSetttings(ObjectName)
            End If
        Catch ex As System.Exception
            Throw New LocalizedException(ex, Constants.CantReload, LocalizedException.SeverityTypes.Additional, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Maps the name of an updated configuration table to the part of ObjectName that must be
    ''' reloaded. A blank ObjectName or an unmatched UpdatedObject does nothing. There is no Try
    ''' here, so a Nothing UpdatedObject raises NullReferenceException directly.
    ''' </summary>
    Public Sub Reload(UpdatedObject As String, ObjectName As String)
        If Not Util.IsBlank(ObjectName) Then
            Select Case UpdatedObject.ToLower
                Case Is = Constants.ObjectSettingsName, Is = Constants.MainObj
                    Reload(ObjectName, ObjectSettings.eReloadType.ObjectComplete)
                Case Is = Constants.ConfPropObjName, Is = Constants.ConfProp
                    Reload(ObjectName, ObjectSettings.eReloadType.Properties)
                Case Is = Constants.FilterName
                    Reload(ObjectName, ObjectSettings.eReloadType.Filters)
                Case Is = Constants.ProcessName, Is = Constants.ConfProcTemp, Is = Constants.ConfProcRTemp, Is = Constants.ConfProcCTemp
                    Reload(ObjectName, ObjectSettings.eReloadType.Processes)
                Case Is = Constants.ConfViews, Is = Constants.ConfViewTemp, Is = Constants.ConfViewProps
                    Reload(ObjectName, ObjectSettings.eReloadType.Views)
                Case Is = Constants.ConfReports
                    Reload(ObjectName, ObjectSettings.eReloadType.Reports)
                Case Is = Constants.ConfObjectViews
                    Reload(ObjectName, ObjectSettings.eReloadType.Views)
                Case Is = Constants.ConfPropertyTemp
                    Reload(ObjectName, ObjectSettings.eReloadType.Templates)
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Apart from ObjectComplete and the Else branch, nothing is read from the database here.
    ''' Only the loaded flags or lists of an existing entry are reset, so ObjectName must
    ''' already be in the collection.
    ''' </summary>
    Public Sub Reload(ByVal ObjectName As String, ByVal ReloadType As ObjectSettings.eReloadType)
        Try
            Select Case ReloadType
                Case ObjectSettings.eReloadType.ObjectComplete
                    Me.Reload(ObjectName)
                Case ObjectSettings.eReloadType.Properties
                    _ObjectSettingsCollection(ObjectName)._PropertiesLoaded = False
                Case ObjectSettings.eReloadType.Filters
                    ' The search settings of a collection and of its entity are the same rows,
                    ' kept by each. A collection resets the flag on its DefaultChild, an entity
                    ' on its ParentName, which must therefore be loaded. In both cases the
                    ' object's own flag is then reset too.
                    If _ObjectSettingsCollection(ObjectName)._isCollection Then
                        _ObjectSettingsCollection(_ObjectSettingsCollection(ObjectName)._defaultChild)._searchSettingsLoaded = False
                    Else
                        _ObjectSettingsCollection(_ObjectSettingsCollection(ObjectName)._parentName)._searchSettingsLoaded = False
                    End If
                    _ObjectSettingsCollection(ObjectName)._searchSettingsLoaded = False
                Case ObjectSettings.eReloadType.Reports
                    _ObjectSettingsCollection(ObjectName)._ReportsLoaded = False
                Case ObjectSettings.eReloadType.Processes
                    _ObjectSettingsCollection(ObjectName)._ProcessesLoaded = False
                Case ObjectSettings.eReloadType.Views
                    _ObjectSettingsCollection(ObjectName)._ViewsLoaded = False
                Case ObjectSettings.eReloadType.Templates
                    ' Templates are kept per culture rather than under a flag, so the cultures
                    ' loaded are dropped instead.
                    _ObjectSettingsCollection(ObjectName)._templates.Clear()
                Case ObjectSettings.eReloadType.RelatedObjects
                    ' Related objects and child relationships are reset together.
                    _ObjectSettingsCollection(ObjectName)._RelatedObjectsLoaded = False
                    _ObjectSettingsCollection(ObjectName)._relatedFromLoaded = False
                Case Else
                    ' Any other ReloadType falls back to a full reload.
                    Me.Reload()
            End Select
        Catch ex As System.Exception
            Throw New LocalizedException(ex, Constants.CantReload, LocalizedException.SeverityTypes.Additional, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Realiza un LoadAll para cargar o recargar los ObjectSettings.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LoadObjectSetttings(Optional ByVal ObjectName As String = "")
        Dim db As DataManager = Nothing
        Dim _ObjectSettings As New ObjectSettings
        Dim coll As New BaseCollection()
        Dim dsResult As New DataSet
        Try
            db = New DataManager(_ConfConnString, _ConfDbType, 0)
            Dim row As DataRow

            coll.Add(Constants.InactiveObjOnParam, _InactiveObjOn)

            ' A blank name is sent as DBNull, and the stored procedure then returns every
            ' object. Otherwise only the named object is returned.
            If Util.IsBlank(ObjectName) Then
                coll.Add(Constants.ObjName, DBNull.Value)
            Else
                coll.Add(Constants.ObjName, ObjectName)
            End If


            ' A False result becomes a DataException carrying db.LastException as its inner
            ' exception. The procedure returns two result sets, which take the names of the
            ' list in order: the objects, then their additional tables.
            If db.ExecuteStoredResult(Constants.staConfObjects, coll, dsResult, Constants.ConfTables.ConfigObjects.ToString & "," & Constants.ConfTables.ConfigObjectsTemplatesProperties.ToString) Then
                For Each row In dsResult.Tables(Constants.ConfigObjects).Rows
                    _ObjectSettings = New ObjectSettings
                    With _ObjectSettings
                        ._ObjectName = row.Item(Constants.ObjName).ToString
                        ' CBool and CInt throw on DBNull. Every required Boolean and integer
                        ' column must be non-null for every row.
                        ._ParentName = row.Item(Constants.ConfigObjectsColumns.ParentName.ToString).ToString.Trim
                        ._defaultChild = row.Item(Constants.ConfigObjectsColumns.DefaultChild.ToString).ToString.Trim
                        ._ShowInDefaultMenu = CBool(row.Item(Constants.ShowInDefMenu))
                        ._tableName = row.Item(Constants.TableName).ToString.Trim
                        ._connStringId = row.Item(Constants.ConnStringId).ToString.Trim
                        ._fieldsToLoad = row.Item(Constants.KeyFld).ToString.Trim
                        ._where = row.Item(Constants.WhereCll).ToString.Trim
                        ._IsCollection = CBool(row.Item(Constants.IsColl))
                        ._iconName = row.Item(Constants.IconName).ToString
                        ._iconClass = row.Item(Constants.IconClass).ToString
                        ._imagePath = row.Item(Constants.ImagePath).ToString
                        ._helpId = row.Item(Constants.HelpId).ToString
                        ._navigateNodeId = row.Item(Constants.NavigateNodeId).ToString
                        ._canView = CBool(row.Item(Constants.CanView))
                        ._canInsert = CBool(row.Item(Constants.CanInsert))
                        ._canUpdate = CBool(row.Item(Constants.CanUpdate))
                        ._canDelete = CBool(row.Item(Constants.CanDelete))
                        ._canPrint = CBool(row.Item(Constants.CanPrint))
                        ._canClone = CBool(row.Item(Constants.CanClone))
                        ._webAPICanView = CBool(row.Item(Constants.WebAPICanView))
                        ._webAPICanViewCollection = CBool(row.Item(Constants.WebAPICanViewCollection))
                        ._webAPICanInsert = CBool(row.Item(Constants.WebAPICanInsert))
                        ._webAPICanEdit = CBool(row.Item(Constants.WebAPICanEdit))
                        ._webAPICanDelete = CBool(row.Item(Constants.WebAPICanDelete))
                        ._webAPICanPrint = CBool(row.Item(Constants.WebAPICanPrint))
                        ' Any text converts to eUpdateType. It equals one of the shared values
                        ' (Standard, StoredProcedure...) only when its text matches that value's
                        ' text, ignoring case.
                        ._insertType = CType(row.Item(Constants.InsertType).ToString, ObjectSettings.eUpdateType)
                        ._updateType = CType(row.Item(Constants.UpdateType).ToString, ObjectSettings.eUpdateType)
                        ._deleteType = CType(row.Item(Constants.DeleteType).ToString, ObjectSettings.eUpdateType)
                        ._insertProcessName = row.Item(Constants.InsertProcessName).ToString
                        ._updateProcessName = row.Item(Constants.UpdateProcessName).ToString
                        ._deleteProcessName = row.Item(Constants.DeleteProcessName).ToString
                        ._beforeInsert = row.Item(Constants.BeforeInsert).ToString
                        ._afterInsert = row.Item(Constants.AfterInsert).ToString
                        ._beforeUpdate = row.Item(Constants.BeforeUpdate).ToString
                        ._afterUpdate = row.Item(Constants.AfterUpdate).ToString
                        ._beforeDelete = row.Item(Constants.BeforeDelete).ToString
                        ._afterDelete = row.Item(Constants.AfterDelete).ToString
                        ._loadProcessName = row.Item(Constants.LoadProcessName).ToString
                        ._insertFlowText = row.Item(Constants.InsertFlowText).ToString
                        ._updateFlowText = row.Item(Constants.UpdateFlowText).ToString
                        ._deleteFlowText = row.Item(Constants.DeleteFlowText).ToString
                        ._defaultPageSize = CInt(row.Item(Constants.PrmPS))
                        ._uniqueIdentifier = row.Item(Constants.UniqueIdentifier).ToString
                        ._auditable = CInt(row.Item(Constants.Auditable))
                        ._active = CBool(row.Item(Constants.Active))
                        ._configuration = CBool(row.Item(Constants.Configuration))
                        ._defaultTransactionOn = CBool(row.Item(Constants.DefaultTransactionOn))
                        ._parsedDescription = row.Item(Constants.ParsedDescription).ToString
                        ._overrideObjectName = row.Item(Constants.OverrideObjectName).ToString
                        ._overrideObjectWhere = row.Item(Constants.OverrideObjectWhere).ToString
                        ._offline = CBool(row.Item(Constants.Offline))
                        ._ignoreDBRequired = CBool(row.Item(Constants.IgnoreDBRequired))
                        ._confirmOkText = CBool(row.Item(Constants.ConfirmOkText))

                        ' Columns guarded by Columns.Contains are optional, and their fields
                        ' keep their defaults when the column is absent. Columns read without
                        ' this check are required, and a missing one makes row.Item throw.
                        If dsResult.Tables(Constants.ConfigObjects).Columns.Contains(Constants.SortExpression) Then
                            ._orderBy = row.Item(Constants.SortExpression).ToString
                        End If
                        If dsResult.Tables(Constants.ConfigObjects).Columns.Contains(Constants.ObjDescrip) Then
                            ._Description = row.Item(Constants.ObjDescrip).ToString
                        End If

                    End With
                    _ObjectSettingsCollection.Add(_ObjectSettings)
                Next


                For Each row In dsResult.Tables(Constants.ConfigObjectsTemplatesProperties).Rows
                    Dim newTemplateInfo As New ObjectAditionalTableSettings
                    With newTemplateInfo
                        ._Parent = row.Item(Constants.ObjName).ToString.Trim
                        ._tablename = row.Item(Constants.TableName).ToString.Trim
                        ._description = row.Item(Constants.ObjDescrip).ToString
                        ._connstringId = row.Item(Constants.ConnStringId).ToString.Trim
                        ._KeyMap = row.Item(Constants.KeyMap).ToString.Trim
                        ._InsertType = CType(row.Item(Constants.InsertType).ToString, ObjectSettings.eUpdateType)
                        ._UpdateType = CType(row.Item(Constants.UpdateType).ToString, ObjectSettings.eUpdateType)
                        ._DeleteType = CType(row.Item(Constants.DeleteType).ToString, ObjectSettings.eUpdateType)
                        ._insertprocessname = row.Item(Constants.InsertProcessName).ToString
                        ._updateprocessname = row.Item(Constants.UpdateProcessName).ToString
                        ._deleteprocessname = row.Item(Constants.DeleteProcessName).ToString
                    End With
                    ' Each additional table is attached to its owning object by ObjName, which
                    ' then counts as having additional tables. That object must already be in
                    ' the collection, either from the first table of this result or from an
                    ' earlier load.
                    With _ObjectSettingsCollection.Item(row.Item(Constants.ObjName).ToString)
                        ._additionalTables.Add(newTemplateInfo)
                        ._additionalOn = True
                    End With
                Next
            Else
                Throw New System.Data.DataException(Constants.CantExecuteConfObjects, db.LastException)
            End If

            Dim TempObjSettings As ObjectSettings = Nothing

            ' This pass runs over every collection in memory, not only the rows just read. A
            ' load of a single object can therefore fail because some other collection's
            ' DefaultChild is missing. A default child without a ParentName takes the
            ' collection's name as its parent.
            Try
                For Each TempObjSettings In Me.Collections.Values
                    With Me.Objects(TempObjSettings.DefaultChild)
                        If Util.IsBlank(._parentName) Then ._parentName = TempObjSettings.ObjectName
                    End With
                Next
            Catch ex As System.Exception
                Throw New LocalizedException(ex, Constants.CantAssignDefaultChild, New String() {TempObjSettings.DefaultChild})
            End Try

            ' This counts all non-collection objects in memory, not just those read now. A
            ' result with no child objects at all is treated as a failed load.
            If Me.Objects.Count <= 0 Then
                Throw New LocalizedException(Constants.NoObjectsLoaded, LocalizedException.SeverityTypes.Additional, Nothing)
            End If


        Catch ex As System.Exception
            ' Every error, including the LocalizedExceptions raised above, is wrapped again as
            ' CantLoadObjects. Callers such as Reload wrap it once more.
            Throw New LocalizedException(ex, Constants.CantLoadObjects, LocalizedException.SeverityTypes.Additional, Nothing)
        Finally
            ' The DataSet is disposed and the connection closed on every path, including
            ' failures; db is still Nothing when the DataManager itself could not be made.
            dsResult.Dispose()
            If db IsNot Nothing Then db.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Parsea un string que viene en la opción de COMENTARIOS
    ''' </summary>
    ''' <param name="Col">Columna que contiene la información</param>
    ''' <param name="CommentString">String de comentarios que se van a parsear</param>
    ''' <remarks></remarks>
    Private Sub ParseComments(ByVal Col As ArrayList, ByVal CommentString As String)
        ' Splits on commas and trims each piece; a blank string adds nothing. For example, "a,
        ' b ,c" adds "a", "b", "c", and "a,,b" adds "a", "", "b".
        Try
            If Not Util.IsBlank(CommentString) Then
                Dim Cadena As String() = (CommentString.Split(","c))
                For I As Integer = 0 To Cadena.GetUpperBound(0)
                    If Cadena(I).Trim = Constants.DefWHComment Then
                        Col.Add(Cadena(I).Trim)
                    Else
                        Col.Add(Cadena(I).Trim)
                    End If
                Next
            End If
        Catch ex As System.Exception
            Throw New LocalizedException(ex, Constants.CantParseComments, LocalizedException.SeverityTypes.Additional, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Obtiene una collección aislada de objetos de las coleección de objetos.
    ''' </summary>
    ''' <param name="GetCollection">Indica si se trae los objetos que son de colección o de child.</param>
    ''' <returns></returns>
    Private Function IsolateCollection(GetCollection As Boolean) As ObjectSettingsCollection
        ' Builds a new collection on every call. Adding to or removing from the result does
        ' not affect this instance, but the entries are the same ObjectSettings instances, so
        ' changes to an entry are shared.
        Try
            Dim ObjectsList As New ObjectSettingsCollection
            For Each Obj As ObjectSettings In _ObjectSettingsCollection.Values
                If Obj.IsCollection = GetCollection Then
                    ObjectsList.Add(Obj)
                End If
            Next
            Return ObjectsList
        Catch ex As System.Exception
            Throw New LocalizedException(ex, Constants.SysObjSettsCantIsolateCol, LocalizedException.SeverityTypes.Additional, Nothing)
        End Try
    End Function

    ''' <summary>
    ''' Retorna una collección de objetos principales.
    ''' </summary>
    ''' <returns>Collección de objetos principales.</returns>
    Public Overridable Function RootObjects() As ObjectSettingsCollection
        ' Only collection objects that are both shown in the default menu and viewable are
        ' returned.
        Try
            Dim ObjectsList As New ObjectSettingsCollection
            For Each MainObject As ObjectSettings In IsolateCollection(True).Values
                If MainObject.ShowInDefaultMenu AndAlso MainObject.CanView Then
                    ObjectsList.Add(MainObject)
                End If
            Next
            Return ObjectsList
        Catch ex As System.Exception
            Throw New LocalizedException(ex, Constants.CantGetInfo, LocalizedException.SeverityTypes.Additional, Nothing)
        End Try
    End Function

    ''' <summary>
    ''' Retorna una collección de todos los objetos.
    ''' </summary>
    ''' <returns>Collección de objetos.</returns>
    Public Overridable Function AllObjects() As ObjectSettingsCollection
        ' Returns the live internal collection rather than a copy, so changes to it change
        ' this instance.
        Return _ObjectSettingsCollection
    End Function

    ''' <summary>
    ''' Retorna una collección de objetos de colección.
    ''' </summary>
    ''' <returns></returns>
    Public Overridable Function Collections() As ObjectSettingsCollection
        Return IsolateCollection(True)
    End Function

    ''' <summary>
    ''' Retorna el objeto child que se encuentra en la llave de la collection. En el evento que no se encuentre el objeto, se dispara el error IllegalObjName
    ''' </summary>
    ''' <param name="Name">Nombre del objeto que se va a buscar.</param>
    ''' <returns></returns>
    Public Overridable Function Collections(Name As String) As ObjectSettings
        ' Looks up the full collection, so a child object is returned here as well.
        Return _ObjectSettingsCollection.Item(Name)
    End Function

    ''' <summary>
    ''' Retorna una collección aislada de objetos de tipo Child.
    ''' </summary>
    ''' <returns></returns>
    Public Function Objects() As ObjectSettingsCollection
        Return IsolateCollection(False)
    End Function


    ''' <summary>
    ''' Retorna el objeto child que se encuentra en la llave de la collection. En el evento que no se encuentre el objeto, se dispara el error IllegalObjName
    ''' </summary>
    ''' <param name="Name">Nombre del objeto que se va a buscar.</param>
    ''' <returns></returns>
    Public Function Objects(Name As String) As ObjectSettings
        ' Looks up the full collection, so a collection object is returned here as well.
        Return _ObjectSettingsCollection.Item(Name)
    End Function

    ''' <summary>
    ''' Retorna el objeto cuyo ObjectName coincida con lo indicado.
    ''' </summary>
    ''' <param name="Name">Nombre del objeto que se va a buscar. Observe que devolverá tanto collections como child.</param>
    ''' <returns></returns>
    Default Public ReadOnly Property Item(Name As String) As ObjectSettings
        Get
            Return _ObjectSettingsCollection.Item(Name)
        End Get
    End Property

    Private Function GetTypeMask(dato As Type) As String
        Try

            ' Type.GetTypeCode returns Empty for Nothing, which falls to TextMask. An enum
            ' reports its underlying integer code and so gets IntMask. Char and String get
            ' TextMask.
            Select Case System.Type.GetTypeCode(dato)

                Case TypeCode.Boolean
                    Return Constants.BoolMask

                Case TypeCode.SByte, TypeCode.Byte, TypeCode.Int16, TypeCode.UInt16, TypeCode.Int32, TypeCode.UInt32, TypeCode.Int64, TypeCode.UInt64
                    Return Constants.IntMask


                Case TypeCode.DateTime
                    Return Constants.DateTimeMask

                Case TypeCode.Single, TypeCode.Double, TypeCode.Decimal
                    Return Constants.DoubleMask

                Case Else
                    Return Constants.TextMask

            End Select

        Catch
            Return Nothing
        End Try
    End Function

    Private Function CheckRelatedTable(db As OBRIVIA.Data.DataManager, ObjectName As String, RelatedObjName As String) As Boolean
        Try
            ' The first column of the first row is read as a Boolean. A DBNull there raises,
            ' and that error is wrapped as CantDoSelect.
            Using dr As System.Data.Common.DbDataReader = db.DataReader(String.Format(Constants.CheckRelatedTableSql, ObjectName, RelatedObjName))
                If dr.Read() Then
                    Dim Result As Boolean = CBool(dr.Item(0))
                    dr.Close()
                    Return Result
                End If
            End Using
        Catch Ex As System.Exception
            Throw New LocalizedException(Ex, Constants.CantDoSelect, LocalizedException.SeverityTypes.Additional, Nothing)
        End Try
        ' Reached only when the query returns no row. It sits outside the Try, so
        ' RelatedTableNotFound is not wrapped again.
        Throw New OBRIVIA.Exceptions.LocalizedException(Constants.RelatedTableNotFound, New String() {ObjectName, RelatedObjName})
    End Function

End Class
