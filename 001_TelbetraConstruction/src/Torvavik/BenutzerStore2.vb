' Extends the user-store record with two string fields, posnr and feldnr, serialized under the
' contract name BenutzerStore2. The data contract serializer writes the base members first and
' then these two, posnr ahead of feldnr because of its lower Order. Their setters follow the base
' pattern: a change is detected by reference comparison, stored, and announced through the
' inherited RaisePropertyChanged.
Imports Telbetra.Construction
Namespace Global.Torvavik

    <Global.System.Diagnostics.DebuggerStepThroughAttribute(), _
    Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"), _
    Global.System.Runtime.Serialization.DataContractAttribute(Name:="BenutzerStore2", [Namespace]:="aop-wep.service.example/AOPService"), _
    Global.System.SerializableAttribute()> _
    Public Class BenutzerStore2
        Inherits Torvavik.BenutzerStore

        <Global.System.Runtime.Serialization.OptionalFieldAttribute()> _
        Private posnrField As String

        <Global.System.Runtime.Serialization.OptionalFieldAttribute()> _
        Private feldnrField As String

        ''' <summary>
        ''' Without an Order value posnr sorts before feldnr, which has Order 1; EmitDefaultValue
        ''' False omits it while Nothing.
        ''' </summary>
        <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False)> _
        Public Property posnr() As String
            Get
                Return Me.posnrField
            End Get
            Set(value As String)
                ' A different string instance with the same text still raises the event.
                If (Object.ReferenceEquals(Me.posnrField, value) <> True) Then
                    Me.posnrField = value
                    Me.RaisePropertyChanged("posnr")
                End If
            End Set
        End Property

        <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=1)> _
        Public Property feldnr() As String
            Get
                Return Me.feldnrField
            End Get
            Set(value As String)
                If (Object.ReferenceEquals(Me.feldnrField, value) <> True) Then
                    Me.feldnrField = value
                    Me.RaisePropertyChanged("feldnr")
                End If
            End Set
        End Property

    End Class

End Namespace
