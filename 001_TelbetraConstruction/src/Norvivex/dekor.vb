Imports Telbetra.Construction
Imports System.Runtime.Serialization

Namespace Global.Norvivex
<Serializable(), _
 DebuggerStepThrough(), _
 System.CodeDom.Compiler.GeneratedCode("System.Runtime.Serialization", "4.0.0.0"), _
 DataContract(Name:="dekor", [Namespace]:="http://schemas.datacontract.org/2004/07/DataService.designerModel", IsReference:=True)> _
Partial Public Class dekor
    Inherits EntityObject

#Region "member"
    ''' <summary>
    ''' The pattern matches the other contracts: optional fields, wire names equal to the property
    ''' names, and IsReference sharing. A member missing from a message leaves Nothing, or 0 for id.
    ''' </summary>
    <OptionalField()> Private as400idField As String
    <OptionalField()> Private bezeichnungField As String
    <OptionalField()> Private dateinameField As String
    <OptionalField()> Private guidField As String
    <OptionalField()> Private idField As Long
    <OptionalField()> Private internal_bezeichnungField As String
    <OptionalField()> Private memoField As String
    <OptionalField()> Private previewguidField As String
    ''' <summary>
    ''' This is nullable, so a dekor without a web sort position stays Nothing rather than sorting
    ''' as 0.
    ''' </summary>
    <OptionalField()> Private sort_webField As Int32?
#End Region

    ''' <summary>
    ''' Because DataMember sits on the properties rather than the fields, the serializer reads and
    ''' writes through these accessors, so filling an instance from a message runs each setter and
    ''' can raise change notifications as it goes.
    ''' </summary>
    <DataMember()> _
    Public Property as400id() As String
        Get
            Return Me.as400idField
        End Get
        Set(ByVal value As String)
            ' Strings are compared by reference. An equal value in another instance still counts
            ' as a change and is reported.
            If Not Object.ReferenceEquals(Me.as400idField, value) Then
                Me.as400idField = value
                ' The field is assigned before the notification, so a handler that reads as400id
                ' back already sees the new value; the literal name passed here must be kept equal
                ' to the property name if either is renamed.
                Me.RaisePropertyChanged("as400id")
            End If
        End Set
    End Property

    <DataMember()> _
    Public Property bezeichnung() As String
        Get
            Return Me.bezeichnungField
        End Get
        Set(ByVal value As String)
            ' Under the reference check, assigning Nothing while the field is already Nothing is
            ' the same reference and raises nothing, whereas replacing Nothing with an empty
            ' string is a change and is reported.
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
            ' The setter stores the text as given, with no trimming, path checks or case folding,
            ' so whatever a caller or message supplies is what later reads return.
            If Not Object.ReferenceEquals(Me.dateinameField, value) Then
                Me.dateinameField = value
                Me.RaisePropertyChanged("dateiname")
            End If
        End Set
    End Property

    <DataMember()> _
    Public Property guid() As String
        Get
            Return Me.guidField
        End Get
        Set(ByVal value As String)
            ' guid is kept as plain text, not a parsed System.Guid, so the same identifier written
            ' with different letter case counts as a different value.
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
            ' The Long comparison is by value, so setting the same id again raises nothing.
            If Not Me.idField.Equals(value) Then
                Me.idField = value
                Me.RaisePropertyChanged("id")
            End If
        End Set
    End Property

    <DataMember()> _
    Public Property internal_bezeichnung() As String
        Get
            Return Me.internal_bezeichnungField
        End Get
        Set(ByVal value As String)
            If Not Object.ReferenceEquals(Me.internal_bezeichnungField, value) Then
                Me.internal_bezeichnungField = value
                ' Each setter notifies only its own property name; internal_bezeichnung and
                ' bezeichnung are independent, and changing one never touches or reports the
                ' other.
                Me.RaisePropertyChanged("internal_bezeichnung")
            End If
        End Set
    End Property

    <DataMember()> _
    Public Property memo() As String
        Get
            Return Me.memoField
        End Get
        Set(ByVal value As String)
            If Not Object.ReferenceEquals(Me.memoField, value) Then
                Me.memoField = value
                Me.RaisePropertyChanged("memo")
            End If
        End Set
    End Property

    <DataMember()> _
    Public Property previewguid() As String
        Get
            Return Me.previewguidField
        End Get
        Set(ByVal value As String)
            If Not Object.ReferenceEquals(Me.previewguidField, value) Then
                ' previewguid is likewise separate from guid, so updating a preview reference
                ' leaves the main guid and its listeners alone.
                Me.previewguidField = value
                Me.RaisePropertyChanged("previewguid")
            End If
        End Set
    End Property

    <DataMember()> _
    Public Property sort_web() As Int32?
        Get
            Return Me.sort_webField
        End Get
        Set(ByVal value As Int32?)
            ' Nullable Equals compares presence and value together: Nothing to Nothing raises
            ' nothing and 5 to 5 raises nothing, but Nothing to 0 or 0 to Nothing raises, because
            ' an absent position is distinct from position 0.
            If Not Me.sort_webField.Equals(value) Then
                Me.sort_webField = value
                Me.RaisePropertyChanged("sort_web")
            End If
        End Set
    End Property

End Class
End Namespace
