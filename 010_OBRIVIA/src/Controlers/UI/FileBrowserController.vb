Imports System.Web.Mvc
Imports System.Web.SessionState
Imports OBRIVIA.Exceptions

Namespace Controlers.UI
    ''' <summary>
    ''' Read-only session: concurrent requests from one session are not serialized, and session
    ''' writes made during these actions are not kept.
    ''' </summary>
    <SessionState(SessionStateBehavior.ReadOnly)>
    Public Class FileBrowserController
        Inherits ElvavelController
        ' POST: /FileBrowser/GetData
        <Compress, BlacklistCheck>
        Function GetData(ObjectName As String, ObjectWhere As String, ModuleName As String, ActionType As String, SelectedEntries As List(Of String), NewFolderName As String, Optional Path As String = "") As ActionResult
            Try
                ' If the client omits Path, the binder keeps the optional default, so GetData
                ' receives an empty string rather than Nothing.
                Return Json(OBRIVIA.UI.FileBrowser.GetData(ObjectName, ObjectWhere, ModuleName, ActionType, SelectedEntries, NewFolderName, Path))
            Catch ex As LocalizedException
                ' Each FileBrowser action uses its own cached string, 1000 to 1003, so the error
                ' text identifies which operation failed. Exceptions other than LocalizedException
                ' are not caught here.
                Return Json(AjaxError.AjaxGenericException(Resources.StringTable.CachedString1000, ex, Response))
            End Try
        End Function
        ' POST: /FileBrowser/SetDocument
        <Compress, BlacklistCheck>
        Function SetDocument(ObjectName As String, ObjectWhere As String, ModuleName As String, DocumentName As String, DocumentType As String, Base64 As String, DocAction As String, PartialUpload As Boolean, CurrentPath As String) As ActionResult
            Try
                ' The file body arrives as Base64 text in the request and is passed on undecoded,
                ' together with the PartialUpload flag.
                Return Json(OBRIVIA.UI.FileBrowser.SetDocument(ObjectName, ObjectWhere, ModuleName, DocumentName, DocumentType, Base64, DocAction, PartialUpload, CurrentPath))
            Catch ex As LocalizedException
                Return Json(AjaxError.AjaxGenericException(Resources.StringTable.CachedString1001, ex, Response))
            End Try
        End Function
        ' POST: /FileBrowser/AppendToDocument
        <Compress, BlacklistCheck>
        Function AppendToDocument(ObjectName As String, ObjectWhere As String, ModuleName As String, DocumentName As String, CurrentPath As String, Base64 As String, LastAppend As Boolean) As ActionResult
            Try
                ' A further Base64 piece and the LastAppend flag are forwarded unchanged. This
                ' controller keeps no state between calls, so the document is identified only by
                ' ObjectName, ObjectWhere, ModuleName, DocumentName and CurrentPath.
                Return Json(OBRIVIA.UI.FileBrowser.AppendToDocument(ObjectName, ObjectWhere, ModuleName, DocumentName, CurrentPath, Base64, LastAppend))
            Catch ex As LocalizedException
                Return Json(AjaxError.AjaxGenericException(Resources.StringTable.CachedString1002, ex, Response))
            End Try
        End Function
        ' POST: /FileBrowser/RemoveDocument
        <Compress, BlacklistCheck>
        Function RemoveDocument(ObjectName As String, ObjectWhere As String, ModuleName As String) As ActionResult
            Try
                Return Json(OBRIVIA.UI.FileBrowser.RemoveDocument(ObjectName, ObjectWhere, ModuleName))
            Catch ex As LocalizedException
                Return Json(AjaxError.AjaxGenericException(Resources.StringTable.CachedString1003, ex, Response))
            End Try
        End Function

    End Class
End Namespace
