Imports OBRIVIA.Objects
Imports OBRIVIA.Objects.Settings
Imports OBRIVIA.Utilities.General
Imports OBRIVIA.Web

Namespace UI

    ''' <summary>
    ''' Files the client sends in Base64: the file of a file or image property of a form (an object's, a process's or a
    ''' report's, as Mode says), kept in the property's folder, and the files of an upload module, kept in the module's
    ''' folder for the row (GetConfig's Path).
    ''' </summary>
    Public NotInheritable Class Upload

        Private Sub New()
        End Sub

        ''' <summary>A kept file: Value, its name in its folder (the property's value), and the Link that sends it.</summary>
        Public Class UploadResult
            Public Value As String
            Public Link As String
        End Class

        ''' <summary>An upload module for a row: its title, its folder (Path, for Upload) and its options.</summary>
        Public Class UploadConfig
            Public ModuleName As String
            Public Title As String
            Public Path As String
            Public Params As String
            Public JsonOptions As String
        End Class

        ''' <summary>
        ''' Keeps the file Name (its content in Base64) in the folder Path (as GetConfig gives it) or, without a Path, in
        ''' the folder of the property PropertyName of ObjectName (Mode: "process", "report" or the object's): its
        ''' RootPath with each {Property} taken from the form's FormValues, else the object's folder in the documents
        ''' folder. A file of the same name is replaced.
        ''' </summary>
        Public Shared Function Upload(Base64 As String, Name As String, Path As String, Mode As String, ObjectName As String, PropertyName As String, FormValues() As KeyValuePairs) As UploadResult
            If Util.IsBlank(Name) OrElse Base64 Is Nothing Then Throw New Exceptions.LocalizedException(New ArgumentException(Name, NameOf(Name)))
            Dim folder As String = If(Util.IsBlank(Path), PropertyFolder(Mode, ObjectName, PropertyName, FormValues), GlobalVars.ConfToken.MapDocumentPath(Path))
            IO.Directory.CreateDirectory(folder)
            Dim file As String = IO.Path.GetFullPath(IO.Path.Combine(folder, IO.Path.GetFileName(Name)))
            IO.File.WriteAllBytes(file, Convert.FromBase64String(Base64))
            Return New UploadResult With {.Value = IO.Path.GetFileName(file), .Link = DocumentManager.GetDownloadLink(file, False)}
        End Function

        ''' <summary>The upload module ModuleName for the row ObjectWhere of ObjectName.</summary>
        Public Shared Function GetConfig(ObjectName As String, ObjectWhere As String, ModuleName As String, PageName As String) As UploadConfig
            Dim path As String = ModulePath(ObjectName, ObjectWhere, ModuleName)
            Dim envModule As Environment.ModuleDefinition = GlobalVars.ConfToken.EnvironmentSettings.GetModule(ModuleName)
            Return New UploadConfig With {.ModuleName = ModuleName, .Title = envModule.Title, .Path = path, .Params = envModule.Params, .JsonOptions = envModule.JsonOptions}
        End Function

        ''' <summary>
        ''' The folder ("~/…", under the documents folder) of the module ModuleName for the row ObjectWhere of
        ''' ObjectName: the module's Path with each {Property} taken from the row.
        ''' </summary>
        Friend Shared Function ModulePath(ObjectName As String, ObjectWhere As String, ModuleName As String) As String
            Dim envModule As Environment.ModuleDefinition = GlobalVars.ConfToken.EnvironmentSettings.GetModule(ModuleName)
            If envModule Is Nothing OrElse Util.IsBlank(envModule.Path) Then Throw New Exceptions.LocalizedException(New ArgumentException(ModuleName, NameOf(ModuleName)))
            Dim entity As New EntityObject(ObjectName, ObjectWhere, GlobalVars.ConfToken)
            If Not entity.CanView() Then Throw New Exceptions.LocalizedException(New UnauthorizedAccessException(ObjectName))
            Return entity.ParseString(envModule.Path, False)
        End Function

        ''' <summary>The folder of a file property (see Upload).</summary>
        Private Shared Function PropertyFolder(Mode As String, ObjectName As String, PropertyName As String, FormValues() As KeyValuePairs) As String
            Dim props As ObjectPropertyCollection = Edit.PropsByMode(Mode, ObjectName)
            If Not props.Contains(PropertyName) Then Throw New Exceptions.LocalizedException(New ArgumentException(PropertyName, NameOf(PropertyName)))
            Dim root As String = props(PropertyName).RootPath
            If Util.IsBlank(root) Then Return IO.Path.Combine(GlobalVars.ConfToken.MapDocumentPath("~/Documents"), ObjectName)
            Return GlobalVars.ConfToken.UserSecurity.ParseDefaultVars(Util.ParseString(root, Edit.Values(FormValues)))
        End Function

    End Class

End Namespace
