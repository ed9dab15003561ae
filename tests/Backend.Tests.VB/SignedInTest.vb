Imports System.Web.Mvc
Imports OBRIVIA.Utilities.General
Imports OBRIVIA.Web

''' <summary>
''' Base of the tests that act as a signed-in user: a user's token stands for the request's, and goes again after each
''' test; the controllers' replies are read as the client reads them.
''' </summary>
Public MustInherit Class SignedInTest
    Inherits ProgramTest

    ''' <summary>The user's token stands for the request's, made after the test's objects are configured.</summary>
    Friend Shared Sub SignIn(Optional userName As String = "admin")
        HttpContextManager.SetCurrentContext(Nothing, userName)
        HttpContextManager.MockConfToken = GlobalVars.CreateConfToken(userName)
    End Sub

    Public Overrides Sub Dispose()
        HttpContextManager.MockConfToken = Nothing
        MyBase.Dispose()
    End Sub

    ''' <summary>What the action answered, as T; an error reply fails the test with its message and stack.</summary>
    Friend Shared Function Data(Of T)(result As ActionResult) As T
        Dim value As Object = DirectCast(result, JsonResult).Data
        Assert.False(TypeOf value Is OBRIVIA.Jerror, If(TypeOf value Is OBRIVIA.Jerror, DirectCast(value, OBRIVIA.Jerror).message & DirectCast(value, OBRIVIA.Jerror).stackTrace, ""))
        Return DirectCast(value, T)
    End Function

    Friend Shared Function Pair(key As String, value As Object) As KeyValuePairs
        Return New KeyValuePairs With {.Key = key, .Value = value}
    End Function

End Class
