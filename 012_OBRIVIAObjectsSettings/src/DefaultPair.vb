Imports OBRIVIA.Utilities.General

Public Class DefaultPair
    Public PropertyName As String
    Public Value As String

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Stores both strings exactly as given; null or empty values are kept without checks.
    ''' </summary>
    Public Sub New(ByVal aPropertyName As String, ByVal aValue As String)
        Me.PropertyName = aPropertyName
        Me.Value = aValue

    End Sub


End Class
