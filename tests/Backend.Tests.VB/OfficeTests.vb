Imports System.Net
Imports Newtonsoft.Json.Linq
Imports OBRIVIA.Configuration.Tokens
Imports OBRIVIA.OfficeResourceTypes
Imports OBRIVIA.Processing
Imports OBRIVIA.Utilities.General

Public Class OfficeTests
    Inherits ProgramTest

    ''' <summary>The program's path for this run: the stand-in keeps the redirect URIs it was given.</summary>
    Private Shared ReadOnly App As String = "/app" & Guid.NewGuid().ToString("N").Substring(0, 6)

    ''' <summary>A request of the program at http://127.0.0.1:8080 and App.</summary>
    Private Class AppContext
        Inherits Web.HttpContextBase
        ''' <summary>
        ''' Only Url, UrlReferrer and ApplicationPath are overridden; the rest of the request is
        ''' left to the base class.
        ''' </summary>
        Private Class AppRequest
            Inherits Web.HttpRequestBase
            ''' <summary>
            ''' Url carries the App path, so a redirect URI built from the request includes this
            ''' run's path.
            ''' </summary>
            Public Overrides ReadOnly Property Url As Uri = New Uri("http://127.0.0.1:8080" & App & "/Default.aspx")
            Public Overrides ReadOnly Property UrlReferrer As Uri = Nothing
            Public Overrides ReadOnly Property ApplicationPath As String = App
        End Class
        Public Overrides ReadOnly Property Request As Web.HttpRequestBase = New AppRequest()
    End Class

    Private Shared Function Run(process As String, token As ConfToken, ParamArray nameValues As Object()) As ProcessManager.ProcessHelper
        ' Folds the flat name, value, name, value arguments into pairs; integer division drops a
        ' trailing odd item. For example, ("Service", "Work") gives the single pair Service=Work.
        Dim params As KeyValuePairs() = Enumerable.Range(0, nameValues.Length \ 2).Select(Function(i) New KeyValuePairs(CStr(nameValues(2 * i)), nameValues(2 * i + 1))).ToArray()
        Dim ret As ProcessManager.ProcessHelper = New ProcessManager(process, token).run(Nothing, params, True)
        ' Run asserts success on every call and shows the exception if there is one, so callers
        ' only read warnings and results.
        Assert.True(ret.Success, If(ret.LastException Is Nothing, process, ret.LastException.ToString()))
        Return ret
    End Function

    ''' <summary>The page (value) that GetOfficeContacts or GetOfficeCalendar hands to the page's script.</summary>
    Private Shared Function Page(ret As ProcessManager.ProcessHelper) As JObject
        ' JSCode is a script call wrapping the page: for show({"value":[]}); the text after the
        ' first '(' is {"value":[]}); and cutting its last two characters leaves {"value":[]}.
        Dim js As String = ret.JSCode.Substring(ret.JSCode.IndexOf("("c) + 1)
        ' Parsing twice handles an argument that is either an object or a quoted JSON string,
        ' because ToString of a string token gives its unquoted text.
        Return JObject.Parse(JToken.Parse(js.Substring(0, js.Length - 2)).ToString())
    End Function

    ''' <summary>A grant of the Microsoft stand-in for a mailbox of the test's own, as the consent's token page stores it.</summary>
    Private Shared Sub StoreGrant(userId As String, accountType As String, mailbox As String, expired As Boolean)
        ' The authorize and token endpoints both sit under the OfficeLoginUri setting plus
        ' common/oauth2/v2.0/.
        Dim login As String = OBRIVIA.Config.AppSettings("OfficeLoginUri").Value & "common/oauth2/v2.0/"
        Dim redirect As String = "http://127.0.0.1:8080" & App & "/SOCIAL/ReceiveToken.aspx"
        ' login_hint names the test's mailbox; the redirect URI is the ReceiveToken page under
        ' this run's App path.
        Dim authorize As HttpWebRequest = CType(WebRequest.Create(login & "authorize?client_id=test-contacts&response_type=code&login_hint=" & mailbox & "&redirect_uri=" & Uri.EscapeDataString(redirect)), HttpWebRequest)
        ' Redirects are not followed, so the code can be read from the Location header of the
        ' authorize answer.
        authorize.AllowAutoRedirect = False
        Dim code As String
        Using answer As WebResponse = authorize.GetResponse()
            code = Web.HttpUtility.ParseQueryString(New Uri(answer.Headers("Location")).Query)("code")
        End Using
        Using client As New WebClient()
            Dim form As New Specialized.NameValueCollection From {{"grant_type", "authorization_code"}, {"code", code}, {"client_id", "test-contacts"},
                                                                   {"client_secret", "test-contacts-secret"}, {"redirect_uri", redirect}}
            ' The code is exchanged at the token endpoint with the authorization_code grant,
            ' sending the same redirect URI as the authorize request, as OAuth 2.0 requires.
            Dim grant As JObject = JObject.Parse(System.Text.Encoding.UTF8.GetString(client.UploadValues(login & "token", form)))
            ' Any earlier grant for this user and account type is deleted first, so only the new
            ' one is stored.
            Database.Execute("DELETE FROM UserMailTokens WHERE UserId = @p0 AND AccountTypeId = @p1", userId, accountType)
            ' An expired grant is stored as ending an hour ago, otherwise an hour ahead, which
            ' lets the test decide whether a refresh must happen first.
            Database.Execute("INSERT INTO UserMailTokens (UserId, AccountTypeId, AccessToken, RefreshToken, ExpirationDate) VALUES (@p0, @p1, @p2, @p3, @p4)",
                             userId, accountType, CStr(grant("access_token")), CStr(grant("refresh_token")), If(expired, Date.Now.AddHours(-1), Date.Now.AddHours(1)))
        End Using
    End Sub

    <Fact>
    Public Sub ConsentRedirectUriContactsAndEventsGoThroughTheOfficeApi()
        Dim token As ConfToken = OBRIVIA.Web.GlobalVars.CreateConfToken("admin")
        Dim userId As String = token.UserSecurity.UserId
        Dim mailbox As String = "office" & Guid.NewGuid().ToString("N").Substring(0, 8) & "@example.org"
        Database.Mark(App)
        ' Tokens of both account types are queued for deletion with Database.AtEnd, using the
        ' admin's user id.
        Database.AtEnd("DELETE FROM UserMailTokens WHERE UserId = @p0 AND AccountTypeId IN ('ContactsWork', 'ContactsPersonal')", userId)
        ' AppContext becomes the current context, so the processes see this run's URL; the Finally
        ' sets it back to Nothing.
        OBRIVIA.Web.HttpContextManager.SetCurrentContext(New AppContext(), "admin")
        Try
            ' The redirect URI is added to the application once.
            Assert.Null(Run("OfficeAddRedirectURIs", token).WarningMessage)
            ' The second call finds the URI already registered and says so as a warning, not as a
            ' failure.
            Assert.Equal("The redirect URI is already registered.", Run("OfficeAddRedirectURIs", token).WarningMessage)

            ' Without a token, consent is asked for in a window of the sign-in page, and the request is logged.
            Database.Execute("DELETE FROM UserMailTokens WHERE UserId = @p0 AND AccountTypeId IN ('ContactsWork', 'ContactsPersonal')", userId)
            ' The log count is taken before consent, so the check below can expect exactly one
            ' more entry for this redirect URI.
            Dim logged As Long = CLng(Database.Scalar("SELECT COUNT(*) FROM OfficeLog WHERE LogValue = @p0", "http://127.0.0.1:8080" & App & "/SOCIAL/ReceiveToken.aspx"))
            Dim consent As String = Run("OfficeConsent", token, "Service", "Work").JSCode
            Assert.StartsWith("window.open('http://127.0.0.1:", consent)
            ' state carries the service name Work followed by a URL-escaped '#'.
            Assert.Contains("state=Work%23", consent)
            Assert.Equal(logged + 1, CLng(Database.Scalar("SELECT COUNT(*) FROM OfficeLog WHERE LogValue = @p0", "http://127.0.0.1:8080" & App & "/SOCIAL/ReceiveToken.aspx")))

            ' Contacts: an expired token is refreshed; 3 sent in one batch, counted, read in pages, then deleted.
            StoreGrant(userId, "ContactsWork", mailbox, True)
            Dim contacts As New List(Of Contact)
            For i As Integer = 1 To 3
                contacts.Add(New Contact With {.givenName = "Ada" & i, .displayName = "Ada " & i})
            Next
            Run("SendOfficeContacts", token, "Contacts", contacts)
            ' The stored grant had expired, so a later ExpirationDate after sending shows the
            ' token was refreshed.
            Assert.True(CDate(Database.Scalar("SELECT ExpirationDate FROM UserMailTokens WHERE UserId = @p0 AND AccountTypeId = 'ContactsWork'", userId)) > Date.Now)
            Dim all As JObject = Page(Run("GetOfficeContacts", token))
            Assert.Equal({"Ada 1", "Ada 2", "Ada 3"}, all("value").Select(Function(c) CStr(c("displayName"))).ToArray())
            ' skipNumber 2 passes over the first two of the three contacts and leaves only Ada 3.
            Assert.Equal({"Ada 3"}, Page(Run("GetOfficeContacts", token, "skipNumber", 2))("value").Select(Function(c) CStr(c("displayName"))).ToArray())
            ' Deleting needs only the ids taken from the first full page.
            Run("DeleteOfficeContacts", token, "Contacts", all("value").Select(Function(c) New Contact With {.id = CStr(c("id"))}).ToList())
            Assert.Empty(Page(Run("GetOfficeContacts", token))("value"))

            ' Events: sent, an update of one by its id, then deleted.
            StoreGrant(userId, "ContactsPersonal", mailbox, False)
            Run("SendOfficeEvents", token, "Events", New List(Of OfficeEvent) From {New OfficeEvent With {.subject = "Review"}, New OfficeEvent With {.subject = "Demo"}})
            Dim events As JArray = CType(Page(Run("GetOfficeCalendar", token))("value"), JArray)
            ' An event sent with an id updates that event: the second one's subject becomes Demo
            ' 2, and the order of the list stays the same.
            Run("SendOfficeEvents", token, "Events", New List(Of OfficeEvent) From {New OfficeEvent With {.id = CStr(events(1)("id")), .subject = "Demo 2"}})
            Assert.Equal({"Review", "Demo 2"}, Page(Run("GetOfficeCalendar", token))("value").Select(Function(e) CStr(e("subject"))).ToArray())
            ' The ids come from the list read before the update and still name the same two
            ' events.
            Run("DeleteOfficeEvents", token, "Events", events.Select(Function(e) New OfficeEvent With {.id = CStr(e("id"))}).ToList())
            Assert.Empty(Page(Run("GetOfficeCalendar", token))("value"))
        Finally
            OBRIVIA.Web.HttpContextManager.SetCurrentContext(Nothing, "admin")
        End Try
    End Sub

End Class
