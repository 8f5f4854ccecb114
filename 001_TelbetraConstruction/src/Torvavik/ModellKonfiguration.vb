Imports Telbetra.Construction
Namespace Global.Torvavik

    ''' <summary>
    ''' Door configuration with dimensions, prices, colours and glass. The KnownType entries let
    ''' ModellKonfiguration2 to 5 be received where this base type is declared. A new subclass must
    ''' also be added here.
    ''' </summary>
    <Global.System.Diagnostics.DebuggerStepThroughAttribute(), _
    Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"), _
    Global.System.Runtime.Serialization.DataContractAttribute(Name:="ModellKonfiguration", [Namespace]:="aop-wep.service.example/AOPService"), _
    Global.System.SerializableAttribute(), _
    Global.System.Runtime.Serialization.KnownTypeAttribute(GetType(Torvavik.ModellKonfiguration5)), _
    Global.System.Runtime.Serialization.KnownTypeAttribute(GetType(Torvavik.ModellKonfiguration4)), _
    Global.System.Runtime.Serialization.KnownTypeAttribute(GetType(Torvavik.ModellKonfiguration3)), _
    Global.System.Runtime.Serialization.KnownTypeAttribute(GetType(Torvavik.ModellKonfiguration2))> _
    Public Class ModellKonfiguration
        Inherits Global.System.Object
        Implements Global.System.Runtime.Serialization.IExtensibleDataObject, Global.System.ComponentModel.INotifyPropertyChanged

        ''' <summary>
        ''' Keeps elements this contract does not know, so they are written back unchanged. It is
        ''' excluded from binary serialization.
        ''' </summary>
        <Global.System.NonSerializedAttribute()> _
        Private extensionDataField As Global.System.Runtime.Serialization.ExtensionDataObject

        ''' <summary>
        ''' Only the reference-type fields are marked OptionalField. The Boolean, Integer and Double
        ''' fields are not, so a binary stream without them fails to load. This matches their
        ''' IsRequired contract members.
        ''' </summary>
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()> _
        Private idField As String

        ''' <summary>
        ''' Like the other String fields, this starts as Nothing on a new instance. With
        ''' EmitDefaultValue False on modnr, that state writes no modnr element, so a reader cannot
        ''' tell it from a sender that never had the member.
        ''' </summary>
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()> _
        Private modnrField As String

        <Global.System.Runtime.Serialization.OptionalFieldAttribute()> _
        Private modellnameField As String

        ''' <summary>
        ''' Binary deserialization restores this and the other fields directly without running the
        ''' property setters. Values restored that way therefore raise no PropertyChanged.
        ''' </summary>
        Private bestelldokumenterzeugenField As Boolean

        ''' <summary>
        ''' This starts at 0. Because konstruktionstyp is required, that zero is written and read
        ''' back as an ordinary value, so consumers cannot detect that it was never assigned.
        ''' </summary>
        Private konstruktionstypField As Integer

        <Global.System.Runtime.Serialization.OptionalFieldAttribute()> _
        Private waehrungField As String

        <Global.System.Runtime.Serialization.OptionalFieldAttribute()> _
        Private dinrichtungField As String

        <Global.System.Runtime.Serialization.OptionalFieldAttribute()> _
        Private oeffnungsrichtungField As String

        Private bruttopreisField As Double

        Private nettopreisField As Double

        Private uwertfuellungField As Double

        <Global.System.Runtime.Serialization.OptionalFieldAttribute()> _
        Private posbeschreibungField As String

        Private fuellungsstaerkeField As Double

        Private blockmassField As Double

        Private staerke_dsaField As Double

        Private staerke_dsiField As Double

        Private breite_dsaField As Double

        Private hoehe_dsaField As Double

        Private breite_dsiField As Double

        Private hoehe_dsiField As Double

        Private breite_kernField As Double

        Private hoehe_kernField As Double

        <Global.System.Runtime.Serialization.OptionalFieldAttribute()> _
        Private farbe_gpaField As String

        <Global.System.Runtime.Serialization.OptionalFieldAttribute()> _
        Private farbe_gpiField As String

        <Global.System.Runtime.Serialization.OptionalFieldAttribute()> _
        Private farbe_raaField As String

        <Global.System.Runtime.Serialization.OptionalFieldAttribute()> _
        Private farbe_raiField As String

        <Global.System.Runtime.Serialization.OptionalFieldAttribute()> _
        Private glas_nrField As String

        <Global.System.Runtime.Serialization.OptionalFieldAttribute()> _
        Private glas_bezeichnungField As String

        ''' <summary>
        ''' This class never creates an Informationen itself. The field stays Nothing until a caller
        ''' or the deserializer assigns one.
        ''' </summary>
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()> _
        Private informationenField As Informationen

        ''' <summary>
        ''' The serializer is the normal writer of this property. It assigns the collected unknown
        ''' elements during a read and reads them back during a write. Browsable False keeps the
        ''' property out of designer property grids.
        ''' </summary>
        <Global.System.ComponentModel.BrowsableAttribute(False)> _
        Public Property ExtensionData() As Global.System.Runtime.Serialization.ExtensionDataObject Implements Global.System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set(value As Global.System.Runtime.Serialization.ExtensionDataObject)
                ' Unlike the data properties below, this setter raises no PropertyChanged. Binding
                ' code is therefore not told when the serializer attaches unknown data.
                Me.extensionDataField = value
            End Set
        End Property

        ''' <summary>
        ''' id and modnr have no Order, so the serializer writes them first, alphabetically, before
        ''' modellname at Order 2. Order 1 is unused. A member given Order 1 would land between
        ''' modnr and modellname.
        ''' </summary>
        <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False)> _
        Public Property id() As String
            Get
                Return Me.idField
            End Get
            Set(value As String)
                ' String setters compare references, not content. For example, if id holds "A" and
                ' a new String built at runtime as "A" is assigned, it is a different reference,
                ' so the field is replaced and an event is raised even though the text is
                ' unchanged. Assigning Nothing over Nothing raises nothing.
                If (Object.ReferenceEquals(Me.idField, value) <> True) Then
                    Me.idField = value
                    ' The event fires after the field is updated, so a handler that reads id sees
                    ' the new value. If a handler throws, the exception reaches the caller of the
                    ' setter with the new value already kept.
                    Me.RaisePropertyChanged("id")
                End If
            End Set
        End Property

        ''' <summary>
        ''' modnr is not marked IsRequired. A message that lacks modnr still reads successfully and
        ''' leaves the field at Nothing.
        ''' </summary>
        <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False)> _
        Public Property modnr() As String
            Get
                Return Me.modnrField
            End Get
            Set(value As String)
                If (Object.ReferenceEquals(Me.modnrField, value) <> True) Then
                    Me.modnrField = value
                    Me.RaisePropertyChanged("modnr")
                End If
            End Set
        End Property

        <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=2)> _
        Public Property modellname() As String
            Get
                Return Me.modellnameField
            End Get
            Set(value As String)
                If (Object.ReferenceEquals(Me.modellnameField, value) <> True) Then
                    Me.modellnameField = value
                    Me.RaisePropertyChanged("modellname")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Required, with EmitDefaultValue left True. False is still written, and a message that
        ''' lacks the element is rejected on read.
        ''' </summary>
        <Global.System.Runtime.Serialization.DataMemberAttribute(Order:=3, IsRequired:=True)> _
        Public Property bestelldokumenterzeugen() As Boolean
            Get
                Return Me.bestelldokumenterzeugenField
            End Get
            Set(value As Boolean)
                ' Value-type setters use Equals, so assigning the current value again raises no
                ' event.
                If (Me.bestelldokumenterzeugenField.Equals(value) <> True) Then
                    Me.bestelldokumenterzeugenField = value
                    ' The DataContractSerializer assigns members through these setters while
                    ' reading. A freshly created instance has no handlers attached yet, so no
                    ' event reaches listeners during a read.
                    Me.RaisePropertyChanged("bestelldokumenterzeugen")
                End If
            End Set
        End Property

        ''' <summary>
        ''' A plain Integer. The setter accepts any value and does not check it against a list.
        ''' </summary>
        <Global.System.Runtime.Serialization.DataMemberAttribute(Order:=4, IsRequired:=True)> _
        Public Property konstruktionstyp() As Integer
            Get
                Return Me.konstruktionstypField
            End Get
            Set(value As Integer)
                ' Integer.Equals is an exact comparison. Any differing value, including a negative
                ' one, is stored and announced.
                If (Me.konstruktionstypField.Equals(value) <> True) Then
                    Me.konstruktionstypField = value
                    ' The string passed here must match the property name exactly, because data
                    ' binding looks properties up by this name. If konstruktionstyp is renamed
                    ' without updating the literal, bound views stop refreshing for it.
                    Me.RaisePropertyChanged("konstruktionstyp")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Currency, direction and opening side are free strings. Nothing here checks them against
        ''' allowed values.
        ''' </summary>
        <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=5)> _
        Public Property waehrung() As String
            Get
                Return Me.waehrungField
            End Get
            Set(value As String)
                ' Case and whitespace are kept as given. For example, "EUR" and "eur" are two
                ' different stored values, and assigning one after the other raises an event each
                ' time.
                If (Object.ReferenceEquals(Me.waehrungField, value) <> True) Then
                    Me.waehrungField = value
                    Me.RaisePropertyChanged("waehrung")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Order 6 places dinrichtung after waehrung and before oeffnungsrichtung. A
        ''' DataContractSerializer reader expects elements in this order. A moved optional element
        ''' is not bound to its member, and a moved required one makes the read fail.
        ''' </summary>
        <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=6)> _
        Public Property dinrichtung() As String
            Get
                Return Me.dinrichtungField
            End Get
            Set(value As String)
                If (Object.ReferenceEquals(Me.dinrichtungField, value) <> True) Then
                    Me.dinrichtungField = value
                    Me.RaisePropertyChanged("dinrichtung")
                End If
            End Set
        End Property

        <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=7)> _
        Public Property oeffnungsrichtung() As String
            Get
                Return Me.oeffnungsrichtungField
            End Get
            Set(value As String)
                If (Object.ReferenceEquals(Me.oeffnungsrichtungField, value) <> True) Then
                    Me.oeffnungsrichtungField = value
                    Me.RaisePropertyChanged("oeffnungsrichtung")
                End If
            End Set
        End Property

        ''' <summary>
        ''' The gross and net prices are stored independently. Neither setter derives or checks the
        ''' other, so callers must keep the two consistent.
        ''' </summary>
        <Global.System.Runtime.Serialization.DataMemberAttribute(Order:=8, IsRequired:=True)> _
        Public Property bruttopreis() As Double
            Get
                Return Me.bruttopreisField
            End Get
            Set(value As Double)
                ' Double.Equals treats NaN as equal to NaN and 0.0 as equal to -0.0. For example,
                ' setting -0.0 over 0.0 raises no event.
                If (Me.bruttopreisField.Equals(value) <> True) Then
                    ' The value is stored exactly as given, with no rounding. For example, 19.999
                    ' stays 19.999, and nothing recomputes nettopreis from it.
                    Me.bruttopreisField = value
                    Me.RaisePropertyChanged("bruttopreis")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Order 9 follows bruttopreis at Order 8. Both are required, so a message that carries
        ''' only one of the two prices fails to deserialize.
        ''' </summary>
        <Global.System.Runtime.Serialization.DataMemberAttribute(Order:=9, IsRequired:=True)> _
        Public Property nettopreis() As Double
            Get
                Return Me.nettopreisField
            End Get
            Set(value As Double)
                If (Me.nettopreisField.Equals(value) <> True) Then
                    Me.nettopreisField = value
                    Me.RaisePropertyChanged("nettopreis")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Required like the prices. When it was never set, 0 is sent, and that cannot be told
        ''' apart from a real zero.
        ''' </summary>
        <Global.System.Runtime.Serialization.DataMemberAttribute(Order:=10, IsRequired:=True)> _
        Public Property uwertfuellung() As Double
            Get
                Return Me.uwertfuellungField
            End Get
            Set(value As Double)
                If (Me.uwertfuellungField.Equals(value) <> True) Then
                    Me.uwertfuellungField = value
                    Me.RaisePropertyChanged("uwertfuellung")
                End If
            End Set
        End Property

        ''' <summary>
        ''' The text may be of any length. EmitDefaultValue False only drops Nothing, so an empty or
        ''' very long description is written in full.
        ''' </summary>
        <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=11)> _
        Public Property posbeschreibung() As String
            Get
                Return Me.posbeschreibungField
            End Get
            Set(value As String)
                If (Object.ReferenceEquals(Me.posbeschreibungField, value) <> True) Then
                    Me.posbeschreibungField = value
                    Me.RaisePropertyChanged("posbeschreibung")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Required Double with no unit or range enforced. Negative values pass the setter
        ''' unchanged.
        ''' </summary>
        <Global.System.Runtime.Serialization.DataMemberAttribute(Order:=12, IsRequired:=True)> _
        Public Property fuellungsstaerke() As Double
            Get
                Return Me.fuellungsstaerkeField
            End Get
            Set(value As Double)
                If (Me.fuellungsstaerkeField.Equals(value) <> True) Then
                    Me.fuellungsstaerkeField = value
                    Me.RaisePropertyChanged("fuellungsstaerke")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Like the other Double members, blockmass is written as invariant XML number text. For
        ''' example, 42.5 appears as 42.5 whatever the sending machine's culture is.
        ''' </summary>
        <Global.System.Runtime.Serialization.DataMemberAttribute(Order:=13, IsRequired:=True)> _
        Public Property blockmass() As Double
            Get
                Return Me.blockmassField
            End Get
            Set(value As Double)
                If (Me.blockmassField.Equals(value) <> True) Then
                    Me.blockmassField = value
                    Me.RaisePropertyChanged("blockmass")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Thickness, width and height are separate members. No setter ties one of these values to
        ''' another.
        ''' </summary>
        <Global.System.Runtime.Serialization.DataMemberAttribute(Order:=14, IsRequired:=True)> _
        Public Property staerke_dsa() As Double
            Get
                Return Me.staerke_dsaField
            End Get
            Set(value As Double)
                ' Values are compared exactly, with no tolerance. Changing 20.0 to 20.000000001
                ' counts as a change and raises an event.
                If (Me.staerke_dsaField.Equals(value) <> True) Then
                    Me.staerke_dsaField = value
                    Me.RaisePropertyChanged("staerke_dsa")
                End If
            End Set
        End Property

        <Global.System.Runtime.Serialization.DataMemberAttribute(Order:=15, IsRequired:=True)> _
        Public Property staerke_dsi() As Double
            Get
                Return Me.staerke_dsiField
            End Get
            Set(value As Double)
                If (Me.staerke_dsiField.Equals(value) <> True) Then
                    Me.staerke_dsiField = value
                    Me.RaisePropertyChanged("staerke_dsi")
                End If
            End Set
        End Property

        <Global.System.Runtime.Serialization.DataMemberAttribute(Order:=16, IsRequired:=True)> _
        Public Property breite_dsa() As Double
            Get
                Return Me.breite_dsaField
            End Get
            Set(value As Double)
                ' Width and height are assigned one after the other and raise two separate events.
                ' A handler reacting to the first may see a new breite_dsa paired with the old
                ' hoehe_dsa.
                If (Me.breite_dsaField.Equals(value) <> True) Then
                    Me.breite_dsaField = value
                    Me.RaisePropertyChanged("breite_dsa")
                End If
            End Set
        End Property

        <Global.System.Runtime.Serialization.DataMemberAttribute(Order:=17, IsRequired:=True)> _
        Public Property hoehe_dsa() As Double
            Get
                Return Me.hoehe_dsaField
            End Get
            Set(value As Double)
                If (Me.hoehe_dsaField.Equals(value) <> True) Then
                    Me.hoehe_dsaField = value
                    Me.RaisePropertyChanged("hoehe_dsa")
                End If
            End Set
        End Property

        <Global.System.Runtime.Serialization.DataMemberAttribute(Order:=18, IsRequired:=True)> _
        Public Property breite_dsi() As Double
            Get
                Return Me.breite_dsiField
            End Get
            Set(value As Double)
                If (Me.breite_dsiField.Equals(value) <> True) Then
                    Me.breite_dsiField = value
                    Me.RaisePropertyChanged("breite_dsi")
                End If
            End Set
        End Property

        <Global.System.Runtime.Serialization.DataMemberAttribute(Order:=19, IsRequired:=True)> _
        Public Property hoehe_dsi() As Double
            Get
                Return Me.hoehe_dsiField
            End Get
            Set(value As Double)
                If (Me.hoehe_dsiField.Equals(value) <> True) Then
                    Me.hoehe_dsiField = value
                    Me.RaisePropertyChanged("hoehe_dsi")
                End If
            End Set
        End Property

        ''' <summary>
        ''' These also accept any Double, including NaN and infinity. The serializer writes those as
        ''' NaN and INF.
        ''' </summary>
        <Global.System.Runtime.Serialization.DataMemberAttribute(Order:=20, IsRequired:=True)> _
        Public Property breite_kern() As Double
            Get
                Return Me.breite_kernField
            End Get
            Set(value As Double)
                ' Once infinity is stored, it compares equal to itself. Assigning
                ' Double.PositiveInfinity a second time therefore raises no further event.
                If (Me.breite_kernField.Equals(value) <> True) Then
                    Me.breite_kernField = value
                    Me.RaisePropertyChanged("breite_kern")
                End If
            End Set
        End Property

        <Global.System.Runtime.Serialization.DataMemberAttribute(Order:=21, IsRequired:=True)> _
        Public Property hoehe_kern() As Double
            Get
                Return Me.hoehe_kernField
            End Get
            Set(value As Double)
                If (Me.hoehe_kernField.Equals(value) <> True) Then
                    Me.hoehe_kernField = value
                    Me.RaisePropertyChanged("hoehe_kern")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Colour codes. Nothing omits the element, while an empty string is still written.
        ''' </summary>
        <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=22)> _
        Public Property farbe_gpa() As String
            Get
                Return Me.farbe_gpaField
            End Get
            Set(value As String)
                If (Object.ReferenceEquals(Me.farbe_gpaField, value) <> True) Then
                    Me.farbe_gpaField = value
                    Me.RaisePropertyChanged("farbe_gpa")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Orders 22 to 25 keep the four colour members together on the wire in a fixed sequence:
        ''' gpa, gpi, raa, then rai.
        ''' </summary>
        <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=23)> _
        Public Property farbe_gpi() As String
            Get
                Return Me.farbe_gpiField
            End Get
            Set(value As String)
                If (Object.ReferenceEquals(Me.farbe_gpiField, value) <> True) Then
                    Me.farbe_gpiField = value
                    Me.RaisePropertyChanged("farbe_gpi")
                End If
            End Set
        End Property

        <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=24)> _
        Public Property farbe_raa() As String
            Get
                Return Me.farbe_raaField
            End Get
            Set(value As String)
                If (Object.ReferenceEquals(Me.farbe_raaField, value) <> True) Then
                    Me.farbe_raaField = value
                    Me.RaisePropertyChanged("farbe_raa")
                End If
            End Set
        End Property

        <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=25)> _
        Public Property farbe_rai() As String
            Get
                Return Me.farbe_raiField
            End Get
            Set(value As String)
                If (Object.ReferenceEquals(Me.farbe_raiField, value) <> True) Then
                    Me.farbe_raiField = value
                    Me.RaisePropertyChanged("farbe_rai")
                End If
            End Set
        End Property

        ''' <summary>
        ''' glas_nr and glas_bezeichnung are set separately. The setters do not keep the number and
        ''' the description in step.
        ''' </summary>
        <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=26)> _
        Public Property glas_nr() As String
            Get
                Return Me.glas_nrField
            End Get
            Set(value As String)
                ' Assigning glas_nr raises only the glas_nr event and leaves glas_bezeichnung
                ' untouched. A listener that displays both must handle each property name.
                If (Object.ReferenceEquals(Me.glas_nrField, value) <> True) Then
                    Me.glas_nrField = value
                    Me.RaisePropertyChanged("glas_nr")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Order 27 follows glas_nr at 26. informationen at 28 is the last element this contract
        ''' writes.
        ''' </summary>
        <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=27)> _
        Public Property glas_bezeichnung() As String
            Get
                Return Me.glas_bezeichnungField
            End Get
            Set(value As String)
                If (Object.ReferenceEquals(Me.glas_bezeichnungField, value) <> True) Then
                    Me.glas_bezeichnungField = value
                    Me.RaisePropertyChanged("glas_bezeichnung")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Nested object. Because of ReferenceEquals, changes inside the same Informationen
        ''' instance raise no event here; only assigning another instance does.
        ''' </summary>
        <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=28)> _
        Public Property informationen() As Informationen
            Get
                Return Me.informationenField
            End Get
            Set(value As Informationen)
                ' Assigning Nothing removes the nested object. With EmitDefaultValue False, the
                ' next write then omits the informationen element entirely.
                If (Object.ReferenceEquals(Me.informationenField, value) <> True) Then
                    Me.informationenField = value
                    Me.RaisePropertyChanged("informationen")
                End If
            End Set
        End Property

        ''' <summary>
        ''' VB backs this event with a hidden field named PropertyChangedEvent, which
        ''' RaisePropertyChanged reads directly. AddHandler and RemoveHandler update that field.
        ''' </summary>
        Public Event PropertyChanged As Global.System.ComponentModel.PropertyChangedEventHandler Implements Global.System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' This method is Protected, so derived types can announce their own properties through the
        ''' same event. Each data property's setter here calls it only after storing a changed
        ''' value.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' Copying the backing delegate to a local avoids a call on Nothing if the last handler
            ' detaches between the check and the call.
            Dim propertyChangedHandler As Global.System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            ' Is binds tighter than Not in VB, so Not applies to the whole Is test. With no
            ' handlers attached, the method does nothing.
            If (Not (propertyChangedHandler) Is Nothing) Then
                ' Invoking the multicast delegate calls each attached handler in turn,
                ' synchronously on the caller's thread, with Me as the sender. A new
                ' PropertyChangedEventArgs is allocated for every call.
                propertyChangedHandler(Me, New Global.System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub

    End Class

End Namespace
