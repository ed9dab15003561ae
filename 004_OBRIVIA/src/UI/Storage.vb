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

        ''' <summary>Writes the Base64 content as fileName in root/objectName/objectId and returns the file's full path.</summary>
        Friend Function SaveFile(root As String, objectName As String, objectId As String, fileName As String, base64 As String) As String
            Dim folder As String = IO.Path.Combine(root, objectName, objectId)
            IO.Directory.CreateDirectory(folder)
            Dim path As String = IO.Path.Combine(folder, IO.Path.GetFileName(fileName))
            IO.File.WriteAllBytes(path, Convert.FromBase64String(base64))
            Return IO.Path.GetFullPath(path)
        End Function

        ''' <summary>Adds the Base64 content at the end of the file at path.</summary>
        Friend Sub AppendFile(path As String, base64 As String)
            Dim bytes As Byte() = Convert.FromBase64String(base64)
            Using fs As New IO.FileStream(path, IO.FileMode.Append)
                fs.Write(bytes, 0, bytes.Length)
            End Using
        End Sub

        ''' <summary>
        ''' The rows as name/value pairs for the client, without FilePath (when they have one): Link instead, the
        ''' address of Download.ashx that sends the file (Nothing without a file).
        ''' </summary>
        Friend Function Records(table As DataTable) As List(Of Dictionary(Of String, Object))
            Dim list As New List(Of Dictionary(Of String, Object))
            For Each r As DataRow In table.Rows
                Dim rec As New Dictionary(Of String, Object)
                For Each c As DataColumn In table.Columns
                    If c.ColumnName <> "FilePath" Then rec(c.ColumnName) = If(IsDBNull(r(c)), Nothing, r(c))
                Next
                If table.Columns.Contains("FilePath") Then rec("Link") = If(Util.IsBlank(r("FilePath")), Nothing, DocumentManager.GetDownloadLink(r("FilePath").ToString(), False))
                list.Add(rec)
            Next
            Return list
        End Function

        ''' <summary>
        ''' Packs the files (FilePath) of the rows, each as its Name (made unique), in a new zip file zipName in the
        ''' temporary folder, and returns the Download.ashx address that sends it once (then it is deleted).
        ''' </summary>
        Friend Function ZipLink(table As DataTable, zipName As String) As String
            Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N"), IO.Path.GetFileName(zipName))
            IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(path))
            Dim names As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
            Using fs As New IO.FileStream(path, IO.FileMode.Create), zip As New IO.Compression.ZipArchive(fs, IO.Compression.ZipArchiveMode.Create)
                For Each r As DataRow In table.Rows
                    If Util.IsBlank(r("FilePath")) OrElse Not IO.File.Exists(r("FilePath").ToString()) Then Continue For
                    Dim name As String = IO.Path.GetFileName(r("Name").ToString())
                    Dim n As Integer = 1
                    While Not names.Add(name)
                        n += 1
                        name = IO.Path.GetFileNameWithoutExtension(r("Name").ToString()) & " (" & n & ")" & IO.Path.GetExtension(r("Name").ToString())
                    End While
                    Using entry As IO.Stream = zip.CreateEntry(name).Open(), file As IO.Stream = IO.File.OpenRead(r("FilePath").ToString())
                        file.CopyTo(entry)
                    End Using
                Next
            End Using
            Return DocumentManager.GetDownloadLink(path, True)
        End Function

        ''' <summary>The where of a row's records: ObjectName = @p0 AND ObjectId = @p1, and each non-blank condition.</summary>
        Friend Function RowWhere(ParamArray conditions As String()) As String
            Return String.Join(" AND ", {"ObjectName = @p0 AND ObjectId = @p1"}.Concat(conditions.Where(Function(c) Not Util.IsBlank(c)).Select(Function(c) "(" & c & ")")))
        End Function

        ''' <summary>Deletes the file at path, when there is one.</summary>
        Friend Sub DeleteFile(path As Object)
            If Not Util.IsBlank(path) AndAlso IO.File.Exists(path.ToString()) Then IO.File.Delete(path.ToString())
        End Sub

    End Module

End Namespace
