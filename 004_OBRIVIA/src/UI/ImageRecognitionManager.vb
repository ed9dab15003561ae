Imports OBRIVIA.Configuration.Tokens

Namespace UI

    ''' <summary>
    ''' The images kept for recognition, as ImageManager keeps images: a row of ObjectRecognitionImages each, its file in
    ''' the folder ~/RecognitionImages (the token's MapImagePath).
    ''' </summary>
    Public Class ImageRecognitionManager

        ''' <summary>Keeps an image sent in Base64 for the row ObjectId of ObjectName and returns its ImageId (ImageManager.Store).</summary>
        Public Shared Function SetImage(ByVal ObjectName As String, ByVal ObjectId As String, ByVal Name As String, ByVal Base64 As String, ByVal IgnoreIfExists As Boolean, ByVal ConfToken As ConfToken, ByVal ImageClassId As String) As String
            Return ImageManager.Store("ObjectRecognitionImages", ConfToken.MapImagePath("~/RecognitionImages"), ObjectName, ObjectId, Name, Base64, IgnoreIfExists, ConfToken, ImageClassId, Nothing, Nothing)
        End Function

        ''' <summary>The images kept for recognition of the row, as ImageManager.GetImages.</summary>
        Public Shared Function GetImages(ByVal ObjectId As String, ByVal ObjectName As String, ByVal ImageId As String, ByVal AdditionalWhere As String, ByVal ImageClassId As String) As List(Of Dictionary(Of String, Object))
            Return ImageManager.Gallery("ObjectRecognitionImages", ObjectName, ObjectId, ImageId, AdditionalWhere, ImageClassId)
        End Function

        ''' <summary>Removes the image ImageId of ObjectName and its file; False when there is none.</summary>
        Public Shared Function RemoveImage(ByVal ImageId As String, ByVal ObjectName As String) As Boolean
            Return ImageManager.Remove("ObjectRecognitionImages", ImageId, ObjectName)
        End Function

        ''' <summary>As ImageManager.UpdateImage.</summary>
        Public Shared Function UpdateImage(ByVal ImageId As String, ByVal MainImage As Boolean, ByVal OrderNumber As Integer, ByVal ObjectName As String) As Boolean
            Return ImageManager.Update("ObjectRecognitionImages", ImageId, MainImage, OrderNumber, ObjectName)
        End Function

        ''' <summary>As ImageManager.RemoveAllImages.</summary>
        Public Shared Function RemoveAllImages(ByVal ObjectName As String, ByVal ObjectId As String, ByVal AdditionalWhere As String, ByVal ImageClassId As String) As Integer
            Return ImageManager.RemoveAll("ObjectRecognitionImages", ObjectName, ObjectId, AdditionalWhere, ImageClassId)
        End Function

        ''' <summary>As ImageManager.DownloadAllImages.</summary>
        Public Shared Function DownloadAllImages(ByVal ObjectName As String, ByVal ObjectId As String, ByVal AdditionalWhere As String, ByVal ImageClassId As String) As String
            Return Storage.ZipLink(ImageManager.Images("ObjectRecognitionImages", ObjectName, ObjectId, Nothing, AdditionalWhere, ImageClassId), ObjectName & "_" & ObjectId & ".zip")
        End Function

    End Class

End Namespace
