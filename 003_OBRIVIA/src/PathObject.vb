''' <summary>
''' Plain field holders: one class describes an object's table and keys, the other a SQL select with
''' its display and value fields.
''' </summary>
Public Class PathObject
    Public ObjectName As String
    Public ObjectTable As String
    Public TableKeys As Utilities.General.BaseCollection
End Class
Public Class PropertySelects
    Public SqlSentence As String
    Public DisplayField As String
    Public ValueField As Utilities.General.BaseCollection
End Class
