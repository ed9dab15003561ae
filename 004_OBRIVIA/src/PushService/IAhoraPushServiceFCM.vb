' Declares the client-side WCF contract for one remote operation that sends a push message with
' its title, body, target tokens, platform and expiry. Callers use either a blocking form or a
' task-based form, and both return returnClass.
Option Strict On
Option Explicit On


Namespace PushService
    
    ''' <summary>
    ''' ConfigurationName is the key a WCF client configuration uses to find the endpoint for this
    ''' contract, so renaming it breaks the endpoint lookup.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute(ConfigurationName:="OBRIVIA.PushService.IAhoraPushServiceFCM, OBRIVIA.Processes")>  _
    Public Interface IAhoraPushServiceFCM
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IAhoraPushServiceFCM/SendMessageFCM", ReplyAction:="http://tempuri.org/IAhoraPushServiceFCM/SendMessageFCMResponse")>  _
        Function SendMessageFCM(ByVal sToken() As String, ByVal sPlatform As String, ByVal sNotId As String, ByVal sTitle As String, ByVal sMessage As String, ByVal sJavaFunction As String, ByVal sCausesSync As Boolean, ByVal sPushToken As String, ByVal sExpiryTime As Long, ByVal sAllUsers As Boolean) As returnClass
        
        ''' <summary>
        ''' This form uses the same Action and ReplyAction as SendMessageFCM, so WCF sends the same
        ''' request and reads the same reply. The result comes back wrapped in a Task.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IAhoraPushServiceFCM/SendMessageFCM", ReplyAction:="http://tempuri.org/IAhoraPushServiceFCM/SendMessageFCMResponse")>  _
        Function SendMessageFCMAsync(ByVal sToken() As String, ByVal sPlatform As String, ByVal sNotId As String, ByVal sTitle As String, ByVal sMessage As String, ByVal sJavaFunction As String, ByVal sCausesSync As Boolean, ByVal sPushToken As String, ByVal sExpiryTime As Long, ByVal sAllUsers As Boolean) As System.Threading.Tasks.Task(Of returnClass)
    End Interface
    
End Namespace
