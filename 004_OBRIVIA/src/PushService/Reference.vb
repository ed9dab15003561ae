Option Strict On
Option Explicit On


Namespace PushService

    ''' <summary>What the push service answers: ErrorMsg, blank when the message was sent.</summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="returnClass", [Namespace]:="http://schemas.datacontract.org/2004/07/AhoraPushServiceFCM"),  _
     System.SerializableAttribute()>  _
    Partial Public Class returnClass
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject

        ''' <summary>
        ''' Keeps the members of a reply that this contract does not declare, so they survive a read
        ''' and write by the data-contract serializer; NonSerialized leaves it out of binary
        ''' serialization.
        ''' </summary>
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject

        ''' <summary>
        ''' Backing field of ErrorMsg, the one data member of the contract.
        ''' </summary>
        Private ErrorMsgField As String

        ''' <summary>
        ''' The data-contract serializer fills and reads this through IExtensibleDataObject; it is
        ''' not itself a data member.
        ''' </summary>
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property

        ''' <summary>
        ''' With no Name given, the member goes on the wire as ErrorMsg, in the namespace set on the
        ''' class.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property ErrorMsg() As String
            Get
                Return Me.ErrorMsgField
            End Get
            Set
                Me.ErrorMsgField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' The client of the FCM push service; its endpoint (address, binding, contract PushService.IAhoraPushServiceFCM)
    ''' comes from the configuration's system.serviceModel/client.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Partial Public Class AhoraPushServiceFCMClient
        Inherits System.ServiceModel.ClientBase(Of PushService.IAhoraPushServiceFCM)
        Implements PushService.IAhoraPushServiceFCM

        ''' <summary>
        ''' Reads the endpoint for the contract from system.serviceModel/client; ClientBase fails
        ''' when the configuration holds no such endpoint or more than one.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub

        ''' <summary>
        ''' Passes all ten arguments unchanged and in order to the channel, and blocks until the
        ''' service replies or the binding's timeout ends the call.
        ''' </summary>
        Public Function SendMessageFCM(ByVal sToken() As String, ByVal sPlatform As String, ByVal sNotId As String, ByVal sTitle As String, ByVal sMessage As String, ByVal sJavaFunction As String, ByVal sCausesSync As Boolean, ByVal sPushToken As String, ByVal sExpiryTime As Long, ByVal sAllUsers As Boolean) As PushService.returnClass Implements PushService.IAhoraPushServiceFCM.SendMessageFCM
            Return MyBase.Channel.SendMessageFCM(sToken, sPlatform, sNotId, sTitle, sMessage, sJavaFunction, sCausesSync, sPushToken, sExpiryTime, sAllUsers)
        End Function

        ''' <summary>
        ''' Takes the same arguments, but the channel hands back a Task at once; its result, or the
        ''' fault, comes when the service replies.
        ''' </summary>
        Public Function SendMessageFCMAsync(ByVal sToken() As String, ByVal sPlatform As String, ByVal sNotId As String, ByVal sTitle As String, ByVal sMessage As String, ByVal sJavaFunction As String, ByVal sCausesSync As Boolean, ByVal sPushToken As String, ByVal sExpiryTime As Long, ByVal sAllUsers As Boolean) As System.Threading.Tasks.Task(Of PushService.returnClass) Implements PushService.IAhoraPushServiceFCM.SendMessageFCMAsync
            Return MyBase.Channel.SendMessageFCMAsync(sToken, sPlatform, sNotId, sTitle, sMessage, sJavaFunction, sCausesSync, sPushToken, sExpiryTime, sAllUsers)
        End Function
    End Class

End Namespace
