' Wraps a WCF channel for the IAutoUpdaterService contract. Every operation, synchronous or
' task-based, passes its arguments unchanged to ClientBase's Channel and returns whatever the
' channel returns. The constructors only decide how ClientBase finds the endpoint, binding and
' address, so configuration or the caller decides where calls go. The channel opens on the first
' call. The caller owns the client and should Close it when done, or Abort it after a fault,
' because a faulted channel rejects any further call.
Option Strict On
Option Explicit On


Namespace ObriViaServices
    
    ''' <summary>
    ''' DebuggerStepThrough makes the debugger step over these members, so breakpoints belong in the
    ''' caller or the service.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class AutoUpdaterServiceClient
        Inherits System.ServiceModel.ClientBase(Of OBRIVIA.ObriViaServices.IAutoUpdaterService)
        Implements OBRIVIA.ObriViaServices.IAutoUpdaterService
        
        ''' <summary>
        ''' Uses the single client endpoint configured for this contract. It throws when the
        ''' configuration has none or has several.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Selects the client endpoint whose configuration name matches, taking its binding and
        ''' address from configuration.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub
        
        ''' <summary>
        ''' Takes the binding from the named endpoint but sends calls to the given address string
        ''' instead of the configured one.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Same as the string overload, but the address is already an EndpointAddress, which can
        ''' carry identity and headers.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Needs no configuration file at all: the binding and address are both supplied by the
        ''' caller.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Forwards all eleven arguments in the same order. Service faults and communication errors
        ''' come back as exceptions from the channel.
        ''' </summary>
        Public Sub InstallApplication(ByVal projectNamee As String, ByVal siteName As String, ByVal physicalPath As String, ByVal virtualPath As String, ByVal packageName As String, ByVal packageRepoUrl As String, ByVal version As String, ByVal databaseName As String, ByVal additionalData As String, ByVal forceInstall As Boolean, ByVal prereleaseVersions As Boolean) Implements OBRIVIA.ObriViaServices.IAutoUpdaterService.InstallApplication
            Me.Channel.InstallApplication(projectNamee, siteName, physicalPath, virtualPath, packageName, packageRepoUrl, version, databaseName, additionalData, forceInstall, prereleaseVersions)
        End Sub
        
        ''' <summary>
        ''' Returns the channel's Task without awaiting it, so exceptions appear only when the
        ''' caller awaits or inspects the task.
        ''' </summary>
        Public Function InstallApplicationAsync(ByVal projectNamee As String, ByVal siteName As String, ByVal physicalPath As String, ByVal virtualPath As String, ByVal packageName As String, ByVal packageRepoUrl As String, ByVal version As String, ByVal databaseName As String, ByVal additionalData As String, ByVal forceInstall As Boolean, ByVal prereleaseVersions As Boolean) As System.Threading.Tasks.Task Implements OBRIVIA.ObriViaServices.IAutoUpdaterService.InstallApplicationAsync
            Return Me.Channel.InstallApplicationAsync(projectNamee, siteName, physicalPath, virtualPath, packageName, packageRepoUrl, version, databaseName, additionalData, forceInstall, prereleaseVersions)
        End Function
        
        ''' <summary>
        ''' Forwards all ten arguments in order. The current and new versions are passed as strings,
        ''' and no format is checked here.
        ''' </summary>
        Public Sub UpdateNewVersion(ByVal projectName As String, ByVal siteName As String, ByVal currentPhysicalPath As String, ByVal currentVirtualPath As String, ByVal packageName As String, ByVal packageRepoUrl As String, ByVal currentVersion As String, ByVal newVersion As String, ByVal forceUpdate As Boolean, ByVal prereleaseVersions As Boolean) Implements OBRIVIA.ObriViaServices.IAutoUpdaterService.UpdateNewVersion
            Me.Channel.UpdateNewVersion(projectName, siteName, currentPhysicalPath, currentVirtualPath, packageName, packageRepoUrl, currentVersion, newVersion, forceUpdate, prereleaseVersions)
        End Sub
        
        ''' <summary>
        ''' Task-based twin of UpdateNewVersion. Failures are carried in the returned task.
        ''' </summary>
        Public Function UpdateNewVersionAsync(ByVal projectName As String, ByVal siteName As String, ByVal currentPhysicalPath As String, ByVal currentVirtualPath As String, ByVal packageName As String, ByVal packageRepoUrl As String, ByVal currentVersion As String, ByVal newVersion As String, ByVal forceUpdate As Boolean, ByVal prereleaseVersions As Boolean) As System.Threading.Tasks.Task Implements OBRIVIA.ObriViaServices.IAutoUpdaterService.UpdateNewVersionAsync
            Return Me.Channel.UpdateNewVersionAsync(projectName, siteName, currentPhysicalPath, currentVirtualPath, packageName, packageRepoUrl, currentVersion, newVersion, forceUpdate, prereleaseVersions)
        End Function
        
        ''' <summary>
        ''' Forwards the seven arguments. Unlike the install and update calls, it sends no
        ''' repository URL or force flag.
        ''' </summary>
        Public Sub deleteVersion(ByVal projectName As String, ByVal siteName As String, ByVal currentPhysicalPath As String, ByVal currentVirtualPath As String, ByVal packageName As String, ByVal currentVersion As String, ByVal deletedVersion As String) Implements OBRIVIA.ObriViaServices.IAutoUpdaterService.deleteVersion
            Me.Channel.deleteVersion(projectName, siteName, currentPhysicalPath, currentVirtualPath, packageName, currentVersion, deletedVersion)
        End Sub
        
        ''' <summary>
        ''' Task-based twin of deleteVersion. The returned task completes when the channel call
        ''' does.
        ''' </summary>
        Public Function deleteVersionAsync(ByVal projectName As String, ByVal siteName As String, ByVal currentPhysicalPath As String, ByVal currentVirtualPath As String, ByVal packageName As String, ByVal currentVersion As String, ByVal deletedVersion As String) As System.Threading.Tasks.Task Implements OBRIVIA.ObriViaServices.IAutoUpdaterService.deleteVersionAsync
            Return Me.Channel.deleteVersionAsync(projectName, siteName, currentPhysicalPath, currentVirtualPath, packageName, currentVersion, deletedVersion)
        End Function
        
        ''' <summary>
        ''' Forwards nine arguments. It takes the same first eight arguments as UpdateNewVersion
        ''' plus forceUpdate, but has no prereleaseVersions flag.
        ''' </summary>
        Public Sub setCurrentVersion(ByVal projectName As String, ByVal siteName As String, ByVal currentPhysicalPath As String, ByVal currentVirtualPath As String, ByVal packageName As String, ByVal packageRepoUrl As String, ByVal currentVersion As String, ByVal newVersion As String, ByVal forceUpdate As Boolean) Implements OBRIVIA.ObriViaServices.IAutoUpdaterService.setCurrentVersion
            Me.Channel.setCurrentVersion(projectName, siteName, currentPhysicalPath, currentVirtualPath, packageName, packageRepoUrl, currentVersion, newVersion, forceUpdate)
        End Sub
        
        ''' <summary>
        ''' Task-based twin of setCurrentVersion. Any exception surfaces through the task.
        ''' </summary>
        Public Function setCurrentVersionAsync(ByVal projectName As String, ByVal siteName As String, ByVal currentPhysicalPath As String, ByVal currentVirtualPath As String, ByVal packageName As String, ByVal packageRepoUrl As String, ByVal currentVersion As String, ByVal newVersion As String, ByVal forceUpdate As Boolean) As System.Threading.Tasks.Task Implements OBRIVIA.ObriViaServices.IAutoUpdaterService.setCurrentVersionAsync
            Return Me.Channel.setCurrentVersionAsync(projectName, siteName, currentPhysicalPath, currentVirtualPath, packageName, packageRepoUrl, currentVersion, newVersion, forceUpdate)
        End Function
        
        ''' <summary>
        ''' Returns the AutoUpdaterCheckInfo that the channel deserializes from the service reply.
        ''' </summary>
        Public Function checkVersion(ByVal packageName As String, ByVal repositoryUrl As String, ByVal currentVersion As String, ByVal prereleaseVersions As Boolean) As AutoUpdaterCheckInfo Implements OBRIVIA.ObriViaServices.IAutoUpdaterService.checkVersion
            Return Me.Channel.checkVersion(packageName, repositoryUrl, currentVersion, prereleaseVersions)
        End Function
        
        ''' <summary>
        ''' Task-based twin of checkVersion. It yields the same AutoUpdaterCheckInfo once the task
        ''' completes.
        ''' </summary>
        Public Function checkVersionAsync(ByVal packageName As String, ByVal repositoryUrl As String, ByVal currentVersion As String, ByVal prereleaseVersions As Boolean) As System.Threading.Tasks.Task(Of AutoUpdaterCheckInfo) Implements OBRIVIA.ObriViaServices.IAutoUpdaterService.checkVersionAsync
            Return Me.Channel.checkVersionAsync(packageName, repositoryUrl, currentVersion, prereleaseVersions)
        End Function
        
        ''' <summary>
        ''' Takes no arguments, so the reply can only be tied to this client's endpoint, not to a
        ''' given call.
        ''' </summary>
        Public Function checkUpdateProgress() As AutoUpdaterUpdateInfo Implements OBRIVIA.ObriViaServices.IAutoUpdaterService.checkUpdateProgress
            Return Me.Channel.checkUpdateProgress
        End Function
        
        ''' <summary>
        ''' Task-based twin of checkUpdateProgress. It suits polling without blocking a thread.
        ''' </summary>
        Public Function checkUpdateProgressAsync() As System.Threading.Tasks.Task(Of AutoUpdaterUpdateInfo) Implements OBRIVIA.ObriViaServices.IAutoUpdaterService.checkUpdateProgressAsync
            Return Me.Channel.checkUpdateProgressAsync
        End Function
        
        ''' <summary>
        ''' Returns the VersionInfo array from the reply. Whether an empty result arrives as an
        ''' empty array or as Nothing depends on the service's serialization.
        ''' </summary>
        Public Function getInstalledVersions(ByVal projectName As String, ByVal packageName As String, ByVal repositoryUrl As String, ByVal currentVersion As String, ByVal currentSite As String, ByVal currentVirtualPath As String) As VersionInfo() Implements OBRIVIA.ObriViaServices.IAutoUpdaterService.getInstalledVersions
            Return Me.Channel.getInstalledVersions(projectName, packageName, repositoryUrl, currentVersion, currentSite, currentVirtualPath)
        End Function
        
        ''' <summary>
        ''' Task-based twin of getInstalledVersions.
        ''' </summary>
        Public Function getInstalledVersionsAsync(ByVal projectName As String, ByVal packageName As String, ByVal repositoryUrl As String, ByVal currentVersion As String, ByVal currentSite As String, ByVal currentVirtualPath As String) As System.Threading.Tasks.Task(Of VersionInfo()) Implements OBRIVIA.ObriViaServices.IAutoUpdaterService.getInstalledVersionsAsync
            Return Me.Channel.getInstalledVersionsAsync(projectName, packageName, repositoryUrl, currentVersion, currentSite, currentVirtualPath)
        End Function
        
        ''' <summary>
        ''' Forwards the six arguments in order. The current version is sent as a string.
        ''' </summary>
        Public Sub UninstallApplication(ByVal projectName As String, ByVal siteName As String, ByVal physicalPath As String, ByVal virtualPath As String, ByVal packageName As String, ByVal currentVersion As String) Implements OBRIVIA.ObriViaServices.IAutoUpdaterService.UninstallApplication
            Me.Channel.UninstallApplication(projectName, siteName, physicalPath, virtualPath, packageName, currentVersion)
        End Sub
        
        ''' <summary>
        ''' Task-based twin of UninstallApplication. Errors are observed by awaiting the returned
        ''' task.
        ''' </summary>
        Public Function UninstallApplicationAsync(ByVal projectName As String, ByVal siteName As String, ByVal physicalPath As String, ByVal virtualPath As String, ByVal packageName As String, ByVal currentVersion As String) As System.Threading.Tasks.Task Implements OBRIVIA.ObriViaServices.IAutoUpdaterService.UninstallApplicationAsync
            Return Me.Channel.UninstallApplicationAsync(projectName, siteName, physicalPath, virtualPath, packageName, currentVersion)
        End Function
    End Class
End Namespace
