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

        ''' <summary>SetImageELVAVEL made now, Descrip its description.</summary>
        Public Shared Function SetImage(ByVal ObjectName As String, ByVal ObjectId As String, ByVal Name As String, ByVal Base64 As String, ByVal IgnoreIfExists As Boolean, ByVal ConfToken As ConfToken,
                                        ByVal ImageClassId As String, ByVal Descrip As String) As String
            Return SetImageELVAVEL(ObjectName, ObjectId, Name, Base64, IgnoreIfExists, ConfToken, ImageClassId, Nothing, Descrip)
        End Function

        ''' <summary>
        ''' The images of the row ObjectId of ObjectName (only ImageId, when given; only those of ImageClassId, when
        ''' given; only those AdditionalWhere, a condition on the columns of ObjectImages, finds), in their order, each
        ''' with the Link of its file and the Thumbnail link of a miniature.
        ''' </summary>
        Public Shared Function GetImages(ByVal ObjectId As String, ByVal ObjectName As String, ByVal ImageId As String, ByVal AdditionalWhere As String, ByVal ImageClassId As String) As List(Of Dictionary(Of String, Object))
            Return Gallery("ObjectImages", ObjectName, ObjectId, ImageId, AdditionalWhere, ImageClassId)
        End Function

        ''' <summary>Makes the image ImageId of ObjectName its row's main image (or not) and puts it at OrderNumber; False when there is none.</summary>
        Public Shared Function UpdateImage(ByVal ImageId As String, ByVal MainImage As Boolean, ByVal OrderNumber As Integer, ByVal ObjectName As String) As Boolean
            Return Update("ObjectImages", ImageId, MainImage, OrderNumber, ObjectName)
        End Function

        ''' <summary>The classes an image can be given (ImageClassId, Name), by name.</summary>
        Public Shared Function GetClassification() As List(Of Dictionary(Of String, Object))
            Return Storage.Records(Storage.Rows("SELECT ImageClassId, Name FROM ImageClasses ORDER BY Name"))
        End Function

        ''' <summary>Removes the images GetImages lists and their files; returns how many.</summary>
        Public Shared Function RemoveAllImages(ByVal ObjectName As String, ByVal ObjectId As String, ByVal AdditionalWhere As String, ByVal ImageClassId As String) As Integer
            Return RemoveAll("ObjectImages", ObjectName, ObjectId, AdditionalWhere, ImageClassId)
        End Function

        ''' <summary>The zip of the images GetImages lists (their files): the Link that sends it once.</summary>
        Public Shared Function DownloadAllImages(ByVal ObjectName As String, ByVal ObjectId As String, ByVal AdditionalWhere As String, ByVal ImageClassId As String) As String
            Return Storage.ZipLink(Images("ObjectImages", ObjectName, ObjectId, Nothing, AdditionalWhere, ImageClassId), ObjectName & "_" & ObjectId & ".zip")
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

        ''' <summary>The images of table of the row (see GetImages), with their files.</summary>
        Friend Shared Function Images(table As String, ObjectName As String, ObjectId As String, ImageId As String, AdditionalWhere As String, ImageClassId As String) As DataTable
            Return Storage.Rows("SELECT ImageId, Name, Descrip, ImageClassId, MainImage, OrderNumber, CreationDate, UserName, FilePath FROM " & table & " WHERE " &
                                Storage.RowWhere(If(Util.IsBlank(ImageId), Nothing, "ImageId = @p2"), If(Util.IsBlank(ImageClassId), Nothing, "ImageClassId = @p3"), AdditionalWhere) &
                                " ORDER BY OrderNumber, CreationDate", ObjectName, ObjectId, ImageId, ImageClassId)
        End Function

        ''' <summary>Images for the client: each with its Link and the Thumbnail link of a miniature of at most 150x150.</summary>
        Friend Shared Function Gallery(table As String, ObjectName As String, ObjectId As String, ImageId As String, AdditionalWhere As String, ImageClassId As String) As List(Of Dictionary(Of String, Object))
            Dim list As List(Of Dictionary(Of String, Object)) = Storage.Records(Images(table, ObjectName, ObjectId, ImageId, AdditionalWhere, ImageClassId))
            For Each rec As Dictionary(Of String, Object) In list
                rec("Thumbnail") = If(rec("Link") Is Nothing, Nothing, rec("Link").ToString() & "&maxsize=150x150")
            Next
            Return list
        End Function

        ''' <summary>The image ImageId of ObjectName in table: main image of its row (the others then not) or not, at OrderNumber.</summary>
        Friend Shared Function Update(table As String, ImageId As String, MainImage As Boolean, OrderNumber As Integer, ObjectName As String) As Boolean
            Dim found As DataTable = Storage.Rows("SELECT ObjectId FROM " & table & " WHERE ImageId = @p0 AND ObjectName = @p1", ImageId, ObjectName)
            If found.Rows.Count = 0 Then Return False
            If MainImage Then Storage.Execute("UPDATE " & table & " SET MainImage = 0 WHERE " & Storage.RowWhere(), ObjectName, found.Rows(0)(0))
            Return Storage.Execute("UPDATE " & table & " SET MainImage = @p2, OrderNumber = @p3 WHERE ImageId = @p0 AND ObjectName = @p1", ImageId, ObjectName, MainImage, OrderNumber) > 0
        End Function

        ''' <summary>Removes the images of table of the row (see GetImages) and their files; returns how many.</summary>
        Friend Shared Function RemoveAll(table As String, ObjectName As String, ObjectId As String, AdditionalWhere As String, ImageClassId As String) As Integer
            Dim count As Integer = 0
            For Each r As DataRow In Images(table, ObjectName, ObjectId, Nothing, AdditionalWhere, ImageClassId).Rows
                If Remove(table, r("ImageId").ToString(), ObjectName) Then count += 1
            Next
            Return count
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
