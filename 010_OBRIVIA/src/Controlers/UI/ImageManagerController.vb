' Serves image management for a record identified by ObjectName and ObjectId: listing, adding,
' updating, removing and bulk downloading images, plus listing classifications. Every action
' passes its arguments to the same-named function in OBRIVIA.UI.ImageManager and returns the
' result as JSON. Each action catches only LocalizedException and answers with an AjaxError JSON
' payload whose message resource differs per action, so other exceptions leave the action
' unhandled. When the request omits an optional parameter, MVC binding supplies the declared
' default.
Imports System.Web.Mvc
Imports System.Web.SessionState
Imports OBRIVIA.Exceptions
Imports OBRIVIA.UI.FileManager
Imports OBRIVIA.UI.ImageManager
Imports OBRIVIA.Utilities.WebFunctions

Namespace Controlers.UI
    <SessionState(SessionStateBehavior.ReadOnly)>
    Public Class ImageManagerController
        Inherits OBRIVIA.ElvavelController

#Region " Controlers "

        ''' <summary>
        ''' When the request omits them, ImageId and AdditionalWhere arrive as Nothing but
        ''' imageClassId arrives as an empty string, so the module receives two different shapes for
        ''' a missing value.
        ''' </summary>
        <BlacklistCheck> <CompressAttribute()> Function GetImages(ObjectId As String, ObjectName As String, Optional ImageId As String = Nothing, Optional AdditionalWhere As String = Nothing, Optional imageClassId As String = "") As ActionResult
            Try
                Return Json(OBRIVIA.UI.ImageManager.GetImages(ObjectId, ObjectName, ImageId, AdditionalWhere, imageClassId))
            Catch ex As LocalizedException
                Return Json(AjaxError.AjaxGenericException(Global.Resources.StringTable.CachedString989(), ex, Response))
            End Try
        End Function
        <CompressAttribute()> <BlacklistCheck> Function SetImage(ObjectName As String, ObjectId As String, Name As String, Base64 As String, Optional IgnoreIfExists As Boolean = False, Optional imageClassId As String = "") As ActionResult
            Try
                ' Besides the request values, SetImage receives two values taken on the server,
                ' GlobalVars.ConfToken and cached text resource 56, so the caller does not provide
                ' these arguments.
                Return Json(OBRIVIA.UI.ImageManager.SetImage(ObjectName, ObjectId, Name, Base64, IgnoreIfExists, OBRIVIA.Web.GlobalVars.ConfToken, imageClassId, Global.Resources.StringTable.CachedText56()))
            Catch ex As LocalizedException
                Return Json(AjaxError.AjaxGenericException(Global.Resources.StringTable.CachedString990(), ex, Response))
            End Try
        End Function
        <CompressAttribute()> <BlacklistCheck> Function RemoveImage(ImageId As String, ObjectName As String) As ActionResult
            Try
                Return Json(OBRIVIA.UI.ImageManager.RemoveImage(ImageId, ObjectName))
            Catch ex As LocalizedException
                Return Json(AjaxError.AjaxGenericException(Global.Resources.StringTable.CachedString991(), ex, Response))
            End Try
        End Function
        ''' <summary>
        ''' MainImage and OrderNumber are non-nullable value types, so a request missing either one
        ''' fails during MVC model binding before this body runs, and the Catch never sees that
        ''' failure.
        ''' </summary>
        <CompressAttribute()> <BlacklistCheck> Function UpdateImage(ImageId As String, MainImage As Boolean, OrderNumber As Integer, ObjectName As String) As ActionResult
            Try
                Return Json(OBRIVIA.UI.ImageManager.UpdateImage(ImageId, MainImage, OrderNumber, ObjectName))
            Catch ex As LocalizedException
                Return Json(AjaxError.AjaxGenericException(Global.Resources.StringTable.CachedString992(), ex, Response))
            End Try
        End Function

        <BlacklistCheck> <CompressAttribute()> Function GetClassification() As ActionResult
            Try
                Return Json(OBRIVIA.UI.ImageManager.GetClassification())
            Catch ex As LocalizedException
                Return Json(AjaxError.AjaxGenericException(Global.Resources.StringTable.CachedString1073(), ex, Response))
            End Try
        End Function

        ''' <summary>
        ''' RemoveAllImages and DownloadAllImages take the same parameters with the same defaults,
        ''' so a client can scope both calls the same way.
        ''' </summary>
        <BlacklistCheck> <CompressAttribute()> Function RemoveAllImages(ObjectName As String, ObjectId As String, Optional AdditionalWhere As String = Nothing, Optional imageClassId As String = "") As ActionResult
            Try
                Return Json(OBRIVIA.UI.ImageManager.RemoveAllImages(ObjectName, ObjectId, AdditionalWhere, imageClassId))
            Catch ex As LocalizedException
                Return Json(AjaxError.AjaxGenericException(Global.Resources.StringTable.CachedString993(), ex, Response))
            End Try
        End Function
        <CompressAttribute()> <BlacklistCheck> Function DownloadAllImages(ObjectName As String, ObjectId As String, Optional AdditionalWhere As String = Nothing, Optional imageClassId As String = "") As ActionResult
            Try
                Return Json(OBRIVIA.UI.ImageManager.DownloadAllImages(ObjectName, ObjectId, AdditionalWhere, imageClassId))
            Catch ex As LocalizedException
                Return Json(AjaxError.AjaxGenericException(Global.Resources.StringTable.CachedString994(), ex, Response))
            End Try
        End Function

#End Region


    End Class

End Namespace
