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
    ''' Authentication is configured first so its middleware runs before the Web API and SignalR
    ''' registered below.
    ''' </summary>
    Public Sub Configuration(app As IAppBuilder)
        ' For more information on how to configure your application, visit http://go.microsoft.com/fwlink/?LinkID=316888
        Authentication.Identity.Startup.ConfigureAuth(app)
        ' Web API and CORS are registered only when this setting exists and its lower-cased
        ' value matches. A missing key leaves both off, while SignalR is still mapped.
        If (Config.AppSettings.Contains(Resources.StringTable.CachedText235()) AndAlso
            Config.AppSettings(Resources.StringTable.CachedText235()).Value.ToString.ToLower = Resources.StringTable.CachedText1()) Then
            Dim httpConfig = New HttpConfiguration()
            WebApiConfig.Register(httpConfig)
            ' CORS is added before Web API so the policy is applied, and preflight requests
            ' are answered, before requests reach the API.
            app.UseCors(CreateCorsOptions(Config.AppSettings(Resources.StringTable.CachedText232()).Value.ToString))
            app.UseWebApi(httpConfig)
        End If
        app.MapSignalR()
    End Sub

    ''' <summary>
    ''' Builds one policy at startup. The resolver returns that same object for every request,
    ''' so changes to the origin table or the setting take effect only after a restart.
    ''' </summary>
    Private Function CreateCorsOptions(AllowedDomain As String) As CorsOptions
        Dim PolicyObj As New CorsPolicy With {.AllowAnyMethod = True, .AllowAnyHeader = True}

        ' A Nothing setting, or one equal to this value, allows any origin without querying
        ' the database.
        If AllowedDomain IsNot Nothing AndAlso AllowedDomain <> Resources.StringTable.CachedText231() Then
            Dim dt As DataTable
            Dim db As New Data.DataManager(Resources.StringTable.CachedText23(), False, Nothing)
            dt = New DataTable
            db.ExecuteStoredResult(Resources.StringTable.GetString597(), New Utilities.General.BaseCollection, dt)
            If dt.Rows.Count > 0 Then
                Dim dv As New DataView(dt)
                dv.RowFilter = Resources.StringTable.GetString598()
                ' If any row matches the filter, all origins are allowed and the per-row
                ' origins are skipped.
                If dv.Count > 0 Then
                    PolicyObj.AllowAnyOrigin = True

                Else
                    For Each dr As DataRow In dt.Rows
                        PolicyObj.Origins.Add(dr(Resources.StringTable.GetString599()).ToString)
                    Next
                End If
            End If
            ' Origins from the setting are separated by ';' and are added on top of the
            ' database origins, so both sources apply together.
            If Not PolicyObj.AllowAnyOrigin Then
                For Each domain As String In AllowedDomain.Split(";"c)
                    PolicyObj.Origins.Add(domain)
                Next
            End If
        Else
            PolicyObj.AllowAnyOrigin = True
        End If

        Return New CorsOptions With {
         .PolicyProvider = New CorsPolicyProvider() With {
             .PolicyResolver = Function(owinRequest) Task.FromResult(PolicyObj)
         }
        }
    End Function

End Class
