Imports Newtonsoft.Json.Linq
Imports OBRIVIA.Processing
Imports OBRIVIA.SendinBlueResourcesTypes
Imports OBRIVIA.Utilities.General
Imports RestSharp

''' <summary>004's SendinBlue process and helpers, run by name against the SendinBlue stand-in of stubs/.</summary>
Public Class SendinBlueTests
    Inherits ProgramTest

    ''' <summary>Runs the SendinBlue method as a configured process of its own name, with every parameter given by name.</summary>
    Private Shared Function Run(method As String, ParamArray nameValues As Object()) As ProcessManager.ProcessHelper
        ' Registers a process under a unique name that points at the method of the processes
        ' assembly, so it can run through ProcessManager.
        Dim name As String = Database.Mark("sib" & method & Guid.NewGuid().ToString("N").Substring(0, 8))
        Database.Execute("INSERT INTO ConfigProcesses (codigo, cpr_file, cpr_class_name, cpr_method_name) VALUES (@p0, 'OBRIVIA.Processes.dll', 'OBRIVIA.SendinBlue', @p1)", name, method)
        ' Pairs alternate arguments into name/value pairs: ("listName", "News", "folderId", 1)
        ' gives 4 \ 2 = 2 pairs. An odd trailing argument is dropped by the integer division.
        Dim params As KeyValuePairs() = Enumerable.Range(0, nameValues.Length \ 2).Select(Function(i) New KeyValuePairs(CStr(nameValues(2 * i)), nameValues(2 * i + 1))).ToArray()
        Dim ret As ProcessManager.ProcessHelper = New ProcessManager(name, OBRIVIA.Web.GlobalVars.CreateConfToken("admin")).run(Nothing, params, True)
        ' On failure, the exception text becomes the assert message.
        Assert.True(ret.Success, If(ret.LastException Is Nothing, "", ret.LastException.ToString()))
        Return ret
    End Function

    ''' <summary>What the service holds now, from the response of a helper's own GET (ok: what the helper returned).</summary>
    Private Shared Function Content(ok As Boolean, response As IRestResponse) As JObject
        ' The helper's own result must be True and its response a 200, whose body is parsed.
        Assert.True(ok)
        Assert.Equal(200, CInt(response.StatusCode))
        Return JObject.Parse(response.Content)
    End Function

    ''' <summary>
    ''' The setting is restored in Finally, so a failing body cannot leak its value into later
    ''' tests.
    ''' </summary>
    Private Shared Sub WithSetting(key As String, value As String, body As Action)
        Dim before As String = OBRIVIA.Config.AppSettings(key).Value
        OBRIVIA.Config.AppSettings(key).Value = value
        Try
            body()
        Finally
            OBRIVIA.Config.AppSettings(key).Value = before
        End Try
    End Sub

    <Fact>
    Public Sub TheHelpersKeepContactsListsAndCampaignsInTheAccountAndHelpDemoShowsThem()
        ' A new key is a new, empty account of the service; its sender is set up there, as on the service's site.
        WithSetting("SendinBlue_Sync_ApiKey", "xkeysib-" & Guid.NewGuid().ToString("N"),
            Sub()
                Dim r As IRestResponse = Nothing
                Dim h As New ProcessManager.ProcessHelper()
                Using client As New Net.WebClient()
                    client.Headers("api-key") = OBRIVIA.Config.AppSettings("SendinBlue_Sync_ApiKey").Value
                    ' The sender is posted straight to the service's /senders with the key header,
                    ' not through a helper.
                    client.UploadString(OBRIVIA.Config.AppSettings("SendinBlue_Sync_ApiUrl").Value & "/senders", "{""name"": ""Office"", ""email"": ""office@example.org""}")
                End Using
                Run("CreateContactAttribute", "response", Nothing, "attributeCategory", "normal", "attributeName", "FIRSTNAME", "attributeOptions", New SBContactAttribute With {.type = "text"})
                ' In the fresh account the first list and the first campaign are numbered 1, which
                ' is why later calls pass 1.
                Run("CreateList", "response", Nothing, "listName", "News", "folderId", 1)
                Run("CreateOrUpdateContact", "response", Nothing, "nContact", New SBContact With {.email = "ann@example.org", .attributes = New JObject From {{"FIRSTNAME", "Ann"}}, .listIds = New List(Of Integer) From {1}})
                Run("CreateOrUpdateContact", "response", Nothing, "nContact", New SBContact With {.email = "bob@example.org"})
                Run("AddContactsToList", "response", Nothing, "listId", 1, "IdsContacts", Nothing, "emailsContacts", New SBContactEmails With {.emails = New List(Of String) From {"bob@example.org"}})
                ' Two subscribers: one contact joins list 1 through its listIds and the other
                ' through AddContactsToList by email.
                Assert.Equal(2, CInt(Content(OBRIVIA.SendinBlue.GetLists(h, r, New JObject), r)("lists")(0)("totalSubscribers")))
                ' Sorted ascending, the contact created first, the one with the FIRSTNAME
                ' attribute, comes first.
                Dim contacts As JObject = Content(OBRIVIA.SendinBlue.GetContacts(h, r, New JObject From {{"sort", "asc"}}), r)
                Assert.Equal("Ann", CStr(contacts("contacts")(0)("attributes")("FIRSTNAME")))
                Assert.Equal("office@example.org", CStr(Content(OBRIVIA.SendinBlue.GetSenders(h, r), r)("senders")(0)("email")))

                Dim campaign As New SBEmailCampaign With {.name = "Spring", .subject = "Hello", .htmlContent = "<p>Hi</p>",
                    .sender = New SBSender With {.email = "office@example.org"}, .recipients = New SBRecipients With {.listIds = New List(Of Integer) From {1}}}
                Run("CreateEmailCampaign", "response", Nothing, "nEmailCampaign", campaign)
                campaign.subject = "Changed"
                Run("UpdateEmailCampaign", "response", Nothing, "emailCampaignId", 1, "nEmailCampaign", campaign)
                Run("EmailCampaignSendNow", "response", Nothing, "emailCampaignId", 1)
                ' The report shows the subject from the update, a 'sent' status, and 2 sent, one
                ' for each subscriber of the list.
                Dim sent As JObject = Content(OBRIVIA.SendinBlue.GetEmailCampaignsReport(h, r, 1), r)
                Assert.Equal("Changed", CStr(sent("subject")))
                Assert.Equal("sent", CStr(sent("status")))
                Assert.Equal(2, CInt(sent("statistics")("globalStats")("sent")))

                ' The demo process is not registered by Run; its JSCode is an alert that includes
                ' the campaign subject.
                Dim demo As ProcessManager.ProcessHelper = New ProcessManager("SendinBlueHelpDemo", OBRIVIA.Web.GlobalVars.CreateConfToken("admin")).run(Nothing, Nothing, True)
                Assert.True(demo.Success)
                Assert.StartsWith("alert(", demo.JSCode)
                Assert.Contains("Changed", demo.JSCode)

                Run("DeleteContactsFromList", "response", Nothing, "listId", 1, "IdsContacts", Nothing, "emailsContacts", Nothing, "deleteAll", True)
                Run("DeleteContact", "response", Nothing, "contactEmail", "ann@example.org", "contactId", Nothing)
                ' After every contact is removed from the list and one contact is deleted, the
                ' list is empty and one contact remains.
                Assert.Equal(0, CInt(Content(OBRIVIA.SendinBlue.GetLists(h, r, New JObject), r)("lists")(0)("totalSubscribers")))
                Assert.Equal(1, CInt(Content(OBRIVIA.SendinBlue.GetContacts(h, r, New JObject), r)("count")))

                Dim mail As New SBTransactionalEmail With {.sender = New SBSender With {.email = "office@example.org"}, .subject = "Receipt", .textContent = "Paid",
                    .to = New List(Of SBEmailInfo) From {New SBEmailInfo With {.email = "bob@example.org"}}, .bcc = New List(Of SBEmailInfo) From {New SBEmailInfo With {.email = "audit@example.org"}}}
                Assert.True(OBRIVIA.SendinBlue.SendTransactionalEmail(h, r, mail))
                ' The transactional send answers 201 with a messageId that starts with "<".
                Assert.Equal(201, CInt(r.StatusCode))
                Assert.StartsWith("<", CStr(JObject.Parse(r.Content)("messageId")))
            End Sub)
    End Sub

    <Fact>
    Public Sub ADisabledSyncOrABlankKeyStopsEveryCallBeforeTheService()
        ' The sync is switched off one way at a time: first the enabled flag is set to false, then
        ' the key is blanked.
        For Each setting As String() In {New String() {"SendinBlue_Sync_Enabled", "false"}, New String() {"SendinBlue_Sync_ApiKey", ""}}
            WithSetting(setting(0), setting(1),
                Sub()
                    Dim demo As ProcessManager.ProcessHelper = New ProcessManager("SendinBlueHelpDemo", OBRIVIA.Web.GlobalVars.CreateConfToken("admin")).run(Nothing, Nothing, True)
                    Assert.False(demo.Success)
                    Assert.IsType(Of OBRIVIA.Exceptions.LocalizedException)(demo.LastException)
                    Dim r As IRestResponse = Nothing
                    Assert.False(OBRIVIA.SendinBlue.CreateList(New ProcessManager.ProcessHelper(), r, "Never", 1))
                    ' The response stays Nothing, so no request reached the service.
                    Assert.Null(r)
                End Sub)
        Next
    End Sub

End Class
