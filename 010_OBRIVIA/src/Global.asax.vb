Imports System.Web.Http
Imports System.Web.Routing
Imports System.Web.Optimization
Imports Config
Imports OBRIVIA.Security
Imports OBRIVIA.QuartzSheduler.JobScheduler
Imports System.IO
Imports OBRIVIA.Data
Imports OBRIVIA.Utilities.General
Imports OBRIVIA.Caching
Imports OBRIVIA.Objects
Imports System.Threading
Imports System.Data.SqlClient
Imports k = Resources.StringTable
Imports System.Web
Imports OBRIVIA.Configuration.Tokens
Imports OBRIVIA.Membership
Imports OBRIVIA.Configuration
Imports System.Configuration
Imports System.Reflection

''' <summary>
''' Handles the application lifecycle. Startup checks the database, may start the scheduler and
''' sends a background license report. Each request passes an IP lockout check, errors are logged
''' and may be transferred to another page, and a custom assembly resolver is wired in. A
''' LicenseManager is shared through MyCache.
''' </summary>
Public Class Global_asax
    Inherits System.Web.HttpApplication

    ''' <summary>
    ''' Shared lock for GetSharedCache, so that concurrent requests looking up or creating the
    ''' cached LicenseManager do it one at a time and create at most one instance per cache entry.
    ''' </summary>
    Private Shared syncRoot As Object = New Object

    ''' <summary>
    ''' Order matters: routes and the JSON binder are set up first, then the database checks run.
    ''' They throw, which aborts startup before the scheduler, the background thread or the scripts
    ''' can start.
    ''' </summary>
    Sub Application_Start(sender As Object, e As EventArgs)
        ' Es desencadena quan s'executa l'aplicació per primera vegada
        GlobalConfiguration.Configure(AddressOf WebApiConfig.Register)
        RouteConfig.RegisterRoutes(RouteTable.Routes)
        ' Swap the built-in JSON value provider for MyJsonValueProviderFactory, which flattens the
        ' request body itself with no limit on JSON length.
        Dim valueProviderFactory As System.Web.Mvc.ValueProviderFactory = System.Web.Mvc.ValueProviderFactories.Factories.OfType(Of System.Web.Mvc.JsonValueProviderFactory)().FirstOrDefault()
        System.Web.Mvc.ValueProviderFactories.Factories.Remove(valueProviderFactory)
        System.Web.Mvc.ValueProviderFactories.Factories.Add(New MyJsonValueProviderFactory())
        Dim Manager = New DataManager(k.CachedText23(), False, Nothing)
        'check connected to server
        If Not Manager.canConnect Then
            ' A server that cannot be reached fails startup, with the connection error kept as the
            ' inner exception.
            Throw New InvalidOperationException(k.GetString487(), Manager.LastException)
        End If
        'check database exist
        Dim testTable As System.Data.DataTable = Nothing
        ' A probe query that fails is reported as a missing database. The catalog name is taken
        ' from the connection string so that the message can show it.
        If Not Manager.TestSql(k.GetString488(), testTable, Nothing) Then
            Dim builder As New SqlConnectionStringBuilder(Manager.ConnectString)
            Throw New ArgumentException(String.Format(k.GetString489(), builder.InitialCatalog))
        End If
        ' The scheduler runs unless this setting exists and, lowercased, equals the string-table
        ' value, so a missing setting means it runs. It uses its own DataManager, which is closed
        ' as soon as Start returns.
        If ConfigurationManager.AppSettings(k.GetString490()) Is Nothing OrElse Not ConfigurationManager.AppSettings(k.GetString490()).ToString.ToLower = k.CachedText1() Then
            Dim dmgrScheduler As New DataManager(k.CachedText23(), False, Nothing)
            Start(dmgrScheduler)
            dmgrScheduler.Close()
        End If
        ' The root path is resolved here, on the startup thread, and captured, so the background
        ' thread does not use Server.
        Dim RootPath As String = Server.MapPath(k.CachedText383())
        ' The thread does not block startup. It submits the license report only when the stored
        ' value is Nothing, DBNull or an empty string. Any exception is swallowed inside the
        ' thread so that it cannot escape the thread.
        Dim systemInitializer = New System.Threading.Thread(Sub()
                                                               Try
                                                                   Dim value As Object = Manager.GetValue(k.CachedText363())
                                                                   If value Is Nothing OrElse value.Equals(DBNull.Value) OrElse value.ToString.Length = 0 Then
                                                                       AppAccessors.LicenseManager.SubmitLicenseReport(Manager, RootPath)
                                                                   End If
                                                               Catch ex As Exception
                                                               End Try
                                                           End Sub)
        systemInitializer.Start()
        ' What 015's Util logs to the event log: Web.config's LogLevel (off, debug, info, warning, error).
        Util.LogLevel = ConfigurationManager.AppSettings("LogLevel")
        ''Fix per SignalR -> https://github.com/SignalR/SignalR/issues/2342, ja que la DLL en mode Debug em donava accés al procesador a 100%
        AddHandler System.AppDomain.CurrentDomain.AssemblyResolve, AddressOf CurrentDomain_AssemblyResolve
        ' Same opt-out rule as the scheduler: the scripts run unless the setting is present and
        ' matches. The error returned by ByRef does not stop startup.
        If ConfigurationManager.AppSettings(k.GetString491()) Is Nothing OrElse Not ConfigurationManager.AppSettings(k.GetString491()).ToString.ToLower = k.CachedText1() Then
            Dim scriptsError As InvalidOperationException = Nothing
            ScriptJob.Run(scriptsError)
        End If

    End Sub

    Sub Session_Start(sender As Object, e As EventArgs)
        ' Es desencadena quan s'inicia la sessió
    End Sub

    Sub Application_BeginRequest(sender As Object, e As EventArgs)
        ' Es desencadena a l'inici de cada sol·licitud
    End Sub

    ''' <summary>
    ''' Logs every unhandled error. Only an HttpUnhandledException or an UnauthorizedAccessException
    ''' that also has an inner exception leads to Server.Transfer, with the form and query
    ''' preserved. A Nothing exception also exits at the type check, because TypeOf is False for
    ''' Nothing.
    ''' </summary>
    Sub Application_Error(ByVal sender As Object, ByVal e As EventArgs)
        ' Es desencadena quan es produeix un error. 
        Dim ex As Exception
        ex = Me.Server.GetLastError()
        Dim application As System.Web.HttpApplication = CType(sender, System.Web.HttpApplication)
        ' Dropping the response filter means the error output is written without the filter, which
        ' matches the header removed below.
        application.Response.Filter = Nothing
        If application.Response.Headers(k.GetString492()) IsNot Nothing Then
            ' Clear the Content-Encoding header that the Compress filter set
            application.Response.Headers.Remove(k.GetString492())
        End If
        Try
            ' A default log name is used. It is replaced by the configured one only if reading the
            ' setting succeeds, and any failure while logging is ignored.
            Dim Logname As String = k.CachedText177()
            Try
                Logname = Config.AppSettings(k.CachedText178()).Value
            Catch ex2 As Exception
            End Try


            Util.LogError(ex.ToString, Logname)
        Catch innerEx As Exception
        End Try
        If Not TypeOf (ex) Is HttpUnhandledException AndAlso Not TypeOf (ex) Is UnauthorizedAccessException Then
            Exit Sub
        End If
        If ex.InnerException IsNot Nothing Then
            Me.Server.Transfer(k.GetString493(), True)
        End If
    End Sub

    Sub Session_End(sender As Object, e As EventArgs)
        ' Es desencadena quan finalitza la sessió
    End Sub

    ''' <summary>
    ''' Clearing MyCache also drops the shared LicenseManager. The resolve handler added at startup
    ''' is detached here.
    ''' </summary>
    Sub Application_End(sender As Object, e As EventArgs)
        MyCache.Clear()
        RemoveHandler System.AppDomain.CurrentDomain.AssemblyResolve, AddressOf CurrentDomain_AssemblyResolve
        ' Es desencadena quan finalitza l'aplicació
    End Sub

    ''' <summary>
    ''' Tries to satisfy a failed assembly load in three steps. First it matches the executing
    ''' assembly itself. Next it tries a referenced assembly with the same name whose public key
    ''' token matches. Last, it loads a file from a mapped folder. Names with the configured suffix
    ''' are rejected at once without logging. Returning Nothing lets the runtime report the failure,
    ''' and every exception is swallowed.
    ''' </summary>
    Private Shared Function CurrentDomain_AssemblyResolve(sender As Object, args As System.ResolveEventArgs) As System.Reflection.Assembly
        If Not args Is Nothing AndAlso Not args.Name Is Nothing Then
            Try
                Dim infoName As AssemblyName = New AssemblyName(args.Name)
                If infoName.Name.ToLower.EndsWith(k.GetString494()) Then
                    Return Nothing
                Else
                    Util.LogInformation(k.GetString495() & infoName.ToString, k.CachedText177())
                End If
                Dim coreName As AssemblyName = Assembly.GetExecutingAssembly.GetName

                ' Names are compared case-insensitively and token bytes with SequenceEqual. An
                ' assembly with no token never matches here.
                If infoName.Name.ToLower.Equals(coreName.Name.ToLower) AndAlso coreName.GetPublicKeyToken IsNot Nothing AndAlso infoName.GetPublicKeyToken IsNot Nothing AndAlso coreName.GetPublicKeyToken.SequenceEqual(infoName.GetPublicKeyToken) Then
                    Return Assembly.GetExecutingAssembly
                End If

                For Each refAssemb In Assembly.GetExecutingAssembly.GetReferencedAssemblies
                    Util.LogInformation(k.GetString496() & refAssemb.ToString, k.CachedText177())
                    If refAssemb.Name.ToLower.Equals(infoName.Name.ToLower) Then
                        Util.LogInformation(k.GetString497() & If(coreName.GetPublicKeyToken Is Nothing, k.GetString498(), System.BitConverter.ToString(coreName.GetPublicKeyToken)), k.CachedText177())
                        Util.LogInformation(k.GetString499() & If(infoName.GetPublicKeyToken Is Nothing, k.GetString498(), System.BitConverter.ToString(infoName.GetPublicKeyToken)), k.CachedText177())
                        Util.LogInformation(k.GetString500() & If(refAssemb.GetPublicKeyToken Is Nothing, k.GetString498(), System.BitConverter.ToString(refAssemb.GetPublicKeyToken)), k.CachedText177())
                        ' All three tokens must exist and be equal: the requested token must equal
                        ' both the executing assembly's token and the reference's token.
                        If coreName.GetPublicKeyToken IsNot Nothing AndAlso infoName.GetPublicKeyToken IsNot Nothing AndAlso refAssemb.GetPublicKeyToken IsNot Nothing AndAlso coreName.GetPublicKeyToken.SequenceEqual(infoName.GetPublicKeyToken) AndAlso infoName.GetPublicKeyToken.SequenceEqual(refAssemb.GetPublicKeyToken) Then
                            Return Assembly.Load(refAssemb)
                        End If
                    End If
                Next

                ' Fallback: keep the requested name up to the first occurrence of the separator,
                ' then add a fixed suffix. The file is probed only when a current request exists,
                ' because MapPath needs one.
                If args.Name.Contains(k.CachedText358()) AndAlso args.Name.Contains(k.GetString501()) Then
                    Dim FullassemblyReportName As String = args.Name.Substring(0, args.Name.IndexOf(k.CachedText358())) & k.GetString502()
                    If Not HttpContext.Current Is Nothing Then
                        If Not HttpContext.Current.Request Is Nothing Then
                            Dim FullassemblyReportPath As String = HttpContext.Current.Request.MapPath(k.GetString503() & FullassemblyReportName)
                            If File.Exists(FullassemblyReportPath) Then
                                Return Assembly.LoadFrom(FullassemblyReportPath)
                            End If
                        End If

                    End If
                End If

            Catch ex As Exception

            End Try

        End If
        Return Nothing

    End Function
    ''' <summary>
    ''' Runs on every BeginRequest. A blocked address gets a 401 with a fixed body, and Response.End
    ''' stops any further processing of the request.
    ''' </summary>
    Private Sub Application_CheckIpLockout(sender As Object, e As EventArgs) Handles Me.BeginRequest
        If IPLockout.IsIPBlocked(HttpContext.Current.Request.UserHostAddress) Then
            Context.Response.Write(k.CachedText346())
            Context.Response.ContentType = k.CachedText121()
            Context.Response.StatusCode = 401
            Context.Response.Flush()
            Context.Response.[End]()
        End If
    End Sub
    <Obfuscation(Exclude:=True, StripAfterObfuscation:=True)>
    Public Function LGetValue(key As String, Optional confToken As ConfToken = Nothing) As Object
        Dim errorMessage As String = Nothing
        Return GetSharedCache(confToken).GetLicenseValue(key, errorMessage)
    End Function

    <Obfuscation(Exclude:=True, StripAfterObfuscation:=True)>
    Public Function GetSharedCache(Optional confToken As ConfToken = Nothing) As AppAccessors.LicenseManager
        Dim sharedCache As AppAccessors.LicenseManager
        SyncLock syncRoot
            sharedCache = CType(MyCache.GetItem(k.CachedText168()), AppAccessors.LicenseManager)

            If sharedCache Is Nothing Then
                If confToken Is Nothing Then
                    confToken = Web.GlobalVars.ConfToken
                End If

                sharedCache = New AppAccessors.LicenseManager(confToken)
                MyCache.AddItem(k.CachedText168(), sharedCache, 480)
            End If
        End SyncLock
        Return sharedCache
    End Function

End Class
