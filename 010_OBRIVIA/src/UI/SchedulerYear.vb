Imports OBRIVIA.Utilities.General
Imports OBRIVIA.Utilities.SQL
Imports OBRIVIA.Web

Namespace UI

    ''' <summary>
    ''' A scheduler module shown as a whole year: the holidays of its scheduler (SchedulerHolidays), its events for one
    ''' choice of the combo, and the combo's choices (the scheduler settings' ComboSQL).
    ''' </summary>
    Public NotInheritable Class SchedulerYear

        Private Sub New()
        End Sub

        ''' <summary>The holidays of the module's scheduler (date, description, colour) from the day Init up to End (not included; blank: unbounded), in order.</summary>
        Public Shared Function GetSchedulerHolidays(ModuleName As String, Init As String, [End] As String) As List(Of BaseCollection)
            Dim conf As New Data.DataManager(GlobalVars.ConfToken.ConfConnString, GlobalVars.ConfToken.ConfDBType)
            Dim table As DataTable = conf.DataTable("SELECT h.HolidayDate, h.Descrip, h.Color FROM SchedulerHolidays h WHERE h.SchedulerName = @SchedulerName" &
                                                    " AND (@Init IS NULL OR h.HolidayDate >= @Init) AND (@End IS NULL OR h.HolidayDate < @End) ORDER BY h.HolidayDate",
                                                    New List(Of System.Data.Common.DbParameter) From {conf.Parameter("@SchedulerName", Scheduler.SchedulerName(ModuleName)),
                                                        conf.Parameter("@Init", If(Util.IsBlank(Init), Nothing, CType(Scheduler.Day(Init), Object))),
                                                        conf.Parameter("@End", If(Util.IsBlank([End]), Nothing, CType(Scheduler.Day([End]), Object)))})
            If conf.LastException IsNot Nothing Then Throw conf.LastException
            Return SQLUtilities.DataTableToList(table, GlobalVars.ConfToken)
        End Function

        ''' <summary>The year view: SchedulerView.GetSchedulerViewConfig over the module's sources, their user being Filter when given.</summary>
        Public Shared Function GetSchedulerYearConfig(ObjName As String, ObjectWhere As String, ModuleName As String, Start As String, [End] As String, AdditionalWhere As String, Filter As String) As SchedulerView.SchedulerViewResult
            Dim sources As SchedulerView.SchedulerConfigResult() = SchedulerView.GetSchedulerConfig(ModuleName)
            If Not Util.IsBlank(Filter) Then Array.ForEach(sources, Sub(s) s.Filter = Filter)
            Return SchedulerView.GetSchedulerViewConfig(ObjName, ObjectWhere, ModuleName, Start, [End], AdditionalWhere, sources)
        End Function

        ''' <summary>The choices of the module's combo (the values of Filter): the rows of its ComboSQL on the data connection; none without one.</summary>
        Public Shared Function GetSchedulerCombo(ModuleName As String) As List(Of BaseCollection)
            Dim found As List(Of BaseCollection) = Timeline.Read("SELECT s.ComboSQL FROM SchedulerSettings s WHERE s.SchedulerName = @SettingName", Scheduler.SchedulerName(ModuleName))
            If found.Count = 0 OrElse Util.IsBlank(found(0)("ComboSQL")) Then Return New List(Of BaseCollection)
            Dim dm As New Data.DataManager("DataConnectionString", False, Nothing)
            Dim table As DataTable = dm.DataTable(found(0)("ComboSQL").ToString())
            If dm.LastException IsNot Nothing Then Throw dm.LastException
            Return SQLUtilities.DataTableToList(table, GlobalVars.ConfToken)
        End Function

    End Class

End Namespace
