Imports OBRIVIA.Utilities.General

''' <summary>
''' Plain serializable holder made only of public fields, with no checks, so callers set positions,
''' sizes and values directly.
''' </summary>
<Serializable>
Public Class BasicProperty

    Public Name As String
    Public Value As Object
    Public Text As Object
    Public Label As String
    Public PositionX As Integer
    Public PositionY As Integer
    Public Width As Integer
    Public Height As Integer
    Public WebComponent As String
    Public OfflineWebComponent As String
    Public IconClass As String

End Class
