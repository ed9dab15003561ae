''' <summary>
''' Names that ReportSettings loads a report by (connection, procedure, parameter, result tables
''' and columns of database/012_processes.sql), the type ids that give a report parameter its data
''' type, the message of a failed load, and the serialization keys of ObjectRelationsSettings.
''' Column names and keys hold their own names.
''' </summary>
Friend NotInheritable Class Tags

    Private Sub New()
    End Sub

    ' Connection string name (Web.config) of the configuration database.
    Public Const cDataBase_Config As String = "ApplicationServices"

    ' Procedure and its parameter (the report name, also a column of every result table).
    Public Const GetReport As String = "Report_GetSettings"
    Public Const ReportName As String = "ReportName"

    ' Result tables of GetReport, in the order it returns them.
    Public Const cReportSettingsTable As String = "ConfigReports"
    Public Const cRead As String = cReportSettingsTable & "," & TablesAndViews.ReportsParametersView & "," & TablesAndViews.ReportDependantsPropertiesView

    ' The report.
    Public Const ReportDescrip As String = "ReportDescrip"
    Public Const ReportTypeId As String = "ReportTypeId"
    Public Const ReportPath As String = "ReportPath"
    Public Const AdditionalWhere As String = "AdditionalWhere"
    Public Const NoFilter As String = "NoFilter"
    Public Const ParamsCount As String = "ParamsCount"
    Public Const Order As String = "Order"
    Public Const IconClass As String = "IconClass"
    Public Const ReportMode As String = "ReportMode"
    Public Const ParamsTargetId As String = "ParamsTargetId"
    Public Const LoadProcessName As String = "LoadProcessName"
    Public Const FilterReportReplacingSentence As String = "FilterReportReplacingSentence"
    Public Const UseTLS1_2 As String = "UseTLS1_2"

    ' Its parameters (also ReportName and IconClass).
    Public Const PropertyName As String = "PropertyName"
    Public Const [ReadOnly] As String = "ReadOnly"
    Public Const Visible As String = "Visible"
    Public Const PropertyTypeId As String = "PropertyTypeId"
    Public Const SqlComboSentence As String = "SqlComboSentence"
    Public Const SqlValueField As String = "SqlValueField"
    Public Const OnChangeFunction As String = "OnChangeFunction"
    Public Const PropertyLabel As String = "PropertyLabel"
    Public Const IsRequired As String = "IsRequired"
    Public Const Mask As String = "Mask"
    Public Const DecimalPositions As String = "DecimalPositions"
    Public Const LabelStyle As String = "LabelStyle"
    Public Const Placeholder As String = "Placeholder"
    Public Const DefaultValue As String = "DefaultValue"
    Public Const ControlClass As String = "ControlClass"
    Public Const HelpId As String = "HelpId"
    Public Const ControlType As String = "ControlType"
    Public Const WebComponent As String = "WebComponent"
    Public Const Style As String = "Style"
    Public Const ValidatorMessage As String = "ValidatorMessage"
    Public Const RegExp As String = "RegExp"
    Public Const RegExpText As String = "RegExpText"
    Public Const SQLValidator As String = "SQLValidator"
    Public Const SqlFilter As String = "SqlFilter"
    Public Const ConnStringId As String = "ConnStringId"
    Public Const AutoSelect As String = "AutoSelect"
    Public Const SearchFunction As String = "SearchFunction"
    Public Const DisplayField As String = "DisplayField"
    Public Const Format As String = "Format"
    Public Const TargetId As String = "TargetId"
    Public Const ExtensionId As String = "ExtensionId"
    Public Const ObjNameLink As String = "ObjNameLink"
    Public Const ObjWhereLink As String = "ObjWhereLink"
    Public Const ToolbarName As String = "ToolbarName"
    Public Const MaxLength As String = "MaxLength"
    Public Const ControlWidth As String = "ControlWidth"
    Public Const MinValue As String = "MinValue"
    Public Const MaxValue As String = "MaxValue"
    Public Const DropDownRows As String = "DropDownRows"

    ' The dependencies between its parameters (also ReportName, PropertyName, ConnStringId).
    Public Const DependantProperty As String = "DependantProperty"
    Public Const DependantSqlValue As String = "DependantSqlValue"
    Public Const DependantSqlCombo As String = "DependantSqlCombo"
    Public Const DependentComboFilter As String = "DependentComboFilter"
    Public Const DependantSqlEnabled As String = "DependantSqlEnabled"
    Public Const DependantEnabledValues As String = "DependantEnabledValues"
    Public Const DependantDisabledValues As String = "DependantDisabledValues"
    Public Const DependentSqlVisible As String = "DependentSqlVisible"
    Public Const DependentVisibleValues As String = "DependentVisibleValues"
    Public Const DependentHiddenValues As String = "DependentHiddenValues"
    Public Const DependentSqlClass As String = "DependentSqlClass"
    Public Const DependentSqlRequired As String = "DependentSqlRequired"
    Public Const DependantRequiredValues As String = "DependantRequiredValues"
    Public Const DependantNotRequiredValues As String = "DependantNotRequiredValues"
    Public Const DependantValue As String = "DependantValue"
    Public Const DependentCusPropName As String = "DependentCusPropName"
    Public Const DependentCusPropValue As String = "DependentCusPropValue"

    ' Type ids of a report parameter (PropertyTypeId, compared in lower case) whose value is not
    ' a string.
    Public Const cBoolType As String = "boolean"
    Public Const cBit As String = "bit"
    Public Const cDateTimeType As String = "datetime"
    Public Const cDateType As String = "date"
    Public Const cDecimalType As String = "decimal"
    Public Const cInteger As String = "int"

    ' {0}: the report name.
    Public Const UnableToGetReportingInfo As String = "Could not load the settings of the report {0}."

    ' Serialization keys of ObjectRelationsSettings.
    Public Const ObjectName As String = "ObjectName"
    Public Const ShowInMenu As String = "ShowInMenu"
    Public Const ShowInAnalysis As String = "ShowInAnalysis"
    Public Const ChildCollection As String = "ChildCollection"
    Public Const Defaults As String = "Defaults"
    Public Const Relation As String = "Relation"
    Public Const OneToOne As String = "OneToOne"
    Public Const RemoveOnDelete As String = "RemoveOnDelete"
    Public Const SQLEnabled As String = "SQLEnabled"
    Public Const SQLEditDescrip As String = "SQLEditDescrip"

End Class
