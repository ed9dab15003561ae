' Gives calendar events the same batch shape, with each entry carrying an OfficeEvent payload, and
' defines OfficeHeader, which entries of both batch kinds use for their headers.
Namespace OfficeResourceTypes
    <Serializable>
    Public Class requestBatchEventBody
        Public requests As List(Of OfficeRequestEvent)
    End Class

    <Serializable>
    Public Class OfficeRequestEvent
        Public Property id As String
        Public Property url As String
        Public Property method As String
        Public Property body As OfficeEvent
        Public Property headers As OfficeHeader
    End Class
    <Serializable>
    Public Class OfficeHeader
        Public Property ContentType As String
    End Class
End Namespace
