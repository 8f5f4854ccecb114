Imports Telbetra.Construction

Namespace Global.Torvavik
    
    ''' <summary>
    ''' Unwrapped message contract: with IsWrapped false, no wrapper element is added, so the single
    ''' Body member forms the whole message body. Its element name stands in for the operation
    ''' element. The debugger steps over these members, and the editor lists the type only among
    ''' advanced members.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class GetKonfigurationenRequest
        
        ''' <summary>
        ''' Name makes the body element GetKonfigurationen in the message namespace. Order 0 is the
        ''' only position because the contract has one body member, and the element content comes
        ''' from GetKonfigurationenRequestBody.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="GetKonfigurationen", [Namespace]:="partner-one.example/AOPService", Order:=0)>  _
        Public Body As Torvavik.GetKonfigurationenRequestBody
        
        ''' <summary>
        ''' Leaves Body Nothing, so the request carries no content until Body is set.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Stores the given body in Body. This is the single place where the request gets its
        ''' content.
        ''' </summary>
        Public Sub New(ByVal Body As Torvavik.GetKonfigurationenRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Response counterpart of GetKonfigurationenRequest, also unwrapped. The response body is
    ''' exactly the element that Body maps to.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class GetKonfigurationenResponse
        
        ''' <summary>
        ''' The incoming GetKonfigurationenResponse element is read into Body. The result is reached
        ''' through Body.GetKonfigurationenResult, and Body can be Nothing when no element arrives.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="GetKonfigurationenResponse", [Namespace]:="partner-one.example/AOPService", Order:=0)>  _
        Public Body As Torvavik.GetKonfigurationenResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Sets Body directly, which is useful for building a response object by hand.
        ''' </summary>
        Public Sub New(ByVal Body As Torvavik.GetKonfigurationenResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Data contract for the response content. It is serialized with the namespace given here,
    ''' which is separate from the namespace on the Body member that wraps it.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="configurator.example/AOPService")>  _
    Public Class GetKonfigurationenResponseBody
        
        ''' <summary>
        ''' EmitDefaultValue false leaves the element out when the array is Nothing. When the
        ''' element is missing, the field stays Nothing after reading, so a missing result and an
        ''' empty array are different states, and a check for Nothing has to come before any loop.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public GetKonfigurationenResult As Torvavik.BenutzerStore()
        
        ''' <summary>
        ''' Leaves GetKonfigurationenResult Nothing, which is the same state a reply without the
        ''' element produces.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Stores the array reference as given. Arrays are reference types, so the caller and the
        ''' body share one array and a later change to an element shows up in both.
        ''' </summary>
        Public Sub New(ByVal GetKonfigurationenResult As Torvavik.BenutzerStore())
            MyBase.New
            Me.GetKonfigurationenResult = GetKonfigurationenResult
        End Sub
    End Class
    
    ''' <summary>
    ''' Unwrapped request for GetSkizzenDownloadUrls, shaped like the other requests: one Body
    ''' member whose element name is the operation name.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class GetSkizzenDownloadUrlsRequest
        
        ''' <summary>
        ''' The element is named GetSkizzenDownloadUrls in the message namespace, and its content
        ''' comes from GetSkizzenDownloadUrlsRequestBody.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="GetSkizzenDownloadUrls", [Namespace]:="partner-one.example/AOPService", Order:=0)>  _
        Public Body As Torvavik.GetSkizzenDownloadUrlsRequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As Torvavik.GetSkizzenDownloadUrlsRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Response whose Body holds the result as an ArrayOfString. It is unwrapped, like every
    ''' message contract here.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class GetSkizzenDownloadUrlsResponse
        
        ''' <summary>
        ''' The response element GetSkizzenDownloadUrlsResponse is read into Body. A reply without
        ''' that element leaves Body Nothing.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="GetSkizzenDownloadUrlsResponse", [Namespace]:="partner-one.example/AOPService", Order:=0)>  _
        Public Body As Torvavik.GetSkizzenDownloadUrlsResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As Torvavik.GetSkizzenDownloadUrlsResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Data contract of the download result. Its namespace matches the one on the
    ''' GetKonfigurationen response content.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="configurator.example/AOPService")>  _
    Public Class GetSkizzenDownloadUrlsResponseBody
        
        ''' <summary>
        ''' The ArrayOfString type sends each entry as its own string item. EmitDefaultValue false
        ''' drops the element when the field is Nothing, and a caller then sees Nothing rather than
        ''' an empty list.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public GetSkizzenDownloadUrlsResult As Torvavik.ArrayOfString
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Keeps the given list object itself, so later Add calls on it change this result too.
        ''' </summary>
        Public Sub New(ByVal GetSkizzenDownloadUrlsResult As Torvavik.ArrayOfString)
            MyBase.New
            Me.GetSkizzenDownloadUrlsResult = GetSkizzenDownloadUrlsResult
        End Sub
    End Class
    
    ''' <summary>
    ''' SessionStatus request in the same unwrapped shape. Everything sent lives in
    ''' SessionStatusRequestBody.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class SessionStatusRequest
        
        ''' <summary>
        ''' The body element SessionStatus carries the request content. Order 0 is the only
        ''' position.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="SessionStatus", [Namespace]:="partner-one.example/AOPService", Order:=0)>  _
        Public Body As Torvavik.SessionStatusRequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As Torvavik.SessionStatusRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Response counterpart of SessionStatusRequest. Its Body wraps the status string.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class SessionStatusResponse
        
        ''' <summary>
        ''' The incoming SessionStatusResponse element fills Body. Read the answer through
        ''' Body.SessionStatusResult after checking Body for Nothing.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="SessionStatusResponse", [Namespace]:="partner-one.example/AOPService", Order:=0)>  _
        Public Body As Torvavik.SessionStatusResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As Torvavik.SessionStatusResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Data contract for the session status content, sharing its namespace with the
    ''' GetKonfigurationen and download result bodies.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="configurator.example/AOPService")>  _
    Public Class SessionStatusResponseBody
        
        ''' <summary>
        ''' The status arrives as a plain string. EmitDefaultValue false omits it only when it is
        ''' Nothing, so an empty string is still written, and a missing status and an empty one stay
        ''' distinct.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public SessionStatusResult As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal SessionStatusResult As String)
            MyBase.New
            Me.SessionStatusResult = SessionStatusResult
        End Sub
    End Class
    
    ''' <summary>
    ''' SkizzenStatus request, unwrapped, with its content in SkizzenStatusRequestBody.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class SkizzenStatusRequest
        
        ''' <summary>
        ''' The body element is named SkizzenStatus in the message namespace.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="SkizzenStatus", [Namespace]:="partner-one.example/AOPService", Order:=0)>  _
        Public Body As Torvavik.SkizzenStatusRequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As Torvavik.SkizzenStatusRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Response for SkizzenStatus. Body maps to the SkizzenStatusResponse element.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class SkizzenStatusResponse
        
        ''' <summary>
        ''' Body stays Nothing when the reply carries no SkizzenStatusResponse element.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="SkizzenStatusResponse", [Namespace]:="partner-one.example/AOPService", Order:=0)>  _
        Public Body As Torvavik.SkizzenStatusResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As Torvavik.SkizzenStatusResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' This body and the delete and copy result bodies below use a data contract namespace
    ''' different from the one on the three bodies above. The namespace given here has to be the one
    ''' the elements arrive in, or their members are not read.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="torvavik-wep.torvavik.de/AOPService")>  _
    Public Class SkizzenStatusResponseBody
        
        ''' <summary>
        ''' The status string follows the same rule as SessionStatusResult: it is omitted only when
        ''' Nothing, so it reads back as Nothing when absent.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public SkizzenStatusResult As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal SkizzenStatusResult As String)
            MyBase.New
            Me.SkizzenStatusResult = SkizzenStatusResult
        End Sub
    End Class
    
    ''' <summary>
    ''' DeleteKonfigurationen request, unwrapped, with its content in
    ''' DeleteKonfigurationenRequestBody.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class DeleteKonfigurationenRequest
        
        ''' <summary>
        ''' The body element DeleteKonfigurationen sits in the message namespace at Order 0.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="DeleteKonfigurationen", [Namespace]:="partner-one.example/AOPService", Order:=0)>  _
        Public Body As Torvavik.DeleteKonfigurationenRequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As Torvavik.DeleteKonfigurationenRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Response for DeleteKonfigurationen. It holds only Body, and Body holds only a Boolean.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class DeleteKonfigurationenResponse
        
        ''' <summary>
        ''' The DeleteKonfigurationenResponse element fills Body. A missing element leaves Body
        ''' Nothing, so check Body before reading bResult.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="DeleteKonfigurationenResponse", [Namespace]:="partner-one.example/AOPService", Order:=0)>  _
        Public Body As Torvavik.DeleteKonfigurationenResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As Torvavik.DeleteKonfigurationenResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Result body for the delete call, in the same namespace as the SkizzenStatus result.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="torvavik-wep.torvavik.de/AOPService")>  _
    Public Class DeleteKonfigurationenResponseBody
        
        ''' <summary>
        ''' No EmitDefaultValue setting here, so False is written as well as True. A missing element
        ''' also leaves the field False after reading, so False alone cannot be told apart from an
        ''' absent result.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=0)>  _
        Public bResult As Boolean
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal bResult As Boolean)
            MyBase.New
            Me.bResult = bResult
        End Sub
    End Class
    
    ''' <summary>
    ''' CopyKonfigurationPosition request in the unwrapped shape, with its content in
    ''' CopyKonfigurationPositionRequestBody.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class CopyKonfigurationPositionRequest
        
        ''' <summary>
        ''' The body element is named CopyKonfigurationPosition.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="CopyKonfigurationPosition", [Namespace]:="partner-one.example/AOPService", Order:=0)>  _
        Public Body As Torvavik.CopyKonfigurationPositionRequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As Torvavik.CopyKonfigurationPositionRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Response for CopyKonfigurationPosition. Body maps to CopyKonfigurationPositionResponse.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class CopyKonfigurationPositionResponse
        
        ''' <summary>
        ''' Body stays Nothing when the reply has no CopyKonfigurationPositionResponse element.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="CopyKonfigurationPositionResponse", [Namespace]:="partner-one.example/AOPService", Order:=0)>  _
        Public Body As Torvavik.CopyKonfigurationPositionResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As Torvavik.CopyKonfigurationPositionResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Result body in the same namespace as the delete result. It has the same single-Boolean
    ''' shape.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="torvavik-wep.torvavik.de/AOPService")>  _
    Public Class CopyKonfigurationPositionResponseBody
        
        ''' <summary>
        ''' Plain Boolean written in both states. An absent element reads as False, the same as a
        ''' written False.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=0)>  _
        Public bResult As Boolean
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal bResult As Boolean)
            MyBase.New
            Me.bResult = bResult
        End Sub
    End Class
    
    ''' <summary>
    ''' CopyPosition request, unwrapped, with its content in CopyPositionRequestBody.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class CopyPositionRequest
        
        ''' <summary>
        ''' The body element is named CopyPosition at Order 0.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="CopyPosition", [Namespace]:="partner-one.example/AOPService", Order:=0)>  _
        Public Body As Torvavik.CopyPositionRequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As Torvavik.CopyPositionRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Response for CopyPosition, with the same single-Body layout.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class CopyPositionResponse
        
        ''' <summary>
        ''' A reply without CopyPositionResponse leaves Body Nothing.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="CopyPositionResponse", [Namespace]:="partner-one.example/AOPService", Order:=0)>  _
        Public Body As Torvavik.CopyPositionResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As Torvavik.CopyPositionResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Result body for CopyPosition, using the namespace shared by the delete and copy results.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="torvavik-wep.torvavik.de/AOPService")>  _
    Public Class CopyPositionResponseBody
        
        ''' <summary>
        ''' A Boolean without EmitDefaultValue is always written. Reading a reply without it leaves
        ''' False.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=0)>  _
        Public bResult As Boolean
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal bResult As Boolean)
            MyBase.New
            Me.bResult = bResult
        End Sub
    End Class
    
    ''' <summary>
    ''' CopyDealerKonfigurationPosition request, unwrapped, with its content in
    ''' CopyDealerKonfigurationPositionRequestBody.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class CopyDealerKonfigurationPositionRequest
        
        ''' <summary>
        ''' The body element carries the operation name CopyDealerKonfigurationPosition.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="CopyDealerKonfigurationPosition", [Namespace]:="partner-one.example/AOPService", Order:=0)>  _
        Public Body As Torvavik.CopyDealerKonfigurationPositionRequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As Torvavik.CopyDealerKonfigurationPositionRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Response for CopyDealerKonfigurationPosition. Body maps to the matching response element.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class CopyDealerKonfigurationPositionResponse
        
        ''' <summary>
        ''' Body is Nothing when that response element is missing.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="CopyDealerKonfigurationPositionResponse", [Namespace]:="partner-one.example/AOPService", Order:=0)>  _
        Public Body As Torvavik.CopyDealerKonfigurationPositionResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As Torvavik.CopyDealerKonfigurationPositionResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Result body with the same namespace and single-Boolean layout as the other copy results.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="torvavik-wep.torvavik.de/AOPService")>  _
    Public Class CopyDealerKonfigurationPositionResponseBody
        
        ''' <summary>
        ''' False is both the written negative value and the value left when the element is absent.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=0)>  _
        Public bResult As Boolean
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal bResult As Boolean)
            MyBase.New
            Me.bResult = bResult
        End Sub
    End Class
    
    ''' <summary>
    ''' CopyDealerPosition request, unwrapped, with its content in CopyDealerPositionRequestBody.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class CopyDealerPositionRequest
        
        ''' <summary>
        ''' The body element is named CopyDealerPosition in the message namespace.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="CopyDealerPosition", [Namespace]:="partner-one.example/AOPService", Order:=0)>  _
        Public Body As Torvavik.CopyDealerPositionRequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As Torvavik.CopyDealerPositionRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Response for CopyDealerPosition, with one Body member.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class CopyDealerPositionResponse
        
        ''' <summary>
        ''' A missing CopyDealerPositionResponse element leaves Body Nothing.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="CopyDealerPositionResponse", [Namespace]:="partner-one.example/AOPService", Order:=0)>  _
        Public Body As Torvavik.CopyDealerPositionResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As Torvavik.CopyDealerPositionResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Result body for CopyDealerPosition, in the shared namespace of the delete and copy results.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="torvavik-wep.torvavik.de/AOPService")>  _
    Public Class CopyDealerPositionResponseBody
        
        ''' <summary>
        ''' The Boolean is always written. An absent element reads back as False.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=0)>  _
        Public bResult As Boolean
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal bResult As Boolean)
            MyBase.New
            Me.bResult = bResult
        End Sub
    End Class
    
    ''' <summary>
    ''' Collection data contract: it is serialized as an ArrayOfString element holding one element
    ''' named string per entry. In code it is an ordinary List(Of String) with Add, Count and
    ''' indexing.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.CollectionDataContractAttribute(Name:="ArrayOfString", [Namespace]:="configurator.example/AOPService", ItemName:="string")>  _
    Public Class ArrayOfString
        Inherits System.Collections.Generic.List(Of String)
    End Class
    
    ''' <summary>
    ''' Derives from ModellKonfiguration and adds no members. The data contract name
    ''' ModellKonfiguration2 gives it its own contract name in a message, apart from its base, and
    ''' the Serializable attribute also admits it to the runtime's classic serializers.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="ModellKonfiguration2", [Namespace]:="configurator.example/AOPService"),  _
     System.SerializableAttribute()>  _
    Public Class ModellKonfiguration2
        Inherits ModellKonfiguration
    End Class
End Namespace
