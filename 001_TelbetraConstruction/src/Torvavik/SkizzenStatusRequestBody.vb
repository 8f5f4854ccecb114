' Carries two strings and an integer as a data-contract request body in the AOPService namespace.
' It is filled by the three-argument constructor or one field at a time.
Imports Telbetra.Construction
Imports System.Runtime.Serialization

Namespace Global.Torvavik

    <System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"), _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced), _
     DataContractAttribute([Namespace]:="torvavik-wep.torvavik.de/AOPService")>
    Public Class SkizzenStatusRequestBody

        <DataMemberAttribute(EmitDefaultValue:=False, Order:=0)>
        Public strToken As String

        <DataMemberAttribute(EmitDefaultValue:=False, Order:=1)>
        Public strSessionToken As String

        ''' <summary>
        ''' Unlike the strings, this member keeps the default EmitDefaultValue, so iPos is always
        ''' serialized; after the parameterless constructor it is sent as 0.
        ''' </summary>
        <DataMemberAttribute(Order:=2)>
        Public iPos As Integer

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal strToken As String, ByVal strSessionToken As String, ByVal iPos As Integer)
            MyBase.New()
            Me.strToken = strToken
            Me.strSessionToken = strSessionToken
            Me.iPos = iPos
        End Sub
    End Class
End Namespace
