Imports Microsoft.AspNet.SignalR
Imports Microsoft.AspNet.SignalR.Hubs
Imports OBRIVIA.SignalR

''' <summary>
''' Every test here that swaps the static Events.HubContext restores the earlier context in a
''' Finally block, so a failed assertion doesn't leave a RecordingContext in place for later tests.
''' </summary>
Public Class EventsTests
    Inherits ProgramTest

    ''' <summary>A hub context that records, for each target, the client calls made on it.</summary>
    Friend Class RecordingContext
        Implements IHubContext, IHubConnectionContext(Of Object)

        ''' <summary>
        ''' Calls gets one entry per Invoke, in call order: target, method, event class and
        ''' masterIdentity joined by single spaces. Tests compare the whole array, so both order and
        ''' count matter.
        ''' </summary>
        Public ReadOnly Calls As New List(Of String)
        ''' <summary>
        ''' Sent holds the same calls as target and event pairs, for checks that need the event
        ''' object rather than its text.
        ''' </summary>
        Public ReadOnly Sent As New List(Of KeyValuePair(Of String, Events.EventHelper))

        Private Class Proxy
            Implements IClientProxy
            Public Target As String
            Public Owner As RecordingContext
            Public Function Invoke(method As String, ParamArray args() As Object) As Task Implements IClientProxy.Invoke
                ' Invoke expects an EventHelper as its first argument. A call with no arguments
                ' throws here, and so does a call whose first argument is of another type.
                Dim evt As Events.EventHelper = DirectCast(args(0), Events.EventHelper)
                ' For a Push event with identity badge sent to user admin, this records
                ' "user:admin fireEvent Push badge". A Nothing masterIdentity concatenates as
                ' empty, which leaves a trailing space.
                Owner.Calls.Add(Target & " " & method & " " & evt.EventClass.ToString() & " " & evt.masterIdentity)
                Owner.Sent.Add(New KeyValuePair(Of String, Events.EventHelper)(Target, evt))
                ' The proxy returns an already completed task, so a caller that awaits the send
                ' continues at once.
                Return Task.FromResult(0)
            End Function
        End Class

        ''' <summary>
        ''' Each selector returns a new Proxy labelled with its target, so the recorded text shows
        ''' which selector the code under test picked.
        ''' </summary>
        Private Function P(target As String) As Object
            Return New Proxy With {.Target = target, .Owner = Me}
        End Function

        ''' <summary>
        ''' Clients returns this same object, so the selector members below answer the hub's client
        ''' calls.
        ''' </summary>
        Public ReadOnly Property Clients As IHubConnectionContext(Of Object) Implements IHubContext.Clients
            Get
                Return Me
            End Get
        End Property
        Public ReadOnly Property Groups As IGroupManager Implements IHubContext.Groups
            Get
                ' Groups is Nothing, so code that manages groups through this context fails with a
                ' null reference.
                Return Nothing
            End Get
        End Property
        Public ReadOnly Property All As Object Implements IHubConnectionContext(Of Object).All
            Get
                Return P("all")
            End Get
        End Property
        ''' <summary>
        ''' AllExcept, Group, Groups1 and Users leave their id arguments out of the label, so a test
        ''' sees only that the selector was used.
        ''' </summary>
        Public Function AllExcept(ParamArray ids() As String) As Object Implements IHubConnectionContext(Of Object).AllExcept
            Return P("allexcept")
        End Function
        Public Function Client(id As String) As Object Implements IHubConnectionContext(Of Object).Client
            Return P("client:" & id)
        End Function
        ''' <summary>
        ''' The ids are joined with commas, so a single connection id yields "clients:" followed by
        ''' that id alone.
        ''' </summary>
        Public Function Clients1(ids As IList(Of String)) As Object Implements IHubConnectionContext(Of Object).Clients
            Return P("clients:" & String.Join(",", ids))
        End Function
        Public Function Group(name As String, ParamArray ids() As String) As Object Implements IHubConnectionContext(Of Object).Group
            Return P("group:" & name)
        End Function
        Public Function Groups1(names As IList(Of String), ParamArray ids() As String) As Object Implements IHubConnectionContext(Of Object).Groups
            Return P("groups")
        End Function
        Public Function User(id As String) As Object Implements IHubConnectionContext(Of Object).User
            Return P("user:" & id)
        End Function
        Public Function Users(ids As IList(Of String)) As Object Implements IHubConnectionContext(Of Object).Users
            Return P("users")
        End Function
    End Class

    <Fact>
    Public Sub AUserEventReachesThatUsersClients()
        Dim context As New RecordingContext()
        ' The current static context is saved here so the Finally block can put it back.
        Dim before As IHubContext = Events.HubContext
        Try
            Events.HubContext = context
            Dim evt As New Events.EventHelper(Events.EventHelper.eEventClass.Push, Events.EventHelper.eEventType.Notify) With {.masterIdentity = "badge"}
            Events.FireGenericUserEvent(evt, "admin")
            Events.FireGenericAllUserEvent(evt)
            ' The expected array fixes both order and count: one call to the named user, then one
            ' to all.
            Assert.Equal({"user:admin fireEvent Push badge", "all fireEvent Push badge"}, context.Calls.ToArray())
        Finally
            Events.HubContext = before
        End Try
    End Sub

    <Fact>
    Public Sub AUserIdEventGoesToTheUsersOnlineConnectionsOnly()
        Dim context As New RecordingContext()
        Dim before As IHubContext = Events.HubContext
        ' A fresh Guid serves as the connection id and as part of the user name, so this test's
        ' entry can't clash with other entries in OnlineUsers.
        Dim id As String = Database.Mark(Guid.NewGuid().ToString())
        Try
            Events.HubContext = context
            Dim evt As New Events.EventHelper(Events.EventHelper.eEventClass.Process, Events.EventHelper.eEventType.Executed)
            ' No online user has this name, so the event reaches no proxy and Calls stays empty.
            Events.FireGenericUserIDEvent(evt, "nobody" & id)
            Assert.Empty(context.Calls)
            ' The online user is keyed by its connection id. The expected call then goes through
            ' Clients with that id, not through User.
            Events.OnlineUsers(id) = New Events.OnlineUser With {.ConnectionId = id, .Username = "u" & id}
            Events.FireGenericUserIDEvent(evt, "u" & id)
            ' The event has no masterIdentity, so the expected line ends in the class name
            ' followed by a space.
            Assert.Equal({"clients:" & id & " fireEvent Process "}, context.Calls.ToArray())
        Finally
            Events.HubContext = before
            ' Removing the entry keeps the shared OnlineUsers dictionary free of this test's user.
            Events.OnlineUsers.TryRemove(id, Nothing)
        End Try
    End Sub

    ''' <summary>A response with a synchronous flush only: its BeginFlush is HttpResponseBase's, not implemented, as with Mono's.</summary>
    Private Class FlushOnlyResponse
        Inherits Web.HttpResponseBase
        ''' <summary>
        ''' Flushed is set only by the synchronous Flush. The base class's asynchronous flush
        ''' members are left as HttpResponseBase defines them, and those throw
        ''' NotImplementedException.
        ''' </summary>
        Public Flushed As Boolean
        Public Overrides Sub Flush()
            Flushed = True
        End Sub
    End Class

    <Fact>
    Public Sub SignalRsBodyFlushesWhereTheResponseHasNoAsynchronousFlush()
        Dim response As New FlushOnlyResponse()
        ' The host's internal output stream type is loaded by its assembly-qualified name. The
        ' True argument makes a missing type throw instead of returning Nothing.
        Dim hostBody As Type = Type.GetType("Microsoft.Owin.Host.SystemWeb.CallStreams.OutputStream, Microsoft.Owin.Host.SystemWeb", True)
        ' The nonpublic constructor gets the response, a backing memory stream and two no-op
        ' actions, so a flush of this stream reaches the response above.
        Dim body As IO.Stream = DirectCast(Activator.CreateInstance(hostBody, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic, Nothing,
                                           {response, New IO.MemoryStream(), New Action(Sub() Return), New Action(Sub() Return)}, Nothing), IO.Stream)
        ' Wait blocks until FlushAsync completes and rethrows any failure wrapped in an
        ' AggregateException.
        Call New OBRIVIA.SyncFlushStream(body).FlushAsync().Wait()
        ' Flushed is true only if the wrapper's asynchronous flush ended in the response's
        ' synchronous Flush.
        Assert.True(response.Flushed)
    End Sub

End Class
