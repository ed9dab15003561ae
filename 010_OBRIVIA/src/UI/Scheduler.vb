Imports System.Globalization
Imports System.Text.RegularExpressions
Imports OBRIVIA.Objects
Imports OBRIVIA.Utilities.General
Imports OBRIVIA.Web

Namespace UI

    ''' <summary>
    ''' A calendar of collections' rows: the settings of a module's scheduler (SchedulerSettings, named by the module's
    ''' SchedulerName), its sources (SchedulerSources: whose rows are events, read from which fields) and the events of
    ''' a source between two days.
    ''' </summary>
    Public NotInheritable Class Scheduler

        Private Sub New()
        End Sub

        ''' <summary>One event: its id (the source's key values), text, start and end (ISO 8601), whether all day, colours and row.</summary>
        Public Class SchedulerEvent
            Public Id As String
            Public Title As String
            Public Start As String
            Public [End] As String
            Public AllDay As Boolean
            Public Color As String
            Public TextColor As String
            Public Keys As BaseCollection
            Public ObjectName As String
            Public ObjectWhere As String
        End Class

        ''' <summary>How the module's scheduler shows: its name, description, first view, first day of the week, calendar options.</summary>
        Public Shared Function GetSchedulerTemplate(ModuleName As String) As BaseCollection
            Dim name As String = SchedulerName(ModuleName)
            Dim found As List(Of BaseCollection) = Timeline.Read("SELECT s.SchedulerName, s.Descrip, s.DefaultView, s.FirstDay, s.JsonOptions FROM SchedulerSettings s WHERE s.SchedulerName = @SettingName", name)
            If found.Count = 0 Then Throw New Exceptions.LocalizedException(New ArgumentException(name, NameOf(ModuleName)))
            Return found(0)
        End Function

        ''' <summary>The sources of the scheduler named Scheduler, in order (none when it has none).</summary>
        Public Shared Function GetSchedulerConfig(Scheduler As String) As SchedulerView.SchedulerConfigResult()
            Dim rows As List(Of BaseCollection) = Timeline.Read("SELECT s.* FROM SchedulerSources s WHERE s.SchedulerName = @SettingName ORDER BY s.SourceOrder", Scheduler)
            Dim f = Function(r As BaseCollection, n As String) As String
                        Return If(Util.IsBlank(r(n)), Nothing, r(n).ToString())
                    End Function
            Return rows.Select(Function(r) New SchedulerView.SchedulerConfigResult With {
                .ObjectName = f(r, "ObjectName"), .ViewName = f(r, "ViewName"), .StartDate = f(r, "StartDate"), .EndDate = f(r, "EndDate"),
                .StartTime = f(r, "StartTime"), .EndTime = f(r, "EndTime"), .Duration = f(r, "Duration"), .DescripTemplate = f(r, "DescripTemplate"),
                .Keys = If(f(r, "KeyFields") Is Nothing, Nothing, f(r, "KeyFields").Split(","c).Select(Function(k) k.Trim()).ToArray()),
                .Color = f(r, "Color"), .UserIdField = f(r, "UserIdField"), .Filter = f(r, "Filter"), .TextColor = f(r, "TextColor"),
                .AdditionalWhere = f(r, "AdditionalWhere"), .TokenDefault = f(r, "TokenDefault"), .AllDayField = f(r, "AllDayField")}).ToArray()
        End Function

        ''' <summary>The events of ObjectName's rows (through its view ViewName) from the day Start up to End (not included), read as the other arguments say (see SchedulerView.SchedulerConfigResult).</summary>
        Public Shared Function GetSchedulerResult(ObjectName As String, ViewName As String, Start As String, [End] As String, StartDate As String, EndDate As String,
                                                  StartTime As String, EndTime As String, Duration As String, DescripTemplate As String, Keys As String(), Color As String,
                                                  UserIdField As String, Filter As String, TextColor As String, AdditionalWhere As String, TokenDefault As String,
                                                  AllDayField As String) As List(Of SchedulerEvent)
            Dim source As New SchedulerView.SchedulerConfigResult With {.ObjectName = ObjectName, .ViewName = ViewName, .StartDate = StartDate, .EndDate = EndDate,
                .StartTime = StartTime, .EndTime = EndTime, .Duration = Duration, .DescripTemplate = DescripTemplate, .Keys = Keys, .Color = Color,
                .UserIdField = UserIdField, .Filter = Filter, .TextColor = TextColor, .TokenDefault = TokenDefault, .AllDayField = AllDayField}
            Return Events(New EntityCollection(ObjectName, GlobalVars.ConfToken), source, Start, [End], AdditionalWhere)
        End Function

        ''' <summary>The name of the module's scheduler; a module without one is an error.</summary>
        Friend Shared Function SchedulerName(ModuleName As String) As String
            Dim envModule As Environment.ModuleDefinition = GlobalVars.ConfToken.EnvironmentSettings.GetModule(ModuleName)
            If envModule Is Nothing OrElse Util.IsBlank(envModule.SchedulerName) Then Throw New Exceptions.LocalizedException(New ArgumentException(ModuleName, NameOf(ModuleName)))
            Return envModule.SchedulerName
        End Function

        ''' <summary>
        ''' The events of the collection's rows that the source finds: those of AdditionalWhere and the source's, of the user
        ''' (the source's Filter, else the signed-in user when TokenDefault) in UserIdField, running on some day from Start
        ''' up to End (not included), by their start.
        ''' </summary>
        Friend Shared Function Events(coll As EntityCollection, source As SchedulerView.SchedulerConfigResult, Start As String, [End] As String, AdditionalWhere As String) As List(Of SchedulerEvent)
            If Not coll.CanView() Then Throw New Exceptions.LocalizedException(New UnauthorizedAccessException(coll.Name))
            If Util.IsBlank(source.StartDate) Then Throw New Exceptions.LocalizedException(New ArgumentException(coll.Name, NameOf(source.StartDate)))
            Dim dm As Data.DataManager = coll.DataManager
            Dim first As String = dm.QuoteName(source.StartDate)
            Dim conditions As New List(Of String) From {AdditionalWhere, source.AdditionalWhere}
            Dim params As New List(Of System.Data.Common.DbParameter)
            If Not Util.IsBlank(Start) Then
                conditions.Add(If(Util.IsBlank(source.EndDate), first, "COALESCE(" & dm.QuoteName(source.EndDate) & ", " & first & ")") & " >= @Start")
                params.Add(dm.Parameter("@Start", Day(Start)))
            End If
            If Not Util.IsBlank([End]) Then
                conditions.Add(first & " < @End")
                params.Add(dm.Parameter("@End", Day([End])))
            End If
            If Not Util.IsBlank(source.UserIdField) Then
                Dim user As String = If(Not Util.IsBlank(source.Filter), source.Filter,
                                        If(Not Util.IsBlank(source.TokenDefault) AndAlso Util.ConvertToBoolean(source.TokenDefault), GlobalVars.ConfToken.UserSecurity.UserId, Nothing))
                If user IsNot Nothing Then
                    conditions.Add(dm.QuoteName(source.UserIdField) & " = @UserId")
                    params.Add(dm.Parameter("@UserId", user))
                End If
            End If
            Dim sql As String = List.ListSql(coll, source.ViewName, conditions.ToArray()) & " ORDER BY " & first
            Dim result As New List(Of SchedulerEvent)
            For Each row As BaseCollection In List.PageRows(dm, sql, 0, 0, params, coll.Name, False)
                Dim since As DateTime = Moment(row, source.StartDate, source.StartTime).Value
                Dim until As DateTime? = If(Util.IsBlank(source.EndDate) AndAlso Util.IsBlank(source.EndTime), Nothing,
                                            Moment(row, If(Util.IsBlank(source.EndDate), source.StartDate, source.EndDate), source.EndTime))
                If until Is Nothing AndAlso Not Util.IsBlank(source.Duration) AndAlso Not Util.IsBlank(Value(row, source.Duration)) Then until = since + Span(Value(row, source.Duration))
                Dim keys As New BaseCollection
                For Each k As String In If(source.Keys, New String() {}).Where(Function(n) row.ContainsKey(n))
                    keys(k) = row(k)
                Next
                result.Add(New SchedulerEvent With {
                    .Id = If(keys.Count > 0, String.Join("|", keys.Values.Select(Function(v) If(Str(v), ""))), CStr(row("ObjectWhere"))),
                    .Title = Regex.Replace(If(source.DescripTemplate, ""), "\{(\w+)\}", Function(m) If(row.ContainsKey(m.Groups(1).Value), If(Str(row(m.Groups(1).Value)), ""), m.Value)),
                    .Start = since.ToString("s", CultureInfo.InvariantCulture),
                    .End = If(until Is Nothing, Nothing, until.Value.ToString("s", CultureInfo.InvariantCulture)),
                    .AllDay = Not Util.IsBlank(source.AllDayField) AndAlso row.ContainsKey(source.AllDayField) AndAlso Not Util.IsBlank(row(source.AllDayField)) AndAlso Util.ConvertToBoolean(row(source.AllDayField)),
                    .Color = Str(Value(row, source.Color)), .TextColor = Str(Value(row, source.TextColor)),
                    .Keys = keys, .ObjectName = coll.Name, .ObjectWhere = CStr(row("ObjectWhere"))})
            Next
            Return result
        End Function

        ''' <summary>The day of a date sent by the client (ISO 8601).</summary>
        Friend Shared Function Day(value As String) As DateTime
            Return DateTime.Parse(value, CultureInfo.InvariantCulture).Date
        End Function

        ''' <summary>The row's date in dateField at the time in timeField (blank: the date as it is); Nothing without a date.</summary>
        Private Shared Function Moment(row As BaseCollection, dateField As String, timeField As String) As DateTime?
            If Not row.ContainsKey(dateField) OrElse Util.IsBlank(row(dateField)) Then Return Nothing
            Dim d As DateTime = CDate(row(dateField))
            If Util.IsBlank(timeField) OrElse Not row.ContainsKey(timeField) OrElse Util.IsBlank(row(timeField)) Then Return d
            Return d.Date + Span(row(timeField))
        End Function

        ''' <summary>A time of day or a duration: a time, a "hh:mm" text, else a number of minutes.</summary>
        Private Shared Function Span(v As Object) As TimeSpan
            If TypeOf v Is TimeSpan Then Return CType(v, TimeSpan)
            If TypeOf v Is DateTime Then Return CDate(v).TimeOfDay
            If v.ToString().Contains(":") Then Return TimeSpan.Parse(v.ToString(), CultureInfo.InvariantCulture)
            Return TimeSpan.FromMinutes(Convert.ToDouble(v, CultureInfo.InvariantCulture))
        End Function

        ''' <summary>The row's value of the column named nameOrValue; when the row has no such column, nameOrValue itself.</summary>
        Private Shared Function Value(row As BaseCollection, nameOrValue As String) As Object
            Return If(Not Util.IsBlank(nameOrValue) AndAlso row.ContainsKey(nameOrValue), row(nameOrValue), nameOrValue)
        End Function

        ''' <summary>The value as text; Nothing when blank.</summary>
        Private Shared Function Str(v As Object) As String
            Return If(Util.IsBlank(v), Nothing, v.ToString())
        End Function

    End Class

End Namespace
