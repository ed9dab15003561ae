''' <summary>
''' Serializable data holders describing a page, the modules placed on it and each module's events.
''' A Page owns a PageModules collection and each PageModule owns a ModuleEvents collection, both
''' created with their owner. ObjectDefaults and PropsEventDependant start as Nothing. There is no
''' loading logic here, and StrType is the only computed member.
''' </summary>
<Serializable()>
Public Class Page
    Public PageName As String
    Public Type As ePageType
    Public ObjectName As String
    Public ReadOnly Property StrType As String
        Get
            ' Derived on each read from the string value attached to the current Type member; it
            ' has no setter, so change Type instead.
            Return Utilities.General.StringEnum.GetStringValue(Type)
        End Get
    End Property
    Public InterfaceName As String
    Public LayoutName As String

    Public Name As String 'Column Title
    Public IconCssClass As String
    Public IconName As String

    Public Descrip As String
    Public OriginalDescrip As String 'To permit modifications on the Descrip Column
    Public UrlRewrite As String
    Public Script As String
    Public ScriptActive As Boolean
    Public Style As String
    Public Generic As Boolean
    Public RefreshInterval As Integer

    Public LayoutTemplate As String
    Public BodyCssClass As String

    ''' <summary>
    ''' Created with the page, so a new Page starts with an empty module collection rather than
    ''' Nothing.
    ''' </summary>
    Public Modules As New PageModules

    Public PageWindowDescrip As String
End Class


<Serializable()>
Public Class PageModule
    Public PageName As String
    Public ModuleName As String
    Public LayoutPositionId As String

    Public RelationWhere As String
    Public ContainerTemplate As String
    Public WebComponent As String
    Public ContainerClass As String
    Public Title As String
    'Containers
    Public CanCollapse As Boolean
    Public CanEnlarge As Boolean
    Public CanRefresh As Boolean
    Public IconName As String
    Public IconClass As String
    Public IconImage As String

    Public Params As String

    Public Order As Integer
    Public HeaderClass As String
    Public ModuleClass As String
    Public JSAfterLoad As String

    Public TabName As String

    Public SQLEnabled As String 'SQLEnabled

    Public ConnStringID As String

    Public ManualInit As Boolean
    Public TabOrder As Integer

    Public ShowWhenNew As Boolean

    Public InitHidden As Boolean
    Public ModuleObjectName As String
    'Solo para Forms y TableMaint
    Public ObjectDefaults As OBRIVIA.Utilities.General.BaseCollection


    ''' <summary>
    ''' Created per PageModule instance, so two modules never share one event collection.
    ''' </summary>
    Public Events As New ModuleEvents

    Public PresetName As String
    Public PresetText As String
    Public PresetIcon As String
    Public RemovePreset As Boolean
    Public HTMLInit As String
    Public ModuleViewers As Boolean

    Public Active As Boolean = True 'Si la clase recibe una variable false se evitara renderizar el modulo y a sus hijos

    ''' <summary>
    ''' Not initialized, so it stays Nothing until a caller assigns a list.
    ''' </summary>
    Public PropsEventDependant As ArrayList
End Class

''' <summary>
''' Keyed collection with no members of its own; all its behaviour comes from ClassCollection, as
''' with ModuleEvents below.
''' </summary>
<Serializable()>
Public Class PageModules
    Inherits OBRIVIA.Utilities.General.ClassCollection(Of PageModule)
End Class


<Serializable()>
Public Class ModuleEvent
    Public PageName As String
    Public ModuleName As String
    Public ModuleEventId As String
    Public EventClass As String
    Public EventType As String
    Public EventAction As String
    Public ProcessName As String
    Public ObjectFilter As String
    Public PropertyFilter As String
    Public ProcessFilter As String
    Public ModuleFilter As String
    Public PageFilter As String
    Public MethodFilter As String
End Class

<Serializable()>
Public Class ModuleEvents
    Inherits OBRIVIA.Utilities.General.ClassCollection(Of ModuleEvent)
End Class
