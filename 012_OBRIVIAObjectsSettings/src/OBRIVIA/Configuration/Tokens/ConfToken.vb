' ConfToken gathers one user's configuration: the security config, the environment settings built
' from it, and the system object settings. It also offers URL and file-path helpers that read the
' current HTTP request and the app settings. GenerateConfToken builds tokens under a shared lock
' and reuses object settings cached for two hours. The constructors must create the security
' config before the environment settings, which take it as input. Custom serialization writes and
' restores the three fields under fixed keys, and Json.NET output comes from the public
' properties.
Imports OBRIVIA.Objects.Settings
Imports System.Runtime.Serialization
Imports Newtonsoft.Json
Imports OBRIVIA.Data
Imports OBRIVIA.Security
Imports OBRIVIA.Utilities
Imports OBRIVIA.Utilities.General
Imports OBRIVIA.Caching
Imports OBRIVIA.Exceptions
Imports OBRIVIA.Environment
Imports OBRIVIA.Web
Imports OBRIVIA.Globalization.Localization


Namespace Global.OBRIVIA.Configuration.Tokens
<Serializable()>
    Public Class ConfToken
        Inherits MarshalByRefObject
        Implements ISerializable

        Private _objectsConf As SystemObjectSettings
        Private _userSecurityConf As UserSecurityConfig
        Private _envSettings As EnvironmentSettings

#Region "Create Conf Token"
        ''' <summary>
        ''' This lock is shared by every caller, so the cache check and add in GenerateConfToken
        ''' cannot race and build two SystemObjectSettings at once.
        ''' </summary>
        Shared PadLock As New Object()

        Public Shared Function GenerateConfToken(ByVal UserName As String) As ConfToken
            SyncLock PadLock 'thread-safe execution of Function
                Try
                    'Try to get Config from Cache
                    Dim u As New UserConnectionCollection(ConfConnStringKey, MainDataConnStringKey)
                    Dim objectConf As SystemObjectSettings
                    ' On a cache miss (Nothing), settings are built from the conf connection and
                    ' cached for two hours, so tokens made within that window share one instance.
                    objectConf = DirectCast(Caching.MyCache.GetItem(ObjectsConfigCacheKey), SystemObjectSettings)
                    If objectConf Is Nothing Then
                        objectConf = New SystemObjectSettings(u.ConfConnString, u.ConfConnDbType, False)
                        Caching.MyCache.AddItem(ObjectsConfigCacheKey, objectConf, New TimeSpan(2, 0, 0), True)
                    End If
                    Return New ConfToken(u, UserName, objectConf)
                Catch ex As Exception
                    ' Any failure, including one from the constructor, is wrapped with the user
                    ' name as the message argument.
                    Throw New LocalizedException(ex, ConfTokenErrMsg, New String() {UserName})
                End Try
            End SyncLock
        End Function
#End Region


        Public Sub New(ByVal cnnStrings As UserConnectionCollection, ByVal userName As String)
            ' This overload always builds new object settings and bypasses the cache that
            ' GenerateConfToken uses.
            MyClass.New(cnnStrings, userName, New SystemObjectSettings(cnnStrings.ConfConnString, cnnStrings.ConfConnDbType, False))
        End Sub

        Public Sub New(ByVal cnnStrings As UserConnectionCollection, ByVal userName As String, _
                       ByVal sysObjectSettings As SystemObjectSettings)
            ' Order matters here: _userSecurityConf must exist before EnvironmentSettings is built
            ' from it, and any failure is rethrown as a critical localized exception.
            Try
                'Set User Security
                _userSecurityConf = New UserSecurityConfig(cnnStrings, userName)

                _objectsConf = sysObjectSettings

                'SET ENVIRONMENT SETTINGS
                _envSettings = New EnvironmentSettings(cnnStrings.ConfConnString, cnnStrings.ConfConnDbType, _userSecurityConf)
            Catch ex As Exception
                Throw New LocalizedException(ex, CommonIssueErrMsg, LocalizedException.SeverityTypes.Critical)
            End Try


        End Sub

#Region "Serializable"
        'Serializable
        Protected Overridable Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            info.AddValue(UserSecurityConfAttr, _userSecurityConf)
            info.AddValue(EnvironmentSettingsAttr, _envSettings)
            info.AddValue(ObjectsConfigurationAttr, _objectsConf)
        End Sub
        ''' <summary>
        ''' The explicit interface member forwards to the overridable GetObjectData, so subclasses
        ''' can add their own values.
        ''' </summary>
        Private Sub GetObjectDataBase(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
            GetObjectData(info, context)
        End Sub

        ''' <summary>
        ''' This deserialization constructor must read the same three keys that GetObjectData
        ''' writes, or restored fields come back missing.
        ''' </summary>
        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            _userSecurityConf = DirectCast(info.GetValue(UserSecurityConfAttr, GetType(UserSecurityConfig)), UserSecurityConfig)
            _envSettings = DirectCast(info.GetValue(EnvironmentSettingsAttr, GetType(EnvironmentSettings)), EnvironmentSettings)
            _objectsConf = DirectCast(info.GetValue(ObjectsConfigurationAttr, GetType(SystemObjectSettings)), SystemObjectSettings)
        End Sub
#End Region

        Public ReadOnly Property ToJSon As String
            Get
                ' Json.NET evaluates the public readable properties, so the path properties here
                ' also read the current request during serialization.
                Return JsonConvert.SerializeObject(Me)

            End Get
        End Property

#Region "ConnectionStrings"
        Public ReadOnly Property ConfConnString As String
            Get
                ' Both connection properties go through UserSecurity, so they reflect the
                ' connection collection given when the security config was built.
                Return UserSecurity.ConnectionStrings.ConfConnString
            End Get
        End Property

        Public ReadOnly Property ConfDBType As eDBType
            Get
                Return UserSecurity.ConnectionStrings.ConfConnDbType
            End Get
        End Property
#End Region

#Region "Security"
        Public ReadOnly Property UserSecurity As UserSecurityConfig
            Get
                Return _userSecurityConf
            End Get
        End Property
#End Region

#Region "Objects Configuration"


        Public Property ObjectsConfiguration As SystemObjectSettings
            Get
                Return _objectsConf
            End Get
            Set(ByVal value As SystemObjectSettings)
                _objectsConf = value
            End Set
        End Property

#End Region


#Region "Environment Settings"
        Public ReadOnly Property EnvironmentSettings As EnvironmentSettings
            Get
                Return _envSettings
            End Get
        End Property
#End Region

        Public ReadOnly Property InactiveObjOn As Boolean
            Get
                ' The value is read from the current object settings, so it follows any
                ' replacement made through the ObjectsConfiguration setter.
                Return _objectsConf.InactiveObjOn
            End Get
        End Property

#Region "Path's"
        Public ReadOnly Property AppPath As String
            Get
                Dim _path As String = HttpContextManager.Current.Request.ApplicationPath
                ' At the site root, "/" becomes "~". A virtual directory such as "/app" is
                ' returned unchanged.
                If _path = "/" Then _path = "~"
                Return _path
            End Get
        End Property
        Public ReadOnly Property AppFullPath As String
            Get
                ' The scheme, host and port come from the referrer when there is one, and
                ' otherwise from the request URL. The application path is appended, except for
                ' root "/", which adds nothing.
                If HttpContextManager.Current.Request.UrlReferrer Is Nothing Then
                    Return HttpContextManager.Current.Request.Url.GetLeftPart(System.UriPartial.Authority) + _
                        IIf(HttpContextManager.Current.Request.ApplicationPath = "/", "", HttpContextManager.Current.Request.ApplicationPath).ToString()
                Else
                    Return HttpContextManager.Current.Request.UrlReferrer.GetLeftPart(System.UriPartial.Authority) + _
                    IIf(HttpContextManager.Current.Request.ApplicationPath = "/", "", HttpContextManager.Current.Request.ApplicationPath).ToString()
                End If
            End Get
        End Property
        Public Function ResolveUrl(ByVal RelativeUrl As String) As String
            If RelativeUrl.Contains("~") Then
                ' Every "~" is replaced, not only a leading one. For example, "~/img/a.png" with
                ' AppPath "/app" gives "/app/img/a.png", while at the root AppPath is "~" and the
                ' text stays unchanged.
                Return RelativeUrl.Replace("~", AppPath)
            Else
                Return RelativeUrl
            End If
        End Function
        Public Function ResolveUrlFullPath(ByVal RelativeUrl As String) As String
            If RelativeUrl.Contains("~") Then
                ' This is the same substitution as ResolveUrl, but with the absolute base from
                ' AppFullPath, so "~/x" becomes the scheme, host, port and application path
                ' followed by "/x".
                Return RelativeUrl.Replace("~", AppFullPath)
            Else
                Return RelativeUrl
            End If
        End Function

        Public Function MapPath(ByVal RelativePath As String) As String
            ' Only paths containing "~" are mapped; others are returned as given. Without an HTTP
            ' context, the hosting environment does the mapping.
            If RelativePath.Contains("~") Then
                Dim mapPth As String
                If HttpContextManager.Current Is Nothing Then
                    mapPth = System.Web.Hosting.HostingEnvironment.MapPath(RelativePath)
                Else
                    mapPth = HttpContextManager.Current.Server.MapPath(RelativePath)
                End If
                If Util.IsBlank(mapPth) Then
                    ' If mapping yields blank, the result is the base directory with "\bin"
                    ' replaced, concatenated with the relative path after forward slashes become
                    ' backslashes.
                    mapPth = AppDomain.CurrentDomain.BaseDirectory.Replace("\bin", "~") & RelativePath.Replace("~", "~").Replace("/", "\")

                End If

                Return mapPth
            Else
                Return RelativePath
            End If
        End Function
        Public Function MapMailPath(ByVal RelativePath As String) As String
            ' The mail, image and document mappers differ only in the settings key, and each
            ' result then passes through UserSecurity.ParseDefaultVars.
            Return UserSecurity.ParseDefaultVars(MapFilePath(RelativePath, MailPathAttr))
        End Function

        Public Function MapImagePath(ByVal RelativePath As String) As String
            Return UserSecurity.ParseDefaultVars(MapFilePath(RelativePath, ImagePathAttr))
        End Function

        Public Function MapDocumentPath(ByVal RelativePath As String) As String
            Return UserSecurity.ParseDefaultVars(MapFilePath(RelativePath, DocumentsPathAttr))
        End Function


        Public Function MapFilePath(ByVal RelativePath As String, ByVal SettingsName As String) As String

            ' The app setting is used only when it exists and is non-blank; otherwise the path
            ' falls back to MapPath.
            If Config.AppSettings.Contains(SettingsName) AndAlso Not Util.IsBlank(Config.AppSettings(SettingsName).Value) Then
                If RelativePath.Contains("~") Then
                    ' The setting is normalized by turning slashes into backslashes, trimming
                    ' whitespace and dropping trailing backslashes, so "D:/files/" becomes
                    ' "D:\files".
                    Dim newPath As String = Config.AppSettings(SettingsName).Value.Replace("/", "\").Trim()
                    If newPath.EndsWith("\") Then
                        newPath = newPath.TrimEnd(New Char() {"\"c})
                    End If
                    newPath = newPath.Replace(RelativePath.Replace("/", "\"), newPath)

                    ' Only the "~" is substituted, and the rest of the relative path keeps its own
                    ' slashes, so "~/mail/a.htm" gives "D:\files/mail/a.htm".
                    RelativePath = RelativePath.Replace("~", newPath)
                    Return RelativePath
                Else
                    Return RelativePath
                End If
            Else
                Return MapPath(RelativePath)
            End If
        End Function

#End Region

    End Class
End Namespace
