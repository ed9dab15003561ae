Namespace My.Resources

    ''' <summary>
    ''' General settings of UserProfile.
    ''' </summary>
    Friend Module General
        ' Start page name used when neither the profile nor its interface names one.
        Public Const Default_Start_Up_setup As String = "Home"
    End Module

End Namespace
