Imports OBRIVIA.Controlers.UI
Imports OBRIVIA.UI
Imports OBRIVIA.Utilities.General
Imports OBRIVIA.Web

''' <summary>The jobs of 010's scheduler, scheduler view and year scheduler controllers, called as the routes call them.</summary>
Public Class CalendarControllerTests
    Inherits SignedInTest

    ''' <summary>
    ''' An object (NewObject) with dated rows a (1 March 9:30, 90 minutes, of admin), b (2 March, of other) and c (1 April, of admin),
    ''' a module and scheduler of its name with one source over them, a holiday, and the administrator signed in.
    ''' </summary>
    Private Shared Function NewCalendar() As String
        Dim t As String = ObjectsTests.NewObject()
        ' These columns are the ones the source row below names as StartDate 'Day', StartTime
        ' 'At', Duration 'Minutes' and UserIdField 'Owner'.
        Database.Execute("ALTER TABLE " & t & " ADD `Day` date NULL, ADD `At` time NULL, ADD Minutes int NULL, ADD Owner varchar(50) NULL")
        Database.Execute("UPDATE ConfigObjectViews SET `SQL` = @p1 WHERE ObjectName = @p0", t, "SELECT * FROM " & t)
        ' The rows a and c get admin's AspNetUsers Id as Owner, while b keeps the literal 'other',
        ' so a user filter can tell them apart. Rows inserted as a, b, c get Ids 1, 2, 3, as the
        ' titles checked later show.
        Database.Execute("INSERT INTO " & t & " (Name, `Day`, `At`, Minutes, Owner) SELECT n, d, h, m, IF(o = 'other', o, (SELECT Id FROM AspNetUsers WHERE UserName = 'admin')) FROM (SELECT 'a' n, '2026-03-01' d, '09:30' h, 90 m, 'admin' o UNION SELECT 'b', '2026-03-02', NULL, NULL, 'other' UNION SELECT 'c', '2026-04-01', NULL, NULL, 'admin') r")
        ' ComboSQL yields a single choice, admin, which the year test reads back through
        ' GetSchedulerCombo.
        Database.Execute("INSERT INTO SchedulerSettings (SchedulerName, DefaultView, ComboSQL) VALUES (@p0, 'month', 'SELECT u.Id AS Value, u.UserName AS Text FROM AspNetUsers u WHERE u.UserName = ''admin''')", t)
        ' TokenDefault is set to 1 on the only source, and its DescripTemplate '{Name} #{Id}'
        ' builds titles such as "a #1".
        Database.Execute("INSERT INTO SchedulerSources (SchedulerName, SourceOrder, StartDate, StartTime, Duration, DescripTemplate, KeyFields, Color, UserIdField, TokenDefault) VALUES (@p0, 1, 'Day', 'At', 'Minutes', '{Name} #{Id}', 'Id', '#f00', 'Owner', 1)", t)
        ' The second holiday falls on 2027-01-01, the end of the year test's range, which expects
        ' only "Holiday", so that end date is not included.
        Database.Execute("INSERT INTO SchedulerHolidays (SchedulerName, HolidayDate, Descrip) VALUES (@p0, '2026-03-19', 'Holiday'), (@p0, '2027-01-01', 'Next year')", t)
        ' The module links the scheduler name to object name t & "s", which the controllers below
        ' take as their first argument.
        Database.Execute("INSERT INTO Modules (ModuleName, TypeId, ObjectName, SchedulerName) VALUES (@p0, 'scheduler', @p1, @p0)", t, t & "s")
        SignIn()
        Return t
    End Function

    ''' <summary>
    ''' Titles are joined in the order returned, so the assertions check the order as well.
    ''' </summary>
    Private Shared Function Titles(events As IEnumerable(Of Scheduler.SchedulerEvent)) As String
        Return String.Join(",", events.Select(Function(e) e.Title))
    End Function

    <Fact>
    Public Sub SchedulerControllerGivesTheTemplateTheSourcesAndTheEventsOfTheMonth()
        Dim t As String = NewCalendar()
        Dim c As New SchedulerController()
        Assert.Equal("month", Data(Of BaseCollection)(c.GetSchedulerTemplate(t))("DefaultView"))
        Dim source As SchedulerView.SchedulerConfigResult = Data(Of SchedulerView.SchedulerConfigResult())(c.GetSchedulerConfig(t)).Single()
        ' Only a comes back: c falls on 1 April, the range end, and b belongs to 'other' while
        ' TokenDefault is set and no user is passed.
        Dim events = Data(Of List(Of Scheduler.SchedulerEvent))(c.GetSchedulerResult(t & "s", Nothing, "2026-03-01", "2026-04-01", source.StartDate, Nothing, source.StartTime, Nothing,
            source.Duration, source.DescripTemplate, source.Keys, source.Color, source.UserIdField, Nothing, Nothing, Nothing, source.TokenDefault, Nothing))
        Dim a As Scheduler.SchedulerEvent = events.Single()
        Assert.Equal("a #1", a.Title)
        Assert.Equal("2026-03-01T09:30:00", a.Start)
        ' End is Start plus Minutes: 09:30 plus 90 minutes gives 11:00.
        Assert.Equal("2026-03-01T11:00:00", a.End)
        Assert.Equal("#f00", a.Color)
        Assert.Equal("1", a.Id)
        ' With only Day, the '{Name}' template and the user 'other', only b matches.
        Assert.Equal("b", Titles(Data(Of List(Of Scheduler.SchedulerEvent))(c.GetSchedulerResult(t & "s", Nothing, "2026-03-01", "2026-04-01", "Day", Nothing, Nothing, Nothing,
            Nothing, "{Name}", Nothing, Nothing, "Owner", "other", Nothing, Nothing, Nothing, Nothing))))
    End Sub

    <Fact>
    Public Sub SchedulerViewControllerReadsThePageObjectsRowsThroughTheModulesSources()
        Dim t As String = NewCalendar()
        Dim c As New SchedulerViewController()
        Dim sources = Data(Of SchedulerView.SchedulerConfigResult())(c.GetSchedulerConfig(t))
        ' Clearing TokenDefault stops the owner filter, so the "Id > 1" filter alone removes a and
        ' leaves b and c.
        sources(0).TokenDefault = Nothing
        Dim view = Data(Of SchedulerView.SchedulerViewResult)(c.GetSchedulerViewConfig(t & "s", "Id > 1", t, "2026-03-01", "2027-01-01", Nothing, sources))
        Assert.Equal("b #2,c #3", Titles(view.Events))
        Assert.Equal("month", view.Settings("DefaultView"))
        ' Row b has no time and no duration, so it starts at midnight and has no End.
        Assert.Equal("2026-03-02T00:00:00", view.Events(0).Start)
        Assert.Null(view.Events(0).End)
    End Sub

    <Fact>
    Public Sub SchedulerYearControllerGivesHolidaysTheChosenUsersEventsAndTheChoices()
        Dim t As String = NewCalendar()
        Dim c As New SchedulerYearController()
        Assert.Equal("Holiday", Data(Of List(Of BaseCollection))(c.GetSchedulerHolidays(t, "2026-01-01", "2027-01-01")).Single()("Descrip"))
        ' Choosing the user "other" yields only b, while passing Nothing below returns the admin's
        ' a and c across both months.
        Dim year = Data(Of SchedulerView.SchedulerViewResult)(c.GetSchedulerYearConfig(t & "s", Nothing, t, "2026-01-01", "2027-01-01", Nothing, "other"))
        Assert.Equal("b #2", Titles(year.Events))
        Assert.Equal("a #1,c #3", Titles(Data(Of SchedulerView.SchedulerViewResult)(c.GetSchedulerYearConfig(t & "s", Nothing, t, "2026-01-01", "2027-01-01", Nothing, Nothing)).Events))
        ' The combo comes from the ComboSQL stored in SchedulerSettings.
        Assert.Equal("admin", Data(Of List(Of BaseCollection))(c.GetSchedulerCombo(t)).Single()("Text"))
    End Sub

End Class
