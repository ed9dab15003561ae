''' <summary>
''' Serializable field bag for a named preset: object, title, icon, classes, order.
''' </summary>
<Serializable()> _
    Public Class PresetSetting
        Public [PresetName], [ObjectName], [Title], [IconName], [IconClass], [TitleClass] As String
        Public [Order] As Integer
    End Class
