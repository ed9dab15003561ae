''' <summary>
''' SQL that ProcessConfig loads a process with (database/012_processes.sql).
''' </summary>
Friend NotInheritable Class SQLs

    Private Sub New()
    End Sub

    ' {0}: the process name, its quotes doubled. Gives the name as stored.
    Public Const GetProcessName As String = "SELECT p.codigo FROM ConfigProcesses p WHERE p.codigo = '{0}'"

    ' Procedure giving a process (parameter Consts.codigo) in the result tables cpr, cpr_params,
    ' cpr_depends_prop, cpr_menu_item and mit.
    Public Const GetProcessStoredPK As String = "Process_GetSettings"

End Class
