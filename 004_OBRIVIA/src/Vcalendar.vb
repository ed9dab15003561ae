''' <summary>
''' Builds and mails a meeting invitation for one attendee. The constructor stores the event data.
''' Send assembles a message with plain-text, HTML and text/calendar alternate views plus an .ics
''' attachment, and BodyText, BodyHTML and VCalendarBody each render one of those parts from the
''' same stored fields. Sender and SMTP settings come from the logged-in user's mail account when
''' one is available, otherwise from the smtp section of the application configuration.
''' VCalendarBody fills in a missing UID on its first call and stores it, so the later call in the
''' same Send reuses it. Envia_Vcalendar sends one invitation per row of a data view, and
''' CalcReminderDate turns a reminder moment into an alarm trigger line spelled in days, hours and
''' minutes.
''' </summary>
Public Class Vcalendar

    Private dtStartDate As DateTime
    Private dtEndDate As DateTime
    Private strLocation As String
    Private strOrganizerName As String
    Private strOrganizerEmail As String
    Private strSummary As String
    Private strSubject As String
    Private strAttendeeEmail As String
    ''' <summary>
    ''' Event UID; when blank, VCalendarBody replaces it with a new GUID and keeps it, so the
    ''' calendar view and the generated .ics attachment carry the same UID.
    ''' </summary>
    Private strGuid As String
    Private Body As String
    ''' <summary>
    ''' Chooses between the full labelled HTML body and a single paragraph holding only Body.
    ''' </summary>
    Private bDefaultBodyText As Boolean
    ''' <summary>
    ''' Path of a file that Send attaches in place of the generated invite.ics; when blank, the
    ''' calendar text itself is attached.
    ''' </summary>
    Public attachmentFile As String
    ''' <summary>
    ''' When set, VCalendarBody adds a VALARM block to the event.
    ''' </summary>
    Private showReminder As Boolean
    ''' <summary>
    ''' Moment the alarm should fire; its distance in minutes from dtStartDate becomes the trigger.
    ''' </summary>
    Private ReminderDate As DateTime

    Public Sub New(aStartDate As DateTime, aEnddate As DateTime, aLocation As String, _
                   aOrganizerName As String, aOrganizerEmail As String, aSummary As String, _
                   aSubject As String, aAttendeeEmail As String, aguid As String, Optional aBody As String = "", _
                   Optional aReminder As Boolean = False, _
                   Optional aDefaultBodyText As Boolean = True, _
                   Optional aReminderDate As Object = Nothing)

        ' The smtp section is read here only to supply the configured sender address when
        ' organizer and attendee match.
        Dim OSection As System.Net.Configuration.SmtpSection = System.Configuration.ConfigurationManager.GetSection("system.net/mailSettings/smtp")

        dtStartDate = aStartDate
        dtEndDate = aEnddate
        strLocation = aLocation
        strOrganizerName = aOrganizerName
        ' When organizer and attendee are the same address, the configured From address takes the
        ' organizer's place, both in the ORGANIZER line and as the sender.
        If aOrganizerEmail = aAttendeeEmail Then
            strOrganizerEmail = OSection.From
        Else
            strOrganizerEmail = aOrganizerEmail
        End If

        strSummary = aSummary
        strSubject = aSubject
        strAttendeeEmail = aAttendeeEmail
        strGuid = aguid
        ' An empty body falls back to the summary, so every rendering carries some descriptive
        ' text.
        If aBody = "" Then
            Body = aSummary
        Else
            Body = aBody
        End If
        showReminder = aReminder
        ' Without a reminder date the current time is used, so the trigger then measures from now
        ' to the start; for a start two hours away that gives TRIGGER:-PT120M.
        ReminderDate = IIf(aReminderDate Is Nothing, Date.Now, aReminderDate)
        bDefaultBodyText = aDefaultBodyText
    End Sub
    ''' <summary>
    ''' Sends the invitation to strAttendeeEmail over SMTP. Any failure, from configuration lookup
    ''' to the send itself, is rethrown as InvalidOperationException carrying only the original
    ''' message.
    ''' </summary>
    Public Sub Send()
        Try
            Dim OSection As System.Net.Configuration.SmtpSection = System.Configuration.ConfigurationManager.GetSection("system.net/mailSettings/smtp")
            Dim oConf As OBRIVIA.Security.EmailAccount = Nothing
            ' The logged-in user's own mail account, when present, overrides both the sender
            ' address and the SMTP host settings below.
            If OBRIVIA.Web.GlobalVars.IsLoggedIn AndAlso Not Utilities.General.Util.IsBlank(OBRIVIA.Web.GlobalVars.ConfToken) Then
                oConf = OBRIVIA.Web.GlobalVars.ConfToken.UserSecurity.EmailAccountSettings
            End If
            Dim UserAccount As String = OSection.From
            If oConf IsNot Nothing Then
                UserAccount = oConf.Account
            End If

            Dim plainText As New Net.Mime.ContentType("text/plain")
            Dim html As New Net.Mime.ContentType("text/html")
            Dim calendarType As New Net.Mime.ContentType("text/calendar")

            ' A blank organizer becomes the sending account, which also feeds the ORGANIZER line
            ' of the calendar text built later.
            If Utilities.General.Util.IsBlank(Me.strOrganizerEmail) Then
                Me.strOrganizerEmail = UserAccount
            End If
            Dim mailMsg As Net.Mail.MailMessage
            ' When organizer and attendee coincide, the sending account is the sender instead of
            ' the organizer address.
            If Me.strOrganizerEmail = Me.strAttendeeEmail Then
                mailMsg = New Net.Mail.MailMessage(UserAccount, Me.strAttendeeEmail, Me.strSubject, Me.Body)
            Else
                mailMsg = New Net.Mail.MailMessage(Me.strOrganizerEmail, Me.strAttendeeEmail, Me.strSubject, Me.Body)
            End If


            ' Marks the calendar view's content type as a VEVENT component named invite.ics.
            calendarType.Parameters.Add("component", "VEVENT")


            calendarType.Parameters.Add("name", "invite.ics")

            ' Views are added as plain text, then HTML, then calendar; in a multipart/alternative
            ' message the later parts are the richer ones a client prefers.
            Dim plainView As Net.Mail.AlternateView = Net.Mail.AlternateView.CreateAlternateViewFromString(Me.BodyText(), plainText)
            mailMsg.AlternateViews.Add(plainView)

            Dim HtmlView As Net.Mail.AlternateView = Net.Mail.AlternateView.CreateAlternateViewFromString(Me.BodyHTML(), html)
            mailMsg.AlternateViews.Add(HtmlView)

            Dim calView As Net.Mail.AlternateView = Net.Mail.AlternateView.CreateAlternateViewFromString(Me.VCalendarBody(), calendarType)
            ' Seven-bit transfer encoding leaves the calendar lines unencoded, which relies on the
            ' rendered text staying within ASCII.
            calView.TransferEncoding = Net.Mime.TransferEncoding.SevenBit
            mailMsg.AlternateViews.Add(calView)
            Dim SmtpM As Net.Mail.SmtpClient
            ' Either the caller's file or a second copy of the generated calendar text is
            ' attached; this second VCalendarBody call reuses the UID fixed by the first.
            If Not Utilities.General.Util.IsBlank(attachmentFile) Then
                Dim attachment As Net.Mail.Attachment = New Net.Mail.Attachment(attachmentFile)
                mailMsg.Attachments.Add(attachment)
            Else

                mailMsg.Attachments.Add(Net.Mail.Attachment.CreateAttachmentFromString(Me.VCalendarBody(), "invite.ics"))
            End If

            mailMsg.Subject = strSubject

            SmtpM = New Net.Mail.SmtpClient
            ' With a user account, the host, credentials, port, SSL flag and the From address with
            ' display name all come from it. Otherwise SmtpClient keeps the settings it read from
            ' configuration.
            If oConf IsNot Nothing Then
                SmtpM.Host = oConf.SMTPHost
                SmtpM.Credentials = New System.Net.NetworkCredential(oConf.UserName, oConf.MailPassword)
                SmtpM.Port = oConf.SMTPPort
                SmtpM.EnableSsl = oConf.UseSSL
                mailMsg.From = New System.Net.Mail.MailAddress(oConf.Account, oConf.VisibleName)
            End If
            ' The message and client are disposed even when sending fails, before the outer
            ' handler wraps the error.
            Try
                SmtpM.Send(mailMsg)
            Finally
                mailMsg.Dispose()
                SmtpM.Dispose()
            End Try
        Catch ex As Exception
            Throw New InvalidOperationException(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Plain-text rendering: translated labels, each followed by its value on its own line, then a
    ''' blank line and Body. Start and end use the current culture's long date and time formats, and
    ''' the time zone shown is the running process's standard zone name.
    ''' </summary>
    Public Function BodyText() As String

        Dim oTranslator As New OBRIVIA.Localization.Translator
        Return String.Format(oTranslator.Translate("_vcalendar_Subject_text_", Localization.eTranslation_Areas.project) & " {0}" & vbCrLf & _
                             oTranslator.Translate("_vcalendar_Organizer_text_", Localization.eTranslation_Areas.project) & " {1}" & vbCrLf & _
                             oTranslator.Translate("_vcalendar_From_text_", Localization.eTranslation_Areas.project) & " {2}" & vbCrLf & _
                             oTranslator.Translate("_vcalendar_To_text_", Localization.eTranslation_Areas.project) & " {3}" & vbCrLf & _
                             oTranslator.Translate("_vcalendar_TimeZone_text_", Localization.eTranslation_Areas.project) & " {4}" & vbCrLf & _
                             oTranslator.Translate("Task_Location", Localization.eTranslation_Areas.project) & " {5}" & vbCrLf & vbCrLf & "{6}", _
                             Me.strSubject, _
                             Me.strOrganizerName, _
                             Me.dtStartDate.ToLongDateString & " " & Me.dtStartDate.ToLongTimeString, _
                             Me.dtEndDate.ToLongDateString & " " & Me.dtEndDate.ToLongTimeString, _
                             TimeZone.CurrentTimeZone.StandardName, _
                             Me.strLocation, _
                             Me.Body)
    End Function

    ''' <summary>
    ''' With bDefaultBodyText set, renders Body first, then labelled paragraphs for organizer,
    ''' start, end, time zone and location, a break, and strSubject last. Otherwise returns only
    ''' Body in one paragraph.
    ''' </summary>
    Public Function BodyHTML() As String
        Dim ReturnValue As String

        Dim oTranslator As New OBRIVIA.Localization.Translator
        If bDefaultBodyText Then
            ReturnValue = String.Format("<p>{0} </p>" & _
                                        "<p>" & oTranslator.Translate("_vcalendar_Organizer_text_", Localization.eTranslation_Areas.project) & " {1} </p>" & _
                                        "<p>" & oTranslator.Translate("_vcalendar_From_text_", Localization.eTranslation_Areas.project) & " {2} </p>" & _
                                        "<p>" & oTranslator.Translate("_vcalendar_To_text_", Localization.eTranslation_Areas.project) & " {3} </p>" & _
                                        "<p>" & oTranslator.Translate("_vcalendar_TimeZone_text_", Localization.eTranslation_Areas.project) & " {4} </p>" & _
                                        "<p>" & oTranslator.Translate("Task_Location", Localization.eTranslation_Areas.project) & " {5} </p>" & _
                                        "<br />" & _
                                        "<p>{7} </p> " _
                                        , _
                                         Me.Body, _
                                         Me.strOrganizerName, _
                                         Me.dtStartDate.ToLongDateString & " " & Me.dtStartDate.ToLongTimeString, _
                                         Me.dtEndDate.ToLongDateString & " " & Me.dtEndDate.ToLongTimeString, _
                                         TimeZone.CurrentTimeZone.StandardName, _
                                         Me.strLocation, _
                                         Me.Body, _
                                         Me.strSubject)
        Else
            ReturnValue = String.Format("<p>{0} </p>", _
                                        Me.Body)
        End If
        Return ReturnValue
    End Function
    ''' <summary>
    ''' Builds the iCalendar text as a METHOD:REQUEST holding one VEVENT, with CRLF line ends. Both
    ''' branches share the same template and the same first ten arguments.
    ''' </summary>
    Public Function VCalendarBody() As String
        Dim ReturnValue As String
        Dim ReminderTrigger As String = ""
        Dim minutes As Integer = 0
        ' Whole minutes between start and reminder, with the sign then dropped: a reminder at
        ' 09:45 for a 10:00 start gives -15 and TRIGGER:-PT15M. The alarm therefore always
        ' precedes the start by the absolute distance.
        minutes = DateDiff(DateInterval.Minute, Me.dtStartDate, Me.ReminderDate)
        ReminderTrigger = "TRIGGER:-PT" & Math.Abs(minutes) & "M"
        ' A missing UID is generated once and stored, so repeated calls return the same UID.
        If Utilities.General.Util.IsBlank(Me.strGuid) Then
            Me.strGuid = System.Guid.NewGuid.ToString
        End If
        ' Only this branch emits a VALARM; apart from that block the two templates are identical.
        If Me.showReminder Then
            ' Times are converted to UTC and written as yyyyMMddTHHmmssZ, where T and Z are
            ' literal characters. CRLFs in summary and subject become the two-character \n escape,
            ' keeping each property on one line. The UID is wrapped in braces, the attendee
            ' address serves as both CN and mailto, and DTSTAMP is the moment of rendering.
            ReturnValue = String.Format("BEGIN:VCALENDAR" & vbCrLf & _
                  "PRODID:-//ELNEZA//NONSGML v1.0//EN" & vbCrLf & _
                                         "VERSION:2.0" & vbCrLf & _
                                         "CALSCALE:GREGORIAN" & vbCrLf & _
                                         "METHOD:REQUEST" & vbCrLf & _
                                         "BEGIN:VEVENT" & vbCrLf & _
                                         "DTSTART:{0}" & vbCrLf & _
                                         "DTEND:{1}" & vbCrLf & _
                                         "LOCATION:{2}" & vbCrLf & _
                                         "ORGANIZER;CN={3}:mailto:{4}" & vbCrLf & _
                                         "UID:{5}" & vbCrLf & _
                                         "DESCRIPTION:{6}\n\n" & vbCrLf & _
                                         "URL;VALUE=URI:" & vbCrLf & _
                                         "SUMMARY:{7}" & vbCrLf & _
                                         "CLASS:PUBLIC" & vbCrLf & _
                                         "PRIORITY:5" & vbCrLf & _
                                         "DTSTAMP:{8}" & vbCrLf & _
                                         "TRANSP:OPAQUE" & vbCrLf & _
                                         "STATUS:CONFIRMED" & vbCrLf & _
                                         "SEQUENCE:0" & vbCrLf & _
                                         "ATTENDEE;PARTSTAT=ACCEPTED;CN={9}:mailto:{9}" & vbCrLf & _
                                         "BEGIN:VALARM" & vbCrLf & _
                                         "ACTION:DISPLAY" & vbCrLf & _
                                         "DESCRIPTION:REMINDER" & vbCrLf & _
                                         "{10}" & vbCrLf & _
                                         "END:VALARM" & vbCrLf & _
                                         "END:VEVENT" & vbCrLf & _
                                         "END:VCALENDAR" _
                                         , _
                                         Me.dtStartDate.ToUniversalTime.ToString("yyyyMMddTHHmmssZ"), _
                                         Me.dtEndDate.ToUniversalTime.ToString("yyyyMMddTHHmmssZ"), _
                                         Me.strLocation, _
                                         Me.strOrganizerName, _
                                         Me.strOrganizerEmail, _
                                         "{" & Me.strGuid & "}", _
                                         Me.strSummary.Replace(vbCrLf, "\n"), _
                                         Me.strSubject.Replace(vbCrLf, "\n"), _
                                         Now.ToUniversalTime.ToString("yyyyMMddTHHmmssZ"), _
                                         Me.strAttendeeEmail, _
                                         ReminderTrigger)
        Else
            ' The same event without an alarm, so the trigger computed above is not used.
            ReturnValue = String.Format("BEGIN:VCALENDAR" & vbCrLf & _
                                          "PRODID:-//ELNEZA//NONSGML v1.0//EN" & vbCrLf & _
                                          "VERSION:2.0" & vbCrLf & _
                                          "CALSCALE:GREGORIAN" & vbCrLf & _
                                          "METHOD:REQUEST" & vbCrLf & _
                                          "BEGIN:VEVENT" & vbCrLf & _
                                          "DTSTART:{0}" & vbCrLf & _
                                          "DTEND:{1}" & vbCrLf & _
                                          "LOCATION:{2}" & vbCrLf & _
                                          "ORGANIZER;CN={3}:mailto:{4}" & vbCrLf & _
                                          "UID:{5}" & vbCrLf & _
                                          "DESCRIPTION:{6}\n\n" & vbCrLf & _
                                          "URL;VALUE=URI:" & vbCrLf & _
                                          "SUMMARY:{7}" & vbCrLf & _
                                          "CLASS:PUBLIC" & vbCrLf & _
                                          "PRIORITY:5" & vbCrLf & _
                                          "DTSTAMP:{8}" & vbCrLf & _
                                          "TRANSP:OPAQUE" & vbCrLf & _
                                          "STATUS:CONFIRMED" & vbCrLf & _
                                          "SEQUENCE:0" & vbCrLf & _
                                          "ATTENDEE;PARTSTAT=ACCEPTED;CN={9}:mailto:{9}" & vbCrLf & _
                                          "END:VEVENT" & vbCrLf & _
                                          "END:VCALENDAR" _
                                          , _
                                          Me.dtStartDate.ToUniversalTime.ToString("yyyyMMddTHHmmssZ"), _
                                          Me.dtEndDate.ToUniversalTime.ToString("yyyyMMddTHHmmssZ"), _
                                          Me.strLocation, _
                                          Me.strOrganizerName, _
                                          Me.strOrganizerEmail, _
                                          "{" & Me.strGuid & "}", _
                                          Me.strSummary.Replace(vbCrLf, "\n"), _
                                          Me.strSubject.Replace(vbCrLf, "\n"), _
                                          Now.ToUniversalTime.ToString("yyyyMMddTHHmmssZ"), _
                                          Me.strAttendeeEmail)
        End If


        Return ReturnValue
    End Function
    ''' <summary>
    ''' Sends one invitation to email for each row returned by the Tasks_Record_Vcalendar_select
    ''' view, using the constructor's defaults for body, reminder and body style. The first failure,
    ''' whether a date cast or a send error, stops the loop and leaves earlier invitations sent. It
    ''' is reported through Ret and a False result rather than thrown.
    ''' </summary>
    Public Shared Function Envia_Vcalendar(Entity As OBRIVIA.Objects.EntityObject, Ret As OBRIVIA.Processing.ProcessManager.ProcessHelper, email As String) As Boolean
        Try
            Dim dt As DataTable = Entity.GetDataView("Tasks_Record_Vcalendar_select", 0, 5000, "", "", "", Nothing)
            For Each dr As DataRow In dt.Rows
                ' Task_Guid becomes the UID; a blank one is replaced by a new GUID when the
                ' calendar text is first rendered.
                Dim oVcalendar As New Vcalendar(CDate(dr("Task_Date")), CDate(dr("Task_End_Date")), _
                    dr("Task_Location").ToString, dr("Task_Organizer_Name").ToString, dr("Task_Organizer_Email").ToString, _
                    dr("Task_Summary").ToString, dr("Task_Subject").ToString, email, dr("Task_Guid").ToString)
                oVcalendar.Send()
            Next
            Ret.Success = True
            Return True
        Catch ex As Exception
            Ret.Success = False
            Ret.LastException = New Exception(ex.Message)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Splits the distance between startDate and ReminderDate into whole weeks, days, hours and
    ''' minutes. Each step moves tmp on by the part already counted, so the next unit measures only
    ''' the remainder. Weeks are folded into days and every sign is dropped: a reminder 1 day 2
    ''' hours 30 minutes before the start gives 0, -1, -2 and -30, and so TRIGGER:-P1DT2H30M.
    ''' </summary>
    Public Shared Function CalcReminderDate(startDate As DateTime, ReminderDate As DateTime) As String
        Dim tmp As DateTime = startDate
        Dim weeks As Integer = 0
        Dim days As Integer = 0
        Dim hours As Integer = 0
        Dim minutes As Integer = 0
        ' DateDiff with Weekday counts whole seven-day spans, and DateAdd with WeekOfYear adds
        ' that many weeks back. Ten days apart gives 1, leaving 3 days for the next step.
        weeks = DateDiff(DateInterval.Weekday, tmp, ReminderDate)
        tmp = DateAdd(DateInterval.WeekOfYear, weeks, tmp)
        days = DateDiff(DateInterval.Day, tmp, ReminderDate)
        tmp = DateAdd(DateInterval.Day, days, tmp)
        hours = DateDiff(DateInterval.Hour, tmp, ReminderDate)
        tmp = DateAdd(DateInterval.Hour, hours, tmp)
        minutes = DateDiff(DateInterval.Minute, tmp, ReminderDate)
        Return "TRIGGER:-P" & Math.Abs(weeks * 7 + days) & "DT" & Math.Abs(hours) & "H" & Math.Abs(minutes) & "M"
    End Function

End Class
