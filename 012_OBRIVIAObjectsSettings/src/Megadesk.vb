Namespace Megadesk

    ''' <summary>
    ''' Fixed values of ObjectSettings: the update types, the schema every object reports, the
    ''' default type id and the pieces of text the field lists and defaults are built with.
    ''' </summary>
    Friend NotInheritable Class staticValues

        ''' <summary>
        ''' The private constructor and NotInheritable leave the class usable only through its
        ''' constants.
        ''' </summary>
        Private Sub New()
        End Sub

        ' The update types (ObjectSettings.eUpdateType, held lower-cased); the catalogue
        ' (database/012_catalogue.sql) stores these texts in its update-type columns.
        Public Const DoNothing As String = "DoNothing"
        ''' <summary>
        ''' These texts are mixed case while eUpdateType keeps them lower-cased, so a catalogue text
        ''' compared with them must be lowered or compared without case.
        ''' </summary>
        Public Const Standard As String = "Standard"
        Public Const StoredProcedure As String = "StoredProcedure"
        Public Const DllProcess As String = "DllProcess"
        ''' <summary>
        ''' ERPStoredProcedure begins with different letters from StoredProcedure, so the two texts
        ''' stay distinct even when lowered.
        ''' </summary>
        Public Const ERPStoredProcedure As String = "ERPStoredProcedure"

        ' MariaDB has no schema inside a database: the tables are named without one.
        Public Const defaultSchema As String = ""
        ' Type id of a property whose metadata row gives none (SqlOptions.DataTypeString).
        Public Const defaultTypeId As String = "string"
        ''' <summary>
        ''' empty holds the same value as defaultSchema, while StandardColumn.empty holds "Empty",
        ''' so callers must name the class.
        ''' </summary>
        Public Const empty As String = ""
        ''' <summary>
        ''' semicolon is one of the pieces the class summary says the field lists and defaults are
        ''' built with.
        ''' </summary>
        Public Const semicolon As String = ";"
        ' Closes the quoted table or column name after constants.primaryKeyKeySQLFilter and
        ' constants.fieldNameKeySQLFilter.
        Public Const sqlClosecommand As String = "'"

    End Class

    ''' <summary>
    ''' Keys of the serialized form of ObjectSettings and of eUpdateType.
    ''' </summary>
    Friend NotInheritable Class SerializationConsts

        ''' <summary>
        ''' The private constructor keeps the key class from being instantiated.
        ''' </summary>
        Private Sub New()
        End Sub

        ''' <summary>
        ''' Each key here is the text written and read back for a member, so renaming a text leaves
        ''' data already serialized under the old key unmatched.
        ''' </summary>
        Public Const value As String = "value"
        Public Const IsCollection As String = "IsCollection"
        Public Const DefaultChild As String = "DefaultChild"
        Public Const TableName As String = "TableName"
        ''' <summary>
        ''' The key is "Where", while the catalogue column of Constants.WhereCll is "WhereClause";
        ''' the two must not be swapped.
        ''' </summary>
        Public Const Where As String = "Where"
        Public Const Configuration As String = "Configuration"
        Public Const Description As String = "Description"
        Public Const IconName As String = "IconName"
        Public Const IconClass As String = "IconClass"
        Public Const ImagePath As String = "ImagePath"
        Public Const UniqueIdentifier As String = "UniqueIdentifier"
        Public Const ShowInDefaultMenu As String = "ShowInDefaultMenu"
        ''' <summary>
        ''' The serialized key "DefaultPageSize" has the same text as the catalogue column
        ''' Constants.PrmPS.
        ''' </summary>
        Public Const DefaultPageSize As String = "DefaultPageSize"
        Public Const ParsedDescription As String = "ParsedDescription"
        Public Const Auditable As String = "Auditable"
        Public Const DefaultTransactionOn As String = "DefaultTransactionOn"
        Public Const CanInsert As String = "CanInsert"
        Public Const CanUpdate As String = "CanUpdate"
        Public Const CanDelete As String = "CanDelete"
        Public Const CanView As String = "CanView"
        Public Const CanPrint As String = "CanPrint"
        Public Const CanClone As String = "CanClone"
        ''' <summary>
        ''' These WebAPI keys use "API" in upper case, unlike StandardColumn.webApiCanView, whose
        ''' text is "WebApiCanView".
        ''' </summary>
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
        Public Const OverrideObjectName As String = "OverrideObjectName"
        Public Const OverrideObjectWhere As String = "OverrideObjectWhere"
        Public Const NavigateNodeId As String = "NavigateNodeId"
        ''' <summary>
        ''' FieldsToLoad, FieldsString and Fields are three separate keys.
        ''' </summary>
        Public Const FieldsToLoad As String = "FieldsToLoad"
        Public Const IgnoreDBRequired As String = "IgnoreDBRequired"
        Public Const ConfirmOkText As String = "ConfirmOkText"
        Public Const ParentName As String = "ParentName"
        Public Const FieldsString As String = "FieldsString"
        Public Const Fields As String = "Fields"
        ''' <summary>
        ''' AdditionalOn and AdditionalTables sit side by side, like the flag-and-collection pairs
        ''' that follow.
        ''' </summary>
        Public Const AdditionalOn As String = "AdditionalOn"
        Public Const AdditionalTables As String = "AdditionalTables"
        ''' <summary>
        ''' From here each key ending in Loaded sits beside the key of its collection: ViewsLoaded
        ''' with DataViews, RelatedObjectsLoaded with RelatedObjects, and so on down to
        ''' ReportsLoaded with Reports.
        ''' </summary>
        Public Const ViewsLoaded As String = "ViewsLoaded"
        Public Const DataViews As String = "DataViews"
        Public Const RelatedObjectsLoaded As String = "RelatedObjectsLoaded"
        Public Const RelatedObjects As String = "RelatedObjects"
        Public Const RelatedFromLoaded As String = "RelatedFromLoaded"
        Public Const RelatedFrom As String = "RelatedFrom"
        Public Const PropertiesLoaded As String = "PropertiesLoaded"
        Public Const Properties As String = "Properties"
        Public Const SearchSettingsLoaded As String = "SearchSettingsLoaded"
        Public Const SearchSettings As String = "SearchSettings"
        Public Const ProcessesLoaded As String = "ProcessesLoaded"
        Public Const Processes As String = "Processes"
        Public Const ReportsLoaded As String = "ReportsLoaded"
        Public Const Reports As String = "Reports"
        ''' <summary>
        ''' Templates is the only collection key in this class without a Loaded partner.
        ''' </summary>
        Public Const Templates As String = "Templates"

    End Class

    ''' <summary>
    ''' Column names that ObjectSettings reads: of the result sets of the Object_Load* procedures
    ''' (database/012_objects.sql; Object_LoadProcesses and Object_LoadReports in
    ''' database/012_processes.sql), of the column schema that DataManager.GetObjectSchema returns
    ''' (the provider's schema table), and parameter names of those procedures. A few also serve
    ''' as keys of the serialized form.
    ''' </summary>
    Friend NotInheritable Class StandardColumn

        ''' <summary>
        ''' The private constructor keeps the column-name class from being instantiated.
        ''' </summary>
        Private Sub New()
        End Sub

        ' Parameters of the procedures.
        Public Const ObjectName As String = "ObjectName"
        ''' <summary>
        ''' parentObjectName starts in lower case, unlike the other parameter names, and its text
        ''' keeps that case.
        ''' </summary>
        Public Const parentObjectName As String = "parentObjectName"
        Public Const SearchObjectName As String = "SearchObjectName"

        ' Object_LoadProperties.
        Public Const PropertyName As String = "PropertyName"
        Public Const PositionX As String = "PositionX"
        Public Const PositionY As String = "PositionY"
        Public Const Width As String = "Width"
        Public Const Height As String = "Height"
        Public Const Hide As String = "Hide"
        ''' <summary>
        ''' TypeId holds one of the lower-case SqlOptions DataType ids, for example "decimal". A row
        ''' that gives none is typed by staticValues.defaultTypeId.
        ''' </summary>
        Public Const TypeId As String = "TypeId"
        Public Const Format As String = "Format"
        Public Const CaptionStyle As String = "CaptionStyle"
        ''' <summary>
        ''' ComboSentence and ComboFilter are the columns of a property, distinct from
        ''' SQLComboSentence and SQLComboFilter of a dependency below.
        ''' </summary>
        Public Const ComboSentence As String = "ComboSentence"
        Public Const ComboEditSentence As String = "ComboEditSentence"
        Public Const ComboFilter As String = "ComboFilter"
        Public Const Decimals As String = "Decimals"
        Public Const DefaultValue As String = "DefaultValue"
        Public Const WhereSentence As String = "WhereSentence"
        Public Const Label As String = "Label"
        Public Const HasDefinition As String = "HasDefinition"
        Public Const RegEx As String = "RegEx"
        Public Const Locked As String = "Locked"
        Public Const Mask As String = "Mask"
        Public Const CssClass As String = "CssClass"
        Public Const IconName As String = "IconName"
        Public Const SQLValueField As String = "SQLValueField"
        Public Const SQLDisplayField As String = "SQLDisplayField"
        Public Const Separator As String = "Separator"
        Public Const HelpId As String = "HelpId"
        Public Const ConnStringId As String = "ConnStringId"
        Public Const Required As String = "Required"
        Public Const PlaceHolder As String = "PlaceHolder"
        Public Const SQLValidator As String = "SQLValidator"
        Public Const ValidatorMessage As String = "ValidatorMessage"
        Public Const OnChangeJsFunction As String = "OnChangeJsFunction"
        Public Const Style As String = "Style"
        Public Const WebComponent As String = "WebComponent"
        ''' <summary>
        ''' The constant name starts in lower case but its text is "IsImport", and the text is what
        ''' must match the result column.
        ''' </summary>
        Public Const isImport As String = "IsImport"
        Public Const DropDownRows As String = "DropDownRows"
        Public Const MinValue As String = "MinValue"
        Public Const MaxValue As String = "MaxValue"
        Public Const MaxLength As String = "MaxLength"
        Public Const IsFunctionName As String = "IsFunctionName"
        Public Const CleanOnChange As String = "CleanOnChange"

        ' Object_LoadDependencies and the dependencies of Object_LoadSearchSettings.
        Public Const DependantPropertyName As String = "DependantPropertyName"
        Public Const DependantObjectName As String = "DependantObjectName"
        ''' <summary>
        ''' SQLValue through SQLComboFilter are dependency columns that carry an SQL prefix, unlike
        ''' the property columns above.
        ''' </summary>
        Public Const SQLValue As String = "SQLValue"
        Public Const SQLComboSentence As String = "SQLComboSentence"
        Public Const SQLComboFilter As String = "SQLComboFilter"
        ''' <summary>
        ''' SQLEnabled, SQLVisible and SQLRequired are each followed by a pair of value columns:
        ''' enabled and disabled, visible and hidden, required and not required. SQLClass has no
        ''' such pair. Lower-case constant names here carry Pascal-case texts.
        ''' </summary>
        Public Const sqlEnabled As String = "SQLEnabled"
        Public Const enabledvalues As String = "EnabledValues"
        Public Const disabledValues As String = "DisabledValues"
        Public Const SQLVisible As String = "SQLVisible"
        Public Const VisibleValues As String = "VisibleValues"
        Public Const HiddenValues As String = "HiddenValues"
        Public Const SQLClass As String = "SQLClass"
        Public Const SQLRequired As String = "SQLRequired"
        Public Const RequiredValues As String = "RequiredValues"
        Public Const NotRequiredValues As String = "NotRequiredValues"
        Public Const PropertyValue As String = "PropertyValue"
        ''' <summary>
        ''' CusPropName and SQLCustomProperty are two separate columns.
        ''' </summary>
        Public Const CusPropName As String = "CusPropName"
        Public Const SQLCustomProperty As String = "SQLCustomProperty"

        ' Object_LoadRelations.
        Public Const ParentName As String = "ParentName"
        Public Const Relation As String = "Relation"
        ''' <summary>
        ''' The name starts in lower case but the text is "SQLEnabledDescrip".
        ''' </summary>
        Public Const sqlEnabledDescrip As String = "SQLEnabledDescrip"

        ' Object_LoadSearchSettings: searches, their properties.
        Public Const SearchId As String = "SearchId"
        Public Const SearchName As String = "SearchName"
        ''' <summary>
        ''' The text is "IsDefault", capitalized unlike the constant name.
        ''' </summary>
        Public Const isDefault As String = "IsDefault"
        Public Const SearchType As String = "SearchType"
        Public Const Generic As String = "Generic"
        Public Const ObjectPath As String = "ObjectPath"
        ''' <summary>
        ''' "Order" is also an SQL keyword, so any SQL sentence that names this column needs it
        ''' quoted.
        ''' </summary>
        Public Const Order As String = "Order"
        Public Const ControlType As String = "ControlType"
        Public Const Size As String = "Size"

        ' Object_LoadDataViews: views, their properties.
        Public Const viewName As String = "ViewName"
        Public Const Description As String = "Description"
        Public Const SQL As String = "SQL"
        Public Const OrderBy As String = "OrderBy"
        Public Const noFilter As String = "NoFilter"
        ''' <summary>
        ''' The text "Active" is the same as Constants.Active.
        ''' </summary>
        Public Const active As String = "Active"
        Public Const showAsGrid As String = "ShowAsGrid"
        ''' <summary>
        ''' The text "WebApiCanView" differs in case from Constants.WebAPICanView and
        ''' SerializationConsts.WebAPICanView, so a comparison that keeps case between them finds no
        ''' match.
        ''' </summary>
        Public Const webApiCanView As String = "WebApiCanView"
        Public Const primaryKeys As String = "PrimaryKeys"
        Public Const ObjectPropertyName As String = "ObjectPropertyName"

        ' Object_LoadTemplates: templates, template groups.
        Public Const Id As String = "Id"
        ''' <summary>
        ''' Body, Header and Footer are separate template columns.
        ''' </summary>
        Public Const Body As String = "Body"
        Public Const header As String = "Header"
        Public Const footer As String = "Footer"
        ''' <summary>
        ''' This "Empty" is a column name and is not the empty string of staticValues.empty.
        ''' </summary>
        Public Const empty As String = "Empty"
        Public Const moduleClass As String = "ModuleClass"
        Public Const UserDefinedGroups As String = "UserDefinedGroups"
        Public Const GroupField As String = "GroupField"
        ''' <summary>
        ''' The text is "OrderMode", capitalized unlike the constant name.
        ''' </summary>
        Public Const orderMode As String = "OrderMode"
        Public Const UserDefault As String = "UserDefault"

        ' Object_LoadProcesses.
        Public Const processName As String = "ProcessName"
        Public Const menuId As String = "MenuId"
        Public Const enabledProperty As String = "EnabledProperty"
        Public Const adminOnly As String = "AdminOnly"
        Public Const confirmText As String = "ConfirmText"
        Public Const paramCount As String = "ParamCount"
        Public Const targetId As String = "TargetId"
        ''' <summary>
        ''' iconClass, iconPath and menuText each have a parent counterpart below, read beside
        ''' ParentMenuId.
        ''' </summary>
        Public Const iconClass As String = "IconClass"
        Public Const iconPath As String = "IconPath"
        Public Const menuText As String = "MenuText"
        Public Const MenuDisabled As String = "MenuDisabled"
        Public Const ParentMenuId As String = "ParentMenuId"
        ''' <summary>
        ''' parentIconClass, parentIconPath and parentMenuText mirror iconClass, iconPath and
        ''' menuText.
        ''' </summary>
        Public Const parentIconClass As String = "ParentIconClass"
        Public Const parentIconPath As String = "ParentIconPath"
        Public Const parentMenuText As String = "ParentMenuText"
        Public Const bagOnly As String = "BagOnly"
        Public Const Defaults As String = "Defaults"
        Public Const clearSelectionBag As String = "ClearSelectionBag"
        Public Const iconMenuClass As String = "IconMenuClass"
        Public Const textMenuClass As String = "TextMenuClass"

        ' Object_LoadReports.
        Public Const reportName As String = "ReportName"
        Public Const reportDescrip As String = "ReportDescrip"
        Public Const reportSqlEnabled As String = "ReportSqlEnabled"
        Public Const reportSqlEnabledDescrip As String = "ReportSqlEnabledDescrip"
        ''' <summary>
        ''' The text is "MaxRows", capitalized unlike the constant name.
        ''' </summary>
        Public Const maxrows As String = "MaxRows"
        Public Const mode As String = "Mode"
        Public Const paramsTargetId As String = "ParamsTargetId"

        ' The column schema of a table (DataManager.GetObjectSchema: the MySql.Data schema table).
        Public Const Name As String = "ColumnName"
        ''' <summary>
        ''' DataType of the schema table holds a System.Type, and its Name is compared with the
        ''' SqlOptions TypeName texts.
        ''' </summary>
        Public Const DataType As String = "DataType"
        ''' <summary>
        ''' ProviderType is the provider's own type code, kept apart from the CLR type read through
        ''' DataType.
        ''' </summary>
        Public Const fieldDataType As String = "ProviderType"
        ''' <summary>
        ''' ColumnSize is the size the provider reports for the column.
        ''' </summary>
        Public Const fieldLength As String = "ColumnSize"
        ''' <summary>
        ''' AllowDBNull and IsAutoIncrement are Boolean flags of the schema table.
        ''' </summary>
        Public Const allowsNulls As String = "AllowDBNull"
        Public Const isIdentity As String = "IsAutoIncrement"
        ' Taken as the FieldSettings key flag, which ObjectSettings.Keys reads back.
        Public Const isColumnToView As String = "IsKey"
        ''' <summary>
        ''' Whatever the constant name, the value read is the schema's IsUnique flag.
        ''' </summary>
        Public Const showOnSimpleSearch As String = "IsUnique"
        ''' <summary>
        ''' The value read is the schema's IsLong flag.
        ''' </summary>
        Public Const isMemo As String = "IsLong"
        ''' <summary>
        ''' The value read is the schema's IsHidden flag.
        ''' </summary>
        Public Const reservedInfo As String = "IsHidden"

    End Class

    ''' <summary>
    ''' Type names and type ids that properties are typed by, and the words a column default is
    ''' cleaned of.
    ''' </summary>
    Friend NotInheritable Class SqlOptions

        ''' <summary>
        ''' The private constructor keeps the type-name class from being instantiated.
        ''' </summary>
        Private Sub New()
        End Sub

        ' Names of the CLR types of the schema (Type.Name).
        Public Const TypeNameString As String = "String"
        ''' <summary>
        ''' Only Int16 and Int32 are listed among integer types, so a schema type named Int64 or
        ''' Single matches none of these texts.
        ''' </summary>
        Public Const TypeNameInt16 As String = "Int16"
        Public Const TypeNameInt32 As String = "Int32"
        ''' <summary>
        ''' Decimal and Double are separate names, and a column is matched by only one of them.
        ''' </summary>
        Public Const TypeNameDecimal As String = "Decimal"
        Public Const TypeNameDouble As String = "Double"
        Public Const TypeNameDateTime As String = "DateTime"
        Public Const TypeNameBoolean As String = "Boolean"

        ' Type ids of a property (its TypeId column and ControlType), in lower case.
        Public Const DataTypeString As String = "string"
        ''' <summary>
        ''' "text" and "string" are distinct ids, so a property typed "text" is not matched by
        ''' DataTypeString.
        ''' </summary>
        Public Const DataTypeText As String = "text"
        Public Const DataTypeInt As String = "int"
        Public Const DataTypeDecimal As String = "decimal"
        Public Const DataTypeDate As String = "date"
        Public Const DataTypeDateTime As String = "datetime"
        ''' <summary>
        ''' check, boolean and bit are three distinct ids, and a comparison with one of them does
        ''' not cover the others.
        ''' </summary>
        Public Const DataTypeCheck As String = "check"
        Public Const DataTypeBoolean As String = "boolean"
        Public Const DataTypeBit As String = "bit"

        ' Words of a column default.
        Public Const Constraint As String = "CONSTRAINT"
        ''' <summary>
        ''' The brackets are needed because Default is a Visual Basic keyword.
        ''' </summary>
        Public Const [Default] As String = "DEFAULT"
        ''' <summary>
        ''' NullValue is lower case, while CONSTRAINT and DEFAULT are upper case.
        ''' </summary>
        Public Const NullValue As String = "null"

    End Class

End Namespace
