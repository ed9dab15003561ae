Imports System.Web.Mvc
Namespace Controlers.UI
''' <summary>
''' Read-only session, as on the sibling controllers, so nothing here should depend on writing to
''' Session.
''' </summary>
<System.Web.Mvc.SessionStateAttribute(System.Web.SessionState.SessionStateBehavior.ReadOnly)>
Public Class ImageController
    Inherits ElvavelController

#Region "Edit"

    ''' <summary>
    ''' FormValues binds to an array of Utilities.General.KeyValuePairs and goes to Image.SaveFile
    ''' together with the Base64 content and CurrentValue. Only LocalizedException is turned into a
    ''' JSON error.
    ''' </summary>
    <BlacklistCheck, Compress>
    Function SaveFile(Mode As String, ObjectName As String, PropertyName As String, FileName As String, Base64 As String, CurrentValue As String, FormValues As Utilities.General.KeyValuePairs(), Name As String) As ActionResult
        Try
            Return Json(OBRIVIA.UI.Image.SaveFile(Mode, ObjectName, PropertyName, FileName, Base64, CurrentValue, FormValues, Name))
        Catch ex As Exceptions.LocalizedException
            Return Json(AjaxError.AjaxGenericException(Global.Resources.StringTable.CachedString1074(), ex, Response))
        End Try
    End Function

#End Region

End Class

End Namespace
