Imports System.Net
Imports Newtonsoft.Json.Linq

Namespace PowerBI.Services

    ''' <summary>What an embedding hands back: the report, its address and token, or why it failed.</summary>
    Public Class EmbedConfig
        Public Property Id As String
        Public Property EmbedUrl As String
        Public Property EmbedToken As String
        Public Property ErrorMessage As String
    End Class

    ''' <summary>
    ''' Embeds a report of a Power BI workspace collection: reads the report and asks an embed token for it from the
    ''' Power BI REST service at the setting PowerBIApiUrl, with the collection's access key (setting PowerBIAccessKey).
    ''' </summary>
    Public Class EmbedService

        Public Property EmbedConfig As New EmbedConfig()

        ''' <summary>
        ''' Fills data with EmbedUrl, AccessToken and Id of the report reportId of the workspace workspaceId in the
        ''' collection workspaceCollection; False with EmbedConfig.ErrorMessage when it can't.
        ''' </summary>
        Public Function EmbedReport(workspaceCollection As String, data As Collection, workspaceId As String, reportId As String) As Boolean
            Try
                Dim apiUrl As String = Setting("PowerBIApiUrl")
                Dim accessKey As String = Setting("PowerBIAccessKey")
                If String.IsNullOrWhiteSpace(apiUrl) OrElse String.IsNullOrWhiteSpace(accessKey) Then
                    EmbedConfig.ErrorMessage = "The settings PowerBIApiUrl and PowerBIAccessKey are required."
                    Return False
                End If
                If String.IsNullOrWhiteSpace(workspaceCollection) OrElse String.IsNullOrWhiteSpace(workspaceId) OrElse String.IsNullOrWhiteSpace(reportId) Then
                    EmbedConfig.ErrorMessage = "The workspace collection, the workspace and the report are required."
                    Return False
                End If
                Dim reportUrl As String = apiUrl.TrimEnd("/"c) & "/v1.0/collections/" & Uri.EscapeDataString(workspaceCollection) &
                                          "/workspaces/" & Uri.EscapeDataString(workspaceId) & "/reports/" & Uri.EscapeDataString(reportId)
                Dim report As JObject = Send(reportUrl, Nothing, accessKey)
                Dim token As JObject = Send(reportUrl & "/GenerateToken", "{""accessLevel"":""View""}", accessKey)
                EmbedConfig.Id = CStr(report("id"))
                EmbedConfig.EmbedUrl = CStr(report("embedUrl"))
                EmbedConfig.EmbedToken = CStr(token("token"))
                data.Add(EmbedConfig.EmbedUrl, "EmbedUrl")
                data.Add(EmbedConfig.EmbedToken, "AccessToken")
                data.Add(EmbedConfig.Id, "Id")
                Return True
            Catch ex As WebException
                EmbedConfig.ErrorMessage = ex.Message
                If ex.Response IsNot Nothing Then
                    Using reader As New IO.StreamReader(ex.Response.GetResponseStream())
                        EmbedConfig.ErrorMessage &= " " & reader.ReadToEnd()
                    End Using
                End If
                Return False
            End Try
        End Function

        ''' <summary>GETs url, or POSTs body as JSON when it is given, with the access key; the JSON answer.</summary>
        Private Shared Function Send(url As String, body As String, accessKey As String) As JObject
            Using client As New WebClient()
                client.Headers(HttpRequestHeader.Authorization) = "AppKey " & accessKey
                client.Encoding = Text.Encoding.UTF8
                If body Is Nothing Then Return JObject.Parse(client.DownloadString(url))
                client.Headers(HttpRequestHeader.ContentType) = "application/json"
                Return JObject.Parse(client.UploadString(url, body))
            End Using
        End Function

        Private Shared Function Setting(key As String) As String
            If Not Config.AppSettings.Contains(key) Then Return Nothing
            Return Config.AppSettings(key).Value
        End Function

    End Class

End Namespace
