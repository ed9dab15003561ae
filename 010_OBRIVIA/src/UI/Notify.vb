Imports OBRIVIA.User.Interface
Imports OBRIVIA.Utilities.General
Imports OBRIVIA.Web

Namespace UI

    ''' <summary>
    ''' The notices of the signed-in user (Notices, sent to the users of NoticeUsers): one notice with what it opens, its
    ''' read mark, and the count of those not read yet that the notice badge shows.
    ''' </summary>
    Public NotInheritable Class Notify

        Private Sub New()
        End Sub

        ''' <summary>A notice and the navigation node it opens (NoticeLinks; Nothing when it opens none).</summary>
        Public Class NoticeResult
            Public Notice As BaseCollection
            Public Node As UserNavigateNodes.NavigationNode
        End Class

        ''' <summary>The signed-in user's notice NoticeId.</summary>
        Public Shared Function GetNotice(NoticeId As String) As NoticeResult
            Dim dm As Data.DataManager = Conf()
            Dim found As DataTable = dm.DataTable("SELECT n.NotIdent, n.NotType, n.NotDest, n.NotMessage, n.Observaciones, n.Href, n.Target, n.NotDate, n.NotPubDate, n.NotExpDate, " &
                                                  "n.HtmlTicker, n.CodOrig, n.NumIdOrig, n.IdRel, nu.NotSeen FROM Notices n JOIN NoticeUsers nu ON nu.NotIdent = n.NotIdent " &
                                                  "WHERE n.NotIdent = @NoticeId AND nu.IdUser = @UserId", Params(dm, NoticeId))
            If dm.LastException IsNot Nothing Then Throw dm.LastException
            If found.Rows.Count = 0 Then Throw New Exceptions.LocalizedException(New ArgumentException(NoticeId, NameOf(NoticeId)))
            Dim result As New NoticeResult With {.Notice = Utilities.SQL.SQLUtilities.DataTableToList(found, GlobalVars.ConfToken)(0)}
            Dim links As Object = dm.GetValue("SELECT COUNT(*) FROM NoticeLinks l WHERE l.NoticeId = @NoticeId", Params(dm, NoticeId))
            If dm.LastException IsNot Nothing Then Throw dm.LastException
            If CInt(links) > 0 Then
                result.Node = New UserNavigateNodes.NavigationNode()
                result.Node.BuildNodeFromNotice(NoticeId, GlobalVars.ConfToken.UserSecurity)
            End If
            Return result
        End Function

        ''' <summary>Marks the signed-in user's notice NoticeId read and pushes the online users' notice badges.</summary>
        Public Shared Function SetNoticeIsRead(NoticeId As String) As Boolean
            Dim dm As Data.DataManager = Conf()
            Dim count As Integer = dm.ExecuteSql("UPDATE NoticeUsers SET NotSeen = 1 WHERE NotIdent = @NoticeId AND IdUser = @UserId", Params(dm, NoticeId))
            If dm.LastException IsNot Nothing Then Throw dm.LastException
            If count = 0 Then Throw New Exceptions.LocalizedException(New ArgumentException(NoticeId, NameOf(NoticeId)))
            Notices.UpdateNoticeBadge(Nothing, New Processing.ProcessManager.ProcessHelper())
            Return True
        End Function

        ''' <summary>How many of the signed-in user's notices are not read yet (the counts the badge push sends).</summary>
        Public Shared Function GetBadgeValue() As Integer
            Dim dm As Data.DataManager = Conf()
            Dim counts As DataTable = dm.DataTable("CALL prGetUserNoticeCounters()")
            If dm.LastException IsNot Nothing Then Throw dm.LastException
            Dim userName As String = GlobalVars.ConfToken.UserSecurity.UserName
            Dim own As DataRow = counts.Rows.Cast(Of DataRow)().FirstOrDefault(Function(r) String.Equals(r("UserName").ToString(), userName, StringComparison.OrdinalIgnoreCase))
            Return If(own Is Nothing, 0, CInt(own("Count")))
        End Function

        Private Shared Function Conf() As Data.DataManager
            Return New Data.DataManager(GlobalVars.ConfToken.ConfConnString, GlobalVars.ConfToken.ConfDBType)
        End Function

        ''' <summary>@NoticeId and the signed-in user as @UserId.</summary>
        Private Shared Function Params(dm As Data.DataManager, NoticeId As String) As List(Of System.Data.Common.DbParameter)
            Return New List(Of System.Data.Common.DbParameter) From {dm.Parameter("@NoticeId", NoticeId), dm.Parameter("@UserId", GlobalVars.ConfToken.UserSecurity.UserId)}
        End Function

    End Class

End Namespace
