Namespace Global.AppAccessors
    ''' <summary>
    ''' The machine the program runs on, as the licence page asks it whether a network is available.
    ''' </summary>
    Public Module WebAccessors

        Public Function GetServerComputer() As Microsoft.VisualBasic.Devices.ServerComputer
            Return New Microsoft.VisualBasic.Devices.ServerComputer()
        End Function

    End Module
End Namespace
