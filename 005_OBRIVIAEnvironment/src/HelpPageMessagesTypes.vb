''' <summary>
''' Column names of the help page rows (stored procedure HelpMessagesTypes.HelpGetListSP,
''' database/005_environment.sql). HelpIdCol is also the name of the procedure's parameter.
''' </summary>
Friend NotInheritable Class HelpPageMessagesTypes

    Private Sub New()
    End Sub

    Public Const HelpIdCol As String = "HelpId"
    Public Const TitleCol As String = "Title"
    Public Const TargetIdCol As String = "TargetId"
    Public Const HTMLTextCol As String = "HTMLText"
    Public Const ExternalUrlCol As String = "ExternalUrl"
    Public Const OrderCol As String = "Order"
    Public Const IconClassCol As String = "IconClass"
    Public Const ImagePathCol As String = "ImagePath"

End Class
