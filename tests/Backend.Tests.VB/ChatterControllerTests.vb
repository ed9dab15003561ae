Imports System.Web.Mvc
Imports OBRIVIA.Controlers.UI
Imports OBRIVIA.SignalR
Imports OBRIVIA.Web
Imports Message = OBRIVIA.UI.Chatter.Message

''' <summary>The jobs of 010's chatter and notify controllers, called as the routes call them.</summary>
Public Class ChatterControllerTests
    Inherits SignedInTest

    ''' <summary>
    ''' Id of the user whom SignIn() with no argument signs in. The notify test relies on this: a
    ''' NoticeUsers row for this id raises the signed-in badge by one. The first test shows that
    ''' this author gets no notice of a message even when it mentions him.
    ''' </summary>
    Private Const Admin As String = "00000000-0000-0000-0000-000000000001"

    ''' <summary>An object (NewObject) with the administrator signed in.</summary>
    Private Shared Function SignedInObject() As String
        ' Returns the new object's name (t), which the chatter calls take as ObjectName, with the
        ' administrator signed in once it exists.
        Dim t As String = ObjectsTests.NewObject()
        SignIn()
        Return t
    End Function

    ''' <summary>A new user, u + tag, whose id is tag.</summary>
    Private Shared Function NewUser() As String
        ' "u" plus 8 hex digits, for example "u1a2b3c4d". Marking the tag makes RemoveMarked
        ' delete, when the test ends, every text row holding it, including this user and the
        ' notices addressed to him.
        Dim tag As String = Database.Mark("u" & Guid.NewGuid().ToString("N").Substring(0, 8))
        ' @p0 appears twice but is bound once, so Id and UserName get the same value.
        Database.Execute("INSERT INTO AspNetUsers (Id, UserName) VALUES (@p0, @p0)", tag)
        Return tag
    End Function

    ''' <summary>
    ''' Each attachment's content is the UTF-8 bytes of its own name, so "a.txt" travels as Base64
    ''' "YS50eHQ=". Files with different names therefore have different content.
    ''' </summary>
    Private Shared Function File(name As String) As OBRIVIA.UI.Chatter.Attachment
        Return New OBRIVIA.UI.Chatter.Attachment With {.Name = name, .DocumentType = "text/plain", .Base64 = Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes(name))}
    End Function

    <Fact>
    Public Sub AMessageKeepsItsFileAndNotifiesTheMentionedUserWithHisBadge()
        Dim t As String = SignedInObject()
        Dim user As String = NewUser()
        ' Sends go to a recording hub context instead of SignalR, so the badge pushed to each user
        ' can be read back from context.Sent.
        Dim context As New EventsTests.RecordingContext()
        Dim before As Microsoft.AspNet.SignalR.IHubContext = Events.HubContext
        Try
            Events.HubContext = context
            ' Registers the mentioned user as online, so a push is recorded for him under the key
            ' "user:" plus his id.
            Events.OnlineUsers(user) = New Events.OnlineUser With {.ConnectionId = user, .Username = user}
            Dim c As New ChatterController()
            Dim first As Message = Data(Of List(Of Message))(c.SetMessage(t, "1", Nothing, "hi", {File("a.txt")}, "<b>hi</b>", user & "," & Admin, "/row/1"))(0)
            ' Marks the message id so that rows keyed by it (for example notices whose IdRel holds
            ' it) are removed when the test ends.
            Database.Mark(first.MessageId.ToString())
            Assert.Equal("a.txt", first.Attachments.Single().Name)
            ' The new user had no notices before, so the badge pushed with this message is exactly
            ' 1.
            Assert.Equal(1L, CLng(CType(context.Sent.Single(Function(s) s.Key = "user:" & user).Value.sender, Dictionary(Of String, Object))("Badge")))
            Assert.Equal("/row/1", Database.Scalar("SELECT n.Href FROM Notices n JOIN NoticeUsers nu ON nu.NotIdent = n.NotIdent WHERE nu.IdUser = @p0", user))
            ' The author is mentioned too (Admin), yet no notice for this message reaches him.
            Assert.Equal(0L, CLng(Database.Scalar("SELECT COUNT(*) FROM NoticeUsers nu JOIN Notices n ON n.NotIdent = nu.NotIdent WHERE nu.IdUser = @p0 AND n.IdRel = @p1", Admin, first.MessageId.ToString())))
            ' Passing first.MessageId as the parent makes this a reply rather than a new top-level
            ' message.
            Data(Of List(Of Message))(c.SetMessage(t, "1", first.MessageId, "re", Nothing, "re", Nothing, Nothing))
            ' The feed for object id "1" holds one top-level message, with the reply nested under
            ' it rather than listed beside it. The feed of id "2" of the same object is empty, so
            ' messages are kept per object id.
            Dim feed As List(Of Message) = Data(Of List(Of Message))(c.GetMessages(t, "1"))
            Assert.Equal("re", feed.Single().Replies.Single().Content)
            Assert.Empty(Data(Of List(Of Message))(c.GetMessages(t, "2")))
        Finally
            ' Events.HubContext and OnlineUsers are shared state, so they are restored even when
            ' an assertion fails, leaving them clean for the other tests.
            Events.HubContext = before
            Events.OnlineUsers.TryRemove(user, Nothing)
        End Try
    End Sub

    <Fact>
    Public Sub OnlyTheAuthorUpdatesOrDeletesAMessageAndNewMentionsAloneAreNotified()
        Dim t As String = SignedInObject()
        Dim user As String = NewUser()
        Dim other As String = NewUser()
        Dim c As New ChatterController()
        Dim m As Message = Data(Of List(Of Message))(c.SetMessage(t, "1", Nothing, "hi", {File("a.txt")}, "hi", user, Nothing))(0)
        ' The attachment as returned by the save; passing it back to UpdateMessage keeps the
        ' stored file instead of uploading it again.
        Dim kept As OBRIVIA.UI.Chatter.Attachment = m.Attachments(0)
        ' The reply's own file r.txt is among the files that the last assertion expects gone once
        ' the parent is deleted.
        Data(Of List(Of Message))(c.SetMessage(t, "1", m.MessageId, "re", {File("r.txt")}, "re", Nothing, Nothing))
        ' The mentions become user (already notified) plus other (new). The counts of one each
        ' that follow show that only the added mention gets a new notice.
        Dim updated As Message = Data(Of List(Of Message))(c.UpdateMessage(m.MessageId.ToString(), "hi all", {kept, File("b.txt")}, "hi all", user & "," & other, t, "1", Nothing))(0)
        Assert.Equal("a.txt,b.txt", String.Join(",", updated.Attachments.Select(Function(a) a.Name)))
        Assert.Equal(1L, CLng(Database.Scalar("SELECT COUNT(*) FROM NoticeUsers WHERE IdUser = @p0", user)))
        Assert.Equal(1L, CLng(Database.Scalar("SELECT COUNT(*) FROM NoticeUsers WHERE IdUser = @p0", other)))
        ' A message whose author is user, not the signed-in administrator; its id is marked for
        ' removal at the end.
        Database.Execute("INSERT INTO ChatterMessages (MessageId, ObjectName, ObjectId, Content, UserId, UserName, CreatedDate) VALUES (@p0, @p1, '1', 'theirs', @p2, @p2, NOW())", Database.Mark(Guid.NewGuid().ToString()), t, user)
        Dim theirs As String = Database.Scalar("SELECT MessageId FROM ChatterMessages WHERE ObjectName = @p0 AND UserId = @p1", t, user).ToString()
        ' Deleting another author's message gives a Jerror instead of the feed.
        Assert.IsType(Of OBRIVIA.Jerror)(CType(c.DeleteMessage(theirs, t, "1"), JsonResult).Data)
        ' Deleting the own message returns the remaining feed, where only "theirs" is left, so the
        ' reply went with its parent.
        Assert.Equal("theirs", Data(Of List(Of Message))(c.DeleteMessage(m.MessageId.ToString(), t, "1")).Single().Content)
        ' No ObjectDocuments row of t is left: the kept a.txt, the added b.txt and the reply's
        ' r.txt are all gone.
        Assert.Equal(0L, CLng(Database.Scalar("SELECT COUNT(*) FROM ObjectDocuments WHERE ObjectName = @p0", t)))
    End Sub

    <Fact>
    Public Sub MentionsOfferTheUsersWhoMaySeeTheObject()
        Dim t As String = SignedInObject()
        Dim user As String = NewUser()
        Dim hidden As String = NewUser()
        ' A CanView = 0 row for hidden alone on object t; user has no row and still appears among
        ' the mentions.
        Database.Execute("INSERT INTO SecurityObjects (PrincipalType, PrincipalId, ObjectName, CanView) VALUES ('User', @p0, @p1, 0)", hidden, t)
        Dim users As List(Of OBRIVIA.UI.Chatter.MentionUser) = Data(Of List(Of OBRIVIA.UI.Chatter.MentionUser))(New ChatterController().SetMentions(t))
        Assert.Contains(users, Function(u) u.UserId = user)
        Assert.DoesNotContain(users, Function(u) u.UserId = hidden)
    End Sub

    <Fact>
    Public Sub NotifyReadsMarksAndCountsTheSignedInUsersNotices()
        SignIn()
        Dim c As New NotifyController()
        ' Baseline badge of the signed-in user, since earlier tests may have left him notices.
        Dim count As Integer = Data(Of Integer)(c.GetBadgeValue())
        Database.Execute("INSERT INTO Notices (NotMessage) VALUES ('mine'), ('theirs')")
        ' Both notices come from one INSERT, and MAX - 1 is taken as the first one ('mine'). For
        ' example, idents 41 and 42 give "41".
        Dim mine As String = Database.Scalar("SELECT MAX(NotIdent) - 1 FROM Notices").ToString()
        ' These rows hold no marked name, so their cleanup is registered explicitly; the LEFT JOIN
        ' also removes their NoticeUsers rows.
        Database.AtEnd("DELETE n, u FROM Notices n LEFT JOIN NoticeUsers u ON u.NotIdent = n.NotIdent WHERE n.NotIdent IN (@p0, @p0 + 1)", CInt(mine))
        ' Notice "mine" goes to the signed-in Admin and the next one to a fresh user.
        Database.Execute("INSERT INTO NoticeUsers (NotIdent, IdUser) VALUES (@p0, @p1), (@p0 + 1, @p2)", CInt(mine), Admin, NewUser())
        Assert.Equal(count + 1, Data(Of Integer)(c.GetBadgeValue()))
        Assert.Equal("mine", Data(Of OBRIVIA.UI.Notify.NoticeResult)(c.GetNotice(mine)).Notice("NotMessage"))
        ' The other user's notice is refused with a Jerror.
        Assert.IsType(Of OBRIVIA.Jerror)(CType(c.GetNotice((CInt(mine) + 1).ToString()), JsonResult).Data)
        ' After it is marked read, the badge returns to the baseline, so the badge counts unread
        ' notices only.
        Assert.True(Data(Of Boolean)(c.SetNoticeIsRead(mine)))
        Assert.Equal(count, Data(Of Integer)(c.GetBadgeValue()))
    End Sub

End Class
