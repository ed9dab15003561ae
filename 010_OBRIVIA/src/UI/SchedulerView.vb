Imports OBRIVIA.Objects
Imports OBRIVIA.Utilities.General
Imports OBRIVIA.Web

Namespace UI

    ''' <summary>A scheduler module on a page: the events of all its sources over the page's object, with the scheduler's settings.</summary>
    Public NotInheritable Class SchedulerView

        Private Sub New()
        End Sub

        ''' <summary>
        ''' One source of a scheduler: the rows of ObjectName (blank: the page's object) through its view ViewName that
        ''' AdditionalWhere finds are events from StartDate (its time in StartTime) to EndDate (its time in EndTime), else
        ''' for Duration (a column or a number of minutes); DescripTemplate is their text, where {Column} stands for the
        ''' column's value; Keys the columns of their id; Color and TextColor a column or a colour; AllDayField the column
        ''' telling all-day events; UserIdField the column of their user, whose value is Filter (else the signed-in user's
        ''' when TokenDefault is true). Properties, so that the posted sources bind.
        ''' </summary>
        Public Class SchedulerConfigResult
            Public Property ObjectName As String
            Public Property ViewName As String
            Public Property StartDate As String
            Public Property EndDate As String
            Public Property StartTime As String
            Public Property EndTime As String
            Public Property Duration As String
            Public Property DescripTemplate As String
            Public Property Keys As String()
            Public Property Color As String
            Public Property UserIdField As String
            Public Property Filter As String
            Public Property TextColor As String
            Public Property AdditionalWhere As String
            Public Property TokenDefault As String
            Public Property AllDayField As String
        End Class

        ''' <summary>The scheduler's settings (as GetSchedulerTemplate) and the events of its sources.</summary>
        Public Class SchedulerViewResult
            Public Settings As BaseCollection
            Public Events As New List(Of Scheduler.SchedulerEvent)
        End Class

        ''' <summary>The sources of the module's scheduler, in order.</summary>
        Public Shared Function GetSchedulerConfig(ModuleName As String) As SchedulerConfigResult()
            Return Scheduler.GetSchedulerConfig(Scheduler.SchedulerName(ModuleName))
        End Function

        ''' <summary>
        ''' The module's scheduler settings and the events of SchedulerConfig (none posted: the module's sources) from the
        ''' day Start up to End (not included) that AdditionalWhere finds; a source of the page's object ObjName reads the
        ''' rows of ObjectWhere only.
        ''' </summary>
        Public Shared Function GetSchedulerViewConfig(ObjName As String, ObjectWhere As String, ModuleName As String, Start As String, [End] As String,
                                                      AdditionalWhere As String, SchedulerConfig As SchedulerConfigResult()) As SchedulerViewResult
            Dim result As New SchedulerViewResult With {.Settings = Scheduler.GetSchedulerTemplate(ModuleName)}
            For Each source As SchedulerConfigResult In If(SchedulerConfig, GetSchedulerConfig(ModuleName))
                Dim name As String = If(Util.IsBlank(source.ObjectName), ObjName, source.ObjectName)
                result.Events.AddRange(Scheduler.Events(New EntityCollection(name, If(name = ObjName, ObjectWhere, Nothing), GlobalVars.ConfToken), source, Start, [End], AdditionalWhere))
            Next
            Return result
        End Function

    End Class

End Namespace
