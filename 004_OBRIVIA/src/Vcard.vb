''' <summary>
''' Builds a contact card from person and company details and mails it as a vCard 3.0 attachment.
''' The constructor stores the fields and fixes a UID. Send composes a message whose plain-text and
''' HTML alternate views come from BodyText and BodyHTML and whose attachment is the VCardBody text,
''' and Envia_Vcard sends one card per data-view row. Sender and SMTP settings come from the
''' logged-in user's mail account when one is available, otherwise from the smtp section of the
''' application configuration.
''' </summary>
Public Class VCard

    Private strFirstName As String
    Private strLastName As String
    Private strCompanyName As String
    Private strJobTitle As String
    Private strStreetAddress As String
    Private strZip As String
    Private strCity As String
    Private strCountryName As String
    Private strPhone As String
    Private strMobile As String
    Private strFax As String
    Private strEmail As String
    Private strHomePage As String
    ''' <summary>
    ''' Non-blank after construction; written as the card's UID line.
    ''' </summary>
    Private strGuid As String
    ''' <summary>
    ''' Optional photo bytes; when not blank, VCardBody embeds them in base64 as a JPEG PHOTO
    ''' property.
    ''' </summary>
    Public Image As Byte()
    Public Sub New(aFirstName As String, aLastName As String, aCompanyName As String, aJobTitle As String, aStreetAddress As String, _
                   aZip As String, aCity As String, aCountryName As String, aPhone As String, aMobile As String, aFax As String, aEmail As String, aHomePage As String, aGuid As String)
        strFirstName = aFirstName
        strLastName = aLastName
        strCompanyName = aCompanyName
        strJobTitle = aJobTitle
        strStreetAddress = aStreetAddress
        strZip = aZip
        strCity = aCity
        strCountryName = aCountryName
        strPhone = aPhone
        strMobile = aMobile
        strFax = aFax
        strEmail = aEmail
        strHomePage = aHomePage
        ' A blank GUID is replaced at construction, so VCardBody never has to generate one.
        If Utilities.General.Util.IsBlank(aGuid) Then
            strGuid = System.Guid.NewGuid.ToString
        Else
            strGuid = aGuid
        End If

    End Sub
    ''' <summary>
    ''' Mails the card to ToEmail. Any error is rethrown as InvalidOperationException with only the
    ''' original message.
    ''' </summary>
    Public Sub Send(ToEmail As String)
        Dim oTranslator As New OBRIVIA.Localization.Translator
        Try
            Dim OSection As System.Net.Configuration.SmtpSection = System.Configuration.ConfigurationManager.GetSection("system.net/mailSettings/smtp")
            Dim oConf As OBRIVIA.Security.EmailAccount = Nothing
            ' The logged-in user's own mail account, when present, overrides the default sender
            ' and the SMTP settings further down.
            If OBRIVIA.Web.GlobalVars.IsLoggedIn AndAlso Not Utilities.General.Util.IsBlank(OBRIVIA.Web.GlobalVars.ConfToken) Then
                oConf = OBRIVIA.Web.GlobalVars.ConfToken.UserSecurity.EmailAccountSettings
            End If
            Dim UserAccount As String = OSection.From
            If oConf IsNot Nothing Then
                UserAccount = oConf.Account
            End If

            Dim plainText As New Net.Mime.ContentType("text/plain")
            Dim html As New Net.Mime.ContentType("text/html")

            ' The subject is the translated prefix followed directly by first and last name, with
            ' no separator added after the prefix.
            Dim subject As String = oTranslator.Translate("_Vcard_Subject_text_", Localization.eTranslation_Areas.project) & Me.strFirstName & " " & Me.strLastName


            ' The message body stays empty; the readable content travels in the alternate views.
            Dim mailMsg As New Net.Mail.MailMessage(UserAccount, ToEmail, subject, "")

            ' The card is encoded as UTF-8 into a memory stream, which is rewound to the start
            ' before the attachment reads it; left at its end, the attachment would be empty.
            Dim buffer() As Byte = Text.Encoding.UTF8.GetBytes(Me.VCardBody)
            Dim vCardStream As New IO.MemoryStream()
            vCardStream.Write(buffer, 0, buffer.Length)
            vCardStream.Seek(0, IO.SeekOrigin.Begin)
            Dim ct As New Net.Mime.ContentType()
            ' Sent as a generic octet-stream named vCardBook.vcf.
            ct.MediaType = "application/octet-stream"
            ct.Name = "vCardBook.vcf"
            Dim vCardAtt As New Net.Mail.Attachment(vCardStream, ct)
            mailMsg.Attachments.Add(vCardAtt)


            Dim plainView As Net.Mail.AlternateView = Net.Mail.AlternateView.CreateAlternateViewFromString(Me.BodyText(), plainText)
            mailMsg.AlternateViews.Add(plainView)

            Dim htmlView As Net.Mail.AlternateView = Net.Mail.AlternateView.CreateAlternateViewFromString(Me.BodyHTML(), html)
            mailMsg.AlternateViews.Add(htmlView)


            Dim oSMTPClient As New Net.Mail.SmtpClient
            ' With a user account, the host, credentials, port, SSL flag and the From address with
            ' display name all come from it.
            If oConf IsNot Nothing Then
                oSMTPClient.Host = oConf.SMTPHost
                oSMTPClient.Credentials = New System.Net.NetworkCredential(oConf.UserName, oConf.MailPassword)
                oSMTPClient.Port = oConf.SMTPPort
                oSMTPClient.EnableSsl = oConf.UseSSL
                mailMsg.From = New System.Net.Mail.MailAddress(oConf.Account, oConf.VisibleName)
            End If
            ' Disposing the message also disposes its attachment and with it the memory stream,
            ' even when the send fails.
            Try
                oSMTPClient.Send(mailMsg)
            Finally
                mailMsg.Dispose()
                oSMTPClient.Dispose()
            End Try

        Catch ex As Exception
            Throw New InvalidOperationException(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Plain-text summary with one translated label and value per line. The address joins street,
    ''' city, zip and country with semicolons, and the job title is not shown.
    ''' </summary>
    Public Function BodyText() As String
        Dim oTranslator As New OBRIVIA.Localization.Translator

        Return String.Format(oTranslator.Translate("_vcard_Name_", Localization.eTranslation_Areas.project) & " {0}" & vbCrLf & _
                             oTranslator.Translate("_vcard_Company_", Localization.eTranslation_Areas.project) & " {1}" & vbCrLf & _
                             oTranslator.Translate("_Vcard_Address_", Localization.eTranslation_Areas.project) & " {2}" & vbCrLf & _
                             oTranslator.Translate("Phone", Localization.eTranslation_Areas.project) & " {3}" & vbCrLf & _
                             oTranslator.Translate("Mobile", Localization.eTranslation_Areas.project) & " {4}" & vbCrLf & _
                             oTranslator.Translate("Fax", Localization.eTranslation_Areas.project) & " {5}" & vbCrLf & _
                             oTranslator.Translate("_vcard_Email_", Localization.eTranslation_Areas.project) & " {6}" & vbCrLf & _
                             oTranslator.Translate("_vcard_HomePage_", Localization.eTranslation_Areas.project) & " {7}", _
                             Me.strFirstName & " " & strLastName, _
                             Me.strCompanyName, _
                             Me.strStreetAddress & ";" & Me.strCity & ";" & Me.strZip & ";" & Me.strCountryName, _
                             Me.strPhone, _
                             Me.strMobile, _
                             Me.strFax, _
                             Me.strEmail, _
                             Me.strHomePage)
    End Function

    ''' <summary>
    ''' Same fields and order as BodyText, each in its own paragraph inside a body element styled
    ''' Verdana 10pt.
    ''' </summary>
    Public Function BodyHTML() As String
        Dim oTranslator As New OBRIVIA.Localization.Translator

        Return String.Format("<body style=""font-size:10pt; font-family:Verdana"">" & _
                                "<p>" & oTranslator.Translate("_vcard_Name_", Localization.eTranslation_Areas.project) & " {0} </p><p>" & _
                                oTranslator.Translate("_vcard_Company_", Localization.eTranslation_Areas.project) & " {1} </p><p>" & _
                                oTranslator.Translate("_Vcard_Address_", Localization.eTranslation_Areas.project) & " {2} </p><p>" & _
                                oTranslator.Translate("Phone", Localization.eTranslation_Areas.project) & " {3} </p><p>" & _
                                oTranslator.Translate("Mobile", Localization.eTranslation_Areas.project) & " {4} </p><p>" & _
                                oTranslator.Translate("Fax", Localization.eTranslation_Areas.project) & " {5} </p><p>" & _
                                oTranslator.Translate("_vcard_Email_", Localization.eTranslation_Areas.project) & " {6} </p><p>" & _
                                oTranslator.Translate("_vcard_HomePage_", Localization.eTranslation_Areas.project) & " {7} </p>" & _
                                "</body>", _
                                Me.strFirstName & " " & strLastName, _
                                Me.strCompanyName, _
                                Me.strStreetAddress & ";" & Me.strCity & ";" & Me.strZip & ";" & Me.strCountryName, _
                                Me.strPhone, _
                                Me.strMobile, _
                                Me.strFax, _
                                Me.strEmail, _
                                Me.strHomePage)
    End Function

    ''' <summary>
    ''' Builds the vCard 3.0 text line by line, each line ended by AppendLine with
    ''' Environment.NewLine. N lists the last name before the first, while FN gives the display name
    ''' first-then-last.
    ''' </summary>
    Public Function VCardBody() As String
        Dim tmp As New System.Text.StringBuilder
        tmp.AppendLine("BEGIN:VCARD")
        tmp.AppendLine("VERSION:3.0")
        tmp.AppendLine("N:" & strLastName & ";" & strFirstName)
        tmp.AppendLine("FN:" & strFirstName & " " & strLastName)
        tmp.AppendLine("ORG:" & Me.strCompanyName)
        tmp.AppendLine("URL:" & Me.strHomePage)
        tmp.AppendLine("TITLE:" & strJobTitle)


        tmp.AppendLine("TEL;TYPE=WORK,VOICE:" & strPhone)
        tmp.AppendLine("TEL;TYPE=WORK,FAX:" & strFax)
        tmp.AppendLine("TEL;TYPE=CELL,VOICE:" & strMobile)
        tmp.AppendLine("EMAIL;TYPE=INTERNET,PREF:" & strEmail)

        tmp.AppendLine("UID:" + strGuid)
        ' ADR fills the seven vCard positions in order: empty post-office box and extended
        ' address, street, city, empty region, postal code and country.
        tmp.AppendLine("ADR;TYPE=INTL,PARCEL,HOME:;;" & strStreetAddress & ";" & strCity & ";;" & strZip & ";" & strCountryName)
        ' The base64 photo data follows its header on a line of its own, with a blank line after
        ' it.
        If Not Utilities.General.Util.IsBlank(Image) Then
            tmp.AppendLine("PHOTO;ENCODING=BASE64;TYPE=JPEG:")
            tmp.AppendLine(Convert.ToBase64String(Image))
            tmp.AppendLine(String.Empty)
        End If
        tmp.AppendLine("END:VCARD")

        Return tmp.ToString
    End Function
    ''' <summary>
    ''' Sends one card to email for each row of the Vcard_Record_SQL_Select view, using the
    ''' Task_Guid column as UID. The first failure stops the loop and leaves earlier cards sent. The
    ''' error goes into Ret along with a False result.
    ''' </summary>
    Public Shared Function Envia_Vcard(Entity As OBRIVIA.Objects.EntityObject, Ret As OBRIVIA.Processing.ProcessManager.ProcessHelper, email As String) As Boolean
        Try
            Dim dt As DataTable = Entity.GetDataView("Vcard_Record_SQL_Select", 0, 5000, "", "", "", Nothing)
            For Each dr As DataRow In dt.Rows
                Dim oVcard As New VCard(dr("Name").ToString, dr("Last_name").ToString, dr("Company").ToString, dr("Job_title").ToString, dr("Address").ToString, _
                    dr("Zip").ToString, dr("City").ToString, dr("Country_name").ToString, dr("Phone").ToString, dr("Mobile").ToString, dr("Fax").ToString, dr("Email").ToString, dr("Home_Page").ToString, dr("Task_Guid").ToString)
                oVcard.Send(email)
            Next
            Ret.Success = True
            Return True
        Catch ex As Exception
            Ret.Success = False
            Ret.LastException = New Exception(ex.Message)
            Return False
        End Try
    End Function
End Class
