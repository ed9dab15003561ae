Imports OBRIVIA.Configuration.Tokens
Imports OBRIVIA.Objects
Imports OBRIVIA.Processing
Imports OBRIVIA.SignalR

''' <summary>The process that SchedulerTests' job runs.</summary>
Public Class SchedulerTestProcesses

    ''' <summary>
    ''' A process method is found through ConfigProcesses by assembly, class and method name. Tag
    ''' comes from the job's Params JSON, and Ret's token gives the user, so Tag "by " run as admin
    ''' sets Name to "by admin".
    ''' </summary>
    Public Shared Function Stamp(Entity As EntityObject, Tag As String, ByRef Ret As ProcessManager.ProcessHelper) As Boolean
        Entity("Name") = Tag & Ret.ConfToken.UserSecurity.UserName
        Return Entity.Update()
    End Function

End Class

Public Class SchedulerTests
    Inherits ProgramTest

    ''' <summary>
    ''' Same as QueueTests' Run, but with a caller-given token. When there is no exception, the
    ''' failure message is the process name.
    ''' </summary>
    Private Shared Function Run(process As String, entity As IEntity, token As ConfToken) As ProcessManager.ProcessHelper
        Dim ret As ProcessManager.ProcessHelper = New ProcessManager(process, token).run(entity, Nothing, True)
        Assert.True(ret.Success, If(ret.LastException Is Nothing, process, ret.LastException.ToString()))
        Return ret
    End Function

    Private Shared Function Scheduled(name As String, group As String) As Long
        ' A job counts only when its Quartz details join a cron trigger of the same scheduler and
        ' job name. The result is therefore 1 while the job is scheduled and 0 once it is not.
        Return CLng(Database.Scalar("SELECT COUNT(*) FROM QRTZ_JOB_DETAILS d JOIN QRTZ_CRON_TRIGGERS c ON c.SCHED_NAME = d.SCHED_NAME JOIN QRTZ_TRIGGERS t ON t.SCHED_NAME = c.SCHED_NAME AND t.TRIGGER_NAME = c.TRIGGER_NAME AND t.JOB_NAME = d.JOB_NAME WHERE d.JOB_NAME = @p0 AND d.JOB_GROUP = @p1", name, group))
    End Function

    <Fact>
    Public Sub AJobIsScheduledRunsAsItsUserAndIsLoggedThenMovedAndDeleted()
        Dim t As String = ObjectsTests.NewObject()
        Database.Execute("INSERT INTO " & t & " (Name) VALUES ('old')")
        ' Process t is mapped to Stamp in this test assembly.
        Database.Execute("INSERT INTO ConfigProcesses (codigo, cpr_file, cpr_class_name, cpr_method_name) VALUES (@p0, 'Backend.Tests.VB.dll', 'SchedulerTestProcesses', 'Stamp')", t)
        ' This trigger fires yearly at midnight on 1 January, starting in 2090, so during the test
        ' the job runs only when it is triggered by hand.
        Database.Execute("INSERT INTO CronTriggers (CronExpression, StartDate, Immediate) VALUES ('0 0 0 1 1 ?', '2090-01-01', 1)")
        ' The MAX id read right after each insert is the id of the row just inserted.
        Dim valid As Object = Database.Scalar("SELECT MAX(CronTriggerId) FROM CronTriggers")
        ' Hour 25 is out of range, yet a direct insert stores it. The job update that uses it must
        ' then fail.
        Database.Execute("INSERT INTO CronTriggers (CronExpression) VALUES ('0 0 25 * * ?')")
        Dim invalid As Object = Database.Scalar("SELECT MAX(CronTriggerId) FROM CronTriggers")
        Dim token As ConfToken = OBRIVIA.Web.GlobalVars.CreateConfToken("admin")
        Dim job As New EntityObject("Job", token)
        Try
            job("Name") = "j" & t : job("JobGroup") = t : job("ProcessName") = t : job("Params") = "{""Tag"":""by ""}"
            ' Where picks the 'old' row, and Username sets the user the job runs as.
            job("TableName") = t : job("Where") = "Name = 'old'" : job("Username") = "admin" : job("CronTriggerId") = valid
            Assert.True(job.Insert(), job.LastException?.ToString())
            Assert.Equal(1L, Scheduled("j" & t, t))
            ' The next fire time, in ticks, must not be earlier than midnight 2090-01-01 at
            ' UTC+14. No zone reaches that date earlier, so the check holds whatever zone the
            ' trigger uses.
            Assert.True(CLng(Database.Scalar("SELECT NEXT_FIRE_TIME FROM QRTZ_TRIGGERS WHERE JOB_NAME = @p0", "j" & t)) >= New DateTimeOffset(2090, 1, 1, 0, 0, 0, TimeSpan.FromHours(14)).UtcTicks, "fires before its start")

            ' TriggerJob only starts the job, so the log row is polled up to 100 times at 100 ms
            ' intervals, about ten seconds, until JobEnd is set.
            Run("TriggerJob", job, token)
            Dim logged As Object = Nothing
            For i As Integer = 1 To 100
                logged = Database.Scalar("SELECT CONCAT(HasError, ' ', Description) FROM JobsLog WHERE Name = @p0 AND JobEnd IS NOT NULL", "j" & t)
                If logged IsNot Nothing Then Exit For
                Threading.Thread.Sleep(100)
            Next
            ' HasError must be 0, followed by the finished message for process t.
            Assert.Equal("0 Process " & t & " finished.", logged)
            ' Name equals Tag plus the run's user name, which shows the job ran as admin with its
            ' Params.
            Assert.Equal("by admin", Database.Scalar("SELECT Name FROM " & t))

            Dim moved As New EntityObject("Job", "JobId = " & job("JobId").ToString(), token)
            moved("Name") = "k" & t
            Assert.True(moved.Update(), moved.LastException?.ToString())
            ' Renaming the job moves its schedule from the old name to the new one.
            Assert.Equal(0L, Scheduled("j" & t, t))
            Assert.Equal(1L, Scheduled("k" & t, t))

            Dim broken As New EntityObject("Job", "JobId = " & job("JobId").ToString(), token)
            broken("CronTriggerId") = invalid
            ' With the invalid trigger the update is refused, with a message saying the jobs could
            ' not be started.
            Assert.False(broken.Update())
            Assert.StartsWith("The jobs could not be started: ", broken.LastException.Message)

            Dim idle As New EntityObject("Job", "JobId = " & job("JobId").ToString(), token)
            idle("Active") = False
            Assert.True(idle.Update(), idle.LastException?.ToString())
            ' A job that is not active loses its schedule.
            Assert.Equal(0L, Scheduled("k" & t, t))

            Dim gone As New EntityObject("Job", "JobId = " & job("JobId").ToString(), token)
            Assert.True(gone.Delete(), gone.LastException?.ToString())
            Assert.Equal(0L, CLng(Database.Scalar("SELECT COUNT(*) FROM Jobs WHERE JobGroup = @p0", t)))
        Finally
            ' Cleanup runs whether or not the test passed. Shutdown(True) waits for running jobs
            ' to complete.
            Database.Execute("DELETE FROM Jobs WHERE JobGroup = @p0", t)
            Database.Execute("DELETE FROM CronTriggers WHERE CronTriggerId IN (@p0, @p1)", valid, invalid)
            OBRIVIA.QuartzSheduler.JobScheduler.CreateScheduler().Shutdown(True)
        End Try
    End Sub

    <Fact>
    Public Sub AScheduleWithABadExpressionIsRefused()
        Dim cron As New EntityObject("CronTrigger", OBRIVIA.Web.GlobalVars.CreateConfToken("admin"))
        ' Second 61 is out of range; the insert is refused and nothing is stored.
        cron("CronExpression") = "61 * * * * ?"
        Assert.False(cron.Insert())
        Assert.Contains("between 0 and 59", cron.LastException.Message)
        Assert.Equal(0L, CLng(Database.Scalar("SELECT COUNT(*) FROM CronTriggers WHERE CronExpression = '61 * * * * ?'")))
    End Sub

    <Fact>
    Public Sub EachOnlineUserGetsTheCountOfTheNoticesItHasNotSeen()
        Dim tag As String = Database.Mark(Guid.NewGuid().ToString("N").Substring(0, 8))
        Database.Execute("INSERT INTO AspNetUsers (Id, UserName) VALUES (@p0, @p0)", "n" & tag)
        Database.Execute("INSERT INTO Notices (NotMessage) VALUES (@p0), (@p0)", tag)
        ' Of the two notices with this message, the one with the lower NotIdent gets an expiry
        ' date in the past.
        Database.Execute("UPDATE Notices SET NotExpDate = '2000-01-01' WHERE NotMessage = @p0 ORDER BY NotIdent LIMIT 1", tag)
        ' The cross join with Seen 0 and 1 gives the user four rows: each notice once unseen and
        ' once seen. The badge must count only the unexpired unseen one, which is 1.
        Database.Execute("INSERT INTO NoticeUsers (NotIdent, IdUser, NotSeen) SELECT n.NotIdent, @p0, s.Seen FROM Notices n, (SELECT 0 AS Seen UNION SELECT 1) s WHERE n.NotMessage = @p1", "n" & tag, tag)
        Dim context As New EventsTests.RecordingContext()
        ' The hub context is shared by the process. The recording one replaces it here, and the
        ' Finally block puts the original back.
        Dim before As Microsoft.AspNet.SignalR.IHubContext = Events.HubContext
        Try
            Events.HubContext = context
            Events.OnlineUsers(tag) = New Events.OnlineUser With {.ConnectionId = tag, .Username = "n" & tag}
            ' The second online user has no notices at all, so its badge must be 0.
            Events.OnlineUsers(tag & "x") = New Events.OnlineUser With {.ConnectionId = tag & "x", .Username = "x" & tag}
            Run("UpdateNoticeBadge", Nothing, OBRIVIA.Web.GlobalVars.CreateConfToken("admin"))
            ' Each recorded send is keyed by user, and its sender dictionary carries the Badge
            ' count.
            Dim badges As Dictionary(Of String, Object) = context.Sent.ToDictionary(Function(s) s.Key, Function(s) CType(s.Value.sender, Dictionary(Of String, Object))("Badge"))
            Assert.Equal(1L, CLng(badges("user:n" & tag)))
            Assert.Equal(0L, CLng(badges("user:x" & tag)))
            ' The first message's masterIdentity is checked as well.
            Assert.Equal("XAD", context.Sent.First().Value.masterIdentity)
        Finally
            Events.HubContext = before
            ' The two fake online users are removed so later tests do not see them.
            Events.OnlineUsers.TryRemove(tag, Nothing)
            Events.OnlineUsers.TryRemove(tag & "x", Nothing)
        End Try
    End Sub

End Class
