Imports OBRIVIA.Configuration.Tokens
Imports OBRIVIA.Data
Imports OBRIVIA.Exceptions
Imports OBRIVIA.Utilities.Cryptography
Imports OBRIVIA.Utilities.General
Imports OBRIVIA.Utilities.SQL

''' <summary>
''' Defines a property of the dependant property of an object definition
''' </summary>
<Serializable()> _
Public Structure ObjectDependantProperty

#Region "Attributes"

    ''' <summary>
    ''' Name of the Object which contains the property
    ''' </summary>
    Public ObjectName As String

    ''' <summary>
    ''' Property name
    ''' </summary>
    Public PropertyName As String

    ''' <summary>
    ''' Contains name of the dependant prop name of dependant property
    ''' </summary>
    Public DependantPropertyName As String

    ''' <summary>
    ''' Defines the ConnString to be used for populating the ComboList
    ''' </summary>
    Public ConnStringId As String

    ''' <summary>
    ''' Contains the Sql used to constuct the Combo LIst
    ''' </summary>
    Public SQLComboSentence As String

    ''' <summary>
    ''' Sql used to filter the Combo List
    ''' </summary>
    Public SQLComboFilter As String

    ''' <summary>
    ''' Defines the Enable status of a dependant property
    ''' </summary>
    Public SQLEnabled As String

    ''' <summary>
    ''' Defines the enabled values (if apply) of a dependant property
    ''' </summary>
    Public EnabledValues As String

    ''' <summary>
    ''' Defines the disabled values (if apply) of a dependant property
    ''' </summary>
    Public DisabledValues As String

    ''' <summary>
    ''' Defines the Visibility status ob a dependant property
    ''' </summary>
    Public SQLVisible As String

    ''' <summary>
    ''' Defines the visible values (if apply) of a dependant property
    ''' </summary>
    Public VisibleValues As String

    ''' <summary>
    ''' Defines the hidden values (if apply) of a dependant property
    ''' </summary>
    Public HiddenValues As String

    ''' <summary>
    ''' Defines the default value for a dependant property
    ''' </summary>
    Public SQLValue As String

    ''' <summary>
    ''' Defines the required status ob a dependant property
    ''' </summary>
    Public SQLRequired As String

    ''' <summary>
    ''' Defines the required values (if apply) of a dependant property
    ''' </summary>
    Public RequiredValues As String

    ''' <summary>
    ''' Defines the Not required values (if apply) of a dependant property
    ''' </summary>
    Public NotRequiredValues As String

    ''' <summary>
    ''' Defines the css class to be used when the property value match
    ''' </summary>
    Public SQLClass As String

    ''' <summary>
    ''' Defines the PropValue to be used by the property to be taken in account on the SQL
    ''' </summary>
    Public PropertyValue As String

    ''' <summary>
    ''' Contains the name of the Custom property associate to the dependat property (if apply)
    ''' </summary>
    Public CusPropName As String

    ''' <summary>
    ''' Contains the SQLCustom conf for a CustomProperty
    ''' </summary>
    Public SQLCustomProperty As String

#End Region

#Region "General Methods"

    ''' <summary>
    ''' Copy the props of another ObjectDependantProperty to the current one
    ''' </summary>
    ''' <param name="aProperty">Source property to get the values from</param>
    Public Sub CloneFrom(aProperty As ObjectDependantProperty)

        ' CloneFrom copies every field of the source, one assignment per field, twenty in all.
        ' ObjectDependantProperty is a Structure, so the call changes only the variable it is
        ' made on. If that variable is itself a copy, such as a value read through a property
        ' or a list indexer, the stored original keeps its old values. Strings are immutable,
        ' so later reassignments on the source never show up here.
        Me.ObjectName = aProperty.ObjectName
        Me.PropertyName = aProperty.PropertyName
        Me.DependantPropertyName = aProperty.DependantPropertyName
        Me.ConnStringId = aProperty.ConnStringId
        Me.SQLComboSentence = aProperty.SQLComboSentence
        Me.SQLComboFilter = aProperty.SQLComboFilter
        ' The SQL settings are copied first and their value lists after them, which is not
        ' declaration order. A field added to the structure stays unset by CloneFrom until an
        ' assignment for it is added to this list.
        Me.SQLEnabled = aProperty.SQLEnabled
        Me.SQLVisible = aProperty.SQLVisible
        Me.SQLValue = aProperty.SQLValue
        Me.SQLRequired = aProperty.SQLRequired
        Me.SQLClass = aProperty.SQLClass
        Me.SQLCustomProperty = aProperty.SQLCustomProperty
        Me.EnabledValues = aProperty.EnabledValues
        Me.DisabledValues = aProperty.DisabledValues
        Me.VisibleValues = aProperty.VisibleValues
        Me.HiddenValues = aProperty.HiddenValues
        Me.RequiredValues = aProperty.RequiredValues
        Me.NotRequiredValues = aProperty.NotRequiredValues
        Me.PropertyValue = aProperty.PropertyValue
        Me.CusPropName = aProperty.CusPropName

    End Sub

#End Region

End Structure
