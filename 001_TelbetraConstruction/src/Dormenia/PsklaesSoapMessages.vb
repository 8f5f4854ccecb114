Imports Telbetra.Construction
Imports System.Runtime.Serialization
Imports System.ServiceModel

Namespace Global.Dormenia
    
    ''' <summary>
    ''' Wraps the GetConfiguration request for the service call. Because IsWrapped is false, no
    ''' extra wrapper element is written, so the Body member alone becomes the SOAP body. The
    ''' DebuggerStepThrough attribute makes the debugger step over these members.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class GetConfigurationRequest
        
        ''' <summary>
        ''' The Name and Namespace here set the body's root element on the wire, so they must match
        ''' what the service expects. Changing either one breaks the call even though the code still
        ''' compiles.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="GetConfiguration", [Namespace]:="http://doorconfigurator.example/", Order:=0)>  _
        Public Body As Dormenia.GetConfigurationRequestBody
        
        ''' <summary>
        ''' Leaves Body as Nothing, so the caller must assign it before the message is sent.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Stores the given body reference as passed, with no check for Nothing.
        ''' </summary>
        Public Sub New(ByVal Body As Dormenia.GetConfigurationRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Carries the two request values for GetConfiguration. Both are serialized in the namespace
    ''' given here, as child elements of the GetConfiguration element.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://doorconfigurator.example/")>  _
    Public Class GetConfigurationRequestBody
        
        ''' <summary>
        ''' The element name comes from the field name, so renaming or recasing project changes the
        ''' XML. With EmitDefaultValue false, a Nothing value writes no element at all rather than
        ''' an empty one.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public project As String
        
        ''' <summary>
        ''' Order 1 places posid after project in the message. The Order numbers, not the
        ''' declaration order, decide the element sequence.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public posid As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' The argument order matches the element order, with project first and then posid.
        ''' </summary>
        Public Sub New(ByVal project As String, ByVal posid As String)
            MyBase.New
            Me.project = project
            Me.posid = posid
        End Sub
    End Class
    
    ''' <summary>
    ''' Response counterpart of GetConfigurationRequest. The element named GetConfigurationResponse
    ''' is read directly as the body, with no wrapper around it.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class GetConfigurationResponse
        
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="GetConfigurationResponse", [Namespace]:="http://doorconfigurator.example/", Order:=0)>  _
        Public Body As Dormenia.GetConfigurationResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As Dormenia.GetConfigurationResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Holds the single string the service returns for GetConfiguration, in the same namespace as
    ''' the request.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://doorconfigurator.example/")>  _
    Public Class GetConfigurationResponseBody
        
        ''' <summary>
        ''' If the reply has no GetConfigurationResult element, the field stays Nothing. Callers
        ''' must therefore expect Nothing as well as an empty string.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public GetConfigurationResult As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal GetConfigurationResult As String)
            MyBase.New
            Me.GetConfigurationResult = GetConfigurationResult
        End Sub
    End Class
    
    ''' <summary>
    ''' Same shape as GetConfigurationRequest, but the body element is named DeletePos, so the
    ''' service tells the two operations apart by this name.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class DeletePosRequest
        
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="DeletePos", [Namespace]:="http://doorconfigurator.example/", Order:=0)>  _
        Public Body As Dormenia.DeletePosRequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As Dormenia.DeletePosRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Carries project and posid for DeletePos with the same element names and order as
    ''' GetConfigurationRequestBody, so both requests can be built from the same pair of values.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://doorconfigurator.example/")>  _
    Public Class DeletePosRequestBody
        
        ''' <summary>
        ''' As in the GetConfiguration body, a Nothing project is left out of the message rather
        ''' than sent empty.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public project As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public posid As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal project As String, ByVal posid As String)
            MyBase.New
            Me.project = project
            Me.posid = posid
        End Sub
    End Class
    
    ''' <summary>
    ''' Response wrapper for DeletePos. Its body element DeletePosResponse is read as the whole SOAP
    ''' body.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class DeletePosResponse
        
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="DeletePosResponse", [Namespace]:="http://doorconfigurator.example/", Order:=0)>  _
        Public Body As Dormenia.DeletePosResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As Dormenia.DeletePosResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://doorconfigurator.example/")>  _
    Public Class DeletePosResponseBody
        
        ''' <summary>
        ''' As with GetConfigurationResult, a missing element leaves this field Nothing after the
        ''' reply is read.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public DeletePosResult As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal DeletePosResult As String)
            MyBase.New
            Me.DeletePosResult = DeletePosResult
        End Sub
    End Class
    
    ''' <summary>
    ''' Request wrapper for GetStatus. Unlike the other two requests, its body sends only project
    ''' and no posid.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class GetStatusRequest
        
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="GetStatus", [Namespace]:="http://doorconfigurator.example/", Order:=0)>  _
        Public Body As Dormenia.GetStatusRequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As Dormenia.GetStatusRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://doorconfigurator.example/")>  _
    Public Class GetStatusRequestBody
        
        ''' <summary>
        ''' A Nothing project omits the element entirely, so the request then carries an empty
        ''' GetStatus element.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public project As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal project As String)
            MyBase.New
            Me.project = project
        End Sub
    End Class
    
    ''' <summary>
    ''' Response wrapper for GetStatus. Its body element is named GetStatusResponse.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class GetStatusResponse
        
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="GetStatusResponse", [Namespace]:="http://doorconfigurator.example/", Order:=0)>  _
        Public Body As Dormenia.GetStatusResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As Dormenia.GetStatusResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' The only body here whose result is a value type rather than a string, so it can never be
    ''' Nothing.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://doorconfigurator.example/")>  _
    Public Class GetStatusResponseBody
        
        ''' <summary>
        ''' EmitDefaultValue is not set here, so a status of 0 is still written when serializing.
        ''' When reading, a missing element leaves the field at 0, so a reply without a result looks
        ''' the same as status 0.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=0)>  _
        Public GetStatusResult As Integer
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Copies the status as given. Every Integer value, including 0 and negatives, is kept and
        ''' serialized unchanged.
        ''' </summary>
        Public Sub New(ByVal GetStatusResult As Integer)
            MyBase.New
            Me.GetStatusResult = GetStatusResult
        End Sub
    End Class
    
End Namespace
