Imports System.Web.Mvc
Imports MailKit
Imports OBRIVIA.Controlers.UI
Imports OBRIVIA.Web

''' <summary>The jobs of 010's MailController (UI.Mail) on mailboxes of the IMAP stand-in (stubs/imap.py, 127.0.0.1:18643).</summary>
Public Class WebmailControllerTests
    Inherits SignedInTest

    ''' <summary>
    ''' This is the base of the local OAuth route. It serves both the consent redirect and the token
    ''' endpoint that the account's endpoint row names.
    ''' </summary>
    Private Const Stand As String = "http://127.0.0.1:18600/oauth/microsoft/"

    ''' <summary>A signed-in user of the test's own whose mail account is on the IMAP stand-in (with a token endpoint when endpoint is given).</summary>
    Private Shared Function NewMailUser(ByRef userId As String, Optional endpoint As String = Nothing) As String
        Dim name As String = Database.Mark("wm" & Guid.NewGuid().ToString("N").Substring(0, 8))
        userId = Database.Mark(Guid.NewGuid().ToString())
        Database.Execute("INSERT INTO MailAccounts (MailAccountId, Account, UserName, VisibleName, PopImapHost, PopImapPort, MailPassword, MailAccountEndpointId) VALUES (@p0, @p1, @p1, 'Webmail', '127.0.0.1', 18643, 'pw', @p2)",
                         name, name & "@example.org", endpoint)
        Database.Execute("INSERT INTO AspNetUsers (Id, UserName, Email, SecurityStamp, CultureId) VALUES (@p0, @p1, @p2, 'x', 'en-US')", userId, name, name & "@example.org")
        Database.Execute("INSERT INTO UserSettings (UserId, MailAccountId) VALUES (@p0, @p1)", userId, name)
        ' Signing in makes every MailController created afterwards act for this user.
        SignIn(name)
        Return name
    End Function

    ''' <summary>Puts a mail from sender into the inbox of the stand-in's user (password pw), as a mail server receives it.</summary>
    Private Shared Function PutMail(user As String, sender As String, subject As String, Optional seen As Boolean = False) As String
        Dim m As New MimeKit.MimeMessage()
        m.From.Add(MimeKit.MailboxAddress.Parse(sender))
        m.To.Add(MimeKit.MailboxAddress.Parse(user & "@example.org"))
        m.Subject = subject
        m.Body = New MimeKit.TextPart("plain") With {.Text = "Text of " & subject}
        Using c As New MailKit.Net.Imap.ImapClient()
            ' This connection uses plain text without TLS, matching the local IMAP server.
            c.Connect("127.0.0.1", 18643, MailKit.Security.SecureSocketOptions.None)
            c.Authenticate(user & "@example.org", "pw")
            ' Appending straight to the inbox sets the Seen flag only when seen is True, which
            ' lets tests mix read and unread mails.
            c.Inbox.Append(m, If(seen, MessageFlags.Seen, MessageFlags.None))
        End Using
        ' The returned MessageId is later wrapped in angle brackets to fetch the mail.
        Return m.MessageId
    End Function

    <Fact>
    Public Sub FoldersAndBadgeCountTheUnreadMailsOfTheMailbox()
        Dim id As String = Nothing
        Dim user As String = NewMailUser(id)
        PutMail(user, "ann@example.org", "One")
        PutMail(user, "ann@example.org", "Two", seen:=True)
        Dim c As New MailController()
        Assert.False(Data(Of OBRIVIA.UI.Mail.MailConfig)(c.GetMailConfig("Mail", "Home", "", "")).NeedsToken)
        Dim inbox = Data(Of List(Of OBRIVIA.UI.Mail.MailFolder))(c.GetMailFolders()).Single(Function(f) f.Folder = "INBOX")
        ' Two mails are in the inbox, and one is unread because the second was stored as Seen.
        Assert.Equal({2, 1}, {inbox.Count, inbox.Unread})
        Assert.Equal(1, Data(Of Integer)(c.GetMailBadgeValue()))
    End Sub

    <Fact>
    Public Sub HeadersPageAndMailsContinueFromTheLastUidWithTheFilters()
        Dim id As String = Nothing
        Dim user As String = NewMailUser(id)
        For i As Integer = 1 To 3
            PutMail(user, "ann@example.org", "Invoice " & i)
        Next
        PutMail(user, "bob@example.org", "Lunch")
        Dim c As New MailController()
        ' The filter "ann@" keeps three of the four mails. Newest first, page 0 of size 2 holds
        ' Invoice 3 and Invoice 2, so page 1 holds only Invoice 1.
        Dim page = Data(Of OBRIVIA.UI.Mail.MailHeaderPage)(c.GetMailHeaders(1, 2, "inbox", False, "ann@"))
        Assert.Equal(3, page.Total)
        Assert.Equal({"Invoice 1"}, page.Headers.Select(Function(h) h.Subject))
        ' A start uid of 0 begins at the newest mail, and the lowercase "invoice" is expected to
        ' match the subjects.
        Dim first = Data(Of List(Of OBRIVIA.UI.Mail.MailHeader))(c.GetMails(0, 2, "inbox", False, "", "invoice"))
        Assert.Equal({"Invoice 3", "Invoice 2"}, first.Select(Function(h) h.Subject))
        ' Passing the last uid received continues the listing after it.
        Dim more = Data(Of List(Of OBRIVIA.UI.Mail.MailHeader))(c.GetMails(first.Last().Uid, 2, "inbox", False, "", "invoice"))
        Assert.Equal({"Invoice 1"}, more.Select(Function(h) h.Subject))
    End Sub

    <Fact>
    Public Sub GetMailReadsItAndMarksItReadDownloadLeavesMailsUnread()
        Dim id As String = Nothing
        Dim user As String = NewMailUser(id)
        Dim messageId As String = PutMail(user, "ann@example.org", "Report")
        Dim c As New MailController()
        Dim downloaded = Data(Of List(Of OBRIVIA.UI.Mail.MailMessage))(c.DownloadMails("INBOX", 10))
        Assert.Contains("Text of Report", downloaded.Single().Body)
        ' Downloading returns the bodies but leaves the mail unread, so the badge stays at 1.
        Assert.Equal(1, Data(Of Integer)(c.GetMailBadgeValue()))
        Dim mail = Data(Of OBRIVIA.UI.Mail.MailMessage)(c.GetMail("<" & messageId & ">", "text"))
        Assert.Equal("Text of Report", mail.Body.Trim())
        ' Opening the mail with GetMail marks it read, so the badge drops to 0.
        Assert.Equal(0, Data(Of Integer)(c.GetMailBadgeValue()))
    End Sub

    <Fact>
    Public Sub AnExpiredTokenIsRenewedAtTheEndpointAndOpensTheMailbox()
        Dim endpoint As String = Database.Mark("e" & Guid.NewGuid().ToString("N").Substring(0, 8))
        ' The {tenant} placeholder in TokenEndpoint, with TenantId tenant1, yields Stand &
        ' "tenant1/oauth2/v2.0/token".
        Database.Execute("INSERT INTO MailAccountEndpoints (MailAccountEndpointId, AccountTypeId, TokenEndpoint, TenantId, ClientId, ClientSecret, Scopes, TokenType) VALUES (@p0, 'M', @p1, 'tenant1', 'mailclient', 'secret', 'IMAP.AccessAsUser.All offline_access', @p0)",
                         endpoint, Stand & "{tenant}/oauth2/v2.0/token")
        Dim id As String = Nothing
        Dim user As String = NewMailUser(id, endpoint)
        Dim c As New MailController()
        Assert.False(Data(Of Boolean)(c.checkMailToken()))
        Assert.False(Data(Of OBRIVIA.UI.Mail.MailConfig)(c.GetMailConfig("Mail", "Home", "", "")).HasToken)
        ' The consent the user gave through MailToken.aspx: a token of the stand-in's Microsoft route, stored expired.
        Dim refresh As String
        ' Automatic redirects are off so the Location header of the authorize response, which
        ' carries the code, can be read.
        Using http As New System.Net.Http.HttpClient(New System.Net.Http.HttpClientHandler With {.AllowAutoRedirect = False})
            Dim back = http.GetAsync(Stand & "tenant1/oauth2/v2.0/authorize?response_type=code&client_id=mailclient&redirect_uri=http://app/MailToken.aspx&login_hint=" & user & "@example.org").Result
            Dim code As String = System.Web.HttpUtility.ParseQueryString(back.Headers.Location.Query)("code")
            Dim answer As String = http.PostAsync(Stand & "tenant1/oauth2/v2.0/token", New System.Net.Http.FormUrlEncodedContent(New Dictionary(Of String, String) From {
                {"grant_type", "authorization_code"}, {"code", code}, {"client_id", "mailclient"}, {"client_secret", "secret"}, {"redirect_uri", "http://app/MailToken.aspx"}})).Result.Content.ReadAsStringAsync().Result
            refresh = Newtonsoft.Json.Linq.JObject.Parse(answer)("refresh_token").ToString()
        End Using
        ' The access token 'old' expired five minutes ago, so a token check must renew it with the
        ' stored refresh token.
        Database.Execute("INSERT INTO UserMailTokens (UserId, AccountTypeId, MailAccountId, AccessToken, RefreshToken, ExpirationDate) VALUES (@p0, @p1, @p2, 'old', @p3, @p4)",
                         id, endpoint, user, refresh, Date.Now.AddMinutes(-5))
        Assert.True(Data(Of Boolean)(c.checkMailToken()))
        Assert.True(CDate(Database.Scalar("SELECT ExpirationDate FROM UserMailTokens WHERE UserId = @p0", id)) > Date.Now)
        ' The renewed token must open the mailbox, which holds no mails, so the badge is 0.
        Assert.Equal(0, Data(Of Integer)(c.GetMailBadgeValue()))
        Dim renewed As Object = Database.Scalar("SELECT AccessToken FROM UserMailTokens WHERE UserId = @p0", id)
        ' refreshMailToken renews even a valid token, so the stored access token changes again.
        Assert.True(Data(Of Boolean)(c.refreshMailToken()))
        Assert.NotEqual(renewed, Database.Scalar("SELECT AccessToken FROM UserMailTokens WHERE UserId = @p0", id))
    End Sub

End Class
