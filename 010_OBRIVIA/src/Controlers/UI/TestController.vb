' Runs named tests and lists the available tests through OBRIVIA.UI.Test, returning the results as
' JSON. A LocalizedException becomes an AjaxError response with a message specific to the action,
' and other exceptions propagate.
Imports System.Web.Mvc
Imports System.Web.SessionState
Imports OBRIVIA.UI
Imports OBRIVIA.Exceptions

Namespace Controlers.UI

    <SessionState(SessionStateBehavior.ReadOnly)>
    Public Class TestController
        Inherits ElvavelController

        ''' <summary>
        ''' The three identifiers are passed through as strings, and OBRIVIA.UI.Test decides how
        ''' they select a test.
        ''' </summary>
        <CompressAttribute()> <BlacklistCheck> Function ExecuteTest(TestName As String, ClassName As String, TestId As String) As ActionResult
            Try
                Return Json(OBRIVIA.UI.Test.ExecuteTest(TestName, ClassName, TestId))
            Catch ex As LocalizedException
                Return Json(AjaxError.AjaxGenericException(Global.Resources.StringTable.CachedString1069(), ex, Response))
            End Try
        End Function
        <BlacklistCheck()> <CompressAttribute()> Function GetTests() As ActionResult
            Try
                Return Json(OBRIVIA.UI.Test.GetTests())
            Catch ex As LocalizedException
                Return Json(AjaxError.AjaxGenericException(Global.Resources.StringTable.CachedString1070(), ex, Response))
            End Try
        End Function
    End Class
End Namespace
