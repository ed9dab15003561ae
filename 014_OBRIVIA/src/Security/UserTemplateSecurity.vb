' Holds one template's view permission, readable only through CanView. The Friend fields are set
' from within the assembly.
#Region "Custom Namespace declarations"
Namespace Security
#End Region

<Serializable()> _
Public Class UserTemplateSecurity
#Region "Variables"
    Friend _templateName As String
    Friend _canView As Boolean

#End Region

#Region " Constructor "
    Public Sub New()
    End Sub
#End Region

#Region " Properties "
    Public ReadOnly Property CanView() As Boolean
        Get
            Return _canView
        End Get
    End Property

#End Region

End Class
End Namespace
