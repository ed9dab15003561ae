Imports System.Data
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Web.UI
Imports OBRIVIA
Imports OBRIVIA.Base
Imports OBRIVIA.Config
Imports OBRIVIA.Configuration.Tokens
Imports OBRIVIA.Data
Imports OBRIVIA.Exceptions
Imports OBRIVIA.Localization
Imports OBRIVIA.Utilities.General
Imports OBRIVIA.Utilities.WebPages
Imports OBRIVIA.Utilities.SQL
Imports OBRIVIA.Utilities.Cryptography
Imports OBRIVIA.Web

''' <summary>
''' Defines a property of the definition of an object
''' </summary>
<Serializable()> _
Public Class ObjectProperty

#Region "Attributes"

    ''' <summary>
    ''' Name of the property
    ''' </summary>
    Friend _Name As String

    ''' <summary>
    ''' Defines the x- coordinate where the Property is located on the Object
    ''' </summary>
    Friend _PositionX As Integer

    ''' <summary>
    ''' Defines the y- coordinate where the Property is located on the Object
    ''' </summary>
    Friend _PositionY As Integer

    ''' <summary>
    ''' Width allocated in equivalent chars to the Property on the Object
    ''' </summary>
    Friend _Width As Integer

    ''' <summary>
    ''' Height allocated in equivalent rows to the Property on the Object
    ''' </summary>
    Friend _Height As Integer

    ''' <summary>
    ''' Defines if the Property should not be visible on the Object
    ''' </summary>
    Friend _Hide As Boolean

    ''' <summary>
    ''' Defines if the Property can be edited by the client
    ''' </summary>
    Friend _ClientReadOnly As Boolean

    ''' <summary>
    ''' Defines if the Property should be visible in the Form
    ''' </summary>
    Friend _FormDisplay As Boolean

    ''' <summary>
    ''' Defines an allowed list of search Types
    ''' </summary>
    Friend _SearchTypes As String

    ''' <summary>
    ''' Defines de default search type
    ''' </summary>
    Friend _DefaultSearchType As String

    ''' <summary>
    ''' Defines how the Property should be represented in the UI (Combo, Table, ...)
    ''' </summary>
    Friend _ControlType As String

    ''' <summary>
    ''' Contains the ExpType to be used for the Property (from system table EXPRMASKS)
    ''' </summary>
    Friend _Mask As String

    ''' <summary>
    ''' SQLSentence to create the drop down values or do a the search
    ''' </summary>
    Public _SQlSentence As String

    ''' <summary>
    ''' SQLEditSentence to create the drop down values for Edit Mode
    ''' </summary>
    Public _SQLEditSentence As String

    ''' <summary>
    ''' SQLFilter to filter the records to be get by the SQLSentence
    ''' </summary>
    Friend _SQLFilter As String

    ''' <summary>
    ''' Contains the Field which value is the real one of the Property
    ''' </summary>
    Friend _SQLValueField As String

    ''' <summary>
    ''' Contains the Field which contains the displayed value of the Property
    ''' </summary>
    Friend _SQLDisplayField As String

    ''' <summary>
    ''' Contains the Object associated to the SQLSentence
    ''' </summary>
    Friend _SQLObjectName As String

    ''' <summary>
    ''' Contains the View which represents the Object
    ''' </summary>
    Friend _SQLViewName As String

    ''' <summary>
    ''' Contains the SQL to create the search Collection offline
    ''' </summary>
    Friend _SQLOfflineSentence As String

    ''' <summary>
    ''' Contains the Order by SQL chunk to create the search Collection offline
    ''' </summary>
    Friend _SQLOfflineOrderBy As String

    ''' <summary>
    ''' Contains the Where part of the SQL sentence to bind the property
    ''' </summary>
    Friend _WhereSentence As String

    ''' <summary>
    ''' Label associated to the property on the UI
    ''' </summary>
    Friend _Label As String

    ''' <summary>
    ''' Defines if the Property can be edited in the UI
    ''' </summary>
    Friend _Locked As Boolean

    ''' <summary>
    ''' Default value when creating new records on the UI
    ''' </summary>
    Friend _DefaultValue As String

    ''' <summary>
    ''' Defines if the DefaultValue remains the same when creating new records
    ''' else the DefaultValue will be set to the one of the last new record
    ''' </summary>
    Friend _PersistDefaultValue As Boolean

    ''' <summary>
    ''' Defines if the DefaultValue should be changed with the the one retrieved 
    ''' from the DB. By default the one from the DB will be considered
    ''' </summary>
    Friend _IgnoreDBDefaultValue As Boolean

    ''' <summary>
    ''' Defines if the DefaultValue is a simple variable which no need to be taken from the DB.
    ''' Becomes useful to avoid extra Calls to the DB on edit or new status. Just makes sense
    ''' for new or non permanent values.
    ''' </summary>
    Friend _DetachedFromDB As Boolean

    ''' <summary>
    ''' SQL Sentence in charge of searching Records in a Collection
    ''' </summary>
    Friend _SearchFunction As String

    ''' <summary>
    ''' Collectin where is the SearchFunctionPoints
    ''' </summary>
    Friend _SearchCollection As String

    ''' <summary>
    ''' SearchWhere sentence to be used for the SearchSentence
    ''' </summary>
    Friend _SearchWhere As String

    ''' <summary>
    ''' Fields to be returned by the SearchFunction
    ''' </summary>
    Friend _SearchReturnFields As String

    ''' <summary>
    ''' Object Securit associated to the Sentence
    ''' </summary>
    Friend _SecurityObject As String

    ''' <summary>
    ''' Object assoc to the the AllowNewFunct
    ''' </summary>
    Friend _AllowNewObject As String

    ''' <summary>
    ''' SQLSetence in charge of letting now if a NewRecord can be created
    ''' </summary>
    Friend _AllowNewFunction As String

    ''' <summary>
    ''' Returned fields of the AllowNewFunction to determine if a NewRecord can be created
    ''' </summary>
    Friend _AllowNewReturnFields As String

    ''' <summary>
    ''' Default values to be take in account on the AllowNew check
    ''' </summary>
    Friend _AllowNewDefaults As String

    ''' <summary>
    ''' Object name used for link on the property when it represents a ClickableLink
    ''' </summary>
    Friend _ObjNameLink As String

    ''' <summary>
    ''' SQL filter to be used when the link is executed
    ''' </summary>
    Friend _ObjWhereLink As String

    ''' <summary>
    ''' Mode to be used for the loaded object to by the link
    ''' </summary>
    Friend _ObjModeLink As String

    ''' <summary>
    ''' Name for the page to be opened
    ''' </summary>
    Friend _PageNameLink As String

    ''' <summary>
    ''' Id in the DocFrames to be used as target for the new page
    ''' </summary>
    Friend _TargetIdLink As String

    ''' <summary>
    ''' Defines the CSS to be applied to the UI element
    ''' </summary>
    Friend _Style As String

    ''' <summary>
    ''' Contains the CssClass to be applied to the UI element
    ''' </summary>
    Friend _CssClass As String

    ''' <summary>
    ''' Defines the CSS to be applied to the label of the UI element
    ''' </summary>
    Friend _LabelStyle As String

    ''' <summary>
    ''' Contains the CssClass to be applied to the label of the UI element
    ''' </summary>
    Friend _LabelCssClass As String

    ''' <summary>
    ''' Defines the number of decimals to be used for in forts type properties on the UI element
    ''' </summary>
    Friend _DecimalPlaces As Integer

    ''' <summary>
    ''' Defines the path where the generated file is going to be saved for file properties on the UI element
    ''' </summary>
    Friend _RootPath As String

    ''' <summary>
    ''' Defines string format to be used for Numeric, datetime, date, time nad numberedit property types
    ''' </summary>
    Friend _FormatString As String

    ''' <summary>
    ''' Defines Template to be used. For ExtensibleObject contains the Xtype. For Report is the SQLReportDefinition Id
    ''' </summary>
    Friend _Template As String

    ''' <summary>
    ''' Custom Parameter to be used in rescpective secured Functions
    ''' </summary>
    Friend _Tag As String

    ''' <summary>
    ''' Defines BD Conn to be used when execute the SqlSentence in the BackEnd
    ''' </summary>
    Friend _ConnStringId As String

    ''' <summary>
    ''' Identifies the Help article to be shown for this property
    ''' </summary>
    Friend _HelpId As String

    ''' <summary>
    ''' Defines if the property is required or not
    ''' </summary>
    Friend _IsRequired As Boolean

    ''' <summary>
    ''' Contains the message to be issued as warning when the property is not informed
    ''' </summary>
    Friend _IsRequiredMessage As String

    ''' <summary>
    ''' Defines the min value to be allowed for numeric types of property
    ''' </summary>
    Friend _MinValue As String

    ''' <summary>
    ''' Defines the max value to be allowed for numeric types of property
    ''' </summary>
    Friend _MaxValue As String

    ''' <summary>
    ''' Contains the message to be issued as warning when mon value is not matched
    ''' </summary>
    Friend _MinValueMessage As String

    ''' <summary>
    ''' Contains the message to be issued as warning when max value is not matched
    ''' </summary>
    Friend _MaxValueMessage As String

    ''' <summary>
    ''' Regular expression to validate a certain property
    ''' </summary>
    Friend _RegExp As String

    ''' <summary>
    ''' Contains the message to be issued as warning when the property is not matched by the regular expression
    ''' </summary>
    Friend _RegExpText As String

    ''' <summary>
    ''' Contains a Sql Sentence to be executed in order to validate the value of the property
    ''' </summary>
    Friend _SQLValidator As String

    ''' <summary>
    ''' Contains the message to be issued as error when the SqlValidator cheks false
    ''' </summary>
    Friend _ValidatorMessage As String

    ''' <summary>
    ''' Contains the name of a ProtectedProcess existing in the ProtectedProcess definition
    ''' </summary>
    Friend _OnChangeProcessName As String

    ''' <summary>
    ''' Defines a javascript function to be executed on the UI layer when property value is changed
    ''' </summary>
    Friend _OnChangeJsFunction As String

    ''' <summary>
    ''' Placeholder Text to be displayed on the UI component if apply
    ''' </summary>
    Friend _PlaceHolder As String

    ''' <summary>
    ''' Webcomponent to be used for online edit
    ''' </summary>
    Friend _WebComponent As String

    ''' <summary>
    ''' Webcomponent to be used for offline edit
    ''' </summary>
    Friend _OfflineWebComponent As String

    ''' <summary>
    ''' IconClass associated to this property
    ''' </summary>
    Friend _IconClass As String

    ''' <summary>
    ''' Name of the toolbar to be shown for this property
    ''' </summary>
    Friend _ToolbarName As String

    ''' <summary>
    ''' Separator to be used for splitting numeric values stored in a string
    ''' </summary>
    Friend _Separator As String

    ''' <summary>
    ''' Defines if the Prop has to be autoincremented when a record is inserted
    ''' </summary>
    Friend _AutoIncrement As Boolean

    ''' <summary>
    ''' Sql Sentence to be executed in order to Autoincrement prop value
    ''' </summary>
    Friend _AutoIncrementFunction As String

    ''' <summary>
    ''' Max num of characters to be allowed to the users. Just useful for textfields,areas, image text... property types
    ''' </summary>
    Friend _MaxNumOfChars As Integer = 0

    ''' <summary>
    ''' Identifies the Datatype for databases which types are different than Net ones
    ''' </summary>
    Private _DataTypeSQL As System.Data.DbType

    ''' <summary>
    ''' Name of the table this property belongs to
    ''' </summary>
    Friend _TableName As String

    ''' <summary>
    ''' Total number of Rows to be shown in a Dropdown
    ''' </summary>
    Public DropDownRows As Integer = 0

    ''' <summary>
    ''' Defines the Database type of the property
    ''' </summary>
    Friend _DBType As OBRIVIA.Data.eDBType

    ''' <summary>
    ''' Collection of dependencies to be proccessed for this property
    ''' </summary>
    Friend _DependingProperties As ArrayList = New ArrayList

    ''' <summary>
    ''' Defines the Properties and Values on which this property depends
    ''' </summary>
    Friend _DependingFrom As ArrayList = New ArrayList

    ''' <summary>
    ''' Collection of Values for a property (Options of a combolist)
    ''' </summary>
    Friend _DropDownValues As List(Of BaseCollection)

    ''' <summary>
    ''' Defines if a property can view just the property using Security
    ''' </summary>
    Public CanView As Boolean = True

    ''' <summary>
    ''' Defines if a property can edit the Value just using Security
    ''' </summary>
    Public CanEdit As Boolean = True

    ''' <summary>
    ''' Defines the kind of path to be used for the saving of objects
    ''' </summary>
    Friend _RootPathType As String

    ''' <summary>
    ''' Defines if the changes on the property reset all its dependencies
    ''' </summary>
    Friend _CascadeDependencies As Boolean

    ''' <summary>
    ''' Defines the type of compression to be applied in Image Properties
    ''' </summary>
    Friend _ImageCompressionType As Integer

    ''' <summary>
    ''' Defines the max width to be allowed in Image properties
    ''' </summary>
    Friend _ImageMaxWidth As Integer

    ''' <summary>
    ''' Defines the max heigth to be allowed in Image properties
    ''' </summary>
    Friend _ImageMaxHeight As Integer

    ''' <summary>
    ''' Contains the Id of the extension associated to the Props (if any and just for ExtensibleObjects)
    ''' </summary>
    Friend _ExtensionId As String

    ''' <summary>
    ''' Contains the allowed Extensions for the p
    ''' </summary>
    Friend _Extensions As String

    ''' <summary>
    ''' Defines if the a property is like a simple function without being linked to any define property
    ''' </summary>
    Friend _IsFunction As Boolean

    ''' <summary>
    ''' Defines if ListValues will be already populated (only one available event using Sql and filtered by the selected values in different properties)
    ''' </summary>
    Friend _Autoselect As Boolean

    ''' <summary>
    ''' Defines if the modifications on a property cause the execution of dependencies on other deps
    ''' </summary>
    Friend _HasDependencies As Boolean

    ''' <summary>
    ''' Defines if the property has other propertied depending on it
    ''' </summary>
    Friend _HasDependingProperties As Boolean

    ''' <summary>
    ''' Defines if the property must throw all dependencies or just the property itself on invalid
    ''' </summary>
    Friend _ThrowDependenciesOnInvalid As Boolean

    ''' <summary>
    ''' Name of the object this prop belongs to
    ''' </summary>
    Friend _ObjectName As String

    ''' <summary>
    ''' Defines if the datatype is defined in an external def file
    ''' </summary>
    Friend _HasDefinition As Boolean

    ''' <summary>
    ''' NetFrm DataType of the Prop
    ''' </summary>
    Friend _DataType As System.Type = GetType(String)

    ''' <summary>
    ''' Barcode Readers associated to the component in the mobile version
    ''' </summary>
    Friend _BarcodeReaders As String

#End Region

#Region "Constructors"

    ''' <summary>
    ''' Initializes an instance of this class using the parameters
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Just initializes custom properties but not the obj one
    ''' </summary>
    Public Sub New(ByVal CustomPropertyName As String)

        ' Loads one custom property definition by name from the configuration database. Only
        ' the columns read below are set. Position, lock, mask, link (except TargetIdLink),
        ' validator, toolbar, autoincrement, dependency and image members keep their field
        ' defaults. _IsFunction stays False, _DataType stays String and _MaxNumOfChars stays
        ' 0. An unknown name returns no rows, and the constructor then ends without error with
        ' every member at its default, including a Nothing Name.
        Dim dm As DataManager = Nothing
        Dim bcParams As BaseCollection
        Dim dtData As DataTable = Nothing

        ''Fill Params
        bcParams = New BaseCollection
        ' The custom property name is the only input of the stored lookup.
        bcParams.Add(LNG.pfletEpCustPropName, CustomPropertyName)

        Try
            ' The definition comes from the configuration connection, not from _ConnStringId.
            ' That field is itself one of the values loaded from the row.
            dm = New DataManager(LNG.ConfigConnStringId)

            ' A False result means the stored call failed, and it is raised below with
            ' dm.LastException as its inner exception. The result table is read only after a
            ' True result.
            If dm.ExecuteStoredResult(LNG.pfletOpGetCustPropDef, bcParams, dtData) Then

                ''Init Gral Props
                If dtData.Rows.Count > 0 Then

                    'Add the properties to OProperty

                    Me._Name = dtData.Rows(0).Item(LNG.pfletTbConfigObjectPropertyColObjectPropPropName).ToString ''VarChar(25)	Checked
                    ' Every value here comes from the first row; any further rows returned for
                    ' the same name are ignored.
                    Me._ControlType = dtData.Rows(0).Item(LNG.pfletTbConfigObjectPropertyColControlType).ToString ''VARCHAR(20)	Checked
                    Me._WebComponent = dtData.Rows(0).Item(LNG.pfletTbConfigObjectPropertyColWebComp).ToString ''VarChar(50)	Checked
                    Me._OfflineWebComponent = dtData.Rows(0).Item(LNG.pfletTbConfigObjectPropertyColOfflineWebCompName).ToString ''VARCHAR(50)	Checked
                    ' The combo queries are stored in plain text. The public SQLSentence and
                    ' SQLEditSentence getters encrypt them on each read.
                    Me._SQlSentence = dtData.Rows(0).Item(LNG.pfletTbConfigObjectPropertyColSQLSentence).ToString ''VarChar(500)	Checked
                    Me._SQLEditSentence = dtData.Rows(0).Item(LNG.pfletTbConfigObjectPropertyColSQLEditSentence).ToString ''VarChar(500)	Checked
                    Me._SQLFilter = dtData.Rows(0).Item(LNG.pfletTbConfigObjectPropertyColSQLFilter).ToString '' VarChar(250)	Checked
                    Me._SQLValueField = dtData.Rows(0).Item(LNG.pfletTbConfigObjectPropertyColSQLValueField).ToString '' VarChar(25)	Checked
                    Me._SQLDisplayField = dtData.Rows(0).Item(LNG.pfletTbConfigObjectPropertyColSQLDisplayField).ToString '' VarChar(25)	Checked
                    Me._WhereSentence = dtData.Rows(0).Item(LNG.pfletTbConfigObjectPropertyColWhereSentence).ToString '' VarChar(250)	Checked
                    Me._Label = dtData.Rows(0).Item(LNG.pfletTbConfigObjectPropertyColLabel).ToString '' VarChar(100)	Checked
                    ' CInt and CBool reject DBNull, so Height, Width, the three default-value
                    ' flags and IsRequired must not be null in the row; a null in any of them
                    ' fails the whole constructor. Text columns turn DBNull into an empty
                    ' string through ToString, so a null Label yields "" rather than Nothing.
                    Me._Height = CInt(dtData.Rows(0).Item(LNG.pfletTbConfigObjectPropertyColHeight)) '' Tinyint
                    Me._Width = CInt(dtData.Rows(0).Item(LNG.pfletTbConfigObjectPropertyColWidth)) '' Tinyint
                    Me._DefaultValue = dtData.Rows(0).Item(LNG.pfletTbConfigObjectPropertyColDefaultValue).ToString '' VarChar(250)	Checked
                    Me._PersistDefaultValue = CBool(dtData.Rows(0).Item(LNG.pfletTbConfigObjectPropertyColPersistDefaultValue)) '' YesNo
                    Me._IgnoreDBDefaultValue = CBool(dtData.Rows(0).Item(LNG.pfletTbConfigObjectPropertyColIgnoreDBDefaultValue)) '' YesNo
                    Me._DetachedFromDB = CBool(dtData.Rows(0).Item(LNG.pfletTbConfigObjectPropertyColDetachedFromDB)) '' YesNo
                    Me._SearchFunction = dtData.Rows(0).Item(LNG.pfletTbConfigObjectPropertyColSearchFunction).ToString ''VarChar(250)	Checked
                    Me._SearchCollection = dtData.Rows(0).Item(LNG.pfletTbConfigObjectPropertyColSearchCollection).ToString ''VarChar(25)	Checked
                    Me._SearchWhere = dtData.Rows(0).Item(LNG.pfletTbConfigObjectPropertyColSearchWhere).ToString ''VarChar(250)	Checked
                    Me._SearchReturnFields = dtData.Rows(0).Item(LNG.pfletTbConfigObjectPropertyColSearchReturnFields).ToString ''VarChar(250)	Checked
                    Me._SecurityObject = dtData.Rows(0).Item(LNG.pfletTbConfigObjectPropertyColSecurityObject).ToString ''Varchar(25)	Checked
                    Me._AllowNewObject = dtData.Rows(0).Item(LNG.pfletTbConfigObjectPropertyColAllowNewObjectName).ToString ''Varchar(25)	Checked
                    Me._AllowNewFunction = dtData.Rows(0).Item(LNG.pfletTbConfigObjectPropertyColAllowNewFunction).ToString ''Varchar(250)	Checked
                    Me._AllowNewReturnFields = dtData.Rows(0).Item(LNG.pfletTbConfigObjectPropertyColAllowNewReturnFields).ToString ''Varchar(250)	Checked
                    Me._AllowNewDefaults = dtData.Rows(0).Item(LNG.pfletTbConfigObjectPropertyColAllowNewDefaults).ToString ''Varchar(100)	Checked
                    Me._TargetIdLink = dtData.Rows(0).Item(LNG.pfletTbConfigObjectPropertyColTargetId).ToString ''varchar(254)
                    Me._Style = dtData.Rows(0).Item(LNG.pfletTbConfigObjectPropertyColStyle).ToString ''varchar(50)
                    Me._CssClass = dtData.Rows(0).Item(LNG.pfletTbConfigObjectPropertyColCssClass).ToString ''varchar(254)
                    Me._LabelStyle = dtData.Rows(0).Item(LNG.pfletTbConfigObjectPropertyColLabelStyle).ToString ''varchar(50)
                    Me._LabelCssClass = dtData.Rows(0).Item(LNG.pfletTbConfigObjectPropertyColLabelCssClass).ToString ''varchar(254)
                    ' DecimalPlaces is always 0 for a property loaded here, because no column
                    ' is read for it.
                    Me._DecimalPlaces = 0 ''tinyint
                    Me._RootPath = dtData.Rows(0).Item(LNG.pfletTbConfigObjectPropertyColRootPath).ToString ''varchar(254)
                    Me._FormatString = dtData.Rows(0).Item(LNG.pfletTbConfigObjectPropertyColFormatString).ToString ''Varchar(25)	Checked
                    Me._Template = dtData.Rows(0).Item(LNG.pfletTbConfigObjectPropertyColTemplate).ToString ''Varchar(254)	Unchecked
                    Me._Tag = dtData.Rows(0).Item(LNG.pfletTbConfigObjectPropertyColTag).ToString ''varchar(250)
                    Me._HelpId = dtData.Rows(0).Item(LNG.pfletTbConfigObjectPropertyColHelpID).ToString ''varchar(250)
                    Me._IsRequired = CBool(dtData.Rows(0).Item(LNG.pfletTbConfigObjectPropertyColIsRequired)) ''Yes/No
                    Me._IsRequiredMessage = dtData.Rows(0).Item(LNG.pfletTbConfigObjectPropertyColIsRequiredText).ToString ''varchar(254)
                    Me._MinValue = dtData.Rows(0).Item(LNG.pfletTbConfigObjectPropertyColMinValue).ToString ''Varchar(25)	Checked
                    Me._MinValueMessage = dtData.Rows(0).Item(LNG.pfletTbConfigObjectPropertyColMinValueText).ToString ''Varchar(25)	Checked
                    Me._MaxValue = dtData.Rows(0).Item(LNG.pfletTbConfigObjectPropertyColMaxValue).ToString ''Varchar(25)	Checked
                    Me._MaxValueMessage = dtData.Rows(0).Item(LNG.pfletTbConfigObjectPropertyColMaxValueText).ToString ''Varchar(25)	Checked
                    Me._RegExp = dtData.Rows(0).Item(LNG.pfletTbConfigObjectPropertyColRegExp).ToString ''Varchar(250)	Checked
                    Me._RegExpText = dtData.Rows(0).Item(LNG.pfletTbConfigObjectPropertyColRegExpText).ToString ''Varchar(500)	Checked
                    Me._OnChangeJsFunction = dtData.Rows(0).Item(LNG.pfletTbConfigObjectPropertyColOnChangeJsFunctionName).ToString ''Varchar(25)	Checked
                    Me._OnChangeProcessName = dtData.Rows(0).Item(LNG.pfletTbConfigObjectPropertyColOnChangeProcess).ToString ''Varchar(25)	Checked
                    Me._PlaceHolder = dtData.Rows(0).Item(LNG.pfletTbConfigObjectPropertyColPlaceHolder).ToString ''Varchar(500)	Checked
                    Me._Separator = dtData.Rows(0).Item(LNG.pfletTbConfigObjectPropertyColSeparator).ToString ''VarChar(5)	Checked
                    ' From here on, the property's own queries in LoadListValues run on this
                    ' connection id.
                    Me._ConnStringId = dtData.Rows(0).Item(LNG.pfletTbConfigObjectPropertyColConnStringId).ToString ''varchar(250)
                    Me._IconClass = dtData.Rows(0).Item(LNG.pfletTbConfigObjectPropertyColIconClass).ToString ''varchar(500)
                    Me._BarcodeReaders = dtData.Rows(0).Item(LNG.pfletTbConfigObjectPropertyColBarcodeReaderType).ToString ''varchar(500)

                End If

            Else

                ' This throw sits inside the Try, so the catch below wraps it once more.
                ' Callers receive a LocalizedException whose inner exception is this
                ' InvalidOperationException.
                Throw New InvalidOperationException(LNG.ExpExecStoredResultFailed, dm.LastException)
            End If

        Catch ex As Exception

            ' Every failure, including cast errors on null columns, leaves the constructor as
            ' a LocalizedException with the original as inner exception, and no instance
            ' reaches the caller.
            Throw New LocalizedException(ex, LNG.ExpObjPropNewFromDefFailed, LocalizedException.SeverityTypes.Error)

        Finally

            ' Runs on success, on a failed call and on an exception alike, so the
            ' configuration connection opened above is released on each of those paths.
            If Not dm Is Nothing Then
                dm.Close()
            End If

        End Try

    End Sub

#End Region

#Region "General Methods"

    ''' <summary>
    ''' Sets the new values from a customized property to an existing one from an ObjPropCollection
    ''' </summary>
    ''' <param name="CustomProperty">The new properties to set</param>
    Public Sub SetNewValues(ByVal CustomProperty As ObjectProperty)

        ' Overlays a customized definition on a property already held in a collection. Only
        ' the members assigned below change. SQLDisplayField, WhereSentence, Label, Width,
        ' Height, Style, RootPath, FormatString, Tag, HelpId, the min/max and
        ' regular-expression rules, Separator, IconClass and BarcodeReaders keep this
        ' property's values, even though the loading constructor reads all of them. A Nothing
        ' argument fails on the first read, before any member changes.
        Try

            ''Init Gral Props
            Me._Name = CustomProperty._Name
            Me._ControlType = CustomProperty._ControlType
            Me._WebComponent = CustomProperty._WebComponent
            Me._OfflineWebComponent = CustomProperty._OfflineWebComponent
            Me._CssClass = CustomProperty._CssClass
            Me._LabelCssClass = CustomProperty._LabelCssClass
            Me._LabelStyle = CustomProperty._LabelStyle
            Me._PlaceHolder = CustomProperty._PlaceHolder
            Me._DefaultValue = CustomProperty._DefaultValue
            Me._DetachedFromDB = CustomProperty._DetachedFromDB
            Me._IgnoreDBDefaultValue = CustomProperty._IgnoreDBDefaultValue
            Me._PersistDefaultValue = CustomProperty._PersistDefaultValue
            Me._SQLValueField = CustomProperty._SQLValueField
            Me._SQLFilter = CustomProperty._SQLFilter
            Me._SQlSentence = CustomProperty._SQlSentence
            Me._SQLEditSentence = CustomProperty._SQLEditSentence
            Me._Template = CustomProperty._Template
            Me._IsRequired = CustomProperty._IsRequired
            Me._IsRequiredMessage = CustomProperty._IsRequiredMessage
            Me._SearchFunction = CustomProperty._SearchFunction
            Me._SearchCollection = CustomProperty._SearchCollection
            Me._SearchWhere = CustomProperty._SearchWhere
            Me._SearchReturnFields = CustomProperty._SearchReturnFields
            Me._SecurityObject = CustomProperty._SecurityObject
            Me._AllowNewObject = CustomProperty._AllowNewObject
            Me._AllowNewFunction = CustomProperty._AllowNewFunction
            Me._AllowNewReturnFields = CustomProperty._AllowNewReturnFields
            Me._AllowNewDefaults = CustomProperty._AllowNewDefaults
            Me._TargetIdLink = CustomProperty._TargetIdLink
            Me._OnChangeJsFunction = CustomProperty._OnChangeJsFunction
            Me._OnChangeProcessName = CustomProperty._OnChangeProcessName
            ' The connection id travels with the queries, so the custom SQL runs on the custom
            ' definition's connection.
            Me._ConnStringId = CustomProperty._ConnStringId

        Catch ex As Exception

            ' Any error, in practice a Nothing argument, is rethrown with the original as
            ' inner exception.
            Throw New LocalizedException(ex, LNG.ExpOProperCustFAilReplace, LocalizedException.SeverityTypes.Error)

        End Try

    End Sub

    ''' <summary>
    ''' Get the Value of a certain Sentence for autoincrement properties,
    ''' In case that AutoIncrementFunction is not set up, generate it using dedicated methods
    ''' </summary>
    ''' <param name="dm">Dm to be used to access DB info</param>
    ''' <returns>Generated SQL sentence to get a valid autoincrement value</returns>
    Public Function AutoIncrementSentence(ByVal dm As DataManager) As String

        ' Picks the SQL that yields the next value. A configured _AutoIncrementFunction is
        ' used as it stands; otherwise the text is built from a resource. dm is used only to
        ' quote names on the last branch, so it may be Nothing when a function is configured
        ' or the type is SByte.
        Dim sentence As String

        Try

            ''Generate the SQLSentence
            If Util.IsBlank(_AutoIncrementFunction) Then

                ' DataTypeSQL defaults to DbType.AnsiString, the enum's zero value. An unset
                ' type therefore takes the IdentitySql branch, never this one.
                If DataTypeSQL = System.Data.DbType.SByte Then

                    ' String.Format receives no arguments here. The resource text must contain
                    ' no {n} placeholders, which would raise FormatException, and doubled
                    ' braces come out single.
                    sentence = String.Format(LNG.IdentitySqlRandom)

                Else
                    ' {0} receives the quoted column name and {1} the quoted table name. With
                    ' OpenQuote "[" and CloseQuote "]", Name "Id" and TableName "Orders" give
                    ' "[Id]" and "[Orders]". A Nothing TableName gives "[]".
                    sentence = String.Format(LNG.IdentitySql, dm.OpenQuote & Me.Name & dm.CloseQuote, dm.OpenQuote & Me.TableName & dm.CloseQuote)

                End If

            Else

                ' A configured function is returned verbatim, with no quoting and no
                ' default-variable parsing applied here.
                sentence = _AutoIncrementFunction

            End If

            Return sentence

        Catch ex As Exception

            ' Failures, such as a Nothing dm on the generated branch, leave as
            ' LocalizedException with the original inside.
            Throw New LocalizedException(ex, LNG.ExpOGetAutoIncSentenceFail, LocalizedException.SeverityTypes.Error)

        End Try

    End Function

    ''' <summary>
    ''' Defines if a property has got a value or not.
    ''' i.e. false if it is a label but true if it is a textbox
    ''' </summary>
    ''' <returns>False if the propery is a label type, else True</returns>
    Public Function IsValuableType() As Boolean

        ' ControlType is lowered before the comparison, so only lower-case PPTypeLabel and
        ' PPTypeImageLabel values can ever match; LoadListValues compares ControlType
        ' case-sensitively instead. ControlType must not be Nothing here, or ToLower raises
        ' NullReferenceException.
        If Me.ControlType.ToLower = LNG.PPTypeLabel OrElse Me.ControlType.ToLower = LNG.PPTypeImageLabel Then

            Return False

        Else

            Return True

        End If

    End Function

    ''' <summary>
    ''' Clones the attributes from other object
    ''' </summary>
    ''' <param name="aRepPropiedad">Object to be copied</param>
    Public Sub CloneFrom(aRepPropiedad As ObjectProperty)

        ' Copies member by member with no Try. A Nothing source raises NullReferenceException
        ' on the first read, before anything changes. _IsFunction, _DropDownValues, CanView
        ' and CanEdit are not copied and keep this object's values; _IsFunction decides how
        ' SQLFilter and SQLValidator are returned.
        Dim RepPropiedad As ObjectProperty = aRepPropiedad

        _Name = RepPropiedad._Name
        _PositionX = RepPropiedad._PositionX
        _PositionY = RepPropiedad._PositionY
        _Width = RepPropiedad._Width
        _Height = RepPropiedad._Height
        _Hide = RepPropiedad._Hide
        _ClientReadOnly = RepPropiedad._ClientReadOnly
        _FormDisplay = RepPropiedad._FormDisplay
        _SearchTypes = RepPropiedad._SearchTypes
        _DefaultSearchType = RepPropiedad._DefaultSearchType
        _ControlType = RepPropiedad._ControlType
        _Mask = RepPropiedad._Mask
        _SQlSentence = RepPropiedad._SQlSentence
        _SQLEditSentence = RepPropiedad._SQLEditSentence
        _SQLFilter = RepPropiedad._SQLFilter
        _SQLValueField = RepPropiedad._SQLValueField
        _SQLDisplayField = RepPropiedad._SQLDisplayField
        _SQLObjectName = RepPropiedad._SQLObjectName
        _SQLViewName = RepPropiedad._SQLViewName
        _SQLOfflineSentence = RepPropiedad._SQLOfflineSentence
        _SQLOfflineOrderBy = RepPropiedad._SQLOfflineOrderBy
        _WhereSentence = RepPropiedad._WhereSentence
        _Label = RepPropiedad._Label
        _Locked = RepPropiedad._Locked
        _DefaultValue = RepPropiedad._DefaultValue
        _PersistDefaultValue = RepPropiedad._PersistDefaultValue
        _IgnoreDBDefaultValue = RepPropiedad._IgnoreDBDefaultValue
        _DetachedFromDB = RepPropiedad._DetachedFromDB
        _SearchFunction = RepPropiedad._SearchFunction
        _SearchCollection = RepPropiedad._SearchCollection
        _SearchWhere = RepPropiedad._SearchWhere
        _SearchReturnFields = RepPropiedad._SearchReturnFields
        _SecurityObject = RepPropiedad._SecurityObject
        _AllowNewObject = RepPropiedad._AllowNewObject
        _AllowNewFunction = RepPropiedad._AllowNewFunction
        _AllowNewReturnFields = RepPropiedad._AllowNewReturnFields
        _AllowNewDefaults = RepPropiedad._AllowNewDefaults
        _ObjNameLink = RepPropiedad._ObjNameLink
        _ObjWhereLink = RepPropiedad._ObjWhereLink
        _ObjModeLink = RepPropiedad._ObjModeLink
        _PageNameLink = RepPropiedad._PageNameLink
        _TargetIdLink = RepPropiedad._TargetIdLink
        _Style = RepPropiedad._Style
        _CssClass = RepPropiedad._CssClass
        _LabelStyle = RepPropiedad._LabelStyle
        _LabelCssClass = RepPropiedad._LabelCssClass
        _DecimalPlaces = RepPropiedad._DecimalPlaces
        _RootPath = RepPropiedad._RootPath
        _FormatString = RepPropiedad._FormatString
        _Template = RepPropiedad._Template
        _Tag = RepPropiedad._Tag
        _HelpId = RepPropiedad._HelpId
        _ConnStringId = RepPropiedad._ConnStringId
        _IsRequired = RepPropiedad._IsRequired
        _IsRequiredMessage = RepPropiedad._IsRequiredMessage
        _MinValue = RepPropiedad._MinValue
        _MinValueMessage = RepPropiedad._MinValueMessage
        _MaxValue = RepPropiedad._MaxValue
        _MaxValueMessage = RepPropiedad._MaxValueMessage
        _RegExp = RepPropiedad._RegExp
        _RegExpText = RepPropiedad._RegExpText
        _SQLValidator = RepPropiedad._SQLValidator
        _ValidatorMessage = RepPropiedad._ValidatorMessage
        _OnChangeJsFunction = RepPropiedad._OnChangeJsFunction
        _OnChangeProcessName = RepPropiedad._OnChangeProcessName
        _PlaceHolder = RepPropiedad._PlaceHolder
        _WebComponent = RepPropiedad._WebComponent
        _OfflineWebComponent = RepPropiedad._OfflineWebComponent
        _IconClass = RepPropiedad._IconClass
        _ToolbarName = RepPropiedad._ToolbarName
        _Separator = RepPropiedad._Separator
        _AutoIncrement = RepPropiedad._AutoIncrement
        _AutoIncrementFunction = RepPropiedad._AutoIncrementFunction
        _CascadeDependencies = RepPropiedad._CascadeDependencies
        _RootPathType = RepPropiedad._RootPathType
        _ObjectName = RepPropiedad._ObjectName
        _HasDefinition = RepPropiedad._HasDefinition
        _DataType = RepPropiedad._DataType
        ' Copied through the Friend property, which reads and writes _DataTypeSQL directly.
        SQLDataType = RepPropiedad.SQLDataType
        _MaxNumOfChars = RepPropiedad._MaxNumOfChars
        _TableName = RepPropiedad._TableName
        DropDownRows = RepPropiedad.DropDownRows
        _DBType = RepPropiedad._DBType
        ' The two dependency ArrayLists are shared, not copied. Adding or removing an entry
        ' through either object changes both, until one of them is given a new list.
        _DependingProperties = RepPropiedad._DependingProperties
        _DependingFrom = RepPropiedad._DependingFrom
        _ImageCompressionType = RepPropiedad._ImageCompressionType
        _ImageMaxWidth = RepPropiedad._ImageMaxWidth
        _ImageMaxHeight = RepPropiedad._ImageMaxHeight
        _ExtensionId = RepPropiedad._ExtensionId
        _Extensions = RepPropiedad._Extensions
        _HasDependencies = RepPropiedad._HasDependencies
        _HasDependingProperties = RepPropiedad._HasDependingProperties
        _Autoselect = RepPropiedad._Autoselect
        _ThrowDependenciesOnInvalid = RepPropiedad._ThrowDependenciesOnInvalid
        _BarcodeReaders = RepPropiedad._BarcodeReaders

        RepPropiedad = Nothing


    End Sub

#End Region

#Region "Properties"

    ''' <summary>
    ''' Database datatype of the property, for internal use
    ''' </summary>
    Friend Property SQLDataType() As System.Data.DbType
        Get
            ' Unset, this is DbType.AnsiString, the enum's zero value.
            Return _DataTypeSQL
        End Get
        Set(ByVal value As System.Data.DbType)
            _DataTypeSQL = value
        End Set
    End Property

    ''' <summary>
    ''' Defines name of the objectname this prop belongs to
    ''' </summary>
    Public Property ObjectName() As String
        Get
            Return _ObjectName
        End Get
        Set(ByVal value As String)
            _ObjectName = value
        End Set
    End Property

    ''' <summary>
    ''' Defines if thie datatyope is defined in an external def file
    ''' </summary>
    Public ReadOnly Property HasDefinition() As Boolean
        Get
            Return _HasDefinition
        End Get
    End Property

    ''' <summary>
    ''' Name of the property
    ''' </summary>
    Public Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal value As String)
            ' Name is the key ObjectPropertyCollection takes at Add and Remove time. Setting
            ' it here, directly or through SetNewValues or CloneFrom, does not re-key an entry
            ' already stored under the earlier name.
            _Name = value
        End Set
    End Property

    ''' <summary>
    ''' Defines the x- coordinate where the Property is located on the Object
    ''' </summary>
    Public Property PositionX() As Integer
        Get
            Return _PositionX
        End Get
        Set(ByVal value As Integer)
            _PositionX = value
        End Set
    End Property

    ''' <summary>
    ''' Defines the y- coordinate where the Property is located on the Object
    ''' </summary>
    Public Property PositionY() As Integer
        Get
            Return _PositionY
        End Get
        Set(ByVal value As Integer)
            _PositionY = value
        End Set
    End Property

    ''' <summary>
    ''' Width allocated in equivalent chars to the Property on the Object
    ''' </summary>
    Public Property Width() As Integer
        Get
            Return _Width
        End Get
        Set(ByVal value As Integer)
            _Width = value
        End Set
    End Property

    ''' <summary>
    ''' Height allocated in equivalent rows to the Property on the Object
    ''' </summary>
    Public Property Height() As Integer
        Get
            Return _Height
        End Get
        Set(ByVal value As Integer)
            _Height = value
        End Set
    End Property

    ''' <summary>
    ''' Defines if the Property can be edited by the client
    ''' </summary>
    Public Property ClientReadOnly() As Boolean
        Get
            Return _ClientReadOnly
        End Get
        Set(ByVal value As Boolean)
            _ClientReadOnly = value
        End Set
    End Property

    ''' <summary>
    ''' Defines if the Property should be visible in the Form
    ''' </summary>
    Public Property FormDisplay() As Boolean
        Get
            Return _FormDisplay
        End Get
        Set(ByVal value As Boolean)
            _FormDisplay = value
        End Set
    End Property

    ''' <summary>
    ''' Defines if the Property should not be visible on the Object
    ''' </summary>
    Public Property Hide() As Boolean
        Get
            Return _Hide
        End Get
        Set(ByVal value As Boolean)
            _Hide = value
        End Set
    End Property

    ''' <summary>
    ''' Defines how the Property should be represented in the UI (Combo, Table, ...)
    ''' </summary>
    Public Property ControlType() As String
        Get
            Return _ControlType
        End Get
        Set(ByVal value As String)
            _ControlType = value
        End Set
    End Property

    ''' <summary>
    ''' Defines de default search type
    ''' </summary>
    Public Property DefaultSearchType() As String
        Get
            Return _DefaultSearchType
        End Get
        Set(ByVal value As String)
            _DefaultSearchType = value
        End Set
    End Property

    ''' <summary>
    ''' Defines an allowed list of search Types
    ''' </summary>
    Public Property SearchTypes() As String
        Get
            Return _SearchTypes
        End Get
        Set(ByVal value As String)
            _SearchTypes = value
        End Set
    End Property

    ''' <summary>
    ''' Contains the ExpType to be used for the Property (from system table EXPRMASKS)
    ''' </summary>
    Public ReadOnly Property Mask() As String
        Get
            Return _Mask
        End Get
    End Property

    ''' <summary>
    ''' Encrypted SqlSentence used for the ComboList values
    ''' </summary>
    Public Property SQLSentence() As String
        Get

            Dim enc As New Encryption
            ' A new Encryption instance encrypts the plain field on every read. The setter
            ' stores its value as given, so assigning back a value read here puts encrypted
            ' text into the plain field.
            Return enc.Encrypt(_SQlSentence)

        End Get
        Set(ByVal value As String)
            _SQlSentence = value
        End Set
    End Property

    ''' <summary>
    ''' Encrypted Sql Sentence to be used to get the Value in Edit Mode
    ''' </summary>
    Public ReadOnly Property SQLEditSentence() As String
        Get
            Dim enc As New Encryption
            ' A blank edit sentence returns the ajxSqlComboNoResults marker unencrypted; only
            ' a real sentence is encrypted.
            If Util.IsBlank(_SQLEditSentence) Then

                Return LNG.ajxSqlComboNoResults

            Else

                Return enc.Encrypt(_SQLEditSentence)
            End If
        End Get
    End Property

    ''' <summary>
    ''' Sql Filter to be used for filtering the SearchView
    ''' </summary>
    Public ReadOnly Property SQLFilter() As String
        Get

            Dim enc As New Encryption

            ' Function-type properties get their filter in plain text. When that filter is
            ' blank they fall through to Nothing at the end.
            If _IsFunction Then

                If Not Util.IsBlank(_SQLFilter) Then

                    Return _SQLFilter

                End If

            Else

                ' For a property with no filter but with a display field, a filter is built on
                ' the display field and then encrypted. For example, display field "Name"
                ' gives Encrypt("Name" & ajxSqlComboWhere & Noresults & ajxSqlComboEqualsTo).
                If Util.IsBlank(_SQLFilter) AndAlso Not Util.IsBlank(_SQLDisplayField) Then

                    Dim Noresults As String = LNG.ajxSqlComboNoResults

                    ' A non-blank sgAJAXSearchNoResultsLbl setting replaces the default text
                    ' with ajxAutoCompleteNoResults followed by the setting's value. An absent
                    ' or blank setting keeps ajxSqlComboNoResults.
                    If AppSettings.Contains(LNG.sgAJAXSearchNoResultsLbl) AndAlso
                        Not Util.IsBlank(AppSettings(LNG.sgAJAXSearchNoResultsLbl).Value) Then

                        Noresults = LNG.ajxAutoCompleteNoResults & AppSettings(LNG.sgAJAXSearchNoResultsLbl).Value

                    End If
                    Return enc.Encrypt(_SQLDisplayField & LNG.ajxSqlComboWhere & Noresults & LNG.ajxSqlComboEqualsTo)

                Else
                    ' Reached when a filter is set, or when both the filter and the display
                    ' field are blank; in the latter case the blank filter is encrypted as
                    ' well.
                    Return enc.Encrypt(_SQLFilter)

                End If

            End If

            ' Only function-type properties with a blank filter get here. Non-function
            ' properties always return from one of the branches above.
            Return Nothing

        End Get
    End Property

    ''' <summary>
    ''' SQLDisplayField to be used to fill the ComboList values
    ''' </summary>
    Public ReadOnly Property SQLDisplayField() As String
        Get
            Return _SQLDisplayField
        End Get
    End Property

    ''' <summary>
    ''' Contains the Field which value is the real one of the Property
    ''' </summary>
    Public ReadOnly Property SQLValueField() As String
        Get
            Return _SQLValueField
        End Get
    End Property

    ''' <summary>
    ''' Contains the Object associated to the SQLSentence
    ''' </summary>
    Public ReadOnly Property SQLObjectName() As String
        Get
            Return _SQLObjectName
        End Get
    End Property

    ''' <summary>
    ''' Contains the View which represents the Object
    ''' </summary>
    Public ReadOnly Property SQLViewName() As String
        Get
            Return _SQLViewName
        End Get
    End Property

    ''' <summary>
    ''' Contains the SQL to create the search Collection offline
    ''' </summary>
    Public ReadOnly Property SQLOfflineSentence() As String
        Get
            Return _SQLOfflineSentence
        End Get
    End Property

    ''' <summary>
    ''' Contains the Order by SQL chunk to be used for the offline sentence
    ''' </summary>
    Public ReadOnly Property SQLOfflineOrderBy() As String
        Get
            Return _SQLOfflineOrderBy
        End Get
    End Property

    ''' <summary>
    ''' Where Clause to be used in in the ComboList SqlSentence
    ''' </summary>
    Public ReadOnly Property WhereSentence() As String
        Get
            Return _WhereSentence
        End Get
    End Property

    ''' <summary>
    ''' Label associated to the property on the UI
    ''' </summary>
    Public Property Label() As String
        Get
            Return _Label
        End Get
        Set(ByVal value As String)
            _Label = value
        End Set
    End Property

    ''' <summary>
    ''' Label associated to the property on the UI
    ''' </summary>
    Public ReadOnly Property OriginalLabel() As String
        Get
            Return _Label
        End Get
    End Property

    ''' <summary>
    ''' Defines if the Property can be edited in the UI
    ''' </summary>
    Public Property Locked() As Boolean
        Get
            Return _Locked
        End Get
        Set(ByVal value As Boolean)
            _Locked = value
        End Set
    End Property

    ''' <summary>
    ''' Default value when creating new records on the UI
    ''' </summary>
    Public Property DefaultValue() As String
        Get
            Return _DefaultValue
        End Get
        Set(ByVal value As String)
            _DefaultValue = value
        End Set
    End Property

    ''' <summary>
    ''' Defines if the DefaultValue remains the same when creating new records
    ''' else the DefaultValue will be set to the one of the last new record
    ''' </summary>
    Public ReadOnly Property PersistDefaultValue() As Boolean
        Get
            ' PersistDefaultValue, IgnoreDBDefaultValue and DetachedFromDB are read-only in
            ' public. They change only through the loading constructor, SetNewValues,
            ' CloneFrom, SetDetachedFromDB or the Friend fields.
            Return _PersistDefaultValue
        End Get
    End Property

    ''' <summary>
    ''' Defines if the DefaultValue should be changed with the the one retrieved 
    ''' from the DB. By default the one from the DB will be considered
    ''' </summary>
    Public ReadOnly Property IgnoreDBDefaultValue() As Boolean
        Get
            Return _IgnoreDBDefaultValue
        End Get
    End Property

    ''' <summary>
    ''' Defines if the DefaultValue is a simple variable which no need to be taken from the DB.
    ''' Becomes useful to avoid extra Calls to the DB on edit or new status. Just makes sense
    ''' for new or non permanent values.
    ''' </summary>
    Public ReadOnly Property DetachedFromDB() As Boolean
        Get
            Return _DetachedFromDB
        End Get
    End Property

    ''' <summary>
    ''' SQL Sentence in charge of searching Records in a Collection
    ''' </summary>
    Public ReadOnly Property SearchFunction() As String
        Get
            Return _SearchFunction
        End Get
    End Property

    ''' <summary>
    ''' Collectin where is the SearchFunctionPoints
    ''' </summary>
    Public ReadOnly Property SearchCollection() As String
        Get
            Return _SearchCollection
        End Get
    End Property

    ''' <summary>
    ''' SearchWhere sentence to be used for the SearchSentence
    ''' </summary>
    Public ReadOnly Property SearchWhere() As String
        Get
            Return _SearchWhere
        End Get
    End Property

    ''' <summary>
    ''' Fields to be returned by the SearchFunction
    ''' </summary>
    Public ReadOnly Property SearchReturnFields() As String
        Get
            Return _SearchReturnFields
        End Get
    End Property

    ''' <summary>
    ''' Object Securit associated to the Sentence
    ''' </summary>
    Public ReadOnly Property SecurityObject() As String
        Get
            Return _SecurityObject
        End Get
    End Property

    ''' <summary>
    ''' Object assoc to the the AllowNewFunct
    ''' </summary>
    Public ReadOnly Property AllowNewObject() As String
        Get
            Return _AllowNewObject
        End Get
    End Property

    ''' <summary>
    ''' SQLSetence in charge of letting now if a NewRecord can be created
    ''' </summary>
    Public ReadOnly Property AllowNewFunction() As String
        Get
            Return _AllowNewFunction
        End Get
    End Property

    ''' <summary>
    ''' Returned fields of the AllowNewFunction to determine if a NewRecord can be created
    ''' </summary>
    Public ReadOnly Property AllowNewReturnFields() As String
        Get
            Return _AllowNewReturnFields
        End Get
    End Property

    ''' <summary>
    ''' Default values to be take in account on the AllowNew check
    ''' </summary>
    Public ReadOnly Property AllowNewDefaults() As String
        Get
            Return _AllowNewDefaults
        End Get
    End Property

    ''' <summary>
    ''' Object name used for link on the property when it represents a ClickableLink
    ''' </summary>
    Public Property ObjNameLink() As String
        Get
            Return _ObjNameLink
        End Get
        Set(ByVal value As String)
            _ObjNameLink = value
        End Set
    End Property

    ''' <summary>
    ''' SQL filter to be used when the link is executed
    ''' </summary>
    Public Property ObjWhereLink() As String
        Get
            Return _ObjWhereLink
        End Get
        Set(ByVal value As String)
            _ObjWhereLink = value
        End Set
    End Property

    ''' <summary>
    ''' Mode to be used for the loaded object to by the link
    ''' </summary>
    Public Property ObjModeLink() As String
        Get
            Return _ObjModeLink
        End Get
        Set(ByVal value As String)
            _ObjModeLink = value
        End Set
    End Property

    ''' <summary>
    ''' Page name to be used for the live object to be loaded
    ''' </summary>
    Public Property PageNameLink() As String
        Get
            Return _PageNameLink
        End Get
        Set(ByVal value As String)
            _PageNameLink = value
        End Set
    End Property

    ''' <summary>
    ''' Defines  the target id to be used opening a link or a menuitem
    ''' </summary>
    Public Property TargetIdLink() As String
        Get
            Return _TargetIdLink
        End Get
        Set(ByVal value As String)
            _TargetIdLink = value
        End Set
    End Property

    ''' <summary>
    ''' Contains the CSS to be applied to the UI object linked to the property
    ''' </summary>
    Public Property Style() As String
        Get
            Return _Style
        End Get
        Set(ByVal value As String)
            _Style = value
        End Set
    End Property
    ''' <summary>
    ''' Contains the CssClass to be applied to the UI object linked to the property
    ''' </summary>
    Public Property CssClass() As String
        Get
            Return _CssClass
        End Get
        Set(ByVal value As String)
            _CssClass = value
        End Set
    End Property

    ''' <summary>
    ''' Contains the CSS to be applied to the label of the property
    ''' </summary>
    Public Property LabelStyle() As String
        Get
            Return _LabelStyle
        End Get
        Set(ByVal value As String)
            _LabelStyle = value
        End Set
    End Property

    ''' <summary>
    ''' Contains the CssClass to be applied to the label of the property
    ''' </summary>
    Public Property LabelCssClass() As String
        Get
            Return _LabelCssClass
        End Get
        Set(ByVal value As String)
            _LabelCssClass = value
        End Set
    End Property

    ''' <summary>
    ''' Defines the max number of decimals to be allowed on the UI object linked
    ''' </summary>
    Public ReadOnly Property DecimalPlaces() As Integer
        Get
            Return _DecimalPlaces
        End Get
    End Property

    ''' <summary>
    ''' Defines the path where the generated file by the UI component is going to be saved
    ''' </summary>
    Public ReadOnly Property RootPath() As String
        Get
            Return _RootPath
        End Get
    End Property

    ''' <summary>
    ''' Defines a specific format string to be used on the UI object linked
    ''' </summary>
    Public ReadOnly Property FormatString() As String
        Get
            Return _FormatString
        End Get
    End Property

    ''' <summary>
    ''' Defines the template to be used for the Property in Reports, Extension definitions, TagCloud...
    ''' </summary>
    Public ReadOnly Property Template() As String
        Get
            Return _Template
        End Get
    End Property

    ''' <summary>
    ''' Custom Parameter to be used in respective secured Functions
    ''' </summary>
    Public Property Tag() As String
        Get
            Return _Tag
        End Get
        Set(ByVal value As String)
            _Tag = value
        End Set
    End Property

    ''' <summary>
    ''' Identifies the Help article to be shown for this property
    ''' </summary>
    Public Property HelpId() As String
        Get
            Return _HelpId
        End Get
        Set(ByVal value As String)
            _HelpId = value
        End Set
    End Property

    ''' <summary>
    ''' Id of the conn string to be used for this property or apply (SqlSentence, ValidatorSqlSentence
    ''' </summary>
    Public Property ConnStringId() As String
        Get
            Return _ConnStringId
        End Get
        Set(ByVal value As String)
            _ConnStringId = value
        End Set
    End Property

    ''' <summary>
    ''' Defines if the property is required or not
    ''' </summary>
    Public Property IsRequired() As Boolean
        Get
            Return _IsRequired
        End Get
        Set(ByVal value As Boolean)
            _IsRequired = value
        End Set
    End Property

    ''' <summary>
    ''' Contains the message to be issued as warning when the property is not informed
    ''' </summary>
    Public Property IsRequiredMessage() As String
        Get
            Return _IsRequiredMessage
        End Get
        Set(ByVal value As String)
            _IsRequiredMessage = value
        End Set
    End Property

    ''' <summary>
    ''' Defines the min value to be allowed for numeric types of property
    ''' </summary>
    Public ReadOnly Property MinValue() As String
        Get
            Return _MinValue
        End Get
    End Property

    ''' <summary>
    ''' Defines the max value to be allowed for numeric types of property
    ''' </summary>
    Public ReadOnly Property MaxValue() As String
        Get
            Return _MaxValue
        End Get
    End Property

    ''' <summary>
    ''' Contains the message to be issued as warning when min value is not matched
    ''' </summary>
    Public ReadOnly Property MinValueMessage() As String
        Get
            Return _MinValueMessage
        End Get
    End Property

    ''' <summary>
    ''' Contains the message to be issued as warning when max value is not matched
    ''' </summary>
    Public ReadOnly Property MaxValueMessage() As String
        Get
            Return _MaxValueMessage
        End Get
    End Property

    ''' <summary>
    ''' Regular expression to validate a certain property
    ''' </summary>
    Public ReadOnly Property RegExp() As String
        Get
            Return _RegExp
        End Get
    End Property
    ''' <summary>
    ''' Contains a the separator to be used for splitting numeric values stored in a string
    ''' </summary>
    Public ReadOnly Property Separator() As String
        Get
            Return _Separator
        End Get

    End Property

    ''' <summary>
    ''' Defines if the Prop has to be autoincremented when a record is inserted
    ''' </summary>
    Public ReadOnly Property AutoIncrement() As Boolean
        Get
            Return _AutoIncrement
        End Get
    End Property

    ''' <summary>
    ''' Contains a Sql Sentence to be executed in order to Autoincrement prop value 
    ''' according Its type (Integer, Numeric, Text)
    ''' </summary>
    Public ReadOnly Property AutoIncrementFunction() As String
        Get
            Return _AutoIncrementFunction
        End Get

    End Property

    ''' <summary>
    ''' Translated message to be issued when the property is not matched by the regular expression
    ''' </summary>
    Public ReadOnly Property RegExpText() As String
        Get
            ' A new Translator runs on every read, in the FEICustomProperty area. The
            ' untranslated text is reachable only through the Friend field.
            Return New Translator().Translate(_RegExpText, eTranslation_Areas.FEICustomProperty)
        End Get
    End Property

    ''' <summary>
    ''' Contains a Sql Sentence to be executed in order to validate the value of the property
    ''' </summary>
    Public ReadOnly Property SQLValidator() As String
        Get
            If _IsFunction Then

                ' Function-type validators are returned unencrypted. _SQLValidator must be set
                ' for them, since ToString on Nothing raises NullReferenceException.
                Return _SQLValidator.ToString

            Else

                Dim enc As New Encryption
                ' IIf is an ordinary function, so both arguments are evaluated. Encrypt runs
                ' even on a blank validator, and the no-results marker is then returned
                ' unencrypted.
                Return IIf(Util.IsBlank(_SQLValidator), LNG.ajxSqlComboNoResults, enc.Encrypt(_SQLValidator)).ToString

            End If

        End Get
    End Property

    ''' <summary>
    ''' Contains the message to be issued as error when the SqlValidator cheks false
    ''' </summary>
    Public ReadOnly Property ValidatorMessage() As String
        Get
            Return _ValidatorMessage
        End Get
    End Property

    ''' <summary>
    ''' Contains the name of a ProtectedProcess existing in the ProtectedProcess definition
    ''' </summary>
    Public Property OnChangeProcessName() As String
        Get
            Return _OnChangeProcessName
        End Get
        Set(ByVal value As String)
            _OnChangeProcessName = value
        End Set
    End Property

    ''' <summary>
    ''' Placeholder Text to be displayed on the UI component if apply
    ''' </summary>
    Public Property PlaceHolder() As String
        Get
            Return _PlaceHolder
        End Get
        Set(ByVal value As String)
            _PlaceHolder = value
        End Set
    End Property

    ''' <summary>
    ''' Defines a javascript function to be executed on the UI layer when property value is changed
    ''' </summary>
    Public ReadOnly Property OnChangeJsFunction() As String
        Get
            Return _OnChangeJsFunction
        End Get
    End Property

    ''' <summary>
    ''' Max num of characters to be allowed on imageText, Text, Areas... types of property on the UI
    ''' </summary>
    Public ReadOnly Property MaxNumOfChars() As Integer
        Get
            Return _MaxNumOfChars
        End Get
    End Property

    ''' <summary>
    ''' Defines the name of the table the Prop belongs to
    ''' </summary>
    Public Property TableName() As String
        Get
            Return _TableName
        End Get
        Set(ByVal value As String)
            _TableName = value
        End Set
    End Property

    ''' <summary>
    ''' Collection of dependencies to be proccessed for this property
    ''' </summary>
    Public Property DependingProperties() As ArrayList
        Get
            Return _DependingProperties
        End Get
        Set(ByVal value As ArrayList)
            ' The list is stored by reference, so the caller and this property share it from
            ' then on. A Nothing list makes CauseRefresh throw.
            _DependingProperties = value
        End Set
    End Property

    ''' <summary>
    ''' Defines if a change on this property causes a refresh (dependencies or OnChange process)
    ''' </summary>
    Public ReadOnly Property CauseRefresh() As Boolean
        Get
            ' Only DependingProperties and OnChangeProcessName count here; HasDependencies and
            ' OnChangeJsFunction do not. The list must not be Nothing, which the setter
            ' allows.
            If _DependingProperties.Count = 0 AndAlso Util.IsBlank(OnChangeProcessName) Then

                Return False

            Else

                Return True

            End If

        End Get

    End Property

    ''' <summary>
    ''' Defines the Properties and Values on which this property depends
    ''' </summary>
    Public Property DependingFrom() As ArrayList
        Get
            Return _DependingFrom
        End Get
        Set(ByVal value As ArrayList)
            ' Stored by reference like DependingProperties; CloneFrom also shares this list
            ' between source and copy.
            _DependingFrom = value
        End Set
    End Property

    ''' <summary>
    ''' Defines the DBType of the Prop
    ''' </summary>
    Public Property DBType() As eDBType
        Get
            Return _DBType
        End Get
        Set(ByVal value As eDBType)
            _DBType = value
        End Set
    End Property

    ''' <summary>
    ''' Defines the NetFrm DataType of the Prop
    ''' </summary>
    Public Overridable ReadOnly Property DataType() As String
        Get
            ' Type.ToString gives the full type name, so the field default GetType(String)
            ' reads as "System.String".
            Return _DataType.ToString
        End Get

    End Property

    ''' <summary>
    ''' Defines the Database datatype for this property if deferent than Net datatypes
    ''' </summary>
    Public ReadOnly Property DataTypeSQL() As System.Data.DbType
        Get
            Return SQLDataType
        End Get
    End Property

    ''' <summary>
    ''' Webcomponents to be used for online edit
    ''' </summary>
    Public ReadOnly Property WebComponent() As String
        Get
            Return _WebComponent
        End Get
    End Property

    ''' <summary>
    ''' Webcomponents to be used for offline edit
    ''' </summary>
    Public ReadOnly Property OfflineWebComponent() As String
        Get
            Return _OfflineWebComponent
        End Get
    End Property

    ''' <summary>
    ''' IconClass associated to this property
    ''' </summary>
    Public ReadOnly Property IconClass() As String
        Get
            Return _IconClass
        End Get
    End Property

    ''' <summary>
    ''' Name of the toolbar to be shown for this property
    ''' </summary>
    Public ReadOnly Property ToolbarName() As String
        Get
            Return _ToolbarName
        End Get
    End Property

    ''' <summary>
    ''' List of values allowed for this property
    ''' </summary>
    Public Property DropDownValues() As List(Of BaseCollection)
        Get
            Return _DropDownValues
        End Get
        Set(ByVal value As List(Of BaseCollection))
            ' Nothing until LoadListValues or a caller assigns it. LoadListValues replaces the
            ' whole list rather than appending to it.
            _DropDownValues = value
        End Set
    End Property

    ''' <summary>
    ''' Just to know which kind of path is expected to be used for the saving of objects
    ''' </summary>
    Public Property RootPathType() As String
        Get
            Return _RootPathType
        End Get
        Set(ByVal value As String)
            _RootPathType = value
        End Set
    End Property

    ''' <summary>
    ''' Just to know if the cascadeDependecies is on (Resetting all dependencies after each change) or not
    ''' </summary>
    Public Property CascadeDependencies() As Boolean
        Get
            Return _CascadeDependencies
        End Get
        Set(ByVal value As Boolean)
            _CascadeDependencies = value
        End Set
    End Property

    ''' <summary>
    ''' Defines the type of compression to be applied in Image Properties
    ''' </summary>
    Public Property ImageCompressionType() As Integer
        Get
            Return _ImageCompressionType
        End Get
        Set(ByVal value As Integer)
            _ImageCompressionType = value
        End Set
    End Property

    ''' <summary>
    ''' Defines the max width to be allowed in Image properties
    ''' </summary>
    Public Property ImageMaxWidth() As Integer
        Get
            Return _ImageMaxWidth
        End Get
        Set(ByVal value As Integer)
            _ImageMaxWidth = value
        End Set
    End Property

    ''' <summary>
    ''' Defines the max heigth to be allowed in Image properties
    ''' </summary>
    Public Property ImageMaxHeight() As Integer
        Get
            Return _ImageMaxHeight
        End Get
        Set(ByVal value As Integer)
            _ImageMaxHeight = value
        End Set
    End Property

    ''' <summary>
    ''' Contains the Id of the extension associated to the Props (if any and just for ExtensibleObjects)
    ''' </summary>
    Public ReadOnly Property ExtensionId() As String
        Get
            Return _ExtensionId
        End Get
    End Property

    ''' <summary>
    ''' Contains the allowed Extensions for the p
    ''' </summary>
    Public ReadOnly Property Extensions() As String
        Get
            Return _Extensions
        End Get
    End Property

    ''' <summary>
    ''' Defines if ListValues will be already populated (only one available event using Sql and filtered by the selected values in different properties)
    ''' </summary>
    Public ReadOnly Property Autoselect() As Boolean
        Get
            Return _Autoselect
        End Get

    End Property

    ''' <summary>
    ''' Defines if the modifications on a property cause the execution of dependencies on other deps
    ''' </summary>
    Public ReadOnly Property HasDependencies() As Boolean
        Get
            Return _HasDependencies

        End Get

    End Property

    ''' <summary>
    ''' Defines if the property has other properties depending on it
    ''' </summary>
    Public ReadOnly Property HasDependingProperties() As Boolean
        Get
            Return _HasDependingProperties

        End Get

    End Property

    ''' <summary>
    ''' Defines if the property will throw all the Changes to the whole existing propertieon the Obj on the LayerFrontEnd or juts the changed one
    ''' </summary>
    Public ReadOnly Property ThrowDependenciesOnInvalid() As Boolean
        Get
            Return _ThrowDependenciesOnInvalid

        End Get

    End Property

    ''' <summary>
    ''' Barcode Readers associated to this property 
    ''' </summary>
    Public ReadOnly Property BarcodeReaders() As String
        Get
            Return _BarcodeReaders

        End Get

    End Property

#End Region

#Region "WebProperyUtils"

    ''' <summary>
    ''' Gets the DropDownValues of a property. In case is solicitated just executes the process for the Property no the object
    ''' </summary>
    ''' <param name="aconftoken">Conftoken to access to different services</param>
    Public Sub LoadListValues(aconftoken As ConfToken)

        ' Loads the option rows for combo-type properties into DropDownValues. Failures,
        ' including the mandatory-setting checks, are caught. Outside a mock context they mark
        ' the property with an error class and placeholder, and the call returns normally.
        Dim dm As DataManager = Nothing
        Dim dtbData As DataTable = Nothing
        Dim AjaxComboSql As String = ""
        Dim AjaxDropDownValues As List(Of BaseCollection) = New List(Of BaseCollection)
        ' Read before the Try, so a ConfToken without user security, profile or active
        ' interface throws straight to the caller instead of becoming an error placeholder.
        Dim ProfileDefaultDropDownRows As Integer = aconftoken.UserSecurity.Profile.ActiveInterface.DefaultDropDownRows
        ' Only the four combo types load anything, compared case-sensitively. For any other
        ' type, DropDownValues is left as it was and no connection is opened.
        Try

            'Inits the DropDownValues
            If _ControlType = LNG.PPTypeAjaxCombo OrElse _ControlType = LNG.PPTypeCombo OrElse
                _ControlType = LNG.PPTypeAjaxComboText OrElse _ControlType = LNG.PPTypeComboText Then

                'Check Mandatory Settings for this PropType
                If Util.IsBlank(SQLSentence) Then

                    ' These checks throw inside the Try, so they reach the catch below.
                    ' Outside a mock context they end as an error placeholder rather than an
                    ' exception.
                    Throw New LocalizedException(LNG.ExpPropWoSQL, New String() {ObjectName, Name})

                End If
                If Util.IsBlank(SQLValueField) Then

                    Throw New LocalizedException(LNG.ExpPropWoValueField, New String() {ObjectName, Name})

                End If

                If Util.IsBlank(SQLDisplayField) Then

                    Throw New LocalizedException(LNG.ExpPropWoTextField, New String() {ObjectName, Name})

                End If

                ' SQLEditSentence takes precedence over SQLSentence whenever it is set. Both
                ' are used as plain text here, not through the encrypting getters.
                AjaxComboSql = _SQlSentence
                If Not Util.IsBlank(_SQLEditSentence) Then

                    AjaxComboSql = _SQLEditSentence

                End If

                'Check DefaultVars like USerId, RepId... just for non Dynamic Queries
                AjaxComboSql = aconftoken.UserSecurity.ParseDefaultVars(AjaxComboSql)

                ' Uses the property's own connection id, which may differ from the
                ' configuration connection used to load the definition.
                dm = New DataManager(Me._ConnStringId)

                'DropDownRows must be retrieved when the List is called using the SqlSentence
                If _ControlType = LNG.PPTypeCombo Then

                    ' A DropDownRows of 0 means the profile default, and that default is
                    ' stored back on the property. Later loads keep it even if the profile
                    ' changes: with a profile default of 50 and DropDownRows 0, DropDownRows
                    ' is 50 after the first load.
                    If Me.DropDownRows = 0 Then

                        Me.DropDownRows = ProfileDefaultDropDownRows

                    End If
                    ' Only the plain Combo type passes DropDownRows to the query. The Ajax and
                    ' text combos call it without a row argument.
                    dtbData = dm.DataTable(AjaxComboSql, 0, Me.DropDownRows)

                Else

                    dtbData = dm.DataTable(AjaxComboSql)

                End If

                'Transform to Listvalus
                Me._DropDownValues = SQLUtilities.DataTableToList(dtbData, aconftoken)

            End If


        Catch ex As Exception

            'Adds the problem to the Placeholder
            Dim Errormsg As String = String.Format(LNG.ExpCantGetListValues, ObjectName, Name, AjaxComboSql)

            ' In a mock context the failure is rethrown with the message and the original
            ' inner exception. Elsewhere the property is altered to show the error and nothing
            ' is thrown.
            If HttpContextManager.IsMockContext Then

                Throw New InvalidOperationException(Errormsg, ex)

            Else

                Dim Parameters As New BaseCollection
                Parameters.Add(LNG.tokEpMessage, LNG.tokOpSimpleError)
                Parameters.Add(LNG.tokEpText, Errormsg)

                AjaxDropDownValues.Add(Parameters)
                Me._DropDownValues = AjaxDropDownValues

                ' CssClass and PlaceHolder are overwritten and stay that way. This method's
                ' success path never touches either, so a later successful load does not
                ' restore them.
                CssClass = LNG.ajxClassError
                PlaceHolder = Errormsg

            End If


        Finally
            ' dm stays Nothing when the type is not a combo or when the failure came before
            ' the connection was created.
            If Not dm Is Nothing Then
                dm.Close()
            End If

            If Not dtbData Is Nothing Then
                ' The table is disposed on success too, after its rows were turned into the
                ' list.
                dtbData.Dispose()
            End If
        End Try

    End Sub

#End Region

    ''' <summary>
    ''' Marks the property as detached from the DB
    ''' </summary>
    Public Sub SetDetachedFromDB()

        _DetachedFromDB = True

    End Sub

End Class
