' Sends documents to the Azure Form Recognizer REST service by way of Azure Blob Storage, and
' manages the blobs and custom models involved. The main path is HelpDemo, then
' CreateAndReadDocument (which reads the settings), then GetJsonDocument. GetJsonDocument uploads
' the first file of a JSON list as a blob with a Shared Key signed PUT, builds a read-only SAS URL
' for it, starts layout or custom-model analysis, polls the returned operation URL and deletes the
' blob. Every HTTP call goes through APIActions, and every storage request is signed through
' GetSharedKey and GetSignFormat, so the headers sent and the headers signed must agree. Results
' travel back through the ByRef Response and the ProcessHelper handed down the chain.
Imports OBRIVIA.Processing
Imports OBRIVIA.Objects.LookUp
Imports OBRIVIA.Objects
Imports OBRIVIA.Exceptions
Imports OBRIVIA.Data
Imports OBRIVIA.Utilities.General
Imports Newtonsoft.Json
Imports RestSharp
Imports System.IO
Imports System.Net
Imports System.Security.Cryptography
Imports System.Text
Imports System.Text.RegularExpressions
Imports ObriVia.Signalr

''' <summary>
''' Holds only Shared members and two plain data classes, so there is no instance state; each call
''' builds its own headers, parameters and RestClient.
''' </summary>
Public Class FormRecognizer

    ''' <summary>
    ''' A name/value pair that APIActions copies onto the request as given; callers pass the
    ''' Authorization and x-ms-* headers this way, with exactly the values they signed.
    ''' </summary>
    Public Class HeaderApi
        Public Property Name As String
        Public Property Value As String
    End Class

    ''' <summary>
    ''' Name decides how APIActions sends the parameter: "application/json" sends Value as the raw
    ''' body, "application/octet-stream" sends ValueBytes as the raw body, and any other name
    ''' becomes an ordinary RestSharp parameter carrying Value.
    ''' </summary>
    Public Class ParamApi
        Public Property Name As String
        Public Property Value As String
        Public Property ValueBytes As Byte()
    End Class

    ''' <summary>
    ''' Builds one RestSharp request, executes it synchronously and returns the response unchecked,
    ''' so each caller inspects StatusCode or headers itself. MethodType is compared
    ''' case-sensitively, so "post" or any unknown value is sent as GET.
    ''' </summary>
    Shared Function APIActions(API_URL As String, Headers As List(Of HeaderApi), Params As List(Of ParamApi), Optional MethodType As String = "GET") As IRestResponse

        Dim Client As New RestClient(API_URL)
        Dim Request As New RestRequest

        If MethodType = "POST" Then
            Request.Method = Method.POST
            Request.AddHeader("Accept", "application/json")
        ElseIf MethodType = "PUT" Then
            Request.Method = Method.PUT
            ' The PUT branch asks for octet-stream, matching the blob upload, which is the only
            ' PUT made in this class.
            Request.AddHeader("Accept", "application/octet-stream")
        ElseIf MethodType = "HEAD" Then
            Request.Method = Method.HEAD
            Request.AddHeader("Accept", "application/json")
        ElseIf MethodType = "DELETE" Then
            Request.Method = Method.DELETE
            Request.AddHeader("Accept", "application/json")
        Else
            Request.Method = Method.GET
            Request.AddHeader("Accept", "application/json")
        End If

        ' Caller headers are added after Accept in list order, which is the order the storage
        ' methods built them in.
        For Each item In Headers
            Request.AddHeader(item.Name, item.Value)
        Next

        If Not Params.ToString = "" Then
            For Each item In Params
                ' Only these two exact names become a request body; RestSharp uses the name as the
                ' body's content type, so a JSON ParamApi is posted as application/json.
                If item.Name = "application/json" Then
                    Request.AddParameter(item.Name, item.Value, ParameterType.RequestBody)
                ElseIf item.Name = "application/octet-stream" Then
                    Request.AddParameter(item.Name, item.ValueBytes, ParameterType.RequestBody)
                Else
                    Request.AddParameter(item.Name, item.Value)
                End If
            Next
        End If

        Return Client.Execute(Request)

    End Function

    Public Shared Function CreateAndReadDocument(Entity As OBRIVIA.Objects.EntityObject, ByRef Ret As OBRIVIA.Processing.ProcessManager.ProcessHelper, Files As String, ModelId As String, ByRef Response As IRestResponse) As Boolean

        ' The five settings are read here without a presence check; GetJsonDocument then rejects
        ' any of them that is blank.
        Dim Endpoint As String = Config.AppSettings("AzureCOGEndpoint").Value
        Dim SubscriptionKey As String = Config.AppSettings("AzureCOGSubscriptionKey").Value
        Dim StorageName As String = Config.AppSettings("AzureCOGStorageName").Value
        Dim StorageKey As String = Config.AppSettings("AzureCOGStorageKey").Value
        Dim ContainerName As String = Config.AppSettings("AzureCOGContainerName").Value

        Dim apiVersion As String
        ' A missing AzureCOGApiVersion falls back to "v2.0"; any value other than blank or "v2.0"
        ' selects the v2.1-preview.2 routes in the read and train methods.
        If Not Config.AppSettings.Contains("AzureCOGApiVersion") Then
            apiVersion = "v2.0"
        Else
            apiVersion = Config.AppSettings("AzureCOGApiVersion").Value
        End If

        Try
            ' Exceptions that escape GetJsonDocument are recorded in Ret.LastException; the ones
            ' GetJsonDocument catches itself show up here only as False.
            Ret.Success = GetJsonDocument(Files, ModelId, Response, Endpoint, SubscriptionKey, StorageName, StorageKey, ContainerName, apiVersion, Ret)
        Catch ex As Exception
            Ret.Success = False
            Ret.LastException = ex
        End Try

        Return Ret.Success

    End Function

    Public Shared Function GetJsonDocument(Files As String, ModelId As String, ByRef Response As IRestResponse, Endpoint As String, SubscriptionKey As String, storageName As String, storageKey As String, containerName As String, apiVersion As String, ByRef Ret As OBRIVIA.Processing.ProcessManager.ProcessHelper) As Boolean

        Dim SasUrl As String = String.Empty

        Try

            ' All five settings must be non-blank; otherwise the LocalizedException thrown below
            ' is caught by the Catch at the end and becomes a False result.
            If Not Util.IsBlank(Endpoint) AndAlso Not Util.IsBlank(SubscriptionKey) AndAlso
                Not Util.IsBlank(storageName) AndAlso Not Util.IsBlank(storageKey) AndAlso
                Not Util.IsBlank(containerName) Then

                If Not Util.IsBlank(Files) Then

                    Dim serializer As New JsonSerializerSettings

                    ' Files is a JSON array of objects, read late-bound below through their Name,
                    ' Extension and Content keys.
                    Dim FilesDeserialized = JsonConvert.DeserializeObject(Files, serializer)

                    Dim BlobName As String = String.Empty

                    Dim FileContentsLength As String

                    ' cnt lets only the first non-blank entry be uploaded and analyzed, and later
                    ' entries are skipped, so one call handles one document.
                    Dim cnt = 0

                    For Each File As Object In FilesDeserialized

                        If Not Util.IsBlank(File) AndAlso cnt = 0 Then

                            cnt += 1

                            ' The blob name is Name followed by Extension, e.g. "invoice" and
                            ' ".pdf" give "invoice.pdf"; the same name is used in the blob URL,
                            ' the signed resource and the SAS token.
                            BlobName = File("Name") + File("Extension")

                            Dim blobNameBytes As Byte()

                            ' Encoding to UTF-8 and decoding back returns the same text for any
                            ' well-formed string; an unpaired surrogate comes back as U+FFFD.
                            blobNameBytes = System.Text.Encoding.GetEncoding("UTF-8").GetBytes(BlobName)

                            BlobName = System.Text.Encoding.UTF8.GetString(blobNameBytes)

                            ' Only a data-URL prefix for an image type is stripped, e.g.
                            ' "data:image/png;base64,iVBOR..." becomes "iVBOR..."; any other
                            ' prefix stays in place, and Convert.FromBase64String then throws a
                            ' FormatException.
                            Dim FileContents() As Byte = Convert.FromBase64String(Regex.Replace(File("Content"), "^data:image/[a-zA-Z]+;base64,", String.Empty))

                            ' The byte count is turned into text, e.g. 48213 bytes gives "48213",
                            ' because GetSharedKey signs the length as a string.
                            FileContentsLength = FileContents.Length

                            ' Before the upload starts, a push notification carrying the blob name
                            ' is sent to the current user.
                            Dim SignalREvent As New SignalR.Events.EventHelper(ObriVia.Signalr.Events.EventHelper.eEventClass.Push, ObriVia.Signalr.Events.EventHelper.eEventType.Notify)
                            SignalREvent.sender = New Dictionary(Of String, Object) From {{"Message", BlobName}, {"Title", "Upload Azure Storage"}}
                            SignalREvent.masterIdentity = General.SignalrGlobals.LocalMessage
                            SignalR.Events.FireGenericUserEvent(SignalREvent, Ret.ConfToken.UserSecurity.UserName)

                            ' CreateFileInAzureStorage throws on any status other than 201, and
                            ' that exception ends in the Catch below as False; nothing after this
                            ' line runs unless the blob has been stored.
                            If Not CreateFileInAzureStorage(FileContents, FileContentsLength, BlobName, storageName, storageKey,
                                                     containerName, Response) Then
                                Return False
                            End If

                            ' BlobHost supplies the scheme and host, with {0} standing for the
                            ' account. Account "acct", container "docs" and blob "a.pdf" give that
                            ' account's blob host followed by "/docs/a.pdf?" and a one-day
                            ' read-only SAS token, which lets the analysis service fetch the blob
                            ' without the storage key.
                            SasUrl = String.Format(
                                BlobHost & "/{1}/{2}?{3}", storageName,
                                containerName, BlobName, GetSASToken(storageKey, storageName, containerName, BlobName))

                            Dim DeleteResponse As IRestResponse = Nothing

                            ' A non-blank ModelId sends the blob to that custom model; a blank one
                            ' runs layout analysis through ReadDocument.
                            If Not Util.IsBlank(ModelId) Then

                                Dim ModelSignalREvent As New SignalR.Events.EventHelper(ObriVia.Signalr.Events.EventHelper.eEventClass.Push, ObriVia.Signalr.Events.EventHelper.eEventType.Notify)
                                ModelSignalREvent.sender = New Dictionary(Of String, Object) From {{"Message", BlobName}, {"Title", "Read Document Model Id"}}
                                ModelSignalREvent.masterIdentity = General.SignalrGlobals.LocalMessage
                                SignalR.Events.FireGenericUserEvent(ModelSignalREvent, Ret.ConfToken.UserSecurity.UserName)

                                ' The blob is deleted only after the read succeeds; on failure the
                                ' method returns first. A delete that does not get 202 throws, and
                                ' the Catch turns that into False even though Response already
                                ' holds the analysis result.
                                If ReadDocumentWithModelId(Endpoint, SubscriptionKey, SasUrl, ModelId, Response, apiVersion) Then

                                    DeleteFileInAzureStorage(storageName, storageKey, containerName, BlobName, DeleteResponse)

                                Else

                                    Return False

                                End If

                            Else

                                If ReadDocument(Endpoint, SubscriptionKey, SasUrl, Response, apiVersion) Then

                                    DeleteFileInAzureStorage(storageName, storageKey, containerName, BlobName, DeleteResponse)

                                Else

                                    Return False

                                End If
                            End If

                        End If

                    Next

                    ' True is also returned when the array is empty or every entry is blank;
                    ' nothing is uploaded then and Response is left unchanged.
                    Return True

                Else

                    Throw New LocalizedException(SR.CannotAnalyzeEmptyFile, LocalizedException.SeverityTypes.Error, Nothing)

                End If

            Else

                Throw New LocalizedException(SR.AzureCOGError, LocalizedException.SeverityTypes.Error, Nothing)

            End If

        Catch ex As Exception
            ' Every exception ends here as False, including the LocalizedExceptions thrown above
            ' and those from the read and storage calls; Ret is not updated here.
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Runs the whole upload-and-analyze path and, on success, puts into Ret.JSCode a script that
    ''' raises FormRecognizerAnalysisCompleted on the page, carrying the last analysis response.
    ''' </summary>
    Public Shared Function HelpDemo(Entity As OBRIVIA.Objects.EntityObject, ByRef Ret As OBRIVIA.Processing.ProcessManager.ProcessHelper, Files As String, Optional ModelId As String = Nothing) As Boolean

        Dim RestResponse As IRestResponse = Nothing

        Try

            If CreateAndReadDocument(Entity, Ret, Files, ModelId, RestResponse) Then

                If Not Util.IsBlank(RestResponse) Then

                    ' Serializing the Content string yields a JSON string literal, so Data reaches
                    ' the page as text: content {"status":"succeeded"} is written as
                    ' "{\"status\":\"succeeded\"}", and the handler must parse it.
                    Ret.JSCode = "$(document).trigger( ""FormRecognizerAnalysisCompleted"", { Data: " & JsonConvert.SerializeObject(RestResponse.Content) & " } );"

                End If

            Else
                ' Ret.LastException keeps whatever CreateAndReadDocument stored; it stays as it
                ' was when GetJsonDocument caught the error itself.
                Ret.Success = False
                Ret.LastException = Ret.LastException
                Return False
            End If

            ' Success is reported even when RestResponse is blank and no script was produced.
            Ret.Success = True

            Return True

        Catch ex As Exception
            Ret.LastException = ex
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Starts layout analysis of the document at SasUrl, then polls its operation URL; Response
    ''' ends as the last poll, which carries the analysis JSON once the status is succeeded. Throws,
    ''' with the service's reply in the message, when no Operation-Location header comes back.
    ''' </summary>
    Public Shared Function ReadDocument(EndPoint As String, SubscriptionKey As String, SasUrl As String, ByRef Response As IRestResponse, apiVersion As String) As Boolean

        Dim OperationUrl As String = ""

        Dim Headers As New List(Of HeaderApi)
        Dim Header As HeaderApi
        Dim BodyParams As New List(Of ParamApi)
        Dim BodyParam As ParamApi
        Dim PollParams As New List(Of ParamApi)

        Dim OperationResult As Object

        Dim cnt As Integer = 0

        ' Headers is reused for the POST and for every poll, so this one key header authenticates
        ' all of them.
        Header = New HeaderApi With {.Name = "Ocp-Apim-Subscription-Key", .Value = SubscriptionKey}

        Headers.Add(Header)

        ' Blank or "v2.0" selects the v2.0 asyncBatchAnalyze route; any other value, e.g. "v2.1",
        ' selects the v2.1-preview.2 analyze route. Both branches send the same body.
        If Util.IsBlank(apiVersion) OrElse apiVersion = "v2.0" Then

            ' The SAS URL is placed into hand-built JSON, with each "+" replaced by "%20" first.
            BodyParam = New ParamApi With {.Name = "application/json", .Value =
            "{ ""source"": """ & Replace(SasUrl, "+", "%20") & """ }"}

            BodyParams.Add(BodyParam)

            Response = APIActions(EndPoint & "/formrecognizer/v2.0/layout/asyncBatchAnalyze", Headers, BodyParams, "POST")

        Else

            BodyParam = New ParamApi With {.Name = "application/json", .Value =
            "{ ""source"": """ & Replace(SasUrl, "+", "%20") & """ }"}

            BodyParams.Add(BodyParam)

            Response = APIActions(EndPoint & "/formrecognizer/v2.1-preview.2/layout/analyze", Headers, BodyParams, "POST")

        End If

        ' The header name is matched exactly and case-sensitively; if several headers match, the
        ' last one wins.
        For i = 0 To Response.Headers.Count - 1

            If Response.Headers(i).Name = "Operation-Location" Then
                OperationUrl = Response.Headers(i).Value
            End If

        Next

        If Not Util.IsBlank(OperationUrl) Then

            Dim serializer As New JsonSerializerSettings

            ' PollParams stays empty, so each poll is a plain GET with only the Accept and key
            ' headers.
            Response =
            APIActions(OperationUrl, Headers, PollParams)

            OperationResult = JsonConvert.DeserializeObject(Response.Content, serializer)

            ' One poll runs at once, then at most 10 more, 3 seconds apart, so the wait stays near
            ' 30 seconds plus request time. True is returned after the loop whatever status the
            ' last poll showed, so a caller reads Response to learn whether analysis finished.
            ' Content that is not JSON makes DeserializeObject throw.
            Do While OperationResult("status") <> "succeeded" AndAlso cnt < 10

                cnt += 1

                System.Threading.Thread.Sleep(3000)

                Response =
                 APIActions(OperationUrl, Headers, PollParams)

                OperationResult = JsonConvert.DeserializeObject(Response.Content, serializer)

            Loop

            Return True

        Else

            Throw New LocalizedException("Error: " & Response.Content, LocalizedException.SeverityTypes.Error, Nothing)

        End If

    End Function

    ''' <summary>
    ''' Follows ReadDocument's submit-and-poll steps against the prebuilt invoice route, but reports
    ''' through Ret instead of throwing. A missing Operation-Location sets Ret.LastException and
    ''' returns False, and any exception is stored in Ret.LastException.
    ''' </summary>
    Public Shared Function ReadDocumentTypeInvoice(Entity As OBRIVIA.Objects.EntityObject,
                                                   ByRef Ret As OBRIVIA.Processing.ProcessManager.ProcessHelper,
                                                   EndPoint As String, SubscriptionKey As String, SasUrl As String,
                                                   ByRef Response As IRestResponse, apiVersion As String) As Boolean

        Dim OperationUrl As String = ""

        Dim Headers As New List(Of HeaderApi)
        Dim Header As HeaderApi
        Dim BodyParams As New List(Of ParamApi)
        Dim BodyParam As ParamApi
        Dim PollParams As New List(Of ParamApi)

        Dim OperationResult As Object

        Dim cnt As Integer = 0

        Try

            Header = New HeaderApi With {.Name = "Ocp-Apim-Subscription-Key", .Value = SubscriptionKey}

            Headers.Add(Header)

            If Util.IsBlank(apiVersion) OrElse apiVersion = "v2.0" Then

                BodyParam = New ParamApi With {.Name = "application/json", .Value =
                "{ ""source"": """ & Replace(SasUrl, "+", "%20") & """ }"}

                BodyParams.Add(BodyParam)

                ' v2.0 uses prebuilt/invoice/asyncBatchAnalyze; every other version uses the
                ' v2.1-preview.2 prebuilt/invoice/analyze route.
                Response = APIActions(EndPoint & "/formrecognizer/v2.0/prebuilt/invoice/asyncBatchAnalyze", Headers, BodyParams, "POST")

            Else

                BodyParam = New ParamApi With {.Name = "application/json", .Value =
                "{ ""source"": """ & Replace(SasUrl, "+", "%20") & """ }"}

                BodyParams.Add(BodyParam)

                Response = APIActions(EndPoint & "/formrecognizer/v2.1-preview.2/prebuilt/invoice/analyze", Headers, BodyParams, "POST")

            End If

            For i = 0 To Response.Headers.Count - 1

                If Response.Headers(i).Name = "Operation-Location" Then
                    OperationUrl = Response.Headers(i).Value
                End If

            Next

            If Not Util.IsBlank(OperationUrl) Then

                Dim serializer As New JsonSerializerSettings

                Response =
                APIActions(OperationUrl, Headers, PollParams)

                OperationResult = JsonConvert.DeserializeObject(Response.Content, serializer)

                ' This is the same bounded poll of at most 10 retries 3 seconds apart, and
                ' Ret.Success is set to True after it whatever the last status was.
                Do While OperationResult("status") <> "succeeded" AndAlso cnt < 10

                    cnt += 1

                    System.Threading.Thread.Sleep(3000)

                    Response =
                     APIActions(OperationUrl, Headers, PollParams)

                    OperationResult = JsonConvert.DeserializeObject(Response.Content, serializer)

                Loop

                Ret.Success = True

                Return True

            Else

                Ret.LastException = New LocalizedException("Error: " & Response.Content, LocalizedException.SeverityTypes.Error, Nothing)
                Ret.Success = False

                Return False

            End If

        Catch ex As Exception
            Ret.LastException = ex
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Analyzes the document at SasUrl with the custom model ModelId, using the same
    ''' submit-and-poll steps as ReadDocument and the same throw when Operation-Location is missing.
    ''' </summary>
    Public Shared Function ReadDocumentWithModelId(EndPoint As String, SubscriptionKey As String, SasUrl As String, ModelId As String, ByRef Response As IRestResponse, apiVersion As String) As Boolean

        Dim OperationUrl As String = ""

        Dim Headers As New List(Of HeaderApi)
        Dim Header As HeaderApi
        Dim BodyParams As New List(Of ParamApi)
        Dim BodyParam As ParamApi
        Dim PollParams As New List(Of ParamApi)

        Dim OperationResult As Object

        Dim cnt As Integer = 0

        Header = New HeaderApi With {.Name = "Ocp-Apim-Subscription-Key", .Value = SubscriptionKey}

        Headers.Add(Header)

        If Util.IsBlank(apiVersion) OrElse apiVersion = "v2.0" Then

            BodyParam = New ParamApi With {.Name = "application/json", .Value =
            "{ ""source"": """ & Replace(SasUrl, "+", "%20") & """ }"}

            BodyParams.Add(BodyParam)

            ' ModelId goes into the path as given, e.g. "abc" gives
            ' "/formrecognizer/v2.0/custom/models/abc/analyze".
            Response = APIActions(EndPoint + String.Format("/formrecognizer/v2.0/custom/models/{0}/analyze", ModelId), Headers, BodyParams, "POST")

        Else

            BodyParam = New ParamApi With {.Name = "application/json", .Value =
            "{ ""source"": """ & Replace(SasUrl, "+", "%20") & """ }"}

            BodyParams.Add(BodyParam)

            Response = APIActions(EndPoint + String.Format("/formrecognizer/v2.1-preview.2/custom/models/{0}/analyze", ModelId), Headers, BodyParams, "POST")

        End If

        For i = 0 To Response.Headers.Count - 1

            If Response.Headers(i).Name = "Operation-Location" Then
                OperationUrl = Response.Headers(i).Value
            End If

        Next

        If Not Util.IsBlank(OperationUrl) Then

            Dim serializer As New JsonSerializerSettings

            Response =
            APIActions(OperationUrl, Headers, PollParams)

            OperationResult = JsonConvert.DeserializeObject(Response.Content, serializer)

            ' The poll is bounded as in ReadDocument, and True is returned after the loop whatever
            ' the final status.
            Do While OperationResult("status") <> "succeeded" AndAlso cnt < 10

                cnt += 1

                System.Threading.Thread.Sleep(3000)

                Response =
                 APIActions(OperationUrl, Headers, PollParams)

                OperationResult = JsonConvert.DeserializeObject(Response.Content, serializer)

            Loop

            Return True

        Else

            Throw New LocalizedException("Error: " & Response.Content, LocalizedException.SeverityTypes.Error, Nothing)

        End If

    End Function

    ''' <summary>
    ''' Starts training a custom model from the training data at SasUrl, then polls the model URL
    ''' taken from the Location header; Response ends as the last model GET.
    ''' </summary>
    Public Shared Function TrainModel(Entity As OBRIVIA.Objects.EntityObject, ByRef Ret As OBRIVIA.Processing.ProcessManager.ProcessHelper, EndPoint As String, SubscriptionKey As String, SasUrl As String, ByRef Response As IRestResponse, apiVersion As String, Optional UseLabelFile As Boolean = False) As Boolean

        Dim ModelUrl = ""

        Dim Headers As New List(Of HeaderApi)
        Dim Header As HeaderApi
        Dim BodyParams As New List(Of ParamApi)
        Dim BodyParam As ParamApi
        Dim PollParams As New List(Of ParamApi)

        Dim cnt As Integer = 0

        Try

            Header = New HeaderApi With {.Name = "Ocp-Apim-Subscription-Key", .Value = SubscriptionKey}

            Headers.Add(Header)

            If Util.IsBlank(apiVersion) OrElse apiVersion = "v2.0" Then

                ' UseLabelFile matters only for v2.0; it is sent as the string "true", and when it
                ' is False the key is left out.
                If UseLabelFile = True Then

                    BodyParam = New ParamApi With {.Name = "application/json", .Value =
                    "{ ""source"": """ & Replace(SasUrl, "+", "%20") & """, ""useLabelFile"": ""true""}"}

                Else

                    BodyParam = New ParamApi With {.Name = "application/json", .Value =
                       "{ ""source"": """ & Replace(SasUrl, "+", "%20") & """ }"}

                End If

                BodyParams.Add(BodyParam)

                Response = APIActions(EndPoint & "/formrecognizer/v2.0/custom/models", Headers, BodyParams, "POST")

            Else

                ' The v2.1-preview.2 body nests the URL under source.urlSource and sends no
                ' label-file flag.
                BodyParam = New ParamApi With {.Name = "application/json", .Value =
                "{ ""source"":  { ""urlSource"": """ & Replace(SasUrl, "+", "%20") & """ } }"}

                BodyParams.Add(BodyParam)

                Response = APIActions(EndPoint & "/formrecognizer/v2.1-preview.2/custom/models", Headers, BodyParams, "POST")

            End If

            For i = 0 To Response.Headers.Count - 1

                ' Training returns the model URL in Location, not in Operation-Location as
                ' analysis does.
                If Response.Headers(i).Name = "Location" Then
                    ModelUrl = Response.Headers(i).Value
                End If

            Next

            If Not Util.IsBlank(ModelUrl) Then

                Dim serializer As New JsonSerializerSettings

                Response =
                APIActions(ModelUrl, Headers, PollParams)

                Dim ModelResult = JsonConvert.DeserializeObject(Response.Content, serializer)

                ' This loop watches the HTTP status rather than a status field: it stops on the
                ' first 200 from the model URL or after 10 retries 3 seconds apart, and
                ' Ret.Success becomes True either way.
                Do While Not Convert.ToInt32(Response.StatusCode) = 200 AndAlso cnt < 10

                    cnt += 1

                    System.Threading.Thread.Sleep(3000)

                    Response =
                     APIActions(ModelUrl, Headers, PollParams)

                    ModelResult = JsonConvert.DeserializeObject(Response.Content, serializer)

                Loop

                Ret.Success = True

                Return True

            Else

                Ret.LastException = New LocalizedException("Error: " & Response.Content, LocalizedException.SeverityTypes.Error, Nothing)
                Ret.Success = False
                Return False

            End If

        Catch ex As Exception
            Ret.LastException = ex
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Lists the custom models for the chosen API version with one GET; Response holds the list,
    ''' and success means exactly a 200 reply.
    ''' </summary>
    Public Shared Function GetListOfModels(Entity As OBRIVIA.Objects.EntityObject, ByRef Ret As OBRIVIA.Processing.ProcessManager.ProcessHelper, EndPoint As String, SubscriptionKey As String, ByRef Response As IRestResponse, apiVersion As String) As Boolean

        Dim Headers As New List(Of HeaderApi)
        Dim Header As HeaderApi
        Dim Params As New List(Of ParamApi)

        Try

            Header = New HeaderApi With {.Name = "Ocp-Apim-Subscription-Key", .Value = SubscriptionKey}

            Params = New List(Of ParamApi)

            Headers.Add(Header)

            If Util.IsBlank(apiVersion) OrElse apiVersion = "v2.0" Then

                Response = APIActions(EndPoint & "/formrecognizer/v2.0/custom/models", Headers, Params)

            Else

                Response = APIActions(EndPoint & "/formrecognizer/v2.1-preview.2/custom/models", Headers, Params)

            End If

            If Convert.ToInt32(Response.StatusCode) = 200 Then
                Ret.Success = True
                Return True
            Else
                Ret.LastException = New LocalizedException("Error to get model of analizer", LocalizedException.SeverityTypes.Error, Nothing)
                Ret.Success = False
                Return False
            End If

        Catch ex As Exception
            Ret.LastException = ex
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Uploads FileContents as a block blob with a Shared Key signed PUT. It returns True only on a
    ''' 201 reply and throws a LocalizedException naming the blob for any other status.
    ''' </summary>
    Public Shared Function CreateFileInAzureStorage(FileContents As Byte(), FileContentsLength As String, FileName As String,
                                                    StorageName As String, StorageKey As String, ContainerName As String,
                                                    ByRef Response As IRestResponse) As Boolean

        Dim ExpiryDate As Date = Date.Now.AddMonths(1)

        Dim Headers As New List(Of HeaderApi)
        Dim Header As HeaderApi
        Dim Params As New List(Of ParamApi)
        Dim Param As ParamApi

        Dim BlobName = FileName
        ' Each storage method declares its own copy of this version string; the same variable
        ' feeds both the header and HeaderResource, so the sent and signed values stay equal.
        Dim Version = "2019-12-12"
        ' An RFC 1123 UTC time used for both x-ms-date and the signed headers; the plain Date
        ' field of the string to sign stays empty because x-ms-date is present.
        Dim [Date] = Date.UtcNow.ToString("R")
        Dim BlobType = "BlockBlob"
        ' The canonical resource for the signature is "/account/container/blob", with each "+" in
        ' the name written as "%20".
        Dim UrlResource = String.Format("/{0}/{1}/{2}", StorageName, ContainerName, Replace(BlobName, "+", "%20"))
        ' Canonical x-ms-* headers must be lowercase, sorted by name and joined by LF; blob-type,
        ' date, version is that sorted order, so a new header must be inserted in order here and
        ' also added to Headers.
        Dim HeaderResource = String.Format("x-ms-blob-type:{0}" & vbLf & "x-ms-date:{1}" & vbLf & "x-ms-version:{2}", BlobType, [Date], Version)

        Header = New HeaderApi With {.Name = "x-ms-blob-type", .Value = BlobType}
        Headers.Add(Header)
        Header = New HeaderApi With {.Name = "x-ms-date", .Value = [Date]}
        Headers.Add(Header)
        Header = New HeaderApi With {.Name = "x-ms-version", .Value = Version}
        Headers.Add(Header)

        ' Content-Type is signed as well, so this value must equal the one passed to GetSharedKey
        ' below.
        Header = New HeaderApi With {.Name = "Content-Type", .Value = "application/octet-stream"}
        Headers.Add(Header)

        ' The signed Content-Length is the byte count of FileContents. It must equal the body
        ' that is actually sent, or the signature check fails.
        Header = New HeaderApi With {.Name = "Authorization",
                .Value = String.Format("SharedKey {0}:{1}", StorageName,
               GetSharedKey(StorageKey, "PUT", FileContentsLength, "application/octet-stream", HeaderResource, UrlResource))}
        Headers.Add(Header)

        ' The octet-stream name makes APIActions send the bytes as the raw body.
        Param = New ParamApi With {.Name = "application/octet-stream", .ValueBytes = FileContents}
        Params.Add(Param)

        ' BlobHost's {0} receives StorageName, and {1} and {2} receive the container and the blob.
        Response = APIActions(String.Format(BlobHost & "/{1}/{2}", StorageName, ContainerName, BlobName), Headers, Params, "PUT")

        If Convert.ToInt32(Response.StatusCode) = 201 Then
            If Response.StatusCode.ToString = "Created" Then
                Return True
            Else
                Throw New LocalizedException("Error: " & BlobName, LocalizedException.SeverityTypes.Error, Nothing)
            End If
        Else
            Throw New LocalizedException("Error: " & BlobName, LocalizedException.SeverityTypes.Error, Nothing)
        End If

    End Function

    ''' <summary>
    ''' Deletes the blob together with its snapshots using a Shared Key signed DELETE; returns True
    ''' only on 202 and otherwise throws a LocalizedException naming the blob.
    ''' </summary>
    Public Shared Function DeleteFileInAzureStorage(StorageName As String, StorageKey As String,
                                                    ContainerName As String, FileName As String,
                                                    ByRef Response As IRestResponse) As Boolean

        Dim ExpiryDate As Date = Date.Now.AddMonths(1)

        Dim Headers As New List(Of HeaderApi)
        Dim Header As HeaderApi
        Dim Params As New List(Of ParamApi)

        Dim BlobName = FileName
        Dim [Date] = Date.UtcNow.ToString("R")
        Dim Version = "2019-12-12"
        Dim UrlResource = String.Format("/{0}/{1}/{2}", StorageName, ContainerName, Replace(BlobName, "+", "%20"))
        ' The canonical headers are again in sorted order: x-ms-date, x-ms-delete-snapshots,
        ' x-ms-version; "include" asks the service to remove the snapshots along with the blob.
        Dim HeaderResource = String.Format("x-ms-date:{0}" & vbLf & "x-ms-delete-snapshots:{1}" & vbLf & "x-ms-version:{2}", [Date], "include", Version)

        Header = New HeaderApi With {.Name = "x-ms-date", .Value = [Date]}
        Headers.Add(Header)
        Header = New HeaderApi With {.Name = "x-ms-version", .Value = Version}
        Headers.Add(Header)
        Header = New HeaderApi With {.Name = "x-ms-delete-snapshots", .Value = "include"}
        Headers.Add(Header)

        Header = New HeaderApi With {.Name = "Authorization",
                .Value = String.Format("SharedKey {0}:{1}", StorageName,
               GetSharedKey(StorageKey, "DELETE", "", "", HeaderResource, UrlResource))}
        Headers.Add(Header)

        Response = APIActions(String.Format(BlobHost & "/{1}/{2}", StorageName, ContainerName, BlobName), Headers, Params, "DELETE")

        If Convert.ToInt32(Response.StatusCode) = 202 Then
            If Response.StatusCode.ToString = "Accepted" Then
                Return True
            Else
                Throw New LocalizedException("Error: " & BlobName, LocalizedException.SeverityTypes.Error, Nothing)
            End If
        Else
            Throw New LocalizedException("Error: " & BlobName, LocalizedException.SeverityTypes.Error, Nothing)
        End If

    End Function

    ''' <summary>
    ''' Lists the blobs in a container with a signed GET; Response holds the service's listing, and
    ''' success means exactly a 200 reply.
    ''' </summary>
    Public Shared Function GetFilesOfAzureStorage(Entity As OBRIVIA.Objects.EntityObject,
                                                  ByRef Ret As OBRIVIA.Processing.ProcessManager.ProcessHelper,
                                                  StorageName As String, StorageKey As String,
                                                  ContainerName As String, ByRef Response As IRestResponse) As Boolean

        Dim ExpiryDate As Date = Date.Now.AddMonths(1)

        Dim Headers As New List(Of HeaderApi)
        Dim Header As HeaderApi
        Dim Params As New List(Of ParamApi)

        Try

            Dim [Date] = Date.UtcNow.ToString("R")
            Dim Version = "2019-12-12"
            ' Query parameters join the canonical resource as lowercase name:value lines sorted by
            ' name, so comp:list comes before restype:container even though the URL lists restype
            ' first.
            Dim UrlResource = String.Format("/{0}/{1}", StorageName, ContainerName) & vbLf & "comp:list" & vbLf & "restype:container"
            Dim HeaderResource = String.Format("x-ms-date:{0}" & vbLf & "x-ms-version:{1}", [Date], Version)

            Header = New HeaderApi With {.Name = "x-ms-date", .Value = [Date]}
            Headers.Add(Header)
            Header = New HeaderApi With {.Name = "x-ms-version", .Value = Version}
            Headers.Add(Header)

            Header = New HeaderApi With {.Name = "Authorization",
                                         .Value =
                                         String.Format("SharedKey {0}:{1}", StorageName,
                                                       GetSharedKey(StorageKey, "GET", "",
                                                                    "", HeaderResource,
                                                                    UrlResource))}
            Headers.Add(Header)

            Response =
                APIActions(String.Format(BlobHost & "/{1}?restype=container&comp=list", StorageName, ContainerName),
                           Headers, Params, "GET")

            If Convert.ToInt32(Response.StatusCode) = 200 Then
                Ret.Success = True
                Return True
            Else
                Ret.LastException = New LocalizedException(SR.CannotAnalyzeEmptyFile, LocalizedException.SeverityTypes.Error, Nothing)
                Ret.Success = False
                Return False
            End If

        Catch ex As Exception
            Ret.Success = False
            Ret.LastException = ex
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Lists the account's containers with a signed GET on the account root; success means exactly
    ''' a 200 reply.
    ''' </summary>
    Public Shared Function GetContainersOfAzureStorage(Entity As OBRIVIA.Objects.EntityObject,
                                                  ByRef Ret As OBRIVIA.Processing.ProcessManager.ProcessHelper,
                                                  StorageName As String, StorageKey As String,
                                                  ByRef Response As IRestResponse) As Boolean

        Dim ExpiryDate As Date = Date.Now.AddMonths(1)

        Dim Headers As New List(Of HeaderApi)
        Dim Header As HeaderApi
        Dim Params As New List(Of ParamApi)

        Try

            Dim [Date] = Date.UtcNow.ToString("R")
            Dim Version = "2019-12-12"
            ' The account-level resource is "/account" followed by the comp:list line, e.g.
            ' "/acct" LF "comp:list".
            Dim UrlResource = String.Format("/{0}", StorageName) & vbLf & "comp:list"
            Dim HeaderResource = String.Format("x-ms-date:{0}" & vbLf & "x-ms-version:{1}", [Date], Version)

            Header = New HeaderApi With {.Name = "x-ms-date", .Value = [Date]}
            Headers.Add(Header)
            Header = New HeaderApi With {.Name = "x-ms-version", .Value = Version}
            Headers.Add(Header)

            Header = New HeaderApi With {.Name = "Authorization",
                                         .Value =
                                         String.Format("SharedKey {0}:{1}", StorageName,
                                                       GetSharedKey(StorageKey, "GET", "",
                                                                    "", HeaderResource,
                                                                    UrlResource))}
            Headers.Add(Header)

            Response =
                APIActions(String.Format(BlobHost & "?comp=list", StorageName),
                           Headers, Params, "GET")

            If Convert.ToInt32(Response.StatusCode) = 200 Then
                Ret.Success = True
                Return True
            Else
                Ret.LastException = New LocalizedException("Error to get container", LocalizedException.SeverityTypes.Error, Nothing)
                Ret.Success = False
                Return False
            End If

        Catch ex As Exception
            Ret.Success = False
            Ret.LastException = ex
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Checks or fetches one blob: BlobData True sends GET, which returns the content, and False
    ''' sends HEAD, which returns only properties and headers. Success means exactly 200.
    ''' </summary>
    Public Shared Function GetFileOfAzureStorage(Entity As OBRIVIA.Objects.EntityObject,
                                                 ByRef Ret As OBRIVIA.Processing.ProcessManager.ProcessHelper,
                                                 StorageName As String, StorageKey As String,
                                                 ContainerName As String, BlobName As String,
                                                 ByRef Response As IRestResponse, Optional BlobData As Boolean = False) As Boolean

        Dim ExpiryDate As Date = Date.Now.AddMonths(1)

        Dim Headers As New List(Of HeaderApi)
        Dim Header As HeaderApi
        Dim Params As New List(Of ParamApi)
        ' One Method string is both signed and sent, so the two cannot differ.
        Dim Method As String = If(BlobData = True, "GET", "HEAD")

        Try

            Dim BlobType = "BlockBlob"
            Dim [Date] = Date.UtcNow.ToString("R")
            Dim Version = "2019-12-12"
            Dim UrlResource = String.Format("/{0}/{1}/{2}", StorageName, ContainerName, Replace(BlobName, "+", "%20"))
            ' x-ms-blob-type is sent and signed on this read too; the sent and signed header sets
            ' agree, which is what the signature check requires.
            Dim HeaderResource = String.Format("x-ms-blob-type:{0}" & vbLf & "x-ms-date:{1}" & vbLf & "x-ms-version:{2}", BlobType, [Date], Version)

            Header = New HeaderApi With {.Name = "x-ms-blob-type", .Value = BlobType}
            Headers.Add(Header)
            Header = New HeaderApi With {.Name = "x-ms-date", .Value = [Date]}
            Headers.Add(Header)
            Header = New HeaderApi With {.Name = "x-ms-version", .Value = Version}
            Headers.Add(Header)

            Header = New HeaderApi With {.Name = "Authorization",
                    .Value = String.Format("SharedKey {0}:{1}", StorageName,
                   GetSharedKey(StorageKey, Method, "", "", HeaderResource, UrlResource))}
            Headers.Add(Header)

            Response = APIActions(String.Format(BlobHost & "/{1}/{2}", StorageName, ContainerName, BlobName), Headers, Params, Method)

            If Convert.ToInt32(Response.StatusCode) = 200 Then
                Ret.Success = True
                Return True
            Else
                Ret.LastException = New LocalizedException("Error to get file", LocalizedException.SeverityTypes.Error, Nothing)
                Ret.Success = False
                Return False
            End If

        Catch ex As Exception
            Ret.Success = False
            Ret.LastException = ex
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Computes the Shared Key signature as HMAC-SHA256 over the UTF-8 string to sign, keyed with
    ''' the base64-decoded account key, and returns it as base64. A StorageKey that is not valid
    ''' base64 makes Convert.FromBase64String throw a FormatException.
    ''' </summary>
    Public Shared Function GetSharedKey(StorageKey As String, Method As String, ContentLength As String,
                                                ContentType As String, HeaderResource As String,
                                                UrlResource As String) As String

        Dim StringToSign = GetSignFormat(Method, ContentLength, ContentType, HeaderResource, UrlResource)

        'Make a key
        Dim Key = Convert.FromBase64String(StorageKey)
        Dim sha256 = New HMACSHA256 With {.Key = Key}

        Dim HashKey() As Byte = sha256.ComputeHash(Encoding.UTF8.GetBytes(StringToSign))

        Return Convert.ToBase64String(HashKey)

    End Function

    ''' <summary>
    ''' Builds the Blob service string to sign from the verb and eleven standard header fields, from
    ''' Content-Encoding through Range, each on its own line, then adds the canonical headers and
    ''' the canonical resource. Only the verb, length and type are filled in. A PUT of 10
    ''' octet-stream bytes starts "PUT", two empty lines, "10", an empty line,
    ''' "application/octet-stream" and six empty lines.
    ''' </summary>
    Public Shared Function GetSignFormat(Method As String, ContentLength As String, ContentType As String, HeaderResource As String, UrlResource As String) As String

        Return Method & vbLf & "" & vbLf & "" & vbLf &
                  If(Util.IsBlank(ContentLength), "", ContentLength) & vbLf & vbLf &
                  If(Util.IsBlank(ContentType), "", ContentType) & vbLf & vbLf & vbLf & vbLf & vbLf & vbLf & vbLf &
                  If(Util.IsBlank(HeaderResource), "", HeaderResource) & vbLf &
                  UrlResource

    End Function

    ''' <summary>
    ''' The blob host, "https://{0}.blob.core.windows.net" ({0} the account), unless the setting AzureCOGBlobHost
    ''' names another (a stand-in on this machine).
    ''' </summary>
    Private Shared Function BlobHost() As String
        ' String.Format ignores a configured value that has no {0}; the account name then appears
        ' only in the signed resource.
        Return If(Config.AppSettings.Contains("AzureCOGBlobHost"), Config.AppSettings("AzureCOGBlobHost").Value, "https://{0}.blob.core.windows.net")
    End Function

    ''' <summary>
    ''' Returns a query string that grants read access to one blob from now for one day, signed with
    ''' the account key; GetJsonDocument appends it to the blob URL.
    ''' </summary>
    Public Shared Function GetSASToken(StorageKey As String, StorageAccount As String,
                                               ContainerName As String, BlobName As String) As String

        Dim StartTime = DateTime.UtcNow
        Dim EndTime = DateTime.UtcNow.AddDays(1)
        Dim Version = "2019-12-12"

        ' The time format writes each colon already escaped as %3A, so st and se can go into the
        ' query string as they are; UnescapeDataString below turns them back into ":" because the
        ' signature uses the plain value.
        Dim SasToken = String.Format("st={0}&se={1}&sp=r&sv={2}",
                           StartTime.ToString("yyyy-MM-ddTHH\%3Amm\%3ass\Z"),
                           EndTime.ToString("yyyy-MM-ddTHH\%3Amm\%3ass\Z"), Version)

        ' Signed as a blob (sr=b) service SAS: permissions, start, expiry, canonical resource, identifier, IP,
        ' protocol, version, resource, snapshot time and the five response headers, one per line.
        Dim StringToSign = String.Join(vbLf, "r", Uri.UnescapeDataString(StartTime.ToString("yyyy-MM-ddTHH\%3Amm\%3ass\Z")),
                                       Uri.UnescapeDataString(EndTime.ToString("yyyy-MM-ddTHH\%3Amm\%3ass\Z")),
                                       String.Format("/blob/{0}/{1}/{2}", StorageAccount, ContainerName, BlobName),
                                       "", "", "", Version, "b", "", "", "", "", "", "")
        ' Uses the same HMAC-SHA256 scheme as GetSharedKey, applied to the SAS fields rather than
        ' to a request.
        Dim Signature = Convert.ToBase64String(New HMACSHA256(Convert.FromBase64String(StorageKey)).ComputeHash(Encoding.UTF8.GetBytes(StringToSign)))

        ' Base64 can contain "+", "/" and "=", so the signature is percent-encoded before it goes
        ' into the URL; sr=b matches the "b" that was signed above.
        Return SasToken & "&sr=b&sig=" & Uri.EscapeDataString(Signature)

    End Function

End Class
