Imports System.Net.Mail

Public Class MailTests
    Inherits ProgramTest

    ''' <summary>The mail that the SMTP sink of stubs/ kept with this subject (it keeps them in /tmp/smtp-sink).</summary>
    Friend Shared Function Received(subject As String) As String
        ' The sink is polled up to 20 times, 100 ms apart, which is about two seconds. The first
        ' .eml containing the subject is returned, or Nothing if none appears.
        For i As Integer = 1 To 20
            For Each f As String In IO.Directory.GetFiles("/tmp/smtp-sink", "*.eml")
                Dim text As String = IO.File.ReadAllText(f)
                If text.Contains(subject) Then Return text
            Next
            Threading.Thread.Sleep(100)
        Next
        Return Nothing
    End Function

    <Fact>
    Public Sub ATemplateMailArrivesWithItsSubjectBodyAndAttachment()
        ' The tag goes into the addresses, subject, body and file name, so Received and the checks
        ' below match only this mail.
        Dim tag As String = Database.Mark(Guid.NewGuid().ToString("N").Substring(0, 8))
        Dim file As String = IO.Path.Combine(IO.Path.GetTempPath(), "report" & tag & ".txt")
        IO.File.WriteAllText(file, "attached")
        Dim attachments As New List(Of Attachment) From {New Attachment(file) With {.Name = "report" & tag & ".txt"}}
        ' A True result means the send went through. The cc address and the attachment name are
        ' then looked for in the raw mail text.
        Assert.True(OBRIVIA.Mails.Mail.SendTemplateMail("to" & tag & "@example.org", "Subject " & tag, "Body " & tag, Nothing, "", attachments,
                                                        "from@example.org", Nothing, Nothing, Nothing, "cc" & tag & "@example.org", "Sender", Nothing))
        Dim mail As String = Received("Subject " & tag)
        Assert.NotNull(mail)
        Assert.Contains("to" & tag & "@example.org", mail)
        Assert.Contains("cc" & tag & "@example.org", mail)
        Assert.Contains("Body " & tag, mail)
        Assert.Contains("report" & tag & ".txt", mail)
    End Sub

    <Fact>
    Public Sub AMailWithoutRecipientIsRefused()
        ' An empty recipient makes the call throw; the test accepts any exception type.
        Assert.ThrowsAny(Of Exception)(Function() OBRIVIA.Mails.Mail.SendTemplateMail("", "s", "b", Nothing, "", Nothing, "from@example.org", Nothing))
    End Sub

End Class
