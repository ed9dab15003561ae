''' <summary>
''' The names the scheduler, its jobs and the notices use (also unqualified): the connection, the columns of the job
''' rows that prGetTriggers gives and of the jobs table, the parameters of the execution log, the keys of a job's
''' data (database/004_quartz.sql).
''' </summary>
Friend Module Constants
    ''' <summary>The connection that holds the jobs, their log, the Quartz tables and the notices.</summary>
    Public Const DBCONN_NAME As String = "ApplicationServices"
    ''' <summary>The scheduler's instance name, also the source its errors are logged under.</summary>
    Public Const QUARTZLOG As String = "ObriviaScheduler"
    ''' <summary>The process name of a standard write, which runs none.</summary>
    Public Const DEFAULT_VALUE As String = ""
    Public Const Name As String = "Name"
    Public Const JobGroup As String = "JobGroup"
    Public Const Description As String = "Description"
    Public Const ProcessName As String = "ProcessName"
    Public Const ProcessParams As String = "ProcessParams"
    Public Const Params As String = "Params"
    Public Const TableName As String = "TableName"
    Public Const Where As String = "Where"
    Public Const Username As String = "Username"
    Public Const CronExpression As String = "CronExpression"
    Public Const StartDate As String = "StartDate"
    Public Const EndDate As String = "EndDate"
    Public Const Immediate As String = "Immediate"
    Public Const Active As String = "Active"
    Public Const End_ As String = "End"
    Public Const HasError As String = "HasError"
End Module
