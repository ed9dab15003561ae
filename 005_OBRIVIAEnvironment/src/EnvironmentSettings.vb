Imports OBRIVIA.Exceptions
Imports OBRIVIA.Data
Imports OBRIVIA.Localization
Imports OBRIVIA.Security
Imports OBRIVIA.Utilities
Imports System.Runtime.Serialization
Imports Newtonsoft.Json

''' <summary>
''' Class that hosts the environment settings that can be shared through the layers
''' </summary>
<Serializable()> Public Class EnvironmentSettings
    Inherits MarshalByRefObject
    Implements ISerializable
#Region "Private Members"
    ''' <summary>
    ''' The default templates start as Nothing and are loaded from the configuration database on
    ''' the first read of DefaultTemplates.
    ''' </summary>
    Dim conf_ConnString As String
    Dim conf_DBType As eDBType
    Dim user_Security As UserSecurityConfig
    Dim default_Templates As DefaultTemplates
#End Region

#Region "Constructors"
    ''' <summary>
    ''' Create a new environment setting object
    ''' </summary>
    ''' <param name="ConfConnString">The connection string to the configuration database</param>
    ''' <param name="ConfDBType">The type of database</param>
    ''' <param name="UserSecurity">The object used to check the user security</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal ConfConnString As String, ByVal ConfDBType As eDBType, ByVal UserSecurity As UserSecurityConfig)
        Try
            conf_ConnString = ConfConnString
            conf_DBType = ConfDBType
            user_Security = UserSecurity
        Catch ex As Exception
            Throw New LocalizedException(ex, EnvironmentSettingsMessagesTypes.EnvironmentSettingsNew,, )
        End Try
    End Sub

    ''' <summary>
    ''' Used for Serialize the object
    ''' </summary>
    ''' <param name="info"></param>
    ''' <param name="context"></param>
    ''' <remarks></remarks>
    <System.Security.Permissions.SecurityPermission(System.Security.Permissions.SecurityAction.LinkDemand, Flags:=System.Security.Permissions.SecurityPermissionFlag.SerializationFormatter)> _
    Protected Overridable Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
        ' These four keys must match the ones read in the deserialization constructor. The
        ' templates are written even when still Nothing, and then the getter loads them again
        ' after deserialization.
        info.AddValue(EnvironmentSettingsMessagesTypes.conf_ConnStringPar, conf_ConnString)
        info.AddValue(EnvironmentSettingsMessagesTypes.conf_DBTypePar, conf_DBType)
        info.AddValue(EnvironmentSettingsMessagesTypes.user_SecurityPar, user_Security)
        info.AddValue(EnvironmentSettingsMessagesTypes.DefaultTemplatesPar, default_Templates)
    End Sub

    ''' <summary>
    ''' Used for Deserialize the object
    ''' </summary>
    ''' <param name="info"></param>
    ''' <param name="context"></param>
    ''' <remarks></remarks>
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        ' Keys must match those written in GetObjectData; adding a field means adding it in
        ' both places.
        conf_ConnString = info.GetString(EnvironmentSettingsMessagesTypes.conf_ConnStringPar)
        ' The database type is read back as an Int32 and assigned to the enum field.
        conf_DBType = info.GetInt32(EnvironmentSettingsMessagesTypes.conf_DBTypePar)
        user_Security = info.GetValue(EnvironmentSettingsMessagesTypes.user_SecurityPar, GetType(OBRIVIA.Security.UserSecurityConfig))
        default_Templates = info.GetValue(EnvironmentSettingsMessagesTypes.DefaultTemplatesPar, GetType(DefaultTemplates))
    End Sub
#End Region

#Region "Properties"
    ''' <summary>
    ''' Return the serialized json object of the environment settings
    ''' </summary>
    Public ReadOnly Property ToJSon As String
        Get
            Return JsonConvert.SerializeObject(Me)
        End Get
    End Property
#End Region

#Region "Public Methods"
    ''' <summary>
    ''' Return the module definition
    ''' </summary>
    ''' <param name="ModuleName">The name of the module</param>
    ''' <returns>ModuleDefinition</returns>
    ''' <remarks>Null return if the user cannot see this module</remarks>
    Public Function GetModule(ByVal ModuleName As String) As ModuleDefinition
        Try
            ' The permission check runs before the collection is built, so nothing is loaded
            ' from the database for a module the user cannot see.
            If user_Security.CanViewModule(ModuleName) = True Then
                Dim objModules As New Modules(conf_ConnString, conf_DBType, user_Security, ModuleName)
                Return objModules.Values(0)
            Else
                Return Nothing
            End If
        Catch ex As Exception
            Throw New LocalizedException(ex, EnvironmentSettingsMessagesTypes.EnvironmentSettingsGetModule, {ModuleName})
        End Try
    End Function

    ''' <summary>
    ''' Return the help page according to the given help id
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>Null return if not found</remarks>
    Public Function GetHelpPage(ByVal HelpId As String) As HelpPage
        Try
            ' A blank HelpId loads every help page, so only the first page loaded would be
            ' returned.
            Dim objHelpPages As New HelpPageCollection(conf_ConnString, conf_DBType, HelpId)
            Return objHelpPages.Values(0)
        Catch ex As Exception
            Throw New LocalizedException(ex, EnvironmentSettingsMessagesTypes.EnvironmentSettingsGetHelpPage, {HelpId})
        End Try
    End Function

    ''' <summary>
    ''' Return the page definition
    ''' </summary>
    ''' <param name="PageName">The name of the page</param>
    ''' <returns>Page</returns>
    ''' <remarks>Null return if the user cannot see this page</remarks>
    Public Function GetPage(ByVal PageName As String) As Page
        Try
            ' The permission check runs before any page is loaded, so nothing is read from the
            ' database for a hidden page.
            If user_Security.CanViewPage(PageName) = True Then
                Dim objPages As New Pages(conf_ConnString, conf_DBType, user_Security, PageName)
                Return objPages.Values(0)
            Else
                Return Nothing
            End If
        Catch ex As Exception
            Throw New LocalizedException(ex, EnvironmentSettingsMessagesTypes.EnvironmentSettingsGetPageDefinition, {PageName})
        End Try
    End Function

    ''' <summary>Find a page in the layout </summary>
    ''' <param Name="Type">The type of page defined in ePageType</param>
    ''' <param Name="ObjectName">The name of the object 
    ''' BUT it is used also to the window name in this way you can use the same component to host many windows, for instance (Edit.Customers.Orders) </param>
    ''' <param Name="CollectionName">[Not Used]The name of the collection</param>
    ''' <param Name="InterfaceName">The name of the interface</param>
    ''' <param name="UserSecurity">The security object of the user</param>
    ''' <returns>Page: the page found, Nothing if no page matches</returns>
    ''' <remarks></remarks>
    Public Function FindPage(ByVal Type As ePageType, ByVal ObjectName As String, ByVal CollectionName As String, ByVal InterfaceName As String, ByVal UserSecurity As UserSecurityConfig) As Page
        Try
            ' Pages are matched in stages, from most to least specific. Each later stage runs
            ' only if the earlier ones found nothing.
            Dim localFilteredPages As New ArrayList
            ' This uses the UserSecurity argument, not the user_Security field, both to load
            ' pages and in every CanViewPage check below.
            Dim Pages As New Pages(conf_ConnString, conf_DBType, UserSecurity, Type, ObjectName) 'Can view page

            ' Stage 1 matches type, object name (case-insensitive), interface name (exact,
            ' case-sensitive) and view permission.
            If General.Util.IsBlank([Type]) = False AndAlso General.Util.IsBlank(ObjectName) = False AndAlso General.Util.IsBlank(InterfaceName) = False Then
                For Each pageTemp As Page In Pages.Values
                    If pageTemp.ObjectName.ToLower = ObjectName.ToLower AndAlso pageTemp.Type = [Type] AndAlso pageTemp.InterfaceName = InterfaceName AndAlso UserSecurity.CanViewPage(pageTemp.PageName) = True Then
                        localFilteredPages.Add(pageTemp)
                    End If
                Next
            End If

            ' Stage 2 runs only when no interface name was given, and matches type and object
            ' name.
            If General.Util.IsBlank([Type]) = False AndAlso General.Util.IsBlank(ObjectName) = False AndAlso General.Util.IsBlank(InterfaceName) = True AndAlso localFilteredPages.Count = 0 Then
                For Each pageTemp As Page In Pages.Values
                    If pageTemp.ObjectName.ToLower = ObjectName.ToLower AndAlso pageTemp.Type = [Type] AndAlso UserSecurity.CanViewPage(pageTemp.PageName) = True Then
                        localFilteredPages.Add(pageTemp)
                    End If
                Next
            End If

            ' Stage 3 ignores the interface name. For example, a request for interface "Grid"
            ' with no "Grid" page falls back to any visible page of the same type and object.
            If General.Util.IsBlank([Type]) = False AndAlso General.Util.IsBlank(ObjectName) = False AndAlso localFilteredPages.Count = 0 Then
                For Each pageTemp As Page In Pages.Values
                    If [Type] = pageTemp.Type AndAlso ObjectName.ToLower = pageTemp.ObjectName.ToLower AndAlso UserSecurity.CanViewPage(pageTemp.PageName) = True Then
                        localFilteredPages.Add(pageTemp)
                    End If
                Next
            End If

            ' Stage 4 matches on type alone, so any visible page of the requested type can be
            ' returned when no object name matches.
            If General.Util.IsBlank([Type]) = False AndAlso localFilteredPages.Count = 0 Then
                For Each pageTemp As Page In Pages.Values
                    If [Type] = pageTemp.Type AndAlso UserSecurity.CanViewPage(pageTemp.PageName) = True Then
                        localFilteredPages.Add(pageTemp)
                    End If
                Next
            End If

            'If there is more than one page with the same type and object name the default generic page will be the one used
            If localFilteredPages.Count > 0 Then
                ' With several matches the first Generic page wins. Otherwise the first match
                ' in load order is used.
                If localFilteredPages.Count > 1 Then
                    For Each tmPage As Page In localFilteredPages
                        If tmPage.Generic = True Then
                            Return tmPage
                        End If
                    Next
                    Return localFilteredPages(0)
                Else
                    Return localFilteredPages(0)
                End If
            Else
                ' Nothing is returned only when no stage found a visible page.
                Return Nothing
            End If
        Catch ex As Exception
            ' The object name, type and interface name are passed in the exception to show
            ' which lookup failed.
            Throw New LocalizedException(ex, EnvironmentSettingsMessagesTypes.EnvironmentSettingsFindPage,
                                        {ObjectName, [Type].ToString, InterfaceName})
        End Try
    End Function

#End Region

    Public ReadOnly Property DefaultTemplates As DefaultTemplates
        Get
            ' Loaded once and then cached for the life of this object; later changes in the
            ' database are not picked up.
            If default_Templates Is Nothing Then default_Templates = New OBRIVIA.Environment.DefaultTemplates(conf_ConnString, conf_DBType)
            Return default_Templates
        End Get
    End Property
End Class
