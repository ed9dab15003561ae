Imports System.Web.Mvc
Imports System.Web.SessionState
Imports OBRIVIA.Exceptions
Imports OBRIVIA.UI.Chatter
Namespace Controlers.UI
    ''' <summary>
    ''' Read-only session state lets ASP.NET run several requests from one session at once instead
    ''' of queuing them behind a session lock; code reached from these actions can read session
    ''' values, but changes made to them are not kept.
    ''' </summary>
    <SessionState(SessionStateBehavior.ReadOnly)>
    Public Class ChatterController
        Inherits ElvavelController
        ' POST: /Chatter/GetMessages
        <BlacklistCheck, Compress>
        Public Function GetMessages(ObjectName As String, ObjectId As String) As ActionResult
            Try
                ' The two identifiers go to the shared Chatter logic unchanged, and whatever it
                ' returns is serialized. MVC's Json with no request behavior refuses GET, so
                ' callers must POST.
                Return Json(OBRIVIA.UI.Chatter.GetMessages(ObjectName, ObjectId))
            Catch ex As LocalizedException
                ' Only LocalizedException is caught, so any other exception leaves the action
                ' unhandled. The caught one becomes a JSON error body built from a cached
                ' localized string, the exception and the current Response.
                Return Json(AjaxError.AjaxGenericException(Resources.StringTable.CachedString1010, ex, Response))
            End Try
        End Function
        ''' <summary>
        ''' SetMessage, UpdateMessage, DeleteMessage and SetMentions all report failures with the
        ''' same cached string 1011, so that text alone does not tell the client which one failed.
        ''' </summary>
        <BlacklistCheck, Compress>
        Public Function SetMessage(DestinationObjectName As String, DestinationObjectId As String, DestinationParentMessage As Guid?, Content As String, Attachments As Attachment(), ContentMarked As String, Mentions As String, ChatterLink As String) As ActionResult
            Try
                ' DestinationParentMessage is Guid?, so a request that leaves it out, or sends a
                ' value that cannot bind as a Guid, reaches the Chatter logic as Nothing instead
                ' of failing binding.
                Return Json(OBRIVIA.UI.Chatter.SetMessage(DestinationObjectName, DestinationObjectId, DestinationParentMessage, Content, Attachments, ContentMarked, Mentions, ChatterLink))
            Catch ex As LocalizedException
                Return Json(AjaxError.AjaxGenericException(Resources.StringTable.CachedString1011, ex, Response))
            End Try
        End Function
        <BlacklistCheck, Compress>
        Public Function UpdateMessage(MessageId As String, Content As String, Attachments As Attachment(), ContentMarked As String, Mentions As String, DestinationObjectName As String, DestinationObjectId As String, ChatterLink As String) As ActionResult
            Try
                Return Json(OBRIVIA.UI.Chatter.UpdateMessage(MessageId, Content, Attachments, ContentMarked, Mentions, DestinationObjectName, DestinationObjectId, ChatterLink))
            Catch ex As LocalizedException
                Return Json(AjaxError.AjaxGenericException(Resources.StringTable.CachedString1011, ex, Response))
            End Try
        End Function
        <BlacklistCheck, Compress>
        Public Function DeleteMessage(MessageId As String, DestinationObjectName As String, DestinationObjectId As String) As ActionResult
            Try
                Return Json(OBRIVIA.UI.Chatter.DeleteMessage(MessageId, DestinationObjectName, DestinationObjectId))
            Catch ex As LocalizedException
                Return Json(AjaxError.AjaxGenericException(Resources.StringTable.CachedString1011, ex, Response))
            End Try
        End Function
        <Compress, BlacklistCheck>
        Public Function SetMentions(ObjectName As String) As ActionResult
            Try
                Return Json(OBRIVIA.UI.Chatter.SetMentions(ObjectName))
            Catch ex As LocalizedException
                Return Json(AjaxError.AjaxGenericException(Resources.StringTable.CachedString1011, ex, Response))
            End Try
        End Function

    End Class
End Namespace
