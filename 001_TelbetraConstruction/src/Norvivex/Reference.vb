' Defines the data-contract classes zubehoer, aufsatzvariante, kundenpreis, dokumente, haendler,
' profilhersteller and kunden_katalog, each deriving from EntityObject, plus ComplexObject, which
' derives from StructuralObject and only declares known types. Every entity keeps one private
' backing field per value and exposes it through a DataMember property. The setter compares the
' old and new value, stores the new one, then calls the inherited RaisePropertyChanged with the
' property's name. Strings are compared by reference, and value types and nullables with Equals,
' and that comparison alone decides when a notification fires. DataContractSerializer reads and
' writes through these properties, while formatters driven by the Serializable attribute work on
' the OptionalField-marked fields directly.
Imports Telbetra.Construction
Namespace Global.Norvivex
    
    ''' <summary>
    ''' The contract Name and Namespace set here, not the class name, are what
    ''' DataContractSerializer matches on the wire, so renaming the class leaves the wire format as
    ''' it is while changing Name or Namespace does not; all seven entity classes here share one
    ''' namespace. IsReference:=true makes the serializer write an id for each instance and a
    ''' reference for repeat occurrences, so one zubehoer reached twice in a graph comes back as a
    ''' single shared object and cycles do not recurse. DebuggerStepThrough makes the debugger pass
    ''' over these accessors when stepping.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="zubehoer", [Namespace]:="http://schemas.datacontract.org/2004/07/DataService.designerModel", IsReference:=true)>  _
    Public Class zubehoer
        Inherits EntityObject
        
        ''' <summary>
        ''' OptionalField matters only to field-based formatters used through Serializable: reading
        ''' a stream written without this field does not throw, and the field keeps its default,
        ''' Nothing for this string. DataContractSerializer ignores it and goes through the
        ''' DataMember properties instead, where a missing element likewise leaves the default in
        ''' place.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private abhaengige_mehrpreiseField As String
        
        ''' <summary>
        ''' Holds as400id exactly as assigned; no trimming, format check or length limit is applied
        ''' anywhere in the class, so whatever the caller or the deserializer supplies is kept
        ''' verbatim.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private as400idField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private beschreibungField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private bezeichnungField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private breiteField As Integer
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private dateinameField As String
        
        ''' <summary>
        ''' drehbar, faerbbar, pz and schraeg are plain Booleans defaulting to False; there is no
        ''' third state, so an unset flag and an explicit False cannot be told apart, unlike the
        ''' nullable aktiv flags in other classes here.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private drehbarField As Boolean
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private faerbbarField As Boolean
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private gruppeField As Integer
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private guidField As String
        
        ''' <summary>
        ''' height and hoehe are likewise independent integers defaulting to 0; neither property
        ''' reads or updates the other, and no range check stops negative values.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private heightField As Integer
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private hoeheField As Integer
        
        ''' <summary>
        ''' id is a Long, so an instance never assigned an id reports 0 rather than Nothing; through
        ''' this class alone an unset id and a stored 0 look the same.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private idField As Long
        
        ''' <summary>
        ''' modellid is stored only as a number; the class keeps no object link for it and does not
        ''' check that it refers to anything.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private modellidField As Long
        
        ''' <summary>
        ''' modellminweight is an Integer, so fractional values cannot be held, and 0 is both the
        ''' default and an assignable value, so the two are indistinguishable here.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private modellminweightField As Integer
        
        ''' <summary>
        ''' position_x and position_y are two independent Integer coordinates, each with its own
        ''' notification, so moving an item on both axes raises two property-changed calls, one per
        ''' name, in the order the caller assigns them.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private position_xField As Integer
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private position_yField As Integer
        
        ''' <summary>
        ''' positiononelement is Nullable(Of Integer), unlike the coordinates above: Nothing means
        ''' no value and stays distinct from 0, and the serializer carries that absence through.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private positiononelementField As System.Nullable(Of Integer)
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private pzField As Boolean
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private schraegField As Boolean
        
        ''' <summary>
        ''' sort_web is nullable too, so an item can have no sort_web value at all; Nothing versus 0
        ''' survives both the setter comparison and serialization.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private sort_webField As System.Nullable(Of Integer)
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private widthField As Integer
        
        ''' <summary>
        ''' DataMember with no arguments gives the element the property's own name, marks it not
        ''' required and leaves ordering to DataContractSerializer's default, which writes members
        ''' in ordinal name order after those of base contracts; an incoming message that omits this
        ''' element leaves the field unchanged rather than failing.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property abhaengige_mehrpreise() As String
            Get
                Return Me.abhaengige_mehrpreiseField
            End Get
            Set
                ' Strings are compared by reference, not content. When both are Nothing the result
                ' is True and nothing happens, and going from Nothing to a string raises.
                ' Assigning the same literal twice hits the same interned instance and is skipped,
                ' while text built at run time, for example by concatenation, is a new instance
                ' and raises a notification even when its characters equal the stored ones.
                If (Object.ReferenceEquals(Me.abhaengige_mehrpreiseField, value) <> true) Then
                    ' The field is written before the notification, so any handler that reads
                    ' abhaengige_mehrpreise back during the call already sees the new value.
                    Me.abhaengige_mehrpreiseField = value
                    ' The literal passed must match the property name exactly; it is not derived
                    ' from the member, so renaming the property without editing this string would
                    ' send the old name to the inherited RaisePropertyChanged.
                    Me.RaisePropertyChanged("abhaengige_mehrpreise")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property as400id() As String
            Get
                Return Me.as400idField
            End Get
            Set
                If (Object.ReferenceEquals(Me.as400idField, value) <> true) Then
                    Me.as400idField = value
                    Me.RaisePropertyChanged("as400id")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property beschreibung() As String
            Get
                Return Me.beschreibungField
            End Get
            Set
                If (Object.ReferenceEquals(Me.beschreibungField, value) <> true) Then
                    Me.beschreibungField = value
                    Me.RaisePropertyChanged("beschreibung")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property bezeichnung() As String
            Get
                Return Me.bezeichnungField
            End Get
            Set
                If (Object.ReferenceEquals(Me.bezeichnungField, value) <> true) Then
                    Me.bezeichnungField = value
                    Me.RaisePropertyChanged("bezeichnung")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property breite() As Integer
            Get
                Return Me.breiteField
            End Get
            Set
                ' Integer values compare by value: with breite holding 120, assigning 120 again
                ' leaves the field and sends nothing, while assigning 121 stores it and raises one
                ' notification for breite.
                If (Me.breiteField.Equals(value) <> true) Then
                    Me.breiteField = value
                    Me.RaisePropertyChanged("breite")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property dateiname() As String
            Get
                Return Me.dateinameField
            End Get
            Set
                If (Object.ReferenceEquals(Me.dateinameField, value) <> true) Then
                    Me.dateinameField = value
                    Me.RaisePropertyChanged("dateiname")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property drehbar() As Boolean
            Get
                Return Me.drehbarField
            End Get
            Set
                If (Me.drehbarField.Equals(value) <> true) Then
                    Me.drehbarField = value
                    Me.RaisePropertyChanged("drehbar")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property faerbbar() As Boolean
            Get
                Return Me.faerbbarField
            End Get
            Set
                If (Me.faerbbarField.Equals(value) <> true) Then
                    Me.faerbbarField = value
                    Me.RaisePropertyChanged("faerbbar")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' gruppe is a plain Integer; any value, negative included, is stored, and only an actual
        ''' numeric change notifies.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property gruppe() As Integer
            Get
                Return Me.gruppeField
            End Get
            Set
                If (Me.gruppeField.Equals(value) <> true) Then
                    Me.gruppeField = value
                    Me.RaisePropertyChanged("gruppe")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property guid() As String
            Get
                Return Me.guidField
            End Get
            Set
                If (Object.ReferenceEquals(Me.guidField, value) <> true) Then
                    Me.guidField = value
                    Me.RaisePropertyChanged("guid")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property height() As Integer
            Get
                Return Me.heightField
            End Get
            Set
                ' Because hoehe and height share no code path, setting height here raises only the
                ' height notification and leaves hoehe untouched.
                If (Me.heightField.Equals(value) <> true) Then
                    Me.heightField = value
                    Me.RaisePropertyChanged("height")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property hoehe() As Integer
            Get
                Return Me.hoeheField
            End Get
            Set
                If (Me.hoeheField.Equals(value) <> true) Then
                    Me.hoeheField = value
                    Me.RaisePropertyChanged("hoehe")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property id() As Long
            Get
                Return Me.idField
            End Get
            Set
                ' id takes the same change test as every other member, so assigning a different id
                ' to an existing instance is accepted and raises a notification; nothing in the
                ' class makes id read-only after it is first set.
                If (Me.idField.Equals(value) <> true) Then
                    Me.idField = value
                    Me.RaisePropertyChanged("id")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property modellid() As Long
            Get
                Return Me.modellidField
            End Get
            Set
                If (Me.modellidField.Equals(value) <> true) Then
                    Me.modellidField = value
                    Me.RaisePropertyChanged("modellid")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property modellminweight() As Integer
            Get
                Return Me.modellminweightField
            End Get
            Set
                If (Me.modellminweightField.Equals(value) <> true) Then
                    Me.modellminweightField = value
                    Me.RaisePropertyChanged("modellminweight")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property position_x() As Integer
            Get
                Return Me.position_xField
            End Get
            Set
                If (Me.position_xField.Equals(value) <> true) Then
                    Me.position_xField = value
                    Me.RaisePropertyChanged("position_x")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property position_y() As Integer
            Get
                Return Me.position_yField
            End Get
            Set
                If (Me.position_yField.Equals(value) <> true) Then
                    Me.position_yField = value
                    Me.RaisePropertyChanged("position_y")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property positiononelement() As System.Nullable(Of Integer)
            Get
                Return Me.positiononelementField
            End Get
            Set
                ' Nullable(Of Integer).Equals compares presence and value: Nothing to Nothing is
                ' equal and skipped, Nothing to 0 is unequal and raises, 3 to 3 is equal and
                ' skipped. Clearing the value by assigning Nothing therefore notifies once, and
                ' repeated clears do not.
                If (Me.positiononelementField.Equals(value) <> true) Then
                    Me.positiononelementField = value
                    Me.RaisePropertyChanged("positiononelement")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property pz() As Boolean
            Get
                Return Me.pzField
            End Get
            Set
                ' pz follows the Boolean rule: False to False is skipped because it equals the
                ' default, so a freshly created zubehoer notifies for pz only when it is first set
                ' True.
                If (Me.pzField.Equals(value) <> true) Then
                    Me.pzField = value
                    Me.RaisePropertyChanged("pz")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property schraeg() As Boolean
            Get
                Return Me.schraegField
            End Get
            Set
                If (Me.schraegField.Equals(value) <> true) Then
                    Me.schraegField = value
                    Me.RaisePropertyChanged("schraeg")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property sort_web() As System.Nullable(Of Integer)
            Get
                Return Me.sort_webField
            End Get
            Set
                ' Same nullable comparison as positiononelement: moving sort_web from 5 to Nothing
                ' raises, and Nothing to Nothing does not.
                If (Me.sort_webField.Equals(value) <> true) Then
                    Me.sort_webField = value
                    Me.RaisePropertyChanged("sort_web")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' The order on the wire follows DataContractSerializer's ordinal name sort, so width comes
        ''' last among this class's members regardless of where it is declared; adding a property
        ''' shifts positions by its name, not by its place in the file.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property width() As Integer
            Get
                Return Me.widthField
            End Get
            Set
                If (Me.widthField.Equals(value) <> true) Then
                    Me.widthField = value
                    Me.RaisePropertyChanged("width")
                End If
            End Set
        End Property
    End Class
    
    '''<summary>
    '''Objekt der Aufsatzvariante
    '''</summary>
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="aufsatzvariante", [Namespace]:="http://schemas.datacontract.org/2004/07/DataService.designerModel", IsReference:=true)>  _
    Public Class aufsatzvariante
        Inherits EntityObject
        
        ''' <summary>
        ''' aktiv is Nullable(Of Boolean), giving three states: True, False, and Nothing; a caller
        ''' testing it must handle Nothing separately, since an unset value is not False.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private aktivField As System.Nullable(Of Boolean)
        
        ''' <summary>
        ''' alu, glas and kunststoff are three separate Booleans rather than one value; any number
        ''' of them can be True together, and each change raises its own notification.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private aluField As Boolean
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private as400idField As String
        
        ''' <summary>
        ''' beidseitig and einseitig each keep their own value; setting one leaves the other as it
        ''' was, so any combination of the two can be stored.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private beidseitigField As Boolean
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private bezeichnungField As String
        
        ''' <summary>
        ''' deckschichtstarke and kleberstaerke are Decimal, so values such as 0.1 are held exactly
        ''' without binary rounding; both start at 0.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private deckschichtstarkeField As Decimal
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private einseitigField As Boolean
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private glasField As Boolean
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private idField As Long
        
        ''' <summary>
        ''' internal_key is a separate string from id and as400id; the class sets no relation
        ''' between these three identifiers.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private internal_keyField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private kleberstaerkeField As Decimal
        
        ''' <summary>
        ''' klebesystem is a nullable Integer, so an absent klebesystem is Nothing and stays
        ''' distinct from 0.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private klebesystemField As System.Nullable(Of Integer)
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private kunststoffField As Boolean
        
        ''' <summary>
        ''' preisliste is a non-nullable Integer, so an unset value reads as 0.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private preislisteField As Integer
        
        '''<summary>
        '''Sagt aus, ob der Aufsatz aktiv für den Kunden ist
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property aktiv() As System.Nullable(Of Boolean)
            Get
                Return Me.aktivField
            End Get
            Set
                ' Nullable(Of Boolean).Equals treats Nothing as equal only to Nothing: going from
                ' Nothing to False raises a notification, while False to False does not.
                If (Me.aktivField.Equals(value) <> true) Then
                    Me.aktivField = value
                    Me.RaisePropertyChanged("aktiv")
                End If
            End Set
        End Property
        
        '''<summary>
        '''Sagt aus, ob der Aufsatz aus Aluminium besteht
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property alu() As Boolean
            Get
                Return Me.aluField
            End Get
            Set
                If (Me.aluField.Equals(value) <> true) Then
                    Me.aluField = value
                    Me.RaisePropertyChanged("alu")
                End If
            End Set
        End Property
        
        '''<summary>
        '''Die AS400 ID des Aufsatzes
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property as400id() As String
            Get
                Return Me.as400idField
            End Get
            Set
                ' As with the other string members, the test is by reference, so a notification
                ' marks a new instance rather than necessarily new text.
                If (Object.ReferenceEquals(Me.as400idField, value) <> true) Then
                    Me.as400idField = value
                    Me.RaisePropertyChanged("as400id")
                End If
            End Set
        End Property
        
        '''<summary>
        '''gibt an, ob der Aufsatz beidseitig ist
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property beidseitig() As Boolean
            Get
                Return Me.beidseitigField
            End Get
            Set
                If (Me.beidseitigField.Equals(value) <> true) Then
                    Me.beidseitigField = value
                    Me.RaisePropertyChanged("beidseitig")
                End If
            End Set
        End Property
        
        '''<summary>
        '''Die Bezeichnung des Aufsatzes
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property bezeichnung() As String
            Get
                Return Me.bezeichnungField
            End Get
            Set
                If (Object.ReferenceEquals(Me.bezeichnungField, value) <> true) Then
                    Me.bezeichnungField = value
                    Me.RaisePropertyChanged("bezeichnung")
                End If
            End Set
        End Property
        
        '''<summary>
        '''Die Deckschichtstärke
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property deckschichtstarke() As Decimal
            Get
                Return Me.deckschichtstarkeField
            End Get
            Set
                ' Decimal.Equals compares numeric value and ignores scale. With 2.5 stored,
                ' assigning 2.50 counts as equal, so the field keeps 2.5 with its one decimal
                ' place and no notification is sent, and later serialization writes the stored
                ' representation.
                If (Me.deckschichtstarkeField.Equals(value) <> true) Then
                    Me.deckschichtstarkeField = value
                    Me.RaisePropertyChanged("deckschichtstarke")
                End If
            End Set
        End Property
        
        '''<summary>
        '''gibt an, ob der Aufsatz einseitig ist
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property einseitig() As Boolean
            Get
                Return Me.einseitigField
            End Get
            Set
                If (Me.einseitigField.Equals(value) <> true) Then
                    Me.einseitigField = value
                    Me.RaisePropertyChanged("einseitig")
                End If
            End Set
        End Property
        
        '''<summary>
        '''gibt an, ob der Aufsatz aus Glas ist
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property glas() As Boolean
            Get
                Return Me.glasField
            End Get
            Set
                If (Me.glasField.Equals(value) <> true) Then
                    Me.glasField = value
                    Me.RaisePropertyChanged("glas")
                End If
            End Set
        End Property
        
        '''<summary>
        '''Der eindeutige Bezeichner des Objektes
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property id() As Long
            Get
                Return Me.idField
            End Get
            Set
                If (Me.idField.Equals(value) <> true) Then
                    Me.idField = value
                    Me.RaisePropertyChanged("id")
                End If
            End Set
        End Property
        
        '''<summary>
        '''der Interne Schlüssel
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property internal_key() As String
            Get
                Return Me.internal_keyField
            End Get
            Set
                If (Object.ReferenceEquals(Me.internal_keyField, value) <> true) Then
                    Me.internal_keyField = value
                    Me.RaisePropertyChanged("internal_key")
                End If
            End Set
        End Property
        
        '''<summary>
        '''Die Kleberstärke
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property kleberstaerke() As Decimal
            Get
                Return Me.kleberstaerkeField
            End Get
            Set
                ' The same scale-blind comparison applies to kleberstaerke: a change from 1 to
                ' 1.000 is not reported, while 1 to 1.001 is.
                If (Me.kleberstaerkeField.Equals(value) <> true) Then
                    Me.kleberstaerkeField = value
                    Me.RaisePropertyChanged("kleberstaerke")
                End If
            End Set
        End Property
        
        '''<summary>
        '''Das Klebesystem
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property klebesystem() As System.Nullable(Of Integer)
            Get
                Return Me.klebesystemField
            End Get
            Set
                ' Moving klebesystem from 4 to Nothing raises once; assigning Nothing again is
                ' equal and skipped.
                If (Me.klebesystemField.Equals(value) <> true) Then
                    Me.klebesystemField = value
                    Me.RaisePropertyChanged("klebesystem")
                End If
            End Set
        End Property
        
        '''<summary>
        '''gibt an, ob der Aufsatz aus Kunststoff ist
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property kunststoff() As Boolean
            Get
                Return Me.kunststoffField
            End Get
            Set
                If (Me.kunststoffField.Equals(value) <> true) Then
                    Me.kunststoffField = value
                    Me.RaisePropertyChanged("kunststoff")
                End If
            End Set
        End Property
        
        '''<summary>
        '''die Preisliste, in der der Aufsatz geführt wird
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property preisliste() As Integer
            Get
                Return Me.preislisteField
            End Get
            Set
                If (Me.preislisteField.Equals(value) <> true) Then
                    Me.preislisteField = value
                    ' Each setter here raises at most one notification per assignment and only
                    ' after storing, so the object does not report a change before it has applied
                    ' it.
                    Me.RaisePropertyChanged("preisliste")
                End If
            End Set
        End Property
    End Class
    
    '''<summary>
    '''Objekt des Kundenpreises.
    '''</summary>
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="kundenpreis", [Namespace]:="http://schemas.datacontract.org/2004/07/DataService.designerModel", IsReference:=true)>  _
    Public Class kundenpreis
        Inherits EntityObject
        
        ''' <summary>
        ''' id defaults to 0 on a new kundenpreis; as in the other classes, only the value itself
        ''' shows whether it was assigned.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private idField As Long
        
        ''' <summary>
        ''' preisobjekt holds its data as one string; the class neither parses nor validates it, so
        ''' its format is set entirely by whoever fills it.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private preisobjektField As String
        
        ''' <summary>
        ''' token and type are plain strings with no format checks; an incoming contract without
        ''' them leaves Nothing in place.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private tokenField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private typeField As String
        
        '''<summary>
        '''Die eindeutige Identifikation des Objektes
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property id() As Long
            Get
                Return Me.idField
            End Get
            Set
                If (Me.idField.Equals(value) <> true) Then
                    Me.idField = value
                    Me.RaisePropertyChanged("id")
                End If
            End Set
        End Property
        
        '''<summary>
        '''Der Preisstring
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property preisobjekt() As String
            Get
                Return Me.preisobjektField
            End Get
            Set
                ' Because the test is by reference, replacing preisobjekt with a freshly built
                ' string of identical text still stores it and notifies; assigning the very
                ' instance already held does not.
                If (Object.ReferenceEquals(Me.preisobjektField, value) <> true) Then
                    Me.preisobjektField = value
                    Me.RaisePropertyChanged("preisobjekt")
                End If
            End Set
        End Property
        
        '''<summary>
        '''Ein Referenztoken
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property token() As String
            Get
                Return Me.tokenField
            End Get
            Set
                If (Object.ReferenceEquals(Me.tokenField, value) <> true) Then
                    Me.tokenField = value
                    Me.RaisePropertyChanged("token")
                End If
            End Set
        End Property
        
        '''<summary>
        '''Gibt den Typ des Preises an
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property type() As String
            Get
                Return Me.typeField
            End Get
            Set
                ' Because DataMember has no Name, the property name is itself the element name, so
                ' renaming type, even only its casing, changes what is read and written.
                If (Object.ReferenceEquals(Me.typeField, value) <> true) Then
                    Me.typeField = value
                    Me.RaisePropertyChanged("type")
                End If
            End Set
        End Property
    End Class
    
    '''<summary>
    '''Objekt für Dokumente
    '''</summary>
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="dokumente", [Namespace]:="http://schemas.datacontract.org/2004/07/DataService.designerModel", IsReference:=true)>  _
    Public Class dokumente
        Inherits EntityObject
        
        ''' <summary>
        ''' dateiname and guid are stored as plain strings; guid is not parsed into System.Guid, so
        ''' any text, including a malformed one, is accepted and kept.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private dateinameField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private guidField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private idField As Long
        
        ''' <summary>
        ''' modellbezeichnung and modellid are carried side by side without any link; setting one
        ''' leaves the other untouched, so they can disagree if only one is updated.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private modellbezeichnungField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private modellidField As Long
        
        ''' <summary>
        ''' typ is free text; no set of allowed values is enforced here.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private typField As String
        
        '''<summary>
        '''Der Dateiname
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property dateiname() As String
            Get
                Return Me.dateinameField
            End Get
            Set
                If (Object.ReferenceEquals(Me.dateinameField, value) <> true) Then
                    Me.dateinameField = value
                    Me.RaisePropertyChanged("dateiname")
                End If
            End Set
        End Property
        
        '''<summary>
        '''gibt die GUID der Datei an 
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property guid() As String
            Get
                Return Me.guidField
            End Get
            Set
                If (Object.ReferenceEquals(Me.guidField, value) <> true) Then
                    Me.guidField = value
                    Me.RaisePropertyChanged("guid")
                End If
            End Set
        End Property
        
        '''<summary>
        '''gibt die ID des Dokumentes an
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property id() As Long
            Get
                Return Me.idField
            End Get
            Set
                ' Reassigning id on a dokumente raises like any other change; the class does not
                ' lock the value once it is set.
                If (Me.idField.Equals(value) <> true) Then
                    Me.idField = value
                    Me.RaisePropertyChanged("id")
                End If
            End Set
        End Property
        
        '''<summary>
        '''Gibt den Namen des Modells an
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property modellbezeichnung() As String
            Get
                Return Me.modellbezeichnungField
            End Get
            Set
                If (Object.ReferenceEquals(Me.modellbezeichnungField, value) <> true) Then
                    Me.modellbezeichnungField = value
                    Me.RaisePropertyChanged("modellbezeichnung")
                End If
            End Set
        End Property
        
        '''<summary>
        '''Gibt die Id des Modells an
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property modellid() As Long
            Get
                Return Me.modellidField
            End Get
            Set
                ' A modellid of 0 equals the default, so assigning 0 to a fresh instance sends
                ' nothing, while the first nonzero value does.
                If (Me.modellidField.Equals(value) <> true) Then
                    Me.modellidField = value
                    Me.RaisePropertyChanged("modellid")
                End If
            End Set
        End Property
        
        '''<summary>
        '''Gibt den Typ der Datei an
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property typ() As String
            Get
                Return Me.typField
            End Get
            Set
                If (Object.ReferenceEquals(Me.typField, value) <> true) Then
                    Me.typField = value
                    Me.RaisePropertyChanged("typ")
                End If
            End Set
        End Property
    End Class
    
    '''<summary>
    '''Objekt für Händler
    '''</summary>
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="haendler", [Namespace]:="http://schemas.datacontract.org/2004/07/DataService.designerModel", IsReference:=true)>  _
    Public Class haendler
        Inherits EntityObject
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private idField As Long
        
        ''' <summary>
        ''' konditionen is one opaque string; the class does not split or interpret it.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private konditionenField As String
        
        ''' <summary>
        ''' kunden_token and kundenid are two separate fields; each can be set without the other,
        ''' and nothing checks that they agree.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private kunden_tokenField As String
        
        ''' <summary>
        ''' kundenid is Nullable(Of Long), so a haendler without one holds Nothing rather than 0, in
        ''' contrast to kunden_katalog, whose kunden_id is a plain Long that reads 0 when unset.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private kundenidField As System.Nullable(Of Long)
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private nameField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private tokenField As String
        
        '''<summary>
        '''Die eindeutige id des Datensatzes
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property id() As Long
            Get
                Return Me.idField
            End Get
            Set
                If (Me.idField.Equals(value) <> true) Then
                    Me.idField = value
                    Me.RaisePropertyChanged("id")
                End If
            End Set
        End Property
        
        '''<summary>
        '''Die Konditionen des Händlers
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property konditionen() As String
            Get
                Return Me.konditionenField
            End Get
            Set
                If (Object.ReferenceEquals(Me.konditionenField, value) <> true) Then
                    Me.konditionenField = value
                    Me.RaisePropertyChanged("konditionen")
                End If
            End Set
        End Property
        
        '''<summary>
        '''das Token des Kunden, zu dem der Händler gehört
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property kunden_token() As String
            Get
                Return Me.kunden_tokenField
            End Get
            Set
                If (Object.ReferenceEquals(Me.kunden_tokenField, value) <> true) Then
                    Me.kunden_tokenField = value
                    Me.RaisePropertyChanged("kunden_token")
                End If
            End Set
        End Property
        
        '''<summary>
        '''Die ID des Kunden, zu dem der Händler gehört.
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property kundenid() As System.Nullable(Of Long)
            Get
                Return Me.kundenidField
            End Get
            Set
                ' Following Nullable(Of Long).Equals, going from 42 to Nothing raises once,
                ' Nothing to Nothing is skipped, and 42 to 42 is skipped.
                If (Me.kundenidField.Equals(value) <> true) Then
                    Me.kundenidField = value
                    Me.RaisePropertyChanged("kundenid")
                End If
            End Set
        End Property
        
        '''<summary>
        '''Der Name des Händlers
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property name() As String
            Get
                Return Me.nameField
            End Get
            Set
                If (Object.ReferenceEquals(Me.nameField, value) <> true) Then
                    Me.nameField = value
                    Me.RaisePropertyChanged("name")
                End If
            End Set
        End Property
        
        '''<summary>
        '''Das Token des Händlers
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property token() As String
            Get
                Return Me.tokenField
            End Get
            Set
                ' token and kunden_token are independent; assigning equal text to both is
                ' accepted, and each raises its own notification.
                If (Object.ReferenceEquals(Me.tokenField, value) <> true) Then
                    Me.tokenField = value
                    Me.RaisePropertyChanged("token")
                End If
            End Set
        End Property
    End Class
    
    '''<summary>
    '''Objekt für den Profilhersteller
    '''</summary>
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="profilhersteller", [Namespace]:="http://schemas.datacontract.org/2004/07/DataService.designerModel", IsReference:=true)>  _
    Public Class profilhersteller
        Inherits EntityObject
        
        ''' <summary>
        ''' aktiv is nullable here as in aufsatzvariante, so three states are possible and Nothing
        ''' is not the same as False.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private aktivField As System.Nullable(Of Boolean)
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private bezeichnungField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private idField As Long
        
        ''' <summary>
        ''' material is free text, unlike the Boolean flags on aufsatzvariante; no list of allowed
        ''' values is applied.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private materialField As String
        
        '''<summary>
        '''gibt an, ob der Profilhersteller aktiv für den Kunden ist
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property aktiv() As System.Nullable(Of Boolean)
            Get
                Return Me.aktivField
            End Get
            Set
                ' A change from True to Nothing is reported; callers that treat Nothing as False
                ' still receive a notification although their effective value may not change.
                If (Me.aktivField.Equals(value) <> true) Then
                    Me.aktivField = value
                    Me.RaisePropertyChanged("aktiv")
                End If
            End Set
        End Property
        
        '''<summary>
        '''gibt die Bezeichnung des Profilherstellers an
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property bezeichnung() As String
            Get
                Return Me.bezeichnungField
            End Get
            Set
                ' bezeichnung uses the reference test, so a profilhersteller refilled from a fresh
                ' source string notifies even when the text is unchanged.
                If (Object.ReferenceEquals(Me.bezeichnungField, value) <> true) Then
                    Me.bezeichnungField = value
                    Me.RaisePropertyChanged("bezeichnung")
                End If
            End Set
        End Property
        
        '''<summary>
        '''gibt die ID des Profilherstellers an
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property id() As Long
            Get
                Return Me.idField
            End Get
            Set
                If (Me.idField.Equals(value) <> true) Then
                    Me.idField = value
                    Me.RaisePropertyChanged("id")
                End If
            End Set
        End Property
        
        '''<summary>
        '''gibt das Material des Profilherstellers an
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property material() As String
            Get
                Return Me.materialField
            End Get
            Set
                If (Object.ReferenceEquals(Me.materialField, value) <> true) Then
                    Me.materialField = value
                    Me.RaisePropertyChanged("material")
                End If
            End Set
        End Property
    End Class
    
    '''<summary>
    '''Objekt für den Kundenkatalog.
    '''</summary>
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="kunden_katalog", [Namespace]:="http://schemas.datacontract.org/2004/07/DataService.designerModel", IsReference:=true)>  _
    Public Class kunden_katalog
        Inherits EntityObject
        
        ''' <summary>
        ''' aktiv here is a plain Boolean, not nullable, so a new catalog starts as False and has no
        ''' third, unstated value.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private aktivField As Boolean
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private bezeichnungField As String
        
        ''' <summary>
        ''' bild is a string with no format check; the class holds it verbatim.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private bildField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private idField As Long
        
        ''' <summary>
        ''' kunden_id is a non-nullable Long, so an unassigned catalog reports 0 and cannot hold
        ''' Nothing the way haendler.kundenid can.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private kunden_idField As Long
        
        '''<summary>
        '''Der Status, ob der Katalog aktiv ist.
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property aktiv() As Boolean
            Get
                Return Me.aktivField
            End Get
            Set
                ' Assigning False to a new catalog matches the default and sends nothing; only the
                ' first switch to True notifies.
                If (Me.aktivField.Equals(value) <> true) Then
                    Me.aktivField = value
                    Me.RaisePropertyChanged("aktiv")
                End If
            End Set
        End Property
        
        '''<summary>
        '''Die Bezeichnung des Katalogs.
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property bezeichnung() As String
            Get
                Return Me.bezeichnungField
            End Get
            Set
                If (Object.ReferenceEquals(Me.bezeichnungField, value) <> true) Then
                    Me.bezeichnungField = value
                    Me.RaisePropertyChanged("bezeichnung")
                End If
            End Set
        End Property
        
        '''<summary>
        '''Das Katalogbild.
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property bild() As String
            Get
                Return Me.bildField
            End Get
            Set
                If (Object.ReferenceEquals(Me.bildField, value) <> true) Then
                    Me.bildField = value
                    Me.RaisePropertyChanged("bild")
                End If
            End Set
        End Property
        
        '''<summary>
        '''Die eindeutige ID des Katalogs.
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property id() As Long
            Get
                Return Me.idField
            End Get
            Set
                If (Me.idField.Equals(value) <> true) Then
                    Me.idField = value
                    Me.RaisePropertyChanged("id")
                End If
            End Set
        End Property
        
        '''<summary>
        '''Die Kunden-ID zu dem der Katalog gehört.
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property kunden_id() As Long
            Get
                Return Me.kunden_idField
            End Get
            Set
                ' kunden_id compares by value, so reassigning the same number sends nothing, and
                ' any different number, including a return to 0, notifies.
                If (Me.kunden_idField.Equals(value) <> true) Then
                    Me.kunden_idField = value
                    Me.RaisePropertyChanged("kunden_id")
                End If
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' ComplexObject adds no members of its own. Its attributes give it a contract in a separate
    ''' namespace from the entities and declare mehrpreisitem, userrestrictions and tuerkatalogitem
    ''' as known types, which lets DataContractSerializer accept those types wherever ComplexObject
    ''' is the declared type. A type sent in its place that is not on this list would be rejected on
    ''' deserialization. IsReference:=true again keeps shared instances shared.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="ComplexObject", [Namespace]:="http://schemas.datacontract.org/2004/07/System.Data.Objects.DataClasses", IsReference:=true),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(mehrpreisitem)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(userrestrictions)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(tuerkatalogitem))>  _
    Public Class ComplexObject
        Inherits StructuralObject
    End Class
End Namespace
