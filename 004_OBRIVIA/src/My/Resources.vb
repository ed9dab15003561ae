Namespace My.Resources

    ''' <summary>
    ''' The texts and names of the scheduler, its jobs and the notices: messages, the procedures and columns of
    ''' database/004_quartz.sql, the values of the Quartz settings (ADO job store on MariaDB through MySql.Data), the
    ''' badge event.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources
        ''' <summary>
        ''' User-facing messages; ErrorStartingJobs ends in a colon and space so the reason can be
        ''' appended after it.
        ''' </summary>
        Friend Const JobsAreNotAllowedToInsert As String = "You are not allowed to add jobs."
        Friend Const JobsAreNotAllowedToUpdate As String = "You are not allowed to change jobs."
        Friend Const ThisJobCantBeDeleted As String = "This job can't be deleted."
        Friend Const ErrorStartingJobs As String = "The jobs could not be started: "
        ''' <summary>
        ''' These are bare procedure names, unlike the complete CALL statement of
        ''' PRGETUSERNOTICECOUNTERS below.
        ''' </summary>
        Friend Const PRGETTRIGGERS As String = "prGetTriggers"
        Friend Const PRJOBSTARTLOG As String = "prJobStartLog"
        ''' <summary>
        ''' A whole statement with empty parentheses, so no arguments are passed.
        ''' </summary>
        Friend Const PRGETUSERNOTICECOUNTERS As String = "CALL prGetUserNoticeCounters()"
        ''' <summary>
        ''' Type names in the assembly-qualified "type, assembly" form that Quartz settings take.
        ''' </summary>
        Friend Const DefaultObjectSerializer As String = "Quartz.Simpl.DefaultObjectSerializer, Quartz"
        Friend Const SimpleThreadPool As String = "Quartz.Simpl.SimpleThreadPool, Quartz"
        Friend Const JobStoreTX As String = "Quartz.Impl.AdoJobStore.JobStoreTX, Quartz"
        Friend Const Quartz_Plugin_History_LoggingJobHistoryPlugin_Quartz As String = "Quartz.Plugin.History.LoggingJobHistoryPlugin, Quartz"
        Friend Const ConAppDB As String = "ConAppDB"
        ''' <summary>
        ''' Prefix of the job store's table names, the same as Quartz's own default.
        ''' </summary>
        Friend Const QRTZ As String = "QRTZ_"
        Friend Const True_ As String = "true"
        ''' <summary>Quartz's provider for MySql.Data 6.5 and later.</summary>
        Friend Const MySql65 As String = "MySql-65"
        ''' <summary>
        ''' Format strings: String.Format throws FormatException when a placeholder has no argument,
        ''' so JobExecutionError needs two values and the others one.
        ''' </summary>
        Friend Const JobExecutionStarted As String = "Process {0} started."
        Friend Const JobExecutionFinished As String = "Process {0} finished."
        Friend Const JobExecutionError As String = "Process {0} failed: {1}"
        Friend Const JobExecutionFailure As String = "Process {0} did not succeed."
        Friend Const ConfTokenRetrieveError As String = "Job {0} could not run: {1}"
        Friend Const Id As String = "Id"
        Friend Const JobStart As String = "JobStart"
        ''' <summary>
        ''' Ends in a colon and space so the failure's text can follow directly.
        ''' </summary>
        Friend Const LogStartError As String = "The start could not be logged: "
        ''' <summary>
        ''' Each takes three values: the job, a second value shown in brackets, then the reason.
        ''' </summary>
        Friend Const PrJobStartLogError As String = "The start of job {0} ({1}) could not be logged: {2}"
        Friend Const PrJobEndLogError As String = "The end of job {0} ({1}) could not be logged: {2}"
        Friend Const UserName As String = "UserName"
        Friend Const Count As String = "Count"
        Friend Const Badge As String = "Badge"
        Friend Const XAD As String = "XAD"
    End Module

End Namespace
