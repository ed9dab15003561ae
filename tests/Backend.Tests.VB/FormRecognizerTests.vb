Imports Newtonsoft.Json.Linq
Imports OBRIVIA.Processing
Imports OBRIVIA.SignalR
Imports OBRIVIA.Utilities.General
Imports RestSharp

''' <summary>
''' These tests call live Azure storage and Form Recognizer endpoints whose settings come from
''' configuration, so they need those services to be reachable.
''' </summary>
Public Class FormRecognizerTests
    Inherits ProgramTest

    ''' <summary>A one-page PDF that shows the lines, in Base64.</summary>
    Private Shared Function Pdf(ParamArray lines As String()) As String
        ' Each line gets its own text operator, placed 20 points below the one before it and
        ' starting at 720. Two lines land at 720 and 700.
        Dim shown As String = String.Join(" ", lines.Select(Function(l, i) String.Format("BT /F1 12 Tf 72 {0} Td ({1}) Tj ET", 720 - 20 * i, l)))
        ' The stream Length is shown's character count, which matches its byte count only because
        ' ASCII encoding writes one byte per character. Any non-ASCII character would be written
        ' as a question mark.
        Return Convert.ToBase64String(System.Text.Encoding.ASCII.GetBytes(String.Join(vbLf, "%PDF-1.4", "1 0 obj << /Type /Catalog /Pages 2 0 R >> endobj",
            "2 0 obj << /Type /Pages /Kids [3 0 R] /Count 1 >> endobj", "3 0 obj << /Type /Page /Parent 2 0 R /Contents 4 0 R >> endobj",
            "4 0 obj << /Length " & shown.Length & " >>", "stream", shown, "endstream", "endobj", "%%EOF")))
    End Function

    Private Shared Function Run(process As String, ParamArray params As KeyValuePairs()) As ProcessManager.ProcessHelper
        Dim ret As ProcessManager.ProcessHelper = New ProcessManager(process, OBRIVIA.Web.GlobalVars.CreateConfToken("admin")).run(Nothing, params, True)
        ' When a run fails, the assertion message is the last exception's text, or the process
        ' name if there is no exception.
        Assert.True(ret.Success, If(ret.LastException Is Nothing, process, ret.LastException.ToString()))
        Return ret
    End Function

    <Fact>
    Public Sub APdfIsAnalysedByLayoutInvoiceAndATrainedModel()
        ' An 8-character piece of a Guid makes file names and texts unique to this run, so the
        ' storage listing and content checks see only this run's files.
        Dim tag As String = Database.Mark(Guid.NewGuid().ToString("N").Substring(0, 8))
        ' s reads an AppSettings key with the AzureCOG prefix. For example, s("Endpoint") reads
        ' AzureCOGEndpoint.
        Dim s As Func(Of String, String) = Function(k) OBRIVIA.Config.AppSettings("AzureCOG" & k).Value
        Dim context As New EventsTests.RecordingContext()
        Dim before As Microsoft.AspNet.SignalR.IHubContext = Events.HubContext
        Try
            Events.HubContext = context
            ' Files is a JSON array with one file, named scan plus the tag, whose Content is the
            ' Base64 PDF.
            Dim files As String = "[{""Name"":""scan" & tag & """,""Extension"":"".pdf"",""Content"":""" & Pdf("Invoice No: " & tag, "Total: 9.50") & """}]"
            Dim layout As ProcessManager.ProcessHelper = Run("FormRecognizerAnalyse", New KeyValuePairs("Files", files))
            ' The result reaches the page as a script that triggers a document event. The analysis
            ' JSON is embedded in a string, which is why the checks below look for
            ' backslash-escaped quotes.
            Assert.StartsWith("$(document).trigger( ""FormRecognizerAnalysisCompleted""", layout.JSCode)
            Assert.Contains("\""status\"": \""succeeded\""", layout.JSCode)
            Assert.Contains("\""text\"": \""Invoice No: " & tag & "\""", layout.JSCode)

            ' A model trained on an uploaded file knows its labels and reads them from the next one.
            Dim upload As IRestResponse = Nothing, training As Byte() = Convert.FromBase64String(Pdf("Customer: Ann", "Total: 1.00"))
            ' The training file is uploaded directly rather than through a process, and the
            ' storage response is returned in upload.
            Assert.True(OBRIVIA.FormRecognizer.CreateFileInAzureStorage(training, training.Length, "train" & tag & ".pdf", s("StorageName"), s("StorageKey"), s("ContainerName"), upload))
            ' The address is BlobHost formatted with the storage name, then the container and file
            ' name, then a query holding the SAS token for that file.
            Dim sas As String = String.Format(s("BlobHost"), s("StorageName")) & "/" & s("ContainerName") & "/train" & tag & ".pdf?" & OBRIVIA.FormRecognizer.GetSASToken(s("StorageKey"), s("StorageName"), s("ContainerName"), "train" & tag & ".pdf")
            Run("FormRecognizerTrainModel", New KeyValuePairs("EndPoint", s("Endpoint")), New KeyValuePairs("SubscriptionKey", s("SubscriptionKey")), New KeyValuePairs("SasUrl", sas),
                New KeyValuePairs("Response", Nothing), New KeyValuePairs("apiVersion", "v2.0"), New KeyValuePairs("UseLabelFile", True))
            Dim models As IRestResponse = Nothing
            Assert.True(OBRIVIA.FormRecognizer.GetListOfModels(Nothing, New ProcessManager.ProcessHelper(), s("Endpoint"), s("SubscriptionKey"), models, Nothing))
            ' The test takes the last entry of modelList as the model just trained.
            Dim model As JToken = JObject.Parse(models.Content)("modelList").Last
            Assert.Equal("ready", CStr(model("status")))
            ' Only the Base64 content inside Files is replaced and the file name is kept, so the
            ' custom model reads a different document under the same name.
            Dim custom As ProcessManager.ProcessHelper = Run("FormRecognizerAnalyse", New KeyValuePairs("Files", files.Replace(Pdf("Invoice No: " & tag, "Total: 9.50"), Pdf("Customer: Bob " & tag, "Total: 2.50"))), New KeyValuePairs("ModelId", CStr(model("modelId"))))
            ' The custom model's run is expected to return the new document's customer text, Bob
            ' plus the tag, as a labelled value.
            Assert.Contains("\""valueString\"": \""Bob " & tag & "\""", custom.JSCode)
            Dim preview As IRestResponse = Nothing
            ' Reading the training file itself with a preview API version is expected to return
            ' its own customer value, Ann.
            Assert.True(OBRIVIA.FormRecognizer.ReadDocumentWithModelId(s("Endpoint"), s("SubscriptionKey"), sas, CStr(model("modelId")), preview, "v2.1-preview.2"))
            Assert.Contains("""valueString"": ""Ann""", preview.Content)

            Dim invoice As IRestResponse = Nothing
            Assert.True(OBRIVIA.FormRecognizer.ReadDocumentTypeInvoice(Nothing, New ProcessManager.ProcessHelper(), s("Endpoint"), s("SubscriptionKey"), sas, invoice, Nothing))
            ' The invoice model reads the training file's total, 1.00, as a number.
            Assert.Equal(1.0, CDbl(JObject.Parse(invoice.Content)("analyzeResult")("documentResults")(0)("fields")("InvoiceTotal")("valueNumber")))

            ' The analysed files are gone from the storage; the training file stays.
            Dim listed As IRestResponse = Nothing
            Assert.True(OBRIVIA.FormRecognizer.GetFilesOfAzureStorage(Nothing, New ProcessManager.ProcessHelper(), s("StorageName"), s("StorageKey"), s("ContainerName"), listed))
            Assert.Contains("<Name>train" & tag & ".pdf</Name>", listed.Content)
            ' After the analyses, the storage listing is expected to hold the training file but no
            ' file named scan plus the tag.
            Assert.DoesNotContain("scan" & tag, listed.Content)
            ' Three pushes to admin are expected, the same number as the Run calls in this test.
            ' The direct FormRecognizer calls add none.
            Assert.Equal({"user:admin fireEvent Push LocalMessage", "user:admin fireEvent Push LocalMessage", "user:admin fireEvent Push LocalMessage"}, context.Calls.ToArray())
        Finally
            Events.HubContext = before
        End Try
    End Sub

End Class
