' Stands in for the managers of 004_OBRIVIA/src/UI/ that another change writes; replaced by them at merge.
Namespace UI

    ''' <summary>The document manager's members that SysProcess calls.</summary>
    Public Class DocumentManager

        Public Shared Function RemoveDocument(DocGuid As String, ObjectName As String, ObjectId As String) As Boolean
            Throw New NotImplementedException()
        End Function

        Public Shared Function sendSelectedDocuments(ObjectName As String, ObjectId As String, Attachments As String, mailTo As String,
                                                     mailSubject As String, mailBody As String, CC As String) As Boolean
            Throw New NotImplementedException()
        End Function

    End Class

    ''' <summary>The image manager's member that SysProcess calls.</summary>
    Public Class ImageManager

        Public Shared Function RemoveImage(ImageId As String, ObjectName As String) As Boolean
            Throw New NotImplementedException()
        End Function

    End Class

End Namespace
