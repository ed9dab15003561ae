Imports MailKit
Imports MailKit.Net.Imap
Imports MailKit.Search
Imports MimeKit
Imports Newtonsoft.Json
Imports OBRIVIA.Exceptions
Imports OBRIVIA.Utilities.General
Imports OBRIVIA.Web

Namespace UI

    ''' <summary>
    ''' The webmail of the signed-in user: the mailbox of the user's mail account (UserSecurity.EmailAccountSettings)
    ''' read over IMAP (PopImapHost, PopImapPort, UseSSL / UseTLS / UseSTARTTLS). An account with a token endpoint
    ''' (MailAccountEndpointId: Microsoft or Google) signs in with the user's OAuth token of the account (XOAUTH2), which
    ''' MailToken.aspx stores and this class renews; any other with UserName (else Account) and MailPassword.
    ''' </summary>
    Public NotInheritable Class Mail

        Private Sub New()
        End Sub

        ''' <summary>What the webmail module shows first: the account and whether it needs (and holds) a token.</summary>
        Public Class MailConfig
            Public ModuleName As String
            Public MailAccountId As String
            Public Account As String
            Public VisibleName As String
            Public NeedsToken As Boolean
            Public HasToken As Boolean
        End Class

        ''' <summary>A folder of the mailbox: its full name (what the other calls take), name, mails and unread mails.</summary>
        Public Class MailFolder
            Public Folder As String
            Public Name As String
            Public Count As Integer
            Public Unread As Integer
        End Class

        ''' <summary>The header of a mail.</summary>
        Public Class MailHeader
            Public Uid As Long
            Public MessageId As String
            Public Folder As String
            Public From As String
            Public [To] As String
            Public Subject As String
            Public MailDate As Date
            Public Seen As Boolean
            Public Size As Long
        End Class

        ''' <summary>A page of headers: the number of mails that match and the headers of the page, newest first.</summary>
        Public Class MailHeaderPage
            Public Total As Integer
            Public Page As Integer
            Public Headers As New List(Of MailHeader)
        End Class

        ''' <summary>A whole mail: its header, copies, body (as the mode asks) and the names of its attachments.</summary>
        Public Class MailMessage
            Inherits MailHeader
            Public Cc As String
            Public Body As String
            Public Attachments As New List(Of String)
        End Class

        ''' <summary>The account of the module ModuleName, and the state of the user's token of it.</summary>
        Public Shared Function GetMailConfig(ModuleName As String, PageName As String, ObjectName As String, ObjectWhere As String) As MailConfig
            Dim account As Security.EmailAccount = UserAccount()
            Dim needsToken As Boolean = Not Util.IsBlank(account.MailAccountEndpointId)
            Return New MailConfig With {.ModuleName = ModuleName, .MailAccountId = account.MailAccountId, .Account = account.Account,
                                        .VisibleName = account.VisibleName, .NeedsToken = needsToken,
                                        .HasToken = Not needsToken OrElse checkMailToken(account, GlobalVars.ConfToken.UserSecurity.UserId)}
        End Function

        ''' <summary>Every folder of the mailbox with its counts.</summary>
        Public Shared Function GetMailFolders() As List(Of MailFolder)
            Return WithMailbox(UserAccount(),
                Function(client)
                    Dim folders As New List(Of MailFolder)
                    For Each f As IMailFolder In client.GetFolders(client.PersonalNamespaces(0))
                        If f.Attributes.HasFlag(FolderAttributes.NonExistent) OrElse f.Attributes.HasFlag(FolderAttributes.NoSelect) Then Continue For
                        f.Status(StatusItems.Count Or StatusItems.Unread)
                        folders.Add(New MailFolder With {.Folder = f.FullName, .Name = f.Name, .Count = f.Count, .Unread = f.Unread})
                    Next
                    Return folders
                End Function)
        End Function

        ''' <summary>
        ''' The headers of the PageSize newest mails of Folder that match the filters and are older than the mail Uid (0:
        ''' from the newest), newest first; the client asks again with the last Uid for the next ones.
        ''' </summary>
        Public Shared Function GetMails(Uid As Long, PageSize As Integer, Folder As String, Seen As Boolean, MailAddress As String, Subject As String, Body As String, MailDateMin As Object, MailDateMax As Object) As List(Of MailHeader)
            Return WithMailbox(UserAccount(),
                Function(client)
                    Dim f As IMailFolder = OpenFolder(client, Folder, FolderAccess.ReadOnly)
                    Dim uids As IEnumerable(Of UniqueId) = f.Search(Filter(Seen, MailAddress, Subject, Body, MailDateMin, MailDateMax)).OrderByDescending(Function(u) u.Id)
                    If Uid > 0 Then uids = uids.Where(Function(u) u.Id < Uid)
                    Return Headers(f, uids.Take(PageSize).ToList())
                End Function)
        End Function

        ''' <summary>The page Page (from 0) of PageSize headers of the mails of Folder that match the filters, newest first.</summary>
        Public Shared Function GetMailHeaders(Page As Integer, PageSize As Integer, Folder As String, Seen As Boolean, MailAddress As String, Subject As String, Body As String, MailDateMin As Object, MailDateMax As Object) As MailHeaderPage
            Return WithMailbox(UserAccount(),
                Function(client)
                    Dim f As IMailFolder = OpenFolder(client, Folder, FolderAccess.ReadOnly)
                    Dim uids As List(Of UniqueId) = f.Search(Filter(Seen, MailAddress, Subject, Body, MailDateMin, MailDateMax)).OrderByDescending(Function(u) u.Id).ToList()
                    Dim result As New MailHeaderPage With {.Total = uids.Count, .Page = Page}
                    result.Headers = Headers(f, uids.Skip(Page * PageSize).Take(PageSize).ToList())
                    Return result
                End Function)
        End Function

        ''' <summary>
        ''' The PageSize newest mails of Folder whole (bodies in HTML), of the account Account (Nothing: the user's),
        ''' without marking them read.
        ''' </summary>
        Public Shared Function DownloadMails(Folder As String, PageSize As Integer, Account As Security.EmailAccount) As List(Of MailMessage)
            Return WithMailbox(If(Account, UserAccount()),
                Function(client)
                    Dim f As IMailFolder = OpenFolder(client, Folder, FolderAccess.ReadOnly)
                    Return f.Search(SearchQuery.All).OrderByDescending(Function(u) u.Id).Take(PageSize).
                        Select(Function(u) Message(f, u, f.GetMessage(u), "html")).ToList()
                End Function)
        End Function

        ''' <summary>
        ''' The mail whose Message-ID is MessageId (looked for in the inbox, then in the other folders), marked read. Mode:
        ''' "text" its plain text, "source" its whole MIME source, else its HTML (the plain text when it has none).
        ''' </summary>
        Public Shared Function GetMail(MessageId As String, Mode As String) As MailMessage
            Return WithMailbox(UserAccount(),
                Function(client)
                    Dim folders As New List(Of IMailFolder) From {client.Inbox}
                    folders.AddRange(client.GetFolders(client.PersonalNamespaces(0)).Where(Function(x) x.FullName <> client.Inbox.FullName AndAlso
                                                                                             Not x.Attributes.HasFlag(FolderAttributes.NoSelect)))
                    For Each f As IMailFolder In folders
                        f.Open(FolderAccess.ReadWrite)
                        Dim found As IList(Of UniqueId) = f.Search(SearchQuery.HeaderContains("Message-ID", MessageId.Trim("<"c, ">"c)))
                        If found.Count = 0 Then Continue For
                        Dim mail As MailMessage = Message(f, found(0), f.GetMessage(found(0)), Mode)
                        f.AddFlags(found(0), MessageFlags.Seen, True)
                        mail.Seen = True
                        Return mail
                    Next
                    Throw New LocalizedException(New ArgumentException("No mail " & MessageId, NameOf(MessageId)))
                End Function)
        End Function

        ''' <summary>The number of unread mails of Folder (blank: the inbox).</summary>
        Public Shared Function GetMailBadgeValue(Folder As String) As Integer
            Return WithMailbox(UserAccount(),
                Function(client)
                    Dim f As IMailFolder = If(Util.IsBlank(Folder), client.Inbox, client.GetFolder(Folder))
                    f.Status(StatusItems.Unread)
                    Return f.Unread
                End Function)
        End Function

        ''' <summary>
        ''' Renews the token of the user UserId of EmailAccount with the stored refresh token at the account's token
        ''' endpoint and stores the new one; True once renewed. No token, or the endpoint refuses: LocalizedException.
        ''' </summary>
        Public Shared Function refreshMailToken(EmailAccount As Security.EmailAccount, UserId As String) As Boolean
            If Util.IsBlank(NoBlankAccount(EmailAccount).MailAccountEndpointId) Then Throw New LocalizedException(New InvalidOperationException("The mail account " & EmailAccount.MailAccountId & " signs in without a token."))
            Dim stored As DataRow = StoredToken(EmailAccount, UserId)
            If stored Is Nothing OrElse Util.IsBlank(stored("RefreshToken")) Then Throw New LocalizedException(New InvalidOperationException("The user holds no token of the mail account " & EmailAccount.MailAccountId))
            RenewToken(EmailAccount, UserId, stored("RefreshToken").ToString())
            Return True
        End Function

        ''' <summary>
        ''' True when the user UserId can open the mailbox of EmailAccount: the account needs no token, or the user's token
        ''' is in force (an expired one is renewed); False when there is none or it can't be renewed (sign in again).
        ''' </summary>
        Public Shared Function checkMailToken(EmailAccount As Security.EmailAccount, UserId As String) As Boolean
            If Util.IsBlank(NoBlankAccount(EmailAccount).MailAccountEndpointId) Then Return True
            Return AccessToken(EmailAccount, UserId) IsNot Nothing
        End Function

        ''' <summary>The signed-in user's mail account; LocalizedException when the user has none.</summary>
        Private Shared Function UserAccount() As Security.EmailAccount
            Return NoBlankAccount(GlobalVars.ConfToken.UserSecurity.EmailAccountSettings)
        End Function

        Private Shared Function NoBlankAccount(account As Security.EmailAccount) As Security.EmailAccount
            If account Is Nothing Then Throw New LocalizedException(New InvalidOperationException("The user has no mail account."))
            Return account
        End Function

        ''' <summary>Runs work on the mailbox of account, signed in; failures of the mail server come as LocalizedException.</summary>
        Private Shared Function WithMailbox(Of T)(account As Security.EmailAccount, work As Func(Of ImapClient, T)) As T
            Try
                Using client As New ImapClient()
                    client.Connect(account.PopImapHost, account.PopImapPort,
                                   If(account.UseSSL, MailKit.Security.SecureSocketOptions.SslOnConnect,
                                      If(account.UseTLS OrElse account.UseSTARTTLS, MailKit.Security.SecureSocketOptions.StartTls, MailKit.Security.SecureSocketOptions.None)))
                    Dim user As String = If(Util.IsBlank(account.UserName), account.Account, account.UserName)
                    If Util.IsBlank(account.MailAccountEndpointId) Then
                        client.Authenticate(user, account.MailPassword)
                    Else
                        Dim token As String = AccessToken(account, GlobalVars.ConfToken.UserSecurity.UserId)
                        If token Is Nothing Then Throw New LocalizedException(New InvalidOperationException("Sign in to the mail account " & account.Account & " first."))
                        client.Authenticate(New MailKit.Security.SaslMechanismOAuth2(user, token))
                    End If
                    Dim result As T = work(client)
                    client.Disconnect(True)
                    Return result
                End Using
            Catch ex As Exception When Not TypeOf ex Is LocalizedException
                Throw New LocalizedException(ex)
            End Try
        End Function

        ''' <summary>Folder (blank or "inbox": the inbox) opened.</summary>
        Private Shared Function OpenFolder(client As ImapClient, Folder As String, access As FolderAccess) As IMailFolder
            Dim f As IMailFolder = If(Util.IsBlank(Folder) OrElse String.Equals(Folder, "inbox", StringComparison.OrdinalIgnoreCase), client.Inbox, client.GetFolder(Folder))
            f.Open(access)
            Return f
        End Function

        ''' <summary>The search of the filters: seen mails only, an address among From, To and Cc, words of the subject and body, a date range.</summary>
        Private Shared Function Filter(Seen As Boolean, MailAddress As String, Subject As String, Body As String, MailDateMin As Object, MailDateMax As Object) As SearchQuery
            Dim query As SearchQuery = SearchQuery.All
            If Seen Then query = query.And(SearchQuery.Seen)
            If Not Util.IsBlank(MailAddress) Then query = query.And(SearchQuery.FromContains(MailAddress).Or(SearchQuery.ToContains(MailAddress)).Or(SearchQuery.CcContains(MailAddress)))
            If Not Util.IsBlank(Subject) Then query = query.And(SearchQuery.SubjectContains(Subject))
            If Not Util.IsBlank(Body) Then query = query.And(SearchQuery.BodyContains(Body))
            Dim dateMin As Date? = ToDate(MailDateMin), dateMax As Date? = ToDate(MailDateMax)
            If dateMin.HasValue Then query = query.And(SearchQuery.DeliveredAfter(dateMin.Value))
            If dateMax.HasValue Then query = query.And(SearchQuery.DeliveredBefore(dateMax.Value.AddDays(1)))
            Return query
        End Function

        ''' <summary>The day of a date filter: a date or its text (ISO); Nothing when blank, or the empty Object the model binder makes when none is sent.</summary>
        Private Shared Function ToDate(value As Object) As Date?
            If TypeOf value Is String() Then value = CType(value, String()).FirstOrDefault()
            If TypeOf value Is Date Then Return CDate(value).Date
            If TypeOf value Is String AndAlso Not Util.IsBlank(value) Then Return Date.Parse(value.ToString(), System.Globalization.CultureInfo.InvariantCulture).Date
            Return Nothing
        End Function

        ''' <summary>The headers of the mails uids of the open folder f, in the order of uids.</summary>
        Private Shared Function Headers(f As IMailFolder, uids As IList(Of UniqueId)) As List(Of MailHeader)
            If uids.Count = 0 Then Return New List(Of MailHeader)
            Dim summaries As IList(Of IMessageSummary) = f.Fetch(uids, MessageSummaryItems.UniqueId Or MessageSummaryItems.Envelope Or MessageSummaryItems.Flags Or
                                                                       MessageSummaryItems.InternalDate Or MessageSummaryItems.Size)
            Return uids.Select(Function(u) summaries.First(Function(s) s.UniqueId = u)).Select(
                Function(s) New MailHeader With {.Uid = s.UniqueId.Id, .MessageId = s.Envelope.MessageId, .Folder = f.FullName,
                                                 .From = s.Envelope.From.ToString(), .To = s.Envelope.To.ToString(), .Subject = s.Envelope.Subject,
                                                 .MailDate = If(s.Envelope.Date, s.InternalDate.Value).LocalDateTime,
                                                 .Seen = s.Flags.Value.HasFlag(MessageFlags.Seen), .Size = s.Size.GetValueOrDefault()}).ToList()
        End Function

        ''' <summary>The mail uid of the folder f, whose MIME message is m, with the body of Mode.</summary>
        Private Shared Function Message(f As IMailFolder, uid As UniqueId, m As MimeMessage, Mode As String) As MailMessage
            Dim body As String
            Select Case If(Mode, "").ToLowerInvariant()
                Case "text"
                    body = If(m.TextBody, "")
                Case "source"
                    body = m.ToString()
                Case Else
                    body = If(m.HtmlBody, "<pre>" & System.Web.HttpUtility.HtmlEncode(If(m.TextBody, "")) & "</pre>")
            End Select
            Return New MailMessage With {.Uid = uid.Id, .MessageId = m.MessageId, .Folder = f.FullName, .From = m.From.ToString(), .To = m.To.ToString(),
                                         .Cc = m.Cc.ToString(), .Subject = m.Subject, .MailDate = m.Date.LocalDateTime, .Body = body,
                                         .Attachments = m.Attachments.Select(Function(a) If(a.ContentDisposition?.FileName, a.ContentType.Name)).ToList()}
        End Function

        ''' <summary>The user's stored token row of the account (AccessToken, RefreshToken, ExpirationDate); Nothing when none.</summary>
        Private Shared Function StoredToken(account As Security.EmailAccount, UserId As String) As DataRow
            Dim info As Mails.Processes.MailHelper = Mails.Processes.getMailUserInfo(account.MailAccountId)
            Dim dm As New Data.DataManager(Global.Resources.StringTable.CachedText23())
            Try
                Dim found As DataTable = dm.DataTable("SELECT t.AccessToken, t.RefreshToken, t.ExpirationDate FROM UserMailTokens t WHERE t.UserId = @UserId AND t.AccountTypeId = @AccountTypeId AND t.MailAccountId = @MailAccountId",
                                                      New List(Of System.Data.Common.DbParameter) From {dm.Parameter("@UserId", UserId), dm.Parameter("@AccountTypeId", info.TokenType), dm.Parameter("@MailAccountId", account.MailAccountId)})
                If dm.LastException IsNot Nothing Then Throw dm.LastException
                Return If(found.Rows.Count = 0, Nothing, found.Rows(0))
            Finally
                dm.Close()
            End Try
        End Function

        ''' <summary>The user's access token of the account in force, renewed when it has expired; Nothing when there is none or it can't be renewed.</summary>
        Private Shared Function AccessToken(account As Security.EmailAccount, UserId As String) As String
            Dim stored As DataRow = StoredToken(account, UserId)
            If stored Is Nothing Then Return Nothing
            If Not IsDBNull(stored("ExpirationDate")) AndAlso CDate(stored("ExpirationDate")) > Date.Now Then Return stored("AccessToken").ToString()
            If Util.IsBlank(stored("RefreshToken")) Then Return Nothing
            Try
                Return RenewToken(account, UserId, stored("RefreshToken").ToString())
            Catch ex As LocalizedException
                Return Nothing
            End Try
        End Function

        ''' <summary>Asks the account's token endpoint (as MailToken.aspx does for the first token) for a new token with refreshToken and stores it.</summary>
        Private Shared Function RenewToken(account As Security.EmailAccount, UserId As String, refreshToken As String) As String
            Dim info As Mails.Processes.MailHelper = Mails.Processes.getMailUserInfo(account.MailAccountId)
            If info.AccountTypeId = "M" Then info.TokenEndpoint = info.TokenEndpoint.Replace("{tenant}", info.TenantId)
            Dim request As New RestSharp.RestRequest(RestSharp.Method.POST)
            request.AddParameter("client_id", info.ClientId)
            request.AddParameter("client_secret", info.ClientSecret)
            request.AddParameter("refresh_token", refreshToken)
            request.AddParameter("grant_type", "refresh_token")
            If info.AccountTypeId = "M" Then request.AddParameter("scope", info.Scopes)
            Dim response As RestSharp.IRestResponse = New RestSharp.RestClient(info.TokenEndpoint).Execute(request)
            Dim answer = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(If(response.Content, ""))
            If answer Is Nothing OrElse Not answer.ContainsKey(Mails.fnControls.ConstAccessToken) Then
                Throw New LocalizedException(New InvalidOperationException("The token could not be renewed: " &
                    If(answer IsNot Nothing AndAlso answer.ContainsKey(Mails.fnControls.ConstError_Description), answer(Mails.fnControls.ConstError_Description).ToString(), response.ErrorMessage)))
            End If
            Dim parms As New BaseCollection
            parms.Add("UserId", UserId)
            parms.Add("AccountTypeId", info.TokenType)
            parms.Add("AccessToken", answer(Mails.fnControls.ConstAccessToken).ToString())
            parms.Add("RefreshToken", If(answer.ContainsKey(Mails.fnControls.ConstRefresh_Token), answer(Mails.fnControls.ConstRefresh_Token).ToString(), DBNull.Value))
            parms.Add("Scopes", If(answer.ContainsKey(Mails.fnControls.ConstScopes), answer(Mails.fnControls.ConstScopes).ToString(), DBNull.Value))
            parms.Add("ExpirationDate", Date.Now.AddSeconds(CDbl(answer(Mails.fnControls.ConstExpires_In))))
            parms.Add("MailAccountId", account.MailAccountId)
            Dim dm As New Data.DataManager(Global.Resources.StringTable.CachedText23())
            Try
                If Not dm.ExecuteStored(Mails.sqlHelper.StUser_Mail_SaveToken, parms) Then Throw New LocalizedException(dm.LastException)
            Finally
                dm.Close()
            End Try
            Return answer(Mails.fnControls.ConstAccessToken).ToString()
        End Function

    End Class

End Namespace
