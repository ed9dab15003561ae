Imports OBRIVIA.Utilities.General
Imports OBRIVIA.Configuration.Tokens

Namespace UI

    ''' <summary>
    ''' The images of the rows of the configured objects: a row of ObjectImages each (by ImageId, for the row ObjectId
    ''' of ObjectName, in OrderNumber, one of them the MainImage), its file in the images folder ~/Images (the token's
    ''' MapImagePath).
    ''' </summary>
    Public Class ImageManager

        ''' <summary>
        ''' Keeps an image sent in Base64 for the row ObjectId of ObjectName and returns its ImageId; see Store.
        ''' </summary>
        Public Shared Function SetImageELVAVEL(ByVal ObjectName As String, ByVal ObjectId As String, ByVal Name As String, ByVal Base64 As String, ByVal IgnoreIfExists As Boolean, ByVal ConfToken As ConfToken,
                                               ByVal ImageClassId As String, ByVal CreationDate As String, ByVal Descrip As String) As String
            Return Store("ObjectImages", ConfToken.MapImagePath("~/Images"), ObjectName, ObjectId, Name, Base64, IgnoreIfExists, ConfToken, ImageClassId, CreationDate, Descrip)
        End Function

        ''' <summary>Removes the image ImageId of ObjectName and its file; False when there is none.</summary>
        Public Shared Function RemoveImage(ByVal ImageId As String, ByVal ObjectName As String) As Boolean
            Return Remove("ObjectImages", ImageId, ObjectName)
        End Function

        ''' <summary>
        ''' Keeps an image in table, its file in root: it comes last in the row's order and is its main image when it is
        ''' the first. With IgnoreIfExists, the row's image of the same name stays and its ImageId comes back. A blank
        ''' CreationDate is now.
        ''' </summary>
        Friend Shared Function Store(table As String, root As String, ObjectName As String, ObjectId As String, Name As String, Base64 As String, IgnoreIfExists As Boolean, ConfToken As ConfToken,
                                     ImageClassId As String, CreationDate As String, Descrip As String) As String
            Dim others As DataTable = Storage.Rows("SELECT ImageId, Name FROM " & table & " WHERE ObjectName = @p0 AND ObjectId = @p1", ObjectName, ObjectId)
            If IgnoreIfExists Then
                For Each r As DataRow In others.Rows
                    If String.Equals(r("Name").ToString(), Name) Then Return r("ImageId").ToString()
                Next
            End If
            Dim imageId As String = Guid.NewGuid().ToString()
            Dim file As String = Storage.SaveFile(root, ObjectName, ObjectId, imageId & "_" & IO.Path.GetFileName(Name), Base64)
            Dim created As Date = If(Util.IsBlank(CreationDate), Date.Now, Date.Parse(CreationDate, Global.System.Globalization.CultureInfo.InvariantCulture))
            Storage.Execute("INSERT INTO " & table & " (ImageId, ObjectName, ObjectId, Name, Descrip, ImageClassId, MainImage, OrderNumber, CreationDate, FilePath, UserName) " &
                            "VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8, @p9, @p10)",
                            imageId, ObjectName, ObjectId, Name, Descrip, If(Util.IsBlank(ImageClassId), Nothing, ImageClassId), others.Rows.Count = 0, others.Rows.Count + 1, created, file,
                            ConfToken.UserSecurity.UserName)
            Return imageId
        End Function

        ''' <summary>Removes the image ImageId of ObjectName from table and its file; False when there is none.</summary>
        Friend Shared Function Remove(table As String, ImageId As String, ObjectName As String) As Boolean
            Dim found As DataTable = Storage.Rows("SELECT FilePath FROM " & table & " WHERE ImageId = @p0 AND ObjectName = @p1", ImageId, ObjectName)
            If found.Rows.Count = 0 Then Return False
            Storage.Execute("DELETE FROM " & table & " WHERE ImageId = @p0", ImageId)
            Storage.DeleteFile(found.Rows(0)(0))
            Return True
        End Function

    End Class

End Namespace
