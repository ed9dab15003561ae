Imports System.Net.Http
Imports Newtonsoft.Json.Linq
Imports OBRIVIA.GoogleResourceTypes
Imports OBRIVIA.Processing
Imports OBRIVIA.Utilities.General

''' <summary>
''' The consent and token calls go to a local OAuth server, whose authorize address the first
''' assertion checks. Link drives that server's consent through query flags.
''' </summary>
Public Class GoogleTests
    Inherits ProgramTest

    ''' <summary>A request of the application /app on the server at address: the program's own
    ''' (http://127.0.0.1:8080) unless given, for the consent's redirect address.</summary>
    Friend Class AppContext
        Inherits Web.HttpContextBase

        ''' <summary>
        ''' AppRequest fixes Url to the Default page under /app, with no referrer and /app as the
        ''' application path. Any address built from this request therefore starts with the given
        ''' address followed by /app.
        ''' </summary>
        Private Class AppRequest
            Inherits Web.HttpRequestBase
            Public Sub New(address As String)
                Url = New Uri(address & "/app/Default.aspx")
            End Sub
            ''' <summary>
            ''' This read-only auto-property is set once, in the constructor.
            ''' </summary>
            Public Overrides ReadOnly Property Url As Uri
            Public Overrides ReadOnly Property UrlReferrer As Uri = Nothing
            Public Overrides ReadOnly Property ApplicationPath As String = "/app"
        End Class

        ''' <summary>
        ''' The default address is the one under which the consent test expects the CalendarToken
        ''' redirect.
        ''' </summary>
        Public Sub New(Optional address As String = "http://127.0.0.1:8080")
            Request = New AppRequest(address)
        End Sub

        ''' <summary>
        ''' Only Request is provided. Other HttpContextBase members keep their base behaviour, which
        ''' throws NotImplementedException.
        ''' </summary>
        Public Overrides ReadOnly Property Request As Web.HttpRequestBase
    End Class

    Private Shared Function Run(process As String, token As OBRIVIA.Configuration.Tokens.ConfToken, ParamArray nameValues As Object()) As ProcessManager.ProcessHelper
        ' Arguments are read in pairs: an even index holds the name and the next index its value.
        ' For example, ("Service", "googlecontacts") becomes one KeyValuePairs. An odd trailing
        ' element is dropped by the integer division.
        Dim params As KeyValuePairs() = Enumerable.Range(0, nameValues.Length \ 2).Select(Function(i) New KeyValuePairs(CStr(nameValues(2 * i)), nameValues(2 * i + 1))).ToArray()
        Dim ret As ProcessManager.ProcessHelper = New ProcessManager(process, token).run(Nothing, params, True)
        Assert.True(ret.Success, If(ret.LastException Is Nothing, process, ret.LastException.ToString()))
        Return ret
    End Function

    ''' <summary>The JSON that the page script hands to its function.</summary>
    Private Shared Function Shown(ret As ProcessManager.ProcessHelper) As JObject
        ' This takes the text after the first opening parenthesis, then strips trailing semicolons
        ' and then trailing closing parentheses. For example, f({"a":1}); becomes {"a":1}.
        Return JObject.Parse(ret.JSCode.Substring(ret.JSCode.IndexOf("("c) + 1).TrimEnd(";"c).TrimEnd(")"c))
    End Function

    ''' <summary>What the user's consent and 010's CalendarToken page do: a code for the consent address, swapped for
    ''' tokens that are stored under the service's account type, here already expired.</summary>
    Private Shared Sub Link(consentUrl As String, email As String, id As String, accountType As String)
        ' Redirects are turned off so the consent answer's Location header can be read instead of
        ' followed.
        Using client As New HttpClient(New HttpClientHandler With {.AllowAutoRedirect = False})
            ' The code comes back in the query of the Location header, together with the address
            ' it redirects to.
            Dim back As Uri = client.GetAsync(consentUrl & "&approve=1&login_hint=" & email).Result.Headers.Location
            Dim code As String = Web.HttpUtility.ParseQueryString(back.Query)("code")
            Dim form As New FormUrlEncodedContent(New Dictionary(Of String, String) From {
                {"grant_type", "authorization_code"}, {"code", code}, {"client_id", "backend-google"},
                {"client_secret", "backend-google-secret"}, {"redirect_uri", back.GetLeftPart(UriPartial.Path)}})
            ' The token address is the consent address without its query, with /authorize replaced
            ' by /token.
            Dim tokens As JObject = JObject.Parse(client.PostAsync(consentUrl.Split("?"c)(0).Replace("/authorize", "/token"), form).Result.Content.ReadAsStringAsync().Result)
            ' Setting ExpirationDate an hour in the past stores an access token that has already
            ' expired, so the next Google call has to refresh it.
            Database.Execute("INSERT INTO UserMailTokens (UserId, AccountTypeId, AccessToken, RefreshToken, Scopes, ExpirationDate) VALUES (@p0, @p1, @p2, @p3, @p4, @p5)",
                             id, accountType, CStr(tokens("access_token")), CStr(tokens("refresh_token")), CStr(tokens("scope")), Date.Now.AddHours(-1))
        End Using
    End Sub

    <Fact>
    Public Sub ALinkedUserSyncsContactsAndCalendarWithGoogle()
        Dim name As String = Database.Mark("g" & Guid.NewGuid().ToString("N").Substring(0, 8))
        Dim id As String = Database.Mark(Guid.NewGuid().ToString())
        Database.Execute("INSERT INTO AspNetUsers (Id, UserName, Email, SecurityStamp, CultureId) VALUES (@p0, @p1, @p2, 'x', 'en-US')", id, name, name & "@example.org")
        Dim token = OBRIVIA.Web.GlobalVars.CreateConfToken(name)
        Dim consents As New List(Of String)
        Dim expired As String
        ' The consent process is run under a current HTTP context for this user. The Finally block
        ' resets the context to admin so later tests don't run as this user.
        OBRIVIA.Web.HttpContextManager.SetCurrentContext(New AppContext(), name)
        Try
            For Each service As String In {"googlecontacts", "googlecalendar"}
                Dim script As String = Run("GoogleGetConsent", token, "Service", service).JSCode
                Assert.StartsWith("window.open('http://127.0.0.1:18600/oauth/google/authorize?client_id=backend-google&redirect_uri=http://127.0.0.1:8080/app/CalendarToken.aspx", script)
                ' The consent address is the text between the first pair of single quotes in the
                ' window.open script.
                consents.Add(script.Split("'"c)(1))
            Next
            Link(consents(0), name & "@example.org", id, "googlecontacts")
            Link(consents(1), name & "@example.org", id, "googlecalendar")
            ' The expired access token is kept so a later check can show that it was replaced.
            expired = CStr(Database.Scalar("SELECT AccessToken FROM UserMailTokens WHERE UserId = @p0 AND AccountTypeId = 'googlecontacts'", id))
            ' Once tokens are stored, GoogleGetConsent is expected to produce no script. The added
            ' empty string turns a Nothing JSCode into "" for the comparison.
            Assert.Equal("", Run("GoogleGetConsent", token, "Service", "googlecontacts").JSCode & "")
        Finally
            OBRIVIA.Web.HttpContextManager.SetCurrentContext(Nothing, "admin")
        End Try

        Dim person As New GoogleContact With {.names = New List(Of ContactName) From {New ContactName With {.givenName = "Eva", .familyName = "Soler"}},
                                              .emailAddresses = New List(Of EmailAddress) From {New EmailAddress With {.value = "eva@example.org"}}}
        Run("CreateContactsToGoogleApi", token, "ContactsRequest", New GoogleContactCreateRequest With {
            .contacts = New List(Of ContactPerson) From {New ContactPerson With {.contactPerson = person}}, .readMask = "names"}, "userId", id)
        ' After the create, exactly one contacts token row should hold a different access token
        ' with a future expiration, which shows the expired token was refreshed.
        Assert.Equal(1, CInt(Database.Scalar("SELECT COUNT(*) FROM UserMailTokens WHERE UserId = @p0 AND AccountTypeId = 'googlecontacts' AND AccessToken <> @p1 AND ExpirationDate > NOW()", id, expired)))
        Dim read As JToken = Shown(Run("GetGoogleContacts", token, "userId", id))("connections")(0)
        Assert.Equal("Soler", CStr(read("names")(0)("familyName")))
        Assert.Equal("eva@example.org", CStr(read("emailAddresses")(0)("value")))

        ' The change carries the etag read back and is keyed below by the contact's resourceName.
        Dim changed As New GoogleContact With {.etag = CStr(read("etag")), .names = New List(Of ContactName) From {New ContactName With {.givenName = "Eva", .familyName = "Puig"}}}
        Run("UpdateContactsToGoogleApi", token, "ContactsRequest", New GoogleContactUpdateRequest With {
            .contacts = New Dictionary(Of String, GoogleContact) From {{CStr(read("resourceName")), changed}}, .updateMask = "names"}, "userId", id)
        ' readFields limits the read to names, which is enough to see the new family name.
        Assert.Equal("Puig", CStr(Shown(Run("GetGoogleContacts", token, "userId", id, "readFields", "names"))("connections")(0)("names")(0)("familyName")))
        Run("DeleteContactsToGoogleApi", token, "ContactsToDelete", "{""resourceNames"": [""" & CStr(read("resourceName")) & """]}", "userId", id)
        ' After the delete, totalPeople is expected to be 0.
        Assert.Equal(0, CInt(Shown(Run("GetGoogleContacts", token, "userId", id))("totalPeople")))

        Dim meeting As New GoogleEvent With {.summary = "Budget review", .start = New StartEvent With {.dateTime = "2026-03-02 10:00"},
                                             .end = New EndEvent With {.dateTime = "2026-03-02 11:00"}}
        ' userId is empty here, yet the next check expects a calendar row stored for this user
        ' with the user's email as its CalendarId.
        Run("SendEventsToGoogleApi", token, "Events", New List(Of GoogleEvent) From {meeting}, "userId", "")
        Assert.Equal(name & "@example.org", CStr(Database.Scalar("SELECT CalendarId FROM UserGoogleCalendars WHERE UserId = @p0", id)))
        Dim calendar As ProcessManager.ProcessHelper = Run("GetGoogleCalendar", token, "userId", id)
        Assert.Equal("Budget review", CStr(Shown(calendar)("items")(0)("summary")))
        ' The start time was sent with a space separator and is expected back in ISO form, with T
        ' between date and time.
        Assert.Contains("""start"":{""dateTime"":""2026-03-02T10:00:00", calendar.JSCode)
        Dim removed As New GoogleEvent With {.id = CStr(Shown(calendar)("items")(0)("id"))}
        ' With isdelete set, the calendar is expected to end up empty, even though the list also
        ' holds an event that has no id.
        Run("SendEventsToGoogleApi", token, "Events", New List(Of GoogleEvent) From {removed, New GoogleEvent With {.summary = "Budget review",
            .start = New StartEvent With {.dateTime = "2026-03-02 10:00"}, .end = New EndEvent With {.dateTime = "2026-03-02 11:00"}}}, "userId", "", "isdelete", True)
        Assert.Empty(Shown(Run("GetGoogleCalendar", token, "userId", id))("items"))
    End Sub

End Class
