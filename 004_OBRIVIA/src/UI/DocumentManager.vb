Imports OBRIVIA.Utilities.General
Imports OBRIVIA.Exceptions
Imports OBRIVIA.Web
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
        ''' the same name stays as it is and its DocGuid comes back. PartialUpload marks a file whose later parts follow
        ''' (AppendToDocument); it is kept, with the first part, even when that part is empty.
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
            If Not Util.IsBlank(Base64) OrElse PartialUpload Then file = Storage.SaveFile(ConfToken.MapDocumentPath("~/Documents"), ObjectName, ObjectId, docGuid & "_" & IO.Path.GetFileName(DocumentName), If(Base64, String.Empty))
            Storage.Execute("INSERT INTO ObjectDocuments (DocGuid, ObjectName, ObjectId, Name, Description, DocumentType, CategoryId, CloudId, CloudLink, DownloadLink, Source, IsPartial, FilePath, UserName) " &
                            "VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8, @p9, @p10, @p11, @p12, @p13)",
                            docGuid, ObjectName, ObjectId, DocumentName, Description, DocumentType, If(Util.IsBlank(CategoryId), Nothing, CategoryId), CloudId, CloudLink, DownloadLink, DocAction,
                            PartialUpload, file, ConfToken.UserSecurity.UserName)
            Return docGuid
        End Function

        ''' <summary>SetDocumentELVAVEL without a description.</summary>
        Public Shared Function SetDocument(ByVal ObjectName As String, ByVal ObjectId As String, ByVal DocumentName As String, ByVal DocumentType As String, ByVal Base64 As String,
                                           ByVal CloudId As String, ByVal CloudLink As String, ByVal DownloadLink As String, ByVal DocAction As String, ByVal PartialUpload As Boolean,
                                           ByVal IgnoreIfExists As Boolean, ByVal ConfToken As ConfToken, ByVal CategoryId As String) As String
            Return SetDocumentELVAVEL(ObjectName, ObjectId, DocumentName, DocumentType, Base64, CloudId, CloudLink, DownloadLink, DocAction, CategoryId, PartialUpload, IgnoreIfExists, ConfToken, Nothing)
        End Function

        ''' <summary>
        ''' The complete documents of the row ObjectId of ObjectName (only DocGuid, when given; only those of CategoryId,
        ''' when given; only those AdditionalWhere, a condition on the columns of ObjectDocuments, finds), in the order
        ''' they came, each with the Link of its file.
        ''' </summary>
        Public Shared Function GetDocument(ByVal ObjectId As String, ByVal ObjectName As String, ByVal DocGuid As String, ByVal AdditionalWhere As String, ByVal CategoryId As String) As List(Of Dictionary(Of String, Object))
            Return Storage.Records(Documents(ObjectName, ObjectId, DocGuid, AdditionalWhere, CategoryId))
        End Function

        Private Shared Function Documents(ObjectName As String, ObjectId As String, DocGuid As String, AdditionalWhere As String, CategoryId As String) As DataTable
            Return Storage.Rows("SELECT DocGuid, Name, Description, DocumentType, CategoryId, CloudId, CloudLink, DownloadLink, Source, UserName, CreationDate, FilePath FROM ObjectDocuments WHERE " &
                                Storage.RowWhere("IsPartial = 0", If(Util.IsBlank(DocGuid), Nothing, "DocGuid = @p2"), If(Util.IsBlank(CategoryId), Nothing, "CategoryId = @p3"), AdditionalWhere) &
                                " ORDER BY CreationDate, Name", ObjectName, ObjectId, DocGuid, CategoryId)
        End Function

        ''' <summary>
        ''' Adds the next part (Base64) of the file of the partial document DocumentId of the row; the LastAppend ends it
        ''' (from then on it is listed). Returns DocumentId.
        ''' </summary>
        Public Shared Function AppendToDocument(ByVal ObjectName As String, ByVal ObjectId As String, ByVal DocumentId As String, ByVal Base64 As String, ByVal LastAppend As Boolean) As String
            Dim found As DataTable = Storage.Rows("SELECT FilePath FROM ObjectDocuments WHERE " & Storage.RowWhere("DocGuid = @p2", "IsPartial = 1"), ObjectName, ObjectId, DocumentId)
            If found.Rows.Count = 0 Then Throw New LocalizedException("No partial document " & DocumentId & " of " & ObjectName, LocalizedException.SeverityTypes.Warning)
            If Not Util.IsBlank(Base64) Then Storage.AppendFile(found.Rows(0)(0).ToString(), Base64)
            If LastAppend Then Storage.Execute("UPDATE ObjectDocuments SET IsPartial = 0 WHERE DocGuid = @p0", DocumentId)
            Return DocumentId
        End Function

        ''' <summary>Gives the row ObjectId of ObjectName a copy of the document DocGuid (of another row), once.</summary>
        Public Shared Sub LinkDocument(ByVal DocGuid As String, ByVal ObjectName As String, ByVal ObjectId As String)
            Dim found As DataTable = Storage.Rows("SELECT * FROM ObjectDocuments WHERE DocGuid = @p0 AND IsPartial = 0", DocGuid)
            If found.Rows.Count = 0 Then Throw New LocalizedException("No document " & DocGuid, LocalizedException.SeverityTypes.Warning)
            Dim d As DataRow = found.Rows(0)
            Dim base64 As String = If(Util.IsBlank(d("FilePath")), Nothing, Convert.ToBase64String(IO.File.ReadAllBytes(d("FilePath").ToString())))
            SetDocumentELVAVEL(ObjectName, ObjectId, d("Name").ToString(), d("DocumentType").ToString(), base64, d("CloudId").ToString(), d("CloudLink").ToString(), d("DownloadLink").ToString(),
                               d("Source").ToString(), d("CategoryId").ToString(), False, True, GlobalVars.ConfToken, d("Description").ToString())
        End Sub

        ''' <summary>Renames the document DocGuid of the row and sets its description and category; False when there is none.</summary>
        Public Shared Function UpdateDocument(ByVal DocGuid As String, ByVal ObjectName As String, ByVal ObjectId As String, ByVal Name As String, ByVal Description As String, ByVal CategoryId As String) As Boolean
            Return Storage.Execute("UPDATE ObjectDocuments SET Name = COALESCE(NULLIF(@p3, ''), Name), Description = @p4, CategoryId = NULLIF(@p5, '') WHERE " & Storage.RowWhere("DocGuid = @p2"),
                                   ObjectName, ObjectId, DocGuid, Name, Description, CategoryId) > 0
        End Function

        ''' <summary>
        ''' The document categories of ObjectName (and those of every object), in their order; Mode "used": only those
        ''' that documents of ObjectName have.
        ''' </summary>
        Public Shared Function GetCategories(ByVal Mode As String, ByVal ObjectName As String) As List(Of Dictionary(Of String, Object))
            Return Storage.Records(Storage.Rows("SELECT CategoryId, Name FROM DocumentCategories WHERE (ObjectName IS NULL OR ObjectName = @p0)" &
                                                If(String.Equals(Mode, "used", StringComparison.OrdinalIgnoreCase), " AND CategoryId IN (SELECT CategoryId FROM ObjectDocuments WHERE ObjectName = @p0)", "") &
                                                " ORDER BY OrderNumber, Name", ObjectName))
        End Function

        ''' <summary>What the document manager of ObjectName offers the user.</summary>
        Public Class DocumentManagerConfig
            Public ObjectName As String
            ''' <summary>Whether the user may change the object's rows, and so their documents.</summary>
            Public CanEdit As Boolean
            Public Categories As List(Of Dictionary(Of String, Object))
            ''' <summary>Where the user grants the cloud drive to the application (its code goes to GetDriveAccount); Nothing without a drive.</summary>
            Public DriveAuthorizeUrl As String
        End Class

        ''' <summary>The document manager's configuration for ObjectName and the user.</summary>
        Public Shared Function GetConfig(ByVal ObjectName As String) As DocumentManagerConfig
            Dim entity As New Objects.EntityObject(ObjectName, GlobalVars.ConfToken)
            If Not entity.CanView() Then Throw New LocalizedException(New UnauthorizedAccessException(ObjectName))
            Dim drive As String = Nothing
            If Config.AppSettings.Contains("DriveAuthorizeUrl") Then
                drive = DriveSetting("DriveAuthorizeUrl") & "?response_type=code&scope=files&client_id=" & Uri.EscapeDataString(DriveSetting("DriveClientId")) & "&redirect_uri=" & Uri.EscapeDataString(DriveSetting("DriveRedirectUri"))
            End If
            Return New DocumentManagerConfig With {.ObjectName = ObjectName, .CanEdit = entity.CanUpdate(), .Categories = GetCategories(Nothing, ObjectName), .DriveAuthorizeUrl = drive}
        End Function

        ''' <summary>The zip of the documents GetDocument lists (their files): the Link that sends it once.</summary>
        Public Shared Function DownloadAllDocuments(ByVal ObjectName As String, ByVal ObjectId As String, ByVal AdditionalWhere As String, ByVal CategoryId As String) As String
            Return Storage.ZipLink(Documents(ObjectName, ObjectId, Nothing, AdditionalWhere, CategoryId), ObjectName & "_" & ObjectId & ".zip")
        End Function

        ''' <summary>
        ''' The address of Download.ashx that sends the file at path, for an hour; once when deleteAfterDownload (the
        ''' file is deleted then).
        ''' </summary>
        Public Shared Function GetDownloadLink(ByVal path As String, ByVal deleteAfterDownload As Boolean) As String
            Dim item As New Utilities.Download With {.Path = path, .DeleteAfterDownload = deleteAfterDownload, .ExpiredDate = Date.Now.AddHours(1)}
            Return "Download.ashx?token=" & System.Web.HttpUtility.UrlEncode(New Utilities.Cryptography.Encryption().Encrypt(Newtonsoft.Json.JsonConvert.SerializeObject(item)))
        End Function

#Region "Cloud drive"

        ''' <summary>The user's account on the cloud drive.</summary>
        Public Class DriveAccount
            Public Id As String
            Public Name As String
            Public Email As String
        End Class

        ''' <summary>
        ''' The user's account on the cloud drive (the setting DriveAccountUrl); with Code, the authorization code the
        ''' drive gave (see GetConfig), first exchanged for the user's tokens. Nothing when the user has none.
        ''' </summary>
        Public Shared Function GetDriveAccount(ByVal Code As String) As DriveAccount
            If Not Util.IsBlank(Code) Then SaveDriveToken(DriveTokenRequest("authorization_code", "code", Code))
            Dim token As String = GetDriveToken()
            If token Is Nothing Then Return Nothing
            Using wc As New Net.WebClient()
                wc.Headers(Net.HttpRequestHeader.Authorization) = "Bearer " & token
                Dim info As Newtonsoft.Json.Linq.JObject = Newtonsoft.Json.Linq.JObject.Parse(DriveCall(Function() wc.DownloadString(DriveSetting("DriveAccountUrl"))))
                Return New DriveAccount With {.Id = info.Value(Of String)("id"), .Name = info.Value(Of String)("name"), .Email = info.Value(Of String)("email")}
            End Using
        End Function

        ''' <summary>The user's access token to the cloud drive, renewed with its refresh token when it has expired; Nothing when the user has none.</summary>
        Public Shared Function GetDriveToken() As String
            Dim found As DataTable = Storage.Rows("SELECT AccessToken, RefreshToken, ExpirationDate FROM DriveTokens WHERE UserName = @p0", GlobalVars.ConfToken.UserSecurity.UserName)
            If found.Rows.Count = 0 Then Return Nothing
            If CDate(found.Rows(0)("ExpirationDate")) > Date.Now.AddMinutes(1) Then Return found.Rows(0)("AccessToken").ToString()
            Return SaveDriveToken(DriveTokenRequest("refresh_token", "refresh_token", found.Rows(0)("RefreshToken").ToString()))
        End Function

        Private Shared Function DriveSetting(key As String) As String
            If Not Config.AppSettings.Contains(key) Then Throw New LocalizedException("The cloud drive has no setting " & key, LocalizedException.SeverityTypes.Warning)
            Return Config.AppSettings(key).Value
        End Function

        ''' <summary>The answer of the drive; its refusal as a LocalizedException.</summary>
        Private Shared Function DriveCall(request As Func(Of String)) As String
            Try
                Return request()
            Catch ex As Net.WebException
                Throw New LocalizedException(ex, "The cloud drive refused the request: " & ex.Message, LocalizedException.SeverityTypes.Warning)
            End Try
        End Function

        ''' <summary>The drive's token endpoint (the setting DriveTokenUrl) answering the grant with the value.</summary>
        Private Shared Function DriveTokenRequest(grant As String, key As String, value As String) As Newtonsoft.Json.Linq.JObject
            Using wc As New Net.WebClient()
                Dim form As New Specialized.NameValueCollection From {{"grant_type", grant}, {key, value}, {"client_id", DriveSetting("DriveClientId")},
                                                                      {"client_secret", DriveSetting("DriveClientSecret")}, {"redirect_uri", DriveSetting("DriveRedirectUri")}}
                Return Newtonsoft.Json.Linq.JObject.Parse(DriveCall(Function() Text.Encoding.UTF8.GetString(wc.UploadValues(DriveSetting("DriveTokenUrl"), form))))
            End Using
        End Function

        ''' <summary>Keeps the user's tokens of the answer (the refresh token stays when none comes) and returns the access token.</summary>
        Private Shared Function SaveDriveToken(answer As Newtonsoft.Json.Linq.JObject) As String
            Storage.Execute("INSERT INTO DriveTokens (UserName, AccessToken, RefreshToken, ExpirationDate) VALUES (@p0, @p1, @p2, @p3) " &
                            "ON DUPLICATE KEY UPDATE AccessToken = @p1, RefreshToken = COALESCE(@p2, RefreshToken), ExpirationDate = @p3",
                            GlobalVars.ConfToken.UserSecurity.UserName, answer.Value(Of String)("access_token"), answer.Value(Of String)("refresh_token"),
                            Date.Now.AddSeconds(If(answer.Value(Of Integer?)("expires_in"), 3600)))
            Return answer.Value(Of String)("access_token")
        End Function

#End Region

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
