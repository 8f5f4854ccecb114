' Defines the SOAP message types for a CopyPos operation and a client that calls four service
' operations over a WCF channel. Each operation has two entry points. The message form takes a
' complete request object and passes it straight to the channel. The string form builds the
' request body from plain arguments and calls the message form through the PsklaesSoap interface.
' It then returns the one result field of the response body. Request and response wrappers hold
' only a Body member, and that body is a data contract whose fields are sent in a fixed order.
Imports Telbetra.Construction
Imports System.Runtime.Serialization
Imports System.ServiceModel

Namespace Global.Dormenia
    
    ''' <summary>
    ''' With IsWrapped set to false, no operation wrapper element is added. The Body member becomes
    ''' the SOAP body content directly.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class CopyPosRequest
        
        ''' <summary>
        ''' The element name and namespace here must match what the service expects for this
        ''' operation. If they do not, the server cannot match the body to CopyPos.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://doorconfigurator.example/", Name:="CopyPos", Order:=0)>  _
        Public Body As Dormenia.CopyPosRequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As Dormenia.CopyPosRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://doorconfigurator.example/")>  _
    Public Class CopyPosRequestBody
        
        ''' <summary>
        ''' With EmitDefaultValue false, a field left as Nothing is left out of the XML rather than
        ''' sent as an empty or nil element. Order values 0 to 3 fix the element sequence, and the
        ''' service schema relies on that sequence.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public sproject As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public sposid As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=2)>  _
        Public dproject As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=3)>  _
        Public dposid As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Fills all four fields in one step, matching what the string overload of CopyPos in the
        ''' client does field by field.
        ''' </summary>
        Public Sub New(ByVal sproject As String, ByVal sposid As String, ByVal dproject As String, ByVal dposid As String)
            MyBase.New
            Me.sproject = sproject
            Me.sposid = sposid
            Me.dproject = dproject
            Me.dposid = dposid
        End Sub
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class CopyPosResponse
        
        ''' <summary>
        ''' The reply body is read from the element with this name and namespace. A reply using a
        ''' different element name is not mapped into Body.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://doorconfigurator.example/", Name:="CopyPosResponse", Order:=0)>  _
        Public Body As Dormenia.CopyPosResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As Dormenia.CopyPosResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://doorconfigurator.example/")>  _
    Public Class CopyPosResponseBody
        
        ''' <summary>
        ''' If the reply omits this element, the field stays Nothing after deserialization, and the
        ''' string form of CopyPos returns Nothing.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public CopyPosResult As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal CopyPosResult As String)
            MyBase.New
            Me.CopyPosResult = CopyPosResult
        End Sub
    End Class
    
    ''' <summary>
    ''' The client's constructors differ only in how ClientBase finds the endpoint. Operation calls
    ''' go through MyBase.Channel, which ClientBase creates for the PsklaesSoap contract.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Class PsklaesSoapClient
        Inherits System.ServiceModel.ClientBase(Of Dormenia.PsklaesSoap)
        Implements Dormenia.PsklaesSoap
        
        ''' <summary>
        ''' Uses the endpoint configuration that the application config defines for this contract.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub
        
        ''' <summary>
        ''' The remoteAddress argument overrides the address in the named endpoint configuration,
        ''' while binding settings still come from config.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Supplies the binding and address in code, so no endpoint entry in the application config
        ''' is needed.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function GetConfiguration(ByVal request As Dormenia.GetConfigurationRequest) As Dormenia.GetConfigurationResponse Implements Dormenia.PsklaesSoap.GetConfiguration
            Return MyBase.Channel.GetConfiguration(request)
        End Function
        
        ''' <summary>
        ''' The request body takes project and posid unchanged. The call is made through CType(Me,
        ''' PsklaesSoap), which routes it to the message form above, and only the result string is
        ''' returned.
        ''' </summary>
        Public Function GetConfiguration(ByVal project As String, ByVal posid As String) As String
            Dim inValue As Dormenia.GetConfigurationRequest = New Dormenia.GetConfigurationRequest()
            inValue.Body = New Dormenia.GetConfigurationRequestBody()
            inValue.Body.project = project
            inValue.Body.posid = posid
            ' Casting to the interface selects the interface implementation instead of this string
            ' overload. That matters because both members share the name GetConfiguration.
            Dim retVal As Dormenia.GetConfigurationResponse = CType(Me,Dormenia.PsklaesSoap).GetConfiguration(inValue)
            Return retVal.Body.GetConfigurationResult
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function DeletePos(ByVal request As Dormenia.DeletePosRequest) As Dormenia.DeletePosResponse Implements Dormenia.PsklaesSoap.DeletePos
            Return MyBase.Channel.DeletePos(request)
        End Function
        
        ''' <summary>
        ''' Follows the same steps as GetConfiguration: build the body, call the message form
        ''' through the interface, and return DeletePosResult.
        ''' </summary>
        Public Function DeletePos(ByVal project As String, ByVal posid As String) As String
            Dim inValue As Dormenia.DeletePosRequest = New Dormenia.DeletePosRequest()
            inValue.Body = New Dormenia.DeletePosRequestBody()
            inValue.Body.project = project
            inValue.Body.posid = posid
            Dim retVal As Dormenia.DeletePosResponse = CType(Me,Dormenia.PsklaesSoap).DeletePos(inValue)
            Return retVal.Body.DeletePosResult
        End Function
        
        ''' <summary>
        ''' This member has a different name from the interface member it implements, GetStatus.
        ''' Code calling the class directly must use this name, while calls made through the
        ''' interface still arrive here.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function Dormenia_PsklaesSoap_GetStatus(ByVal request As Dormenia.GetStatusRequest) As Dormenia.GetStatusResponse Implements Dormenia.PsklaesSoap.GetStatus
            Return MyBase.Channel.GetStatus(request)
        End Function
        
        ''' <summary>
        ''' This form returns the Integer GetStatusResult directly. Only project is sent, because
        ''' the GetStatus request body carries no posid here.
        ''' </summary>
        Public Function GetStatus(ByVal project As String) As Integer
            Dim inValue As Dormenia.GetStatusRequest = New Dormenia.GetStatusRequest()
            inValue.Body = New Dormenia.GetStatusRequestBody()
            inValue.Body.project = project
            Dim retVal As Dormenia.GetStatusResponse = CType(Me,Dormenia.PsklaesSoap).GetStatus(inValue)
            Return retVal.Body.GetStatusResult
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function CopyPos(ByVal request As Dormenia.CopyPosRequest) As Dormenia.CopyPosResponse Implements Dormenia.PsklaesSoap.CopyPos
            Return MyBase.Channel.CopyPos(request)
        End Function
        
        ''' <summary>
        ''' The four arguments go into the body fields with the same names. The body serializes them
        ''' in Order 0 to 3: sproject, sposid, dproject, dposid.
        ''' </summary>
        Public Function CopyPos(ByVal sproject As String, ByVal sposid As String, ByVal dproject As String, ByVal dposid As String) As String
            Dim inValue As Dormenia.CopyPosRequest = New Dormenia.CopyPosRequest()
            inValue.Body = New Dormenia.CopyPosRequestBody()
            inValue.Body.sproject = sproject
            inValue.Body.sposid = sposid
            inValue.Body.dproject = dproject
            inValue.Body.dposid = dposid
            ' As in the other string overloads, the interface cast sends the call to the message
            ' form of CopyPos, which forwards it to the channel.
            Dim retVal As Dormenia.CopyPosResponse = CType(Me,Dormenia.PsklaesSoap).CopyPos(inValue)
            Return retVal.Body.CopyPosResult
        End Function
    End Class
End Namespace
