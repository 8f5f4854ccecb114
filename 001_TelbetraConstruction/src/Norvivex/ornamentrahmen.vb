' Carries two text fields, a Boolean, a guid string, a Long id and five nullable Long keys as
' data-contract members. Every setter follows one pattern: compare, then on a difference store the
' value and call the inherited RaisePropertyChanged with the property name. The nullable keys let
' a record hold no value at all, which a plain Long could only express as 0.
Imports Telbetra.Construction
Imports System.Runtime.Serialization

Namespace Global.Norvivex
<Serializable(), _
 DebuggerStepThrough(), _
 System.CodeDom.Compiler.GeneratedCode("System.Runtime.Serialization", "4.0.0.0"), _
 DataContract(Name:="ornamentrahmen", [Namespace]:="http://schemas.datacontract.org/2004/07/DataService.designerModel", IsReference:=True)> _
Partial Public Class ornamentrahmen
    Inherits EntityObject

#Region "member"
    <OptionalField()> Private bezeichnungField As String
    <OptionalField()> Private dateinameField As String
    <OptionalField()> Private faerbbarField As Boolean
    ''' <summary>
    ''' Starts as Nothing, and HasValue stays False until a value is assigned.
    ''' </summary>
    <OptionalField()> Private farbengrpid_aluField As Long?
    <OptionalField()> Private farbengrpid_kunststoffField As Long?
    <OptionalField()> Private guidField As String
    <OptionalField()> Private idField As Long
    ''' <summary>
    ''' Nullable here, so a model key that is never supplied stays Nothing instead of becoming 0.
    ''' </summary>
    <OptionalField()> Private modellidField As Long?
    <OptionalField()> Private texturgrpid_aluField As Long?
    <OptionalField()> Private texturgrpid_kunststoffField As Long?
#End Region

    ''' <summary>
    ''' Each DataMember is serialized under its property name. A nullable member left Nothing is
    ''' still written, as a nil element, because EmitDefaultValue is not turned off.
    ''' </summary>
    <DataMember()> _
    Public Property bezeichnung() As String
        Get
            Return Me.bezeichnungField
        End Get
        Set(ByVal value As String)
            ' Strings are compared by reference, so two distinct instances with equal text still
            ' count as different.
            If Not Object.ReferenceEquals(Me.bezeichnungField, value) Then
                Me.bezeichnungField = value
                Me.RaisePropertyChanged("bezeichnung")
            End If
        End Set
    End Property

    <DataMember()> _
    Public Property dateiname() As String
        Get
            Return Me.dateinameField
        End Get
        Set(ByVal value As String)
            If Not Object.ReferenceEquals(Me.dateinameField, value) Then
                Me.dateinameField = value
                Me.RaisePropertyChanged("dateiname")
            End If
        End Set
    End Property

    <DataMember()> _
    Public Property faerbbar() As Boolean
        Get
            Return Me.faerbbarField
        End Get
        Set(ByVal value As Boolean)
            ' Because Boolean.Equals is value-based, re-assigning the current flag value is a
            ' no-op.
            If Not Me.faerbbarField.Equals(value) Then
                Me.faerbbarField = value
                Me.RaisePropertyChanged("faerbbar")
            End If
        End Set
    End Property

    <DataMember()> _
    Public Property farbengrpid_alu() As Long?
        Get
            Return Me.farbengrpid_aluField
        End Get
        Set(ByVal value As Long?)
            ' Nullable(Of Long).Equals: with 12 stored, assigning 12 does nothing. Assigning
            ' Nothing clears the field and raises with "farbengrpid_alu", and a later Nothing
            ' assignment is then ignored.
            If Not Me.farbengrpid_aluField.Equals(value) Then
                Me.farbengrpid_aluField = value
                Me.RaisePropertyChanged("farbengrpid_alu")
            End If
        End Set
    End Property

    <DataMember()> _
    Public Property farbengrpid_kunststoff() As Long?
        Get
            Return Me.farbengrpid_kunststoffField
        End Get
        Set(ByVal value As Long?)
            If Not Me.farbengrpid_kunststoffField.Equals(value) Then
                Me.farbengrpid_kunststoffField = value
                Me.RaisePropertyChanged("farbengrpid_kunststoff")
            End If
        End Set
    End Property

    <DataMember()> _
    Public Property guid() As String
        Get
            Return Me.guidField
        End Get
        Set(ByVal value As String)
            If Not Object.ReferenceEquals(Me.guidField, value) Then
                Me.guidField = value
                Me.RaisePropertyChanged("guid")
            End If
        End Set
    End Property

    <DataMember()> _
    Public Property id() As Long
        Get
            Return Me.idField
        End Get
        Set(ByVal value As Long)
            ' The id is a plain Long, unlike the nullable keys, so it always has a value and
            ' starts at 0.
            If Not Me.idField.Equals(value) Then
                Me.idField = value
                Me.RaisePropertyChanged("id")
            End If
        End Set
    End Property

    <DataMember()> _
    Public Property modellid() As Long?
        Get
            Return Me.modellidField
        End Get
        Set(ByVal value As Long?)
            ' Nothing and 0 are different values here, so switching between them raises, which a
            ' non-nullable key could not express.
            If Not Me.modellidField.Equals(value) Then
                Me.modellidField = value
                Me.RaisePropertyChanged("modellid")
            End If
        End Set
    End Property

    <DataMember()> _
    Public Property texturgrpid_alu() As Long?
        Get
            Return Me.texturgrpid_aluField
        End Get
        Set(ByVal value As Long?)
            If Not Me.texturgrpid_aluField.Equals(value) Then
                Me.texturgrpid_aluField = value
                Me.RaisePropertyChanged("texturgrpid_alu")
            End If
        End Set
    End Property

    <DataMember()> _
    Public Property texturgrpid_kunststoff() As Long?
        Get
            Return Me.texturgrpid_kunststoffField
        End Get
        Set(ByVal value As Long?)
            ' The guard works as for the other keys, so unchanged values, including Nothing over
            ' Nothing, raise no call.
            If Not Me.texturgrpid_kunststoffField.Equals(value) Then
                Me.texturgrpid_kunststoffField = value
                Me.RaisePropertyChanged("texturgrpid_kunststoff")
            End If
        End Set
    End Property

End Class
End Namespace
