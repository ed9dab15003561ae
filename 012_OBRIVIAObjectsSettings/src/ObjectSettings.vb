' Holds the configuration of one data object, used either as a single entity or as a collection,
' and fills its heavier parts from the database only on first use. Each lazy getter takes its own
' lock object, checks a loaded flag, a cached key or an empty collection, and then calls a private
' loader. That loader runs a stored procedure or schema query through a DataManager and fills the
' cached collection. The field schema comes first: properties, key lists and the SELECT column
' list are built from it. Loaded flags and cached collections are serialized with the settings, so
' a deserialized copy keeps what it already loaded.
Option Compare Text

Imports OBRIVIA.Exceptions
Imports OBRIVIA.Utilities
Imports OBRIVIA.Utilities.General
Imports OBRIVIA.Utilities.SQL
Imports OBRIVIA.Data
Imports OBRIVIA.Localization
Imports OBRIVIA.Security
Imports OBRIVIA.Reporting
Imports System.Text
Imports System.Data.Common
Imports OBRIVIA.Authentication
Imports OBRIVIA.Authentication.Identity
Imports OBRIVIA.Web

''' <summary>
''' Serialization is written by hand. Every field must be written in GetObjectData and read back in
''' the serialization constructor under the same key, or it is lost on a round trip. A key that is
''' read but was never written makes SerializationInfo throw. Option Compare Text at the top of the
''' file makes = and Select Case on strings case-insensitive in every method below. String.Equals,
''' Contains and dictionary-style lookups keep their own rules.
''' </summary>
<Serializable()> Public Class ObjectSettings
    Implements System.Runtime.Serialization.ISerializable
    Implements IObjectSettings

    ''' <summary>
    ''' Types of objects.
    ''' </summary>
    Public Enum eObjectType
        Entity
        Collection
    End Enum

    ''' <summary>
    ''' Types of object reload for refreshing the cached configuration for certain memory manager.
    ''' </summary>
    Public Enum eReloadType
        ''' <summary>
        ''' Forces the reload of the object configuration, properties, views and processes always.
        ''' </summary>
        ObjectComplete

        ''' <summary>
        ''' Forces the reload of the object properties
        ''' </summary>
        Properties

        ''' <summary>
        ''' Forces the reload of process tables 
        ''' </summary>
        Processes

        ''' <summary>
        ''' Forces the reload of views.
        ''' </summary>
        Views

        ''' <summary>
        ''' Forces the reload of reports.
        ''' </summary>
        Reports

        ''' <summary>
        ''' Forces the reload of relations.
        ''' </summary>
        RelatedObjects

        ''' <summary>
        ''' Forces the reload of filters.
        ''' </summary>
        Filters_deprecated

        ''' <summary>
        ''' Forces the reload of templates
        ''' </summary>
        Templates

        ''' <summary>
        ''' Search Engine Filters
        ''' </summary>
        Filters

        ''' <summary>
        ''' The names SysController reloads the filters and the views by.
        ''' </summary>
        FilterSettingsOnly = Filters
        ''' <summary>
        ''' These two are aliases: each takes the value of an earlier member, so comparisons and
        ''' Select Case treat ViewSettingsOnly exactly as Views and FilterSettingsOnly exactly as
        ''' Filters. Filters_deprecated still holds a position in the sequence. Removing it would
        ''' shift the numeric values of Templates and Filters, and so of these aliases.
        ''' </summary>
        ViewSettingsOnly = Views
    End Enum

    ''' <summary>
    ''' Encapsulates types of treatments for data manipulation "update types".
    ''' </summary>
    <Serializable> _
    Public Class eUpdateType
        Implements System.Runtime.Serialization.ISerializable

        ''' <summary>
        ''' Do nothing when requested for manipulating data.
        ''' </summary>
        Public Shared ReadOnly DoNothing As New eUpdateType(Megadesk.staticValues.DoNothing)

        ''' <summary>
        ''' Standard data manipulation with INSERT, UPDATE instructions or procedure correspondingly matched.
        ''' </summary>
        Public Shared ReadOnly Standard As New eUpdateType(Megadesk.staticValues.Standard)

        ''' <summary>
        ''' Data manipulation through a Stored Procedure.
        ''' </summary>
        Public Shared ReadOnly StoredProcedure As New eUpdateType(Megadesk.staticValues.StoredProcedure)

        ''' <summary>
        ''' Data manipulation through a .NET Class
        ''' </summary>
        Public Shared ReadOnly DllProcess As New eUpdateType(Megadesk.staticValues.DllProcess)

        ''' <summary>
        ''' Data manipulation through a Stored Procedure but meant to be in ERP.
        ''' </summary>
        Public Shared ReadOnly ERPStoredProcedure As New eUpdateType(Megadesk.staticValues.ERPStoredProcedure)

        ''' <summary>
        ''' The only state of an update type is the text handed to the private constructor, already
        ''' lowercased. Equality, the String conversion and serialization all work on this text and
        ''' nothing else.
        ''' </summary>
        Private _value As String
        ''' <summary>
        ''' Private, so outside code gets instances only from the shared fields above or from the
        ''' narrowing conversion from String. Lowercasing makes a converted "ABC" compare equal to
        ''' an instance built from "abc". A Nothing argument throws on ToLower.
        ''' </summary>
        Private Sub New(ByVal inValue As String)
            _value = inValue.ToLower
        End Sub

        ''' <summary>
        ''' Reads the text back exactly as it was written, without lowercasing it again; the writer
        ''' stored the already lowercased value. Each deserialization creates a new object, so a
        ''' deserialized value and a shared field are separate instances. Compare them with = and
        ''' never with Is.
        ''' </summary>
        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            _value = info.GetString(Megadesk.SerializationConsts.value)
        End Sub

        Public Overrides Function ToString() As String
            Return _value
        End Function

        ''' <summary>
        ''' Compares the two texts with String.Equals, which is ordinal and case-sensitive and
        ''' ignores Option Compare Text; this works because both sides are lowercased when built.
        ''' Either operand being Nothing throws on its ToString call.
        ''' </summary>
        Public Shared Operator =(ByVal a As eUpdateType, ByVal b As eUpdateType) As Boolean
            Return a.ToString.Equals(b.ToString)
        End Operator

        ''' <summary>
        ''' Built as the negation of = because VB requires the two operators to be declared as a
        ''' pair. It throws on Nothing operands just as = does.
        ''' </summary>
        Public Shared Operator <>(ByVal a As eUpdateType, ByVal b As eUpdateType) As Boolean
            Return Not (a = b)
        End Operator

        ''' <summary>
        ''' Widening, so an update type can be passed wherever a String is expected without an
        ''' explicit conversion. The result is the lowercased text. A Nothing value throws here
        ''' instead of giving Nothing.
        ''' </summary>
        Public Shared Widening Operator CType(ByVal u As eUpdateType) As String
            Return u.ToString
        End Operator

        ''' <summary>
        ''' Narrowing, so it needs an explicit conversion when Option Strict is on. Any text is
        ''' accepted and becomes a new instance. A text that matches none of the shared values
        ''' converts without error and simply compares unequal to all of them.
        ''' </summary>
        Public Shared Narrowing Operator CType(ByVal s As String) As eUpdateType
            Return New eUpdateType(s)
        End Operator

        ''' <summary>
        ''' Writes only the text, under the same key that the serialization constructor reads.
        ''' Changing that key on one side alone breaks the round trip.
        ''' </summary>
        Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
            info.AddValue(Megadesk.SerializationConsts.value, _value)
        End Sub

    End Class

#Region " Fields "

    ''' <summary>
    ''' These Friend fields are set by code in the same assembly. Inside this class the scalar
    ''' settings are assigned only by the serialization constructor, and the public properties below
    ''' only read them back, except for the update types, process names and before/after hooks,
    ''' which also have setters.
    ''' </summary>
    Friend _objectName As String
    ''' <summary>
    ''' Chooses between the collection path and the entity path in AreParents, loadSearchSettings
    ''' and loadDataViews. A collection looks to _defaultChild, and an entity looks to _parentName.
    ''' </summary>
    Friend _isCollection As Boolean
    Friend _defaultChild As String
    Friend _tableName As String
    ''' <summary>
    ''' Appended to the generated SELECT by the SQL property unless it equals the shared empty
    ''' value.
    ''' </summary>
    Friend _where As String
    Friend _configuration As Boolean
    Friend _orderBy As String
    Friend _description As String
    Friend _iconName As String
    Friend _iconClass As String
    Friend _imagePath As String
    Friend _uniqueIdentifier As String
    Friend _showInDefaultMenu As Boolean
    Friend _defaultPageSize As Integer
    Friend _parsedDescription As String
    Friend _auditable As Integer
    Friend _active As Boolean
    Friend _defaultTransactionOn As Boolean
    ''' <summary>
    ''' The general rights default to True and the WebAPI rights below default to False. A new
    ''' instance that is never filled therefore allows every action through these flags and none
    ''' through the WebAPI flags.
    ''' </summary>
    Friend _canInsert As Boolean = True
    Friend _canUpdate As Boolean = True
    Friend _canDelete As Boolean = True
    Friend _canView As Boolean = True
    Friend _webAPICanView As Boolean = False
    Friend _webAPICanViewCollection As Boolean = False
    Friend _webAPICanInsert As Boolean = False
    Friend _webAPICanEdit As Boolean = False
    Friend _webAPICanDelete As Boolean = False
    Friend _webAPICanPrint As Boolean = False
    Friend _canPrint As Boolean = True
    ''' <summary>
    ''' The three update types start as Nothing until something assigns them. Comparing Nothing with
    ''' the eUpdateType = operator throws, so readers should test for Nothing first.
    ''' </summary>
    Friend _insertType As eUpdateType
    Friend _updateType As eUpdateType
    Friend _deleteType As eUpdateType
    Friend _insertProcessName As String
    Friend _updateProcessName As String
    Friend _deleteProcessName As String
    Friend _beforeInsert As String
    Friend _afterInsert As String
    Friend _beforeUpdate As String
    Friend _afterUpdate As String
    Friend _beforeDelete As String
    Friend _afterDelete As String
    Friend _loadProcessName As String
    Friend _insertFlowText As String
    Friend _updateFlowText As String
    Friend _deleteFlowText As String
    Friend _helpId As String
    Friend _overrideObjectName As String
    Friend _overrideObjectWhere As String
    Friend _navigateNodeId As String
    Friend _canClone As Boolean
    Friend _offline As Boolean
    ''' <summary>
    ''' Pipe-separated column names. When this is not blank, it replaces the schema's view flag in
    ''' deciding which fields are viewed, and Keys returns the listed fields through ViewKeys.
    ''' </summary>
    Friend _fieldsToLoad As String
    Friend _ignoreDBRequired As Boolean
    Friend _confirmOkText As Boolean
    Friend _parentName As String
    ''' <summary>
    ''' Cache of comma-separated quoted column lists, keyed by table name. procFieldsString fills
    ''' it, FieldsString reads it, and ReloadFields empties it.
    ''' </summary>
    Friend _fieldsString As New BaseCollection
    ''' <summary>
    ''' Filled only by loadFieldsSchema and loadAdditionalTables and read through Fields. Fields
    ''' reloads the schema whenever this collection is empty.
    ''' </summary>
    Private _fields As New FieldSettingsCollection
    Friend _connStringId As String
    Friend _additionalOn As Boolean
    ''' <summary>
    ''' Extra tables whose columns are merged into _fields after the main table's columns. This
    ''' class only reads it; entries come from elsewhere in the assembly or from deserialization.
    ''' </summary>
    Friend _additionalTables As New ObjectAdditionalTablesCollection
    Friend _dataViews As New ObjectDataViewCollection
    ''' <summary>
    ''' Each Loaded flag records that its collection has been filled. The flags are serialized with
    ''' the collections, so a deserialized copy does not query again for parts it already holds.
    ''' </summary>
    Friend _viewsLoaded As Boolean = False
    Friend _relatedObjects As New ObjectRelationsSettingsCollection
    Friend _relatedObjectsLoaded As Boolean = False
    ''' <summary>
    ''' Filled by loadRelatedBy, which passes this object's name as the parent-object criterion.
    ''' _relatedObjects is filled by loadRelatedObjects, which passes the name as the object-name
    ''' criterion instead.
    ''' </summary>
    Friend _relatedFrom As New ObjectRelationsSettingsCollection
    Friend _relatedFromLoaded As Boolean = False
    ''' <summary>
    ''' Keyed by property name. loadProperties, loadDependencies and loadSearchSettings all use
    ''' Contains and the indexer on it by name.
    ''' </summary>
    Private _properties As New ObjectPropertyCollection
    ''' <summary>
    ''' loadSearchSettings replaces this collection only when the search query returns rows.
    ''' Otherwise it stays the empty collection created here.
    ''' </summary>
    Private _searchSettings As New SearchSettingsCollection
    Friend _propertiesLoaded As Boolean
    Friend _searchSettingsLoaded As Boolean
    Friend _processes As New ObjectProcessCollection
    Friend _processesLoaded As Boolean
    Friend _reports As New ObjectReportCollection
    Friend _reportsLoaded As Boolean
    ''' <summary>
    ''' A VB Collection keyed by culture id, where each item is the TemplatesCollection loaded for
    ''' that culture. VB Collection keys are compared without regard to case.
    ''' </summary>
    Friend _templates As New Collection
    ''' <summary>
    ''' There is one lock object per lazily loaded part, so loading one part does not block readers
    ''' of another. The locks cover only the check and the load. The cached collections are returned
    ''' and used outside them.
    ''' </summary>
    Private _mutex_properties As Object = New Object
    Private _mutex_searchsettings As Object = New Object
    Private _mutex_views As Object = New Object
    Private _mutex_templates As Object = New Object
    Private _mutex_relatedobjects As Object = New Object
    Private _mutex_relatedby As Object = New Object
    Private _mutex_fields As Object = New Object
    Private _mutex_processes As Object = New Object
    Private _mutex_reports As Object = New Object
    Private _mutex_fieldstring As Object = New Object

#End Region

#Region " Constructors and serialization "

    ''' <summary>
    ''' Leaves every setting at its field default. The Friend fields must be filled before any lazy
    ''' getter runs, because the loaders query by _objectName, _tableName and ConnStringId.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Field initializers still run before this body. The lock objects therefore exist, and the
    ''' empty collections created by the initializers are then replaced by the stored ones. Every
    ''' key read here must have been written by GetObjectData.
    ''' </summary>
    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        ' A few keys use the column-name constants instead of the serialization constants;
        ' GetObjectData uses the same constants for the same fields.
        _objectName = info.GetString(Megadesk.StandardColumn.ObjectName)
        _isCollection = info.GetBoolean(Megadesk.SerializationConsts.IsCollection)
        _defaultChild = info.GetString(Megadesk.SerializationConsts.DefaultChild)
        _tableName = info.GetString(Megadesk.SerializationConsts.TableName)
        _where = info.GetString(Megadesk.SerializationConsts.Where)
        _configuration = info.GetBoolean(Megadesk.SerializationConsts.Configuration)
        _orderBy = info.GetString(Megadesk.StandardColumn.Order)
        _description = info.GetString(Megadesk.SerializationConsts.Description)
        _iconName = info.GetString(Megadesk.SerializationConsts.IconName)
        _iconClass = info.GetString(Megadesk.SerializationConsts.IconClass)
        _imagePath = info.GetString(Megadesk.SerializationConsts.ImagePath)
        _uniqueIdentifier = info.GetString(Megadesk.SerializationConsts.UniqueIdentifier)
        _showInDefaultMenu = info.GetBoolean(Megadesk.SerializationConsts.ShowInDefaultMenu)
        _defaultPageSize = info.GetInt32(Megadesk.SerializationConsts.DefaultPageSize)
        _parsedDescription = info.GetString(Megadesk.SerializationConsts.ParsedDescription)
        _auditable = info.GetInt32(Megadesk.SerializationConsts.Auditable)
        _active = info.GetBoolean(Megadesk.StandardColumn.active)
        _defaultTransactionOn = info.GetBoolean(Megadesk.SerializationConsts.DefaultTransactionOn)
        _canInsert = info.GetBoolean(Megadesk.SerializationConsts.CanInsert)
        _canUpdate = info.GetBoolean(Megadesk.SerializationConsts.CanUpdate)
        _canDelete = info.GetBoolean(Megadesk.SerializationConsts.CanDelete)
        _canView = info.GetBoolean(Megadesk.SerializationConsts.CanView)
        _webAPICanView = info.GetBoolean(Megadesk.SerializationConsts.WebAPICanView)
        _webAPICanViewCollection = info.GetBoolean(Megadesk.SerializationConsts.WebAPICanViewCollection)
        _webAPICanInsert = info.GetBoolean(Megadesk.SerializationConsts.WebAPICanInsert)
        _webAPICanEdit = info.GetBoolean(Megadesk.SerializationConsts.WebAPICanEdit)
        _webAPICanDelete = info.GetBoolean(Megadesk.SerializationConsts.WebAPICanDelete)
        _webAPICanPrint = info.GetBoolean(Megadesk.SerializationConsts.WebAPICanPrint)
        _canPrint = info.GetBoolean(Megadesk.SerializationConsts.CanPrint)
        ' Update types are stored as whole objects, so reading them goes through eUpdateType's own
        ' serialization constructor. A stored Nothing comes back as Nothing.
        _insertType = CType(info.GetValue(Megadesk.SerializationConsts.InsertType, GetType(eUpdateType)), eUpdateType)
        _updateType = CType(info.GetValue(Megadesk.SerializationConsts.UpdateType, GetType(eUpdateType)), eUpdateType)
        _deleteType = CType(info.GetValue(Megadesk.SerializationConsts.DeleteType, GetType(eUpdateType)), eUpdateType)
        _insertProcessName = info.GetString(Megadesk.SerializationConsts.InsertProcessName)
        _updateProcessName = info.GetString(Megadesk.SerializationConsts.UpdateProcessName)
        _deleteProcessName = info.GetString(Megadesk.SerializationConsts.DeleteProcessName)
        _beforeInsert = info.GetString(Megadesk.SerializationConsts.BeforeInsert)
        _afterInsert = info.GetString(Megadesk.SerializationConsts.AfterInsert)
        _beforeUpdate = info.GetString(Megadesk.SerializationConsts.BeforeUpdate)
        _afterUpdate = info.GetString(Megadesk.SerializationConsts.AfterUpdate)
        _beforeDelete = info.GetString(Megadesk.SerializationConsts.BeforeDelete)
        _afterDelete = info.GetString(Megadesk.SerializationConsts.AfterDelete)
        _loadProcessName = info.GetString(Megadesk.SerializationConsts.LoadProcessName)
        _insertFlowText = info.GetString(Megadesk.SerializationConsts.InsertFlowText)
        _updateFlowText = info.GetString(Megadesk.SerializationConsts.UpdateFlowText)
        _deleteFlowText = info.GetString(Megadesk.SerializationConsts.DeleteFlowText)
        _helpId = info.GetString(Megadesk.StandardColumn.HelpId)
        _overrideObjectName = info.GetString(Megadesk.SerializationConsts.OverrideObjectName)
        _overrideObjectWhere = info.GetString(Megadesk.SerializationConsts.OverrideObjectWhere)
        _navigateNodeId = info.GetString(Megadesk.SerializationConsts.NavigateNodeId)
        _canClone = info.GetBoolean(Megadesk.SerializationConsts.CanClone)
        ' _offline is neither written nor read by the serialization code, so Offline is always
        ' False on a deserialized copy.
        _fieldsToLoad = info.GetString(Megadesk.SerializationConsts.FieldsToLoad)
        _ignoreDBRequired = info.GetBoolean(Megadesk.SerializationConsts.IgnoreDBRequired)
        _confirmOkText = info.GetBoolean(Megadesk.SerializationConsts.ConfirmOkText)
        _parentName = info.GetString(Megadesk.SerializationConsts.ParentName)
        ' The cached column lists, fields and every loaded collection are restored together with
        ' their flags. A copy taken after loading therefore answers without touching the database.
        _fieldsString = CType(info.GetValue(Megadesk.SerializationConsts.FieldsString, GetType(BaseCollection)), BaseCollection)
        _fields = CType(info.GetValue(Megadesk.SerializationConsts.Fields, GetType(FieldSettingsCollection)), FieldSettingsCollection)
        _connStringId = info.GetString(Megadesk.StandardColumn.ConnStringId)
        _additionalOn = info.GetBoolean(Megadesk.SerializationConsts.AdditionalOn)
        _additionalTables = CType(info.GetValue(Megadesk.SerializationConsts.AdditionalTables, GetType(ObjectAdditionalTablesCollection)), ObjectAdditionalTablesCollection)
        _viewsLoaded = info.GetBoolean(Megadesk.SerializationConsts.ViewsLoaded)
        _dataViews = CType(info.GetValue(Megadesk.SerializationConsts.DataViews, GetType(ObjectDataViewCollection)), ObjectDataViewCollection)
        _relatedObjectsLoaded = info.GetBoolean(Megadesk.SerializationConsts.RelatedObjectsLoaded)
        _relatedObjects = CType(info.GetValue(Megadesk.SerializationConsts.RelatedObjects, GetType(ObjectRelationsSettingsCollection)), ObjectRelationsSettingsCollection)
        _relatedFromLoaded = info.GetBoolean(Megadesk.SerializationConsts.RelatedFromLoaded)
        _relatedFrom = CType(info.GetValue(Megadesk.SerializationConsts.RelatedFrom, GetType(ObjectRelationsSettingsCollection)), ObjectRelationsSettingsCollection)
        _propertiesLoaded = info.GetBoolean(Megadesk.SerializationConsts.PropertiesLoaded)
        _searchSettingsLoaded = info.GetBoolean(Megadesk.SerializationConsts.SearchSettingsLoaded)
        _properties = CType(info.GetValue(Megadesk.SerializationConsts.Properties, GetType(ObjectPropertyCollection)), ObjectPropertyCollection)
        _searchSettings = CType(info.GetValue(Megadesk.SerializationConsts.SearchSettings, GetType(SearchSettingsCollection)), SearchSettingsCollection)
        _processesLoaded = info.GetBoolean(Megadesk.SerializationConsts.ProcessesLoaded)
        _processes = CType(info.GetValue(Megadesk.SerializationConsts.Processes, GetType(ObjectProcessCollection)), ObjectProcessCollection)
        _reportsLoaded = info.GetBoolean(Megadesk.SerializationConsts.ReportsLoaded)
        _reports = CType(info.GetValue(Megadesk.SerializationConsts.Reports, GetType(ObjectReportCollection)), ObjectReportCollection)
        ' Templates are restored for every culture cached at the time of writing, so Templates
        ' answers for those cultures without a query.
        _templates = CType(info.GetValue(Megadesk.SerializationConsts.Templates, GetType(Collection)), Collection)
    End Sub

    ''' <summary>
    ''' Protected and Overridable. Callers reach it through the ISerializable interface, and a
    ''' derived class adding state would call this and then add its own keys. Only the key names
    ''' matter, not the order of the AddValue calls.
    ''' </summary>
    Protected Overridable Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
        info.AddValue(Megadesk.StandardColumn.ObjectName, _objectName)
        info.AddValue(Megadesk.SerializationConsts.IsCollection, _isCollection)
        info.AddValue(Megadesk.SerializationConsts.DefaultChild, _defaultChild)
        info.AddValue(Megadesk.SerializationConsts.TableName, _tableName)
        info.AddValue(Megadesk.SerializationConsts.Where, _where)
        info.AddValue(Megadesk.SerializationConsts.Configuration, _configuration)
        info.AddValue(Megadesk.StandardColumn.Order, _orderBy)
        info.AddValue(Megadesk.SerializationConsts.Description, _description)
        info.AddValue(Megadesk.SerializationConsts.IconName, _iconName)
        info.AddValue(Megadesk.SerializationConsts.IconClass, _iconClass)
        info.AddValue(Megadesk.SerializationConsts.ImagePath, _imagePath)
        info.AddValue(Megadesk.SerializationConsts.UniqueIdentifier, _uniqueIdentifier)
        info.AddValue(Megadesk.SerializationConsts.ShowInDefaultMenu, _showInDefaultMenu)
        info.AddValue(Megadesk.SerializationConsts.DefaultPageSize, _defaultPageSize)
        info.AddValue(Megadesk.SerializationConsts.ParsedDescription, _parsedDescription)
        info.AddValue(Megadesk.SerializationConsts.Auditable, _auditable)
        info.AddValue(Megadesk.StandardColumn.active, _active)
        info.AddValue(Megadesk.SerializationConsts.DefaultTransactionOn, _defaultTransactionOn)
        info.AddValue(Megadesk.SerializationConsts.CanInsert, _canInsert)
        info.AddValue(Megadesk.SerializationConsts.CanUpdate, _canUpdate)
        info.AddValue(Megadesk.SerializationConsts.CanDelete, _canDelete)
        info.AddValue(Megadesk.SerializationConsts.CanView, _canView)
        info.AddValue(Megadesk.SerializationConsts.WebAPICanView, _webAPICanView)
        info.AddValue(Megadesk.SerializationConsts.WebAPICanViewCollection, _webAPICanViewCollection)
        info.AddValue(Megadesk.SerializationConsts.WebAPICanInsert, _webAPICanInsert)
        info.AddValue(Megadesk.SerializationConsts.WebAPICanEdit, _webAPICanEdit)
        info.AddValue(Megadesk.SerializationConsts.WebAPICanDelete, _webAPICanDelete)
        info.AddValue(Megadesk.SerializationConsts.WebAPICanPrint, _webAPICanPrint)
        info.AddValue(Megadesk.SerializationConsts.CanPrint, _canPrint)
        info.AddValue(Megadesk.SerializationConsts.InsertType, _insertType)
        info.AddValue(Megadesk.SerializationConsts.UpdateType, _updateType)
        info.AddValue(Megadesk.SerializationConsts.DeleteType, _deleteType)
        info.AddValue(Megadesk.SerializationConsts.InsertProcessName, _insertProcessName)
        info.AddValue(Megadesk.SerializationConsts.UpdateProcessName, _updateProcessName)
        info.AddValue(Megadesk.SerializationConsts.DeleteProcessName, _deleteProcessName)
        info.AddValue(Megadesk.SerializationConsts.BeforeInsert, _beforeInsert)
        info.AddValue(Megadesk.SerializationConsts.AfterInsert, _afterInsert)
        info.AddValue(Megadesk.SerializationConsts.BeforeUpdate, _beforeUpdate)
        info.AddValue(Megadesk.SerializationConsts.AfterUpdate, _afterUpdate)
        info.AddValue(Megadesk.SerializationConsts.BeforeDelete, _beforeDelete)
        info.AddValue(Megadesk.SerializationConsts.AfterDelete, _afterDelete)
        info.AddValue(Megadesk.SerializationConsts.LoadProcessName, _loadProcessName)
        info.AddValue(Megadesk.SerializationConsts.InsertFlowText, _insertFlowText)
        info.AddValue(Megadesk.SerializationConsts.UpdateFlowText, _updateFlowText)
        info.AddValue(Megadesk.SerializationConsts.DeleteFlowText, _deleteFlowText)
        info.AddValue(Megadesk.StandardColumn.HelpId, _helpId)
        info.AddValue(Megadesk.SerializationConsts.OverrideObjectName, _overrideObjectName)
        info.AddValue(Megadesk.SerializationConsts.OverrideObjectWhere, _overrideObjectWhere)
        info.AddValue(Megadesk.SerializationConsts.NavigateNodeId, _navigateNodeId)
        info.AddValue(Megadesk.SerializationConsts.CanClone, _canClone)
        info.AddValue(Megadesk.SerializationConsts.FieldsToLoad, _fieldsToLoad)
        info.AddValue(Megadesk.SerializationConsts.IgnoreDBRequired, _ignoreDBRequired)
        info.AddValue(Megadesk.SerializationConsts.ConfirmOkText, _confirmOkText)
        info.AddValue(Megadesk.SerializationConsts.ParentName, _parentName)
        info.AddValue(Megadesk.SerializationConsts.FieldsString, _fieldsString)
        info.AddValue(Megadesk.SerializationConsts.Fields, _fields)
        info.AddValue(Megadesk.StandardColumn.ConnStringId, _connStringId)
        info.AddValue(Megadesk.SerializationConsts.AdditionalOn, _additionalOn)
        info.AddValue(Megadesk.SerializationConsts.AdditionalTables, _additionalTables)
        info.AddValue(Megadesk.SerializationConsts.ViewsLoaded, _viewsLoaded)
        info.AddValue(Megadesk.SerializationConsts.DataViews, _dataViews)
        info.AddValue(Megadesk.SerializationConsts.RelatedObjectsLoaded, _relatedObjectsLoaded)
        info.AddValue(Megadesk.SerializationConsts.RelatedObjects, _relatedObjects)
        info.AddValue(Megadesk.SerializationConsts.RelatedFromLoaded, _relatedFromLoaded)
        info.AddValue(Megadesk.SerializationConsts.RelatedFrom, _relatedFrom)
        info.AddValue(Megadesk.SerializationConsts.PropertiesLoaded, _propertiesLoaded)
        info.AddValue(Megadesk.SerializationConsts.SearchSettingsLoaded, _searchSettingsLoaded)
        info.AddValue(Megadesk.SerializationConsts.Properties, _properties)
        info.AddValue(Megadesk.SerializationConsts.SearchSettings, _searchSettings)
        info.AddValue(Megadesk.SerializationConsts.ProcessesLoaded, _processesLoaded)
        info.AddValue(Megadesk.SerializationConsts.Processes, _processes)
        info.AddValue(Megadesk.SerializationConsts.ReportsLoaded, _reportsLoaded)
        info.AddValue(Megadesk.SerializationConsts.Reports, _reports)
        info.AddValue(Megadesk.SerializationConsts.Templates, _templates)
    End Sub

#End Region

#Region " Properties "

    Public ReadOnly Property ObjectName As String Implements IObjectSettings.ObjectName
        Get
            Return _objectName
        End Get
    End Property

    Public ReadOnly Property OverrideObjectWhere As String
        Get
            Return _overrideObjectWhere
        End Get
    End Property

    Public ReadOnly Property OverrideObjectName As String
        Get
            Return _overrideObjectName
        End Get
    End Property

    Public ReadOnly Property TableName As String Implements IObjectSettings.TableName
        Get
            Return _tableName
        End Get
    End Property

    ''' <summary>
    ''' Always the shared default schema; nothing stored per object changes it.
    ''' </summary>
    Public ReadOnly Property Schema As String Implements IObjectSettings.Schema
        Get
            Return Megadesk.staticValues.defaultSchema
        End Get
    End Property

    ''' <summary>
    ''' Returns the select sentence of the object.
    ''' </summary>
    Public ReadOnly Property SQL As String
        Get
            ' Formats the resource SELECT template with the main table's column list and the table
            ' name. FieldsString may query the database the first time. Any failure, including one
            ' from AddWhere, is rethrown as a LocalizedException naming the table.
            Try
                Dim _select As String = String.Format(My.Resources.constants.selectSQL, FieldsString(), _tableName)
                ' The stored where clause is compared with the shared empty value using the text
                ' comparison of this file. A match returns the plain SELECT. Anything else is
                ' combined with it by AddWhere.
                If _where = Megadesk.staticValues.empty Then
                    Return _select
                End If
                Return SQLUtilities.AddWhere(_select, _where, True)
            Catch ex As Exception
                Throw New LocalizedException(ex, My.Resources.objectConfigErrors.ErrorGeneratingSelect, _tableName)
            End Try
        End Get
    End Property

    Public ReadOnly Property AdditionalOn As Boolean
        Get
            Return _additionalOn
        End Get
    End Property

    Public ReadOnly Property IsCollection As Boolean Implements IObjectSettings.IsCollection
        Get
            Return _isCollection
        End Get
    End Property

    Public ReadOnly Property OrderBy As String
        Get
            Return _orderBy
        End Get
    End Property

    Public ReadOnly Property IconName As String
        Get
            Return _iconName
        End Get
    End Property

    Public ReadOnly Property IconClass As String
        Get
            Return _iconClass
        End Get
    End Property

    Public ReadOnly Property ImagePath As String
        Get
            Return _imagePath
        End Get
    End Property

    Public ReadOnly Property Description As String
        Get
            Return _description
        End Get
    End Property

    Public ReadOnly Property Where As String Implements IObjectSettings.Where
        Get
            Return _where
        End Get
    End Property

    Public ReadOnly Property ParsedDescription As String
        Get
            Return _parsedDescription
        End Get
    End Property

    Public ReadOnly Property UniqueIdentifier As String
        Get
            Return _uniqueIdentifier
        End Get
    End Property

    Public ReadOnly Property Configuration As Boolean
        Get
            Return _configuration
        End Get
    End Property

    Public ReadOnly Property Active As Boolean
        Get
            Return _active
        End Get
    End Property

    Public ReadOnly Property DefaultTransactionOn As Boolean
        Get
            Return _defaultTransactionOn
        End Get
    End Property

    Public ReadOnly Property DefaultChild As String
        Get
            Return _defaultChild
        End Get
    End Property

    Public ReadOnly Property ShowInDefaultMenu As Boolean
        Get
            Return _showInDefaultMenu
        End Get
    End Property

    Public ReadOnly Property IgnoreDBRequired As Boolean
        Get
            Return _ignoreDBRequired
        End Get
    End Property

    Public ReadOnly Property ConfirmOkText As Boolean
        Get
            Return _confirmOkText
        End Get
    End Property

    Public ReadOnly Property NavigateNodeId As String
        Get
            Return _navigateNodeId
        End Get
    End Property

    Public ReadOnly Property Auditable As Integer
        Get
            Return _auditable
        End Get
    End Property

    Public ReadOnly Property HelpId As String
        Get
            Return _helpId
        End Get
    End Property

    Public ReadOnly Property DefaultPageSize As Integer
        Get
            Return _defaultPageSize
        End Get
    End Property

    Public Property InsertType As eUpdateType
        Get
            Return _insertType
        End Get
        Set(ByVal value As eUpdateType)
            _insertType = value
        End Set
    End Property

    Public Property DeleteType As eUpdateType
        Get
            Return _deleteType
        End Get
        Set(ByVal value As eUpdateType)
            _deleteType = value
        End Set
    End Property

    Public Property UpdateType As eUpdateType
        Get
            Return _updateType
        End Get
        Set(ByVal value As eUpdateType)
            _updateType = value
        End Set
    End Property

    Public Property InsertProcessName As String
        Get
            Return _insertProcessName
        End Get
        Set(ByVal value As String)
            _insertProcessName = value
        End Set
    End Property

    Public Property DeleteProcessName As String
        Get
            Return _deleteProcessName
        End Get
        Set(ByVal value As String)
            _deleteProcessName = value
        End Set
    End Property

    Public Property UpdateProcessName As String
        Get
            Return _updateProcessName
        End Get
        Set(ByVal value As String)
            _updateProcessName = value
        End Set
    End Property

    Public Property BeforeInsert As String
        Get
            Return _beforeInsert
        End Get
        Set(ByVal value As String)
            _beforeInsert = value
        End Set
    End Property

    Public Property AfterInsert As String
        Get
            Return _afterInsert
        End Get
        Set(ByVal value As String)
            _afterInsert = value
        End Set
    End Property

    Public Property BeforeUpdate As String
        Get
            Return _beforeUpdate
        End Get
        Set(ByVal value As String)
            _beforeUpdate = value
        End Set
    End Property

    Public Property AfterUpdate As String
        Get
            Return _afterUpdate
        End Get
        Set(ByVal value As String)
            _afterUpdate = value
        End Set
    End Property

    Public Property BeforeDelete As String
        Get
            Return _beforeDelete
        End Get
        Set(ByVal value As String)
            _beforeDelete = value
        End Set
    End Property

    Public Property AfterDelete As String
        Get
            Return _afterDelete
        End Get
        Set(ByVal value As String)
            _afterDelete = value
        End Set
    End Property

    Public ReadOnly Property LoadProcessName As String
        Get
            Return _loadProcessName
        End Get
    End Property

    Public ReadOnly Property InsertFlowText As String
        Get
            Return _insertFlowText
        End Get
    End Property

    Public ReadOnly Property UpdateFlowText As String
        Get
            Return _updateFlowText
        End Get
    End Property

    Public ReadOnly Property DeleteFlowText As String
        Get
            Return _deleteFlowText
        End Get
    End Property

    Public ReadOnly Property CanDelete As Boolean
        Get
            Return _canDelete
        End Get
    End Property

    Public ReadOnly Property CanInsert As Boolean
        Get
            Return _canInsert
        End Get
    End Property

    Public ReadOnly Property CanUpdate As Boolean
        Get
            Return _canUpdate
        End Get
    End Property

    Public ReadOnly Property CanView As Boolean Implements IObjectSettings.CanView
        Get
            Return _canView
        End Get
    End Property

    Public ReadOnly Property CanPrint As Boolean
        Get
            Return _canPrint
        End Get
    End Property

    Public ReadOnly Property CanClone As Boolean
        Get
            Return _canClone
        End Get
    End Property

    Public ReadOnly Property Offline As Boolean
        Get
            Return _offline
        End Get
    End Property

    Public ReadOnly Property WebAPICanView As Boolean
        Get
            Return _webAPICanView
        End Get
    End Property

    Public ReadOnly Property WebAPICanViewCollection As Boolean
        Get
            Return _webAPICanViewCollection
        End Get
    End Property

    Public ReadOnly Property WebAPICanInsert As Boolean
        Get
            Return _webAPICanInsert
        End Get
    End Property

    Public ReadOnly Property WebAPICanEdit As Boolean
        Get
            Return _webAPICanEdit
        End Get
    End Property

    Public ReadOnly Property WebAPICanDelete As Boolean
        Get
            Return _webAPICanDelete
        End Get
    End Property

    Public ReadOnly Property WebAPICanPrint As Boolean
        Get
            Return _webAPICanPrint
        End Get
    End Property

    ''' <summary>
    ''' Returns the key fields configured for the view.
    ''' </summary>
    Public ReadOnly Property ViewKeys As FieldSettingsCollection
        Get
            Dim _viewKeys As New FieldSettingsCollection
            Dim _arr As String()
            Dim i As Integer
            ' Splits _fieldsToLoad on "|" and looks up each name in Fields, which may trigger the
            ' schema load. For example, "Id|Code" gives the Id field and then the Code field. A
            ' lookup that throws is reported with the name at index i, which still points at the
            ' failing entry. A blank list returns an empty collection, and a new collection is
            ' built on every call.
            If Not Util.IsBlank(_fieldsToLoad) Then
                _arr = _fieldsToLoad.Split("|"c)
                Try
                    For i = 0 To _arr.GetUpperBound(0)
                        _viewKeys.Add(Fields(_arr(i)))
                    Next
                Catch ex As Exception
                    Throw New LocalizedException(My.Resources.objectConfigErrors.ErrorViewKeys, _arr(i))
                End Try
            End If
            Return _viewKeys
        End Get
    End Property

    Public ReadOnly Property ParentName As String
        Get
            Return _parentName
        End Get
    End Property

    Public ReadOnly Property ConnStringId As String Implements IObjectSettings.ConnStringId
        Get
            Return _connStringId
        End Get
    End Property

    Public ReadOnly Property Properties As ObjectPropertyCollection
        Get
            Try
                ' The flag is checked and set inside the lock, so two threads cannot both run the
                ' load. The flag is set only after loadProperties returns. A failed load leaves it
                ' False, and the next access tries again from an empty collection, because
                ' loadProperties clears it first.
                SyncLock _mutex_properties
                    If Not _propertiesLoaded Then
                        loadProperties()
                        _propertiesLoaded = True
                    End If
                End SyncLock
                ' Returned outside the lock: callers get the cached collection itself, not a fresh
                ' one.
                Return _properties
            Catch ex As Exception
                Throw New LocalizedException(ex, My.Resources.objectConfigErrors.ErrorLoadingProperties, LocalizedException.SeverityTypes.Severe, Nothing)
            End Try
        End Get
    End Property

    Public ReadOnly Property PropertiesWithDefinition As ObjectPropertyCollection
        Get
            Try
                ' The same lazy load as Properties, then a new collection holding only the cached
                ' properties whose HasDefinition is set.
                SyncLock _mutex_properties
                    If Not _propertiesLoaded Then
                        loadProperties()
                        _propertiesLoaded = True
                    End If
                End SyncLock
                Dim _result As New ObjectPropertyCollection
                For Each _prop As ObjectProperty In _properties.Values
                    If _prop.HasDefinition Then
                        _result.Add(_prop)
                    End If
                Next
                Return _result
            Catch ex As Exception
                Throw New LocalizedException(ex, My.Resources.objectConfigErrors.ErrorLoadingProperties, LocalizedException.SeverityTypes.Severe, Nothing)
            End Try
        End Get
    End Property

    Public ReadOnly Property PropertiesWithDefinitionAndKeys As ObjectPropertyCollection
        Get
            Try
                SyncLock _mutex_properties
                    If Not _propertiesLoaded Then
                        loadProperties()
                        _propertiesLoaded = True
                    End If
                End SyncLock
                Dim _result As New ObjectPropertyCollection
                For Each _prop As ObjectProperty In _properties.Values
                    ' A property is kept if it has a definition or its name is in KeyFields.
                    ' KeyFields is evaluated once per property, and each evaluation rebuilds the
                    ' list from Keys. ArrayList.Contains uses Equals, so this name match is
                    ' case-sensitive.
                    If _prop.HasDefinition OrElse KeyFields.Contains(_prop.Name) Then
                        _result.Add(_prop)
                    End If
                Next
                Return _result
            Catch ex As Exception
                Throw New LocalizedException(ex, My.Resources.objectConfigErrors.ErrorLoadingProperties, LocalizedException.SeverityTypes.Severe, Nothing)
            End Try
        End Get
    End Property

    Public ReadOnly Property DataViews As ObjectDataViewCollection
        Get
            Try
                ' Unlike Properties, the flag here is set inside loadDataViews itself, after every
                ' view is added. A failed load leaves it False, so the next access retries.
                SyncLock _mutex_views
                    If Not _viewsLoaded Then
                        loadDataViews()
                    End If
                End SyncLock
                Return _dataViews
            Catch ex As Exception
                Throw New LocalizedException(ex, My.Resources.objectConfigErrors.ErrorGetDataViews, LocalizedException.SeverityTypes.Severe, Nothing)
            End Try
        End Get
    End Property

    Public ReadOnly Property GridViews As ObjectDataViewCollection
        Get
            Try
                Dim _gridViews As New ObjectDataViewCollection
                ' Reads through DataViews so the views are loaded first, then keeps those marked
                ' ShowAsGrid. A new collection is built on every call.
                For Each _view As ObjectDataViewSettings In DataViews.Values
                    If _view.ShowAsGrid Then
                        _gridViews.Add(_view)
                    End If
                Next
                Return _gridViews
            Catch ex As Exception
                Throw New LocalizedException(ex, My.Resources.objectConfigErrors.ErrorGetGridViews, LocalizedException.SeverityTypes.Severe, Nothing)
            End Try
        End Get
    End Property

    Public ReadOnly Property Templates As TemplatesCollection
        Get
            Try
                Dim _cultureId As String
                ' The culture comes from the identity of the current user. With a mock context, no
                ' context or no identity, the default culture resource is used. OrElse stops at
                ' the first true test, so getIdentity is reached only when a real context exists.
                If HttpContextManager.IsMockContext OrElse HttpContextManager.Current Is Nothing OrElse OBRIVIA.Utilities.General.Security.getIdentity(HttpContextManager.Current.User) Is Nothing Then
                    _cultureId = My.Resources.constants.defaultCultureId
                Else
                    _cultureId = OBRIVIA.Utilities.General.Security.getIdentity(HttpContextManager.Current.User).GetCultureId()
                End If
                ' Templates are cached per culture. Each culture is loaded once, and other
                ' cultures already cached stay in place.
                SyncLock _mutex_templates
                    If Not _templates.Contains(_cultureId) Then
                        loadTemplates(_cultureId)
                    End If
                End SyncLock
                ' The cast expects a TemplatesCollection under the culture key, which is the only
                ' kind of item loadTemplates adds.
                Return CType(_templates(_cultureId), TemplatesCollection)
            Catch ex As Exception
                Throw New LocalizedException(ex, My.Resources.objectConfigErrors.ErrorGetTemplates, LocalizedException.SeverityTypes.Severe, Nothing)
            End Try
        End Get
    End Property

    Public ReadOnly Property RelatedObjects As ObjectRelationsSettingsCollection
        Get
            Try
                ' Same pattern as Properties: the flag is set only after a load that did not
                ' throw, so a failure is retried on the next access.
                SyncLock _mutex_relatedobjects
                    If Not _relatedObjectsLoaded Then
                        loadRelatedObjects()
                        _relatedObjectsLoaded = True
                    End If
                End SyncLock
                Return _relatedObjects
            Catch ex As Exception
                Throw New LocalizedException(ex, My.Resources.objectConfigErrors.ErrorGetRelatedObjects, LocalizedException.SeverityTypes.Severe, Nothing)
            End Try
        End Get
    End Property

    Public ReadOnly Property RelatedBy As ObjectRelationsSettingsCollection
        Get
            Try
                ' Mirrors RelatedObjects for relations queried with this object as the parent,
                ' with its own lock and flag.
                SyncLock _mutex_relatedby
                    If Not _relatedFromLoaded Then
                        loadRelatedBy()
                        _relatedFromLoaded = True
                    End If
                End SyncLock
                Return _relatedFrom
            Catch ex As Exception
                Throw New LocalizedException(ex, My.Resources.objectConfigErrors.ErrorGetRelatedBy, LocalizedException.SeverityTypes.Severe, Nothing)
            End Try
        End Get
    End Property

    Public ReadOnly Property Fields As FieldSettingsCollection
        Get
            Try
                ' Uses the count instead of a flag. A table whose schema yields no fields is
                ' therefore queried again on every access, and ReloadFields can force a fresh load
                ' by emptying the collection.
                SyncLock _mutex_fields
                    If _fields.Count <= 0 Then
                        loadFieldsSchema()
                    End If
                End SyncLock
                Return _fields
            Catch ex As Exception
                Throw New LocalizedException(ex, My.Resources.objectConfigErrors.ErrorGetFields, LocalizedException.SeverityTypes.Severe, Nothing)
            End Try
        End Get
    End Property

    Public ReadOnly Property ProcessCollection As ObjectProcessCollection
        Get
            Try
                ' loadProcesses sets _processesLoaded itself, only after every row has been added.
                SyncLock _mutex_processes
                    If Not _processesLoaded Then
                        loadProcesses()
                    End If
                End SyncLock
                Return _processes
            Catch ex As Exception
                Throw New LocalizedException(ex, My.Resources.objectConfigErrors.ErrorGetProcesses, LocalizedException.SeverityTypes.Severe, Nothing)
            End Try
        End Get
    End Property

    Public ReadOnly Property ReportCollection As ObjectReportCollection
        Get
            Try
                ' loadReportProcesses sets _reportsLoaded itself. It clears the collection first,
                ' so a failed load leaves it empty until the next access retries.
                SyncLock _mutex_reports
                    If Not _reportsLoaded Then
                        loadReportProcesses()
                    End If
                End SyncLock
                Return _reports
            Catch ex As Exception
                Throw New LocalizedException(ex, My.Resources.objectConfigErrors.ErrorGetReports, LocalizedException.SeverityTypes.Severe, Nothing)
            End Try
        End Get
    End Property

    Public ReadOnly Property Keys As FieldSettingsCollection
        Get
            ' With no _fieldsToLoad, the keys are the fields flagged Key whose table is the main
            ' table, compared without case. Key columns of additional tables are left out. With
            ' _fieldsToLoad set, the listed fields are the keys whatever their Key flag says.
            ' Either way, a new collection is built on every call.
            If Util.IsBlank(_fieldsToLoad) Then
                Dim _keys As New FieldSettingsCollection
                For Each _field As FieldSettings In Fields.Values
                    If _field.Key And _field.TableName = TableName Then
                        _keys.Add(_field)
                    End If
                Next
                Return _keys
            Else
                Return ViewKeys
            End If
        End Get
    End Property

    Public ReadOnly Property KeyFields As ArrayList
        Get
            ' The field names of Keys, in the order Keys returns them. The list is rebuilt on
            ' every call, so repeated use also rebuilds Keys.
            Dim _keyFields As New ArrayList
            For Each _field As FieldSettings In Keys.Values
                _keyFields.Add(_field.FieldName)
            Next
            Return _keyFields
        End Get
    End Property

    Public ReadOnly Property AdditionalTables As ObjectAdditionalTablesCollection
        Get
            Return _additionalTables
        End Get
    End Property

#End Region

#Region " Methods "

    ''' <summary>
    ''' Gets the basic config object without all the other server entities. 
    ''' It throws and exception otherwise.
    ''' </summary>
    Public Function getObjBasicConfig() As ObjBasicConfig
        ' Copies by reflection. For each public property of ObjBasicConfig, it reads the property
        ' with the same name on this object's runtime type. A name with no match here makes
        ' GetProperty return Nothing and GetValue throw, which surfaces as the wrapped error.
        ' Reading lazy properties this way can start database loads.
        Try
            Dim _basic As New ObjBasicConfig
            For Each prop As System.Reflection.PropertyInfo In _basic.GetType.GetProperties
                prop.SetValue(_basic, Me.GetType.GetProperty(prop.Name).GetValue(Me))
            Next
            Return _basic
        Catch ex As Exception
            Throw New LocalizedException(ex, My.Resources.objectConfigErrors.ErrorGetBasic, LocalizedException.SeverityTypes.Severe, Nothing)
        End Try
    End Function

    ''' <summary>
    ''' Returns the search settings of the object translated.
    ''' </summary>
    ''' <param name="UserSecurity"></param>
    Public Function SearchSettings(ByVal UserSecurity As UserSecurityConfig) As SearchSettingsCollection
        Try
            ' The cached settings are reused after the first load whatever UserSecurity is passed,
            ' so later calls get the same settings. The flag is set even when the load found no
            ' searches, so an empty result is not queried again.
            SyncLock _mutex_searchsettings
                If Not _searchSettingsLoaded Then
                    loadSearchSettings(UserSecurity)
                    _searchSettingsLoaded = True
                End If
            End SyncLock
            ' A non-empty cache is returned through translateSearchSettings on every call, so the
            ' cache keeps the names and labels as loaded. An empty cache is returned as it is.
            If _searchSettings.Count > 0 Then
                Return translateSearchSettings(_searchSettings)
            End If
            Return _searchSettings
        Catch ex As Exception
            Throw New LocalizedException(ex, My.Resources.objectConfigErrors.ErrorGetSearchSettings, LocalizedException.SeverityTypes.Severe, Nothing)
        End Try
    End Function

    ''' <summary>
    ''' Returns a translated copy of the search settings.
    ''' </summary>
    Private Function translateSearchSettings(ByVal aSearchSettings As SearchSettingsCollection) As SearchSettingsCollection
        ' Translates each search name in the Searches area and each property label in the
        ' Properties area. The writes go into the collection returned by Clone. OriginalLabel, set
        ' at load, still holds the untranslated label.
        Dim _translator As New Translator
        Dim _translated As SearchSettingsCollection = aSearchSettings.Clone()
        For Each _search As KeyValuePair(Of String, SearchSettings) In _translated
            _search.Value.Name = _translator.Translate(_search.Value.Name, eTranslation_Areas.Searches)
            For Each _searchProp As KeyValuePair(Of String, SearchProperty) In _search.Value.Properties
                _searchProp.Value.Label = _translator.Translate(_searchProp.Value.Label, eTranslation_Areas.Properties)
            Next
        Next
        Return _translated
    End Function

    ''' <summary>
    ''' Indicates whether the object given is this object or its parent or child.
    ''' </summary>
    Public Function AreParents(ByVal ObjectNameCompare As String) As Boolean
        ' Blank input never matches. A collection matches its own name or its default child, and
        ' an entity matches its own name or its parent. For example, an entity Order with parent
        ' Orders matches "ORDER" and "orders", since both sides are lowercased. The second test
        ' runs only when the first fails, and it throws if DefaultChild or ParentName is Nothing.
        If Util.IsBlank(ObjectNameCompare) Then
            Return False
        Else
            If IsCollection Then
                If ObjectName.ToLower = ObjectNameCompare.ToLower OrElse DefaultChild.ToLower = ObjectNameCompare.ToLower Then
                    Return True
                End If
            Else
                If ObjectName.ToLower = ObjectNameCompare.ToLower OrElse ParentName.ToLower = ObjectNameCompare.ToLower Then
                    Return True
                End If
            End If
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns the list of fields of the main table.
    ''' </summary>
    Public Function FieldsString() As String
        ' Shortcut for the main table's column list; the SQL property uses it.
        Return FieldsString(_tableName)
    End Function

    ''' <summary>
    ''' Returns the list of fields of a table.
    ''' </summary>
    ''' <param name="aTable"></param>
    Public Function FieldsString(ByVal aTable As String) As String
        Try
            SyncLock _mutex_fieldstring
                ' A cached list is returned from inside the lock. Otherwise procFieldsString
                ' builds and stores the list, and the read at the end of the method returns it.
                ' Contains and the indexer use the BaseCollection's own key matching.
                If _fieldsString.Keys.Contains(aTable) Then
                    Return _fieldsString(aTable).ToString
                Else
                    'Load Tables
                    procFieldsString(aTable)
                End If
            End SyncLock
        Catch ex As Exception
            ' Failures from procFieldsString are wrapped again here with the table name in upper
            ' case.
            Throw New LocalizedException(ex, My.Resources.objectConfigErrors.ErrorFieldStringDemand, aTable.ToUpper)
        End Try

        Return _fieldsString(aTable).ToString
    End Function

    ''' <summary>
    ''' Populates the object property collection out of the DB.
    ''' </summary>
    Private Sub loadProperties()
        'Declare variables
        Dim _field As FieldSettings = Nothing

        ' Starts from an empty collection, so a retry after a failed load does not keep half-built
        ' properties.
        _properties.Clear()

        Try
            'Load fields of the description table
            Dim aux_i As Integer = 0
            ' First pass: one default property per schema field. The properties are stacked one
            ' per row: Y is the field's position in Fields, X is 0, the width is 12, the height is
            ' 1 and the label is the column name. Reading Fields may load the schema first.
            For Each _field In Fields.Values
                Dim _property As New ObjectProperty
                With _property
                    ._objectName = ObjectName
                    ._positionY = aux_i
                    ._positionX = 0
                    ._width = 12
                    ._height = 1
                    ._name = _field.FieldName
                    ._dataType = _field.FieldType
                    .SQLDataType = _field.DataTypeSQL
                    ' The control type is derived from the field's .NET type by resolveTypeId, and
                    ' may be replaced later by a configured value.
                    ._ControlType = resolveTypeId(_field)
                    ._label = _field.FieldName
                    ' Only string fields get a character limit, taken from the schema length;
                    ' every other type gets 0. For example, a string column of length 50 gives 50,
                    ' and an Int32 column gives 0.
                    ._MaxNumOfChars = CInt(IIf(_field.FieldType.Name = Megadesk.SqlOptions.TypeNameString, _field.Length, 0))
                    ' IgnoreDBRequired discards the schema's nullability, so nothing is required.
                    If IgnoreDBRequired Then
                        ._IsRequired = False
                    Else
                        ' Identity columns keep the property's own required default. Any other
                        ' column is required exactly when it does not allow nulls.
                        If Not _field.Identity Then
                            ._IsRequired = Not _field.AllowsNulls
                        End If
                    End If
                    ._TableName = _field.TableName
                    ' Schema-derived properties start unlocked. Properties that exist only in the
                    ' configuration rows are created locked below.
                    ._locked = False
                End With
                _properties.Add(_property)
                aux_i += 1
            Next
        Catch ex As Exception
            ' _field still holds the field being processed, so the error names both the object and
            ' that column.
            Throw New LocalizedException(ex, My.Resources.objectConfigErrors.ErrorLoadingProperties_specific1, _objectName, _field.FieldName.ToString())
        End Try

        ' Second pass: configuration rows from the objects database update the schema-derived
        ' properties and add new ones. This DataManager is closed in the Finally below and is also
        ' handed to loadDependencies.
        Dim _dm As DataManager = New DataManager(My.Resources.constants.OBRIVIA_OBJECTS, False, Nothing)
        Dim _criteria As BaseCollection = New BaseCollection
        Dim _dt As New DataTable
        Dim _rowPropertyName As String = Megadesk.staticValues.empty

        Try
            'Add here additional table's properties
            _criteria.Add(Megadesk.StandardColumn.ObjectName, _objectName)
            ' If the procedure reports failure, no row is applied and no dependency is loaded, so
            ' the properties from the first pass are what Properties returns.
            If _dm.ExecuteStoredResult(Tables.procedures.LoadProperties, _criteria, _dt) Then
                'Declare thypified variables
                Dim rw As DataRow
                Dim _propertyName As String
                Dim _current As ObjectProperty

                For Each rw In _dt.Rows
                    'Search the property indicated
                    _propertyName = CStr(rw(Megadesk.StandardColumn.PropertyName))
                    ' A configured name with no matching column becomes a new locked property. Its
                    ' data type comes from the configured type id through resolveDataType. Its
                    ' required value starts from the ObjectProperty default.
                    If Not _properties.Contains(_propertyName) Then
                        Dim _newProperty As New ObjectProperty
                        _newProperty.ObjectName = ObjectName
                        _newProperty.Name = _propertyName
                        _newProperty._locked = True
                        _newProperty._dataType = resolveDataType(rw(Megadesk.StandardColumn.TypeId).ToString)
                        _properties.Add(_propertyName, _newProperty)
                    End If
                    ' _rowPropertyName, set on the next line, carries the current row's property
                    ' name into the error message in the Catch.
                    _current = _properties(_propertyName)
                    With _current
                        'Loads Primary Attributes
                        _rowPropertyName = rw(Megadesk.StandardColumn.PropertyName).ToString
                        ._name = _rowPropertyName
                        ' Row values replace the first-pass defaults for position, size,
                        ' visibility, control type and label. CInt and CBool throw on DBNull, so
                        ' these columns must not be null.
                        ._positionX = CInt(rw(Megadesk.StandardColumn.PositionX))
                        ._positionY = CInt(rw(Megadesk.StandardColumn.PositionY))
                        ._width = CInt(rw(Megadesk.StandardColumn.Width))
                        ._height = CInt(rw(Megadesk.StandardColumn.Height))
                        ._hide = CBool(rw(Megadesk.StandardColumn.Hide))
                        ._ControlType = rw(Megadesk.StandardColumn.TypeId).ToString
                        ._FormatString = rw(Megadesk.StandardColumn.Format).ToString
                        ._LabelStyle = rw(Megadesk.StandardColumn.CaptionStyle).ToString
                        ._SQlSentence = rw(Megadesk.StandardColumn.ComboSentence).ToString
                        ._SQLEditSentence = rw(Megadesk.StandardColumn.ComboEditSentence).ToString
                        ._SQLFilter = rw(Megadesk.StandardColumn.ComboFilter).ToString
                        ' An optional column is read only when the result set contains it, so a
                        ' result set without it still loads.
                        If rw.Table.Columns.Contains(Megadesk.StandardColumn.Decimals) Then
                            ._DecimalPlaces = rw(Megadesk.StandardColumn.Decimals).ToString
                        End If
                        ._defaultValue = rw(Megadesk.StandardColumn.DefaultValue).ToString
                        ._whereSentence = rw(Megadesk.StandardColumn.WhereSentence).ToString
                        ._label = rw(Megadesk.StandardColumn.Label).ToString
                        ._hasDefinition = CBool(rw(Megadesk.StandardColumn.HasDefinition))
                        ._RegExp = rw(Megadesk.StandardColumn.RegEx).ToString
                        ._locked = CBool(rw(Megadesk.StandardColumn.Locked))
                        ._mask = rw(Megadesk.StandardColumn.Mask).ToString
                        ._cssClass = rw(Megadesk.StandardColumn.CssClass).ToString
                        ._IconClass = rw(Megadesk.StandardColumn.IconName).ToString
                        ._SQLValueField = rw(Megadesk.StandardColumn.SQLValueField).ToString
                        ._SQLDisplayField = rw(Megadesk.StandardColumn.SQLDisplayField).ToString
                        ._Separator = rw(Megadesk.StandardColumn.Separator).ToString
                        ._helpId = rw(Megadesk.StandardColumn.HelpId).ToString
                        ._connStringId = rw(Megadesk.StandardColumn.ConnStringId).ToString
                        ' A locked key property is never required. Otherwise, a Required value of
                        ' True forces required, and False keeps what the schema pass set. For
                        ' example, a nullable column configured as Required becomes required, and
                        ' a non-null column configured as not Required stays required. The test
                        ' uses the Locked value assigned a few lines above, so that assignment
                        ' must stay before it.
                        If _current.Locked AndAlso Keys.Contains(_current.Name) Then
                            ._IsRequired = False
                        Else
                            ._IsRequired = CBool(IIf(CBool(rw(Megadesk.StandardColumn.Required)), True, ._IsRequired))
                        End If
                        ._placeHolder = rw(Megadesk.StandardColumn.PlaceHolder).ToString
                        ._sqlValidator = rw(Megadesk.StandardColumn.SQLValidator).ToString
                        ._validatorMessage = rw(Megadesk.StandardColumn.ValidatorMessage).ToString
                        ._onChangeJsFunction = rw(Megadesk.StandardColumn.OnChangeJsFunction).ToString
                        ._OnChangeProcessName = rw(LNG.pfletTbConfigObjectPropertyColOnChangeProcess).ToString
                        ._style = rw(Megadesk.StandardColumn.Style).ToString
                        ._connStringId = rw(Megadesk.StandardColumn.ConnStringId).ToString
                        ._webComponent = rw(Megadesk.StandardColumn.WebComponent).ToString
                        'Make the import procress always editable.
                        ' Import properties get a definition and are never required, which
                        ' overrides both the schema and the Required value set above. This
                        ' block must therefore stay after the required logic.
                        If CBool(rw(Megadesk.StandardColumn.isImport).ToString()) Then
                            ._hasDefinition = True
                            ._IsRequired = False
                        End If

                        'Additional configurations
                        ._objectName = _objectName

                        'Fills the type if not filled.
                        If Util.IsBlank(._dataType) Then
                            ._dataType = GetType(String)
                        End If

                        'Fills the type id if not filled.
                        If Util.IsBlank(._ControlType) Then
                            ._ControlType = Megadesk.staticValues.defaultTypeId
                        End If

                        'Fills the tablename if not filled.
                        If Util.IsBlank(._TableName) Then
                            ._TableName = TableName
                        End If

                        'Fills the connStringId if not filled.
                        If Util.IsBlank(._connStringId) Then
                            ._connStringId = ConnStringId
                        End If

                        ' These optional values are applied only when the column exists and is not
                        ' blank. A missing or blank value keeps whatever the property already had.
                        If rw.Table.Columns.Contains(Megadesk.StandardColumn.DropDownRows) AndAlso Not Util.IsBlank(rw(Megadesk.StandardColumn.DropDownRows).ToString) Then
                            .DropDownRows = CInt(rw(Megadesk.StandardColumn.DropDownRows))
                        End If

                        If rw.Table.Columns.Contains(Megadesk.StandardColumn.MinValue) AndAlso Not Util.IsBlank(rw(Megadesk.StandardColumn.MinValue)) Then
                            ._minValue = CInt(rw(Megadesk.StandardColumn.MinValue))
                        End If

                        If rw.Table.Columns.Contains(Megadesk.StandardColumn.MaxValue) AndAlso Not Util.IsBlank(rw(Megadesk.StandardColumn.MaxValue)) Then
                            ._maxValue = CInt(rw(Megadesk.StandardColumn.MaxValue))
                        End If

                        ' A configured maximum length overrides the schema length from the first
                        ' pass. For example, a string column of length 100 configured with 20 ends
                        ' at 20.
                        If rw.Table.Columns.Contains(Megadesk.StandardColumn.MaxLength) AndAlso Not Util.IsBlank(rw(Megadesk.StandardColumn.MaxLength)) Then
                            ._MaxNumOfChars = CInt(rw(Megadesk.StandardColumn.MaxLength))
                        End If

                        ' This column is checked only for presence, not for blank, so a null value
                        ' in it makes CBool throw and fails the load.
                        If rw.Table.Columns.Contains(Megadesk.StandardColumn.IsFunctionName) Then
                            ._IsFunction = CBool(rw(Megadesk.StandardColumn.IsFunctionName))
                        End If

                        If rw.Table.Columns.Contains(Megadesk.StandardColumn.CleanOnChange) AndAlso Not Util.IsBlank(rw(Megadesk.StandardColumn.CleanOnChange)) Then
                            ._CascadeDependencies = CBool(rw(Megadesk.StandardColumn.CleanOnChange))
                        End If
                    End With
                Next
                ' Dependencies are loaded with the same open DataManager, after every configured
                ' property exists, because loadDependencies looks up both ends of each dependency
                ' in _properties.
                loadDependencies(_dm, ObjectName)
            End If
        Catch ex As Exception
            ' _rowPropertyName names the row that failed. If the failure came before the first
            ' row, it still holds its initial value.
            Throw New LocalizedException(ex, My.Resources.objectConfigErrors.ErrorLoadingProperties_specific2, ObjectName, _rowPropertyName)
        Finally
            _dt = Nothing
            If _dm IsNot Nothing Then _dm.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Loads the search settings of the object and their properties.
    ''' </summary>
    Private Sub loadSearchSettings(ByVal UserSecurity As UserSecurityConfig)
        Dim _dtAux As New DataTable
        Dim _result As SearchSettingsCollection
        Dim _ds As DataSet
        Dim _criteria As BaseCollection
        Dim _objectToCompare As String
        Dim _dvProps As DataView
        Dim _dvDeps As DataView
        Dim _dm As DataManager = Nothing

        Try
            _result = New SearchSettingsCollection
            _dm = New DataManager(My.Resources.constants.OBRIVIA_OBJECTS, False, Nothing)
            _ds = New DataSet
            ' A collection searches under its own name. An entity searches under its parent's
            ' name, so its searches are the ones stored for that parent.
            If _isCollection Then
                _criteria = New BaseCollection From {{Megadesk.StandardColumn.SearchObjectName, _objectName}}
            Else
                _criteria = New BaseCollection From {{Megadesk.StandardColumn.SearchObjectName, _parentName}}
            End If
            ' Search properties are matched against the entity side: the default child for a
            ' collection, or the object itself for an entity.
            _objectToCompare = If(_isCollection, _defaultChild, _objectName)

            ' Needs both a successful call and at least one row in the searches table. Otherwise
            ' _searchSettings is left as it was, and SearchSettings still marks it loaded.
            If _dm.ExecuteStoredResult(Tables.procedures.LoadSearchSettings, _criteria, _ds, My.Resources.constants.searchTables) AndAlso _ds.Tables(My.Resources.constants.searches).Rows.Count > 0 Then
                Dim _translator As New Translator
                _dvProps = New DataView(_ds.Tables(My.Resources.constants.searchProperties))
                _dvDeps = New DataView(_ds.Tables(My.Resources.constants.searchDependencies))

                For Each _row As DataRow In _ds.Tables(My.Resources.constants.searches).Rows
                    Dim _search As New SearchSettings With {
                        .SearchId = _row(Megadesk.StandardColumn.SearchId).ToString,
                        .Name = _row(Megadesk.StandardColumn.SearchName).ToString,
                        .IsDefault = CBool(_row(Megadesk.StandardColumn.isDefault)),
                        .Type = _row(Megadesk.StandardColumn.SearchType).ToString,
                        .ObjectName = _row(Megadesk.StandardColumn.ObjectName).ToString,
                        .Generic = CBool(_row(Megadesk.StandardColumn.Generic)),
                        .Properties = New SearchPropertyCollection}

                    ' Narrows the properties view to the current search, using the resource filter
                    ' format with the search id.
                    _dvProps.RowFilter = String.Format(My.Resources.constants.searchIdFilter, _search.SearchId)
                    ' Search properties are keyed by position as text, "0", "1" and so on, in the
                    ' view's order, not by name.
                    Dim _idx As Integer = 0
                    For Each _rowProp As DataRowView In _dvProps
                        Dim _searchProp As New SearchProperty With {
                            .ObjectName = _rowProp(Megadesk.StandardColumn.ObjectName).ToString,
                            .Label = _rowProp(Megadesk.StandardColumn.Label).ToString,
                            .OriginalLabel = _rowProp(Megadesk.StandardColumn.Label).ToString,
                            .ObjectPath = _rowProp(Megadesk.StandardColumn.ObjectPath).ToString,
                            .Order = CInt(_rowProp(Megadesk.StandardColumn.Order)),
                            .PropertyName = _rowProp(Megadesk.StandardColumn.PropertyName).ToString,
                            .Type = _rowProp(Megadesk.StandardColumn.ControlType).ToString,
                            .WebComponent = _rowProp(Megadesk.StandardColumn.WebComponent).ToString,
                            .Size = CInt(_rowProp(Megadesk.StandardColumn.Size))}

                        ' A search property is linked to an object property only when _properties
                        ' already holds that name and the row's object name equals the compared
                        ' object exactly; String.Equals is case-sensitive. _properties is read
                        ' directly without starting a load, so the link is made only if Properties
                        ' was read first. Otherwise Config is Nothing.
                        If _properties.Contains(_searchProp.PropertyName) AndAlso _searchProp.ObjectName.Equals(_objectToCompare) Then
                            _searchProp.Config = _properties(_searchProp.PropertyName)
                        Else
                            _searchProp.Config = Nothing
                        End If

                        ' Narrows the dependency view to rows for this search, property and
                        ' object, using the resource filter format.
                        _dvDeps.RowFilter = String.Format(My.Resources.constants.searchDependencyFilter, _search.SearchId, _searchProp.PropertyName, _searchProp.ObjectName)
                        For Each _rowDep As DataRowView In _dvDeps
                            ' A dependency row whose property is this property is stored as an
                            ' outgoing entry in DependingFilterProperties. Any other row is stored
                            ' in DependingFilterFrom, with the row's property as PropertyName and
                            ' this property as DependantPropertyName. In both cases, a blank
                            ' connection id falls back to the object's ConnStringId.
                            If _rowDep(Megadesk.StandardColumn.PropertyName).ToString.Equals(_searchProp.PropertyName) Then
                                Dim _dependency As New ObjectDependantFilterProperty
                                _dependency.ObjectName = _searchProp.ObjectName
                                _dependency.PropertyName = _searchProp.PropertyName
                                _dependency.DependantPropertyName = _rowDep(Megadesk.StandardColumn.DependantPropertyName).ToString
                                _dependency.DependantObjectName = _rowDep(Megadesk.StandardColumn.DependantObjectName).ToString
                                _dependency.SQLComboSentence = _rowDep(Megadesk.StandardColumn.SQLComboSentence).ToString
                                _dependency.SQLComboFilter = _rowDep(Megadesk.StandardColumn.SQLComboFilter).ToString
                                _dependency.ConnStringId = If(Util.IsBlank(_rowDep(Megadesk.StandardColumn.ConnStringId).ToString), ConnStringId, _rowDep(Megadesk.StandardColumn.ConnStringId).ToString)
                                _searchProp.DependingFilterProperties.Add(_dependency)
                            Else
                                Dim _dependencyFrom As New ObjectDependantFilterProperty
                                _dependencyFrom.ObjectName = _rowDep(Megadesk.StandardColumn.ObjectName).ToString
                                _dependencyFrom.PropertyName = _rowDep(Megadesk.StandardColumn.PropertyName).ToString
                                _dependencyFrom.DependantPropertyName = _searchProp.PropertyName
                                _dependencyFrom.DependantObjectName = _searchProp.ObjectName
                                _dependencyFrom.SQLComboSentence = _rowDep(Megadesk.StandardColumn.SQLComboSentence).ToString
                                _dependencyFrom.SQLComboFilter = _rowDep(Megadesk.StandardColumn.SQLComboFilter).ToString
                                _dependencyFrom.ConnStringId = If(Util.IsBlank(_rowDep(Megadesk.StandardColumn.ConnStringId).ToString), ConnStringId, _rowDep(Megadesk.StandardColumn.ConnStringId).ToString)
                                _searchProp.DependingFilterFrom.Add(_dependencyFrom)
                            End If
                        Next
                        _search.Properties.Add(_idx.ToString, _searchProp)
                        _idx += 1
                    Next
                    ' Searches are keyed by search id.
                    _result.Add(_search.SearchId, _search)
                Next
                ' The new collection replaces the cache only after every search has been built, so
                ' a failure partway through leaves the previous settings in place.
                _searchSettings = _result
            End If
        Catch ex As Exception
            Throw New LocalizedException(ex, My.Resources.objectConfigErrors.ErrorLoadingSearchSettings, _objectName)
        Finally
            _dtAux.Dispose()
            If _dm IsNot Nothing Then _dm.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Loads the dependencies between the properties of the object.
    ''' </summary>
    Private Sub loadDependencies(ByVal aDm As DataManager, ByVal aObjectName As String)
        ' Uses the DataManager passed in and does not close it; loadProperties closes it after
        ' this returns. The query uses _objectName, while aObjectName appears only in error
        ' messages.
        Dim _criteria As New BaseCollection
        Dim _dt As New DataTable
        Dim _dependency As ObjectDependantProperty
        Dim _reverse As ObjectDependantProperty

        Try
            _dependency = New ObjectDependantProperty
            _reverse = New ObjectDependantProperty
            _criteria.Add(Megadesk.StandardColumn.ObjectName, _objectName)
            If aDm.ExecuteStoredResult(Tables.procedures.LoadDependencies, _criteria, _dt) Then
                For Each rw As DataRow In _dt.Rows
                    Dim _propertyName As String = rw(Megadesk.StandardColumn.PropertyName).ToString
                    ' Each row adds a forward entry to the row's property and a cloned reverse
                    ' entry to the dependant property, with the two names swapped. For example, a
                    ' row from Country to City adds an entry to Country's depending properties and
                    ' one to City's depending-from list.
                    If _properties.Contains(_propertyName) Then
                        _dependency = New ObjectDependantProperty
                        _dependency.ConnStringId = rw(Megadesk.StandardColumn.ConnStringId).ToString
                        _dependency.ObjectName = rw(Megadesk.StandardColumn.ObjectName).ToString
                        _dependency.PropertyName = _propertyName
                        _dependency.SQLValue = rw(Megadesk.StandardColumn.SQLValue).ToString
                        _dependency.SQLComboSentence = rw(Megadesk.StandardColumn.SQLComboSentence).ToString
                        _dependency.SQLComboFilter = rw(Megadesk.StandardColumn.SQLComboFilter).ToString
                        _dependency.SQLEnabled = rw(Megadesk.StandardColumn.sqlEnabled).ToString
                        _dependency.EnabledValues = rw(Megadesk.StandardColumn.enabledvalues).ToString
                        _dependency.DisabledValues = rw(Megadesk.StandardColumn.disabledValues).ToString
                        _dependency.SQLVisible = rw(Megadesk.StandardColumn.SQLVisible).ToString
                        _dependency.VisibleValues = rw(Megadesk.StandardColumn.VisibleValues).ToString
                        _dependency.HiddenValues = rw(Megadesk.StandardColumn.HiddenValues).ToString
                        _dependency.SQLClass = rw(Megadesk.StandardColumn.SQLClass).ToString
                        _dependency.SQLRequired = rw(Megadesk.StandardColumn.SQLRequired).ToString
                        _dependency.RequiredValues = rw(Megadesk.StandardColumn.RequiredValues).ToString
                        _dependency.NotRequiredValues = rw(Megadesk.StandardColumn.NotRequiredValues).ToString
                        _dependency.PropertyValue = rw(Megadesk.StandardColumn.PropertyValue).ToString
                        _dependency.CusPropName = rw(Megadesk.StandardColumn.CusPropName).ToString
                        _dependency.SQLCustomProperty = rw(Megadesk.StandardColumn.SQLCustomProperty).ToString
                        ' A blank connection id falls back to the object's connection. This
                        ' happens before the clone below, so the reverse entry inherits the
                        ' fallback.
                        If Util.IsBlank(_dependency.ConnStringId) Then
                            _dependency.ConnStringId = ConnStringId
                        End If
                        _dependency.PropertyName = _propertyName
                        _dependency.DependantPropertyName = rw(Megadesk.StandardColumn.DependantPropertyName).ToString
                        _properties(_dependency.PropertyName)._dependingProperties.Add(_dependency)

                        'Adds the reverse dependency to the dependant property
                        _reverse = New ObjectDependantProperty
                        _reverse.CloneFrom(_dependency)
                        _reverse.PropertyName = rw(Megadesk.StandardColumn.DependantPropertyName).ToString
                        _reverse.DependantPropertyName = _propertyName
                        ' The dependant property must also exist in _properties. Only the source
                        ' property is tested before use.
                        _properties(_reverse.PropertyName)._dependingFrom.Add(_reverse)
                    Else
                        ' A row whose source property is unknown stops the whole load. The Catch
                        ' below wraps it again, and loadProperties wraps it a third time.
                        Throw New LocalizedException(My.Resources.objectConfigErrors.ErrorDependencyProperty, aObjectName, _propertyName)
                    End If
                Next
            End If
        Catch ex As Exception
            Throw New LocalizedException(ex, My.Resources.objectConfigErrors.ErrorLoadingDependencies, aObjectName)
        Finally
            _dt.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Loads the relations between this objects and other ones.
    ''' </summary>
    Private Sub loadRelatedObjects()
        Dim _dm As DataManager = New DataManager(My.Resources.constants.OBRIVIA_OBJECTS, False, Nothing)
        Dim _criteria As New BaseCollection
        Dim _dt As New DataTable
        Try
            'Clears the pre-loaded values
            _relatedObjects.Clear()
            'Adds all the where conditions to get this object´s relations
            _criteria.Add(Megadesk.StandardColumn.parentObjectName, DBNull.Value)
            _criteria.Add(Megadesk.StandardColumn.ObjectName, _objectName)

            'Executes the load and generates the list 
            If _dm.ExecuteStoredResult(Tables.procedures.LoadRelations, _criteria, _dt) Then
                'Declares thypified variables
                For Each rw As DataRow In _dt.Rows
                    Dim _new_relation As New ObjectRelationsSettings
                    With _new_relation
                        ' The row's object name goes to mChildCollection and its parent name to
                        ' mObjectName. loadRelatedBy maps the columns the same way.
                        .mChildCollection = rw(Megadesk.StandardColumn.ObjectName).ToString
                        .mObjectName = rw(Megadesk.StandardColumn.ParentName).ToString
                        .mRelation = rw(Megadesk.StandardColumn.Relation).ToString
                        If rw.Table.Columns.Contains(Megadesk.StandardColumn.sqlEnabled) Then
                            .mSQLEnabled = rw(Megadesk.StandardColumn.sqlEnabled).ToString
                        End If
                        If rw.Table.Columns.Contains(Megadesk.StandardColumn.sqlEnabledDescrip) Then
                            .mSQLEnabledDescrip = rw(Megadesk.StandardColumn.sqlEnabledDescrip).ToString
                        End If
                    End With
                    _relatedObjects.Add(_new_relation)
                Next
            End If
        Catch ex As Exception
            Throw New LocalizedException(ex, My.Resources.objectConfigErrors.ErrorLoadingRelation, ObjectName)
        Finally
            _dt.Dispose()
            _dm.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Load the relations to this table with another ones.
    ''' </summary>
    Private Sub loadRelatedBy()
        Dim _dm As DataManager = New DataManager(My.Resources.constants.OBRIVIA_OBJECTS, False, Nothing)
        Dim _criteria As New BaseCollection
        Dim _dt As New DataTable
        Try
            'Clears the pre-loaded values
            _relatedFrom.Clear()
            'Adds all the where conditions to get this object´s relations
            _criteria.Add(Megadesk.StandardColumn.parentObjectName, Me._objectName)
            _criteria.Add(Megadesk.StandardColumn.ObjectName, DBNull.Value)

            'Executes the load and generates the list 
            If _dm.ExecuteStoredResult(Tables.procedures.LoadRelations, _criteria, _dt) Then
                For Each rw As DataRow In _dt.Rows
                    Dim _new_relation As New ObjectRelationsSettings
                    'Declares thypified variables
                    With _new_relation
                        .mChildCollection = rw(Megadesk.StandardColumn.ObjectName).ToString
                        .mObjectName = rw(Megadesk.StandardColumn.ParentName).ToString
                        .mRelation = rw(Megadesk.StandardColumn.Relation).ToString
                        If rw.Table.Columns.Contains(Megadesk.StandardColumn.sqlEnabled) Then
                            .mSQLEnabled = rw(Megadesk.StandardColumn.sqlEnabled).ToString
                        End If
                        If rw.Table.Columns.Contains(Megadesk.StandardColumn.sqlEnabledDescrip) Then
                            .mSQLEnabledDescrip = rw(Megadesk.StandardColumn.sqlEnabledDescrip).ToString
                        End If
                    End With
                    ' Entries are added with AddParent, whereas loadRelatedObjects uses Add.
                    _relatedFrom.AddParent(_new_relation)
                Next
            End If
        Catch ex As Exception
            Throw New LocalizedException(ex, My.Resources.objectConfigErrors.ErrorLoadingRelatedBy, ObjectName)
        Finally
            _dt.Dispose()
            _dm.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Loads the diferent data views and its properties
    ''' </summary>
    Private Sub loadDataViews()
        'Declare variables
        Dim _dm As DataManager = Nothing
        Dim _View As ObjectDataViewSettings
        Dim _table As String
        Dim _criteria As New BaseCollection
        Dim _ds As New DataSet

        Try
            'Clears the ObjectDataViewCollection
            _dataViews.Clear()

            'Checks if this is a parent object and forces the reading of the children ones
            _table = ObjectName
            ' A collection reads its default child's views, so the collection and its child get
            ' the same views. The same name is used in the property filter below.
            If _isCollection Then _table = DefaultChild

            'Executes a stores procedure that returns all object rows
            _dm = New DataManager(My.Resources.constants.OBRIVIA_OBJECTS, False, Nothing)

            _criteria.Add(Megadesk.StandardColumn.ObjectName, _table)

            ' When the procedure reports failure, its LastException is rethrown and wrapped below,
            ' leaving _viewsLoaded False.
            If _dm.ExecuteStoredResult(Tables.procedures.LoadDataViews, _criteria, _ds, My.Resources.constants.viewsTables) Then
                Dim _dvProps As New DataView(_ds.Tables(My.Resources.constants.props))
                'Declares form variables
                For Each _r As DataRow In _ds.Tables(My.Resources.constants.views).Rows
                    _View = New ObjectDataViewSettings
                    With _View
                        .Name = _r(Megadesk.StandardColumn.viewName).ToString
                        .Description = _r(Megadesk.StandardColumn.Description).ToString
                        .ConnStringId = _r(Megadesk.StandardColumn.ConnStringId).ToString()
                        .SQL = _r(Megadesk.StandardColumn.SQL).ToString
                        .OrderBy = _r(Megadesk.StandardColumn.OrderBy).ToString
                        ' Converting the text to Boolean accepts "True" and "False" in any case,
                        ' and also numeric text, where "0" is False.
                        .NoFilter = CType(_r(Megadesk.StandardColumn.noFilter).ToString, Boolean)
                        ' Inactive is the negation of the active column.
                        .Inactive = CBool(_r(Megadesk.StandardColumn.active)) = False
                        .ShowAsGrid = CBool(_r(Megadesk.StandardColumn.showAsGrid))
                        .IsDefault = CBool(_r(Megadesk.StandardColumn.isDefault))
                        .Properties = New ViewPropertyCollection
                        If _ds.Tables(My.Resources.constants.views).Columns.Contains(Megadesk.StandardColumn.webApiCanView) Then
                            .WebApiCanView = CBool(_r(Megadesk.StandardColumn.webApiCanView))
                        End If
                        If _ds.Tables(My.Resources.constants.views).Columns.Contains(Megadesk.StandardColumn.primaryKeys) Then
                            ' PrimaryKeys holds the pipe-separated list split into names, in
                            ' stored order.
                            .PrimaryKeys = _r(Megadesk.StandardColumn.primaryKeys).ToString.Split("|"c)
                        End If
                        'Loops all the properties and adds them in the object property collection
                        _dvProps.RowFilter = String.Format(My.Resources.constants.objectNameViewNameFilter, _table, _r(Megadesk.StandardColumn.viewName).ToString)
                        ' View properties are keyed by position as text, in the view's order, as
                        ' with search properties.
                        Dim _idx As Integer = 0
                        For Each _rowProp As DataRowView In _dvProps
                            Dim _prop As New ViewProperty
                            'Loads Primary Attributes
                            _prop.ObjectPropertyName = _rowProp(Megadesk.StandardColumn.ObjectPropertyName).ToString
                            _prop.PropertyName = _rowProp(Megadesk.StandardColumn.PropertyName).ToString
                            _prop.ObjectPath = _rowProp(Megadesk.StandardColumn.ObjectPath).ToString
                            _prop.Order = CInt(_rowProp(Megadesk.StandardColumn.Order))
                            _prop.Label = _rowProp(Megadesk.StandardColumn.Label).ToString
                            .Properties.Add(_idx.ToString, _prop)
                            _idx += 1
                        Next
                    End With
                    _dataViews.Add(_View)
                Next
                _viewsLoaded = True
            Else
                Throw _dm.LastException
            End If

        Catch ex As Exception
            Throw New LocalizedException(ex, My.Resources.objectConfigErrors.ErrorLoadingViews, LocalizedException.SeverityTypes.Severe, Nothing)
        Finally
            _ds.Dispose()
            If _dm IsNot Nothing Then _dm.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Loads the templates of a culture
    ''' </summary>
    Private Sub loadTemplates(ByVal cultureId As String)
        'Declare Variables
        Dim _dm As DataManager = Nothing
        Dim _template As Template
        Dim _group As TemplateGroup
        Dim _criteria As New BaseCollection
        Dim dsTmp As New DataSet
        ' This local collection shadows the Templates property inside this method, so every use of
        ' Templates below means the local collection.
        Dim Templates As New TemplatesCollection

        'Clears the templates of the culture
        If _templates.Contains(cultureId) Then _templates.Remove(cultureId)

        Try
            'Executes a stores procedure that returns all object rows
            _dm = New DataManager(My.Resources.constants.OBRIVIA_OBJECTS, False, Nothing)

            ' The criteria hold only the object name; the culture is used here only as the cache
            ' key.
            _criteria.Add(Megadesk.StandardColumn.ObjectName, ObjectName)

            If _dm.ExecuteStoredResult(Tables.procedures.loadTemplates, _criteria, dsTmp, My.Resources.constants.templatesTables) Then
                'Declaring thypified variables
                For Each rwTemplate As DataRow In dsTmp.Tables(My.Resources.constants.templates).Rows
                    _template = New Template
                    With _template
                        .Id = rwTemplate(Megadesk.StandardColumn.Id).ToString
                        .ObjectName = rwTemplate(Megadesk.StandardColumn.ObjectName).ToString
                        .TemplateType = rwTemplate(Megadesk.StandardColumn.TypeId).ToString
                        .Description = rwTemplate(Megadesk.StandardColumn.Description).ToString
                        .Body = rwTemplate(Megadesk.StandardColumn.Body).ToString
                        .DataViewName = rwTemplate(Megadesk.StandardColumn.viewName).ToString
                        .WhereSentence = rwTemplate(Megadesk.StandardColumn.WhereSentence).ToString
                        .Header = rwTemplate(Megadesk.StandardColumn.header).ToString
                        .Footer = rwTemplate(Megadesk.StandardColumn.footer).ToString
                        .Empty = rwTemplate(Megadesk.StandardColumn.empty).ToString
                        .ModuleClass = rwTemplate(Megadesk.StandardColumn.moduleClass).ToString
                        ' CBool on the text requires a Boolean or numeric value; a null column
                        ' gives empty text and makes the conversion throw.
                        .IsDefault = CBool(rwTemplate(Megadesk.StandardColumn.isDefault).ToString)
                        If rwTemplate.Table.Columns.Contains(Megadesk.StandardColumn.UserDefinedGroups) Then
                            .UserDefinedGroups = CBool(rwTemplate(Megadesk.StandardColumn.UserDefinedGroups).ToString)
                        End If
                    End With
                    Templates.Add(_template)
                Next

                'Create the collection of all the groups
                For Each rwGroup As DataRow In dsTmp.Tables(My.Resources.constants.templateGroups).Rows
                    _group = New TemplateGroup
                    With _group
                        .GroupField = rwGroup(Megadesk.StandardColumn.GroupField).ToString
                        .Header = rwGroup(Megadesk.StandardColumn.header).ToString
                        .Footer = rwGroup(Megadesk.StandardColumn.footer).ToString
                        .Order = CInt(rwGroup(Megadesk.StandardColumn.Order))
                        .OrderMode = rwGroup(Megadesk.StandardColumn.orderMode).ToString
                        If rwGroup.Table.Columns.Contains(Megadesk.StandardColumn.Label) Then .Label = rwGroup(Megadesk.StandardColumn.Label).ToString
                        If rwGroup.Table.Columns.Contains(Megadesk.StandardColumn.UserDefault) Then .UserDefault = CBool(rwGroup(Megadesk.StandardColumn.UserDefault).ToString)
                    End With
                    ' Groups are attached by template id, so every group row must refer to an id
                    ' present in the templates table. Each group is added to both Groups and
                    ' GroupList under its group field.
                    Templates(rwGroup(Megadesk.StandardColumn.Id).ToString).Groups.Add(_group.GroupField, _group)
                    Templates(rwGroup(Megadesk.StandardColumn.Id).ToString).GroupList.Add(_group.GroupField, _group)
                Next
                'Adds the Template to the collection
                _templates.Add(Templates, cultureId)
            Else
                Throw _dm.LastException
            End If
        Catch ex As Exception
            Throw New LocalizedException(ex, My.Resources.objectConfigErrors.ErrorLoadingTemplates, _objectName)
        Finally
            dsTmp.Dispose()
            If _dm IsNot Nothing Then _dm.Close()
        End Try
    End Sub
#End Region

#Region "Privates"

    ''' <summary>
    ''' Resets the SW cache
    ''' </summary>
    Public Sub ReloadFields()
        ' Empties the fields and the cached column lists and reloads the schema at once, without
        ' taking the field locks. Properties already built from the old fields are not rebuilt.
        _fields.Clear()
        _fieldsString.Clear()
        loadFieldsSchema()
    End Sub

    ''' <summary>
    ''' reads the database and obtains the field configuration and adds the properties of the generic fields
    ''' </summary>
    Private Sub loadFieldsSchema()
        ' Reads the main table's schema through the object's own connection, not through the
        ' objects database used by the other loaders.
        Dim _dm As DataManager = New DataManager(ConnStringId, False, Nothing)
        Try
            Dim _dt As DataTable = _dm.GetObjectSchema(TableName)
            For Each _r As DataRow In _dt.Rows
                ' Rows flagged as reserved are skipped, and a null flag counts as not reserved.
                ' OrElse keeps CBool from running on DBNull.
                If _r(Megadesk.StandardColumn.reservedInfo).Equals(DBNull.Value) OrElse Not CBool(_r(Megadesk.StandardColumn.reservedInfo)) Then
                    Dim _b_view As Boolean
                    ' Without _fieldsToLoad, the schema's view flag decides. With it, a column is
                    ' viewed only when its name appears in the list, compared without case. For
                    ' example, "id|name" marks the columns ID and Name and no others.
                    If Util.IsBlank(_fieldsToLoad) Then
                        _b_view = CBool(_r(Megadesk.StandardColumn.isColumnToView))
                    Else
                        Dim _arr As String() = _fieldsToLoad.Split("|"c)
                        _b_view = False
                        For j As Integer = 0 To _arr.GetUpperBound(0)
                            If _arr(j).ToLower = _r(Megadesk.StandardColumn.Name).ToString.ToLower Then
                                _b_view = True
                                Exit For
                            End If
                        Next
                    End If
                    Dim _field As New FieldSettings(_dm, _r(Megadesk.StandardColumn.Name).ToString, _b_view, CBool(_r(Megadesk.StandardColumn.isIdentity)), CBool(_r(Megadesk.StandardColumn.allowsNulls).ToString), procType(_r(Megadesk.StandardColumn.DataType)), CBool(_r(Megadesk.StandardColumn.showOnSimpleSearch).ToString), _tableName, CInt(_r(Megadesk.StandardColumn.fieldLength)), CBool(_r(Megadesk.StandardColumn.isMemo)), _dm.GetStandardDbType(CInt(_r(Megadesk.StandardColumn.fieldDataType))), 0, 0)
                    Try
                        ' An existing name keeps its first entry. Any exception from Add is caught
                        ' and ignored, so one column that cannot be added does not stop the
                        ' others.
                        If Not _fields.Contains(_field.FieldName) Then
                            _fields.Add(_field)
                        End If
                    Catch
                        'Do nothing
                    End Try
                End If
            Next
            ' Defaults are applied only after all main columns are present, because loadDefaults
            ' looks up each column in _fields. Additional tables come afterwards and apply their
            ' own defaults.
            loadDefaults(_tableName, _connStringId)

            ' Brings the Additional tables DESCRIPTION
            loadAdditionalTables()

        Catch ex As Exception
            Throw New LocalizedException(ex, My.Resources.objectConfigErrors.ErrorLoadingFields, _objectName.ToUpper)
        Finally
            If _dm IsNot Nothing Then _dm.Close()
        End Try
    End Sub

    ''' <summary>
    ''' looks for the description of every additional table.
    ''' </summary>
    Private Sub loadAdditionalTables()
        Dim _dm As DataManager = Nothing
        Try
            For Each _aOT As ObjectAditionalTableSettings In _additionalTables.Values
                ' One DataManager per additional table, opened on that table's own connection and
                ' closed once its defaults are applied.
                _dm = New DataManager(_aOT.ConnStringId, False, Nothing)
                Dim _dt As DataTable = _dm.GetObjectSchema(_aOT.TableName)
                For Each _r As DataRow In _dt.Rows
                    If _r(Megadesk.StandardColumn.reservedInfo).Equals(DBNull.Value) OrElse Not CBool(_r(Megadesk.StandardColumn.reservedInfo)) Then
                        Dim _b_view As Boolean
                        If Util.IsBlank(_fieldsToLoad) Then
                            _b_view = CBool(_r(Megadesk.StandardColumn.isColumnToView).ToString)
                        Else
                            Dim _arr As String() = _fieldsToLoad.Split("|"c)
                            _b_view = False
                            For j As Integer = 0 To _arr.GetUpperBound(0)
                                If _arr(j).ToLower = _r(Megadesk.StandardColumn.Name).ToString.ToLower Then
                                    _b_view = True
                                    Exit For
                                End If
                            Next
                        End If
                        Dim _field As New FieldSettings(_dm, _r(Megadesk.StandardColumn.Name).ToString, _b_view, CBool(_r(Megadesk.StandardColumn.isIdentity).ToString), CBool(_r(Megadesk.StandardColumn.allowsNulls).ToString), procType(_r(Megadesk.StandardColumn.DataType)), CBool(_r(Megadesk.StandardColumn.showOnSimpleSearch).ToString), _aOT.TableName, CInt(_r(Megadesk.StandardColumn.fieldLength)), CBool(_r(Megadesk.StandardColumn.isMemo)), _dm.GetStandardDbType(CInt(_r(Megadesk.StandardColumn.fieldDataType))), 0, 0)
                        ' A column whose name is already present, such as a key shared with the
                        ' main table, keeps the earlier entry. The main table, or the first table
                        ' to define a name, wins.
                        If Not _fields.Keys.Contains(_field.FieldName) Then
                            _fields.Add(_field)
                        End If
                    End If
                Next
                'Loads the defaults for the additional tables
                loadDefaults(_aOT.TableName, _aOT.ConnStringId)
                _dm.Close()
            Next
        Catch ex As Exception
            ' On failure only the current DataManager is closed; those of earlier tables were
            ' closed as each finished.
            If _dm IsNot Nothing Then _dm.Close()
            Throw New LocalizedException(ex, My.Resources.objectConfigErrors.ErrorLoadingFields, _objectName)
        End Try
    End Sub

    ''' <summary>
    ''' Resolves the type id of a property out of the field type.
    ''' </summary>
    ''' <param name="aField"></param>
    Private Function resolveTypeId(ByVal aField As FieldSettings) As String
        Dim _typeId As String
        ' Maps the field's .NET type name to a control type: Int32 and Int16 to DataTypeInt,
        ' Decimal and Double to DataTypeDecimal, DateTime to DataTypeDate or DataTypeDateTime by
        ' its DbType, and a string whose length equals Integer.MaxValue to DataTypeText. Boolean
        ' maps to DataTypeCheck, and anything else to DataTypeString. For example, a DateTime
        ' column whose DbType is Date gives DataTypeDate.
        If aField.FieldType.Name = Megadesk.SqlOptions.TypeNameInt32 OrElse aField.FieldType.Name = Megadesk.SqlOptions.TypeNameInt16 Then
            _typeId = Megadesk.SqlOptions.DataTypeInt
        ElseIf aField.FieldType.Name = Megadesk.SqlOptions.TypeNameDecimal OrElse aField.FieldType.Name = Megadesk.SqlOptions.TypeNameDouble Then
            _typeId = Megadesk.SqlOptions.DataTypeDecimal
        ElseIf aField.FieldType.Name = Megadesk.SqlOptions.TypeNameDateTime Then
            If aField.DataTypeSQL = DbType.Date Then
                _typeId = Megadesk.SqlOptions.DataTypeDate
            Else
                _typeId = Megadesk.SqlOptions.DataTypeDateTime
            End If
        ElseIf aField.FieldType.Name = Megadesk.SqlOptions.TypeNameString And aField.Length >= Integer.MaxValue Then
            _typeId = Megadesk.SqlOptions.DataTypeText
        ElseIf aField.FieldType.Name = Megadesk.SqlOptions.TypeNameBoolean Then
            _typeId = Megadesk.SqlOptions.DataTypeCheck
        Else
            _typeId = Megadesk.SqlOptions.DataTypeString
        End If
        Return _typeId
    End Function

    ''' <summary>
    ''' Every title resolves a specific data type.
    ''' </summary>
    ''' <param name="aTypeInstruction"></param>
    Private Function resolveDataType(ByVal aTypeInstruction As String) As Type
        Dim _type As Type = GetType(String)

        ' Matches the lowercased text, and the match is also case-insensitive under Option Compare
        ' Text. Date and datetime both give Date; bit, check and boolean all give Boolean. Any id
        ' not listed gives String.
        Select Case aTypeInstruction.ToLower
            Case Megadesk.SqlOptions.DataTypeBoolean
                _type = GetType(Boolean)
            Case Megadesk.SqlOptions.DataTypeDate
                _type = GetType(Date)
            Case Megadesk.SqlOptions.DataTypeDateTime
                _type = GetType(Date)
            Case Megadesk.SqlOptions.DataTypeDecimal
                _type = GetType(Decimal)
            Case Megadesk.SqlOptions.DataTypeBit
                _type = GetType(Boolean)
            Case Megadesk.SqlOptions.DataTypeInt
                _type = GetType(Integer)
            Case Megadesk.SqlOptions.DataTypeCheck
                _type = GetType(Boolean)
        End Select

        Return _type
    End Function

    ''' <summary>
    ''' Processes all parts of the SQL Sentence to group or to enable Key masking
    ''' </summary>
    Public Shared Function _ProcessDefault(ByVal aDefault As String) As String
        Dim filterIndex As Integer
        Dim _filter As String = Megadesk.staticValues.empty

        Try
            'Look for the index
            filterIndex = InStr(aDefault, Megadesk.SqlOptions.Constraint, CompareMethod.Text)

            If filterIndex > 0 Then
                ' When the constraint keyword is found at 1-based position p, the first p + 2
                ' characters are removed: everything before the keyword and its first three
                ' characters. The default keyword is then removed. Brackets, quotes, hashes and
                ' line breaks are trimmed from both ends. For example, "((0))" without either
                ' keyword becomes 0, and "('abc')" becomes abc.
                _filter = Trim(aDefault.Remove(0, filterIndex + 2).Replace(Megadesk.SqlOptions.Default, Megadesk.staticValues.empty).Trim("("c, ")"c, """"c, "#"c, ControlChars.Lf, ControlChars.Cr, "'"c))
            Else
                ' With no constraint keyword, only the default keyword is removed before the same
                ' trimming.
                _filter = Trim(aDefault.Replace(Megadesk.SqlOptions.Default, Megadesk.staticValues.empty).Trim("("c, ")"c, """"c, "#"c, ControlChars.Lf, ControlChars.Cr, "'"c))
            End If

            'Mass out any end with ;
            If _filter.EndsWith(Megadesk.staticValues.semicolon) Then _filter = _filter.TrimEnd(";"c)

            ' A default that equals the NullValue constant after lowercasing becomes the shared
            ' empty value, so the field gets no default.
            If _filter.ToLower = Megadesk.SqlOptions.NullValue Then _filter = Megadesk.staticValues.empty

            'Returns the filter
            Return _filter

        Catch ex As Exception
            Throw New LocalizedException(ex, My.Resources.objectConfigErrors.ErrorGeneratingSql, LocalizedException.SeverityTypes.Severe, Nothing)
        End Try
    End Function

    ''' <summary>
    ''' Prepares the specific string of fields per table.
    ''' </summary>
    ''' <param name="aTable"></param>
    Private Sub procFieldsString(ByVal aTable As String)
        'Declare variables
        Dim _dm As DataManager = Nothing
        Dim _field As FieldSettings

        Try
            'Prepare the string containers
            Dim _fsMain As New StringBuilder
            Dim _fsExt As New StringBuilder

            'Open connection to the original db
            _dm = New DataManager(ConnStringId, False, Nothing)

            'Create flag to test if the table being searched is the original uf it's an extension
            Dim _isExtension As Boolean = CBool(IIf(aTable = _tableName, False, True))

            'Find the primary ons
            Dim _keys As DataTable = _dm.DataTable(String.Concat(My.Resources.constants.primaryKeyKeySQLFilter, aTable.Replace("'", "''"), Megadesk.staticValues.sqlClosecommand))

            'Load the fields
            For Each _field In Fields.Values
                ' For an extension, main-table key fields that also appear in the extension's key
                ' rows go into the extension list, and fields of aTable itself go into the main
                ' list. For the main table only the second branch applies, so every main-table
                ' field is listed.
                If _field.TableName = Me.TableName AndAlso _field.Key AndAlso _isExtension Then
                    'Add the primary keys that are in the table
                    If (_keys.Select(String.Concat(My.Resources.constants.fieldNameKeySQLFilter, _field.FieldName, Megadesk.staticValues.sqlClosecommand)).Count) > 0 Then
                        ' The first name is appended on its own, and later ones with a leading
                        ' comma and space. QuoteName quotes each name for the connection's
                        ' database.
                        If _fsExt.ToString = Megadesk.staticValues.empty Then
                            _fsExt.Append(_dm.QuoteName(_field.FieldName))
                        Else
                            _fsExt.Append(String.Concat(", ", _dm.QuoteName(_field.FieldName)))
                        End If
                    End If
                ElseIf _field.TableName = aTable Then
                    If _fsMain.ToString = Megadesk.staticValues.empty Then
                        _fsMain.Append(_dm.QuoteName(_field.FieldName))
                    Else
                        _fsMain.Append(String.Concat(", ", _dm.QuoteName(_field.FieldName)))
                    End If
                End If
            Next

            'Add extension fields if needed
            If _isExtension Then
                'Add the comma if needed 
                If _fsExt.ToString <> Megadesk.staticValues.empty Then
                    If _fsMain.ToString = Megadesk.staticValues.empty Then
                        _fsMain.Append(_fsExt)
                    Else
                        ' Extension keys come first. For example, key Id and columns Note and Flag
                        ' give the list Id, Note, Flag, each name quoted.
                        Dim _new As String = String.Concat(_fsExt.ToString, ", ", _fsMain.ToString)
                        _fsMain.Clear()
                        _fsMain.Append(_new)
                    End If
                End If

                'Add junto sentences
                If (_keys.Select(My.Resources.constants.createdBy_Filter).Count) > 0 Then
                    _fsMain.Append(My.Resources.constants.createdSQL)
                End If
                If (_keys.Select(My.Resources.constants.createdDate_Filter).Count) > 0 Then
                    _fsMain.Append(My.Resources.constants.createDateSQL)
                End If
                If (_keys.Select(My.Resources.constants.updatedBy_Filter).Count) > 0 Then
                    _fsMain.Append(My.Resources.constants.updatedBySQL)
                End If
                If (_keys.Select(My.Resources.constants.updatedDate_Filter).Count) > 0 Then
                    _fsMain.Append(My.Resources.constants.updatedDateSQL)
                End If
            End If

            ' Any earlier entry for the table is removed, so the new list replaces it.
            If _fieldsString.Keys.Contains(aTable) Then
                _fieldsString.Remove(aTable)
            End If

            'Add the Entry
            _fieldsString.Add(aTable, _fsMain.ToString)

        Catch ex As Exception
            Throw New LocalizedException(ex, My.Resources.objectConfigErrors.ErrorFieldString, aTable)
        Finally
            If (_dm IsNot Nothing) Then _dm.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Load the Diferent Processes of an Object
    ''' </summary>
    Private Sub loadProcesses()
        'Declare variables
        Dim _dm As DataManager = Nothing
        Dim _process As ObjectProcess
        Dim _criteria As New BaseCollection
        Dim _ds As New DataSet

        Try
            'Clears the Object collection of processes
            _processes.Clear()

            'Executes a stores procedure that returns all object processes
            _dm = New DataManager(My.Resources.constants.OBRIVIA_OBJECTS, False, Nothing)

            ' Processes are queried by the object's own name, for collections and entities alike.
            _criteria.Add(Megadesk.StandardColumn.ObjectName, ObjectName)

            If (_dm.ExecuteStoredResult(Tables.procedures.LoadProcesses, _criteria, _ds, My.Resources.constants.processesTables)) Then

                For Each _r As DataRow In _ds.Tables(My.Resources.constants.processes).Rows
                    _process = New ObjectProcess
                    'Loads Primary Attributes
                    _process.ObjectName = _r(Megadesk.StandardColumn.ObjectName).ToString
                    _process.ProcessName = _r(Megadesk.StandardColumn.processName).ToString
                    _process.MenuId = _r(Megadesk.StandardColumn.menuId).ToString
                    _process.Order = CInt(_r(Megadesk.StandardColumn.Order))
                    _process.SQLEnabled = _r(Megadesk.StandardColumn.sqlEnabled).ToString
                    _process.SQLEnabledDescrip = _r(Megadesk.StandardColumn.sqlEnabledDescrip).ToString
                    ' Optional columns are read only when the processes table contains them.
                    ' Otherwise they fall back to the shared empty value or False.
                    _process.EnabledProperty = If(_ds.Tables(My.Resources.constants.processes).Columns.Contains(Megadesk.StandardColumn.enabledProperty), _r(Megadesk.StandardColumn.enabledProperty).ToString, Megadesk.staticValues.empty).ToString
                    _process._enabledValues = If(_ds.Tables(My.Resources.constants.processes).Columns.Contains(Megadesk.StandardColumn.enabledvalues), _r(Megadesk.StandardColumn.enabledvalues).ToString, Megadesk.staticValues.empty).ToString
                    _process._disabledValues = If(_ds.Tables(My.Resources.constants.processes).Columns.Contains(Megadesk.StandardColumn.disabledValues), _r(Megadesk.StandardColumn.disabledValues).ToString, Megadesk.staticValues.empty).ToString
                    _process.AdminOnly = CBool(_r(Megadesk.StandardColumn.adminOnly))
                    _process.TypeId = CType(_r(Megadesk.StandardColumn.TypeId), eProcessType)
                    _process.ConfirmText = _r(Megadesk.StandardColumn.confirmText).ToString
                    _process.ParamCount = CInt(_r(Megadesk.StandardColumn.paramCount))
                    _process.TargetId = _r(Megadesk.StandardColumn.targetId).ToString
                    _process.IconClass = _r(Megadesk.StandardColumn.iconClass).ToString
                    _process.IconPath = _r(Megadesk.StandardColumn.iconPath).ToString
                    _process.MenuText = _r(Megadesk.StandardColumn.menuText).ToString
                    ' MenuDisabled is stored as the text of a Boolean, "True" or "False", and is
                    ' False when the column is missing.
                    _process.MenuDisabled = If(_ds.Tables(My.Resources.constants.processes).Columns.Contains(Megadesk.StandardColumn.MenuDisabled), CBool(_r(Megadesk.StandardColumn.MenuDisabled)), False).ToString
                    ' A blank parent menu value becomes the shared empty value instead of its
                    ' text.
                    _process.ParentMenuId = CStr(IIf(Util.IsBlank(_r(Megadesk.StandardColumn.ParentMenuId)), Megadesk.staticValues.empty, _r(Megadesk.StandardColumn.ParentMenuId).ToString))
                    _process.ParentIconClass = CStr(IIf(Util.IsBlank(_r(Megadesk.StandardColumn.parentIconClass)), Megadesk.staticValues.empty, _r(Megadesk.StandardColumn.parentIconClass).ToString))
                    _process.ParentIconPath = CStr(IIf(Util.IsBlank(_r(Megadesk.StandardColumn.parentIconPath)), Megadesk.staticValues.empty, _r(Megadesk.StandardColumn.parentIconPath).ToString))
                    _process.ParentMenuText = CStr(IIf(Util.IsBlank(_r(Megadesk.StandardColumn.parentMenuText)), Megadesk.staticValues.empty, _r(Megadesk.StandardColumn.parentMenuText).ToString))
                    _process.BagOnly = If(_ds.Tables(My.Resources.constants.processes).Columns.Contains(Megadesk.StandardColumn.bagOnly), CBool(_r(Megadesk.StandardColumn.bagOnly)), False)
                    _process.Defaults = If(_ds.Tables(My.Resources.constants.processes).Columns.Contains(Megadesk.StandardColumn.Defaults), _r(Megadesk.StandardColumn.Defaults).ToString, Megadesk.staticValues.empty)
                    _process.ClearSelectionBag = If(_ds.Tables(My.Resources.constants.processes).Columns.Contains(Megadesk.StandardColumn.clearSelectionBag), CBool(_r(Megadesk.StandardColumn.clearSelectionBag)), False)
                    _process.IconMenuClass = If(_ds.Tables(My.Resources.constants.processes).Columns.Contains(Megadesk.StandardColumn.iconMenuClass), _r(Megadesk.StandardColumn.iconMenuClass).ToString, Megadesk.staticValues.empty)
                    _process.TextMenuClass = If(_ds.Tables(My.Resources.constants.processes).Columns.Contains(Megadesk.StandardColumn.textMenuClass), _r(Megadesk.StandardColumn.textMenuClass).ToString, Megadesk.staticValues.empty)

                    _processes.Add(_process)
                Next
                'Add Loaded Flag
                _processesLoaded = True

            Else
                ' When the procedure reports failure, its LastException is rethrown and wrapped,
                ' leaving the flag False so the next access retries.
                Throw _dm.LastException
            End If
        Catch ex As Exception
            Throw New LocalizedException(ex, My.Resources.objectConfigErrors.ErrorLoadingProcess, _objectName)
        Finally
            _ds.Dispose()
            If _dm IsNot Nothing Then _dm.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Load the Diferent Reports of an Object
    ''' </summary>
    Private Sub loadReportProcesses()
        'Declare variables
        Dim _dm As DataManager = Nothing
        Dim _report As ObjectReport
        Dim _criteria As New BaseCollection
        Dim _dt As New DataTable

        Try
            'Executes a stores procedure that returns all object processes
            _dm = New DataManager(My.Resources.constants.OBRIVIA_OBJECTS, False, Nothing)

            _criteria.Add(Megadesk.StandardColumn.ObjectName, ObjectName)

            ' Cleared before the query, so a failed load leaves no partial reports behind.
            _reports.Clear()
            If (_dm.ExecuteStoredResult(Tables.procedures.LoadReports, _criteria, _dt)) Then
                'Move the information to the object
                For Each _r As DataRow In _dt.Rows
                    _report = New ObjectReport

                    'Report attributes
                    _report.ReportName = _r(Megadesk.StandardColumn.reportName).ToString
                    _report.ReportDescrip = _r(Megadesk.StandardColumn.reportDescrip).ToString
                    _report.ReportTypeId = _r(Megadesk.StandardColumn.TypeId).ToString
                    _report.SqlEnabled = _r(Megadesk.StandardColumn.reportSqlEnabled).ToString
                    _report.SQLEnabledDescrip = If(_dt.Columns.Contains(Megadesk.StandardColumn.reportSqlEnabledDescrip), _r(Megadesk.StandardColumn.reportSqlEnabledDescrip).ToString, Megadesk.staticValues.empty).ToString
                    ' MaxRows is 0 when the column is missing.
                    _report.MaxRows = If(_dt.Columns.Contains(Megadesk.StandardColumn.maxrows), CInt(_r(Megadesk.StandardColumn.maxrows)), 0)
                    _report.EnabledProperty = If(_dt.Columns.Contains(Megadesk.StandardColumn.enabledProperty), _r(Megadesk.StandardColumn.enabledProperty).ToString, Megadesk.staticValues.empty).ToString
                    _report._enabledValues = If(_dt.Columns.Contains(Megadesk.StandardColumn.enabledvalues), _r(Megadesk.StandardColumn.enabledvalues).ToString, Megadesk.staticValues.empty).ToString
                    _report._disabledValues = If(_dt.Columns.Contains(Megadesk.StandardColumn.disabledValues), _r(Megadesk.StandardColumn.disabledValues).ToString, Megadesk.staticValues.empty).ToString
                    _report.ParamCount = CInt(_r(Megadesk.StandardColumn.paramCount))
                    _report.Order = CInt(_r(Megadesk.StandardColumn.Order))
                    _report.IconClass = _r(Megadesk.StandardColumn.IconName).ToString
                    _report.ReportMode = CrystalReportModes.getReportMode(_r(Megadesk.StandardColumn.mode).ToString)
                    _report.ParamsTargetId = _r(Megadesk.StandardColumn.paramsTargetId).ToString

                    _reports.Add(_report)
                Next
                _reportsLoaded = True
            Else
                Throw _dm.LastException
            End If

        Catch ex As Exception
            Throw New LocalizedException(ex, My.Resources.objectConfigErrors.ErrorLoadingReports, _objectName)
        Finally
            _dt.Dispose()
            If _dm IsNot Nothing Then _dm.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Intent to convert a string in to a data type.
    ''' </summary>
    ''' <param name="aObject"></param>
    Private Function procType(ByVal aObject As Object) As Type
        Try
            ' Passes the value back when its runtime type is Type itself. Otherwise the value's
            ' text is treated as a type name.
            If aObject.GetType Is GetType(Type) Then
                Return aObject.GetType
            End If
            ' Type.GetType resolves a name such as System.Int32 and returns Nothing when no type
            ' has that name. A Nothing argument throws and is wrapped.
            Return Type.GetType(aObject.ToString)
        Catch ex As Exception
            Throw New LocalizedException(ex, My.Resources.objectConfigErrors.ErrorConversionType, LocalizedException.SeverityTypes.Severe, Nothing)
        End Try
    End Function

    ''' <summary>
    ''' Assigns the defaults of the table to its fields.
    ''' </summary>
    ''' <param name="aTable"></param>
    ''' <param name="aConnStringid"></param>
    Private Sub loadDefaults(ByVal aTable As String, ByVal aConnStringid As String)
        Dim _dm As New DataManager(aConnStringid, False, Nothing)
        ' Reads the table's column defaults through the given connection. Column 0 holds the
        ' column name and column 1 the default text.
        Dim _dt As DataTable = _dm.GetTableDefaults(aTable)
        Try
            For Each _r As DataRow In _dt.Rows
                ' Each default text goes through _ProcessDefault before SetDefault. Every column
                ' returned must already be in _fields, which is why both schema loaders call this
                ' after adding the table's columns.
                _fields(_r(0).ToString).SetDefault(_ProcessDefault(_r(1).ToString()))
            Next
        Catch ex As Exception
            Throw New LocalizedException(ex, My.Resources.objectConfigErrors.ErrorLoadingDefaults2, aTable)
        Finally
            _dt.Dispose()
            If _dm IsNot Nothing Then _dm.Close()
        End Try
    End Sub

#End Region

End Class
