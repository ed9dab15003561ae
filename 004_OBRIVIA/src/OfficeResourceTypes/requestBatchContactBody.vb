' Shapes a batch of contact requests: one body lists entries, each with its own id, url, method,
' headers and Contact payload.
Namespace OfficeResourceTypes
    <Serializable>
    Public Class requestBatchContactBody
        ''' <summary>
        ''' A public field rather than a property, so it stays Nothing until assigned.
        ''' </summary>
        Public requests As List(Of OfficeRequestContact)
    End Class

    <Serializable>
    Public Class OfficeRequestContact
        Public Property id As String
        Public Property url As String
        Public Property method As String
        Public Property body As Contact
        Public Property headers As OfficeHeader
    End Class
End Namespace
