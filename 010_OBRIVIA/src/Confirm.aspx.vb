' Handles account confirmation: the request must carry a code and a user id, and the main button
' confirms the email with them and then adds the password typed on the page. Page_Load translates
' the controls when a culture id is configured, and shows the error panel if either request value
' is missing. The click handler reads both values again, passes them and the password through
' CheckBlackList, then calls ConfirmEmail and AddPassword on the OWIN user manager. Error texts go
' through TranslateConfirmMessages.
Imports System.Web
Imports System.Web.UI
Imports OBRIVIA.Authentication.Identity
Imports Microsoft.AspNet.Identity
Imports Microsoft.AspNet.Identity.Owin
Imports OBRIVIA.Utilities.General
Imports OBRIVIA.Web.UI
Imports OBRIVIA.Web.UI.Page
Imports OBRIVIA.Data
Imports OBRIVIA.Environment
Imports Resources

Public Class Confirm
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Util.IsBlank(Config.AppSettings(StringTable.CachedText58()).Value) = False Then
            TranslateConfirm(Config.AppSettings(StringTable.CachedText58()).Value)
        End If
        Dim code = IdentityHelper.GetCodeFromRequest(Request)
        Dim userId = IdentityHelper.GetUserIdFromRequest(Request)
        ' A missing value here only switches the panels and shows the error. The button handler
        ' checks both values again.
        If code Is Nothing OrElse userId Is Nothing Then
            successPanel.Visible = False
            errorPanel.Visible = True
            DisplayErrorMessage(Page, StringTable.CachedText59(), StringTable.CachedText60())
        End If
    End Sub

    Private Sub MainButton_Click(sender As Object, e As EventArgs) Handles MainButton.Click
        Dim code = IdentityHelper.GetCodeFromRequest(Request)
        Dim userId = IdentityHelper.GetUserIdFromRequest(Request)
        If code IsNot Nothing AndAlso userId IsNot Nothing Then
            ' If the first list rejects these values, CheckBlackList throws, so neither
            ' ConfirmEmail nor AddPassword runs.
            CheckBlackList(StringTable.CachedText61(), New Dictionary(Of String, Object) From {
                {StringTable.CachedText3(), code},
                {StringTable.CachedText62(), userId},
                {StringTable.CachedText63(), Password.Text}}, userId)
            Dim manager = Context.GetOwinContext().GetUserManager(Of ApplicationUserManager)()
            Dim result = manager.ConfirmEmail(userId, code)
            ' If AddPassword then fails, the page stays on the password panel, and the email is
            ' already confirmed.
            If result.Succeeded Then
                PassPanel.Visible = True
                successPanel.Visible = False
                result = manager.AddPassword(userId, Password.Text)
                If result.Succeeded Then
                    PassPanel.Visible = False
                    successPanel.Visible = True
                Else
                    ' Only the first identity error is translated and shown.
                    DisplayErrorMessage(Page, StringTable.CachedText59(), TranslateConfirmMessages(Config.AppSettings(StringTable.CachedText58()).Value, result.Errors(0).ToString()))
                    Return
                End If
            Else
                PassPanel.Visible = False
                successPanel.Visible = False
                errorPanel.Visible = True
                DisplayErrorMessage(Page, StringTable.CachedText59(), TranslateConfirmMessages(Config.AppSettings(StringTable.CachedText58()).Value, StringTable.CachedText64()))
                Return
            End If
        Else
            PassPanel.Visible = False
            successPanel.Visible = False
            errorPanel.Visible = True
            DisplayErrorMessage(Page, StringTable.CachedText59(), StringTable.CachedText65())
            Return
        End If
    End Sub

    ''' <summary>
    ''' Failing the first list is logged at High severity and throws InvalidOperationException.
    ''' Failing the second list is only logged at Medium severity, and processing goes on. Username
    ''' is used only for the log entries.
    ''' </summary>
    Public Sub CheckBlackList(ByVal FunctionName As String, ByVal Params As IDictionary(Of String, Object), ByVal Username As String)
        Dim bl = New BlackList(StringTable.CachedText66())
        If bl.Check(FunctionName, Params) = False Then
            Sentinel.logBlackListErrors(FunctionName, Params, Sentinel.eErrorSeverity.High, Username, StringTable.CachedText56(), bl.LastError)
            Throw New InvalidOperationException(StringTable.CachedText67())
        End If
        Dim blw = New BlackList(StringTable.CachedText68())
        If blw.Check(FunctionName, Params) = False Then
            Sentinel.logBlackListErrors(FunctionName, Params, Sentinel.eErrorSeverity.Medium, Username, StringTable.CachedText56(), blw.LastError)
        End If
    End Sub

    ''' <summary>
    ''' Formats the culture id into a query template, then copies each row's text column to the
    ''' control named by its name column. The targets are input attributes, the validator message,
    ''' or button and label text. Unmatched names are ignored, a repeated name keeps the last row,
    ''' and True is always returned.
    ''' </summary>
    Function TranslateConfirm(
            ByVal CultureId As String) As Boolean

        Dim Sql As String = [String].Format(StringTable.CachedText69(), CultureId)
        Dim dt As DataTable = New DataManager(StringTable.CachedText23(), False, Nothing).DataTable(Sql)
        Dim field As String = ""
        For Each dr As DataRow In dt.Rows
            field = dr.Item(StringTable.CachedText70()).ToString
            Select Case (field)
                Case StringTable.CachedText63()
                    Password.Attributes(StringTable.CachedText76()) = dr.Item(StringTable.CachedText77()).ToString
                Case StringTable.CachedText71()
                    ConfirmPassword.Attributes(StringTable.CachedText76()) = dr.Item(StringTable.CachedText77()).ToString
                Case StringTable.CachedText72()
                    ValidatorPassword.ErrorMessage = dr.Item(StringTable.CachedText77()).ToString
                Case StringTable.CachedText73()
                    MainButton.Text = dr.Item(StringTable.CachedText77()).ToString
                Case StringTable.CachedText74()
                    loginBtn.Text = dr.Item(StringTable.CachedText77()).ToString
                Case StringTable.CachedText75()
                    ThanksMessage.Text = dr.Item(StringTable.CachedText77()).ToString
            End Select
        Next
        Return True
    End Function
    ''' <summary>
    ''' Returns Message itself when the culture id is blank or the lookup comes back blank. A
    ''' message containing either of two marker texts maps to one fixed entry per culture, whatever
    ''' else it says. Any other message is looked up by culture and exact text, so an error text
    ''' with no stored entry is shown untranslated.
    ''' </summary>
    Function TranslateConfirmMessages(ByVal CultureId As String, ByVal Message As String) As String
        Dim dm As New DataManager(StringTable.CachedText23(), False, Nothing)
        Dim msg As String = Nothing
        If Not Util.IsBlank(CultureId) Then
            If Message.Contains(StringTable.CachedText78()) OrElse Message.Contains(StringTable.CachedText79()) Then
                msg = dm.GetValue([String].Format(StringTable.CachedText80(), CultureId))
            Else
                msg = dm.GetValue([String].Format(StringTable.CachedText81(), CultureId, Message))
            End If
            If Util.IsBlank(msg) Then msg = Message
            Return msg
        Else
            Return Message
        End If
    End Function
End Class
