' Holds one module's view permission and a view filter string, both read-only. _moduleName is the
' entry's key in UserModuleSecurityCollection.
#Region "Custom Namespace declarations"
Namespace Security
#End Region

<Serializable()> _
Public Class UserModuleSecurity
#Region "Variables"
    Friend _moduleName As String
    Friend _canView As Boolean
    Friend _viewFilter As String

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

    Public ReadOnly Property ViewFilter() As String
        Get
            Return _viewFilter
        End Get
    End Property

#End Region

End Class
End Namespace
