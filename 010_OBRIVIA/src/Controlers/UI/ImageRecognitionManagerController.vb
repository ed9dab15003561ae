Imports System.Web.Mvc
Imports System.Web.SessionState
Imports OBRIVIA.Exceptions

Namespace Controlers.UI
    ''' <summary>
    ''' Read-only session, so parallel image requests from one user are not blocked by a session
    ''' lock.
    ''' </summary>
    <SessionState(SessionStateBehavior.ReadOnly)>
    Public Class ImageRecognitionManagerController
        Inherits ElvavelController
        ' GET: /ImageRecognitionManager/GetImages
        <Compress, BlacklistCheck>
        Function GetImages(ObjectId As String, ObjectName As String, Optional ImageId As String = Nothing, Optional AdditionalWhere As String = Nothing, Optional imageClassId As String = "") As ActionResult
            Try
                ' Absent optional values bind to their defaults: ImageId and AdditionalWhere
                ' become Nothing, and imageClassId becomes an empty string. The called method
                ' therefore sees two different kinds of missing value.
                Return Json(OBRIVIA.UI.ImageRecognitionManager.GetImages(ObjectId, ObjectName, ImageId, AdditionalWhere, imageClassId))
            Catch ex As LocalizedException
                Return Json(AjaxError.AjaxGenericException(Resources.StringTable.CachedString989, ex, Response))
            End Try
        End Function
        ' POST: /ImageRecognitionManager/SetImage
        <Compress, BlacklistCheck>
        Function SetImage(ObjectName As String, ObjectId As String, Name As String, Base64 As String, Optional IgnoreIfExists As Boolean = False, Optional imageClassId As String = "") As ActionResult
            Try
                ' Besides the client's values, the server-side Web.GlobalVars.ConfToken is passed,
                ' so the caller cannot supply it. IgnoreIfExists is False when the request leaves
                ' it out.
                Return Json(OBRIVIA.UI.ImageRecognitionManager.SetImage(ObjectName, ObjectId, Name, Base64, IgnoreIfExists, Web.GlobalVars.ConfToken, imageClassId))
            Catch ex As LocalizedException
                ' Each action maps to its own cached string, 989 through 994, which keeps error
                ' texts specific to the operation.
                Return Json(AjaxError.AjaxGenericException(Resources.StringTable.CachedString990, ex, Response))
            End Try
        End Function
        ' POST: /ImageRecognitionManager/RemoveImage
        <Compress, BlacklistCheck>
        Function RemoveImage(ImageId As String, ObjectName As String) As ActionResult
            Try
                Return Json(OBRIVIA.UI.ImageRecognitionManager.RemoveImage(ImageId, ObjectName))
            Catch ex As LocalizedException
                Return Json(AjaxError.AjaxGenericException(Resources.StringTable.CachedString991, ex, Response))
            End Try
        End Function
        ' POST: /ImageRecognitionManager/UpdateImage
        <Compress, BlacklistCheck>
        Function UpdateImage(ImageId As String, MainImage As Boolean, OrderNumber As Integer, ObjectName As String) As ActionResult
            Try
                ' OrderNumber and MainImage are non-nullable with no default. If either is missing
                ' or does not parse, MVC rejects the call with an ArgumentException before this
                ' body runs, and that exception is not caught here.
                Return Json(OBRIVIA.UI.ImageRecognitionManager.UpdateImage(ImageId, MainImage, OrderNumber, ObjectName))
            Catch ex As LocalizedException
                Return Json(AjaxError.AjaxGenericException(Resources.StringTable.CachedString992, ex, Response))
            End Try
        End Function
        ' POST: /ImageRecognitionManager/RemoveAllImages
        <Compress, BlacklistCheck>
        Function RemoveAllImages(ObjectName As String, ObjectId As String, Optional AdditionalWhere As String = Nothing, Optional imageClassId As String = "") As ActionResult
            Try
                ' The parameter defaults match GetImages, so a request carrying only ObjectName
                ' and ObjectId forwards Nothing for AdditionalWhere and an empty string for
                ' imageClassId.
                Return Json(OBRIVIA.UI.ImageRecognitionManager.RemoveAllImages(ObjectName, ObjectId, AdditionalWhere, imageClassId))
            Catch ex As LocalizedException
                Return Json(AjaxError.AjaxGenericException(Resources.StringTable.CachedString993, ex, Response))
            End Try
        End Function
        ' POST: /ImageRecognitionManager/DownloadAllImages
        <Compress, BlacklistCheck>
        Function DownloadAllImages(ObjectName As String, ObjectId As String, Optional AdditionalWhere As String = Nothing, Optional imageClassId As String = "") As ActionResult
            Try
                ' Like every other action here, the result is returned as JSON, so whatever the
                ' download produces reaches the client inside the JSON body rather than as a file
                ' response.
                Return Json(OBRIVIA.UI.ImageRecognitionManager.DownloadAllImages(ObjectName, ObjectId, AdditionalWhere, imageClassId))
            Catch ex As LocalizedException
                Return Json(AjaxError.AjaxGenericException(Resources.StringTable.CachedString994, ex, Response))
            End Try
        End Function
    End Class
End Namespace
