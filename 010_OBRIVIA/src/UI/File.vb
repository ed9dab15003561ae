Imports OBRIVIA.Utilities.General

Namespace UI

    ''' <summary>The file of a file property of a form, sent by the client.</summary>
    Public NotInheritable Class File

        Private Sub New()
        End Sub

        ''' <summary>Keeps the file Name in the property's folder, as Upload.Upload does without a Path.</summary>
        Public Shared Function SaveFile(Mode As String, ObjectName As String, PropertyName As String, Base64 As String, Name As String, FormValues() As KeyValuePairs) As Upload.UploadResult
            Return Upload.Upload(Base64, Name, Nothing, Mode, ObjectName, PropertyName, FormValues)
        End Function

    End Class

End Namespace
