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

    End Class

End Namespace
