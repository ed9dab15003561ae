Imports System.IO
Imports OBRIVIA.Data

''' <summary>
''' Runs the database scripts that the program checks at start: the .sql files of the scripts folder
''' (App_Data/Scripts under the application, in name order) on the main database. Each failure is kept in
''' ScriptJobErrors, which the page base shows to designers; the rows of the run before are cleared first.
''' </summary>
Public Class ScriptJob

    ''' <summary>The scripts folder: a full path, or ~/ for the application's folder.</summary>
    Public Shared ScriptsFolder As String = "~/App_Data/Scripts"

    ''' <summary>
    ''' Runs every script; ex is set when one or more fail, naming them. Nothing is thrown, so the start goes on.
    ''' </summary>
    Public Shared Sub Run(ByRef ex As InvalidOperationException)
        Dim failed As New List(Of String)
        Try
            Dim dm As New DataManager(Resources.StringTable.CachedText23(), False, Nothing)
            dm.ExecuteSql("DELETE FROM ScriptJobErrors")
            Dim folder As String = ScriptsFolder
            If folder.StartsWith("~") Then folder = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, folder.TrimStart("~"c, "/"c))
            If Not Directory.Exists(folder) Then Return
            For Each file As String In Directory.GetFiles(folder, "*.sql").OrderBy(Function(f) f, StringComparer.Ordinal)
                dm.ExecuteSql(IO.File.ReadAllText(file))
                If dm.LastException Is Nothing Then Continue For
                failed.Add(Path.GetFileName(file))
                Dim values As New List(Of System.Data.Common.DbParameter) From {
                    dm.Parameter("@ScriptName", Path.GetFileName(file)), dm.Parameter("@ErrorMessage", dm.LastException.Message)}
                dm.ExecuteSql("INSERT INTO ScriptJobErrors (ScriptName, ErrorMessage, RunDate) VALUES (@ScriptName, @ErrorMessage, NOW())", values)
            Next
        Catch e As Exception
            ex = New InvalidOperationException(e.Message, e)
            Return
        End Try
        If failed.Count > 0 Then ex = New InvalidOperationException("Database scripts failed: " & String.Join(", ", failed))
    End Sub

End Class
