' Accepts a file sent as Base64 text, together with its name and form values, and forwards it to
' OBRIVIA.UI.File.SaveFile, returning the result as JSON. A LocalizedException becomes an
' AjaxError JSON response and other exceptions propagate.
Imports System.Web.Mvc
Imports System.Web.SessionState
Imports OBRIVIA.Exceptions
Imports OBRIVIA.Utilities.General

Namespace Controlers.UI

    <SessionState(SessionStateBehavior.ReadOnly)>
    Public Class FileController
        Inherits OBRIVIA.ElvavelController

        ''' <summary>
        ''' FormValues binds from an array of KeyValuePairs entries in the request, and Base64 is
        ''' neither decoded nor checked before it is passed on.
        ''' </summary>
        <BlacklistCheck> <CompressAttribute()> Function SaveFile(Mode As String, ObjectName As String, PropertyName As String, Base64 As String, Name As String, FormValues() As KeyValuePairs) As ActionResult
            Try
                Return Json(OBRIVIA.UI.File.SaveFile(Mode, ObjectName, PropertyName, Base64, Name, FormValues))
            Catch ex As LocalizedException
                Return Json(AjaxError.AjaxGenericException(Global.Resources.StringTable.CachedString1074(), ex, Response))
            End Try
        End Function

    End Class
End Namespace
