' Extends the user-store record with one optional string, pos, serialized under the contract name
' BenutzerStoreAllgemein after all base members. Its setter stores the value and raises
' PropertyChanged only when a different string instance is assigned.
Imports Telbetra.Construction
Namespace Global.Torvavik

    <Global.System.Diagnostics.DebuggerStepThroughAttribute(), _
    Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"), _
    Global.System.Runtime.Serialization.DataContractAttribute(Name:="BenutzerStoreAllgemein", [Namespace]:="aop-wep.service.example/AOPService"), _
    Global.System.SerializableAttribute()> _
    Public Class BenutzerStoreAllgemein
        Inherits Torvavik.BenutzerStore

        <Global.System.Runtime.Serialization.OptionalFieldAttribute()> _
        Private posField As String

        ''' <summary>
        ''' Omitted from the serialized output while pos is Nothing.
        ''' </summary>
        <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False)> _
        Public Property pos() As String
            Get
                Return Me.posField
            End Get
            Set(value As String)
                If (Object.ReferenceEquals(Me.posField, value) <> True) Then
                    Me.posField = value
                    Me.RaisePropertyChanged("pos")
                End If
            End Set
        End Property

    End Class

End Namespace
