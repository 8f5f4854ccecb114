' Defines the XML data contracts for one configured model: its fill dimensions, prices, currency,
' glazing, colours, accessories, descriptive information and thermal values, plus the nested
' Information, Glas, Farbe and Zubehoer records it holds. XmlSerializer reads and writes these
' classes, and each class's XmlElement Order values fix the sequence of its child elements. Every
' setter stores its value and then calls the class's own RaisePropertyChanged, so a bound view is
' notified on each assignment. The optional din_richtung, konstruktion and material elements are
' controlled by paired Specified flags, which the caller must set alongside the value.
Imports Telbetra.Construction
Imports System.CodeDom.Compiler
Imports System.ComponentModel
Imports System.Xml.Schema
Imports System.Xml.Serialization

Namespace Global.Solrelio

    ''' <summary>
    ''' XmlType puts this type in the given XML namespace, while the Unqualified form on each member
    ''' writes the child elements without a namespace prefix. DebuggerStepThrough makes the debugger
    ''' step over these accessors.
    ''' </summary>
    <Serializable(),
     GeneratedCode("System.Xml", "4.0.30319.34234"),
     DebuggerStepThrough(),
     DesignerCategory("code"),
     XmlType([Namespace]:="http://ws.gate.addon.caponline.dpi.com/")>
    Public Class Modellkonfiguration
        Implements INotifyPropertyChanged

        ''' <summary>
        ''' Each backing field is written only through its property setter, so every change raises
        ''' PropertyChanged. Code that assigns a field directly bypasses that notification.
        ''' </summary>
        Private idField As String
        Private serieField As String
        Private modellField As String
        Private aktionsnummerField As String
        ''' <summary>
        ''' The three fill dimensions are plain Doubles and cannot be null, so XmlSerializer always
        ''' writes them, as 0 when never set. On reading, a missing element leaves them at 0.
        ''' </summary>
        Private breite_fuellungField As Double
        Private hoehe_fuellungField As Double
        Private staerke_fuellungField As Double
        Private din_richtungField As Din
        ''' <summary>
        ''' These three Boolean fields hold the Specified flags for din_richtung, konstruktion and
        ''' material. XmlSerializer writes each of those elements only when its flag is True, and
        ''' sets the flag to True when the element is present on reading.
        ''' </summary>
        Private din_richtungFieldSpecified As Boolean
        Private konstruktionField As Konstruktion
        Private konstruktionFieldSpecified As Boolean
        Private materialField As Material
        Private materialFieldSpecified As Boolean
        Private bezeichnungField As String
        Private positionstextField As String
        ''' <summary>
        ''' The six price Doubles are stored independently of one another. Nothing in this class
        ''' derives one price from another or checks that they agree, so the caller must keep them
        ''' consistent.
        ''' </summary>
        Private einzelpreisField As Double
        Private einzelpreis_bruttoField As Double
        Private einzelpreis_nettoField As Double
        Private preisField As Double
        Private preis_bruttoField As Double
        Private preis_nettoField As Double
        Private waehrungField As String
        Private wechselkursField As Double
        Private informationenField As Information
        Private koordinatenField As Koordinaten
        ''' <summary>
        ''' The two array fields are serialized as repeated sibling elements with no wrapper
        ''' element. A Nothing array writes no elements at all.
        ''' </summary>
        Private zubehoerField() As Zubehoer
        Private farbenField() As Farbe
        Private glasaussenField As Glas
        Private glasmitteField As Glas
        Private glasinnenField As Glas
        Private psiField As String
        Private udoorpanelField As String
        Private ugField As String
        Private upField As String
        Private gewichtField As Double

        ''' <summary>
        ''' Raised from RaisePropertyChanged after each setter stores its value. It fires on every
        ''' assignment, even when the new value equals the old one.
        ''' </summary>
        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' XmlSerializer needs this public parameterless constructor to create instances while
        ''' reading. All fields start at their defaults: Nothing for strings and references, 0 for
        ''' numbers, False for the Specified flags.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' XmlSerializer requires an Order on every serialized member once any member has one. A
        ''' new property therefore needs its own Order value, or it must be marked XmlIgnore, or
        ''' serializing the type fails.
        ''' </summary>
        <XmlElementAttribute(Form:=XmlSchemaForm.Unqualified, Order:=0)>
        Public Property id() As String
            Get
                Return Me.idField
            End Get
            Set(value As String)
                Me.idField = value
                ' The string passed here must match the property name exactly, because bindings
                ' use it to find the property to refresh. A renamed property needs this literal
                ' changed as well.
                Me.RaisePropertyChanged("id")
            End Set
        End Property

        <XmlElementAttribute(Form:=XmlSchemaForm.Unqualified, Order:=1)>
        Public Property serie() As String
            Get
                Return Me.serieField
            End Get
            Set(value As String)
                Me.serieField = value
                Me.RaisePropertyChanged("serie")
            End Set
        End Property

        <XmlElementAttribute(Form:=XmlSchemaForm.Unqualified, Order:=2)>
        Public Property modell() As String
            Get
                Return Me.modellField
            End Get
            Set(value As String)
                Me.modellField = value
                Me.RaisePropertyChanged("modell")
            End Set
        End Property

        <XmlElementAttribute(Form:=XmlSchemaForm.Unqualified, Order:=3)>
        Public Property aktionsnummer() As String
            Get
                Return Me.aktionsnummerField
            End Get
            Set(value As String)
                Me.aktionsnummerField = value
                Me.RaisePropertyChanged("aktionsnummer")
            End Set
        End Property

        ''' <summary>
        ''' The value is serialized through XmlConvert, so 12.5 is written as 12.5 whatever the
        ''' thread culture is. It is written as the fifth child element, at Order 4.
        ''' </summary>
        <XmlElementAttribute(Form:=XmlSchemaForm.Unqualified, Order:=4)>
        Public Property breite_fuellung() As Double
            Get
                Return Me.breite_fuellungField
            End Get
            Set(value As Double)
                Me.breite_fuellungField = value
                Me.RaisePropertyChanged("breite_fuellung")
            End Set
        End Property

        <XmlElementAttribute(Form:=XmlSchemaForm.Unqualified, Order:=5)>
        Public Property hoehe_fuellung() As Double
            Get
                Return Me.hoehe_fuellungField
            End Get
            Set(value As Double)
                Me.hoehe_fuellungField = value
                Me.RaisePropertyChanged("hoehe_fuellung")
            End Set
        End Property

        <XmlElementAttribute(Form:=XmlSchemaForm.Unqualified, Order:=6)>
        Public Property staerke_fuellung() As Double
            Get
                Return Me.staerke_fuellungField
            End Get
            Set(value As Double)
                Me.staerke_fuellungField = value
                Me.RaisePropertyChanged("staerke_fuellung")
            End Set
        End Property

        ''' <summary>
        ''' din_richtung is written only when din_richtungSpecified is True. For example, setting
        ''' din_richtung alone and serializing produces no din_richtung element, while a document
        ''' that contains the element deserializes with din_richtungSpecified set to True.
        ''' </summary>
        <XmlElementAttribute(Form:=XmlSchemaForm.Unqualified, Order:=7)>
        Public Property din_richtung() As Din
            Get
                Return Me.din_richtungField
            End Get
            Set(value As Din)
                Me.din_richtungField = value
                Me.RaisePropertyChanged("din_richtung")
            End Set
        End Property

        ''' <summary>
        ''' XmlIgnore keeps this flag out of the XML itself. It acts only as the switch
        ''' XmlSerializer checks for the din_richtung element, and because it is ignored it needs no
        ''' Order value.
        ''' </summary>
        <XmlIgnoreAttribute()>
        Public Property din_richtungSpecified() As Boolean
            Get
                Return Me.din_richtungFieldSpecified
            End Get
            Set(value As Boolean)
                Me.din_richtungFieldSpecified = value
                Me.RaisePropertyChanged("din_richtungSpecified")
            End Set
        End Property

        ''' <summary>
        ''' The same Specified pairing applies here: konstruktion reaches the XML only when
        ''' konstruktionSpecified is True.
        ''' </summary>
        <XmlElementAttribute(Form:=XmlSchemaForm.Unqualified, Order:=8)>
        Public Property konstruktion() As Konstruktion
            Get
                Return Me.konstruktionField
            End Get
            Set(value As Konstruktion)
                Me.konstruktionField = value
                Me.RaisePropertyChanged("konstruktion")
            End Set
        End Property

        ''' <summary>
        ''' This flag gates konstruktion and is never serialized itself. A setter on one property of
        ''' the pair does not change the other, so a caller that assigns konstruktion must also set
        ''' this flag.
        ''' </summary>
        <XmlIgnoreAttribute()>
        Public Property konstruktionSpecified() As Boolean
            Get
                Return Me.konstruktionFieldSpecified
            End Get
            Set(value As Boolean)
                Me.konstruktionFieldSpecified = value
                Me.RaisePropertyChanged("konstruktionSpecified")
            End Set
        End Property

        ''' <summary>
        ''' material follows the same pattern, and is omitted from the output unless
        ''' materialSpecified is True.
        ''' </summary>
        <XmlElementAttribute(Form:=XmlSchemaForm.Unqualified, Order:=9)>
        Public Property material() As Material
            Get
                Return Me.materialField
            End Get
            Set(value As Material)
                Me.materialField = value
                Me.RaisePropertyChanged("material")
            End Set
        End Property

        ''' <summary>
        ''' This flag gates material and is set to True only when the material element appears in
        ''' the input.
        ''' </summary>
        <XmlIgnoreAttribute()>
        Public Property materialSpecified() As Boolean
            Get
                Return Me.materialFieldSpecified
            End Get
            Set(value As Boolean)
                Me.materialFieldSpecified = value
                Me.RaisePropertyChanged("materialSpecified")
            End Set
        End Property

        <XmlElementAttribute(Form:=XmlSchemaForm.Unqualified, Order:=10)>
        Public Property bezeichnung() As String
            Get
                Return Me.bezeichnungField
            End Get
            Set(value As String)
                Me.bezeichnungField = value
                Me.RaisePropertyChanged("bezeichnung")
            End Set
        End Property

        <XmlElementAttribute(Form:=XmlSchemaForm.Unqualified, Order:=11)>
        Public Property positionstext() As String
            Get
                Return Me.positionstextField
            End Get
            Set(value As String)
                Me.positionstextField = value
                Me.RaisePropertyChanged("positionstext")
            End Set
        End Property

        ''' <summary>
        ''' einzelpreis, einzelpreis_brutto and einzelpreis_netto are separate elements at Orders 12
        ''' to 14. The setters do no calculation between them.
        ''' </summary>
        <XmlElementAttribute(Form:=XmlSchemaForm.Unqualified, Order:=12)>
        Public Property einzelpreis() As Double
            Get
                Return Me.einzelpreisField
            End Get
            Set(value As Double)
                Me.einzelpreisField = value
                Me.RaisePropertyChanged("einzelpreis")
            End Set
        End Property

        <XmlElementAttribute(Form:=XmlSchemaForm.Unqualified, Order:=13)>
        Public Property einzelpreis_brutto() As Double
            Get
                Return Me.einzelpreis_bruttoField
            End Get
            Set(value As Double)
                Me.einzelpreis_bruttoField = value
                Me.RaisePropertyChanged("einzelpreis_brutto")
            End Set
        End Property

        <XmlElementAttribute(Form:=XmlSchemaForm.Unqualified, Order:=14)>
        Public Property einzelpreis_netto() As Double
            Get
                Return Me.einzelpreis_nettoField
            End Get
            Set(value As Double)
                Me.einzelpreis_nettoField = value
                Me.RaisePropertyChanged("einzelpreis_netto")
            End Set
        End Property

        ''' <summary>
        ''' preis, preis_brutto and preis_netto follow at Orders 15 to 17. Like the unit prices,
        ''' they are stored exactly as assigned.
        ''' </summary>
        <XmlElementAttribute(Form:=XmlSchemaForm.Unqualified, Order:=15)>
        Public Property preis() As Double
            Get
                Return Me.preisField
            End Get
            Set(value As Double)
                Me.preisField = value
                Me.RaisePropertyChanged("preis")
            End Set
        End Property

        <XmlElementAttribute(Form:=XmlSchemaForm.Unqualified, Order:=16)>
        Public Property preis_brutto() As Double
            Get
                Return Me.preis_bruttoField
            End Get
            Set(value As Double)
                Me.preis_bruttoField = value
                Me.RaisePropertyChanged("preis_brutto")
            End Set
        End Property

        <XmlElementAttribute(Form:=XmlSchemaForm.Unqualified, Order:=17)>
        Public Property preis_netto() As Double
            Get
                Return Me.preis_nettoField
            End Get
            Set(value As Double)
                Me.preis_nettoField = value
                Me.RaisePropertyChanged("preis_netto")
            End Set
        End Property

        <XmlElementAttribute(Form:=XmlSchemaForm.Unqualified, Order:=18)>
        Public Property waehrung() As String
            Get
                Return Me.waehrungField
            End Get
            Set(value As String)
                Me.waehrungField = value
                Me.RaisePropertyChanged("waehrung")
            End Set
        End Property

        ''' <summary>
        ''' wechselkurs is a Double with no Specified flag, so it is always written. An unset rate
        ''' appears as 0 rather than being omitted.
        ''' </summary>
        <XmlElementAttribute(Form:=XmlSchemaForm.Unqualified, Order:=19)>
        Public Property wechselkurs() As Double
            Get
                Return Me.wechselkursField
            End Get
            Set(value As Double)
                Me.wechselkursField = value
                Me.RaisePropertyChanged("wechselkurs")
            End Set
        End Property

        ''' <summary>
        ''' informationen holds a nested Information object that is serialized as a child element. A
        ''' Nothing value omits the element.
        ''' </summary>
        <XmlElementAttribute(Form:=XmlSchemaForm.Unqualified, Order:=20)>
        Public Property informationen() As Information
            Get
                Return Me.informationenField
            End Get
            Set(value As Information)
                Me.informationenField = value
                Me.RaisePropertyChanged("informationen")
            End Set
        End Property

        <XmlElementAttribute(Form:=XmlSchemaForm.Unqualified, Order:=21)>
        Public Property koordinaten() As Koordinaten
            Get
                Return Me.koordinatenField
            End Get
            Set(value As Koordinaten)
                Me.koordinatenField = value
                Me.RaisePropertyChanged("koordinaten")
            End Set
        End Property

        ''' <summary>
        ''' The explicit element name makes each array item a separate zubehoer element placed
        ''' directly under this model's element. Replacing the array raises one notification, but
        ''' changing an item inside it raises none here.
        ''' </summary>
        <XmlElementAttribute("zubehoer", Form:=XmlSchemaForm.Unqualified, Order:=22)>
        Public Property zubehoer() As Zubehoer()
            Get
                Return Me.zubehoerField
            End Get
            Set(value As Zubehoer())
                Me.zubehoerField = value
                Me.RaisePropertyChanged("zubehoer")
            End Set
        End Property

        ''' <summary>
        ''' Each colour is written as its own farben element. The element name is therefore singular
        ''' per item even though the property holds the whole array.
        ''' </summary>
        <XmlElementAttribute("farben", Form:=XmlSchemaForm.Unqualified, Order:=23)>
        Public Property farben() As Farbe()
            Get
                Return Me.farbenField
            End Get
            Set(value As Farbe())
                Me.farbenField = value
                Me.RaisePropertyChanged("farben")
            End Set
        End Property

        ''' <summary>
        ''' glasaussen, glasmitte and glasinnen share the Glas type and differ only by element name
        ''' and Order. Each is omitted when Nothing.
        ''' </summary>
        <XmlElementAttribute(Form:=XmlSchemaForm.Unqualified, Order:=24)>
        Public Property glasaussen() As Glas
            Get
                Return Me.glasaussenField
            End Get
            Set(value As Glas)
                Me.glasaussenField = value
                Me.RaisePropertyChanged("glasaussen")
            End Set
        End Property

        <XmlElementAttribute(Form:=XmlSchemaForm.Unqualified, Order:=25)>
        Public Property glasmitte() As Glas
            Get
                Return Me.glasmitteField
            End Get
            Set(value As Glas)
                Me.glasmitteField = value
                Me.RaisePropertyChanged("glasmitte")
            End Set
        End Property

        <XmlElementAttribute(Form:=XmlSchemaForm.Unqualified, Order:=26)>
        Public Property glasinnen() As Glas
            Get
                Return Me.glasinnenField
            End Get
            Set(value As Glas)
                Me.glasinnenField = value
                Me.RaisePropertyChanged("glasinnen")
            End Set
        End Property

        ''' <summary>
        ''' The four thermal values (psi, udoorpanel, ug, up) are kept as strings, so the XML text
        ''' is passed through unparsed. A Nothing value drops the element.
        ''' </summary>
        <XmlElementAttribute(Form:=XmlSchemaForm.Unqualified, Order:=27)>
        Public Property psi() As String
            Get
                Return Me.psiField
            End Get
            Set(value As String)
                Me.psiField = value
                Me.RaisePropertyChanged("psi")
            End Set
        End Property

        <XmlElementAttribute(Form:=XmlSchemaForm.Unqualified, Order:=28)>
        Public Property udoorpanel() As String
            Get
                Return Me.udoorpanelField
            End Get
            Set(value As String)
                Me.udoorpanelField = value
                Me.RaisePropertyChanged("udoorpanel")
            End Set
        End Property

        <XmlElementAttribute(Form:=XmlSchemaForm.Unqualified, Order:=29)>
        Public Property ug() As String
            Get
                Return Me.ugField
            End Get
            Set(value As String)
                Me.ugField = value
                Me.RaisePropertyChanged("ug")
            End Set
        End Property

        <XmlElementAttribute(Form:=XmlSchemaForm.Unqualified, Order:=30)>
        Public Property up() As String
            Get
                Return Me.upField
            End Get
            Set(value As String)
                Me.upField = value
                Me.RaisePropertyChanged("up")
            End Set
        End Property

        ''' <summary>
        ''' gewicht is the last element, at Order 31, and like the other Doubles it is always
        ''' written.
        ''' </summary>
        <XmlElementAttribute(Form:=XmlSchemaForm.Unqualified, Order:=31)>
        Public Property gewicht() As Double
            Get
                Return Me.gewichtField
            End Get
            Set(value As Double)
                Me.gewichtField = value
                Me.RaisePropertyChanged("gewicht")
            End Set
        End Property

        ''' <summary>
        ''' Shared by every setter in this class. Raising the event with no subscribers does
        ''' nothing, so the setters behave the same with or without a bound view.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End Sub

    End Class

    ''' <summary>
    ''' Carries the descriptive data nested under a model's informationen element. It uses the same
    ''' namespace, Order and notification pattern as Modellkonfiguration.
    ''' </summary>
    <Serializable(),
     GeneratedCode("System.Xml", "4.0.30319.34234"),
     DebuggerStepThrough(),
     DesignerCategory("code"),
     XmlType([Namespace]:="http://ws.gate.addon.caponline.dpi.com/")>
    Public Class Information
        Implements INotifyPropertyChanged

        ''' <summary>
        ''' All eight fields are strings, so each element is omitted when Nothing and written as
        ''' text otherwise. No format is checked for any of them, including document_guid or
        ''' document_url.
        ''' </summary>
        Private kommissionField As String
        Private kunden_nrField As String
        Private bearbeiterField As String
        Private nameField As String
        Private bemerkungField As String
        Private document_guidField As String
        Private document_urlField As String
        Private qr_codeField As String

        ''' <summary>
        ''' The notification is independent of the owning model: a change here raises this object's
        ''' event, not the model's.
        ''' </summary>
        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Orders 0 to 7 fix the child sequence, running from kommission through to qr_code.
        ''' </summary>
        <XmlElementAttribute(Form:=XmlSchemaForm.Unqualified, Order:=0)>
        Public Property kommission() As String
            Get
                Return Me.kommissionField
            End Get
            Set(value As String)
                Me.kommissionField = value
                Me.RaisePropertyChanged("kommission")
            End Set
        End Property

        <XmlElementAttribute(Form:=XmlSchemaForm.Unqualified, Order:=1)>
        Public Property kunden_nr() As String
            Get
                Return Me.kunden_nrField
            End Get
            Set(value As String)
                Me.kunden_nrField = value
                Me.RaisePropertyChanged("kunden_nr")
            End Set
        End Property

        <XmlElementAttribute(Form:=XmlSchemaForm.Unqualified, Order:=2)>
        Public Property bearbeiter() As String
            Get
                Return Me.bearbeiterField
            End Get
            Set(value As String)
                Me.bearbeiterField = value
                Me.RaisePropertyChanged("bearbeiter")
            End Set
        End Property

        <XmlElementAttribute(Form:=XmlSchemaForm.Unqualified, Order:=3)>
        Public Property name() As String
            Get
                Return Me.nameField
            End Get
            Set(value As String)
                Me.nameField = value
                Me.RaisePropertyChanged("name")
            End Set
        End Property

        <XmlElementAttribute(Form:=XmlSchemaForm.Unqualified, Order:=4)>
        Public Property bemerkung() As String
            Get
                Return Me.bemerkungField
            End Get
            Set(value As String)
                Me.bemerkungField = value
                Me.RaisePropertyChanged("bemerkung")
            End Set
        End Property

        ''' <summary>
        ''' The value is kept as a string and is not parsed as a Guid, so any text round-trips
        ''' unchanged.
        ''' </summary>
        <XmlElementAttribute(Form:=XmlSchemaForm.Unqualified, Order:=5)>
        Public Property document_guid() As String
            Get
                Return Me.document_guidField
            End Get
            Set(value As String)
                Me.document_guidField = value
                Me.RaisePropertyChanged("document_guid")
            End Set
        End Property

        <XmlElementAttribute(Form:=XmlSchemaForm.Unqualified, Order:=6)>
        Public Property document_url() As String
            Get
                Return Me.document_urlField
            End Get
            Set(value As String)
                Me.document_urlField = value
                Me.RaisePropertyChanged("document_url")
            End Set
        End Property

        <XmlElementAttribute(Form:=XmlSchemaForm.Unqualified, Order:=7)>
        Public Property qr_code() As String
            Get
                Return Me.qr_codeField
            End Get
            Set(value As String)
                Me.qr_codeField = value
                Me.RaisePropertyChanged("qr_code")
            End Set
        End Property

        ''' <summary>
        ''' This is this class's own copy of the helper, called only by the setters of Information.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End Sub

    End Class

    ''' <summary>
    ''' Describes one glass layer. The same class is reused for the outer, middle and inner
    ''' positions of a model.
    ''' </summary>
    <Serializable(),
     GeneratedCode("System.Xml", "4.0.30319.34234"),
     DebuggerStepThrough(),
     DesignerCategory("code"),
     XmlType([Namespace]:="http://ws.gate.addon.caponline.dpi.com/")>
    Public Class Glas
        Implements INotifyPropertyChanged

        ''' <summary>
        ''' These three string fields map to the elements bezeichnung, name and typ, at Orders 0 to
        ''' 2.
        ''' </summary>
        Private bezeichnungField As String
        Private nameField As String
        Private typField As String

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        Public Sub New()
            MyBase.New()
        End Sub

        <XmlElementAttribute(Form:=XmlSchemaForm.Unqualified, Order:=0)>
        Public Property bezeichnung() As String
            Get
                Return Me.bezeichnungField
            End Get
            Set(value As String)
                Me.bezeichnungField = value
                Me.RaisePropertyChanged("bezeichnung")
            End Set
        End Property

        <XmlElementAttribute(Form:=XmlSchemaForm.Unqualified, Order:=1)>
        Public Property name() As String
            Get
                Return Me.nameField
            End Get
            Set(value As String)
                Me.nameField = value
                Me.RaisePropertyChanged("name")
            End Set
        End Property

        <XmlElementAttribute(Form:=XmlSchemaForm.Unqualified, Order:=2)>
        Public Property typ() As String
            Get
                Return Me.typField
            End Get
            Set(value As String)
                Me.typField = value
                Me.RaisePropertyChanged("typ")
            End Set
        End Property

        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End Sub

    End Class

    ''' <summary>
    ''' Describes one colour entry within the model's farben sequence. It shares the first three
    ''' element names and orders with Glas and adds ral and bereich.
    ''' </summary>
    <Serializable(),
     GeneratedCode("System.Xml", "4.0.30319.34234"),
     DebuggerStepThrough(),
     DesignerCategory("code"),
     XmlType([Namespace]:="http://ws.gate.addon.caponline.dpi.com/")>
    Public Class Farbe
        Implements INotifyPropertyChanged

        Private bezeichnungField As String
        Private nameField As String
        Private typField As String
        ''' <summary>
        ''' ral and bereich are free strings at Orders 3 and 4, and no values are enforced.
        ''' </summary>
        Private ralField As String
        Private bereichField As String

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        Public Sub New()
            MyBase.New()
        End Sub

        <XmlElementAttribute(Form:=XmlSchemaForm.Unqualified, Order:=0)>
        Public Property bezeichnung() As String
            Get
                Return Me.bezeichnungField
            End Get
            Set(value As String)
                Me.bezeichnungField = value
                Me.RaisePropertyChanged("bezeichnung")
            End Set
        End Property

        <XmlElementAttribute(Form:=XmlSchemaForm.Unqualified, Order:=1)>
        Public Property name() As String
            Get
                Return Me.nameField
            End Get
            Set(value As String)
                Me.nameField = value
                Me.RaisePropertyChanged("name")
            End Set
        End Property

        <XmlElementAttribute(Form:=XmlSchemaForm.Unqualified, Order:=2)>
        Public Property typ() As String
            Get
                Return Me.typField
            End Get
            Set(value As String)
                Me.typField = value
                Me.RaisePropertyChanged("typ")
            End Set
        End Property

        <XmlElementAttribute(Form:=XmlSchemaForm.Unqualified, Order:=3)>
        Public Property ral() As String
            Get
                Return Me.ralField
            End Get
            Set(value As String)
                Me.ralField = value
                Me.RaisePropertyChanged("ral")
            End Set
        End Property

        <XmlElementAttribute(Form:=XmlSchemaForm.Unqualified, Order:=4)>
        Public Property bereich() As String
            Get
                Return Me.bereichField
            End Get
            Set(value As String)
                Me.bereichField = value
                Me.RaisePropertyChanged("bereich")
            End Set
        End Property

        ''' <summary>
        ''' Each Farbe instance notifies only its own subscribers, so a listener on the model does
        ''' not see changes made inside a colour.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End Sub

    End Class

    ''' <summary>
    ''' Describes one accessory entry that appears as a zubehoer element under a model.
    ''' </summary>
    <Serializable(),
     GeneratedCode("System.Xml", "4.0.30319.34234"),
     DebuggerStepThrough(),
     DesignerCategory("code"),
     XmlType([Namespace]:="http://ws.gate.addon.caponline.dpi.com/")>
    Public Class Zubehoer
        Implements INotifyPropertyChanged

        ''' <summary>
        ''' Two string fields, bezeichnung and name, at Orders 0 and 1. Each is omitted from the
        ''' output when Nothing.
        ''' </summary>
        Private bezeichnungField As String
        Private nameField As String

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        Public Sub New()
            MyBase.New()
        End Sub

        <XmlElementAttribute(Form:=XmlSchemaForm.Unqualified, Order:=0)>
        Public Property bezeichnung() As String
            Get
                Return Me.bezeichnungField
            End Get
            Set(value As String)
                Me.bezeichnungField = value
                Me.RaisePropertyChanged("bezeichnung")
            End Set
        End Property

        <XmlElementAttribute(Form:=XmlSchemaForm.Unqualified, Order:=1)>
        Public Property name() As String
            Get
                Return Me.nameField
            End Get
            Set(value As String)
                Me.nameField = value
                Me.RaisePropertyChanged("name")
            End Set
        End Property

        ''' <summary>
        ''' This helper is the Zubehoer counterpart of the other classes' RaisePropertyChanged, with
        ''' the same behaviour.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End Sub

    End Class

End Namespace
