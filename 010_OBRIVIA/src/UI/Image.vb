Imports OBRIVIA.Utilities.General

Namespace UI

    ''' <summary>The image of an image property of a form, sent by the client.</summary>
    Public NotInheritable Class Image

        Private Sub New()
        End Sub

        ''' <summary>
        ''' Keeps the image FileName (else Name) in the property's folder, as Upload.Upload does without a Path; without
        ''' content (Base64) the property keeps its CurrentValue.
        ''' </summary>
        Public Shared Function SaveFile(Mode As String, ObjectName As String, PropertyName As String, FileName As String, Base64 As String, CurrentValue As String,
                                        FormValues() As KeyValuePairs, Name As String) As Upload.UploadResult
            If Util.IsBlank(Base64) Then Return New Upload.UploadResult With {.Value = CurrentValue}
            Return Upload.Upload(Base64, If(Util.IsBlank(FileName), Name, FileName), Nothing, Mode, ObjectName, PropertyName, FormValues)
        End Function

    End Class

End Namespace
