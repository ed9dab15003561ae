Imports OBRIVIA.Security
Imports System.IO
Imports System.Web.UI
Imports Config
Imports CrystalDecisions.CrystalReports.Engine
Imports System.Web
Imports OBRIVIA.Objects.Settings
Imports OBRIVIA.Utilities.General
Imports OBRIVIA.Web
Imports System.Linq
Imports k = Resources.StringTable

''' <summary>
''' Builds a Crystal report for an entity and streams it in the export format chosen by the report
''' mode.
''' </summary>
Public Class Reports
    Inherits System.Web.UI.Page

    Private Sub Page_Init(sender As Object, e As EventArgs) Handles Me.Init
        ' Unless this setting is present and matches, anonymous users are sent to the login page.
        ' A return URL is added only when the request is not the application root itself.
        If Not Config.AppSettings.Contains(k.CachedText344()) OrElse Config.AppSettings(k.CachedText344()).Value.ToString().ToLower() <> k.CachedText1() Then
            If Utilities.General.Security.getIdentity(Context.User) Is Nothing Then
                Dim retPath As String = Nothing
                If Request.ApplicationPath <> Request.RawUrl Then
                    retPath = k.CachedText140() & HttpUtility.UrlEncode(Request.RawUrl)
                End If
                Response.Redirect(k.CachedText108() & retPath)
                Return
            End If
        End If
        ' When a named identity is present and the token query parameter is given, the user is
        ' also signed in with that access token.
        If (TypeOf (Context.User) Is System.Security.Claims.ClaimsPrincipal AndAlso (CType(Context.User, System.Security.Claims.ClaimsPrincipal).Identities.Count > 0 AndAlso CType(Context.User, System.Security.Claims.ClaimsPrincipal).Identities(0).Name <> k.CachedText56()) And Not Utilities.General.Util.IsBlank(Request.QueryString.Item(k.CachedText27()))) Then
            Dim errorMsg As String = Nothing
            Dim UserName As String = CType(Context.User, System.Security.Claims.ClaimsPrincipal).Identities(0).Name
            Dim loginService As New Authentication.LoginService()
            loginService.AccessTokenSignIn(UserName, Request.QueryString.Item(k.CachedText27()), True, False, errorMsg, False)
        End If
    End Sub
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim ParamsDefaults As List(Of Utilities.General.KeyValuePairs) = Nothing
        Dim ParamsDefaultsArray As Utilities.General.KeyValuePairs() = Nothing
        Dim CultureUI As String = k.CachedText56()
        Dim RestrictionEnabled As Boolean = False
        Dim RestrictionVisible As Boolean = False
        Dim ObjectName As String
        Dim ObjectIdentifier As String
        Dim ReportName As String
        Dim _reportMode As Reporting.eReportModes
        ' Parameters come either from one encoded query value, decoded into a NameValueCollection,
        ' or from plain query-string values.
        If Not Util.IsBlank(Request.QueryString.Item(k.CachedText258())) Then
            Try
                Dim nv As Specialized.NameValueCollection = Web.Utilities.GetEncodedQueryParams(Request.QueryString.Item(k.CachedText258()).ToString())
                Dim js As New System.Web.Script.Serialization.JavaScriptSerializer()
                ObjectName = nv(k.GetString467())
                ObjectIdentifier = nv(k.GetString468())
                ReportName = nv(k.GetString469())
                ' A blank mode falls back to the mode configured on the report's settings entity.
                _reportMode = IIf(Util.IsBlank(nv.Item(k.GetString470())), getReportMode(ReportName), CObj(nv.Item(k.GetString470())))
                CultureUI = nv(k.CachedText254())
                Dim obj As New Objects.EntityObject(k.GetString471(),
                                    String.Format(k.GetString472(), ReportName),
                                    GlobalVars.ConfToken)
                ' The restriction flags stay False unless the report settings define those
                ' properties.
                If obj.Configuration.Properties.Contains(k.GetString473()) Then RestrictionEnabled = CBool(obj(k.GetString473()))
                If obj.Configuration.Properties.Contains(k.GetString474()) Then RestrictionVisible = CBool(obj(k.GetString474()))
                ' A malformed defaults array is ignored and left as Nothing rather than failing
                ' the page.
                Try
                    If Not Util.IsBlank(nv.Item(k.GetString475())) Then
                        ParamsDefaultsArray = js.Deserialize(Of Utilities.General.KeyValuePairs())(nv(k.GetString475()))
                    End If
                Catch ex As Exception
                    ParamsDefaultsArray = Nothing
                End Try

                ' An explicit default list takes precedence. Otherwise defaults are rebuilt from
                ' the report's parameter settings, with the entity passed only for non-collection
                ' objects, and flattened to name/default pairs.
                If Not Util.IsBlank(nv.Item(k.GetString476())) Then
                    ParamsDefaults = js.Deserialize(Of List(Of Utilities.General.KeyValuePairs))(nv(k.GetString476()))
                ElseIf Not Util.IsBlank(nv.Item(k.GetString477())) Then
                    Dim paramsRebuilt As Objects.Settings.ObjectReportsParamCollection
                    If GlobalVars.ConfToken.ObjectsConfiguration.AllObjects()(ObjectName).IsCollection Then
                        paramsRebuilt = UI.Edit.ReportParamsDefaults(New Objects.Settings.ReportSettings(ReportName).Params, Nothing, ParamsDefaultsArray)
                    Else
                        paramsRebuilt = UI.Edit.ReportParamsDefaults(New Objects.Settings.ReportSettings(ReportName).Params, New Objects.EntityObject(ObjectName, ObjectIdentifier, GlobalVars.ConfToken), ParamsDefaultsArray)
                    End If
                    ParamsDefaults = New List(Of Utilities.General.KeyValuePairs)
                    For Each param As ObjectProperty In paramsRebuilt.Values
                        Dim keyValuePair As New Utilities.General.KeyValuePairs
                        keyValuePair.Key = param.Name
                        keyValuePair.Value = param.DefaultValue
                        ParamsDefaults.Add(keyValuePair)
                    Next

                End If
            Catch ex As Exception
                ' Any decoding failure is wrapped with the raw encoded parameter, so the message
                ' shows what was received.
                Throw New Exceptions.LocalizedException(ex, k.GetString478(), {Request.QueryString.Item(k.CachedText258())})
            End Try
        Else
            ObjectName = Request.QueryString.Item(k.GetString467())
            ObjectIdentifier = Request.QueryString.Item(k.GetString468())
            ReportName = Request.QueryString.Item(k.GetString469())
            _reportMode = IIf(Util.IsBlank(Request.QueryString.Item(k.GetString470())), getReportMode(ReportName), CObj(Request.QueryString.Item(k.GetString470())))
            CultureUI = Request.QueryString.Item(k.CachedText254())
        End If

        ' Both the report name and the object name are required; a missing one raises a
        ' warning-level exception.
        If Util.IsBlank(ReportName) Then
            Throw New Exceptions.LocalizedException(k.GetString479(), Exceptions.LocalizedException.SeverityTypes.Warning, Nothing)
        End If
        If Util.IsBlank(ObjectName) Then
            Throw New Exceptions.LocalizedException(k.GetString480(), Exceptions.LocalizedException.SeverityTypes.Warning, Nothing)
        End If
        Dim entity As Objects.IEntity = Nothing
        ' The object configuration decides whether the identifier loads a collection or a single
        ' entity.
        If GlobalVars.ConfToken.ObjectsConfiguration.AllObjects()(ObjectName).IsCollection Then
            entity = New Objects.EntityCollection(ObjectName, ObjectIdentifier, GlobalVars.ConfToken)
        Else
            entity = New Objects.EntityObject(ObjectName, ObjectIdentifier, GlobalVars.ConfToken)
        End If
        Dim impersonate As New Impersonate
        ' Impersonation starts only when the setting is enabled. If building the document fails,
        ' it is undone before the exception is rethrown.
        If Config.AppSettings.Contains(k.GetString481()) AndAlso String.Equals(Config.AppSettings(k.GetString481()).Value.ToLower, k.CachedText1()) Then
            impersonate.startImpersonation()
        End If


        Dim crReportDoc As Reporting.CrystalReportDocument
        Try
            crReportDoc = entity.GetCrystalReportDocument(ReportName, CultureUI, _reportMode, ParamsDefaults)
        Catch
            impersonate.undoImpersonation()
            Throw
        End Try

        Dim reportDoc = crReportDoc.ReportDoc
        Dim reportDescription = crReportDoc.ReportDescrip
        Try
            Dim mobile As Boolean = isMobile()
            ' Each mode maps to a Crystal export format; a mode not listed here writes nothing.
            Select Case _reportMode
                Case Reporting.eReportModes.CRYSTAL
                    reportDoc.ExportToHttpResponse(CrystalDecisions.[Shared].ExportFormatType.CrystalReport, Response, mobile, reportDescription)

                Case Reporting.eReportModes.excel
                    ' With a restriction flag set, the Excel file is exported to disk and
                    ' post-processed by Excel.ClearEmptyColumnsRows. It is sent only if that call
                    ' returns True. The file name joins the description and a timestamp.
                    If RestrictionVisible = True Or RestrictionEnabled = True Then
                        Dim tempFilePath As String = reportDescription & k.GetString482() & DateTime.Now().ToString(k.GetString483()) & k.GetString484()
                        Dim path As String = GlobalVars.ConfToken.MapPath(k.GetString485() & tempFilePath)
                        reportDoc.ExportToDisk(CrystalDecisions.[Shared].ExportFormatType.Excel, path)
                        Try
                            Try
                                If Excel.ClearEmptyColumnsRows(path, RestrictionVisible, RestrictionEnabled) Then
                                    ' The download name is the temp file name with one
                                    ' string-table substring replaced by another.
                                    Context.Response.AddHeader(k.CachedText356(), k.CachedText357() & tempFilePath.Replace(k.CachedText358(), k.CachedText56()))
                                    Context.Response.ContentType = MimeMapping.GetMimeMapping(tempFilePath)
                                    Context.Response.TransmitFile(path)
                                    Context.Response.Flush()
                                    ' Flush has already sent the file; suppressing content stops
                                    ' page output from being added after it.
                                    Context.Response.SuppressContent = True
                                End If
                            Catch ex As Exception
                                Throw New Exceptions.LocalizedException(ex, Exceptions.LocalizedException.SeverityTypes.Warning, Nothing)
                            End Try
                        Finally
                            ' The temp file is removed whether or not it was sent; the Flush above
                            ' has already pushed it to the client.
                            File.Delete(path)
                        End Try
                    Else
                        reportDoc.ExportToHttpResponse(CrystalDecisions.[Shared].ExportFormatType.Excel, Response, mobile, reportDescription)
                    End If
                Case Reporting.eReportModes.EXCELR
                    reportDoc.ExportToHttpResponse(CrystalDecisions.[Shared].ExportFormatType.ExcelRecord, Response, mobile, reportDescription)
                Case Reporting.eReportModes.EXCELW
                    reportDoc.ExportToHttpResponse(CrystalDecisions.[Shared].ExportFormatType.ExcelWorkbook, Response, mobile, reportDescription)
                Case Reporting.eReportModes.word
                    reportDoc.ExportToHttpResponse(CrystalDecisions.[Shared].ExportFormatType.WordForWindows, Response, mobile, reportDescription)
                Case Reporting.eReportModes.pdf
                    reportDoc.ExportToHttpResponse(CrystalDecisions.[Shared].ExportFormatType.PortableDocFormat, Response, mobile, reportDescription)
            End Select
        Catch ex As Exception
            ' Setting reportDoc to Nothing after disposing stops the Finally block from disposing
            ' it again. Exceptions with this HResult are swallowed; all others are wrapped
            ' together with the culture.
            reportDoc.Dispose()
            reportDoc = Nothing
            If ex.HResult <> -2146233040 Then
                Throw New Exceptions.LocalizedException(ex, k.GetString486(), {CultureUI})
            End If
        Finally
            ' On success, the document is disposed here, and impersonation is undone under the
            ' same setting check used to start it.
            If Not reportDoc Is Nothing Then
                reportDoc.Dispose()
                reportDoc = Nothing
            End If
            If Not impersonate Is Nothing AndAlso Config.AppSettings.Contains(k.GetString481()) AndAlso String.Equals(Config.AppSettings(k.GetString481()).Value.ToLower, k.CachedText1()) Then
                impersonate.undoImpersonation()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Its result is passed to every export call.
    ''' </summary>
    Public Shared Function isMobile() As Boolean
        'Mètode públic per averiguar si el request és mòbil, per a poder-se aprofitar des de les pàgines aspx
        Return System.Web.HttpContext.Current.Request.Browser.IsMobileDevice
    End Function
    ''' <summary>
    ''' Reads the mode property of the report's settings entity. Any failure, whether a missing
    ''' entity, a missing property or an unknown value, falls back to pdf.
    ''' </summary>
    Protected Function getReportMode(ByVal ReportName As String) As Reporting.eReportModes
        'Mètode intern per a obtenir el modo de consulta a partir d'una descripció de modo dins l'objecte de report
        Try
            Return Reporting.CrystalReportModes.getReportMode((New Objects.EntityObject(k.GetString471(), String.Format(k.GetString472(), ReportName), GlobalVars.ConfToken))(k.GetString470()).ToString)
        Catch ex As Exception
            Return (Reporting.eReportModes.pdf)
        End Try
    End Function

End Class
