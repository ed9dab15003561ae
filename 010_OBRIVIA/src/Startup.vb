' Builds the OWIN pipeline at startup. Authentication is configured first. When an app setting
' enables it, Web API is then registered behind a CORS layer whose allowed origins come from a
' stored procedure and a semicolon-separated setting. Each response body is then wrapped in
' SyncFlushStream before SignalR is mapped, so SignalR's asynchronous flushes become synchronous
' ones. The CORS policy is built once here and reused for every request.
Imports System.Web.Cors
Imports System.Web.Http
Imports OBRIVIA.Web.GlobalVars
Imports Microsoft.AspNet.SignalR
Imports Microsoft.Owin
Imports Microsoft.Owin.Cors
Imports Owin

<Assembly: OwinStartup(GetType(OBRIVIA.Startup))>

Public Class Startup
    ''' <summary>
    ''' OWIN calls this once, through the OwinStartup assembly attribute. Middleware runs in the
    ''' order it is added below.
    ''' </summary>
    Public Sub Configuration(app As IAppBuilder)
        ' For more information on how to configure your application, visit http://go.microsoft.com/fwlink/?LinkID=316888
        Authentication.Identity.Startup.ConfigureAuth(app)
        ' Web API and CORS are added only when the setting exists and its lowercased value equals
        ' CachedText1. Otherwise only authentication and SignalR are registered.
        If (Config.AppSettings.Contains(Resources.StringTable.CachedText235()) AndAlso
            Config.AppSettings(Resources.StringTable.CachedText235()).Value.ToString.ToLower = Resources.StringTable.CachedText1()) Then
            Dim httpConfig = New HttpConfiguration()
            WebApiConfig.Register(httpConfig)
            ' UseCors is added before UseWebApi so that it sees each request first, including
            ' preflight requests. A missing setting passes Nothing, which allows any origin.
            app.UseCors(CreateCorsOptions(If(Config.AppSettings.Contains(Resources.StringTable.CachedText232()), Config.AppSettings(Resources.StringTable.CachedText232()).Value.ToString, Nothing)))
            app.UseWebApi(httpConfig)
        End If
        ' Mono's System.Web has no asynchronous flush (HttpResponseBase.BeginFlush), which SignalR's FlushAsync calls.
        AppBuilderUseExtensions.Use(app, Function(context As IOwinContext, [next] As Func(Of Task))
                                                   ' Every later component, SignalR included, writes to
                                                   ' this wrapper instead of the host body.
                                                   context.Response.Body = New SyncFlushStream(context.Response.Body)
                                                   Return [next]()
                                               End Function)
        ' Mapped after the wrapper so that SignalR's responses go through SyncFlushStream.
        app.MapSignalR()
    End Sub

    ''' <summary>
    ''' Any origin is allowed when AllowedDomain is Nothing or equals CachedText231. Otherwise
    ''' origins come from the database rows, or any origin is allowed if a row matches the filter,
    ''' and then from the setting.
    ''' </summary>
    Private Function CreateCorsOptions(AllowedDomain As String) As CorsOptions
        Dim PolicyObj As New CorsPolicy With {.AllowAnyMethod = True, .AllowAnyHeader = True}

        If AllowedDomain IsNot Nothing AndAlso AllowedDomain <> Resources.StringTable.CachedText231() Then
            Dim dt As DataTable
            Dim db As New Data.DataManager(Resources.StringTable.CachedText23(), False, Nothing)
            dt = New DataTable
            db.ExecuteStoredResult(Resources.StringTable.GetString597(), New Utilities.General.BaseCollection, dt)
            If dt.Rows.Count > 0 Then
                Dim dv As New DataView(dt)
                ' If any row passes this filter, any origin is allowed and the per-row origins are
                ' skipped.
                dv.RowFilter = Resources.StringTable.GetString598()
                If dv.Count > 0 Then
                    PolicyObj.AllowAnyOrigin = True

                Else
                    For Each dr As DataRow In dt.Rows
                        PolicyObj.Origins.Add(dr(Resources.StringTable.GetString599()).ToString)
                    Next
                End If
            End If
            If Not PolicyObj.AllowAnyOrigin Then
                ' Splitting on semicolons means "a;b;" adds three origins, the last of them an
                ' empty string.
                For Each domain As String In AllowedDomain.Split(";"c)
                    PolicyObj.Origins.Add(domain)
                Next
            End If
        Else
            PolicyObj.AllowAnyOrigin = True
        End If

        ' The resolver returns the same PolicyObj for every request, so database changes take
        ' effect only after a restart.
        Return New CorsOptions With {
         .PolicyProvider = New CorsPolicyProvider() With {
             .PolicyResolver = Function(owinRequest) Task.FromResult(PolicyObj)
         }
        }
    End Function

End Class

''' <summary>The response body that SignalR writes to: the host's body, whose FlushAsync flushes at once.</summary>
Public Class SyncFlushStream
    Inherits IO.Stream

    ''' <summary>
    ''' The wrapped host stream; every member below delegates to it.
    ''' </summary>
    Private ReadOnly Body As IO.Stream
    Public Sub New(body As IO.Stream)
        Me.Body = body
    End Sub
    ''' <summary>
    ''' Ignores the cancellation token, flushes synchronously and returns an already completed task,
    ''' so callers awaiting it never yield.
    ''' </summary>
    Public Overrides Function FlushAsync(cancellationToken As Threading.CancellationToken) As Task
        Body.Flush()
        Return Task.FromResult(0)
    End Function
    Public Overrides Sub Flush()
        Body.Flush()
    End Sub
    ''' <summary>
    ''' Writes straight through with no buffering, so flush calls only pass on to the host stream.
    ''' </summary>
    Public Overrides Sub Write(buffer() As Byte, offset As Integer, count As Integer)
        Body.Write(buffer, offset, count)
    End Sub
    ''' <summary>
    ''' The remaining members pass straight to Body, so their behaviour and exceptions are those of
    ''' the host stream.
    ''' </summary>
    Public Overrides Function Read(buffer() As Byte, offset As Integer, count As Integer) As Integer
        Return Body.Read(buffer, offset, count)
    End Function
    Public Overrides Function Seek(offset As Long, origin As IO.SeekOrigin) As Long
        Return Body.Seek(offset, origin)
    End Function
    Public Overrides Sub SetLength(value As Long)
        Body.SetLength(value)
    End Sub
    Public Overrides ReadOnly Property CanRead As Boolean
        Get
            Return Body.CanRead
        End Get
    End Property
    Public Overrides ReadOnly Property CanSeek As Boolean
        Get
            Return Body.CanSeek
        End Get
    End Property
    Public Overrides ReadOnly Property CanWrite As Boolean
        Get
            Return Body.CanWrite
        End Get
    End Property
    Public Overrides ReadOnly Property Length As Long
        Get
            Return Body.Length
        End Get
    End Property
    Public Overrides Property Position As Long
        Get
            Return Body.Position
        End Get
        Set(value As Long)
            Body.Position = value
        End Set
    End Property

End Class
