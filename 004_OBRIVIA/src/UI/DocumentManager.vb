Imports OBRIVIA.Utilities.General
Imports System.Net.Mail
Imports OBRIVIA.Configuration.Tokens

Namespace UI

    ''' <summary>
    ''' The documents of the rows of the configured objects: a row of ObjectDocuments each (by DocGuid, for the row
    ''' ObjectId of ObjectName), its file in the documents folder ~/Documents (the token's MapDocumentPath).
    ''' </summary>
    Public Class DocumentManager

        ''' <summary>
        ''' Keeps a document for the row ObjectId of ObjectName, its content sent in Base64 (none for a document in the
        ''' cloud, known by CloudId and its links), and returns its DocGuid. With IgnoreIfExists, the row's document of
        ''' the same name stays as it is and its DocGuid comes back. PartialUpload marks a file whose later parts follow.
        ''' </summary>
        ''' <param name="DocAction">Where the document comes from (kept as its source).</param>
        Public Shared Function SetDocumentELVAVEL(ByVal ObjectName As String, ByVal ObjectId As String, ByVal DocumentName As String, ByVal DocumentType As String, ByVal Base64 As String,
                                                  ByVal CloudId As String, ByVal CloudLink As String, ByVal DownloadLink As String, ByVal DocAction As String, ByVal CategoryId As String,
                                                  ByVal PartialUpload As Boolean, ByVal IgnoreIfExists As Boolean, ByVal ConfToken As ConfToken, ByVal Description As String) As String
            If IgnoreIfExists Then
                Dim found As DataTable = Storage.Rows("SELECT DocGuid FROM ObjectDocuments WHERE ObjectName = @p0 AND ObjectId = @p1 AND Name = @p2", ObjectName, ObjectId, DocumentName)
                If found.Rows.Count > 0 Then Return found.Rows(0)(0).ToString()
            End If
            Dim docGuid As String = Guid.NewGuid().ToString()
            Dim file As String = Nothing
            If Not Util.IsBlank(Base64) Then file = Storage.SaveFile(ConfToken.MapDocumentPath("~/Documents"), ObjectName, ObjectId, docGuid & "_" & IO.Path.GetFileName(DocumentName), Base64)
            Storage.Execute("INSERT INTO ObjectDocuments (DocGuid, ObjectName, ObjectId, Name, Description, DocumentType, CategoryId, CloudId, CloudLink, DownloadLink, Source, IsPartial, FilePath, UserName) " &
                            "VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8, @p9, @p10, @p11, @p12, @p13)",
                            docGuid, ObjectName, ObjectId, DocumentName, Description, DocumentType, If(Util.IsBlank(CategoryId), Nothing, CategoryId), CloudId, CloudLink, DownloadLink, DocAction,
                            PartialUpload, file, ConfToken.UserSecurity.UserName)
            Return docGuid
        End Function

        ''' <summary>Removes the document DocGuid of the row ObjectId of ObjectName and its file; False when there is none.</summary>
        Public Shared Function RemoveDocument(ByVal DocGuid As String, ByVal ObjectName As String, ByVal ObjectId As String) As Boolean
            Dim found As DataTable = Storage.Rows("SELECT FilePath FROM ObjectDocuments WHERE DocGuid = @p0 AND ObjectName = @p1 AND ObjectId = @p2", DocGuid, ObjectName, ObjectId)
            If found.Rows.Count = 0 Then Return False
            Storage.Execute("DELETE FROM ObjectDocuments WHERE DocGuid = @p0", DocGuid)
            Storage.DeleteFile(found.Rows(0)(0))
            Return True
        End Function

        ''' <summary>
        ''' Mails the documents of the row ObjectId of ObjectName whose DocGuids Attachments lists (separated by ',' or
        ''' ';') to mailTo, with CC in copy. Throws when one of them is not a stored file of that row, or when the mail
        ''' can't be sent.
        ''' </summary>
        Public Shared Function sendSelectedDocuments(ByVal ObjectName As String, ByVal ObjectId As String, ByVal Attachments As String, ByVal mailTo As String, ByVal mailSubject As String, ByVal mailBody As String, Optional ByVal CC As Object = "") As Boolean
            Dim files As New List(Of Attachment)
            Try
                For Each docGuid As String In If(Attachments, String.Empty).Split({","c, ";"c}, StringSplitOptions.RemoveEmptyEntries)
                    Dim found As DataTable = Storage.Rows("SELECT Name, FilePath FROM ObjectDocuments WHERE DocGuid = @p0 AND ObjectName = @p1 AND ObjectId = @p2", docGuid.Trim(), ObjectName, ObjectId)
                    If found.Rows.Count = 0 OrElse Util.IsBlank(found.Rows(0)("FilePath")) Then Throw New ArgumentException("No stored document " & docGuid & " of " & ObjectName, NameOf(Attachments))
                    files.Add(New Attachment(found.Rows(0)("FilePath").ToString()) With {.Name = found.Rows(0)("Name").ToString()})
                Next
                Return Mails.Mail.SendTemplateMail(mailTo, mailSubject, mailBody, Nothing, String.Empty, files, Nothing, Nothing, Nothing, Nothing, If(CC, String.Empty).ToString(), Nothing, Nothing)
            Finally
                For Each a As Attachment In files
                    a.Dispose()
                Next
            End Try
        End Function

    End Class

End Namespace
