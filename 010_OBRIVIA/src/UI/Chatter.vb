Imports OBRIVIA.Objects
Imports OBRIVIA.Security
Imports OBRIVIA.Web

Namespace UI

    ''' <summary>
    ''' The chatter of a row of a configured object: the messages the users write on it (ChatterMessages), the replies
    ''' to them, their files (documents of the row, kept by DocumentManager and listed in ChatterAttachments) and the
    ''' users they mention, who get a notice (Notices, NoticeUsers) with its badge pushed by Notices.UpdateNoticeBadge.
    ''' Only the author changes or deletes a message.
    ''' </summary>
    Public NotInheritable Class Chatter

        Private Sub New()
        End Sub

        ''' <summary>A file of a message (properties, for the request binder): a new one comes with its content in Base64; a kept one is known by its DocGuid.</summary>
        Public Class Attachment
            Public Property DocGuid As String
            Public Property Name As String
            Public Property DocumentType As String
            Public Property Base64 As String
        End Class

        ''' <summary>A message with its files and the replies to it, in the order they were written.</summary>
        Public Class Message
            Public MessageId As Guid
            Public ParentMessageId As Guid?
            Public Content As String
            Public ContentMarked As String
            Public Mentions As String
            Public ChatterLink As String
            Public UserId As String
            Public UserName As String
            Public CreatedDate As Date
            Public UpdatedDate As Date?
            Public Attachments As New List(Of Attachment)
            Public Replies As New List(Of Message)
        End Class

        ''' <summary>A user who may be mentioned in the chatter of an object.</summary>
        Public Class MentionUser
            Public UserId As String
            Public UserName As String
            Public FullName As String
        End Class

        ''' <summary>The messages of the row ObjectId of ObjectName (the replies within the message they answer).</summary>
        Public Shared Function GetMessages(ObjectName As String, ObjectId As String) As List(Of Message)
            Entity(ObjectName)
            Dim dm As Data.DataManager = Conf()
            Dim rows As DataTable = dm.DataTable("SELECT m.MessageId, m.ParentMessageId, m.Content, m.ContentMarked, m.Mentions, m.ChatterLink, m.UserId, m.UserName, m.CreatedDate, m.UpdatedDate " &
                                                 "FROM ChatterMessages m WHERE m.ObjectName = @ObjectName AND m.ObjectId = @ObjectId ORDER BY m.Seq", Params(dm, "@ObjectName", ObjectName, "@ObjectId", ObjectId))
            If dm.LastException IsNot Nothing Then Throw dm.LastException
            Dim files As DataTable = dm.DataTable("SELECT a.MessageId, d.DocGuid, d.Name, d.DocumentType FROM ChatterAttachments a JOIN ChatterMessages m ON m.MessageId = a.MessageId " &
                                                  "JOIN ObjectDocuments d ON d.DocGuid = a.DocGuid WHERE m.ObjectName = @ObjectName AND m.ObjectId = @ObjectId ORDER BY d.CreationDate, d.Name",
                                                  Params(dm, "@ObjectName", ObjectName, "@ObjectId", ObjectId))
            If dm.LastException IsNot Nothing Then Throw dm.LastException
            Dim all As New List(Of Message)
            Dim byId As New Dictionary(Of Guid, Message)
            For Each r As DataRow In rows.Rows
                Dim m As New Message With {.MessageId = New Guid(r("MessageId").ToString()), .Content = Text(r("Content")), .ContentMarked = Text(r("ContentMarked")),
                    .Mentions = Text(r("Mentions")), .ChatterLink = Text(r("ChatterLink")), .UserId = r("UserId").ToString(), .UserName = r("UserName").ToString(),
                    .CreatedDate = CDate(r("CreatedDate")), .UpdatedDate = If(IsDBNull(r("UpdatedDate")), New Date?, CDate(r("UpdatedDate")))}
                If Not IsDBNull(r("ParentMessageId")) Then m.ParentMessageId = New Guid(r("ParentMessageId").ToString())
                all.Add(m)
                byId(m.MessageId) = m
            Next
            For Each f As DataRow In files.Rows
                byId(New Guid(f("MessageId").ToString())).Attachments.Add(New Attachment With {.DocGuid = f("DocGuid").ToString(), .Name = f("Name").ToString(), .DocumentType = Text(f("DocumentType"))})
            Next
            Dim top As New List(Of Message)
            For Each m As Message In all
                If m.ParentMessageId.HasValue AndAlso byId.ContainsKey(m.ParentMessageId.Value) Then byId(m.ParentMessageId.Value).Replies.Add(m) Else top.Add(m)
            Next
            Return top
        End Function

        ''' <summary>
        ''' Writes a message (a reply to DestParentMessage, when given) on the row DestObjId of DestObjName with its files,
        ''' notifies the users it mentions, and returns the row's messages.
        ''' </summary>
        ''' <param name="Mentions">The mentioned users' ids (AspNetUsers.Id), joined by commas.</param>
        ''' <param name="ChatterLink">Where the mentioned users' notice leads (the row's page).</param>
        Public Shared Function SetMessage(DestObjName As String, DestObjId As String, DestParentMessage As Guid?, Content As String, Attachments As Attachment(),
                                          ContentMarked As String, Mentions As String, ChatterLink As String) As List(Of Message)
            Entity(DestObjName)
            Dim dm As Data.DataManager = Conf()
            If DestParentMessage.HasValue Then
                Dim found As Object = dm.GetValue("SELECT COUNT(*) FROM ChatterMessages m WHERE m.MessageId = @MessageId AND m.ObjectName = @ObjectName AND m.ObjectId = @ObjectId",
                                                  Params(dm, "@MessageId", DestParentMessage.Value.ToString(), "@ObjectName", DestObjName, "@ObjectId", DestObjId))
                If dm.LastException IsNot Nothing Then Throw dm.LastException
                If CInt(found) = 0 Then Throw New Exceptions.LocalizedException(New ArgumentException(DestParentMessage.Value.ToString(), NameOf(DestParentMessage)))
            End If
            Dim user As UserSecurityConfig = GlobalVars.ConfToken.UserSecurity
            Dim messageId As String = Guid.NewGuid().ToString()
            dm.ExecuteSql("INSERT INTO ChatterMessages (MessageId, ObjectName, ObjectId, ParentMessageId, Content, ContentMarked, Mentions, ChatterLink, UserId, UserName, CreatedDate) " &
                          "VALUES (@MessageId, @ObjectName, @ObjectId, @ParentMessageId, @Content, @ContentMarked, @Mentions, @ChatterLink, @UserId, @UserName, NOW())",
                          Params(dm, "@MessageId", messageId, "@ObjectName", DestObjName, "@ObjectId", DestObjId, "@ParentMessageId", If(DestParentMessage.HasValue, DestParentMessage.Value.ToString(), Nothing),
                                 "@Content", Content, "@ContentMarked", ContentMarked, "@Mentions", Mentions, "@ChatterLink", ChatterLink, "@UserId", user.UserId, "@UserName", user.UserName))
            If dm.LastException IsNot Nothing Then Throw dm.LastException
            Attach(dm, messageId, DestObjName, DestObjId, Attachments)
            NotifyMentions(dm, messageId, DestObjName, DestObjId, Content, ChatterLink, Mentions, Nothing)
            Return GetMessages(DestObjName, DestObjId)
        End Function

        ''' <summary>
        ''' Changes the signed-in user's message MessageId of the row DestObjId of DestObjName: its texts, its files (when
        ''' Attachments is given: the listed kept ones stay, the new ones are added, the others removed), its mentions
        ''' (the users newly mentioned are notified); returns the row's messages.
        ''' </summary>
        Public Shared Function UpdateMessage(MessageId As String, Content As String, Attachments As Attachment(), ContentMarked As String, Mentions As String,
                                             DestObjName As String, DestObjId As String, ChatterLink As String) As List(Of Message)
            Entity(DestObjName)
            Dim dm As Data.DataManager = Conf()
            Dim before As DataRow = Own(dm, MessageId, DestObjName, DestObjId)
            dm.ExecuteSql("UPDATE ChatterMessages SET Content = @Content, ContentMarked = @ContentMarked, Mentions = @Mentions, ChatterLink = @ChatterLink, UpdatedDate = NOW() WHERE MessageId = @MessageId",
                          Params(dm, "@Content", Content, "@ContentMarked", ContentMarked, "@Mentions", Mentions, "@ChatterLink", ChatterLink, "@MessageId", MessageId))
            If dm.LastException IsNot Nothing Then Throw dm.LastException
            If Attachments IsNot Nothing Then
                Detach(dm, {MessageId}, Attachments.Where(Function(a) Not String.IsNullOrEmpty(a.DocGuid)).Select(Function(a) a.DocGuid))
                Attach(dm, MessageId, DestObjName, DestObjId, Attachments)
            End If
            NotifyMentions(dm, MessageId, DestObjName, DestObjId, Content, ChatterLink, Mentions, Text(before("Mentions")))
            Return GetMessages(DestObjName, DestObjId)
        End Function

        ''' <summary>Deletes the signed-in user's message MessageId of the row, the replies to it and their files; returns the row's messages.</summary>
        Public Shared Function DeleteMessage(MessageId As String, DestObjName As String, DestObjId As String) As List(Of Message)
            Entity(DestObjName)
            Dim dm As Data.DataManager = Conf()
            Own(dm, MessageId, DestObjName, DestObjId)
            Dim rows As DataTable = dm.DataTable("SELECT m.MessageId, m.ParentMessageId FROM ChatterMessages m WHERE m.ObjectName = @ObjectName AND m.ObjectId = @ObjectId",
                                                 Params(dm, "@ObjectName", DestObjName, "@ObjectId", DestObjId))
            If dm.LastException IsNot Nothing Then Throw dm.LastException
            Dim gone As New List(Of String) From {New Guid(MessageId).ToString()}
            Dim i As Integer = 0
            While i < gone.Count
                For Each r As DataRow In rows.Rows
                    If r("ParentMessageId").ToString() = gone(i) Then gone.Add(r("MessageId").ToString())
                Next
                i += 1
            End While
            Detach(dm, gone, New String() {})
            dm.ExecuteSql("DELETE FROM ChatterMessages WHERE FIND_IN_SET(MessageId, @MessageIds) > 0", Params(dm, "@MessageIds", String.Join(",", gone)))
            If dm.LastException IsNot Nothing Then Throw dm.LastException
            Return GetMessages(DestObjName, DestObjId)
        End Function

        ''' <summary>The users who may be mentioned in the chatter of ObjectName: those not locked whose rights let them see the object.</summary>
        Public Shared Function SetMentions(ObjectName As String) As List(Of MentionUser)
            Dim eo As EntityObject = Entity(ObjectName)
            Dim dm As Data.DataManager = Conf()
            Dim names As DataTable = dm.DataTable("SELECT u.UserName FROM AspNetUsers u ORDER BY u.UserName")
            If dm.LastException IsNot Nothing Then Throw dm.LastException
            Dim users As New List(Of MentionUser)
            For Each r As DataRow In names.Rows
                Dim sec As New UserSecurityConfig(GlobalVars.ConfToken.UserSecurity.ConnectionStrings, r("UserName").ToString())
                If Not sec.IsLocked AndAlso sec.CanViewObject(eo.Configuration, String.Empty, eo.DataManager) Then
                    users.Add(New MentionUser With {.UserId = sec.UserId, .UserName = sec.UserName, .FullName = sec.UserFullName})
                End If
            Next
            Return users
        End Function

        ''' <summary>The object ObjectName, when the signed-in user may see it.</summary>
        Private Shared Function Entity(ObjectName As String) As EntityObject
            If GlobalVars.ConfToken.ObjectsConfiguration(ObjectName) Is Nothing Then Throw New Exceptions.LocalizedException(New ArgumentException(ObjectName, NameOf(ObjectName)))
            Dim eo As New EntityObject(ObjectName, GlobalVars.ConfToken)
            If Not eo.CanView() Then Throw New Exceptions.LocalizedException(New UnauthorizedAccessException(ObjectName))
            Return eo
        End Function

        Private Shared Function Conf() As Data.DataManager
            Return New Data.DataManager(GlobalVars.ConfToken.ConfConnString, GlobalVars.ConfToken.ConfDBType)
        End Function

        ''' <summary>The parameters of a query from pairs of name and value.</summary>
        Private Shared Function Params(dm As Data.DataManager, ParamArray pairs As Object()) As List(Of System.Data.Common.DbParameter)
            Dim result As New List(Of System.Data.Common.DbParameter)
            For i As Integer = 0 To pairs.Length - 1 Step 2
                result.Add(dm.Parameter(pairs(i).ToString(), pairs(i + 1)))
            Next
            Return result
        End Function

        Private Shared Function Text(value As Object) As String
            Return If(IsDBNull(value), Nothing, value.ToString())
        End Function

        ''' <summary>The message MessageId of the row, when the signed-in user wrote it.</summary>
        Private Shared Function Own(dm As Data.DataManager, MessageId As String, ObjectName As String, ObjectId As String) As DataRow
            Dim found As DataTable = dm.DataTable("SELECT m.MessageId, m.Mentions FROM ChatterMessages m WHERE m.MessageId = @MessageId AND m.ObjectName = @ObjectName AND m.ObjectId = @ObjectId AND m.UserId = @UserId",
                                                  Params(dm, "@MessageId", MessageId, "@ObjectName", ObjectName, "@ObjectId", ObjectId, "@UserId", GlobalVars.ConfToken.UserSecurity.UserId))
            If dm.LastException IsNot Nothing Then Throw dm.LastException
            If found.Rows.Count = 0 Then Throw New Exceptions.LocalizedException(New ArgumentException(MessageId, NameOf(MessageId)))
            Return found.Rows(0)
        End Function

        ''' <summary>Keeps the new files (those with content) as documents of the row and lists them as the message's.</summary>
        Private Shared Sub Attach(dm As Data.DataManager, MessageId As String, ObjectName As String, ObjectId As String, Attachments As Attachment())
            If Attachments Is Nothing Then Return
            For Each a As Attachment In Attachments.Where(Function(x) String.IsNullOrEmpty(x.DocGuid) AndAlso Not String.IsNullOrEmpty(x.Base64))
                Dim docGuid As String = DocumentManager.SetDocumentELVAVEL(ObjectName, ObjectId, a.Name, a.DocumentType, a.Base64, Nothing, Nothing, Nothing, "Chatter", Nothing, False, False, GlobalVars.ConfToken, Nothing)
                dm.ExecuteSql("INSERT INTO ChatterAttachments (MessageId, DocGuid) VALUES (@MessageId, @DocGuid)", Params(dm, "@MessageId", MessageId, "@DocGuid", docGuid))
                If dm.LastException IsNot Nothing Then Throw dm.LastException
            Next
        End Sub

        ''' <summary>Removes the files of the messages MessageIds, but those of keep, with their documents.</summary>
        Private Shared Sub Detach(dm As Data.DataManager, MessageIds As IEnumerable(Of String), keep As IEnumerable(Of String))
            Dim files As DataTable = dm.DataTable("SELECT a.MessageId, a.DocGuid, m.ObjectName, m.ObjectId FROM ChatterAttachments a JOIN ChatterMessages m ON m.MessageId = a.MessageId " &
                                                  "WHERE FIND_IN_SET(a.MessageId, @MessageIds) > 0", Params(dm, "@MessageIds", String.Join(",", MessageIds)))
            If dm.LastException IsNot Nothing Then Throw dm.LastException
            For Each f As DataRow In files.Rows
                If keep.Contains(f("DocGuid").ToString()) Then Continue For
                DocumentManager.RemoveDocument(f("DocGuid").ToString(), f("ObjectName").ToString(), f("ObjectId").ToString())
                dm.ExecuteSql("DELETE FROM ChatterAttachments WHERE MessageId = @MessageId AND DocGuid = @DocGuid", Params(dm, "@MessageId", f("MessageId").ToString(), "@DocGuid", f("DocGuid").ToString()))
                If dm.LastException IsNot Nothing Then Throw dm.LastException
            Next
        End Sub

        ''' <summary>
        ''' Gives the users of Mentions (but those of Previous and the author) a notice of the message that leads to
        ''' ChatterLink, and pushes the online users' notice badges.
        ''' </summary>
        Private Shared Sub NotifyMentions(dm As Data.DataManager, MessageId As String, ObjectName As String, ObjectId As String, Content As String, ChatterLink As String, Mentions As String, Previous As String)
            Dim known As New HashSet(Of String)(Ids(Previous)) From {GlobalVars.ConfToken.UserSecurity.UserId}
            Dim users As String = String.Join(",", Ids(Mentions).Where(Function(u) Not known.Contains(u)))
            If users.Length = 0 Then Return
            dm.ExecuteSql("INSERT INTO Notices (NotType, NotMessage, Href, NotDate, NotPubDate, CodOrig, NumIdOrig, IdRel) VALUES (@NotType, @Content, @ChatterLink, NOW(), NOW(), @ObjectName, @ObjectId, @MessageId); " &
                          "INSERT INTO NoticeUsers (NotIdent, IdUser) SELECT LAST_INSERT_ID(), u.Id FROM AspNetUsers u WHERE FIND_IN_SET(u.Id, @Mentions) > 0",
                          Params(dm, "@NotType", "Chatter", "@Content", Content, "@ChatterLink", ChatterLink, "@ObjectName", ObjectName, "@ObjectId", ObjectId, "@MessageId", MessageId, "@Mentions", users))
            If dm.LastException IsNot Nothing Then Throw dm.LastException
            Notices.UpdateNoticeBadge(Nothing, New Processing.ProcessManager.ProcessHelper())
        End Sub

        ''' <summary>The ids of a list joined by commas.</summary>
        Private Shared Function Ids(list As String) As IEnumerable(Of String)
            Return If(list, String.Empty).Split(","c).Select(Function(s) s.Trim()).Where(Function(s) s.Length > 0).Distinct()
        End Function

    End Class

End Namespace
