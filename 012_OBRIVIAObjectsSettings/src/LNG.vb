''' <summary>
''' Names and texts of ObjectProperty: the custom property definitions of the configuration
''' database (procedure Object_LoadCustomProperty, database/012_objects.sql) with their columns,
''' the control types, the combo-list markers and the messages of its errors.
''' </summary>
Friend NotInheritable Class LNG

    Private Sub New()
    End Sub

    ' Connection string name (Web.config) of the configuration database.
    Public Const ConfigConnStringId As String = "ApplicationServices"

    ' The procedure that returns one custom property definition, and its parameter.
    Public Const pfletOpGetCustPropDef As String = "Object_LoadCustomProperty"
    Public Const pfletEpCustPropName As String = "CustomPropertyName"

    ' Columns of the definition.
    Public Const pfletTbConfigObjectPropertyColObjectPropPropName As String = "PropertyName"
    Public Const pfletTbConfigObjectPropertyColControlType As String = "ControlType"
    Public Const pfletTbConfigObjectPropertyColWebComp As String = "WebComponent"
    Public Const pfletTbConfigObjectPropertyColOfflineWebCompName As String = "OfflineWebComponent"
    Public Const pfletTbConfigObjectPropertyColSQLSentence As String = "SQLSentence"
    Public Const pfletTbConfigObjectPropertyColSQLEditSentence As String = "SQLEditSentence"
    Public Const pfletTbConfigObjectPropertyColSQLFilter As String = "SQLFilter"
    Public Const pfletTbConfigObjectPropertyColSQLValueField As String = "SQLValueField"
    Public Const pfletTbConfigObjectPropertyColSQLDisplayField As String = "SQLDisplayField"
    Public Const pfletTbConfigObjectPropertyColWhereSentence As String = "WhereSentence"
    Public Const pfletTbConfigObjectPropertyColLabel As String = "Label"
    Public Const pfletTbConfigObjectPropertyColHeight As String = "Height"
    Public Const pfletTbConfigObjectPropertyColWidth As String = "Width"
    Public Const pfletTbConfigObjectPropertyColDefaultValue As String = "DefaultValue"
    Public Const pfletTbConfigObjectPropertyColPersistDefaultValue As String = "PersistDefaultValue"
    Public Const pfletTbConfigObjectPropertyColIgnoreDBDefaultValue As String = "IgnoreDBDefaultValue"
    Public Const pfletTbConfigObjectPropertyColDetachedFromDB As String = "DetachedFromDB"
    Public Const pfletTbConfigObjectPropertyColSearchFunction As String = "SearchFunction"
    Public Const pfletTbConfigObjectPropertyColSearchCollection As String = "SearchCollection"
    Public Const pfletTbConfigObjectPropertyColSearchWhere As String = "SearchWhere"
    Public Const pfletTbConfigObjectPropertyColSearchReturnFields As String = "SearchReturnFields"
    Public Const pfletTbConfigObjectPropertyColSecurityObject As String = "SecurityObject"
    Public Const pfletTbConfigObjectPropertyColAllowNewObjectName As String = "AllowNewObjectName"
    Public Const pfletTbConfigObjectPropertyColAllowNewFunction As String = "AllowNewFunction"
    Public Const pfletTbConfigObjectPropertyColAllowNewReturnFields As String = "AllowNewReturnFields"
    Public Const pfletTbConfigObjectPropertyColAllowNewDefaults As String = "AllowNewDefaults"
    Public Const pfletTbConfigObjectPropertyColTargetId As String = "TargetId"
    Public Const pfletTbConfigObjectPropertyColStyle As String = "Style"
    Public Const pfletTbConfigObjectPropertyColCssClass As String = "CssClass"
    Public Const pfletTbConfigObjectPropertyColLabelStyle As String = "LabelStyle"
    Public Const pfletTbConfigObjectPropertyColLabelCssClass As String = "LabelCssClass"
    Public Const pfletTbConfigObjectPropertyColRootPath As String = "RootPath"
    Public Const pfletTbConfigObjectPropertyColFormatString As String = "FormatString"
    Public Const pfletTbConfigObjectPropertyColTemplate As String = "Template"
    Public Const pfletTbConfigObjectPropertyColTag As String = "Tag"
    Public Const pfletTbConfigObjectPropertyColHelpID As String = "HelpId"
    Public Const pfletTbConfigObjectPropertyColIsRequired As String = "IsRequired"
    Public Const pfletTbConfigObjectPropertyColIsRequiredText As String = "IsRequiredText"
    Public Const pfletTbConfigObjectPropertyColMinValue As String = "MinValue"
    Public Const pfletTbConfigObjectPropertyColMinValueText As String = "MinValueText"
    Public Const pfletTbConfigObjectPropertyColMaxValue As String = "MaxValue"
    Public Const pfletTbConfigObjectPropertyColMaxValueText As String = "MaxValueText"
    Public Const pfletTbConfigObjectPropertyColRegExp As String = "RegExp"
    Public Const pfletTbConfigObjectPropertyColRegExpText As String = "RegExpText"
    Public Const pfletTbConfigObjectPropertyColOnChangeJsFunctionName As String = "OnChangeJsFunction"
    Public Const pfletTbConfigObjectPropertyColOnChangeProcess As String = "OnChangeProcessName"
    Public Const pfletTbConfigObjectPropertyColPlaceHolder As String = "PlaceHolder"
    Public Const pfletTbConfigObjectPropertyColSeparator As String = "Separator"
    Public Const pfletTbConfigObjectPropertyColConnStringId As String = "ConnStringId"
    Public Const pfletTbConfigObjectPropertyColIconClass As String = "IconClass"
    Public Const pfletTbConfigObjectPropertyColBarcodeReaderType As String = "BarcodeReaders"

    ' Control types (ControlType), in lower case.
    Public Const PPTypeLabel As String = "label"
    Public Const PPTypeImageLabel As String = "imagelabel"
    Public Const PPTypeCombo As String = "combo"
    Public Const PPTypeComboText As String = "combotext"
    Public Const PPTypeAjaxCombo As String = "ajaxcombo"
    Public Const PPTypeAjaxComboText As String = "ajaxcombotext"

    ' SQL of the next value of an autoincrement property: {0} column, {1} table (both quoted);
    ' the random one takes no arguments.
    Public Const IdentitySql As String = "SELECT COALESCE(MAX({0}), 0) + 1 FROM {1}"
    Public Const IdentitySqlRandom As String = "SELECT FLOOR(RAND() * 128)"

    ' Combo lists: the marker of an empty sentence, which is also the value the filter of a
    ' display field starts with (display field = 'marker'), the prefix of the setting's text
    ' that replaces it, and the class of a property whose list failed.
    Public Const ajxSqlComboNoResults As String = "NoResults"
    Public Const ajxAutoCompleteNoResults As String = "NoResults:"
    Public Const ajxSqlComboWhere As String = " = '"
    Public Const ajxSqlComboEqualsTo As String = "'"
    Public Const ajxClassError As String = "ajxError"
    ' Application setting (Config.AppSettings) with the text of an empty search.
    Public Const sgAJAXSearchNoResultsLbl As String = "AJAXSearchNoResultsLbl"

    ' Keys of the row that stands for a failed list.
    Public Const tokEpMessage As String = "Message"
    Public Const tokOpSimpleError As String = "SimpleError"
    Public Const tokEpText As String = "Text"

    ' Messages (translated in the Exceptions area); {0} object, {1} property, {2} sentence.
    Public Const ExpExecStoredResultFailed As String = "The custom property definition could not be read."
    Public Const ExpObjPropNewFromDefFailed As String = "The custom property could not be loaded."
    Public Const ExpOProperCustFAilReplace As String = "The custom property values could not be applied."
    Public Const ExpOGetAutoIncSentenceFail As String = "The autoincrement sentence could not be built."
    Public Const ExpPropWoSQL As String = "Property {1} of object {0} has no SQL sentence."
    Public Const ExpPropWoValueField As String = "Property {1} of object {0} has no value field."
    Public Const ExpPropWoTextField As String = "Property {1} of object {0} has no display field."
    Public Const ExpCantGetListValues As String = "The list of property {1} of object {0} could not be loaded ({2})."

End Class
