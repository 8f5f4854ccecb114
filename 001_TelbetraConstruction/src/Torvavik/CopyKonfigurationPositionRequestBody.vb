' Wraps three string values in a data-contract request body for the AOPService namespace. They are
' serialized in Order 0 to 2, and any field that is Nothing is left out.
Imports Telbetra.Construction
Namespace Global.Torvavik
	
	<System.Runtime.Serialization.DataContractAttribute([Namespace]:="torvavik-wep.torvavik.de/AOPService"),  _
	 System.Diagnostics.DebuggerStepThroughAttribute(),  _
	 System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
	 System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
	Public Class CopyKonfigurationPositionRequestBody
		
		<System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
		Public strToken As String
		
		<System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
		Public strTranskey As String
		
		<System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=2)>  _
		Public strTranskeyNeu As String
		
		''' <summary>
		''' Leaves all three fields Nothing, so serializing without setting any of them gives a body
		''' with no elements.
		''' </summary>
		Public Sub New()
			MyBase.New
		End Sub
		
		''' <summary>
		''' Argument order matches the Order values of the fields.
		''' </summary>
		Public Sub New(ByVal strToken As String, ByVal strTranskey As String, ByVal strTranskeyNeu As String)
			MyBase.New
			Me.strToken = strToken
			Me.strTranskey = strTranskey
			Me.strTranskeyNeu = strTranskeyNeu
		End Sub
	End Class
End Namespace
