Imports System.Net
Imports Newtonsoft.Json.Linq
Imports OBRIVIA.Configuration.Tokens
Imports OBRIVIA.Objects
Imports OBRIVIA.Processing
Imports OBRIVIA.Utilities.General

''' <summary>The MailChimp jobs of 004's ElvavelMailChimp, run by name as the program runs them, against the MailChimp stand-in of stubs/services.py (setting MailChimpApiUrl).</summary>
Public Class MailChimpTests
    Inherits ProgramTest

    Private Shared Function Run(process As String, entity As IEntity, ParamArray nameValues As Object()) As ProcessManager.ProcessHelper
        ' nameValues alternates name and value. Integer division drops an odd last element, so
        ' ("Action", "6", "Email", x) gives two pairs.
        Dim params As KeyValuePairs() = Enumerable.Range(0, nameValues.Length \ 2).Select(Function(i) New KeyValuePairs(CStr(nameValues(2 * i)), nameValues(2 * i + 1))).ToArray()
        Return New ProcessManager(process, Token).run(entity, params, True)
    End Function

    Private Shared ReadOnly Property Token As ConfToken
        Get
            Return OBRIVIA.Web.GlobalVars.CreateConfToken("admin")
        End Get
    End Property

    Private Shared Function Failure(ret As ProcessManager.ProcessHelper) As String
        ' The failure text is the exception text when there is one, and otherwise the warning
        ' message.
        Return If(ret.LastException Is Nothing, ret.WarningMessage, ret.LastException.ToString())
    End Function

    ''' <summary>A call to the stand-in as the account's owner working in MailChimp itself.</summary>
    Private Shared Function Api(key As String, method As String, path As String, Optional body As Object = Nothing) As JObject
        Using client As New WebClient()
            ' Basic authentication uses "owner:" followed by the key.
            client.Headers(HttpRequestHeader.Authorization) = "Basic " & Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes("owner:" & key))
            client.Headers(HttpRequestHeader.ContentType) = "application/json"
            ' The setting is a format string whose {0} is filled with the part of the key after
            ' its first "-". A key with no "-" makes Split(...)(1) throw.
            Dim url As String = String.Format(OBRIVIA.Config.AppSettings("MailChimpApiUrl").Value, key.Split("-"c)(1)) & path
            ' GET downloads; any other method uploads body as JSON, so body is needed for those
            ' calls.
            Return JObject.Parse(If(method = "GET", client.DownloadString(url), client.UploadString(url, method, JObject.FromObject(body).ToString())))
        End Using
    End Function

    Private Shared Function Campaign(id As String) As EntityObject
        ' The MailChimp id is spliced into the where clause as it stands.
        Return New EntityObject("MailChimpCampaign", "MailChimpId = '" & id & "'", Token)
    End Function

    <Fact>
    Public Sub TheAccountIsImportedAndACampaignIsEditedTestedScheduledSentAndCancelled()
        ' Whatever follows the dash is what Api puts into the URL.
        Dim key As String = Guid.NewGuid().ToString("N") & "-us7"
        Database.Mark(key.Substring(0, 6))
        ' The current ApiKey is read now and registered as an update for AtEnd, which puts it
        ' back.
        Database.AtEnd("UPDATE MailChimpSettings SET Value = @p0 WHERE SettingKey = 'ApiKey'", Database.Scalar("SELECT Value FROM MailChimpSettings WHERE SettingKey = 'ApiKey'"))
        ' The list, template and campaigns are created directly through the API, so the program's
        ' import below has something to find.
        Dim list As JObject = Api(key, "POST", "lists", New With {.name = "Customers", .permission_reminder = "You bought from us.", .email_type_option = True,
            .contact = New With {.company = "Shop", .address1 = "Main St 1", .city = "Madrid", .state = "M", .zip = "28001", .country = "ES"},
            .campaign_defaults = New With {.from_name = "Shop", .from_email = "shop@example.org", .subject = "News", .language = "en"}})
        Dim listId As String = Database.Mark(CStr(list("id")))
        Api(key, "POST", "templates", New With {.name = "Plain", .html = "<p>*|FNAME|*</p>"})
        Dim campaignId As String = CStr(Api(key, "POST", "campaigns", New With {.type = "regular", .recipients = New With {.list_id = listId},
            .settings = New With {.subject_line = "Winter", .title = "Winter sale", .from_name = "Shop", .reply_to = "shop@example.org"}})("id"))
        ' This draft has only a title and no subject or sender.
        Dim draftId As String = CStr(Api(key, "POST", "campaigns", New With {.type = "regular", .recipients = New With {.list_id = listId}, .settings = New With {.title = "Spring"}})("id"))

        ' A key MailChimp did not issue is refused before anything is stored or imported.
        Dim settings As New EntityObject("MailChimpSetting", "SettingKey = 'ApiKey'", Token)
        ' Twenty characters of the real key plus the same suffix give a key that was never issued.
        ' It is refused with a message containing "not valid".
        Dim refused As ProcessManager.ProcessHelper = Run("MailChimpUpdateSettings", settings, "Apikey", key.Substring(0, 20) & "-us7")
        Assert.False(refused.Success)
        Assert.Contains("not valid", refused.LastException.Message)

        Dim ret As ProcessManager.ProcessHelper = Run("MailChimpUpdateSettings", settings, "Apikey", key)
        Assert.True(ret.Success, Failure(ret))
        Assert.Equal(key, Database.Scalar("SELECT Value FROM MailChimpSettings WHERE SettingKey = 'ApiKey'"))
        Assert.Equal("Customers", Database.Scalar("SELECT Name FROM MailChimpLists WHERE MailChimpId = @p0", listId))
        Assert.Equal("Plain", Database.Scalar("SELECT Name FROM MailChimpTemplates WHERE Name = 'Plain' AND Active = 1"))
        Assert.Equal("save", Database.Scalar("SELECT Status FROM MailChimpCampaigns WHERE MailChimpId = @p0", campaignId))
        ' A draft has no reports yet; the campaigns after it are imported all the same.
        Assert.Equal("save", Database.Scalar("SELECT Status FROM MailChimpCampaigns WHERE MailChimpId = @p0", draftId))

        ' A contact uploaded to the list becomes a subscribed member there.
        Dim email As String = "ana." & key.Substring(0, 6) & "@example.org"
        Database.Execute("INSERT INTO MailChimpContacts (Email, FirstName, LastName, Language, Status) VALUES (@p0, 'Ana', 'Ruiz', 'es', 'Subscribed')", email)
        ' The contact collection is filtered by the tag-based email, and ListID names the target
        ' list.
        ret = Run("MailChimpUploadContacts", New EntityCollection("MailChimpContacts", "Email = '" & email & "'", Token), "ListID", listId)
        Assert.True(ret.Success, Failure(ret))
        Dim member As JToken = Api(key, "GET", "lists/" & listId & "/members")("members").Single()
        ' Email, status, first name and last name are compared together as one array.
        Assert.Equal({email, "subscribed", "Ana", "Ruiz"}, {CStr(member("email_address")), CStr(member("status")), CStr(member("merge_fields")("FNAME")), CStr(member("merge_fields")("LNAME"))})
        ' After upload, the local row records the list and is marked as uploaded.
        Assert.Equal(listId, Database.Scalar("SELECT ListId FROM MailChimpContacts WHERE Email = @p0 AND IsUploaded = 1 AND Status = 'Subscribed'", email))

        ' The campaign edited in the program changes on MailChimp, with its content.
        Dim edited As EntityObject = Campaign(campaignId)
        edited("SubjectLine") = "Winter sale ends"
        edited("Html") = "<p>Last days</p>"
        ' Both parameters are passed explicitly as Nothing.
        ret = Run("MailChimpEditCampaign", edited, "SegmentOptions", Nothing, "newId", Nothing)
        Assert.True(ret.Success, Failure(ret))
        Dim remote As JObject = Api(key, "GET", "campaigns/" & campaignId)
        Assert.Equal("Winter sale ends", CStr(remote("settings")("subject_line")))
        Assert.Equal("<p>Last days</p>", CStr(remote("_content")("html")))

        ' Test mail, schedule, unschedule, send and cancel, each status copied back.
        ret = Run("MailChimpLaunchActionCampaign", Campaign(campaignId), "Action", "6", "Email", "qa@example.org", "Type", "html")
        Assert.True(ret.Success, Failure(ret))
        Assert.Equal("qa@example.org", CStr(Api(key, "GET", "campaigns/" & campaignId)("_tests")(0)("test_emails")(0)))
        ' The actions run in sequence on one campaign, so each acts on the status the previous one
        ' left behind. After each, the local Status must equal the paired value.
        For Each action As String() In {({"4", "schedule"}), ({"5", "paused"}), ({"1", "sending"}), ({"2", "canceled"})}
            ret = Run("MailChimpLaunchActionCampaign", Campaign(campaignId), "Action", action(0))
            Assert.True(ret.Success, action(0) & ": " & Failure(ret))
            Assert.Equal(action(1), Database.Scalar("SELECT Status FROM MailChimpCampaigns WHERE MailChimpId = @p0", campaignId))
        Next
        ' Cancelling again is refused by MailChimp, and the reason reaches the user.
        ret = Run("MailChimpLaunchActionCampaign", Campaign(campaignId), "Action", "2")
        Assert.False(ret.Success)
        Assert.Contains("cannot be canceled", ret.LastException.Message)
    End Sub

End Class
