' Passes errors to the shared logErrors routine, and each entry point tags the record with its own
' error level. Every entry point except blacklist logging first tests bits of Util.SentinelLevel
' to decide whether to log. The object, process and controller variants differ in which bits
' enable them and in whether a logging failure is rethrown or ignored. GetBrowserInfo separately
' reads the current request's browser and client address, and falls back to placeholder text.
Imports OBRIVIA
Imports System.Web
Imports OBRIVIA.Exceptions
Imports OBRIVIA.Utilities.General
Partial Public Class Sentinel
    ''' <summary>
    ''' Only three distinct values exist and the other names are aliases, so eWarning and eInfo, for
    ''' example, both equal Low and cannot be told apart once passed in.
    ''' </summary>
    Public Enum eErrorSeverity
        Low = 0
        High = 1
        Critical = 2
        Minor = Low
        Medium = High
        [Error] = High
        eError = High
        eInfo = Low
        eWarning = Low
    End Enum

    ''' <summary>
    ''' Logs with a fixed exception and the fixed label "Blacklist Errors" at controller level. It
    ''' never reads Util.SentinelLevel, and with no Try here any failure in logErrors reaches the
    ''' caller.
    ''' </summary>
    Public Shared Sub logBlackListErrors( _
                ByVal ActionName As String, _
                ByVal ActionParameters As Generic.IDictionary(Of String, Object), _
                ByVal Severity As eErrorSeverity, _
                ByVal UserName As String, ByVal UserId As String, _
                ByVal MoreInfo As String)

        logErrors( _
                New Exception("Authentication Error."), _
                Severity, _
                Utilities.SQL.eErrorLevel.Controller_Level, _
                ActionName, _
                ActionParameters, _
                "", "", "", _
                UserName, UserId, _
                Data.eDBAction.OTHER, _
                "Blacklist Errors", _
                MoreInfo)
    End Sub

    Public Shared Sub logObjectErrors( _
                    ByVal exc As Exception, _
                    ByVal Severity As eErrorSeverity, _
                    ByVal ActionType As Data.eDBAction, _
                    ByVal ObjectName As String, _
                    ByVal ObjectWhere As String, _
                    ByVal ConnStringId As String, _
                    ByVal ProcessName As String, _
                    ByVal UserName As String, _
                    ByVal UserId As String, _
                    Optional ByVal MoreInfo As String = "")

        Try
            ' The Integer result of the bit test is True when nonzero, so either of bits 1 and 2
            ' enables logging: a level of 2 gives 2 And 3 = 2 and logs, while a level of 4 gives 0
            ' and skips.
            If (Util.SentinelLevel And 3) Then
                ' Null names and user fields become empty strings; ObjectWhere and ConnStringId
                ' pass through unchanged.
                If ObjectName Is Nothing Then ObjectName = ""
                If ProcessName Is Nothing Then ProcessName = ""
                If UserName Is Nothing Then UserName = ""
                If UserId Is Nothing Then UserId = ""

                logErrors(exc, Severity, Utilities.SQL.eErrorLevel.Objects_Level, ProcessName, Nothing, ObjectName, ObjectWhere, ConnStringId, UserName, UserId, ActionType, "", MoreInfo)
            End If
        Catch ex As Exception
            Throw New LocalizedException(ex, "logErrorsErr", ObjectName)
        End Try
    End Sub

    Public Shared Sub logProcessErrors( _
                   ByVal exc As Exception, _
                   ByVal Severity As eErrorSeverity, _
                   ByVal ProcessName As String, _
                   ByVal ProcessParams As BaseCollection, _
                   ByVal ObjectName As String, _
                   ByVal ObjectWhere As String, _
                   ByVal ConnStringId As String, _
                   ByVal UserName As String, _
                   ByVal UserId As String, _
                   Optional ByVal MoreInfo As String = "")

        Try
            ' Only bit 4 enables logging: a level of 5 gives 5 And 4 = 4 and logs, while a level
            ' of 3 gives 0 and skips. Any failure in this method is swallowed.
            If (Util.SentinelLevel And 4) Then
                If ObjectName Is Nothing Then ObjectName = ""
                If ProcessName Is Nothing Then ProcessName = ""
                If UserName Is Nothing Then UserName = ""
                If UserId Is Nothing Then UserId = ""

                logErrors(exc, Severity, Utilities.SQL.eErrorLevel.Processes_Level, ProcessName, ProcessParams, ObjectName, ObjectWhere, ConnStringId, UserName, UserId, Data.eDBAction.OTHER, "", MoreInfo)
            End If
        Catch ex As Exception
            'do nothing
        End Try
    End Sub

    Public Shared Sub logControllerErrors( _
                    ByVal exc As Exception, _
                    ByVal Severity As eErrorSeverity, _
                    ByVal ControllerName As String, _
                    ByVal ObjectName As String, _
                    ByVal ObjectWhere As String, _
                    ByVal ConnStringId As String, _
                    ByVal ProcessName As String, _
                    ByVal UserName As String, _
                    ByVal UserId As String, _
                    ByVal MoreInfo As String)
        Try
            ' Either of bits 1 and 4 enables logging: a level of 1 gives 1 And 5 = 1 and logs,
            ' while a level of 2 gives 0 and skips. Null arguments reach logErrors unchanged.
            If (Util.SentinelLevel And 5) Then
                logErrors(exc, Severity, Utilities.SQL.eErrorLevel.Controllers_Level, ProcessName, Nothing, ObjectName, ObjectWhere, ConnStringId, UserName, UserId, Data.eDBAction.OTHER, "", MoreInfo)
            End If
        Catch ex As Exception
            ' ControllerName appears only in this rethrown exception; the logged record carries
            ' ProcessName instead.
            Throw New LocalizedException(ex, "LogcontrollerErrorsErr", ControllerName)
        End Try
    End Sub

    ''' <summary>
    ''' Every property starts as "undefined", so an object returned after a failed lookup still has
    ''' a value in each field.
    ''' </summary>
    Public Class BrowserInfo
        Public Property Name() As String = "undefined"
        Public Property Version As String = "undefined"
        Public Property IP As String = "undefined"
    End Class

    ''' <summary>
    ''' Always returns an object. If HttpContext.Current is Nothing or any read throws, the
    ''' exception is caught; values assigned before the failure remain, and later fields keep
    ''' "undefined".
    ''' </summary>
    Public Shared Function GetBrowserInfo() As BrowserInfo

        Dim oBrowserInfo As New BrowserInfo()
        Try
            oBrowserInfo.Name = HttpContext.Current.Request.Browser.Browser
            oBrowserInfo.Version = HttpContext.Current.Request.Browser.Version
            oBrowserInfo.IP = HttpContext.Current.Request.UserHostAddress
            Return oBrowserInfo
        Catch ex As Exception
            Return oBrowserInfo
        End Try


    End Function

End Class
