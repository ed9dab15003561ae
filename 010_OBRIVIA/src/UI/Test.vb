Imports OBRIVIA.Exceptions
Imports OBRIVIA.Processing
Imports OBRIVIA.Utilities.General
Imports OBRIVIA.Utilities.SQL
Imports OBRIVIA.Web

Namespace UI

    ''' <summary>
    ''' The server-side tests: the test processes of the catalogue (procedure Tests_Get), each run by its process
    ''' name (TestId) through the ProcessManager under the signed-in user's token.
    ''' </summary>
    Public NotInheritable Class Test

        Private Sub New()
        End Sub

        ''' <summary>The test processes: TestId (the process), TestName (its method), ClassName and Descrip.</summary>
        Public Shared Function GetTests() As List(Of BaseCollection)
            Dim cs As Data.UserConnectionCollection = GlobalVars.ConfToken.UserSecurity.ConnectionStrings
            Dim dm As New Data.DataManager(cs.ConfConnString, cs.ConfConnDbType, 0)
            Try
                Dim dt As DataTable = Nothing
                If Not dm.ExecuteStoredResult("Tests_Get", New BaseCollection(), dt) Then
                    Throw New LocalizedException(dm.LastException, "Tests_Get")
                End If
                Return SQLUtilities.DataTableToList(dt, Nothing)
            Finally
                dm.Close()
            End Try
        End Function

        ''' <summary>
        ''' Runs the test process TestId, which must be the method TestName of the class ClassName, and gives its
        ''' result (Success, LastException, messages).
        ''' </summary>
        Public Shared Function ExecuteTest(ByVal TestName As String, ByVal ClassName As String, ByVal TestId As String) As ProcessManager.ProcessHelper
            Dim pm As New ProcessManager(TestId, GlobalVars.ConfToken)
            If Not String.Equals(pm.Config.MethodName, TestName, StringComparison.OrdinalIgnoreCase) OrElse
               Not String.Equals(pm.Config.ClassName, ClassName, StringComparison.OrdinalIgnoreCase) Then
                Throw New LocalizedException("Test {0} is not {1}.{2}", TestId, ClassName, TestName)
            End If
            Return pm.run(Nothing, Nothing, True)
        End Function

    End Class

End Namespace
