' Holds four string values as a data-contract request body in the AOPService namespace. They can
' be set one field at a time after the parameterless constructor, or all together through the
' four-argument one. Null fields are left out of the serialized message, and the others appear in
' Order 0 to 3.
Imports Telbetra.Construction
Namespace Global.Torvavik
	
	<System.Runtime.Serialization.DataContractAttribute([Namespace]:="torvavik-wep.torvavik.de/AOPService"),  _
	 System.Diagnostics.DebuggerStepThroughAttribute(),  _
	 System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
	 System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
	Public Class CopyDealerKonfigurationPositionRequestBody
		
		''' <summary>
		''' Order fixes where this element sits in the message, and EmitDefaultValue False drops it
		''' while the field is Nothing.
		''' </summary>
		<System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
		Public strToken As String
		
		<System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
		Public strTranskey As String
		
		<System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=2)>  _
		Public strTokenNeu As String
		
		<System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=3)>  _
		Public strTranskeyNeu As String
		
		Public Sub New()
			MyBase.New
		End Sub
		
		Public Sub New(ByVal strToken As String, ByVal strTranskey As String, ByVal strTokenNeu As String, ByVal strTranskeyNeu As String)
			MyBase.New
			Me.strToken = strToken
			Me.strTranskey = strTranskey
			Me.strTokenNeu = strTokenNeu
			Me.strTranskeyNeu = strTranskeyNeu
		End Sub
	End Class
End Namespace
