Imports OBRIVIA.Configuration.Tokens
Imports OBRIVIA.Objects
Imports OBRIVIA.Processing
Imports OBRIVIA.Utilities.General

''' <summary>The in-house processes of 004 (CronProcesses, VCard, Vcalendar), run by name as the scheduler runs them.</summary>
Public Class QueueTests
    Inherits ProgramTest

    ''' <summary>
    ''' Runs the named process with an admin token and fails the test as soon as the process reports
    ''' failure. The failure message is the process's last exception, so its cause shows in the test
    ''' output. The build test expects a failure, so it calls ProcessManager itself instead.
    ''' </summary>
    Private Shared Function Run(process As String, entity As IEntity, ParamArray params As KeyValuePairs()) As ProcessManager.ProcessHelper
        Dim ret As ProcessManager.ProcessHelper = New ProcessManager(process, OBRIVIA.Web.GlobalVars.CreateConfToken("admin")).run(entity, params, True)
        Assert.True(ret.Success, If(ret.LastException Is Nothing, "", ret.LastException.ToString()))
        Return ret
    End Function

    ''' <summary>
    ''' Appending SELECT LAST_INSERT_ID() to the insert makes both statements run in one Scalar
    ''' call. The id read back is therefore the one this insert generated, which MySQL keeps per
    ''' connection.
    ''' </summary>
    Private Shared Function NewRow(sql As String, ParamArray values As Object()) As Integer
        Return CInt(Database.Scalar(sql & "; SELECT LAST_INSERT_ID()", values))
    End Function

    <Fact>
    Public Sub SendMailsSendsTheQueueAndMarksEachMail()
        ' Every address, subject and file name below carries this tag. That lets each assertion
        ' find only this run's rows and mails among whatever else the queue and the mail server
        ' already hold.
        Dim tag As String = Database.Mark(Guid.NewGuid().ToString("N").Substring(0, 8))
        ' A real file on disk backs the first mail's attachment. The second mail points at a path
        ' that does not exist.
        Dim file As String = IO.Path.Combine(IO.Path.GetTempPath(), "att" & tag & ".txt")
        IO.File.WriteAllText(file, "attached")
        ' This mail is expected to go out. It has an alias, a Cc address, an HTML body and the
        ' temporary file as its attachment.
        Dim sent As Integer = NewRow("INSERT INTO Mails (Sender, AliasMailFrom, SendTo, SendCc, Subject, TextHtml) VALUES ('from@example.org', 'Office', @p0, @p1, @p2, '<p>Body</p>')",
                                     "to" & tag & "@example.org", "cc" & tag & "@example.org", "Queued " & tag)
        Database.Execute("INSERT INTO MailAttachments (IdMail, AttPath, AttName) VALUES (@p0, @p1, @p2)", sent, file, "report" & tag & ".txt")
        ' This mail is expected to fail. Its only attachment path does not exist.
        Dim failed As Integer = NewRow("INSERT INTO Mails (Sender, SendTo, Subject) VALUES ('from@example.org', 'x@example.org', @p0)", "Broken " & tag)
        Database.Execute("INSERT INTO MailAttachments (IdMail, AttPath, AttName) VALUES (@p0, @p1, 'lost.txt')", failed, "/nonexistent/lost" & tag & ".txt")
        ' SendMails gets no entity; it works only from what is queued in Mails.
        Run("SendMails", Nothing)
        ' Received is given the subject. A Nothing result means no such mail arrived, which is
        ' what the last assertion expects for the broken mail.
        Dim mail As String = MailTests.Received("Queued " & tag)
        Assert.NotNull(mail)
        Assert.Contains("cc" & tag & "@example.org", mail)
        Assert.Contains("report" & tag & ".txt", mail)
        ' The good mail must end in state 2 and the broken one in state 3, with its SendError
        ' naming the missing path. One failing mail therefore does not keep the other from being
        ' sent and marked.
        Assert.Equal(2, CInt(Database.Scalar("SELECT State FROM Mails WHERE MailId = @p0", sent)))
        Assert.Equal(3, CInt(Database.Scalar("SELECT State FROM Mails WHERE MailId = @p0", failed)))
        Assert.Contains("lost" & tag, CStr(Database.Scalar("SELECT SendError FROM Mails WHERE MailId = @p0", failed)))
        ' The broken mail must not reach the server at all, not even without its attachment.
        Assert.Null(MailTests.Received("Broken " & tag))
    End Sub

    <Fact>
    Public Sub SendSmsSendsTheQueueToTheGatewayAndMarksEachMessage()
        Dim tag As String = Database.Mark(Guid.NewGuid().ToString("N").Substring(0, 8))
        ' Random.Next excludes its upper bound, so the number falls in 600000000 to 699999998. A
        ' number unique to this run lets the gateway's message list be filtered down to this
        ' test's message.
        Dim mobile As String = "+34" & (New Random().Next(600000000, 699999999)).ToString()
        Dim sent As Integer = NewRow("INSERT INTO Sms (Mobile, SmsText) VALUES (@p0, @p1)", mobile, "Code " & tag)
        ' 'no number' is not a phone number. The gateway is expected to refuse it with an error
        ' containing 400, and the row must then end in state 3.
        Dim failed As Integer = NewRow("INSERT INTO Sms (Mobile, SmsText) VALUES ('no number', @p0)", "Lost " & tag)
        Run("SendSms", Nothing)
        Assert.Equal(2, CInt(Database.Scalar("SELECT State FROM Sms WHERE SmsId = @p0", sent)))
        Assert.Equal(3, CInt(Database.Scalar("SELECT State FROM Sms WHERE SmsId = @p0", failed)))
        Assert.Contains("400", CStr(Database.Scalar("SELECT SendError FROM Sms WHERE SmsId = @p0", failed)))
        Using client As New Net.WebClient()
            ' The gateway is asked directly for what it kept: the configured SmsServiceUrl with
            ' /send replaced by /messages, filtered by the number. The number is escaped because a
            ' bare + in a query string reads as a space.
            Dim kept As String = client.DownloadString(OBRIVIA.Config.AppSettings("SmsServiceUrl").Value.Replace("/send", "/messages") & "?to=" & Uri.EscapeDataString(mobile))
            Assert.Contains("Code " & tag, kept)
        End Using
    End Sub

    <Fact>
    Public Sub BuildMailAndNoticesFillsTheQueuesFromEachTemplate()
        Dim tag As String = Database.Mark(Guid.NewGuid().ToString("N").Substring(0, 8))
        ' A document version named d plus the tag, which the template's Documents column refers
        ' to. The built mail must attach its file, keeping the full path but named
        ' report<tag>.txt, without the v1_ before the file name.
        Database.Execute("INSERT INTO DocumentVersions (IdDocuVer, DocName) VALUES (@p0, @p1)", "/tmp/v1_report" & tag & ".txt", "d" & tag)
        ' The mail query shared by two templates, with {0} filled by String.Format as Built or
        ' Undone. SendTo lists two addresses with a space after the ';', and the queued mail must
        ' store them without that space.
        Dim mail As String = "SELECT 'from@example.org' AS Sender, 'a" & tag & "@example.org; b@example.org' AS SendTo, '{0} " & tag & "' AS Subject, '<p>Hi</p>' AS TextHtml, 'd" & tag & "' AS Documents"
        ' Three templates go in one insert. The tag one has mail, CheckStatus, notice and SMS
        ' queries. The n one has an empty DbBol and empty queries. The u one has a valid mail
        ' query, but its CheckStatus updates a table that does not exist.
        Database.Execute("INSERT INTO MailPlantillas (PlantillaId, DbBol, DtEntryMail, CheckStatus, DtEntryNotice, DtEntrySms) VALUES (@p0, 'DataConnectionString', @p1, @p2, @p3, @p4), " &
                         "(@p5, '', '', '', '', ''), (@p6, 'DataConnectionString', @p7, 'UPDATE NoSuchTable SET x = 1', '', '')",
                         tag, String.Format(mail, "Built"), "UPDATE MailPlantillas SET Description = 'done' WHERE PlantillaId = '" & tag & "'",
                         "SELECT 'all' AS NotDest, 'info' AS NotType, '' AS Observaciones, 'Notice " & tag & "' AS NotMessage, '' AS Href, 0 AS NotCheck, '' AS Target, 'u1" & tag & ";u2" & tag & "' AS IdUser",
                         "SELECT '+34600000000' AS Mobile, 'Sms " & tag & "' AS SmsText", "n" & tag, "u" & tag, String.Format(mail, "Undone"))
        ' All three templates are picked up, because each PlantillaId ends with the tag.
        Dim templates As New EntityCollection("MailPlantillas", "PlantillaId LIKE '%" & tag & "'", OBRIVIA.Web.GlobalVars.CreateConfToken("admin"))
        Dim ret As ProcessManager.ProcessHelper = New ProcessManager("BuildMailAndNotices", OBRIVIA.Web.GlobalVars.CreateConfToken("admin")).run(templates, Nothing, True)
        ' The run as a whole must fail, with its last exception naming the n template, while the
        ' assertions below show the tag template was still fully processed.
        Assert.False(ret.Success)
        Assert.Contains("n" & tag, ret.LastException.Message)
        ' The built mail must be queued in state 1.
        Assert.Equal("a" & tag & "@example.org;b@example.org", Database.Scalar("SELECT SendTo FROM Mails WHERE Subject = @p0 AND State = 1", "Built " & tag))
        Assert.Equal("/tmp/v1_report" & tag & ".txt", Database.Scalar("SELECT a.AttPath FROM MailAttachments a JOIN Mails m ON m.MailId = a.IdMail WHERE a.AttName = @p0", "report" & tag & ".txt"))
        ' Exactly one attachment row must exist, so the document is attached once.
        Assert.Equal(1L, CLng(Database.Scalar("SELECT COUNT(*) FROM MailAttachments WHERE AttName = @p0", "report" & tag & ".txt")))
        ' The u template's mail is not kept, because its CheckStatus statement fails.
        Assert.Equal(0L, CLng(Database.Scalar("SELECT COUNT(*) FROM Mails WHERE Subject = @p0", "Undone " & tag)))
        ' The notice must be published (NotPubDate set). The IdUser column lists two users
        ' separated by ';', and each must get a NoticeUsers row.
        Dim notice As Object = Database.Scalar("SELECT NotIdent FROM Notices WHERE NotMessage = @p0 AND NotPubDate IS NOT NULL", "Notice " & tag)
        Assert.Equal(2L, CLng(Database.Scalar("SELECT COUNT(*) FROM NoticeUsers WHERE NotIdent = @p0 AND IdUser IN (@p1, @p2)", notice, "u1" & tag, "u2" & tag)))
        Assert.Equal(1L, CLng(Database.Scalar("SELECT COUNT(*) FROM Sms WHERE SmsText = @p0 AND State = 1", "Sms " & tag)))
        ' The tag template's CheckStatus statement ran, setting its Description to done.
        Assert.Equal("done", Database.Scalar("SELECT Description FROM MailPlantillas WHERE PlantillaId = @p0", tag))
    End Sub

    ''' <summary>The body of the mail's part whose headers hold header (quoted-printable soft line breaks joined).</summary>
    Private Shared Function Part(mail As String, header As String) As String
        ' The search starts at the first occurrence of header, so the header must appear in the
        ' mail. If it does not, IndexOf gives -1 and Substring throws.
        Dim body As String = mail.Substring(mail.IndexOf(header, StringComparison.Ordinal))
        ' The first blank line (CRLF CRLF, 4 characters) ends the part's headers, so the body
        ' starts right after it.
        body = body.Substring(body.IndexOf(vbCrLf & vbCrLf, StringComparison.Ordinal) + 4)
        ' The body ends where the next MIME boundary line (CRLF followed by --) begins.
        ' Quoted-printable soft breaks (= at the end of a line) are then removed, so wrapped text
        ' reads as one line.
        Return body.Substring(0, body.IndexOf(vbCrLf & "--", StringComparison.Ordinal)).Replace("=" & vbCrLf, "")
    End Function

    ''' <summary>A new object (as ObjectsTests makes it) with one row, Name 'Ann', and the data view view of its Id, Name and columns.</summary>
    Private Shared Function NewObjectWithView(view As String, columns As String) As EntityObject
        Dim t As String = ObjectsTests.NewObject()
        Database.Execute("INSERT INTO " & t & " (Name) VALUES ('Ann')")
        Database.Execute("INSERT INTO ConfigObjectViews (ObjectName, ViewName, `SQL`) VALUES (@p0, @p1, @p2)", t, view, "SELECT Id, Name, " & columns & " FROM " & t)
        ' The objects configuration is cached. Dropping its key makes the new view row be read on
        ' the next use.
        OBRIVIA.Caching.MyCache.RemoveItem(OBRIVIA.Globalization.Localization.ObjectsConfigCacheKey)
        Return New EntityObject(t, "Name = 'Ann'", OBRIVIA.Web.GlobalVars.CreateConfToken("admin"))
    End Function

    <Fact>
    Public Sub EnviaVcardMailsTheContactAsACard()
        Dim item As EntityObject = NewObjectWithView("Vcard_Record_SQL_Select", "'Doe' AS Last_name, 'Acme' AS Company, 'Chief' AS Job_title, 'Main St 1' AS Address, " &
                                                     "'28001' AS Zip, 'Madrid' AS City, 'Spain' AS Country_name, '911' AS Phone, '600' AS Mobile, '' AS Fax, 'ann@example.org' AS Email, '' AS Home_Page, '' AS Task_Guid")
        ' The recipient is passed in the email parameter and built from item.Name, so Received
        ' finds only this test's mail.
        Run("Envia_Vcard", item, New KeyValuePairs("email", item.Name & "@example.org"))
        Dim mail As String = MailTests.Received(item.Name & "@example.org")
        Assert.Contains("Ann Doe", mail)
        ' The vcf attachment is base64 wrapped over several lines. Its line breaks are removed
        ' before decoding, and the bytes are read as UTF-8.
        Dim card As String = System.Text.Encoding.UTF8.GetString(Convert.FromBase64String(Part(mail, "filename=vCardBook.vcf").Replace(vbCrLf, "")))
        Assert.Contains("FN:Ann Doe", card)
        Assert.Contains("EMAIL;TYPE=INTERNET,PREF:ann@example.org", card)
        ' ADR keeps the vCard field order: post office box and extended address (both empty),
        ' street, city, region (empty), postal code, country.
        Assert.Contains("ADR;TYPE=INTL,PARCEL,HOME:;;Main St 1;Madrid;;28001;Spain", card)
        ' The CRLF after the header makes it match only the text/plain part's own header line.
        ' That part must carry no HTML tags.
        Assert.DoesNotContain("<p>", Part(mail, "content-type: text/plain" & vbCrLf))
    End Sub

    <Fact>
    Public Sub EnviaVcalendarMailsTheTaskAsAMeetingRequest()
        Dim item As EntityObject = NewObjectWithView("Tasks_Record_Vcalendar_select", "TIMESTAMP('2027-01-02 10:00:00') AS Task_Date, TIMESTAMP('2027-01-02 11:30:00') AS Task_End_Date, " &
                                                     "'Room 1' AS Task_Location, 'Boss' AS Task_Organizer_Name, 'boss@example.org' AS Task_Organizer_Email, 'Plan' AS Task_Summary, 'Review' AS Task_Subject, 'g1' AS Task_Guid")
        Run("Envia_Vcalendar", item, New KeyValuePairs("email", item.Name & "@example.org"))
        Dim mail As String = MailTests.Received(item.Name & "@example.org")
        Assert.Contains("Subject: Review", mail)
        Assert.Contains("invite.ics", mail)
        Dim calendar As String = Part(mail, "text/calendar")
        ' The view's times are local. DTSTART must be that instant in UTC with a Z suffix; for
        ' example, 10:00 local at UTC+1 gives 20270102T090000Z.
        Assert.Contains("DTSTART:" & New Date(2027, 1, 2, 10, 0, 0, DateTimeKind.Local).ToUniversalTime().ToString("yyyyMMddTHHmmssZ"), calendar)
        Assert.Contains("ORGANIZER;CN=Boss:mailto:boss@example.org", calendar)
        Assert.Contains("ATTENDEE;PARTSTAT=ACCEPTED;CN=" & item.Name & "@example.org", calendar)
        ' The UID is the task's guid wrapped in braces.
        Assert.Contains("UID:{g1}", calendar)
    End Sub

End Class
