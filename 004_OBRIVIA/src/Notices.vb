Imports OBRIVIA.Objects
Imports OBRIVIA.Processing.ProcessManager
Imports OBRIVIA.Data
Imports OBRIVIA.Utilities.General
Imports ObriVia.SignalR.Events

Public Class Notices

    ''' <summary>
    ''' Reads a notice count per user name and pushes it as a badge to every entry in OnlineUsers.
    ''' Online users with no row get a badge of 0. The return value matches Ret.Success.
    ''' </summary>
    Public Shared Function UpdateNoticeBadge(Entity As EntityObject, ByRef Ret As ProcessHelper) As Boolean


        Try

            ' Each result row supplies the user name and count columns read below.
            Dim aUserList As DataTable = New DataManager(Constants.DBCONN_NAME, False, Nothing).DataTable(My.Resources.PRGETUSERNOTICECOUNTERS)

            Dim aUserDic As New BaseCollection
            For Each aRow As DataRow In aUserList.Rows
                aUserDic.Add(aRow(My.Resources.UserName).ToString, aRow(My.Resources.Count))
            Next

            For Each skv In OnlineUsers

                Dim aEvent As New EventHelper(EventHelper.eEventClass.Push, EventHelper.eEventType.Notify)
                Dim Sender As New Dictionary(Of String, Object)

                ' The lookup is keyed by user name, so several online entries for one user each
                ' receive the same count.
                If aUserDic.ContainsKey(skv.Value.Username) Then
                    Sender.Add(My.Resources.Badge, aUserDic.Item(skv.Value.Username))
                Else
                    Sender.Add(My.Resources.Badge, 0)
                End If
                aEvent.sender = Sender
                aEvent.masterIdentity = My.Resources.XAD
                ' Each online user gets a separate Push/Notify event carrying only that user's
                ' badge value.
                FireGenericUserEvent(aEvent, skv.Value.Username)

            Next

            Ret.Success = True
            Return True
        Catch ex As Exception
            Ret.Success = False
            Ret.LastException = ex
            Return False
        End Try

    End Function

End Class
