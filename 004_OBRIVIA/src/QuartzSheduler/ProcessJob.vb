Imports OBRIVIA.Data
Imports OBRIVIA.Objects
Imports OBRIVIA.Utilities.General
Imports OBRIVIA.Utilities.General.Util
Imports OBRIVIA.Configuration.Tokens
Imports OBRIVIA.Processing
Imports Quartz
Imports System.Web.Script.Serialization
Imports OBRIVIA.Web
Namespace QuartzSheduler

    ''' <summary>
    ''' Quartz job that runs a named process for a stored user and writes start and end rows to the
    ''' job log. The default job factory creates a new instance for each firing.
    ''' </summary>
    Public Class ProcessJob
        Implements IJob

        ''' <summary>
        ''' Pairs a ConfToken with an expiry time. The one-argument constructor sets the expiry one
        ''' hour after creation.
        ''' </summary>
        Public Class CachedConfToken
            Public ConfToken As ConfToken
            Public Expires As Date

            Public Sub New(aConftoken As ConfToken)
                ConfToken = aConftoken
                Expires = Now.AddHours(1)
            End Sub

            Public Sub New(aConftoken As ConfToken, ExpireDate As Date)
                ConfToken = aConftoken
                Expires = ExpireDate
            End Sub

            Public Sub New()
            End Sub
        End Class

        ''' <summary>
        ''' Exceptions never leave this method. Failures inside the run are written as an error end
        ''' row, and anything earlier is written through LogError.
        ''' </summary>
        Public Sub Execute(context As IJobExecutionContext) Implements IJob.Execute

            ' These are declared outside the Try so that the outer Catch can include the job name
            ' in its message.
            Dim aMethodName As String = String.Empty
            Dim aJobName As String = String.Empty

            Try

                ' The same execution id is passed to LogStart and LogEnd, so both rows describe
                ' one run.
                Dim aExecutionId = Guid.NewGuid.ToString

                aJobName = context.JobDetail.Key.Name

                Dim JobData = context.JobDetail.JobDataMap

                aMethodName = JobData.GetString(ProcessName)
                Dim aMethodParams As String = JobData.GetString(ProcessParams)
                Dim aObjectName As String = JobData.GetString(TableName)
                Dim aObjectWhere As String = JobData.GetString(Where)
                Dim aUserName As String = JobData.GetString(Username)

                LogStart(aExecutionId, aJobName, Now, String.Format(My.Resources.JobExecutionStarted, aMethodName))

                Try

                    Dim aConfToken As ConfToken

                    ' A conf token already held in the user's session is reused; otherwise a new
                    ' one is created for that user name.
                    If MySession.UserSession(aUserName).ContainsKey(MySession.ConfTokenPassKey) Then
                        aConfToken = MySession.UserSession(aUserName).Item(MySession.ConfTokenPassKey)
                    Else
                        aConfToken = GlobalVars.CreateConfToken(aUserName)
                    End If

                    Dim aEntity As IEntity = Nothing

                    ' When the object name is blank, the process runs with no entity, and Nothing
                    ' is passed to run.
                    If Not IsBlank(aObjectName) Then
                        ' The object's configuration decides whether a collection or a single
                        ' object is built from the name and filter.
                        If aConfToken.ObjectsConfiguration(aObjectName).IsCollection Then
                            aEntity = New EntityCollection(aObjectName, aObjectWhere, aConfToken)
                        Else
                            aEntity = New EntityObject(aObjectName, aObjectWhere, aConfToken)
                        End If
                    End If

                    ' Starts as an empty array, so a blank parameter string still passes a
                    ' non-null array.
                    Dim KeyValuePairArray As KeyValuePairs() = {}
                    If Not IsBlank(aMethodParams) Then
                        Dim aSerializer As New JavaScriptSerializer
                        ' Parameters must form a JSON object, which JavaScriptSerializer turns
                        ' into a string-keyed dictionary. For example, {"a":1,"b":"x"} gives two
                        ' pairs. Other JSON shapes fail the cast and end in the inner Catch.
                        Dim aList = aSerializer.Deserialize(Of Object)(aMethodParams)
                        For Each aKeyValuePair As KeyValuePair(Of String, Object) In aList
                            Array.Resize(KeyValuePairArray, KeyValuePairArray.Length + 1)
                            KeyValuePairArray(KeyValuePairArray.Length - 1) = New KeyValuePairs(aKeyValuePair.Key, aKeyValuePair.Value)
                        Next
                    End If

                    Dim Res = (New ProcessManager(aMethodName, aConfToken)).run(aEntity, KeyValuePairArray, False)

                    ' A run ends in one of three ways: finished, error with a message, or failure
                    ' without an exception. Only the last two set the error flag.
                    If Res.Success Then
                        LogEnd(aExecutionId, aJobName, Now, False, String.Format(My.Resources.JobExecutionFinished, aMethodName))
                    Else
                        If Res.LastException IsNot Nothing Then
                            LogEnd(aExecutionId, aJobName, Now, True, String.Format(My.Resources.JobExecutionError, aMethodName, Res.LastException.Message))
                        Else
                            LogEnd(aExecutionId, aJobName, Now, True, String.Format(My.Resources.JobExecutionFailure, aMethodName))
                        End If
                    End If

                Catch ex As Exception
                    LogEnd(aExecutionId, aJobName, Now, True, String.Format(My.Resources.JobExecutionError, aMethodName, ex.Message))
                End Try

            Catch ex As Exception
                LogError(String.Format(My.Resources.ConfTokenRetrieveError, aJobName, ex.Message), Constants.QUARTZLOG)
            End Try

        End Sub

        ''' <summary>
        ''' Writes the start row through PRJOBSTARTLOG: start time set, end empty, error flag false.
        ''' </summary>
        Sub LogStart(ExecutionId As String, JobName As String, JobStart As Date, Message As String)
            Try
                Dim DataManager As New DataManager(Constants.DBCONN_NAME, False, Nothing)
                Dim BaseCollection As New BaseCollection
                BaseCollection.Item(My.Resources.Id) = ExecutionId
                BaseCollection.Item(Name) = JobName
                BaseCollection.Item(My.Resources.JobStart) = JobStart
                BaseCollection.Item(End_) = DBNull.Value
                BaseCollection.Item(HasError) = False
                BaseCollection.Item(Description) = Message
                DataManager.ExecuteStored(My.Resources.PRJOBSTARTLOG, BaseCollection)
                DataManager.Close()
                ' This is checked after Close because DataManager reports errors through
                ' LastException rather than by throwing.
                If DataManager.LastException IsNot Nothing Then
                    Throw New InvalidOperationException(My.Resources.LogStartError + DataManager.LastException.Message, DataManager.LastException)
                End If
            Catch ex As Exception
                ' A logging failure is only written to the Quartz log and never stops the job.
                LogError(String.Format(My.Resources.PrJobStartLogError, JobName, Message, ex.Message), Constants.QUARTZLOG)
            End Try
        End Sub

        ''' <summary>
        ''' Writes the end row through the same procedure, with start empty and the end time and
        ''' error flag set. The execution id ties it to the start row.
        ''' </summary>
        Sub LogEnd(ExecutionId As String, JobName As String, JobEnd As Date, HasError As Boolean, Message As String)
            Try
                Dim DataManager As New DataManager(Constants.DBCONN_NAME, False, Nothing)
                Dim BaseCollection As New BaseCollection
                BaseCollection.Item(My.Resources.Id) = ExecutionId
                BaseCollection.Item(Name) = JobName
                BaseCollection.Item(My.Resources.JobStart) = DBNull.Value
                BaseCollection.Item(End_) = JobEnd
                ' The HasError parameter hides the unqualified key name, so the key is written as
                ' Constants.HasError.
                BaseCollection.Item(Constants.HasError) = HasError
                BaseCollection.Item(Description) = Message
                DataManager.ExecuteStored(My.Resources.PRJOBSTARTLOG, BaseCollection)
                DataManager.Close()
                If DataManager.LastException IsNot Nothing Then
                    Throw New InvalidOperationException(DataManager.LastException.Message, DataManager.LastException)
                End If
            Catch ex As Exception
                LogError(String.Format(My.Resources.PrJobEndLogError, JobName, Message, ex.Message), Constants.QUARTZLOG)
            End Try
        End Sub

    End Class
End Namespace
