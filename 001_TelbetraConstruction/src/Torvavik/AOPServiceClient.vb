' Wraps a WCF ClientBase channel to a SOAP service that lists, deletes and copies stored
' configurations and positions, and reports session and sketch status. Each operation has four
' members. A message-level method forwards a request object to the channel, and a convenience
' method builds that request from plain parameters, sends it through the message-level member and
' unwraps one field of the reply. The same pair exists again returning a Task, but the convenience
' async method does not unwrap: it hands back the task of the full response. One client instance
' keeps one channel, so its opened, faulted or closed state is shared by every call made through
' it.
Imports Telbetra.Construction
Namespace Global.Torvavik
    
    ''' <summary>
    ''' The debugger steps over these members. Everything that talks to the network happens inside
    ''' ClientBase and its channel.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Class AOPServiceClient
        Inherits System.ServiceModel.ClientBase(Of Torvavik.AOPService)
        Implements Torvavik.AOPService
        
        ''' <summary>
        ''' Uses the single client endpoint for the AOPService contract found in the application
        ''' configuration. Construction fails if none or more than one such endpoint exists.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Selects the configured endpoint with this name and takes its binding and address from
        ''' configuration.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub
        
        ''' <summary>
        ''' Like the named-endpoint constructor, but this string replaces the configured address. It
        ''' must parse as an absolute URI.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Builds the endpoint entirely in code without reading configuration. This is the route
        ''' when binding settings such as timeouts or message size limits have to be set
        ''' programmatically.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' EditorBrowsable Advanced hides the message-contract overloads from default IntelliSense
        ''' lists. The Implements clause makes this the member reached by the CType(Me, AOPService)
        ''' calls below.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function GetKonfigurationen(ByVal request As Torvavik.GetKonfigurationenRequest) As Torvavik.GetKonfigurationenResponse Implements Torvavik.AOPService.GetKonfigurationen
            ' MyBase.Channel creates and opens the underlying channel on first use. Once that
            ' channel is faulted, further calls fail and the client instance has to be replaced.
            Return MyBase.Channel.GetKonfigurationen(request)
        End Function
        
        ''' <summary>
        ''' Returns the BenutzerStore array from the reply body as received. Whether it is Nothing
        ''' or empty when nothing is stored depends on what the service sends.
        ''' </summary>
        Function GetKonfigurationen(ByVal strToken As String, ByVal strTranskey As String) As Torvavik.BenutzerStore()
            Dim inValue As Torvavik.GetKonfigurationenRequest = New Torvavik.GetKonfigurationenRequest()
            inValue.Body = New Torvavik.GetKonfigurationenRequestBody()
            inValue.Body.strToken = strToken
            inValue.Body.strTranskey = strTranskey
            ' Casting Me to the interface selects the Implements member above instead of this
            ' overload, so both paths share one forwarding point to the channel.
            Dim retVal As Torvavik.GetKonfigurationenResponse = CType(Me,Torvavik.AOPService).GetKonfigurationen(inValue)
            ' Service faults and transport errors surface as exceptions from the call above, so
            ' this line runs only with a deserialized response.
            Return retVal.Body.GetKonfigurationenResult
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function GetKonfigurationenAsync(ByVal request As Torvavik.GetKonfigurationenRequest) As System.Threading.Tasks.Task(Of Torvavik.GetKonfigurationenResponse) Implements Torvavik.AOPService.GetKonfigurationenAsync
            ' Nothing is awaited here; the channel's task is passed straight to the caller.
            Return MyBase.Channel.GetKonfigurationenAsync(request)
        End Function
        
        ''' <summary>
        ''' Unlike the synchronous overload, this returns the task of the whole response. After
        ''' awaiting it, read Body.GetKonfigurationenResult yourself.
        ''' </summary>
        Function GetKonfigurationenAsync(ByVal strToken As String, ByVal strTranskey As String) As System.Threading.Tasks.Task(Of Torvavik.GetKonfigurationenResponse)
            Dim inValue As Torvavik.GetKonfigurationenRequest = New Torvavik.GetKonfigurationenRequest()
            inValue.Body = New Torvavik.GetKonfigurationenRequestBody()
            inValue.Body.strToken = strToken
            inValue.Body.strTranskey = strTranskey
            ' The request object is filled before the call, so the parameter values are captured
            ' at call time, not when the task completes.
            Return CType(Me,Torvavik.AOPService).GetKonfigurationenAsync(inValue)
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function GetSkizzenDownloadUrls(ByVal request As Torvavik.GetSkizzenDownloadUrlsRequest) As Torvavik.GetSkizzenDownloadUrlsResponse Implements Torvavik.AOPService.GetSkizzenDownloadUrls
            Return MyBase.Channel.GetSkizzenDownloadUrls(request)
        End Function
        
        ''' <summary>
        ''' iPos is sent as given, with no range check here. The result is the service's
        ''' ArrayOfString type, not a String array.
        ''' </summary>
        Function GetSkizzenDownloadUrls(ByVal strToken As String, ByVal strTranskey As String, ByVal iPos As Integer) As Torvavik.ArrayOfString
            Dim inValue As Torvavik.GetSkizzenDownloadUrlsRequest = New Torvavik.GetSkizzenDownloadUrlsRequest()
            inValue.Body = New Torvavik.GetSkizzenDownloadUrlsRequestBody()
            inValue.Body.strToken = strToken
            inValue.Body.strTranskey = strTranskey
            inValue.Body.iPos = iPos
            Dim retVal As Torvavik.GetSkizzenDownloadUrlsResponse = CType(Me,Torvavik.AOPService).GetSkizzenDownloadUrls(inValue)
            Return retVal.Body.GetSkizzenDownloadUrlsResult
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function GetSkizzenDownloadUrlsAsync(ByVal request As Torvavik.GetSkizzenDownloadUrlsRequest) As System.Threading.Tasks.Task(Of Torvavik.GetSkizzenDownloadUrlsResponse) Implements Torvavik.AOPService.GetSkizzenDownloadUrlsAsync
            Return MyBase.Channel.GetSkizzenDownloadUrlsAsync(request)
        End Function
        
        ''' <summary>
        ''' Returns the full GetSkizzenDownloadUrlsResponse task; the URL list is in
        ''' Body.GetSkizzenDownloadUrlsResult once it completes.
        ''' </summary>
        Function GetSkizzenDownloadUrlsAsync(ByVal strToken As String, ByVal strTranskey As String, ByVal iPos As Integer) As System.Threading.Tasks.Task(Of Torvavik.GetSkizzenDownloadUrlsResponse)
            Dim inValue As Torvavik.GetSkizzenDownloadUrlsRequest = New Torvavik.GetSkizzenDownloadUrlsRequest()
            inValue.Body = New Torvavik.GetSkizzenDownloadUrlsRequestBody()
            inValue.Body.strToken = strToken
            inValue.Body.strTranskey = strTranskey
            inValue.Body.iPos = iPos
            Return CType(Me,Torvavik.AOPService).GetSkizzenDownloadUrlsAsync(inValue)
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function SessionStatus(ByVal request As Torvavik.SessionStatusRequest) As Torvavik.SessionStatusResponse Implements Torvavik.AOPService.SessionStatus
            Return MyBase.Channel.SessionStatus(request)
        End Function
        
        ''' <summary>
        ''' Takes a session token instead of a transkey. The status comes back as a String whose
        ''' values are defined by the service and not interpreted here.
        ''' </summary>
        Function SessionStatus(ByVal strToken As String, ByVal strSessionToken As String) As String
            Dim inValue As Torvavik.SessionStatusRequest = New Torvavik.SessionStatusRequest()
            inValue.Body = New Torvavik.SessionStatusRequestBody()
            inValue.Body.strToken = strToken
            inValue.Body.strSessionToken = strSessionToken
            Dim retVal As Torvavik.SessionStatusResponse = CType(Me,Torvavik.AOPService).SessionStatus(inValue)
            Return retVal.Body.SessionStatusResult
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function SessionStatusAsync(ByVal request As Torvavik.SessionStatusRequest) As System.Threading.Tasks.Task(Of Torvavik.SessionStatusResponse) Implements Torvavik.AOPService.SessionStatusAsync
            Return MyBase.Channel.SessionStatusAsync(request)
        End Function
        
        ''' <summary>
        ''' After the task completes, the status string is in Body.SessionStatusResult.
        ''' </summary>
        Function SessionStatusAsync(ByVal strToken As String, ByVal strSessionToken As String) As System.Threading.Tasks.Task(Of Torvavik.SessionStatusResponse)
            Dim inValue As Torvavik.SessionStatusRequest = New Torvavik.SessionStatusRequest()
            inValue.Body = New Torvavik.SessionStatusRequestBody()
            inValue.Body.strToken = strToken
            inValue.Body.strSessionToken = strSessionToken
            Return CType(Me,Torvavik.AOPService).SessionStatusAsync(inValue)
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function SkizzenStatus(ByVal request As Torvavik.SkizzenStatusRequest) As Torvavik.SkizzenStatusResponse Implements Torvavik.AOPService.SkizzenStatus
            Return MyBase.Channel.SkizzenStatus(request)
        End Function
        
        ''' <summary>
        ''' Keys the request by session token plus a position number, whereas GetSkizzenDownloadUrls
        ''' uses a transkey with the position.
        ''' </summary>
        Function SkizzenStatus(ByVal strToken As String, ByVal strSessionToken As String, ByVal iPos As Integer) As String
            Dim inValue As Torvavik.SkizzenStatusRequest = New Torvavik.SkizzenStatusRequest()
            inValue.Body = New Torvavik.SkizzenStatusRequestBody()
            inValue.Body.strToken = strToken
            inValue.Body.strSessionToken = strSessionToken
            inValue.Body.iPos = iPos
            Dim retVal As Torvavik.SkizzenStatusResponse = CType(Me,Torvavik.AOPService).SkizzenStatus(inValue)
            Return retVal.Body.SkizzenStatusResult
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function SkizzenStatusAsync(ByVal request As Torvavik.SkizzenStatusRequest) As System.Threading.Tasks.Task(Of Torvavik.SkizzenStatusResponse) Implements Torvavik.AOPService.SkizzenStatusAsync
            Return MyBase.Channel.SkizzenStatusAsync(request)
        End Function
        
        ''' <summary>
        ''' Builds the same three body fields as the synchronous SkizzenStatus; keep both overloads
        ''' in step when the request changes.
        ''' </summary>
        Function SkizzenStatusAsync(ByVal strToken As String, ByVal strSessionToken As String, ByVal iPos As Integer) As System.Threading.Tasks.Task(Of Torvavik.SkizzenStatusResponse)
            Dim inValue As Torvavik.SkizzenStatusRequest = New Torvavik.SkizzenStatusRequest()
            inValue.Body = New Torvavik.SkizzenStatusRequestBody()
            inValue.Body.strToken = strToken
            inValue.Body.strSessionToken = strSessionToken
            inValue.Body.iPos = iPos
            Return CType(Me,Torvavik.AOPService).SkizzenStatusAsync(inValue)
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function DeleteKonfigurationen(ByVal request As Torvavik.DeleteKonfigurationenRequest) As Torvavik.DeleteKonfigurationenResponse Implements Torvavik.AOPService.DeleteKonfigurationen
            Return MyBase.Channel.DeleteKonfigurationen(request)
        End Function
        
        ''' <summary>
        ''' Returns the bResult flag of the reply. False is the service's own answer, while faults
        ''' arrive as exceptions instead.
        ''' </summary>
        Function DeleteKonfigurationen(ByVal strToken As String, ByVal strTranskey As String) As Boolean
            Dim inValue As Torvavik.DeleteKonfigurationenRequest = New Torvavik.DeleteKonfigurationenRequest()
            inValue.Body = New Torvavik.DeleteKonfigurationenRequestBody()
            inValue.Body.strToken = strToken
            inValue.Body.strTranskey = strTranskey
            Dim retVal As Torvavik.DeleteKonfigurationenResponse = CType(Me,Torvavik.AOPService).DeleteKonfigurationen(inValue)
            Return retVal.Body.bResult
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function DeleteKonfigurationenAsync(ByVal request As Torvavik.DeleteKonfigurationenRequest) As System.Threading.Tasks.Task(Of Torvavik.DeleteKonfigurationenResponse) Implements Torvavik.AOPService.DeleteKonfigurationenAsync
            Return MyBase.Channel.DeleteKonfigurationenAsync(request)
        End Function
        
        ''' <summary>
        ''' Callers read Body.bResult after awaiting to get the flag the synchronous overload
        ''' returns directly.
        ''' </summary>
        Function DeleteKonfigurationenAsync(ByVal strToken As String, ByVal strTranskey As String) As System.Threading.Tasks.Task(Of Torvavik.DeleteKonfigurationenResponse)
            Dim inValue As Torvavik.DeleteKonfigurationenRequest = New Torvavik.DeleteKonfigurationenRequest()
            inValue.Body = New Torvavik.DeleteKonfigurationenRequestBody()
            inValue.Body.strToken = strToken
            inValue.Body.strTranskey = strTranskey
            Return CType(Me,Torvavik.AOPService).DeleteKonfigurationenAsync(inValue)
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function CopyKonfigurationPosition(ByVal request As Torvavik.CopyKonfigurationPositionRequest) As Torvavik.CopyKonfigurationPositionResponse Implements Torvavik.AOPService.CopyKonfigurationPosition
            Return MyBase.Channel.CopyKonfigurationPosition(request)
        End Function
        
        ''' <summary>
        ''' Sends a source transkey and a target transkey under one token. The Dealer variants below
        ''' add strTokenNeu so the target can sit under a different token.
        ''' </summary>
        Function CopyKonfigurationPosition(ByVal strToken As String, ByVal strTranskey As String, ByVal strTranskeyNeu As String) As Boolean
            Dim inValue As Torvavik.CopyKonfigurationPositionRequest = New Torvavik.CopyKonfigurationPositionRequest()
            inValue.Body = New Torvavik.CopyKonfigurationPositionRequestBody()
            inValue.Body.strToken = strToken
            inValue.Body.strTranskey = strTranskey
            inValue.Body.strTranskeyNeu = strTranskeyNeu
            Dim retVal As Torvavik.CopyKonfigurationPositionResponse = CType(Me,Torvavik.AOPService).CopyKonfigurationPosition(inValue)
            Return retVal.Body.bResult
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function CopyKonfigurationPositionAsync(ByVal request As Torvavik.CopyKonfigurationPositionRequest) As System.Threading.Tasks.Task(Of Torvavik.CopyKonfigurationPositionResponse) Implements Torvavik.AOPService.CopyKonfigurationPositionAsync
            Return MyBase.Channel.CopyKonfigurationPositionAsync(request)
        End Function
        
        ''' <summary>
        ''' Returns the whole response task; the copy result is Body.bResult after completion.
        ''' </summary>
        Function CopyKonfigurationPositionAsync(ByVal strToken As String, ByVal strTranskey As String, ByVal strTranskeyNeu As String) As System.Threading.Tasks.Task(Of Torvavik.CopyKonfigurationPositionResponse)
            Dim inValue As Torvavik.CopyKonfigurationPositionRequest = New Torvavik.CopyKonfigurationPositionRequest()
            inValue.Body = New Torvavik.CopyKonfigurationPositionRequestBody()
            inValue.Body.strToken = strToken
            inValue.Body.strTranskey = strTranskey
            inValue.Body.strTranskeyNeu = strTranskeyNeu
            Return CType(Me,Torvavik.AOPService).CopyKonfigurationPositionAsync(inValue)
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function CopyPosition(ByVal request As Torvavik.CopyPositionRequest) As Torvavik.CopyPositionResponse Implements Torvavik.AOPService.CopyPosition
            Return MyBase.Channel.CopyPosition(request)
        End Function
        
        ''' <summary>
        ''' Adds position identifiers on both sides of CopyKonfigurationPosition. For arguments (t,
        ''' k1, p1, k2, p2), the body carries source k1 with position p1 and target k2 with position
        ''' p2, all under token t.
        ''' </summary>
        Function CopyPosition(ByVal strToken As String, ByVal strTranskey As String, ByVal strKASPos As String, ByVal strTranskeyNeu As String, ByVal strKASPosNeu As String) As Boolean
            Dim inValue As Torvavik.CopyPositionRequest = New Torvavik.CopyPositionRequest()
            inValue.Body = New Torvavik.CopyPositionRequestBody()
            inValue.Body.strToken = strToken
            inValue.Body.strTranskey = strTranskey
            inValue.Body.strKASPos = strKASPos
            inValue.Body.strTranskeyNeu = strTranskeyNeu
            inValue.Body.strKASPosNeu = strKASPosNeu
            Dim retVal As Torvavik.CopyPositionResponse = CType(Me,Torvavik.AOPService).CopyPosition(inValue)
            Return retVal.Body.bResult
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function CopyPositionAsync(ByVal request As Torvavik.CopyPositionRequest) As System.Threading.Tasks.Task(Of Torvavik.CopyPositionResponse) Implements Torvavik.AOPService.CopyPositionAsync
            Return MyBase.Channel.CopyPositionAsync(request)
        End Function
        
        ''' <summary>
        ''' Sets the same five fields in the same order as the synchronous overload, so changes to
        ''' the request must be made in both.
        ''' </summary>
        Function CopyPositionAsync(ByVal strToken As String, ByVal strTranskey As String, ByVal strKASPos As String, ByVal strTranskeyNeu As String, ByVal strKASPosNeu As String) As System.Threading.Tasks.Task(Of Torvavik.CopyPositionResponse)
            Dim inValue As Torvavik.CopyPositionRequest = New Torvavik.CopyPositionRequest()
            inValue.Body = New Torvavik.CopyPositionRequestBody()
            inValue.Body.strToken = strToken
            inValue.Body.strTranskey = strTranskey
            inValue.Body.strKASPos = strKASPos
            inValue.Body.strTranskeyNeu = strTranskeyNeu
            inValue.Body.strKASPosNeu = strKASPosNeu
            Return CType(Me,Torvavik.AOPService).CopyPositionAsync(inValue)
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function CopyDealerKonfigurationPosition(ByVal request As Torvavik.CopyDealerKonfigurationPositionRequest) As Torvavik.CopyDealerKonfigurationPositionResponse Implements Torvavik.AOPService.CopyDealerKonfigurationPosition
            Return MyBase.Channel.CopyDealerKonfigurationPosition(request)
        End Function
        
        ''' <summary>
        ''' The four parameters pair up as source (strToken, strTranskey) and target (strTokenNeu,
        ''' strTranskeyNeu). Passing the same token twice yields a body with the same values as
        ''' CopyKonfigurationPosition, but it is still sent as a different operation.
        ''' </summary>
        Function CopyDealerKonfigurationPosition(ByVal strToken As String, ByVal strTranskey As String, ByVal strTokenNeu As String, ByVal strTranskeyNeu As String) As Boolean
            Dim inValue As Torvavik.CopyDealerKonfigurationPositionRequest = New Torvavik.CopyDealerKonfigurationPositionRequest()
            inValue.Body = New Torvavik.CopyDealerKonfigurationPositionRequestBody()
            inValue.Body.strToken = strToken
            inValue.Body.strTranskey = strTranskey
            inValue.Body.strTokenNeu = strTokenNeu
            inValue.Body.strTranskeyNeu = strTranskeyNeu
            Dim retVal As Torvavik.CopyDealerKonfigurationPositionResponse = CType(Me,Torvavik.AOPService).CopyDealerKonfigurationPosition(inValue)
            Return retVal.Body.bResult
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function CopyDealerKonfigurationPositionAsync(ByVal request As Torvavik.CopyDealerKonfigurationPositionRequest) As System.Threading.Tasks.Task(Of Torvavik.CopyDealerKonfigurationPositionResponse) Implements Torvavik.AOPService.CopyDealerKonfigurationPositionAsync
            Return MyBase.Channel.CopyDealerKonfigurationPositionAsync(request)
        End Function
        
        ''' <summary>
        ''' Returns the full response task; Body.bResult holds the flag once awaited.
        ''' </summary>
        Function CopyDealerKonfigurationPositionAsync(ByVal strToken As String, ByVal strTranskey As String, ByVal strTokenNeu As String, ByVal strTranskeyNeu As String) As System.Threading.Tasks.Task(Of Torvavik.CopyDealerKonfigurationPositionResponse)
            Dim inValue As Torvavik.CopyDealerKonfigurationPositionRequest = New Torvavik.CopyDealerKonfigurationPositionRequest()
            inValue.Body = New Torvavik.CopyDealerKonfigurationPositionRequestBody()
            inValue.Body.strToken = strToken
            inValue.Body.strTranskey = strTranskey
            inValue.Body.strTokenNeu = strTokenNeu
            inValue.Body.strTranskeyNeu = strTranskeyNeu
            Return CType(Me,Torvavik.AOPService).CopyDealerKonfigurationPositionAsync(inValue)
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function CopyDealerPosition(ByVal request As Torvavik.CopyDealerPositionRequest) As Torvavik.CopyDealerPositionResponse Implements Torvavik.AOPService.CopyDealerPosition
            Return MyBase.Channel.CopyDealerPosition(request)
        End Function
        
        ''' <summary>
        ''' Carries source token, transkey and KASPos, then the three matching target values, in
        ''' that order. All six are Strings, so swapped arguments compile without warning; argument
        ''' order at call sites has to be checked by hand.
        ''' </summary>
        Function CopyDealerPosition(ByVal strToken As String, ByVal strTranskey As String, ByVal strKASPos As String, ByVal strTokenNeu As String, ByVal strTranskeyNeu As String, ByVal strKASPosNeu As String) As Boolean
            Dim inValue As Torvavik.CopyDealerPositionRequest = New Torvavik.CopyDealerPositionRequest()
            inValue.Body = New Torvavik.CopyDealerPositionRequestBody()
            inValue.Body.strToken = strToken
            inValue.Body.strTranskey = strTranskey
            inValue.Body.strKASPos = strKASPos
            inValue.Body.strTokenNeu = strTokenNeu
            inValue.Body.strTranskeyNeu = strTranskeyNeu
            inValue.Body.strKASPosNeu = strKASPosNeu
            Dim retVal As Torvavik.CopyDealerPositionResponse = CType(Me,Torvavik.AOPService).CopyDealerPosition(inValue)
            ' Only the bResult flag is returned; any other content of the reply body is dropped
            ' here.
            Return retVal.Body.bResult
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function CopyDealerPositionAsync(ByVal request As Torvavik.CopyDealerPositionRequest) As System.Threading.Tasks.Task(Of Torvavik.CopyDealerPositionResponse) Implements Torvavik.AOPService.CopyDealerPositionAsync
            Return MyBase.Channel.CopyDealerPositionAsync(request)
        End Function
        
        ''' <summary>
        ''' Returns the full CopyDealerPositionResponse task, whose Body.bResult holds the success
        ''' flag after awaiting.
        ''' </summary>
        Function CopyDealerPositionAsync(ByVal strToken As String, ByVal strTranskey As String, ByVal strKASPos As String, ByVal strTokenNeu As String, ByVal strTranskeyNeu As String, ByVal strKASPosNeu As String) As System.Threading.Tasks.Task(Of Torvavik.CopyDealerPositionResponse)
            Dim inValue As Torvavik.CopyDealerPositionRequest = New Torvavik.CopyDealerPositionRequest()
            inValue.Body = New Torvavik.CopyDealerPositionRequestBody()
            inValue.Body.strToken = strToken
            inValue.Body.strTranskey = strTranskey
            inValue.Body.strKASPos = strKASPos
            inValue.Body.strTokenNeu = strTokenNeu
            inValue.Body.strTranskeyNeu = strTranskeyNeu
            inValue.Body.strKASPosNeu = strKASPosNeu
            Return CType(Me,Torvavik.AOPService).CopyDealerPositionAsync(inValue)
        End Function
    End Class
End Namespace
