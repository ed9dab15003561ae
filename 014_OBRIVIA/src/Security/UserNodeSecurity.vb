' Records whether a node may be accessed; _nodeId is its collection key.
#Region "Custom Namespace declarations"
Namespace Security
#End Region

<Serializable()> _
Public Class UserNodeSecurity
#Region "Variables"
    Friend _nodeId As String
    Friend _canAccess As Boolean
#End Region

#Region " Constructor "
    Public Sub New()

    End Sub
#End Region

End Class
End Namespace
