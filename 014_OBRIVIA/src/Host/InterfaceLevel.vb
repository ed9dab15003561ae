Imports OBRIVIA
Namespace Global.Host

    ''' <summary>
    ''' An unset InterfaceLevel holds zero, which matches none of these members.
    ''' </summary>
    Friend Enum InterfaceLevel As Integer
        Negative3 = -3
        Negative2 = -2
        Negative1 = -1
    End Enum

End Namespace
