Imports OBRIVIA.Configuration

''' <summary>
''' The names and texts of the Google integration (Google.vb): Google's addresses, OAuth and request names, the token
''' and calendar SQL and procedure (database/004_google.sql), the batch body parts and the messages. Google's hosts are
''' read from the settings GoogleAuthUrl, GoogleTokenUrl, GooglePeopleUrl and GoogleApisUrl when they are set.
''' </summary>
Friend NotInheritable Class ConstGoogle

    ''' <summary>
    ''' The private constructor keeps the class from being instantiated, so its members are only
    ''' reached through the class name, as shared properties and constants.
    ''' </summary>
    Private Sub New()
    End Sub

    ''' <summary>
    ''' Returns the configured value when the key is present in Config.AppSettings and the given
    ''' Google address otherwise. Whether the key is present decides the choice; its value is not
    ''' inspected. The properties below call this on every get instead of caching the result in a
    ''' field.
    ''' </summary>
    Private Shared Function Setting(key As String, google As String) As String
        Return If(Config.AppSettings.Contains(key), Config.AppSettings(key).Value, google)
    End Function

#Region " Settings, connections and Google's addresses "
    Public Const Google_ClientID As String = "GoogleClientId"
    Public Const Google_ClientSecret As String = "GoogleClientSecret"
    Public Const ConnectionString As String = "ApplicationServices"
    Public Const ConnectionStringFentaVo As String = "DataConnectionString"
    ''' <summary>The application's page that the authorization code comes back to (010's CalendarToken).</summary>
    Public Const GoogleTokenEndPointPath As String = "/CalendarToken.aspx"

    ''' <summary>{0} client id, {1} redirect address, {2} response type, {3} scope, {4} access type, {5} prompt.</summary>
    Public Shared ReadOnly Property Google_Auth_Url_Format As String
        Get
            ' The configured or default host is followed by a fixed query template meant for
            ' String.Format with six arguments. The template inserts each argument verbatim, so
            ' the redirect address and scope must already be URL-encoded when they are passed in.
            Return Setting("GoogleAuthUrl", "https://accounts.google.com/o/oauth2/v2/auth") &
                "?client_id={0}&redirect_uri={1}&response_type={2}&scope={3}&access_type={4}&prompt={5}"
        End Get
    End Property

    Public Shared ReadOnly Property Google_Token_Url As String
        Get
            Return Setting("GoogleTokenUrl", "https://oauth2.googleapis.com/token")
        End Get
    End Property

    ''' <summary>The People API's base; a resource name (people/c…) follows it.</summary>
    Public Shared ReadOnly Property GoogleContactApi As String
        Get
            ' The resource paths below are appended straight after this value with no separator. A
            ' configured GooglePeopleUrl therefore needs its trailing slash, as the default has.
            Return Setting("GooglePeopleUrl", "https://people.googleapis.com/v1/")
        End Get
    End Property

    Public Shared ReadOnly Property ContactGetUrl As String
        Get
            Return GoogleContactApi & "people/me/connections"
        End Get
    End Property

    Public Shared ReadOnly Property UrlCreateListConnextCreateContactsBatchApi As String
        Get
            ' The colon form people:batchCreateContacts is a custom method on the people
            ' collection, not a path segment. It is joined to the same base as the update and
            ' delete batch addresses.
            Return GoogleContactApi & "people:batchCreateContacts"
        End Get
    End Property

    Public Shared ReadOnly Property UrlCreateUpdateBatchApi As String
        Get
            Return GoogleContactApi & "people:batchUpdateContacts"
        End Get
    End Property

    Public Shared ReadOnly Property UrlCreateDeleteBatchApi As String
        Get
            Return GoogleContactApi & "people:batchDeleteContacts"
        End Get
    End Property

    Public Shared ReadOnly Property GoogleCalendarApi As String
        Get
            ' GoogleApisUrl is shared by this property and the two below. Each appends its own
            ' path without a separator, so the setting must end with a slash.
            Return Setting("GoogleApisUrl", "https://www.googleapis.com/") & "calendar/v3/users/me/calendarList"
        End Get
    End Property

    ''' <summary>{0} calendar id.</summary>
    Public Shared ReadOnly Property UrlGetGoogleCalendar As String
        Get
            ' The calendar id is inserted into the path as given; nothing here escapes it.
            Return Setting("GoogleApisUrl", "https://www.googleapis.com/") & "calendar/v3/calendars/{0}/events"
        End Get
    End Property

    ''' <summary>The Calendar API's batch end point; the calendar goes in each part.</summary>
    Public Shared ReadOnly Property UrlGoogleEventsSend As String
        Get
            ' One request to this address carries many calendar operations in a single
            ' multipart/mixed body. The body is built from the constants in the calendar batch
            ' region, and its content type is UrlEncodedBatch.
            Return Setting("GoogleApisUrl", "https://www.googleapis.com/") & "batch/calendar/v3"
        End Get
    End Property

    ''' <summary>
    ''' Both scopes are fixed strings and do not follow the host settings, so pointing the hosts
    ''' elsewhere leaves the requested scopes unchanged.
    ''' </summary>
    Public Const GoogleContactsScope As String = "https://www.googleapis.com/auth/contacts"
    Public Const GoogleCalendarScope As String = "https://www.googleapis.com/auth/calendar"
#End Region

#Region " OAuth and requests "
    Public Const CodeText As String = "code"
    ''' <summary>
    ''' These two values fit the {4} access type and {5} prompt slots of Google_Auth_Url_Format.
    ''' </summary>
    Public Const Access_type_online As String = "online"
    Public Const Consent As String = "consent"
    Public Const ClientId As String = "client_id"
    Public Const ClientSecret As String = "client_secret"
    Public Const GranType As String = "grant_type"
    Public Const RefreshTokenText As String = "refresh_token"
    Public Const AccessToken As String = "access_token"
    Public Const ExpainInToken As String = "expires_in"
    Public Const ContentType As String = "Content-Type"
    ''' <summary>
    ''' UrlEncoded and FormUrlEncoded hold the same text. Callers may use either one.
    ''' </summary>
    Public Const UrlEncoded As String = "application/x-www-form-urlencoded"
    Public Const FormUrlEncoded As String = "application/x-www-form-urlencoded"
    Public Const application As String = "application/json"
    ''' <summary>The batch's content type, with the boundary of GoogleEventsApiPartLines.</summary>
    Public Const UrlEncodedBatch As String = "multipart/mixed; boundary=batch_elvavel"
    Public Const XGoog As String = "X-Goog-Upload-Content-Type"
    Public Const MultipartMixed As String = "multipart/mixed"
    Public Const Authorization As String = "Authorization"
    ''' <summary>
    ''' String.Format(FormatAccesToken, token) gives the Authorization header value "Bearer "
    ''' followed by the token.
    ''' </summary>
    Public Const FormatAccesToken As String = "Bearer {0}"
    Public Const GetText As String = "GET"
    Public Const Post As String = "POST"
    ''' <summary>What a parameter list never prints, so that its parameters are always added.</summary>
    Public Const EmptyParamsText As String = "[]"
    Public Const EmptyText As String = ""
    Public Const personFields As String = "personFields"
    ''' <summary>
    ''' This comma-separated list, with no spaces, is the value to send under the personFields name
    ''' on the line above.
    ''' </summary>
    Public Const DefaultPersonFields As String = "names,emailAddresses,phoneNumbers,addresses,organizations,biographies,birthdays,genders,nicknames,occupations"
    Public Const itemsList As String = "items"
    Public Const primaryvalue As String = "primary"
    Public Const idvalue As String = "id"
    ''' <summary>
    ''' The brackets let the keyword True serve as a member name. The value is the lowercase text,
    ''' not a Boolean.
    ''' </summary>
    Public Const [true] As String = "true"
#End Region

#Region " Tokens and calendars (database/010_accounts.sql, 004_google.sql) "
    ''' <summary>The account types are the services' own names (googlecontacts, googlecalendar), as 010 stores them.</summary>
    Public Const BaseToken As String = ""
    Public Const GoogleContactToken As String = "googlecontacts"
    Public Const GoogleCalendarToken As String = "googlecalendar"
    ''' <summary>The administrators' role (database/014_security.sql), which reaches every user's tokens.</summary>
    Public Const RolSuperId As String = "00000000-0000-0000-0000-000000000101"
    ''' <summary>
    ''' These names must match the @ placeholders in the SQL texts below, or the parameters will not
    ''' bind.
    ''' </summary>
    Public Const UserId As String = "@UserId"
    Public Const TokenTypeText As String = "@TokenType"
    Public Const calendarIdimp As String = "@calendarId"
    ''' <summary>
    ''' All three token queries share the same WHERE clause, so they read one row. That row is the
    ''' user's token of the given type whose MailAccountId is empty, which sets it apart from tokens
    ''' tied to a mail account.
    ''' </summary>
    Public Const ValueToken As String = "SELECT t.AccessToken FROM UserMailTokens t WHERE t.UserId = @UserId AND t.AccountTypeId = @TokenType AND t.MailAccountId = ''"
    ''' <summary>A token stored without expiry counts as expired.</summary>
    Public Const ValueExpirationDate As String = "SELECT COALESCE(t.ExpirationDate, '1900-01-01') FROM UserMailTokens t WHERE t.UserId = @UserId AND t.AccountTypeId = @TokenType AND t.MailAccountId = ''"
    ''' <summary>
    ''' The refresh token read here is what a renewal sends under refresh_token with client_id and
    ''' client_secret.
    ''' </summary>
    Public Const ValueRefreshToken As String = "SELECT t.RefreshToken FROM UserMailTokens t WHERE t.UserId = @UserId AND t.AccountTypeId = @TokenType AND t.MailAccountId = ''"
    Public Const ValueCalendarId As String = "SELECT c.CalendarId FROM UserGoogleCalendars c WHERE c.UserId = @UserId"
    ''' <summary>
    ''' The ON DUPLICATE KEY UPDATE clause makes this an upsert. A write that collides with an
    ''' existing key replaces CalendarId with the new value instead of failing.
    ''' </summary>
    Public Const WriteCalendarId As String = "INSERT INTO UserGoogleCalendars (UserId, CalendarId) VALUES (@UserId, @calendarId) ON DUPLICATE KEY UPDATE CalendarId = VALUES(CalendarId)"
    Public Const usp_write_googletoken As String = "usp_write_googletoken"
    ''' <summary>
    ''' The column and parameter names of the token row, for the usp_write_googletoken procedure and
    ''' for reading its fields. ServiceText maps to the Scopes column.
    ''' </summary>
    Public Const UserIdField As String = "UserId"
    Public Const TokenTypeField As String = "AccountTypeId"
    Public Const AccessTokenField As String = "AccessToken"
    Public Const RefreshTokenField As String = "RefreshToken"
    Public Const ServiceText As String = "Scopes"
    Public Const ExpirationDateToken As String = "ExpirationDate"
    Public Const ExternalAccountIdToken As String = "MailAccountId"
#End Region

#Region " Page script "
    ''' <summary>
    ''' Joined as WindowOpen &amp; url &amp; Authentication_google, these produce window.open('url',
    ''' 'Authentication_google'); the second argument names the window, so a later call can reuse
    ''' it.
    ''' </summary>
    Public Const WindowOpen As String = "window.open('"
    Public Const Authentication_google As String = "', 'Authentication_google');"
    ''' <summary>
    ''' Each function-name prefix is followed by its arguments and closed with clouseFentaVo, giving
    ''' text such as elvavelFentaVo_Calendar(args);.
    ''' </summary>
    Public Const elvavelFentaVo_Contactos As String = "elvavelFentaVo_Contactos("
    Public Const elvavelFentaVo_Calendar As String = "elvavelFentaVo_Calendar("
    Public Const clouseFentaVo As String = ");"
#End Region

#Region " Calendar batch body (multipart/mixed, boundary batch_elvavel) "
    Public Const SaltoLinea As String = vbCrLf
    ''' <summary>
    ''' Each part starts with this delimiter line, which is two dashes and the boundary from
    ''' UrlEncodedBatch.
    ''' </summary>
    Public Const GoogleEventsApiPartLines As String = "--batch_elvavel" & vbCrLf
    ''' <summary>{0} part number, {1} calendar id.</summary>
    Public Const GoogleEventsApiPartContentId As String = "Content-Type: application/http" & vbCrLf & "Content-ID: <item{0}:{1}>" & vbCrLf
    ''' <summary>
    ''' Each of the three request lines takes the calendar id as {0}; PATCH and DELETE also take the
    ''' event id as {1}. Each line ends with CRLF so the part headers can follow directly.
    ''' </summary>
    Public Const GoogleEventsApiPartPost As String = "POST /calendar/v3/calendars/{0}/events" & vbCrLf
    Public Const GoogleEventsApiPartPatch As String = "PATCH /calendar/v3/calendars/{0}/events/{1}" & vbCrLf
    Public Const GoogleEventsApiPartDeleteItem As String = "DELETE /calendar/v3/calendars/{0}/events/{1}" & vbCrLf
    ''' <summary>
    ''' The double CRLF ends the embedded request's headers with a blank line, so the JSON that
    ''' follows is read as the body. The PATCH version is the same text.
    ''' </summary>
    Public Const GoogleEventsApiPartContentType As String = "Content-Type: application/json" & vbCrLf & vbCrLf
    Public Const GoogleEventsApiPartContentTypePatch As String = "Content-Type: application/json" & vbCrLf & vbCrLf
    ''' <summary>
    ''' When this passes through String.Format, only the format string is parsed for braces. The
    ''' JSON event supplied as {0} keeps its own braces without escaping.
    ''' </summary>
    Public Const GoogleEventsApiPartGoogleEventObj As String = "{0}" & vbCrLf
    ''' <summary>
    ''' The closing delimiter has two dashes after the boundary and marks the end of the whole body,
    ''' so it comes only once, after the last part.
    ''' </summary>
    Public Const GoogleEventsApiPartFinal As String = "--batch_elvavel--"
    ''' <summary>
    ''' The 'T' is a literal separator, and zzz writes the UTC offset as a signed hours:minutes
    ''' value. The result is an RFC 3339 timestamp that carries its own offset.
    ''' </summary>
    Public Const GoogleEventsApiPartDateFormat As String = "yyyy-MM-dd'T'HH:mm:sszzz"
    ''' <summary>
    ''' These braces are Char constants rather than strings, so they are never parsed as format
    ''' placeholders.
    ''' </summary>
    Public Const charStarText As Char = "{"c
    Public Const charStopText As Char = "}"c
#End Region

#Region " Contact XML sections "
    ''' <summary>
    ''' String.Format(SectionTextProp, "name", "x") gives &lt;gd:name&gt;x&lt;/gd:name&gt;.
    ''' SectionTextTextLabel takes a separate closing name as {2}, so the opening tag can carry
    ''' attributes; SectionFormatPropink joins two values inside the element.
    ''' </summary>
    Public Const SectionTextProp As String = "<gd:{0}>{1}</gd:{0}>"
    Public Const SectionTextTextLabel As String = "<gd:{0}>{1}</gd:{2}>"
    Public Const SectionFormatPropink As String = "<gd:{0}>{1}{2}</gd:{3}>"
    Public Const organizationgetThis As String = "organization"
    Public Const organizationproperty As String = "name"
    ''' <summary>
    ''' The value text is placed into the XML sections as given, so a bare &amp; in it has to become
    ''' &amp;amp; beforehand.
    ''' </summary>
    Public Const ampersandUrl As String = "&"
    Public Const ampersandText As String = "&amp;"
#End Region

#Region " Messages "
    ''' <summary>
    ''' Fixed user-facing messages for the contact and calendar operations. They are plain strings
    ''' with no format placeholders.
    ''' </summary>
    Public Const AtLeastOneMessage As String = "At least one contact is needed."
    Public Const AtLeastMessage As String = "At least one event is needed."
    Public Const errorWriteToken As String = "The renewed Google token could not be stored."
    Public Const UnlinkGoodleCalendarSorry As String = "Google did not renew the access; link the Google account again."
    Public Const SynchronizeText As String = "The Google account is not linked yet; link it first."
    Public Const NoAccesToCalendar As String = "Only the user or an administrator may use this Google account."
    Public Const errormesageExMessage As String = "The Google token could not be read."
#End Region

End Class
