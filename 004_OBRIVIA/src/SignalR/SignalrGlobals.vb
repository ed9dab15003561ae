Namespace SignalR.General

    ''' <summary>
    ''' Names shared by the SignalR events (found as General.SignalrGlobals by the files that import OBRIVIA.SignalR).
    ''' </summary>
    Public Module SignalrGlobals
        ''' <summary>The masterIdentity of an event that a page shows as a message of its own (progress of a process).</summary>
        Public Const LocalMessage As String = "LocalMessage"
    End Module

End Namespace
