' Declares a WCF contract for four SOAP operations, each sending one request message object and
' receiving one response object. The service selects the operation by its Action string, so those
' strings must stay exactly as shown. ConfigurationName is the contract name that an endpoint in
' the application configuration must reference.
Imports Telbetra.Construction
Imports System.ServiceModel

Namespace Global.Dormenia
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute(Namespace:="http://partner-three.example/", ConfigurationName:="Dormenia.PsklaesSoap")>  _
    Public Interface PsklaesSoap
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://partner-three.example/GetConfiguration", ReplyAction:="*")>  _
        Function GetConfiguration(ByVal request As Dormenia.GetConfigurationRequest) As Dormenia.GetConfigurationResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://partner-three.example/DeletePos", ReplyAction:="*")>  _
        Function DeletePos(ByVal request As Dormenia.DeletePosRequest) As Dormenia.DeletePosResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://partner-three.example/GetStatus", ReplyAction:="*")>  _
        Function GetStatus(ByVal request As Dormenia.GetStatusRequest) As Dormenia.GetStatusResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://partner-three.example/CopyPos", ReplyAction:="*")>  _
        Function CopyPos(ByVal request As Dormenia.CopyPosRequest) As Dormenia.CopyPosResponse
    End Interface
    
End Namespace
