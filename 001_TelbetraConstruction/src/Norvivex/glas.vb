' Models a glass entity as a flat data contract made of text fields, Long keys, Integer measures,
' a nullable web sort value and many Boolean flags. Values arrive either from code or from a
' contract serializer, which assigns through these same setters. Both routes share one rule: a
' field is overwritten, and RaisePropertyChanged is called with the property's name, only when the
' incoming value differs from the stored one. The properties hold no other logic and do not read
' one another, so they may be set in any order.
Imports Telbetra.Construction
Imports System.Runtime.Serialization

Namespace Global.Norvivex
<Serializable(), _
 DebuggerStepThrough(), _
 System.CodeDom.Compiler.GeneratedCode("System.Runtime.Serialization", "4.0.0.0"), _
 DataContract(Name:="glas", [Namespace]:="http://schemas.datacontract.org/2004/07/DataService.designerModel", IsReference:=True)> _
Partial Public Class glas
    Inherits EntityObject

#Region "member"
    ''' <summary>
    ''' OptionalField leaves the field at its default when a formatter stream lacks it. Fields can
    ''' therefore be added without breaking the reading of streams written without them.
    ''' </summary>
    <OptionalField()> Private as400idField As String
    ''' <summary>
    ''' Boolean fields start False, so a flag that was never assigned cannot be told apart from one
    ''' explicitly set to False.
    ''' </summary>
    <OptionalField()> Private beschichtetField As Boolean
    <OptionalField()> Private bezeichnungField As String
    <OptionalField()> Private bleiornamentikField As Boolean
    <OptionalField()> Private bleiverglasungField As Boolean
    <OptionalField()> Private dateinameField As String
    <OptionalField()> Private facettenField As Boolean
    <OptionalField()> Private faerbbarField As Boolean
    <OptionalField()> Private fusingField As Boolean
    ''' <summary>
    ''' Plain Long with a default of 0. Nothing here restricts its range, so any Long value is
    ''' stored as given.
    ''' </summary>
    <OptionalField()> Private glastypField As Long
    <OptionalField()> Private guidField As String
    <OptionalField()> Private idField As Long
    <OptionalField()> Private internal_bezeichnungField As String
    <OptionalField()> Private klebtechnikField As Boolean
    <OptionalField()> Private kzwaermeschutzField As Boolean
    <OptionalField()> Private ledField As Boolean
    <OptionalField()> Private memoField As String
    <OptionalField()> Private mitteField As Boolean
    ''' <summary>
    ''' This Long cannot be absent: a record whose key was never assigned reads 0.
    ''' </summary>
    <OptionalField()> Private modellidField As Long
    <OptionalField()> Private positionField As Integer
    <OptionalField()> Private previewguidField As String
    ''' <summary>
    ''' The only nullable field in this class; it starts as Nothing rather than 0.
    ''' </summary>
    <OptionalField()> Private sort_webField As Int32?
    ''' <summary>
    ''' No bounds check is made, so negative or zero values are stored as given.
    ''' </summary>
    <OptionalField()> Private staerkeField As Integer
    <OptionalField()> Private tiffanyField As Boolean
    <OptionalField()> Private woelbglasField As Boolean
#End Region

    ''' <summary>
    ''' A DataMember without Order is written after base-class members, in alphabetical order. The
    ''' declaration order in this file therefore does not affect the serialized layout.
    ''' </summary>
    <DataMember()> _
    Public Property as400id() As String
        Get
            Return Me.as400idField
        End Get
        Set(ByVal value As String)
            ' This is an identity comparison, so an equal but distinct string instance passes the
            ' test and triggers both a store and a RaisePropertyChanged call.
            If Not Object.ReferenceEquals(Me.as400idField, value) Then
                Me.as400idField = value
                ' The name passed here is a literal. Renaming the property without also changing
                ' this string would report a name that no longer exists.
                Me.RaisePropertyChanged("as400id")
            End If
        End Set
    End Property

    <DataMember()> _
    Public Property beschichtet() As Boolean
        Get
            Return Me.beschichtetField
        End Get
        Set(ByVal value As Boolean)
            ' Boolean.Equals is value-based: setting True twice raises only on the first call.
            If Not Me.beschichtetField.Equals(value) Then
                Me.beschichtetField = value
                Me.RaisePropertyChanged("beschichtet")
            End If
        End Set
    End Property

    <DataMember()> _
    Public Property bezeichnung() As String
        Get
            Return Me.bezeichnungField
        End Get
        Set(ByVal value As String)
            ' Assigning Nothing while a string is stored counts as a change and clears the field.
            If Not Object.ReferenceEquals(Me.bezeichnungField, value) Then
                Me.bezeichnungField = value
                Me.RaisePropertyChanged("bezeichnung")
            End If
        End Set
    End Property

    <DataMember()> _
    Public Property bleiornamentik() As Boolean
        Get
            Return Me.bleiornamentikField
        End Get
        Set(ByVal value As Boolean)
            If Not Me.bleiornamentikField.Equals(value) Then
                Me.bleiornamentikField = value
                Me.RaisePropertyChanged("bleiornamentik")
            End If
        End Set
    End Property

    <DataMember()> _
    Public Property bleiverglasung() As Boolean
        Get
            Return Me.bleiverglasungField
        End Get
        Set(ByVal value As Boolean)
            If Not Me.bleiverglasungField.Equals(value) Then
                Me.bleiverglasungField = value
                Me.RaisePropertyChanged("bleiverglasung")
            End If
        End Set
    End Property

    <DataMember()> _
    Public Property dateiname() As String
        Get
            Return Me.dateinameField
        End Get
        Set(ByVal value As String)
            ' The field is written before RaisePropertyChanged is called, so anything reacting to
            ' that call reads the new value through the getter.
            If Not Object.ReferenceEquals(Me.dateinameField, value) Then
                Me.dateinameField = value
                Me.RaisePropertyChanged("dateiname")
            End If
        End Set
    End Property

    <DataMember()> _
    Public Property facetten() As Boolean
        Get
            Return Me.facettenField
        End Get
        Set(ByVal value As Boolean)
            If Not Me.facettenField.Equals(value) Then
                Me.facettenField = value
                Me.RaisePropertyChanged("facetten")
            End If
        End Set
    End Property

    <DataMember()> _
    Public Property faerbbar() As Boolean
        Get
            Return Me.faerbbarField
        End Get
        Set(ByVal value As Boolean)
            If Not Me.faerbbarField.Equals(value) Then
                Me.faerbbarField = value
                Me.RaisePropertyChanged("faerbbar")
            End If
        End Set
    End Property

    <DataMember()> _
    Public Property fusing() As Boolean
        Get
            Return Me.fusingField
        End Get
        Set(ByVal value As Boolean)
            If Not Me.fusingField.Equals(value) Then
                Me.fusingField = value
                Me.RaisePropertyChanged("fusing")
            End If
        End Set
    End Property

    <DataMember()> _
    Public Property glastyp() As Long
        Get
            Return Me.glastypField
        End Get
        Set(ByVal value As Long)
            ' Example: with 3 stored, assigning 3 leaves everything untouched, while assigning 4
            ' stores 4 and then raises with "glastyp".
            If Not Me.glastypField.Equals(value) Then
                Me.glastypField = value
                Me.RaisePropertyChanged("glastyp")
            End If
        End Set
    End Property

    <DataMember()> _
    Public Property guid() As String
        Get
            Return Me.guidField
        End Get
        Set(ByVal value As String)
            ' guid is kept as an ordinary String with no format check, so any text, or Nothing, is
            ' accepted.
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
            ' Compared with Long.Equals, so re-assigning the same id during a refresh causes no
            ' RaisePropertyChanged call.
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
                Me.RaisePropertyChanged("internal_bezeichnung")
            End If
        End Set
    End Property

    <DataMember()> _
    Public Property klebtechnik() As Boolean
        Get
            Return Me.klebtechnikField
        End Get
        Set(ByVal value As Boolean)
            If Not Me.klebtechnikField.Equals(value) Then
                Me.klebtechnikField = value
                Me.RaisePropertyChanged("klebtechnik")
            End If
        End Set
    End Property

    <DataMember()> _
    Public Property kzwaermeschutz() As Boolean
        Get
            Return Me.kzwaermeschutzField
        End Get
        Set(ByVal value As Boolean)
            If Not Me.kzwaermeschutzField.Equals(value) Then
                Me.kzwaermeschutzField = value
                Me.RaisePropertyChanged("kzwaermeschutz")
            End If
        End Set
    End Property

    <DataMember()> _
    Public Property led() As Boolean
        Get
            Return Me.ledField
        End Get
        Set(ByVal value As Boolean)
            ' Toggling False to True and back again raises twice, once for each actual change.
            If Not Me.ledField.Equals(value) Then
                Me.ledField = value
                Me.RaisePropertyChanged("led")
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
    Public Property mitte() As Boolean
        Get
            Return Me.mitteField
        End Get
        Set(ByVal value As Boolean)
            If Not Me.mitteField.Equals(value) Then
                Me.mitteField = value
                Me.RaisePropertyChanged("mitte")
            End If
        End Set
    End Property

    <DataMember()> _
    Public Property modellid() As Long
        Get
            Return Me.modellidField
        End Get
        Set(ByVal value As Long)
            ' An unchanged modellid stays silent. Code that copies every value from another
            ' instance therefore triggers calls only for members that actually differ.
            If Not Me.modellidField.Equals(value) Then
                Me.modellidField = value
                Me.RaisePropertyChanged("modellid")
            End If
        End Set
    End Property

    <DataMember()> _
    Public Property position() As Integer
        Get
            Return Me.positionField
        End Get
        Set(ByVal value As Integer)
            ' Integer.Equals comparison. Position 0 is the default, so an unset position and an
            ' explicit 0 look alike.
            If Not Me.positionField.Equals(value) Then
                Me.positionField = value
                Me.RaisePropertyChanged("position")
            End If
        End Set
    End Property

    <DataMember()> _
    Public Property previewguid() As String
        Get
            Return Me.previewguidField
        End Get
        Set(ByVal value As String)
            ' previewguid is independent of guid; neither setter reads or updates the other.
            If Not Object.ReferenceEquals(Me.previewguidField, value) Then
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
            ' Nullable comparison: 5 over Nothing raises and Nothing over 5 raises, but 5 over 5,
            ' or Nothing over Nothing, does not.
            If Not Me.sort_webField.Equals(value) Then
                Me.sort_webField = value
                Me.RaisePropertyChanged("sort_web")
            End If
        End Set
    End Property

    <DataMember()> _
    Public Property staerke() As Integer
        Get
            Return Me.staerkeField
        End Get
        Set(ByVal value As Integer)
            ' The value is stored as given; neither unit nor range is checked.
            If Not Me.staerkeField.Equals(value) Then
                Me.staerkeField = value
                Me.RaisePropertyChanged("staerke")
            End If
        End Set
    End Property

    <DataMember()> _
    Public Property tiffany() As Boolean
        Get
            Return Me.tiffanyField
        End Get
        Set(ByVal value As Boolean)
            If Not Me.tiffanyField.Equals(value) Then
                Me.tiffanyField = value
                Me.RaisePropertyChanged("tiffany")
            End If
        End Set
    End Property

    <DataMember()> _
    Public Property woelbglas() As Boolean
        Get
            Return Me.woelbglasField
        End Get
        Set(ByVal value As Boolean)
            ' Like every setter in this class, the call below runs after the field update and only
            ' on an actual change.
            If Not Me.woelbglasField.Equals(value) Then
                Me.woelbglasField = value
                Me.RaisePropertyChanged("woelbglas")
            End If
        End Set
    End Property

End Class
End Namespace
