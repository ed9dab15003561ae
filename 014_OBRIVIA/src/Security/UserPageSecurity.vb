' Holds one page's view permission behind a read-only CanView. _pageName is its key in
' UserPageSecurityCollection.
#Region "Custom Namespace declarations"
Namespace Security
#End Region

<Serializable()> _
Public Class UserPageSecurity
#Region "Variables"
    Friend _pageName As String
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
