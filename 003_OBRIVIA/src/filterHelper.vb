''' <summary>
''' Serializable holder naming an object, one of its properties, a path, a value and a filter type.
''' </summary>
<Serializable()>
Public Class filterHelper
    Public Property ObjectName As String
    Public Property ObjectProperty As String
    Public Property ObjectPath As String
    Public Property Value As Object
    Public Property FilterType As String
End Class
