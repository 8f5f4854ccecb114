' Carries six string values as a data-contract request body in the AOPService namespace. The
' six-argument constructor fills them in the same sequence as their Order values, 0 to 5. A field
' left Nothing, as it is after the parameterless constructor, is left out of the serialized
' message instead of being sent empty.
Imports Telbetra.Construction
Namespace Global.Torvavik
	
	<System.Runtime.Serialization.DataContractAttribute([Namespace]:="torvavik-wep.torvavik.de/AOPService"),  _
	 System.Diagnostics.DebuggerStepThroughAttribute(),  _
	 System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
	 System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
	Public Class CopyDealerPositionRequestBody
		
		''' <summary>
		''' Order values, not declaration order, decide where each element appears, so changing one
		''' changes the message layout the receiving service sees.
		''' </summary>
		<System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
		Public strToken As String
		
		<System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
		Public strTranskey As String
		
		<System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=2)>  _
		Public strKASPos As String
		
		<System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=3)>  _
		Public strTokenNeu As String
		
		<System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=4)>  _
		Public strTranskeyNeu As String
		
		<System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=5)>  _
		Public strKASPosNeu As String
		
		Public Sub New()
			MyBase.New
		End Sub
		
		Public Sub New(ByVal strToken As String, ByVal strTranskey As String, ByVal strKASPos As String, ByVal strTokenNeu As String, ByVal strTranskeyNeu As String, ByVal strKASPosNeu As String)
			MyBase.New
			' Me is needed because each parameter shadows the field with the same name.
			Me.strToken = strToken
			Me.strTranskey = strTranskey
			Me.strKASPos = strKASPos
			Me.strTokenNeu = strTokenNeu
			Me.strTranskeyNeu = strTranskeyNeu
			Me.strKASPosNeu = strKASPosNeu
		End Sub
	End Class
End Namespace
