Imports System.Web.Mvc

Namespace Controlers.UI
<SessionState(System.Web.SessionState.SessionStateBehavior.ReadOnly)>
Public Class DocumentManagerController
    Inherits ElvavelController

    ''' <summary>
    ''' Every action in this controller has the same shape: it passes the bound request values to
    ''' the matching OBRIVIA.UI.DocumentManager method and wraps the result with Json. When the
    ''' request leaves out DocGuid and AdditionalWhere they default to Nothing, and CategoryId
    ''' defaults to an empty string. DocumentManager receives these defaults unchanged.
    ''' </summary>
    <BlacklistCheck, Compress>
    Function GetDocument(ObjectId As String, ObjectName As String, Optional DocGuid As String = Nothing, Optional AdditionalWhere As String = Nothing, Optional CategoryId As String = "") As ActionResult
        Try
            Return Json(OBRIVIA.UI.DocumentManager.GetDocument(ObjectId, ObjectName, DocGuid, AdditionalWhere, CategoryId))
        Catch ex As Exceptions.LocalizedException
            ' Only LocalizedException is caught, so any other exception leaves the action. A
            ' caught one becomes a JSON payload from AjaxError.AjaxGenericException, built from a
            ' string table entry for this action, the exception and the current Response. The
            ' client therefore gets JSON both on success and on a handled failure.
            Return Json(AjaxError.AjaxGenericException(Global.Resources.StringTable.CachedString1079(), ex, Response))
        End Try
    End Function

    ''' <summary>
    ''' LastAppend is a non-nullable Boolean. A request without it fails parameter binding before
    ''' the Try block runs, so it never reaches the LocalizedException handler.
    ''' </summary>
    <BlacklistCheck, Compress>
    Function AppendToDocument(ObjectName As String, ObjectId As String, DocumentId As String, Base64 As String, LastAppend As Boolean) As ActionResult
        Try
            Return Json(OBRIVIA.UI.DocumentManager.AppendToDocument(ObjectName, ObjectId, DocumentId, Base64, LastAppend))
        Catch ex As Exceptions.LocalizedException
            Return Json(AjaxError.AjaxGenericException(Global.Resources.StringTable.CachedString1080(), ex, Response))
        End Try
    End Function

    <BlacklistCheck, Compress>
    Function SetDocument(ObjectName As String, ObjectId As String, DocumentName As String, DocumentType As String, Base64 As String, CloudId As String, CloudLink As String, DownloadLink As String, DocAction As String, PartialUpload As Boolean, Optional IgnoreIfExists As Boolean = False, Optional CategoryId As String = "") As ActionResult
        Try
            ' Web.GlobalVars.ConfToken is the only argument not taken from the request. It sits
            ' between IgnoreIfExists and CategoryId, so this order must match
            ' DocumentManager.SetDocument's parameter list. IgnoreIfExists is False when the
            ' client omits it.
            Return Json(OBRIVIA.UI.DocumentManager.SetDocument(ObjectName, ObjectId, DocumentName, DocumentType, Base64, CloudId, CloudLink, DownloadLink, DocAction, PartialUpload, IgnoreIfExists, Web.GlobalVars.ConfToken, CategoryId))
        Catch ex As Exceptions.LocalizedException
            Return Json(AjaxError.AjaxGenericException(Global.Resources.StringTable.CachedString1001(), ex, Response))
        End Try
    End Function

    ''' <summary>
    ''' LinkDocument is a Sub, so a successful call returns no JSON body, unlike the other actions
    ''' here.
    ''' </summary>
    <BlacklistCheck, Compress>
    Sub LinkDocument(ObjectName As String, ObjectId As String, DocGuid As String)
        Try
            ' The argument order differs from the action's: DocGuid comes first here, though it is
            ' the last action parameter.
            OBRIVIA.UI.DocumentManager.LinkDocument(DocGuid, ObjectName, ObjectId)
        Catch ex As Exceptions.LocalizedException
            ' Failures are rethrown instead of turned into an AjaxGenericException payload. The
            ' caller gets the framework's error handling for this action rather than the JSON
            ' error shape.
            Throw ex
        End Try
    End Sub

    <BlacklistCheck, Compress>
    Function RemoveDocument(DocGuid As String, ObjectName As String, ObjectId As String) As ActionResult
        Try
            Return Json(OBRIVIA.UI.DocumentManager.RemoveDocument(DocGuid, ObjectName, ObjectId))
        Catch ex As Exceptions.LocalizedException
            Return Json(AjaxError.AjaxGenericException(Global.Resources.StringTable.CachedString1003(), ex, Response))
        End Try
    End Function

    <BlacklistCheck, Compress>
    Function UpdateDocument(DocGuid As String, ObjectName As String, ObjectId As String, Name As String, Description As String, CategoryId As String) As ActionResult
        Try
            Return Json(OBRIVIA.UI.DocumentManager.UpdateDocument(DocGuid, ObjectName, ObjectId, Name, Description, CategoryId))
        Catch ex As Exceptions.LocalizedException
            Return Json(AjaxError.AjaxGenericException(Global.Resources.StringTable.CachedString1081(), ex, Response))
        End Try
    End Function

    <BlacklistCheck, Compress>
    Function GetCategories(Mode As String, Objectname As String) As ActionResult
        Try
            Return Json(OBRIVIA.UI.DocumentManager.GetCategories(Mode, Objectname))
        Catch ex As Exceptions.LocalizedException
            Return Json(AjaxError.AjaxGenericException(Global.Resources.StringTable.CachedString1082(), ex, Response))
        End Try
    End Function

    <BlacklistCheck, Compress>
    Function GetConfig(ObjectName As String) As ActionResult
        Try
            Return Json(OBRIVIA.UI.DocumentManager.GetConfig(ObjectName))
        Catch ex As Exceptions.LocalizedException
            Return Json(AjaxError.AjaxGenericException(Global.Resources.StringTable.CachedString1078(), ex, Response))
        End Try
    End Function

    <BlacklistCheck, Compress>
    Function GetDriveAccount(Optional Code As String = Nothing) As ActionResult
        Try
            Return Json(OBRIVIA.UI.DocumentManager.GetDriveAccount(Code))
        Catch ex As Exceptions.LocalizedException
            Return Json(AjaxError.AjaxGenericException(Global.Resources.StringTable.CachedString1083(), ex, Response))
        End Try
    End Function

    <BlacklistCheck, Compress>
    Function GetDriveToken() As ActionResult
        Try
            Return Json(OBRIVIA.UI.DocumentManager.GetDriveToken)
        Catch ex As Exceptions.LocalizedException
            Return Json(AjaxError.AjaxGenericException(Global.Resources.StringTable.CachedString1084(), ex, Response))
        End Try
    End Function

    ''' <summary>
    ''' Uses the same optional AdditionalWhere and CategoryId defaults as GetDocument, so both
    ''' actions send the same values when the client leaves them out.
    ''' </summary>
    <BlacklistCheck, Compress>
    Function DownloadAllDocuments(ObjectName As String, ObjectId As String, Optional AdditionalWhere As String = Nothing, Optional CategoryId As String = "") As ActionResult
        Try
            Return Json(OBRIVIA.UI.DocumentManager.DownloadAllDocuments(ObjectName, ObjectId, AdditionalWhere, CategoryId))
        Catch ex As Exceptions.LocalizedException
            Return Json(AjaxError.AjaxGenericException(Global.Resources.StringTable.CachedString1085(), ex, Response))
        End Try
    End Function

End Class
End Namespace
