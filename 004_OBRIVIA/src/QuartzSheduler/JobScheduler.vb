Imports Quartz
Imports Quartz.Impl
Imports Quartz.Impl.Matchers
Imports OBRIVIA.Objects
Imports OBRIVIA.Data
Imports OBRIVIA.Utilities.General
Imports OBRIVIA.Processing
Imports System.Configuration

Namespace QuartzSheduler

    Public Class JobScheduler

        ''' <summary>
        ''' Saves a new job row and then reloads every job into the scheduler. Ret and the return
        ''' value report the outcome.
        ''' </summary>
        Public Shared Function InsertJob(Entity As EntityObject, Ret As Processing.ProcessManager.ProcessHelper) As Boolean
            Try
                ' When insertion is not allowed, only LastException is set and Ret.Success is left
                ' untouched.
                If Not Entity.CanInsert Then
                    Ret.LastException = New Exceptions.LocalizedException(My.Resources.JobsAreNotAllowedToInsert, Exceptions.LocalizedException.SeverityTypes.Error, Nothing)
                    Return False
                End If

                If Entity.InsertProcess(Entity.TableName, Objects.Settings.ObjectSettings.eUpdateType.Standard, Constants.DEFAULT_VALUE) Then
                    ' Start rebuilds the whole scheduler from the database, so the new row is
                    ' picked up together with all the other jobs.
                    Start(Entity.DataManager)
                    Ret.Success = True
                    Return True
                Else
                    Ret.Success = False
                    Ret.LastException = Entity.LastException
                    Return False
                End If
            Catch ex As Exception
                Ret.Success = False
                Ret.LastException = ex
                Return False
            End Try
        End Function


        ''' <summary>
        ''' Saves changes to a job row, removes the job under its previous key and reloads every
        ''' job.
        ''' </summary>
        Public Shared Function UpdateJob(Entity As EntityObject, Ret As Processing.ProcessManager.ProcessHelper) As Boolean
            Try
                If Not Entity.CanUpdate Then
                    Ret.LastException = New Exceptions.LocalizedException(My.Resources.JobsAreNotAllowedToUpdate, Exceptions.LocalizedException.SeverityTypes.Error, Nothing)
                    Return False
                End If

                ' GetChanges returns Nothing when the table has no pending changes, which makes
                ' the next line throw; that case ends in the Catch with Success False.
                Dim aChangedJobData = Entity.GetData.Tables(0).GetChanges
                ' The Original row version gives the name and group the job was registered under
                ' before any edit, so a renamed job can still be found and removed.
                Dim aOldJobName = CStr(aChangedJobData.Rows(0).Item(Name, DataRowVersion.Original))
                Dim aOldJobGroup = CStr(aChangedJobData.Rows(0).Item(JobGroup, DataRowVersion.Original))

                If Entity.UpdateProcess(Objects.Settings.ObjectSettings.eUpdateType.Standard, Constants.DEFAULT_VALUE) Then
                    ' ClearJob uses the old key and Start then schedules the saved row under its
                    ' current name and group.
                    ClearJob(aOldJobName, aOldJobGroup)
                    Start(Entity.DataManager)
                    Ret.Success = True
                    Return True
                Else
                    Ret.Success = False
                    Ret.LastException = Entity.LastException
                    Return False
                End If
            Catch ex As Exception
                Ret.Success = False
                Ret.LastException = ex
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Deactivates and deletes a job row, then removes its job from the scheduler. The
        ''' remaining jobs are not reloaded.
        ''' </summary>
        Public Shared Function DeleteJob(Entity As EntityObject, Ret As Processing.ProcessManager.ProcessHelper) As Boolean
            Try
                If Not Entity.CanDelete Then
                    Ret.LastException = New Exceptions.LocalizedException(My.Resources.ThisJobCantBeDeleted, Exceptions.LocalizedException.SeverityTypes.Error, Nothing)
                    Return False
                End If

                ' The name and group are read before the row is deleted, because they are needed
                ' afterwards for ClearJob.
                Dim aOldJobName = CStr(Entity.Item(Name))
                Dim OldJobGroup = CStr(Entity.Item(JobGroup))

                ' The row is first saved with Active set to False, and only then deleted.
                Entity.Item(Active) = False
                Entity.Update(True, Nothing, Nothing)

                If Entity.DeleteProcess(Entity.TableName, Objects.Settings.ObjectSettings.eUpdateType.Standard, Constants.DEFAULT_VALUE) Then
                    ClearJob(aOldJobName, OldJobGroup)
                    Ret.Success = True
                    Return True
                Else
                    Ret.Success = False
                    Ret.LastException = Entity.LastException
                    Return False
                End If
            Catch ex As Exception
                Ret.Success = False
                Ret.LastException = ex
                Return False
            End Try
        End Function


        ''' <summary>
        ''' Removes the job with this name and group, together with its triggers, from the scheduler
        ''' store. A key that is not found is ignored.
        ''' </summary>
        Public Shared Sub ClearJob(JobName As String, JobGroup As String)
            CreateScheduler().DeleteJob(New JobKey(JobName, JobGroup))
        End Sub

        ''' <summary>
        ''' Wipes every job and trigger from the scheduler, starts it, and schedules one job with
        ''' one trigger for each row returned by PRGETTRIGGERS.
        ''' </summary>
        Public Shared Sub Start(lDataManager As DataManager)

            Dim Scheduler = CreateScheduler()

            'clears all the configured jobs
            Scheduler.Clear()

            'Starts the scheduler 
            Scheduler.Start()

            Dim JobDataTable As New DataTable
            'Gets all the jobs from the database
            Try

                ' DataManager reports failures through LastException rather than throwing, so the
                ' check below turns a failure into an exception.
                lDataManager.ExecuteStoredResult(My.Resources.PRGETTRIGGERS, New BaseCollection, JobDataTable)
                If lDataManager.LastException IsNot Nothing Then
                    Throw lDataManager.LastException
                End If

                'Registers all the jobs and triggers
                For Each Row As DataRow In JobDataTable.Rows
                    Dim job = CreateJob(Row.Item(Name).ToString, Row.Item(JobGroup).ToString, Row.Item(ProcessName).ToString, Row.Item(Params).ToString, Row.Item(TableName).ToString, Row.Item(Where).ToString, Row.Item(Username).ToString)
                    ' The trigger takes the job's name and group. EndDate is passed uncast because
                    ' it may be DBNull.
                    Dim trigger = CreateTrigger(Row.Item(Name).ToString, Row.Item(JobGroup).ToString, CStr(Row.Item(CronExpression)), CDate(Row.Item(StartDate)), Row.Item(EndDate), CBool(Row.Item(Immediate)))
                    Scheduler.ScheduleJob(job, trigger)
                Next

            Catch ex As Exception
                ' Any failure is rethrown as InvalidOperationException. By then the scheduler is
                ' already started, and rows scheduled before the failure stay scheduled.
                Throw New InvalidOperationException(My.Resources.ErrorStartingJobs + ex.Message)
            End Try

        End Sub

        ''' <summary>
        ''' Builds the scheduler configuration: a persistent transactional job store backed by the
        ''' application's database connection string.
        ''' </summary>
        Public Shared Function CreateScheduler() As IScheduler
            Dim properties = New Specialized.NameValueCollection()
            ' Because the instance name is fixed, StdSchedulerFactory hands back the scheduler
            ' already registered under that name in this process, so each caller shares one
            ' scheduler.
            properties.Add("quartz.scheduler.instanceName", Constants.QUARTZLOG)
            properties.Add("quartz.serializer.type", My.Resources.DefaultObjectSerializer)
            properties.Add("quartz.threadPool.type", My.Resources.SimpleThreadPool)
            properties.Add("quartz.jobStore.type", My.Resources.JobStoreTX)
            properties.Add("quartz.plugin.jobHistory.type", My.Resources.Quartz_Plugin_History_LoggingJobHistoryPlugin_Quartz)
            properties.Add("quartz.jobStore.dataSource", My.Resources.ConAppDB)
            properties.Add("quartz.jobStore.tablePrefix", My.Resources.QRTZ)
            ' With useProperties on, job data values must be strings; CreateJob stores only
            ' strings.
            properties.Add("quartz.jobStore.useProperties", My.Resources.True_)
            ' The property keys here name the data source ConAppDB, so the jobStore.dataSource
            ' value above must refer to that same name.
            properties.Add("quartz.dataSource.ConAppDB.connectionString", ConfigurationManager.ConnectionStrings(Constants.DBCONN_NAME).ConnectionString)
            properties.Add("quartz.dataSource.ConAppDB.provider", My.Resources.MySql65)
            Return New StdSchedulerFactory(properties).GetScheduler()
        End Function

        ''' <summary>
        ''' Builds a ProcessJob whose data map holds the process name, parameters, object name,
        ''' filter and user name. ProcessJob.Execute reads them back by the same keys.
        ''' </summary>
        Public Shared Function CreateJob(JobName As String, JobGroup As String, ProcessName As String, ProcessParams As String, ObjectName As String, ObjectWhere As String, UserName As String) As IJobDetail
            Return JobBuilder.Create(Of ProcessJob)().WithIdentity(JobName, JobGroup).UsingJobData(Constants.ProcessName, ProcessName).UsingJobData(Constants.ProcessParams, ProcessParams).UsingJobData(Constants.TableName, ObjectName).UsingJobData(Constants.Where, ObjectWhere).UsingJobData(Constants.Username, UserName).Build()
        End Function

        ''' <summary>
        ''' Builds a cron trigger. The misfire flag picks between firing once at once and waiting
        ''' for the next scheduled time, and the start and end dates are set only when they matter.
        ''' </summary>
        Public Shared Function CreateTrigger(TriggerName As String, TriggerGroup As String, CronExpression As String, startDate As Date, endDate As Object, ExecuteInmediatlyAfterMisfire As Boolean) As ITrigger

            Dim aTriggerBuilder = TriggerBuilder.Create()

            If ExecuteInmediatlyAfterMisfire Then
                ' Fire-and-proceed runs a missed firing as soon as the scheduler notices it, then
                ' keeps to the cron schedule.
                aTriggerBuilder.WithCronSchedule(CronExpression, Sub(b) b.WithMisfireHandlingInstructionFireAndProceed())
            Else
                ' Do-nothing skips missed firings and waits for the next cron time.
                aTriggerBuilder.WithCronSchedule(CronExpression, Sub(b) b.WithMisfireHandlingInstructionDoNothing())
            End If

            ' A past start date is left out, so the trigger starts now. For example, a start date
            ' of yesterday gives an immediate start, while tomorrow means no firing before
            ' tomorrow.
            If startDate > Now Then aTriggerBuilder = aTriggerBuilder.StartAt(startDate)

            ' An end date of Nothing or DBNull leaves the trigger with no end.
            If endDate IsNot Nothing AndAlso Not TypeOf endDate Is DBNull Then
                aTriggerBuilder = aTriggerBuilder.EndAt(CDate(endDate))
            End If

            Return aTriggerBuilder.Build

        End Function

        ''' <summary>
        ''' Fires the stored job with the entity's name and group once, right now. When no such job
        ''' is registered, it still reports success.
        ''' </summary>
        Public Shared Function TriggerJob(Entity As EntityObject, Ret As Processing.ProcessManager.ProcessHelper) As Boolean
            Dim Scheduler = CreateScheduler()

            ' These reads happen before the Try, so a failure here reaches the caller instead of
            ' being stored in Ret.
            Dim aJobName = CStr(Entity.Item(Name))
            Dim aJobGroup = CStr(Entity.Item(JobGroup))

            Try

                For Each JobKeyItem In Scheduler.GetJobKeys(GroupMatcher(Of JobKey).GroupEquals(aJobGroup))
                    If JobKeyItem.Name = aJobName Then
                        Scheduler.TriggerJob(JobKeyItem)
                        Exit For
                    End If
                Next
                Ret.Success = True
                Return True
            Catch ex As Exception
                Ret.Success = False
                Ret.LastException = ex
                Return False
            End Try
        End Function

    End Class
End Namespace
