Imports Telbetra.Construction
Imports System.ServiceModel

Namespace Global.Torvavik
    
    ''' <summary>
    ''' ConfigurationName must match the contract named by the client endpoint in the application
    ''' configuration, and Namespace must match the service's, or the messages will not carry the
    ''' elements the service expects. Without XmlSerializerFormat these messages use the
    ''' DataContractSerializer.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute(Namespace:="partner-one.example/AOPService", ConfigurationName:="Torvavik.AOPService")>  _
    Public Interface AOPService
        
        ''' <summary>
        ''' Each operation is declared twice, plain and with the Async suffix returning a Task. WCF
        ''' treats the pair as one operation, so both must carry identical Action and ReplyAction
        ''' strings.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="partner-one.example/AOPService/AOPService/GetKonfigurationen", ReplyAction:="partner-one.example/AOPService/AOPService/GetKonfigurationenResponse")>  _
        Function GetKonfigurationen(ByVal request As Torvavik.GetKonfigurationenRequest) As Torvavik.GetKonfigurationenResponse
        
        ''' <summary>
        ''' Awaiting this does not block the calling thread while the portal answers, and it uses
        ''' the same request and response types as the plain call.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="partner-one.example/AOPService/AOPService/GetKonfigurationen", ReplyAction:="partner-one.example/AOPService/AOPService/GetKonfigurationenResponse")>  _
        Function GetKonfigurationenAsync(ByVal request As Torvavik.GetKonfigurationenRequest) As System.Threading.Tasks.Task(Of Torvavik.GetKonfigurationenResponse)
        
        ''' <summary>
        ''' The Action string joins the contract Namespace, the interface name and the operation
        ''' name, and ReplyAction adds "Response" to that. The attribute sets the Action header that
        ''' is sent, not the method name, so renaming GetSkizzenDownloadUrls in code alone leaves
        ''' the message on the wire unchanged.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="partner-one.example/AOPService/AOPService/GetSkizzenDownloadUrls", ReplyAction:="partner-one.example/AOPService/AOPService/GetSkizzenDownloadUrlsResponse")>  _
        Function GetSkizzenDownloadUrls(ByVal request As Torvavik.GetSkizzenDownloadUrlsRequest) As Torvavik.GetSkizzenDownloadUrlsResponse
        
        ''' <summary>
        ''' WCF pairs this method with GetSkizzenDownloadUrls by dropping the Async suffix. If the
        ''' Action or ReplyAction is edited on only one of the two, they differ and WCF rejects the
        ''' contract when it builds its description, before any call is sent.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="partner-one.example/AOPService/AOPService/GetSkizzenDownloadUrls", ReplyAction:="partner-one.example/AOPService/AOPService/GetSkizzenDownloadUrlsResponse")>  _
        Function GetSkizzenDownloadUrlsAsync(ByVal request As Torvavik.GetSkizzenDownloadUrlsRequest) As System.Threading.Tasks.Task(Of Torvavik.GetSkizzenDownloadUrlsResponse)
        
        ''' <summary>
        ''' SessionStatus takes and returns its own message types. A caller gets either a
        ''' SessionStatusResponse or, on a SOAP fault or transport failure, an exception thrown by
        ''' the channel instead of a value.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="partner-one.example/AOPService/AOPService/SessionStatus", ReplyAction:="partner-one.example/AOPService/AOPService/SessionStatusResponse")>  _
        Function SessionStatus(ByVal request As Torvavik.SessionStatusRequest) As Torvavik.SessionStatusResponse
        
        ''' <summary>
        ''' Awaiting this task rethrows the exceptions the plain SessionStatus call would throw.
        ''' Error handling around an await can therefore copy the Try block used around the
        ''' synchronous call.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="partner-one.example/AOPService/AOPService/SessionStatus", ReplyAction:="partner-one.example/AOPService/AOPService/SessionStatusResponse")>  _
        Function SessionStatusAsync(ByVal request As Torvavik.SessionStatusRequest) As System.Threading.Tasks.Task(Of Torvavik.SessionStatusResponse)
        
        ''' <summary>
        ''' No operation in this contract declares a FaultContract. A fault the service returns for
        ''' SkizzenStatus therefore reaches the caller as an untyped FaultException, not as a typed
        ''' detail.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="partner-one.example/AOPService/AOPService/SkizzenStatus", ReplyAction:="partner-one.example/AOPService/AOPService/SkizzenStatusResponse")>  _
        Function SkizzenStatus(ByVal request As Torvavik.SkizzenStatusRequest) As Torvavik.SkizzenStatusResponse
        
        ''' <summary>
        ''' The proxy creates the returned task. It completes when the SkizzenStatusResponse
        ''' arrives, or it faults if the channel times out or the service returns a fault.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="partner-one.example/AOPService/AOPService/SkizzenStatus", ReplyAction:="partner-one.example/AOPService/AOPService/SkizzenStatusResponse")>  _
        Function SkizzenStatusAsync(ByVal request As Torvavik.SkizzenStatusRequest) As System.Threading.Tasks.Task(Of Torvavik.SkizzenStatusResponse)
        
        ''' <summary>
        ''' No operation here sets IsOneWay, so DeleteKonfigurationen is request-reply like the
        ''' rest. The caller waits for DeleteKonfigurationenResponse and only then knows the service
        ''' has answered the delete.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="partner-one.example/AOPService/AOPService/DeleteKonfigurationen", ReplyAction:="partner-one.example/AOPService/AOPService/DeleteKonfigurationenResponse")>  _
        Function DeleteKonfigurationen(ByVal request As Torvavik.DeleteKonfigurationenRequest) As Torvavik.DeleteKonfigurationenResponse
        
        ''' <summary>
        ''' Each call sends its own message. Calling both this and DeleteKonfigurationen for the
        ''' same request sends the delete twice.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="partner-one.example/AOPService/AOPService/DeleteKonfigurationen", ReplyAction:="partner-one.example/AOPService/AOPService/DeleteKonfigurationenResponse")>  _
        Function DeleteKonfigurationenAsync(ByVal request As Torvavik.DeleteKonfigurationenRequest) As System.Threading.Tasks.Task(Of Torvavik.DeleteKonfigurationenResponse)
        
        ''' <summary>
        ''' The copy operations differ only in Action and message types. A wrong Action string
        ''' reaches the service as a different or unknown operation.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="partner-one.example/AOPService/AOPService/CopyKonfigurationPosition", ReplyAction:="partner-one.example/AOPService/AOPService/CopyKonfigurationPositionResponse")>  _
        Function CopyKonfigurationPosition(ByVal request As Torvavik.CopyKonfigurationPositionRequest) As Torvavik.CopyKonfigurationPositionResponse
        
        ''' <summary>
        ''' This method pairs with CopyKonfigurationPosition by its name without the Async suffix.
        ''' Both lines must therefore carry the same CopyKonfigurationPosition Action.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="partner-one.example/AOPService/AOPService/CopyKonfigurationPosition", ReplyAction:="partner-one.example/AOPService/AOPService/CopyKonfigurationPositionResponse")>  _
        Function CopyKonfigurationPositionAsync(ByVal request As Torvavik.CopyKonfigurationPositionRequest) As System.Threading.Tasks.Task(Of Torvavik.CopyKonfigurationPositionResponse)
        
        ''' <summary>
        ''' Worked example: the Namespace "partner-one.example/AOPService", plus "/AOPService/" for
        ''' the interface, plus "CopyPosition" gives the Action. Adding "Response" to that gives the
        ''' ReplyAction.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="partner-one.example/AOPService/AOPService/CopyPosition", ReplyAction:="partner-one.example/AOPService/AOPService/CopyPositionResponse")>  _
        Function CopyPosition(ByVal request As Torvavik.CopyPositionRequest) As Torvavik.CopyPositionResponse
        
        ''' <summary>
        ''' The Async twin of CopyPosition. Its two Action strings must equal those above letter for
        ''' letter.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="partner-one.example/AOPService/AOPService/CopyPosition", ReplyAction:="partner-one.example/AOPService/AOPService/CopyPositionResponse")>  _
        Function CopyPositionAsync(ByVal request As Torvavik.CopyPositionRequest) As System.Threading.Tasks.Task(Of Torvavik.CopyPositionResponse)
        
        ''' <summary>
        ''' The dealer variants have their own request types and cannot be swapped with the plain
        ''' copy messages.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="partner-one.example/AOPService/AOPService/CopyDealerKonfigurationPosition", ReplyAction:="partner-one.example/AOPService/AOPService/CopyDealerKonfigurationPositionResponse")>  _
        Function CopyDealerKonfigurationPosition(ByVal request As Torvavik.CopyDealerKonfigurationPositionRequest) As Torvavik.CopyDealerKonfigurationPositionResponse
        
        ''' <summary>
        ''' Same request type as CopyDealerKonfigurationPosition. Only the return type differs: a
        ''' task that yields CopyDealerKonfigurationPositionResponse when awaited.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="partner-one.example/AOPService/AOPService/CopyDealerKonfigurationPosition", ReplyAction:="partner-one.example/AOPService/AOPService/CopyDealerKonfigurationPositionResponse")>  _
        Function CopyDealerKonfigurationPositionAsync(ByVal request As Torvavik.CopyDealerKonfigurationPositionRequest) As System.Threading.Tasks.Task(Of Torvavik.CopyDealerKonfigurationPositionResponse)
        
        ''' <summary>
        ''' CopyDealerPosition has its own Action, separate from CopyPosition. Reusing
        ''' CopyPosition's Action here would send dealer messages to the plain copy operation.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="partner-one.example/AOPService/AOPService/CopyDealerPosition", ReplyAction:="partner-one.example/AOPService/AOPService/CopyDealerPositionResponse")>  _
        Function CopyDealerPosition(ByVal request As Torvavik.CopyDealerPositionRequest) As Torvavik.CopyDealerPositionResponse
        
        ''' <summary>
        ''' The last Async twin in the contract. It repeats CopyDealerPosition's Action and
        ''' ReplyAction exactly, like every pair above.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="partner-one.example/AOPService/AOPService/CopyDealerPosition", ReplyAction:="partner-one.example/AOPService/AOPService/CopyDealerPositionResponse")>  _
        Function CopyDealerPositionAsync(ByVal request As Torvavik.CopyDealerPositionRequest) As System.Threading.Tasks.Task(Of Torvavik.CopyDealerPositionResponse)
    End Interface
    
End Namespace
