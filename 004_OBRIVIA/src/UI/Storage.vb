Imports OBRIVIA.Utilities.General
Imports OBRIVIA.Data

Namespace UI

    ''' <summary>
    ''' What the document and image managers share: their rows, read and written with values as parameters @p0, @p1…
    ''' over the configuration connection, and their files, kept under a folder per object and row.
    ''' </summary>
    Friend Module Storage

        Private Function Params(dm As DataManager, values As Object()) As List(Of System.Data.Common.DbParameter)
            Dim ps As New List(Of System.Data.Common.DbParameter)
            Using cmd As System.Data.Common.DbCommand = dm.Command(String.Empty)
                For i As Integer = 0 To values.Length - 1
                    Dim p As System.Data.Common.DbParameter = cmd.CreateParameter()
                    p.ParameterName = "@p" & i
                    p.Value = If(values(i), DBNull.Value)
                    ps.Add(p)
                Next
                If cmd.Connection IsNot Nothing Then cmd.Connection.Dispose()
            End Using
            Return ps
        End Function

        ''' <summary>The rows of sql; throws the data manager's failure.</summary>
        Friend Function Rows(sql As String, ParamArray values As Object()) As DataTable
            Dim dm As New DataManager(Config.FULLCON, False, Nothing)
            Dim table As DataTable = dm.DataTable(sql, Params(dm, values))
            If dm.LastException IsNot Nothing Then Throw dm.LastException
            Return table
        End Function

        ''' <summary>Runs sql and returns the rows it affected; throws the data manager's failure.</summary>
        Friend Function Execute(sql As String, ParamArray values As Object()) As Integer
            Dim dm As New DataManager(Config.FULLCON, False, Nothing)
            Dim count As Integer = dm.ExecuteSql(sql, Params(dm, values))
            If dm.LastException IsNot Nothing Then Throw dm.LastException
            Return count
        End Function

        ''' <summary>Writes the Base64 content as fileName in root/objectName/objectId and returns the file's path.</summary>
        Friend Function SaveFile(root As String, objectName As String, objectId As String, fileName As String, base64 As String) As String
            Dim folder As String = IO.Path.Combine(root, objectName, objectId)
            IO.Directory.CreateDirectory(folder)
            Dim path As String = IO.Path.Combine(folder, IO.Path.GetFileName(fileName))
            IO.File.WriteAllBytes(path, Convert.FromBase64String(base64))
            Return path
        End Function

        ''' <summary>Deletes the file at path, when there is one.</summary>
        Friend Sub DeleteFile(path As Object)
            If Not Util.IsBlank(path) AndAlso IO.File.Exists(path.ToString()) Then IO.File.Delete(path.ToString())
        End Sub

    End Module

End Namespace
