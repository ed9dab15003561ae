' Shows the last server error: the HTML-encoded message and error path go in labels, then either
' every inner exception's message and stack trace, or, if there is none, the exception's own type
' and trace. Clearing the error comes last, after it has been read.
Imports System.Text

Public Class ErrorPage
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        Dim serverError As String = "Application Error."

        ' ASP.NET adds aspxerrorpath when it redirects to a custom error page; it becomes the
        ' title.
        Dim ErrorTitle As String = Request.QueryString("aspxerrorpath")

        If ErrorTitle Is Nothing Then
            ErrorTitle = "Page Error"
        End If

        ' Get last error from the server
        Dim exc As Exception = Server.GetLastError()

        ' With no pending error, a generic exception keeps the reads below from hitting Nothing.
        If exc Is Nothing Then
            exc = New Exception(serverError)
        End If

        ' Fill the error labels
        ErrorDetailedMsg.Text = Server.HtmlEncode(exc.Message)
        ErrorHandler.Text = Server.HtmlEncode(ErrorTitle)

        DetailedErrorPanel.Visible = True

        ' Is there an inner exception?
        Dim inner As Exception = exc.InnerException

        ' If we have an inner exception, get its information. Otherwise, get info about the main exception.
        Dim innerExceptionMessage As New StringBuilder()
        Dim innerExceptionTrace As New StringBuilder()

        ' Each level is prefixed with "<br>", so two inner levels give "<br>A<br>B".
        While inner IsNot Nothing
            innerExceptionMessage.Append("<br>" & Server.HtmlEncode(inner.Message))
            innerExceptionTrace.Append("<br>" & Server.HtmlEncode(inner.StackTrace))
            inner = inner.InnerException
        End While

        If exc.InnerException IsNot Nothing Then
            InnerMessage.Text = innerExceptionMessage.ToString()
            InnerTrace.Text = innerExceptionTrace.ToString()
        Else
            InnerMessage.Text = Server.HtmlEncode(exc.GetType().ToString())

            If exc.StackTrace IsNot Nothing Then

                InnerTrace.Text = Server.HtmlEncode((exc.StackTrace.ToString()).TrimStart)
            End If

        End If

        ' Removes the leading four-character "<br>", turning "<br>A<br>B" into "A<br>B".
        If InnerMessage.Text.ToLower.StartsWith("<br>") Then
            InnerMessage.Text = InnerMessage.Text.Substring(4)
        End If

        If InnerTrace.Text.ToLower.StartsWith("<br>") Then
            InnerTrace.Text = InnerTrace.Text.Substring(4)
        End If

        If ErrorHandler.Text.ToLower.StartsWith("<br>") Then
            ErrorHandler.Text = ErrorHandler.Text.Substring(5)
        End If

        If ErrorDetailedMsg.Text.ToLower.StartsWith("<br>") Then
            ErrorDetailedMsg.Text = ErrorDetailedMsg.Text.Substring(5)
        End If

        Server.ClearError()
    End Sub
End Class
