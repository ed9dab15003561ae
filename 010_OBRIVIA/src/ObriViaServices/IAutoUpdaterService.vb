' Declares a WCF client contract for managing deployed versions of a packaged web application:
' installing, updating, switching, deleting and uninstalling versions, checking a package
' repository for newer versions, listing installed versions and polling progress. Each operation
' has a blocking form and a Task-returning form. Both forms carry the same Action and ReplyAction,
' so WCF treats them as a single wire operation. The two enums are data contracts for state and
' step values that the service reports. The progress query takes no arguments, so nothing in its
' call ties the progress it returns to any earlier install or update request.
Namespace ObriViaServices
    
    ''' <summary>
    ''' The Namespace value is the prefix of every Action URI below. ConfigurationName is the name a
    ''' client endpoint's contract setting must use to bind to this interface.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute([Namespace]:="http://OBRIVIA.ObriviaServices", ConfigurationName:="OBRIVIA.ObriViaServices.IAutoUpdaterService, OBRIVIA.Web")>  _
    Public Interface IAutoUpdaterService
        
        ''' <summary>
        ''' A ReplyAction is set and IsOneWay is not, so this Sub still waits for the service's
        ''' reply. Faults raised by the service therefore reach the caller even though nothing is
        ''' returned.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://OBRIVIA.ObriviaServices/IAutoUpdaterService/InstallApplication", ReplyAction:="http://OBRIVIA.ObriviaServices/IAutoUpdaterService/InstallApplicationResponse")>  _
        Sub InstallApplication(ByVal projectNamee As String, ByVal siteName As String, ByVal physicalPath As String, ByVal virtualPath As String, ByVal packageName As String, ByVal packageRepoUrl As String, ByVal version As String, ByVal databaseName As String, ByVal additionalData As String, ByVal forceInstall As Boolean, ByVal prereleaseVersions As Boolean)
        
        ''' <summary>
        ''' Parameter names, including projectNamee as spelled, become element names in the request
        ''' message. Renaming one here without the service changing too would leave that value
        ''' unread.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://OBRIVIA.ObriviaServices/IAutoUpdaterService/InstallApplication", ReplyAction:="http://OBRIVIA.ObriviaServices/IAutoUpdaterService/InstallApplicationResponse")>  _
        Function InstallApplicationAsync(ByVal projectNamee As String, ByVal siteName As String, ByVal physicalPath As String, ByVal virtualPath As String, ByVal packageName As String, ByVal packageRepoUrl As String, ByVal version As String, ByVal databaseName As String, ByVal additionalData As String, ByVal forceInstall As Boolean, ByVal prereleaseVersions As Boolean) As System.Threading.Tasks.Task
        
        ''' <summary>
        ''' Unlike InstallApplication, this takes both the current and the new version. It also
        ''' takes the current physical and virtual paths, but no database name or extra data.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://OBRIVIA.ObriviaServices/IAutoUpdaterService/UpdateNewVersion", ReplyAction:="http://OBRIVIA.ObriviaServices/IAutoUpdaterService/UpdateNewVersionResponse")>  _
        Sub UpdateNewVersion(ByVal projectName As String, ByVal siteName As String, ByVal currentPhysicalPath As String, ByVal currentVirtualPath As String, ByVal packageName As String, ByVal packageRepoUrl As String, ByVal currentVersion As String, ByVal newVersion As String, ByVal forceUpdate As Boolean, ByVal prereleaseVersions As Boolean)
        
        ''' <summary>
        ''' Same wire operation as UpdateNewVersion, returned as a Task that completes when the
        ''' reply message arrives.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://OBRIVIA.ObriviaServices/IAutoUpdaterService/UpdateNewVersion", ReplyAction:="http://OBRIVIA.ObriviaServices/IAutoUpdaterService/UpdateNewVersionResponse")>  _
        Function UpdateNewVersionAsync(ByVal projectName As String, ByVal siteName As String, ByVal currentPhysicalPath As String, ByVal currentVirtualPath As String, ByVal packageName As String, ByVal packageRepoUrl As String, ByVal currentVersion As String, ByVal newVersion As String, ByVal forceUpdate As Boolean, ByVal prereleaseVersions As Boolean) As System.Threading.Tasks.Task
        
        ''' <summary>
        ''' Action strings are compared as exact text, so the lowercase deleteVersion form must
        ''' match the service's operation name character for character. This call takes no
        ''' repository URL and no force flag.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://OBRIVIA.ObriviaServices/IAutoUpdaterService/deleteVersion", ReplyAction:="http://OBRIVIA.ObriviaServices/IAutoUpdaterService/deleteVersionResponse")>  _
        Sub deleteVersion(ByVal projectName As String, ByVal siteName As String, ByVal currentPhysicalPath As String, ByVal currentVirtualPath As String, ByVal packageName As String, ByVal currentVersion As String, ByVal deletedVersion As String)
        
        ''' <summary>
        ''' Task form of deleteVersion, sharing its Action.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://OBRIVIA.ObriviaServices/IAutoUpdaterService/deleteVersion", ReplyAction:="http://OBRIVIA.ObriviaServices/IAutoUpdaterService/deleteVersionResponse")>  _
        Function deleteVersionAsync(ByVal projectName As String, ByVal siteName As String, ByVal currentPhysicalPath As String, ByVal currentVirtualPath As String, ByVal packageName As String, ByVal currentVersion As String, ByVal deletedVersion As String) As System.Threading.Tasks.Task
        
        ''' <summary>
        ''' Takes the same arguments as UpdateNewVersion except prereleaseVersions.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://OBRIVIA.ObriviaServices/IAutoUpdaterService/setCurrentVersion", ReplyAction:="http://OBRIVIA.ObriviaServices/IAutoUpdaterService/setCurrentVersionResponse")>  _
        Sub setCurrentVersion(ByVal projectName As String, ByVal siteName As String, ByVal currentPhysicalPath As String, ByVal currentVirtualPath As String, ByVal packageName As String, ByVal packageRepoUrl As String, ByVal currentVersion As String, ByVal newVersion As String, ByVal forceUpdate As Boolean)
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://OBRIVIA.ObriviaServices/IAutoUpdaterService/setCurrentVersion", ReplyAction:="http://OBRIVIA.ObriviaServices/IAutoUpdaterService/setCurrentVersionResponse")>  _
        Function setCurrentVersionAsync(ByVal projectName As String, ByVal siteName As String, ByVal currentPhysicalPath As String, ByVal currentVirtualPath As String, ByVal packageName As String, ByVal packageRepoUrl As String, ByVal currentVersion As String, ByVal newVersion As String, ByVal forceUpdate As Boolean) As System.Threading.Tasks.Task
        
        ''' <summary>
        ''' The only query keyed just by package, repository and current version, with no site or
        ''' path. The prerelease flag is passed through to the service.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://OBRIVIA.ObriviaServices/IAutoUpdaterService/checkVersion", ReplyAction:="http://OBRIVIA.ObriviaServices/IAutoUpdaterService/checkVersionResponse")>  _
        Function checkVersion(ByVal packageName As String, ByVal repositoryUrl As String, ByVal currentVersion As String, ByVal prereleaseVersions As Boolean) As AutoUpdaterCheckInfo
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://OBRIVIA.ObriviaServices/IAutoUpdaterService/checkVersion", ReplyAction:="http://OBRIVIA.ObriviaServices/IAutoUpdaterService/checkVersionResponse")>  _
        Function checkVersionAsync(ByVal packageName As String, ByVal repositoryUrl As String, ByVal currentVersion As String, ByVal prereleaseVersions As Boolean) As System.Threading.Tasks.Task(Of AutoUpdaterCheckInfo)
        
        ''' <summary>
        ''' Takes no parameters, so the reply depends only on state the service keeps between calls.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://OBRIVIA.ObriviaServices/IAutoUpdaterService/checkUpdateProgress", ReplyAction:="http://OBRIVIA.ObriviaServices/IAutoUpdaterService/checkUpdateProgressResponse")>  _
        Function checkUpdateProgress() As AutoUpdaterUpdateInfo
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://OBRIVIA.ObriviaServices/IAutoUpdaterService/checkUpdateProgress", ReplyAction:="http://OBRIVIA.ObriviaServices/IAutoUpdaterService/checkUpdateProgressResponse")>  _
        Function checkUpdateProgressAsync() As System.Threading.Tasks.Task(Of AutoUpdaterUpdateInfo)
        
        ''' <summary>
        ''' The result is an array of VersionInfo. The current site and virtual path are sent along
        ''' with the package and repository details.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://OBRIVIA.ObriviaServices/IAutoUpdaterService/getInstalledVersions", ReplyAction:="http://OBRIVIA.ObriviaServices/IAutoUpdaterService/getInstalledVersionsResponse")>  _
        Function getInstalledVersions(ByVal projectName As String, ByVal packageName As String, ByVal repositoryUrl As String, ByVal currentVersion As String, ByVal currentSite As String, ByVal currentVirtualPath As String) As VersionInfo()
        
        ''' <summary>
        ''' Task form of getInstalledVersions, sharing its Action.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://OBRIVIA.ObriviaServices/IAutoUpdaterService/getInstalledVersions", ReplyAction:="http://OBRIVIA.ObriviaServices/IAutoUpdaterService/getInstalledVersionsResponse")>  _
        Function getInstalledVersionsAsync(ByVal projectName As String, ByVal packageName As String, ByVal repositoryUrl As String, ByVal currentVersion As String, ByVal currentSite As String, ByVal currentVirtualPath As String) As System.Threading.Tasks.Task(Of VersionInfo())
        
        ''' <summary>
        ''' Takes no repository URL and no flags, only the location and the version in place.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://OBRIVIA.ObriviaServices/IAutoUpdaterService/UninstallApplication", ReplyAction:="http://OBRIVIA.ObriviaServices/IAutoUpdaterService/UninstallApplicationResponse")>  _
        Sub UninstallApplication(ByVal projectName As String, ByVal siteName As String, ByVal physicalPath As String, ByVal virtualPath As String, ByVal packageName As String, ByVal currentVersion As String)
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://OBRIVIA.ObriviaServices/IAutoUpdaterService/UninstallApplication", ReplyAction:="http://OBRIVIA.ObriviaServices/IAutoUpdaterService/UninstallApplicationResponse")>  _
        Function UninstallApplicationAsync(ByVal projectName As String, ByVal siteName As String, ByVal physicalPath As String, ByVal virtualPath As String, ByVal packageName As String, ByVal currentVersion As String) As System.Threading.Tasks.Task
        
    End Interface
    
    ''' <summary>
    ''' DataContract serializes enum members by name, because no EnumMember here sets a Value.
    ''' Renaming a member breaks the exchange with the service, while changing the numbers does not.
    ''' Name and Namespace must match the service's schema.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="AutoUpdaterState", [Namespace]:="http://schemas.datacontract.org/2004/07/OBRIVIA.ObriviaServices")>  _
    Public Enum AutoUpdaterState
        
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        eStateIdle = 0
        
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        eStateWorking = 1
        
        ''' <summary>
        ''' Finished states are split into success (2) and error (3), so checking only for one of
        ''' them misses the other outcome.
        ''' </summary>
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        eStateFinishedOk = 2
        
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        eStateFinishedError = 3
        
        ''' <summary>
        ''' A received name not listed in this enum fails deserialization. Any state the service
        ''' adds must be added here too.
        ''' </summary>
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        eStateWaitingForResponse = 4
        
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        eStateServiceRestarted = 5
    End Enum
    
    ''' <summary>
    ''' A second axis beside AutoUpdaterState: the state says whether work is running or finished,
    ''' and this names a step in that work. Both use name-based serialization.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="AutoUpdaterStatus", [Namespace]:="http://schemas.datacontract.org/2004/07/OBRIVIA.ObriviaServices")>  _
    Public Enum AutoUpdaterStatus
        
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        eStatusUpdatingService = 0
        
        ''' <summary>
        ''' Values run 0 to 5 with no gaps. Code that orders steps by number relies on this
        ''' sequence.
        ''' </summary>
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        eStatusCheckingPackages = 1
        
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        eStatusDownloadingVersion = 2
        
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        eStatusUpdateDatabase = 3
        
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        eStatusUpdateIIS = 4
        
        ''' <summary>
        ''' eStatusFinished (5) is the highest value. Whether the work succeeded is read from
        ''' AutoUpdaterState, not from here.
        ''' </summary>
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        eStatusFinished = 5
    End Enum
    
End Namespace
