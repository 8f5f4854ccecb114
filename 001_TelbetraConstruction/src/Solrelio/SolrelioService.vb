' Declares a SOAP contract with four operations, plus three enums its messages use. The operations
' carry XmlSerializerFormat, so WCF serializes them with XmlSerializer rather than
' DataContractSerializer, which is why the enums are marked with XmlEnum instead of EnumMember.
' SupportFaults makes fault details pass through XmlSerializer as well.
Imports Telbetra.Construction
Imports System.ServiceModel

Namespace Global.Solrelio

    ''' <summary>
    ''' XmlEnum("0") makes the XML text of Item0 the digit 0, so member names never appear on the
    ''' wire. Renaming a member leaves the protocol unchanged, while changing the attribute text
    ''' does not.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34234"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://ws.partner-two.example/")>  _
    Public Enum Din As Integer
        
        <System.Xml.Serialization.XmlEnumAttribute("0")>  _
        Item0 = 0
        
        <System.Xml.Serialization.XmlEnumAttribute("1")>  _
        Item1 = 1
    End Enum
    
    ''' <summary>
    ''' Each Action and ReplyAction pair names the request and response SOAP actions under the
    ''' service namespace. The service picks the operation by Action, so each string must match its
    ''' definition exactly.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute(Namespace:="http://ws.partner-two.example/", ConfigurationName:="Solrelio.SolrelioConfiguratorServiceEndpoint")>  _
    Public Interface SolrelioConfiguratorServiceEndpoint
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://ws.partner-two.example/SolrelioConfiguratorServiceEndpoint/SessionStatusRequest", ReplyAction:="http://ws.partner-two.example/SolrelioConfiguratorServiceEndpoint/SessionStatusResponse"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>  _
        Function SessionStatus(ByVal request As Solrelio.SessionStatusRequest) As <System.ServiceModel.MessageParameterAttribute(Name:="return")> Solrelio.SessionStatusResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://ws.partner-two.example/SolrelioConfiguratorServiceEndpoint/DeleteKonfigurationenRequest", ReplyAction:="http://ws.partner-two.example/SolrelioConfiguratorServiceEndpoint/DeleteKonfigurationenResponse"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>  _
        Function DeleteKonfigurationen(ByVal request As Solrelio.DeleteKonfigurationenRequest) As <System.ServiceModel.MessageParameterAttribute(Name:="return")> Solrelio.DeleteKonfigurationenResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://ws.partner-two.example/SolrelioConfiguratorServiceEndpoint/CopyKonfigurationPositionRequest", ReplyAction:="http://ws.partner-two.example/SolrelioConfiguratorServiceEndpoint/CopyKonfigurationPositionResponse"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>  _
        Function CopyKonfigurationPosition(ByVal request As Solrelio.CopyKonfigurationPositionRequest) As <System.ServiceModel.MessageParameterAttribute(Name:="return")> Solrelio.CopyKonfigurationPositionResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://ws.partner-two.example/SolrelioConfiguratorServiceEndpoint/GetKonfigurationenRequest", ReplyAction:="http://ws.partner-two.example/SolrelioConfiguratorServiceEndpoint/GetKonfigurationenResponse"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>  _
        Function GetKonfigurationen(ByVal request As Solrelio.GetKonfigurationenRequest) As <System.ServiceModel.MessageParameterAttribute(Name:="return")> Solrelio.GetKonfigurationenResponse
    End Interface
    
    ''' <summary>
    ''' Reading a Konstruktion value other than 0, 1 or 2 makes XmlSerializer throw
    ''' InvalidOperationException. If the service starts sending a new value, responses cannot be
    ''' read until a matching member is added here.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34234"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://ws.partner-two.example/")>  _
    Public Enum Konstruktion As Integer
        
        <System.Xml.Serialization.XmlEnumAttribute("0")>  _
        Item0 = 0
        
        <System.Xml.Serialization.XmlEnumAttribute("1")>  _
        Item1 = 1
        
        <System.Xml.Serialization.XmlEnumAttribute("2")>  _
        Item2 = 2
    End Enum
    
    ''' <summary>
    ''' Uses the same three-value scheme as Konstruktion: XML text 0 to 2 maps to Item0 to Item2,
    ''' and any other text fails deserialization.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34234"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://ws.partner-two.example/")>  _
    Public Enum Material As Integer
        
        <System.Xml.Serialization.XmlEnumAttribute("0")>  _
        Item0 = 0
        
        <System.Xml.Serialization.XmlEnumAttribute("1")>  _
        Item1 = 1
        
        <System.Xml.Serialization.XmlEnumAttribute("2")>  _
        Item2 = 2
    End Enum
    
End Namespace
