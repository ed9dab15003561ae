''' <summary>
''' The stored procedure that lists the help pages (database/005_environment.sql) and the message
''' of a failed load.
''' </summary>
Friend NotInheritable Class HelpMessagesTypes

    Private Sub New()
    End Sub

    Public Const HelpGetListSP As String = "HelpPages_Get"
    Public Const HelpLoadCollection As String = "Could not load the help pages."

End Class
