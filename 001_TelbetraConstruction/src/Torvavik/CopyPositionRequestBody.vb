' Holds five string values as a data-contract request body in the AOPService namespace. The
' constructor arguments map one to one onto the fields with Order 0 to 4. Because every member
' sets EmitDefaultValue False, a field that is still Nothing is absent from the serialized
' message.
Imports Telbetra.Construction
Namespace Global.Torvavik
	
	<System.Runtime.Serialization.DataContractAttribute([Namespace]:="torvavik-wep.torvavik.de/AOPService"),  _
	 System.Diagnostics.DebuggerStepThroughAttribute(),  _
	 System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
	 System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
	Public Class CopyPositionRequestBody
		
		<System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
		Public strToken As String
		
		<System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
		Public strTranskey As String
		
		<System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=2)>  _
		Public strKASPos As String
		
		<System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=3)>  _
		Public strTranskeyNeu As String
		
		<System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=4)>  _
		Public strKASPosNeu As String
		
		''' <summary>
		''' Lets callers set fields one at a time; until a field is set it stays Nothing and is not
		''' serialized.
		''' </summary>
		Public Sub New()
			MyBase.New
		End Sub
		
		Public Sub New(ByVal strToken As String, ByVal strTranskey As String, ByVal strKASPos As String, ByVal strTranskeyNeu As String, ByVal strKASPosNeu As String)
			MyBase.New
			' The assignments follow the argument order, which is also the serialized Order.
			Me.strToken = strToken
			Me.strTranskey = strTranskey
			Me.strKASPos = strKASPos
			Me.strTranskeyNeu = strTranskeyNeu
			Me.strKASPosNeu = strKASPosNeu
		End Sub
	End Class
End Namespace
