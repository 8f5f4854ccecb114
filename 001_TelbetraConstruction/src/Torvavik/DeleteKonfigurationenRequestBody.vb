' Carries two string values as a data-contract request body in the AOPService namespace,
' serialized in Order 0 and 1.
Imports Telbetra.Construction
Imports System.Runtime.Serialization

Namespace Global.Torvavik

    <System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"), _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced), _
     DataContractAttribute([Namespace]:="torvavik-wep.torvavik.de/AOPService")>
    Public Class DeleteKonfigurationenRequestBody

        ''' <summary>
        ''' EmitDefaultValue False means a Nothing value is skipped, so this body can serialize with
        ''' no elements at all.
        ''' </summary>
        <DataMemberAttribute(EmitDefaultValue:=False, Order:=0)>
        Public strToken As String

        <DataMemberAttribute(EmitDefaultValue:=False, Order:=1)>
        Public strTranskey As String

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal strToken As String, ByVal strTranskey As String)
            MyBase.New()
            Me.strToken = strToken
            Me.strTranskey = strTranskey
        End Sub
    End Class
End Namespace
