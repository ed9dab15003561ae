Imports System.Collections.Concurrent
Imports Microsoft.AspNet.SignalR
Imports Microsoft.AspNet.SignalR.Hubs

Namespace SignalR

    ''' <summary>The hub that the program's pages connect to (mapped by the OWIN start's MapSignalR); it keeps who is online.</summary>
    <HubName("EventsHub")>
    Public Class EventsHub
        Inherits Hub

        Public Overrides Function OnConnected() As Task
            Events.OnlineUsers(Context.ConnectionId) = New Events.OnlineUser With {
                .ConnectionId = Context.ConnectionId,
                .Username = If(Context.User Is Nothing OrElse Context.User.Identity Is Nothing, Nothing, Context.User.Identity.Name)}
            Return MyBase.OnConnected()
        End Function

        Public Overrides Function OnDisconnected(stopCalled As Boolean) As Task
            Dim gone As Events.OnlineUser = Nothing
            Events.OnlineUsers.TryRemove(Context.ConnectionId, gone)
            Return MyBase.OnDisconnected(stopCalled)
        End Function

    End Class

    ''' <summary>
    ''' Events that the program pushes to the pages of one user or of all users: each client gets the EventHelper through
    ''' its hub method fireEvent.
    ''' </summary>
    Public Module Events

        ''' <summary>What a page is told: the kind of event, what it carries and the parts of the page it concerns.</summary>
        <Serializable>
        Public Class EventHelper
            Public Enum eEventClass
                Push
                Process
            End Enum

            Public Enum eEventType
                Notify
                Executed
                Info
            End Enum

            Public Property EventClass As eEventClass
            Public Property EventType As eEventType
            Public Property sender As Object
            Public Property masterIdentity As String
            Public Property detailIdentity As String

            Public Sub New()
            End Sub

            Public Sub New(eventClass As eEventClass, eventType As eEventType)
                Me.EventClass = eventClass
                Me.EventType = eventType
            End Sub
        End Class

        ''' <summary>A connection to the hub and the user signed in on it.</summary>
        Public Class OnlineUser
            Public Property ConnectionId As String
            Public Property Username As String
        End Class

        ''' <summary>The open connections of the hub, by connection id.</summary>
        Public ReadOnly OnlineUsers As New ConcurrentDictionary(Of String, OnlineUser)

        Private _hubContext As IHubContext

        ''' <summary>The hub's context through which events go out (the hub's own unless one is set).</summary>
        Public Property HubContext As IHubContext
            Get
                If _hubContext Is Nothing Then _hubContext = GlobalHost.ConnectionManager.GetHubContext(Of EventsHub)()
                Return _hubContext
            End Get
            Set(value As IHubContext)
                _hubContext = value
            End Set
        End Property

        ''' <summary>To every page of the user signed in as userName.</summary>
        Public Sub FireGenericUserEvent(evt As EventHelper, userName As String)
            Dim proxy As IClientProxy = HubContext.Clients.User(userName)
            proxy.Invoke("fireEvent", evt)
        End Sub

        ''' <summary>To every connected page.</summary>
        Public Sub FireGenericAllUserEvent(evt As EventHelper)
            Dim proxy As IClientProxy = HubContext.Clients.All
            proxy.Invoke("fireEvent", evt)
        End Sub

        ''' <summary>To the connections that OnlineUsers holds for the user.</summary>
        Public Sub FireGenericUserIDEvent(evt As EventHelper, user As String)
            Dim ids As IList(Of String) = OnlineUsers.Values.Where(Function(u) String.Equals(u.Username, user, StringComparison.OrdinalIgnoreCase)).Select(Function(u) u.ConnectionId).ToList()
            If ids.Count = 0 Then Return
            Dim proxy As IClientProxy = HubContext.Clients.Clients(ids)
            proxy.Invoke("fireEvent", evt)
        End Sub

    End Module

End Namespace
