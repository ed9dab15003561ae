Namespace Global.OBRIVIA.Environment

    ''' <summary>
    ''' Where ProcessConfig reads the process definitions (Environment.ProcessConnStringId).
    ''' </summary>
    Friend Module ProcessSettings

        ' Connection string name (Web.config) of the configuration database.
        Public Const ProcessConnStringId As String = "ApplicationServices"

    End Module

End Namespace
