Imports OBRIVIA.Utilities.General
Imports OBRIVIA.Web

Namespace UI

    ''' <summary>
    ''' The file browser of a row: the folders and files under the folder of its module (Upload.ModulePath, in the
    ''' documents folder). Paths are relative to that root and stay under it. A file sent in parts is kept as
    ''' "name.partial" until its last part comes.
    ''' </summary>
    Public NotInheritable Class FileBrowser

        Private Sub New()
        End Sub

        ''' <summary>A folder or file: its name, size, last change and (a file) the Link that sends it.</summary>
        Public Class FileBrowserEntry
            Public Name As String
            Public IsFolder As Boolean
            Public Size As Long
            Public Modified As Date
            Public Link As String
        End Class

        ''' <summary>The content of the folder Path: its folders, then its files, by name.</summary>
        Public Class FileBrowserData
            Public Path As String
            Public Entries As New List(Of FileBrowserEntry)
        End Class

        ''' <summary>
        ''' The content of the folder Path of the row's root, after the ActionType: "newfolder" makes the folder
        ''' NewFolderName in it, "remove" removes its SelectedEntries (folders with what they hold); else it is only read.
        ''' </summary>
        Public Shared Function GetData(ObjName As String, ObjWhere As String, ModuleName As String, ActionType As String, SelectedEntries As List(Of String),
                                       NewFolderName As String, Path As String) As FileBrowserData
            Dim root As String = RootOf(ObjName, ObjWhere, ModuleName)
            Dim folder As String = Within(root, Path)
            Select Case If(ActionType, String.Empty).ToLowerInvariant()
                Case "newfolder"
                    IO.Directory.CreateDirectory(Within(root, IO.Path.Combine(If(Path, String.Empty), If(NewFolderName, String.Empty))))
                Case "remove"
                    For Each name As String In If(SelectedEntries, New List(Of String))
                        Dim entry As String = Within(root, IO.Path.Combine(If(Path, String.Empty), name))
                        If entry = root Then Continue For
                        If IO.Directory.Exists(entry) Then
                            IO.Directory.Delete(entry, True)
                        ElseIf IO.File.Exists(entry) Then
                            IO.File.Delete(entry)
                        End If
                    Next
            End Select
            Dim data As New FileBrowserData With {.Path = If(Path, String.Empty)}
            Dim dir As New IO.DirectoryInfo(folder)
            If Not dir.Exists Then Return data
            For Each d As IO.DirectoryInfo In dir.GetDirectories().OrderBy(Function(x) x.Name)
                data.Entries.Add(New FileBrowserEntry With {.Name = d.Name, .IsFolder = True, .Modified = d.LastWriteTime})
            Next
            For Each f As IO.FileInfo In dir.GetFiles().Where(Function(x) x.Extension <> ".partial").OrderBy(Function(x) x.Name)
                data.Entries.Add(New FileBrowserEntry With {.Name = f.Name, .Size = f.Length, .Modified = f.LastWriteTime, .Link = DocumentManager.GetDownloadLink(f.FullName, False)})
            Next
            Return data
        End Function

        ''' <summary>
        ''' Keeps the file DocumentName (its content in Base64) in the folder CurrentPath, replacing one of that name;
        ''' with PartialUpload, as the first part of a file whose other parts AppendToDocument adds. Returns its path
        ''' in the root. DocumentType and DocAction are the client's and not kept.
        ''' </summary>
        Public Shared Function SetDocument(ObjectName As String, ObjectWhere As String, ModuleName As String, DocumentName As String, DocumentType As String, Base64 As String,
                                           DocAction As String, PartialUpload As Boolean, CurrentPath As String) As String
            Dim relative As String = IO.Path.Combine(If(CurrentPath, String.Empty), IO.Path.GetFileName(DocumentName))
            Dim file As String = Within(RootOf(ObjectName, ObjectWhere, ModuleName), relative)
            IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(file))
            IO.File.WriteAllBytes(If(PartialUpload, file & ".partial", file), Convert.FromBase64String(If(Base64, String.Empty)))
            Return relative
        End Function

        ''' <summary>Adds the next part (Base64) of the file DocumentName of CurrentPath sent in parts; the LastAppend makes it the file. Returns its path.</summary>
        Public Shared Function AppendToDocument(ObjectName As String, ObjectWhere As String, ModuleName As String, DocumentName As String, CurrentPath As String, Base64 As String, LastAppend As Boolean) As String
            Dim relative As String = IO.Path.Combine(If(CurrentPath, String.Empty), IO.Path.GetFileName(DocumentName))
            Dim file As String = Within(RootOf(ObjectName, ObjectWhere, ModuleName), relative)
            If Not IO.File.Exists(file & ".partial") Then Throw New Exceptions.LocalizedException(New IO.FileNotFoundException(relative))
            Dim part As Byte() = Convert.FromBase64String(If(Base64, String.Empty))
            Using fs As New IO.FileStream(file & ".partial", IO.FileMode.Append)
                fs.Write(part, 0, part.Length)
            End Using
            If LastAppend Then
                If IO.File.Exists(file) Then IO.File.Delete(file)
                IO.File.Move(file & ".partial", file)
            End If
            Return relative
        End Function

        ''' <summary>Removes the row's root with all it holds; False when there is none.</summary>
        Public Shared Function RemoveDocument(ObjectName As String, ObjectWhere As String, ModuleName As String) As Boolean
            Dim root As String = RootOf(ObjectName, ObjectWhere, ModuleName)
            If Not IO.Directory.Exists(root) Then Return False
            IO.Directory.Delete(root, True)
            Return True
        End Function

        ''' <summary>The row's root: the full path of its module's folder.</summary>
        Private Shared Function RootOf(ObjectName As String, ObjectWhere As String, ModuleName As String) As String
            Return IO.Path.GetFullPath(GlobalVars.ConfToken.MapDocumentPath(Upload.ModulePath(ObjectName, ObjectWhere, ModuleName))).TrimEnd(IO.Path.DirectorySeparatorChar)
        End Function

        ''' <summary>The full path of relative in root; a path that leads out of root is refused.</summary>
        Private Shared Function Within(root As String, relative As String) As String
            Dim full As String = IO.Path.GetFullPath(IO.Path.Combine(root, If(relative, String.Empty).TrimStart("/"c, "\"c))).TrimEnd(IO.Path.DirectorySeparatorChar)
            If full <> root AndAlso Not full.StartsWith(root & IO.Path.DirectorySeparatorChar) Then Throw New Exceptions.LocalizedException(New UnauthorizedAccessException(relative))
            Return full
        End Function

    End Class

End Namespace
