''' <summary>
''' The names that SystemObjectSettings reads the object catalogue by (procedure, parameters, result tables and
''' columns of database/012_catalogue.sql), its serialization keys, the configuration tables that a reload names,
''' and its messages. It sits in the root namespace, so that the unqualified Constants of ObjectSettingsCollection.vb finds
''' it before any other Constants that the references bring.
''' </summary>
Friend NotInheritable Class Constants

    ''' <summary>Result tables of staConfObjects, in the order the procedure returns them.</summary>
    Public Enum ConfTables
        ConfigObjects
        ConfigObjectsTemplatesProperties
    End Enum

    ''' <summary>Columns of the ConfigObjects result read by their names.</summary>
    Public Enum ConfigObjectsColumns
        ParentName
        DefaultChild
    End Enum

    ' Procedure and parameters (parameter names without '@').
    Public Const staConfObjects As String = "Objects_GetCatalogue"
    Public Const InactiveObjOnParam As String = "InactiveObjOn"
    Public Const ObjName As String = "ObjectName"

    ' Result tables.
    Public Const ConfigObjects As String = "ConfigObjects"
    Public Const ConfigObjectsTemplatesProperties As String = "ConfigObjectsTemplatesProperties"

    ' Columns of the ConfigObjects result; those of the additional tables result share these names.
    Public Const ObjDescrip As String = "Description"
    Public Const IsColl As String = "IsCollection"
    Public Const TableName As String = "TableName"
    Public Const ConnStringId As String = "ConnStringId"
    Public Const KeyFld As String = "KeyFields"
    Public Const KeyMap As String = "KeyMap"
    Public Const WhereCll As String = "WhereClause"
    Public Const SortExpression As String = "SortExpression"
    Public Const ShowInDefMenu As String = "ShowInDefaultMenu"
    Public Const IconName As String = "IconName"
    Public Const IconClass As String = "IconClass"
    Public Const ImagePath As String = "ImagePath"
    Public Const HelpId As String = "HelpId"
    Public Const NavigateNodeId As String = "NavigateNodeId"
    Public Const CanView As String = "CanView"
    Public Const CanInsert As String = "CanInsert"
    Public Const CanUpdate As String = "CanUpdate"
    Public Const CanDelete As String = "CanDelete"
    Public Const CanPrint As String = "CanPrint"
    Public Const CanClone As String = "CanClone"
    Public Const WebAPICanView As String = "WebAPICanView"
    Public Const WebAPICanViewCollection As String = "WebAPICanViewCollection"
    Public Const WebAPICanInsert As String = "WebAPICanInsert"
    Public Const WebAPICanEdit As String = "WebAPICanEdit"
    Public Const WebAPICanDelete As String = "WebAPICanDelete"
    Public Const WebAPICanPrint As String = "WebAPICanPrint"
    Public Const InsertType As String = "InsertType"
    Public Const UpdateType As String = "UpdateType"
    Public Const DeleteType As String = "DeleteType"
    Public Const InsertProcessName As String = "InsertProcessName"
    Public Const UpdateProcessName As String = "UpdateProcessName"
    Public Const DeleteProcessName As String = "DeleteProcessName"
    Public Const BeforeInsert As String = "BeforeInsert"
    Public Const AfterInsert As String = "AfterInsert"
    Public Const BeforeUpdate As String = "BeforeUpdate"
    Public Const AfterUpdate As String = "AfterUpdate"
    Public Const BeforeDelete As String = "BeforeDelete"
    Public Const AfterDelete As String = "AfterDelete"
    Public Const LoadProcessName As String = "LoadProcessName"
    Public Const InsertFlowText As String = "InsertFlowText"
    Public Const UpdateFlowText As String = "UpdateFlowText"
    Public Const DeleteFlowText As String = "DeleteFlowText"
    Public Const PrmPS As String = "DefaultPageSize"
    Public Const UniqueIdentifier As String = "UniqueIdentifier"
    Public Const Auditable As String = "Auditable"
    Public Const Active As String = "Active"
    Public Const Configuration As String = "Configuration"
    Public Const DefaultTransactionOn As String = "DefaultTransactionOn"
    Public Const ParsedDescription As String = "ParsedDescription"
    Public Const OverrideObjectName As String = "OverrideObjectName"
    Public Const OverrideObjectWhere As String = "OverrideObjectWhere"
    Public Const Offline As String = "Offline"
    Public Const IgnoreDBRequired As String = "IgnoreDBRequired"
    Public Const ConfirmOkText As String = "ConfirmOkText"

    ' Serialization keys.
    Public Const ConfConnString As String = "ConfConnString"
    Public Const ConfDbType As String = "ConfDbType"
    Public Const InactiveObjOn As String = "InactiveObjOn"
    Public Const ObjectSettingsCollection As String = "ObjectSettingsCollection"

    ' Configuration tables (database/012_*.sql) by the names that Reload(UpdatedObject, ObjectName) is given,
    ' lower case. Where the schema has fewer tables for a section than there are names, two names share a table.
    Public Const MainObj As String = "configobjects"
    Public Const ObjectSettingsName As String = "configobjecttables"
    Public Const ConfProp As String = "configobjectproperties"
    Public Const ConfPropObjName As String = "configobjectdependencies"
    Public Const FilterName As String = "configobjectsearches"
    Public Const ConfViews As String = "configobjectviews"
    Public Const ConfObjectViews As String = "configobjectviews"
    Public Const ConfViewProps As String = "configobjectviewproperties"
    Public Const ConfViewTemp As String = "configobjectviewproperties"
    Public Const ConfPropertyTemp As String = "configobjecttemplates"
    Public Const ProcessName As String = "configobjectprocesses"
    Public Const ConfProcTemp As String = "configprocesses"
    Public Const ConfProcRTemp As String = "configprocessparams"
    Public Const ConfProcCTemp As String = "configprocessdependencies"
    Public Const ConfReports As String = "configobjectreports"

    ' Formats of a value by its type, and the query of CheckRelatedTable ({0} object, {1} related object).
    Public Const BoolMask As String = "{0}"
    Public Const IntMask As String = "{0}"
    Public Const DoubleMask As String = "{0}"
    Public Const DateTimeMask As String = "'{0:yyyy-MM-dd HH:mm:ss}'"
    Public Const TextMask As String = "'{0}'"
    Public Const CheckRelatedTableSql As String = "SELECT 1 FROM ConfigObjectRelations r WHERE r.ParentName = '{0}' AND r.ObjectName = '{1}'"

    ' The comment that ParseComments knows by name.
    Public Const DefWHComment As String = "DefaultWhere"

    ' Messages.
    Public Const CantInitialize As String = "The settings of the objects could not be initialized."
    Public Const CantReload As String = "The settings of the objects could not be reloaded."
    Public Const CantLoadObjects As String = "The settings of the objects could not be loaded."
    Public Const CantExecuteConfObjects As String = "The catalogue of the objects could not be read."
    Public Const CantAssignDefaultChild As String = "The default child {0} of a collection is not loaded."
    Public Const NoObjectsLoaded As String = "No object is configured."
    Public Const CantParseComments As String = "The comments could not be parsed."
    Public Const SysObjSettsCantIsolateCol As String = "The collections of the objects could not be separated."
    Public Const CantGetInfo As String = "The main objects could not be listed."
    Public Const CantDoSelect As String = "The relation of the objects could not be read."
    Public Const RelatedTableNotFound As String = "Object {0} has no relation to {1}."

End Class
