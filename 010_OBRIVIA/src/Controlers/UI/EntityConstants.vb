Namespace Controlers.UI

    ''' <summary>
    ''' The constants of EntityController: blanks, type names as Type.ToString gives them in lower case,
    ''' data-URL parts, the user objects and licence values that guard adding users, and the process options.
    ''' </summary>
    Friend Module EntityConstants

        Public Const C_REF_CON_DEFAULT As String = ""
        Public Const C_ONE As String = "1"
        Public Const C_ERROR As String = "Error"
        Public Const C_AND As String = " AND ("
        Public Const C_SCLS As String = ")"
        Public Const C_DETAILS_DEVIDER As String = "|"

        Public Const C_TYPE_DATETIME As String = "system.datetime"
        Public Const C_TYPE_TIMESPAN As String = "system.timespan"
        Public Const C_TYPE_BINARY As String = "system.byte[]"
        Public Const C_TYPE_GUID As String = "system.guid"
        Public Const C_TYPE_BOOLEAN As String = "system.boolean"

        Public Const C_DATA_URL_PREFIX As String = "data:"
        Public Const C_DATA_URL_BASE64 As String = "base64,"

        ' Objects of users (ObjectName in lower case), and the licence values (LicenseManager.GetLicenseValue)
        ' that guard adding one: both True without a licence.
        Public Const C_DEF_OBJECT_USER As String = "user"
        Public Const C_DEF_OBJECT_APPUSER As String = "appuser"
        Public Const C_AS_USER_SECURITY_ADD_PROTECT As String = "userlimitreached"
        Public Const C_AS_USER_MANAGEMENT_PROTECT As String = "pseudousersexceeded"
        Public Const C_AS_USER_SECURITY_CAN_ADD As String = "userlimitreached"

        ' Options of GetProcesses: the StringValue of the node types.
        Public Const C_PROC As String = "object_process"
        Public Const C_STATIC_PROC As String = "static_process"
        Public Const C_DYNAMIC_PROC As String = "dynamic_process"

        ''' <summary>The format of the dates handed back with a process's script: ISO 8601, sortable.</summary>
        Public Function GetDateModelForGoTo() As String
            Return "yyyy-MM-ddTHH:mm:ss"
        End Function

    End Module

End Namespace
