Imports OBRIVIA.Processing
Imports OBRIVIA.WebHooks
Imports System.Web.Http
Imports OBRIVIA.Utilities.General
Imports OBRIVIA.Utilities.SQL
Imports System.Web.Http.ModelBinding

Imports Newtonsoft.Json.Linq
Imports OBRIVIA.Web
Imports OBRIVIA.WebApiControllers

Namespace WebHooksControllers

''' <summary>
''' Exposes configured webhooks on two routes that accept GET, POST and PUT. The secure route also
''' carries WA_EntityController's TokenAuthorize and passes True to WebHooks.ProcessWebHookConfig.
''' The guest route has only the BlackListFilter and passes False. The result is returned as JSON,
''' and failures are rethrown with the webhook id in the message and the original as the inner
''' exception.
''' </summary>
Public Class WHController
    Inherits ApiController

    ' GET.
    <HttpGet> <HttpPost> <HttpPut>
    <WA_EntityController.TokenAuthorize>
    <Route("webhook/{WebHookID}")>
    <WA_EntityController.BlackListFilter>
    Public Function SecureWebHook(ByVal WebHookID As String) As IHttpActionResult
        Try
            Return Json(WebHooks.ProcessWebHookConfig(WebHookID, True))
        Catch ex As Exception
            Throw New Exception("WebAPIController::GetEntitySchema:" & WebHookID & ":" & ex.Message, ex)
        End Try
    End Function

    <Route("webhook/guest/{WebHookID}")>
    <WA_EntityController.BlackListFilter>
    <HttpPost> <HttpGet> <HttpPut>
    Public Function GuestWebHook(ByVal WebHookID As String) As IHttpActionResult
        Try
            Return Json(WebHooks.ProcessWebHookConfig(WebHookID, False))
        Catch ex As Exception
            Throw New Exception("WebAPIController::GetEntitySchema:" & WebHookID & ":" & ex.Message, ex)
        End Try
    End Function
End Class
End Namespace
