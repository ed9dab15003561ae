' Serializable settings types that describe a configured object: its flags and names, its data
' views, its display templates, its grouping and sort order, and its menu processes. Data views
' are filed in ObjectDataViewCollection under their Name, and templates in TemplatesCollection
' under their Id. Both collections report failure as False instead of throwing. Template and
' TemplateGroup translate markers and parse buttons in their text when it is assigned, so stored
' text is already processed. Template.GetOrderBy builds a sort list from the template's groups
' followed by the caller's own orders.
Imports System.ComponentModel
Imports OBRIVIA.Utilities.General

<Serializable()>
Public Class ObjBasicConfig
    Private _Active As Boolean
    Private _AdditionalOn As Boolean
    Private _AfterDelete As String
    Private _AfterInsert As String
    Private _AfterUpdate As String

    Private _Auditable As Integer
    Private _BeforeDelete As String
    Private _BeforeInsert As String
    Private _BeforeUpdate As String
    Private _CanClone As Boolean
    Private _CanDelete As Boolean
    Private _CanInsert As Boolean
    Private _CanPrint As Boolean
    Private _CanUpdate As Boolean
    Private _CanView As Boolean
    Private _Configuration As Boolean
    Private _ConnStringId As String

    Private _DefaultChild As String
    Private _DefaultPageSize As Integer
    Private _DefaultTransactionOn As Boolean

    ''' <summary>
    ''' Insert, update and delete each keep their own flow text, process name and eUpdateType field,
    ''' so setting one operation never affects the others.
    ''' </summary>
    Private _DeleteFlowText As String
    Private _DeleteProcessName As String
    Private _DeleteType As ObjectSettings.eUpdateType
    Private _Description As String

    Private _HelpId As String
    Private _IconClass As String
    Private _IconName As String

    Private _IgnoreDBRequired As Boolean
    Private _ConfirmOkText As Boolean
    Private _ImagePath As String

    Private _InsertFlowText As String
    Private _InsertProcessName As String
    Private _InsertType As ObjectSettings.eUpdateType
    Private _IsCollection As Boolean
    Private _LoadProcessName As String
    Private _NavigateNodeId As String
    Private _ObjectName As String
    Private _OrderBy As String
    Private _OverrideObjectName As String
    Private _OverrideObjectWhere As String

    Private _ParentName As String
    Private _ParsedDescription As String
    Private _SQL As String
    Private _ShowInDefaultMenu As Boolean
    Private _TableName As String
    Private _UniqueIdentifier As String
    Private _UpdateFlowText As String

    Private _UpdateType As ObjectSettings.eUpdateType
    Private _UpdateProcessName As String
    ''' <summary>
    ''' Untyped ArrayList, so element types are not checked when items are added. It stays Nothing
    ''' until a caller assigns a list.
    ''' </summary>
    Private _KeyFields As ArrayList
    Private _WebAPICanView As Boolean
    Private _WebAPICanViewCollection As Boolean
    Private _WebAPICanInsert As Boolean
    Private _WebAPICanEdit As Boolean
    Private _WebAPICanDelete As Boolean
    Private _WebAPICanPrint As Boolean

    Public Property Active As Boolean
        Get
            Return _Active
        End Get
        Set(ByVal Value As Boolean)
            _Active = Value
        End Set
    End Property
    Public Property AdditionalOn As Boolean
        Get
            Return _AdditionalOn
        End Get
        Set(ByVal Value As Boolean)
            _AdditionalOn = Value
        End Set
    End Property
    Public Property AfterDelete As String
        Get
            Return _AfterDelete
        End Get
        Set(ByVal value As String)
            _AfterDelete = value
        End Set
    End Property
    Public Property AfterInsert As String
        Get
            Return _AfterInsert
        End Get
        Set(ByVal value As String)
            _AfterInsert = value
        End Set
    End Property
    Public Property AfterUpdate As String
        Get
            Return _AfterUpdate
        End Get
        Set(ByVal value As String)
            _AfterUpdate = value
        End Set
    End Property
    Public Property Auditable As Integer
        Get
            Return _Auditable
        End Get
        Set(ByVal Value As Integer)
            _Auditable = Value
        End Set
    End Property
    Public Property BeforeDelete As String
        Get
            Return _BeforeDelete
        End Get
        Set(ByVal Value As String)
            _BeforeDelete = Value
        End Set
    End Property
    Public Property BeforeInsert As String
        Get
            Return _BeforeInsert
        End Get
        Set(ByVal Value As String)
            _BeforeInsert = Value
        End Set
    End Property
    Public Property BeforeUpdate As String
        Get
            Return _BeforeUpdate
        End Get
        Set(ByVal Value As String)
            _BeforeUpdate = Value
        End Set
    End Property

    Public Property CanClone As Boolean
        Get
            Return _CanClone
        End Get
        Set(ByVal Value As Boolean)
            _CanClone = Value
        End Set
    End Property

    Public Property CanDelete As Boolean
        Get
            Return _CanDelete
        End Get
        Set(ByVal Value As Boolean)
            _CanDelete = Value
        End Set
    End Property

    Public Property CanInsert As Boolean
        Get
            Return _CanInsert
        End Get
        Set(ByVal Value As Boolean)
            _CanInsert = Value
        End Set
    End Property

    Public Property CanPrint As Boolean
        Get
            Return _CanPrint
        End Get
        Set(ByVal Value As Boolean)
            _CanPrint = Value
        End Set
    End Property
    Public Property CanUpdate As Boolean
        Get
            Return _CanUpdate
        End Get
        Set(ByVal Value As Boolean)
            _CanUpdate = Value
        End Set
    End Property
    Public Property CanView As Boolean
        Get
            Return _CanView
        End Get
        Set(ByVal Value As Boolean)
            _CanView = Value
        End Set
    End Property

    Public Property Configuration As Boolean
        Get
            Return _Configuration
        End Get
        Set(ByVal Value As Boolean)
            _Configuration = Value
        End Set
    End Property
    Public Property ConnStringId As String
        Get
            Return _ConnStringId
        End Get
        Set(ByVal value As String)
            _ConnStringId = value
        End Set
    End Property
    Public Property DefaultChild As String
        Get
            Return _DefaultChild
        End Get
        Set(ByVal Value As String)
            _DefaultChild = Value
        End Set
    End Property

    Public Property DefaultPageSize As Integer
        Get
            Return _DefaultPageSize
        End Get
        Set(ByVal Value As Integer)
            _DefaultPageSize = Value
        End Set
    End Property

    Public Property DefaultTransactionOn As Boolean
        Get
            Return _DefaultTransactionOn
        End Get
        Set(ByVal value As Boolean)
            _DefaultTransactionOn = value
        End Set
    End Property
    Public Property DeleteFlowText As String
        Get
            Return _DeleteFlowText
        End Get
        Set(ByVal Value As String)
            _DeleteFlowText = Value
        End Set
    End Property
    Public Property DeleteProcessName As String
        Get
            Return _DeleteProcessName
        End Get
        Set(ByVal Value As String)
            _DeleteProcessName = Value
        End Set
    End Property
    Public Property DeleteType As ObjectSettings.eUpdateType
        Get
            Return _DeleteType
        End Get
        Set(ByVal Value As ObjectSettings.eUpdateType)
            _DeleteType = Value
        End Set
    End Property
    Public Property Description As String
        Get
            Return _Description
        End Get
        Set(ByVal Value As String)
            _Description = Value
        End Set
    End Property

    Public Property HelpId As String
        Get
            Return _HelpId
        End Get
        Set(ByVal Value As String)
            _HelpId = Value
        End Set
    End Property
    Public Property IconClass As String
        Get
            Return _IconClass
        End Get
        Set(ByVal value As String)
            _IconClass = value
        End Set
    End Property
    Public Property IconName As String
        Get
            Return _IconName
        End Get
        Set(ByVal Value As String)
            _IconName = Value
        End Set
    End Property
    Public Property IgnoreDBRequired As Boolean
        Get
            Return _IgnoreDBRequired
        End Get
        Set(ByVal value As Boolean)
            _IgnoreDBRequired = value
        End Set
    End Property
    Public Property ConfirmOkText As Boolean
        Get
            Return _ConfirmOkText
        End Get
        Set(ByVal Value As Boolean)
            _ConfirmOkText = Value
        End Set
    End Property
    Public Property ImagePath As String
        Get
            Return _ImagePath
        End Get
        Set(ByVal Value As String)
            _ImagePath = Value
        End Set
    End Property
    Public Property InsertFlowText As String
        Get
            Return _InsertFlowText
        End Get
        Set(ByVal Value As String)
            _InsertFlowText = Value
        End Set
    End Property
    Public Property InsertProcessName As String
        Get
            Return _InsertProcessName
        End Get
        Set(ByVal Value As String)
            _InsertProcessName = Value
        End Set
    End Property
    Public Property InsertType As ObjectSettings.eUpdateType
        Get
            Return _InsertType
        End Get
        Set(ByVal Value As ObjectSettings.eUpdateType)
            _InsertType = Value
        End Set
    End Property
    Public Property IsCollection As Boolean
        Get
            Return _IsCollection
        End Get
        Set(ByVal Value As Boolean)
            _IsCollection = Value
        End Set
    End Property

    Public Property LoadProcessName As String
        Get
            Return _LoadProcessName
        End Get
        Set(ByVal Value As String)
            _LoadProcessName = Value
        End Set
    End Property

    Public Property NavigateNodeId As String
        Get
            Return _NavigateNodeId
        End Get
        Set(ByVal Value As String)
            _NavigateNodeId = Value
        End Set
    End Property
    Public Property ObjectName As String
        Get
            Return _ObjectName
        End Get
        Set(ByVal Value As String)
            _ObjectName = Value
        End Set
    End Property

    Public Property OrderBy As String
        Get
            Return _OrderBy
        End Get
        Set(ByVal Value As String)
            _OrderBy = Value
        End Set
    End Property
    Public Property OverrideObjectName As String
        Get
            Return _OverrideObjectName
        End Get
        Set(ByVal Value As String)
            _OverrideObjectName = Value
        End Set
    End Property
    Public Property OverrideObjectWhere As String
        Get
            Return _OverrideObjectWhere
        End Get
        Set(ByVal Value As String)
            _OverrideObjectWhere = Value
        End Set
    End Property

    Public Property ParentName As String
        Get
            Return _ParentName
        End Get
        Set(ByVal Value As String)
            _ParentName = Value
        End Set
    End Property

    Public Property ParsedDescription As String
        Get
            Return _ParsedDescription
        End Get
        Set(ByVal Value As String)
            _ParsedDescription = Value
        End Set
    End Property


    Public Property SQL As String
        Get
            Return _SQL
        End Get
        Set(ByVal Value As String)
            _SQL = Value
        End Set
    End Property
    Public Property ShowInDefaultMenu As Boolean
        Get
            Return _ShowInDefaultMenu
        End Get
        Set(ByVal Value As Boolean)
            _ShowInDefaultMenu = Value
        End Set
    End Property

    Public Property TableName As String
        Get
            Return _TableName
        End Get
        Set(ByVal Value As String)
            _TableName = Value
        End Set
    End Property


    Public Property UniqueIdentifier As String
        Get
            Return _UniqueIdentifier
        End Get
        Set(ByVal Value As String)
            _UniqueIdentifier = Value
        End Set
    End Property
    Public Property UpdateFlowText As String
        Get
            Return _UpdateFlowText
        End Get
        Set(ByVal Value As String)
            _UpdateFlowText = Value
        End Set
    End Property

    Public Property UpdateType As ObjectSettings.eUpdateType
        Get
            Return _UpdateType
        End Get
        Set(ByVal Value As ObjectSettings.eUpdateType)
            _UpdateType = Value
        End Set
    End Property
    Public Property UpdateProcessName As String
        Get
            Return _UpdateProcessName
        End Get
        Set(ByVal Value As String)
            _UpdateProcessName = Value
        End Set
    End Property
    ''' <summary>
    ''' The getter hands out the stored ArrayList instance itself, so adding or removing keys
    ''' through the returned list changes this configuration directly.
    ''' </summary>
    Public Property KeyFields As ArrayList
        Get
            Return _KeyFields
        End Get
        Set(ByVal Value As ArrayList)
            _KeyFields = Value
        End Set

    End Property

    Public Property WebAPICanView As Boolean
        Get
            Return _WebAPICanView
        End Get
        Set(ByVal value As Boolean)
            _WebAPICanView = value
        End Set
    End Property

    Public Property WebAPICanViewCollection As Boolean
        Get
            Return _WebAPICanViewCollection
        End Get
        Set(ByVal value As Boolean)
            _WebAPICanViewCollection = value
        End Set
    End Property

    Public Property WebAPICanInsert As Boolean
        Get
            Return _WebAPICanInsert
        End Get
        Set(ByVal value As Boolean)
            _WebAPICanInsert = value
        End Set
    End Property

    Public Property WebAPICanEdit As Boolean
        Get
            Return _WebAPICanEdit
        End Get
        Set(ByVal value As Boolean)
            _WebAPICanEdit = value
        End Set
    End Property

    Public Property WebAPICanDelete As Boolean
        Get
            Return _WebAPICanDelete
        End Get
        Set(ByVal value As Boolean)
            _WebAPICanDelete = value
        End Set
    End Property

    Public Property WebAPICanPrint As Boolean
        Get
            Return _WebAPICanPrint
        End Get
        Set(ByVal value As Boolean)
            _WebAPICanPrint = value
        End Set
    End Property
End Class
<Serializable()>
Public Class ObjectDataViewSettings
    Inherits MarshalByRefObject
    ''' <summary>
    ''' Used as the key when the view is added to ObjectDataViewCollection. Renaming a view after
    ''' adding it means Remove and Contains look it up under the new name, not the one it was filed
    ''' under.
    ''' </summary>
    Public Name As String
    Public Order As Integer
    Public Description As String
    Public ConnStringId As String
    Public DbSource As Integer
    Public NoFilter As Boolean
    Public ShowAsGrid As Boolean
    ''' <summary>
    ''' Stays Nothing until assigned, so readers must check for Nothing before indexing into it.
    ''' </summary>
    Public PrimaryKeys() As String
    Public Inactive As Boolean
    Public IsDefault As Boolean
    Public SQL As String
    Public OrderBy As String
    Public WebApiCanView As Boolean
    ''' <summary>
    ''' No constructor creates this collection, so it is Nothing until a caller assigns one.
    ''' </summary>
    Public Properties As ViewPropertyCollection
End Class
<Serializable()>
Public Class ObjectDataViewCollection
    Inherits ClassCollection(Of ObjectDataViewSettings)

    ''' <summary>
    ''' Must be declared explicitly because VB supplies no implicit parameterless constructor once
    ''' another constructor exists.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' The serialization constructor: it passes the stored data to the base class so the runtime
    ''' can rebuild the collection when deserializing.
    ''' </summary>
    Protected Sub New(ByVal info As Global.System.Runtime.Serialization.SerializationInfo, ByVal context As Global.System.Runtime.Serialization.StreamingContext)
        MyBase.New(info, context)
    End Sub

    ''' <summary>
    ''' Stores the view under its current Name. Any exception, including the NullReferenceException
    ''' from a Nothing argument, is swallowed and returned as False, so callers must check the
    ''' result to know whether the view was stored.
    ''' </summary>
    Public Function Add(ByVal ObjectDataview As ObjectDataViewSettings) As Boolean
        Try
            MyBase.Add(ObjectDataview.Name, ObjectDataview)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Removes by the view's current Name rather than by instance. A failure is swallowed and
    ''' reported as False, the same way Add reports it.
    ''' </summary>
    Public Function Remove(ByVal ObjectDataview As ObjectDataViewSettings) As Boolean
        Try
            MyBase.Remove(ObjectDataview.Name)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Looks up the same key that Add used, the view's Name. An exception from the lookup yields
    ''' False, so False can mean either "absent" or "lookup failed".
    ''' </summary>
    Public Function Contains(ByVal ViewName As String) As Boolean
        Try
            Return Keys.Contains(ViewName)
        Catch ex As Exception
            Return False
        End Try
    End Function
End Class

<Serializable>
Public Class ViewProperty
    Public ObjectPropertyName As String
    Public PropertyName As String
    Public Label As String
    Public ObjectPath As String
    Public Order As Integer
End Class
<Serializable()>
Public Class ViewPropertyCollection
    Inherits ClassCollection(Of ViewProperty)
End Class
''' <summary>
''' A display template. The setters of Body, Header, Footer, Empty, ScriptText and CSSText first run
''' Translator.TranslateMarker and then TemplateButtonParser on the incoming text, and they store
''' only the result. The getters return that processed text unchanged.
''' </summary>
<Serializable()> Public Class Template

    Private _Body As String
    Private _Header As String
    Private _Footer As String
    Private _Empty As String
    Private _Script As String
    Private _CSS As String
    Public Id As String
    ''' <summary>
    ''' Defaults to False, so a new template does not claim user-defined groups until this is set.
    ''' </summary>
    Private m_userDefinedGroups As Boolean = False
    Public Property UserDefinedGroups As Boolean
        Get
            Return m_userDefinedGroups
        End Get
        Set(ByVal Value As Boolean)
            m_userDefinedGroups = Value
        End Set
    End Property
    Public ObjectName As String
    Public TemplateType As String
    Public IsDefault As Boolean
    Public Description As String
    Public DataViewName As String
    Public IsDefaultGrid As Boolean = False
    Public Property Body As String

        Set(ByVal Value As String)
            ' A new Translator is created on every assignment, and no translator state is kept in
            ' the template between sets.
            Dim translator As New Localization.Translator()
            ' The order matters: markers are translated before TemplateButtonParser sees the text,
            ' so the parser works on the translated output.
            _Body = Web.Utilities.TemplateButtonParser(translator.TranslateMarker(Value))

        End Set
        Get
            Return _Body

        End Get

    End Property
    Public Property Header As String

        Set(ByVal Value As String)
            Dim translator As New Localization.Translator()
            _Header = Web.Utilities.TemplateButtonParser(translator.TranslateMarker(Value))
        End Set
        Get
            Return _Header
        End Get
    End Property
    Public Property Footer As String

        Set(ByVal Value As String)
            Dim translator As New Localization.Translator()
            _Footer = Web.Utilities.TemplateButtonParser(translator.TranslateMarker(Value))
        End Set
        Get
            Return _Footer
        End Get
    End Property
    Public Property Empty As String

        Set(ByVal Value As String)
            Dim translator As New Localization.Translator()
            _Empty = Web.Utilities.TemplateButtonParser(translator.TranslateMarker(Value))
        End Set
        Get
            Return _Empty
        End Get
    End Property

    ''' <summary>
    ''' Backed by _Script rather than a field named after the property. Clone copies _Script
    ''' directly to skip the setter's processing.
    ''' </summary>
    Public Property ScriptText As String

        Set(ByVal Value As String)
            Dim translator As New Localization.Translator()
            _Script = Web.Utilities.TemplateButtonParser(translator.TranslateMarker(Value))
        End Set
        Get
            Return _Script
        End Get
    End Property
    Public Property CSSText As String
        Set(ByVal Value As String)
            Dim translator As New Localization.Translator()
            _CSS = Web.Utilities.TemplateButtonParser(translator.TranslateMarker(Value))
        End Set
        Get
            Return _CSS
        End Get
    End Property
    Public ModuleClass As String
    Public WhereSentence As String
    ''' <summary>
    ''' Data, TableData and TableColumns hold references to collections. Clone copies the
    ''' references, not the contents.
    ''' </summary>
    Public Data As BasicPropertyCollection
    Public TableData As List(Of BaseCollection)
    Public TableSQL As String
    Public RemoveKeys As Boolean = False
    Public PageSize As Integer
    ''' <summary>
    ''' Groups is the only dictionary that GetOrderBy reads. Entries in GroupList have no effect on
    ''' the sort list it builds.
    ''' </summary>
    Public Groups As New Dictionary(Of String, TemplateGroup)
    Public GroupList As New Dictionary(Of String, TemplateGroup)
    Public TableColumns As New BaseCollection
    ''' <summary>
    ''' Shallow copy. Data, TableData, Groups, GroupList and TableColumns are shared with the
    ''' source, so adding a group or row to the clone also changes the original. IsDefault,
    ''' IsDefaultGrid, RemoveKeys, ScriptText and CSSText are copied as stored, without being
    ''' processed again.
    ''' </summary>
    Public Function Clone() As Template
        Dim Template As New Template
        Template.Id = Id
        Template.ObjectName = ObjectName
        Template.TemplateType = TemplateType
        Template.Description = Description
        Template.DataViewName = DataViewName
        ' Body, Header, Footer and Empty go through their setters, so their already-processed text
        ' is passed through TranslateMarker and TemplateButtonParser once more. ScriptText and
        ' CSSText are copied by field instead.
        Template.Body = Body
        Template.Header = Header
        Template.Footer = Footer
        Template.Empty = Empty
        Template.ModuleClass = ModuleClass
        Template.WhereSentence = WhereSentence
        Template.Data = Data
        Template.TableData = TableData
        Template.TableSQL = TableSQL
        Template.PageSize = PageSize
        Template.Groups = Groups
        Template.GroupList = GroupList
        Template.Empty = Empty
        Template.TableColumns = TableColumns
        Template.UserDefinedGroups = UserDefinedGroups
        ' Assigned to the private fields rather than through ScriptText and CSSText, so the stored
        ' text is copied unchanged.
        Template._Script = _Script
        Template._CSS = _CSS
        Template.IsDefault = IsDefault
        Template.IsDefaultGrid = IsDefaultGrid
        Template.RemoveKeys = RemoveKeys

        Return Template
    End Function
    ''' <summary>
    ''' Builds a new list with one PropertyOrder for each group in Groups, then appends each caller
    ''' order whose PropertyName is not already present. For example, with a group on Region set to
    ''' "asc" and orderInfo holding [Region desc, Name asc], the result is [Region asc, Name asc]:
    ''' the group's direction wins, and Name is appended after it.
    ''' </summary>
    Public Function GetOrderBy(ByRef orderInfo As List(Of PropertyOrder)) As List(Of PropertyOrder)
        Dim OrderFullList As New List(Of PropertyOrder)
        ' Groups are taken in the Dictionary's enumeration order, not sorted by
        ' TemplateGroup.Order. A template with no groups adds nothing here.
        For Each groupItem As TemplateGroup In Groups.Values
            Dim order As New PropertyOrder
            order.PropertyName = groupItem.GroupField
            ' Asc is True only when OrderMode lowercases to "asc", so "ASC" counts as ascending
            ' while "desc", an empty string or any other text gives descending. An OrderMode of
            ' Nothing throws here, and nothing in this method catches it.
            order.Asc = (groupItem.OrderMode.ToLower = "asc")
            OrderFullList.Add(order)
        Next
        ' A Nothing orderInfo is allowed and returns just the group orders. Although the parameter
        ' is ByRef, the method never reassigns or changes the caller's list.
        If orderInfo IsNot Nothing Then
            For Each itemOrder As PropertyOrder In orderInfo
                ' The check runs against the growing result list, so a property repeated within
                ' orderInfo is added only the first time it appears, and a property already used
                ' by a group is skipped.
                If OrderFullList.FindAll(Function(O As PropertyOrder)
                                             Return O.PropertyName = itemOrder.PropertyName
                                         End Function).Count = 0 Then
                    ' The caller's PropertyOrder instance is added as-is, not copied, so a later
                    ' change to it shows up in the returned list.
                    OrderFullList.Add(itemOrder)
                End If
            Next
        End If
        Return OrderFullList
    End Function
End Class
''' <summary>
''' One grouping level of a template. GetOrderBy reads GroupField and OrderMode from it to build the
''' sort list.
''' </summary>
<Serializable()> Public Class TemplateGroup
    ''' <summary>
    ''' These backing fields are Public, so code can bypass the GroupField and Order properties and
    ''' write them directly.
    ''' </summary>
    Public _GroupField As String
    Public _Order As Integer
    Public Property GroupField As String
        Get
            Return _GroupField
        End Get
        Set(ByVal Value As String)
            _GroupField = Value
        End Set
    End Property
    Public Property Order As Integer
        Get
            Return _Order
        End Get
        Set(ByVal Value As Integer)
            _Order = Value
        End Set
    End Property

    ''' <summary>
    ''' An auto-property compared case-insensitively with "asc" in Template.GetOrderBy; any other
    ''' value sorts descending.
    ''' </summary>
    Public Property OrderMode As String
    Private _label As String
    Public Property Label As String
        Get
            ' The raw label is stored, and each read translates it again, so the text returned
            ' follows whatever the Translator yields at the time of reading.
            Dim translator As New OBRIVIA.Localization.Translator()
            Return translator.Translate(_label)
        End Get
        Set(ByVal Value As String)
            _label = Value
        End Set
    End Property

    Private _UserDefault As Boolean
    Public Property UserDefault As Boolean
        Get
            Return _UserDefault
        End Get
        Set(ByVal Value As Boolean)
            _UserDefault = Value
        End Set
    End Property

    Private _Header As String
    Public Property Header As String

        Set(ByVal Value As String)
            Dim translator As New Localization.Translator()
            ' Same processing as Template.Header: markers are translated first, then buttons are
            ' parsed, and only the result is stored.
            _Header = Web.Utilities.TemplateButtonParser(translator.TranslateMarker(Value))

        End Set
        Get
            Return _Header
        End Get
    End Property

    Private _footer As String
    Public Property Footer As String

        Set(ByVal Value As String)
            Dim translator As New Localization.Translator()
            _footer = Web.Utilities.TemplateButtonParser(translator.TranslateMarker(Value))
        End Set
        Get
            Return _footer
        End Get
    End Property

End Class
''' <summary>
''' Templates are keyed by Id, so two templates with the same Id cannot both be filed under it.
''' Whether the second Add fails depends on the base Add, and any failure is reported as False.
''' </summary>
<Serializable()>
Public Class TemplatesCollection
    Inherits ClassCollection(Of Template)
    ''' <summary>
    ''' Uses the template's Id at the time of adding as the key. A Nothing template or any exception
    ''' from the base Add returns False instead of throwing.
    ''' </summary>
    Public Function Add(ByVal aObjectFormTemplate As Template) As Boolean
        Try
            MyBase.Add(aObjectFormTemplate.Id, aObjectFormTemplate)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Removes by the template's current Id. A failure, including a Nothing argument, comes back as
    ''' False.
    ''' </summary>
    Public Function Remove(ByVal aObjectFormTemplate As Template) As Boolean
        Try
            MyBase.Remove(aObjectFormTemplate.Id)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    Public Function Contains(ByVal TemplateId As String) As Boolean
        Try
            ' ToString on a String returns the same text. A Nothing TemplateId throws on that call
            ' and is caught, so it yields False.
            Return MyBase.Keys.Contains(TemplateId.ToString)
        Catch ex As Exception
            Return False
        End Try
    End Function
End Class
''' <summary>
''' A property name and direction pair. GetOrderBy sets only PropertyName and Asc on the orders it
''' creates, so ObjectName stays Nothing on them.
''' </summary>
<Serializable()> Public Class PropertyOrder
    Private _objectName As String
    Private _propName As String
    Private _asc As Boolean
    Public Property ObjectName As String
        Get
            Return _objectName
        End Get
        Set(ByVal Value As String)
            _objectName = Value
        End Set
    End Property
    Public Property PropertyName As String
        Get
            Return _propName
        End Get
        Set(ByVal Value As String)
            _propName = Value
        End Set
    End Property
    Public Property Asc As Boolean
        Get
            Return _asc
        End Get
        Set(ByVal Value As Boolean)
            _asc = Value
        End Set
    End Property
End Class
''' <summary>
''' A menu process attached to an object. Public fields carry its menu, icon, target and SQL
''' settings, and the enabled and disabled value lists are kept as pipe-delimited text in Friend
''' fields.
''' </summary>
<Serializable()> Public Class ObjectProcess

    Public ObjectName As String
    Public ProcessName As String
    Public MenuId As String
    Public Order As Integer
    Public TypeId As eProcessType
    Public ConfirmText As String
    Public IconMenuClass As String
    Public TextMenuClass As String
    Public IconClass As String
    Public IconPath As String
    Public MenuText As String
    Public MenuDisabled As String
    Public ParentMenuId As String
    Public ParentIconClass As String
    Public ParentIconPath As String
    Public ParentMenuText As String
    Public TargetId As String
    Public ParamCount As Integer
    Public ParamTargetId As String
    Public Refresh As Boolean
    Public SQLEnabled As String
    Public SQLEnabledDescrip As String
    Public EnabledProperty As String
    ''' <summary>
    ''' Friend, so only code in this assembly can set the raw lists. Everyone else reads them
    ''' through EnabledValues and DisabledValues.
    ''' </summary>
    Friend _EnabledValues As String
    Friend _DisabledValues As String
    Public AdminOnly As Boolean
    Public BagOnly As Boolean
    Public ClearSelectionBag As Boolean
    Public Defaults As String

    ''' <summary>
    ''' Returns an empty array rather than Nothing when Util.IsBlank reports the raw text blank, so
    ''' callers can loop over the result without a Nothing check.
    ''' </summary>
    Public Function EnabledValues() As String()

        If Util.IsBlank(_EnabledValues) Then Return {}
        ' A plain split on "|" with no trimming: "A|B" gives {"A", "B"}, and "A||B" gives {"A",
        ' "", "B"}, keeping the empty middle entry.
        Return _EnabledValues.Split("|"c)
    End Function
    Public Function DisabledValues() As String()
        If Util.IsBlank(_DisabledValues) Then Return {}
        ' Same rules as EnabledValues, applied to the disabled list.
        Return _DisabledValues.Split("|"c)
    End Function
    ''' <summary>
    ''' True only when ParamCount is above zero, so both 0 and any negative count read as having no
    ''' parameters.
    ''' </summary>
    Public ReadOnly Property HasParameters As Boolean
        Get
            If ParamCount > 0 Then Return True
            Return False
        End Get
    End Property
End Class
