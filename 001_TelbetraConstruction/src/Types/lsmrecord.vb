Option Strict On
Option Explicit On

Imports Telbetra.Construction.Text
Imports Telbetra.Framework.IO
Imports Telbetra.Framework

Namespace Types
    ''' <summary>
    ''' Fixed-length record for one item of a design. The field list appears four times, in the
    ''' declarations, Deserialize, SizeOf and Serialize, and Clone copies every field by hand. All
    ''' four lists must keep the same fields in the same order, or stored bytes are read into the
    ''' wrong fields.
    ''' </summary>
    Public NotInheritable Class lsmrecord
        Implements ISimpleCloneable(Of lsmrecord)
        Implements ITransformable

#Region "Declarations"

        ''' <summary>
        ''' The order of these declarations matches the order in which Serialize writes the fields
        ''' and Deserialize reads them. Moving or inserting a field here means changing SizeOf,
        ''' Serialize, Deserialize and Clone in the same way.
        ''' </summary>
        Private m_satzken As Short

        ''' <summary>
        ''' Each FixedString gets its length here, and every setter rebuilds the value at this same
        ''' length. The declared number therefore fixes that field's share of the record for the
        ''' whole life of the object.
        ''' </summary>
        Private m_atnr As New FixedString(8)
        ''' <summary>
        ''' atnrind is a plain Short, and its setter stores any value, negative ones included. It is
        ''' the third field in every list, written straight after the length-8 atnr and before pos.
        ''' </summary>
        Private m_atnrind As Short

        ''' <summary>
        ''' pos has the same length, 8, as atnr. Its initializer creates it before either
        ''' constructor body runs, so the field exists from the start and its setter keeps it from
        ''' ever becoming Nothing.
        ''' </summary>
        Private m_pos As New FixedString(8)
        ''' <summary>
        ''' Neither constructor sets posken. A fresh record therefore holds ChrW(0), the default
        ''' Char value, until the setter, Clone or Deserialize writes it.
        ''' </summary>
        Private m_posken As Char
        ''' <summary>
        ''' posind closes the pos group. pos, posken and posind are read and written as three
        ''' neighbouring fields, and moving any one of them shifts every field that follows it in
        ''' the stored bytes.
        ''' </summary>
        Private m_posind As Short

        ''' <summary>
        ''' lfnr is a 32-bit Integer, while lauf and feld around it are 16-bit Shorts. Changing the
        ''' type of any of them changes its width, and with it every later field's position in the
        ''' stored record.
        ''' </summary>
        Private m_lfnr As Integer
        Private m_lauf As Short
        ''' <summary>
        ''' stck is a Single, so it can hold fractional values. Its setter stores any Single as
        ''' given, including zero, negative values, NaN or infinity.
        ''' </summary>
        Private m_stck As Single
        Private m_feld As Short

        ''' <summary>
        ''' system and sSystemvariante both have length 20 and are written one after the other. Each
        ''' setter rebuilds its value at 20, whatever the length of the FixedString passed in.
        ''' </summary>
        Private m_system As New FixedString(20)
        Private m_sSystemvariante As New FixedString(20)

        ''' <summary>
        ''' ptrLSP and ptrSKO are kept only as Integer values. This class copies, writes and reads
        ''' them but never uses them to reach any other record.
        ''' </summary>
        Private m_ptrLSP As Integer
        Private m_ptrSKO As Integer

        ''' <summary>
        ''' A VB array declared with (3) has indices 0 to 3, so br and hoe each hold four values,
        ''' not three. The setters only accept arrays of exactly this element count.
        ''' </summary>
        Private m_br(3) As Single
        ''' <summary>
        ''' hoe mirrors br. It holds four Singles, is zeroed in New(), must be given exactly four
        ''' values through its setter, and is written directly after br.
        ''' </summary>
        Private m_hoe(3) As Single

        ''' <summary>
        ''' glsbr and glshoe are single Singles, not arrays. Unlike br and hoe, their setters apply
        ''' no length or null check.
        ''' </summary>
        Private m_glsbr As Single
        Private m_glshoe As Single

        ''' <summary>
        ''' bschbr and bschhoe follow the gls pair in every field list. Like that pair, they are two
        ''' separate Singles rather than one array.
        ''' </summary>
        Private m_bschbr As Single
        Private m_bschhoe As Single

        ''' <summary>
        ''' ebeschl also holds four values, indices 0 to 3.
        ''' </summary>
        Private m_ebeschl(3) As Single

        ''' <summary>
        ''' anschl has length 5 and anschlbez beside it has length 100. Copying one into the other
        ''' through a setter resizes the value to the target field's own length, not the source's.
        ''' </summary>
        Private m_anschl As New FixedString(5) 'app Scharnierart

        Private m_anschlbez As New FixedString(100)


        ''' <summary>
        ''' The layout interleaves texts and Chars in the order mvw, mvwlage, mvs, mvslage.
        ''' Serialize, Deserialize, SizeOf and Clone all keep this order rather than grouping the
        ''' two texts together.
        ''' </summary>
        Private m_mvw As New FixedString(4)
        Private m_mvwlage As Char
        Private m_mvs As New FixedString(4)
        Private m_mvslage As Char

        ' Griff
        Private m_koordbr As New FixedString(2)
        ''' <summary>
        ''' koordbr and koordhoe are stored as length-2 FixedStrings, not as numbers. This class
        ''' does no numeric conversion on them.
        ''' </summary>
        Private m_koordhoe As New FixedString(2)
        ''' <summary>
        ''' grf has length 6, the same as sGrfErf and sGrfVorgabe further down. grflage is its Char
        ''' companion, in the same text-then-Char pattern as mvw and mvs.
        ''' </summary>
        Private m_grf As New FixedString(6)
        Private m_grflage As Char

        ''' <summary>
        ''' posart through anzkopp are five Shorts written back to back. Because they share one
        ''' type, swapping two of them leaves the record size unchanged, but bytes written before
        ''' the swap would then be read into each other's fields.
        ''' </summary>
        Private m_posart As Short
        Private m_stckart As Short
        Private m_element As Short
        Private m_feldneu As Short
        Private m_anzkopp As Short

        ''' <summary>
        ''' anzahl directly follows anzkopp in every list, even though a blank line separates them
        ''' here.
        ''' </summary>
        Private m_anzahl As Short

        ''' <summary>
        ''' entwabstand and duebeln each have length 2. Each is followed by a length-100 text,
        ''' bemEntw and bemDueb respectively, in the same text-then-long-text order in all four
        ''' lists.
        ''' </summary>
        Private m_entwabstand As New FixedString(2)
        Private m_bemEntw As New FixedString(100)
        Private m_duebeln As New FixedString(2)
        Private m_bemDueb As New FixedString(100)

        'Sprossen
        Private m_sprtyp As New FixedString(9)
        ''' <summary>
        ''' sprtyp, sprvar and sprbez have lengths 9, 19 and 150. At 150, sprbez is the longest text
        ''' field of the record.
        ''' </summary>
        Private m_sprvar As New FixedString(19)
        Private m_sprbez As New FixedString(150)

        'FIBs für fügeprimitiv
        Private m_falzFIB As New FixedStringCollection(3, 11)

        ''' <summary>
        ''' The bound 10 gives eleven elements, indices 0 to 10.
        ''' </summary>
        Private m_EinlbrUnten(10) As Single '--- extra Einlagebreite

        ''' <summary>
        ''' sKbezBild (length 5) is followed by the Char sKbezStil. A record built with New() keeps
        ''' ChrW(0) in sKbezStil until something assigns it.
        ''' </summary>
        Private m_sKbezBild As New FixedString(5)
        Private m_sKbezStil As Char

        ''' <summary>
        ''' sBesTyp has length 8. It is followed directly by two Shorts, iBS3key and iAnzSprR, in
        ''' that order in every list.
        ''' </summary>
        Private m_sBesTyp As New FixedString(8)
        Private m_iBS3key As Short
        Private m_iAnzSprR As Short              ' SprossAnzahl

        ''' <summary>
        ''' sRahmenform, length 5, comes before the Singles eMinBldX and eMinBldY. The setters of
        ''' those two take any value without a range check.
        ''' </summary>
        Private m_sRahmenform As New FixedString(5)
        Private m_eMinBldX As Single                  ' SONDERKONSTRUKTIONSKENNUNG EINGABEBREITE'
        Private m_eMinBldY As Single                  ' SONDERKONSTRUKTIONSKENNUNG EINGABEHÖHE'
        ''' <summary>
        ''' lPtrLspCnc is an Integer like ptrLSP and ptrSKO. This class only copies, writes and
        ''' reads it.
        ''' </summary>
        Private m_lPtrLspCnc As Integer               ' Pointer auf lspCnc-Record
        ''' <summary>
        ''' sGrfErf and sGrfVorgabe are both length 6, the same as grf. A value moved between these
        ''' three fields keeps its full length.
        ''' </summary>
        Private m_sGrfErf As New FixedString(6)
        Private m_sGrfVorgabe As New FixedString(6)
        ''' <summary>
        ''' sSystemBez, length 30, is a separate field from system and sSystemvariante. No setter
        ''' keeps them in step, so each one has to be set on its own.
        ''' </summary>
        Private m_sSystemBez As New FixedString(30) ' System,Bezeichung
        ''' <summary>
        ''' eGlaslFalzBr and eGlaslFalzHoe are two Singles written as a pair, in this order, and
        ''' copied one by one in Clone.
        ''' </summary>
        Private m_eGlaslFalzBr As Single
        Private m_eGlaslFalzHoe As Single
        ''' <summary>
        ''' sFlgAufgang is a lone Char between two Singles and sEinzelTyp. It starts at ChrW(0) in a
        ''' new record.
        ''' </summary>
        Private m_sFlgAufgang As Char
        ''' <summary>
        ''' sEinzelTyp has length 20. It is followed by sBesOpType and sBesOpDir, both length 3, and
        ''' then the Char sBesOpStop.
        ''' </summary>
        Private m_sEinzelTyp As New FixedString(20)
        Private m_sBesOpType As New FixedString(3)
        Private m_sBesOpDir As New FixedString(3)
        Private m_sBesOpStop As Char
        ''' <summary>
        ''' lPabv and lPabb are Integers written consecutively. They come just before the run of
        ''' Shorts that starts with iAeIrRahmen.
        ''' </summary>
        Private m_lPabv As Integer
        Private m_lPabb As Integer
        ''' <summary>
        ''' iAeIrRahmen through iPrfModellnummer are seven consecutive Shorts. As with the earlier
        ''' run, their shared type means a reordering here changes meaning without changing size.
        ''' </summary>
        Private m_iAeIrRahmen As Short
        Private m_iStulpFeldLO As Short
        Private m_iStulpFeldRU As Short
        Private m_iStulpLage As Short
        ''' <summary>
        ''' The setter accepts any Short. Nothing in this class limits the value to the two codes
        ''' listed in the trailing comment, and a new record starts at 0.
        ''' </summary>
        Private m_iPrfAendModus As Short         '// 1:frei, 2:fest
        Private m_iPrfRahmenForm As Short
        Private m_iPrfModellnummer As Short
        ''' <summary>
        ''' ePrfFlgGewicht, ePrfQm and ePrfLfm are three Singles. eFlgGewicht further down is a
        ''' separate field, and no setter keeps it in step with ePrfFlgGewicht.
        ''' </summary>
        Private m_ePrfFlgGewicht As Single
        Private m_ePrfQm As Single
        Private m_ePrfLfm As Single
        ''' <summary>
        ''' tSprBild holds ten lsmSprossenbilder entries, indices 0 to 9.
        ''' </summary>
        Private m_tSprBild(9) As lsmSprossenbilder
        ''' <summary>
        ''' iUrFlgNr sits between tSprBild and iPrfStulpvar in every field list.
        ''' </summary>
        Private m_iUrFlgNr As Short
        ''' <summary>
        ''' The bound 1 gives two elements, indices 0 and 1. The same applies to m_eOffsetFlgAussen.
        ''' </summary>
        Private m_iPrfStulpvar(1) As Short
        ''' <summary>
        ''' ePrfFlaechenAnteil, a Single, and sPrfPreisgruppe, length 20, follow the two-element
        ''' iPrfStulpvar.
        ''' </summary>
        Private m_ePrfFlaechenAnteil As Single
        Private m_sPrfPreisgruppe As New FixedString(20)

        ''' <summary>
        ''' iAnzUmr (Short) and lPtrUmr (Integer) are stored side by side. This class never checks
        ''' one against the other.
        ''' </summary>
        Private m_iAnzUmr As Short
        Private m_lPtrUmr As Integer
        Private m_eFlgGewicht As Single
        ''' <summary>
        ''' iUmrissGespiegelt is a Short, not a Boolean, so any value from -32768 to 32767 is kept
        ''' and written as given.
        ''' </summary>
        Private m_iUmrissGespiegelt As Short
        Private m_eOffsetFlgAussen(1) As Single
        ''' <summary>
        ''' The four iNichtAuswerten Shorts are independent. Setting iNichtAuswertenGesamt leaves
        ''' the other three unchanged.
        ''' </summary>
        Private m_iNichtAuswertenGesamt As Short
        Private m_iNichtAuswertenProfile As Short
        Private m_iNichtAuswertenGlas As Short
        Private m_iNichtAuswertenBeschlag As Short
        ''' <summary>
        ''' frei has length 61 and is the last field in every list. Apart from its position, it is
        ''' declared, copied and written like any other FixedString.
        ''' </summary>
        Private m_frei As New FixedString(61)

        ''' <summary>
        ''' Serialize writes no version into the bytes. This constant is the only layout marker the
        ''' record reports through ITransformable.Version.
        ''' </summary>
        Private Const s_Version As Integer = 1
#End Region

#Region "Constructors"

        ''' <summary>
        ''' Clone starts from this constructor and then overwrites every field. Any field added
        ''' later must also be copied in Clone, or the copy keeps these start values.
        ''' </summary>
        Public Sub New()

            ' The arrays already exist through their declarations. These calls fill them with zero
            ' and give every element a defined start value.
            Utility.Initialize(m_br, 0.0F)
            ' hoe is zeroed like br. The literal 0.0F is typed Single, which matches the element
            ' type under Option Strict On.
            Utility.Initialize(m_hoe, 0.0F)
            Utility.Initialize(m_ebeschl, 0.0F)
            ' EinlbrUnten is zeroed across all eleven of its elements, indices 0 to 10.
            Utility.Initialize(m_EinlbrUnten, 0.0F)
            ' tSprBild is the only array passed without a start value. What its ten entries hold
            ' afterwards is decided by this Initialize overload alone.
            Utility.Initialize(m_tSprBild)
            ' 0S is a Short literal. It matches the Short elements of iPrfStulpvar in the same way
            ' 0.0F matches the Single arrays.
            Utility.Initialize(m_iPrfStulpvar, 0S)
            ' eOffsetFlgAussen is the last array set up here, and both of its elements become 0.
            Utility.Initialize(m_eOffsetFlgAussen, 0.0F)
        End Sub

        ''' <summary>
        ''' Field initializers run before this body, so every FixedString and array already has its
        ''' declared size when Deserialize writes into it. The byte array must follow the layout
        ''' Serialize produces.
        ''' </summary>
        Public Sub New(ByVal transformation() As Byte)

            ' This constructor skips the Utility.Initialize calls that New() makes. Each array
            ' therefore gets its contents only from what Deserialize reads.
            Deserialize(transformation)

        End Sub

#End Region

#Region "Properties"

        ''' <summary>
        ''' satzken, like every scalar property here, stores the value as given. Only the
        ''' FixedString and array properties check for Nothing or a wrong size.
        ''' </summary>
        Public Property satzken As Short
            Get
                Return m_satzken
            End Get
            Set(ByVal Value As Short)
                m_satzken = Value
            End Set
        End Property

        ''' <summary>
        ''' The getter hands out the stored FixedString instance itself. Replacing the field always
        ''' goes through the setter below, which builds a new instance.
        ''' </summary>
        Public Property atnr As FixedString
            Get
                Return m_atnr
            End Get
            Set(ByVal Value As FixedString)
                ' A null value is rejected, so this field is never Nothing. Serialize, SizeOf and
                ' Clone rely on that.
                If value Is Nothing Then Throw New ArgumentNullException("value")

                ' The caller's object is not kept. A new FixedString is built at this field's own
                ' length, so a value of another length cannot change the record size. The same
                ' pattern applies to all FixedString properties.
                m_atnr = New FixedString(m_atnr.Length, value)
            End Set
        End Property

        Public Property atnrind As Short
            Get
                Return m_atnrind
            End Get
            Set(ByVal Value As Short)
                m_atnrind = Value
            End Set
        End Property


        Public Property pos As FixedString
            Get
                Return m_pos
            End Get
            Set(ByVal Value As FixedString)
                If value Is Nothing Then Throw New ArgumentNullException("value")

                ' pos is rebuilt at length 8, the same as atnr, so a value copied from atnr to pos
                ' keeps its full length.
                m_pos = New FixedString(m_pos.Length, value)
            End Set
        End Property

        Public Property posken As Char
            Get
                Return m_posken
            End Get
            Set(ByVal Value As Char)
                m_posken = Value
            End Set
        End Property

        Public Property posind As Short
            Get
                Return m_posind
            End Get
            Set(ByVal Value As Short)
                m_posind = Value
            End Set
        End Property

        Public Property lfnr As Integer
            Get
                Return m_lfnr
            End Get
            Set(ByVal Value As Integer)
                m_lfnr = Value
            End Set
        End Property

        Public Property lauf As Short
            Get
                Return m_lauf
            End Get
            Set(ByVal Value As Short)
                m_lauf = Value
            End Set
        End Property

        Public Property stck As Single
            Get
                Return m_stck
            End Get
            Set(ByVal Value As Single)
                m_stck = Value
            End Set
        End Property

        Public Property feld As Short
            Get
                Return m_feld
            End Get
            Set(ByVal Value As Short)
                m_feld = Value
            End Set
        End Property

        Public Property system As FixedString
            Get
                Return m_system
            End Get
            Set(ByVal Value As FixedString)
                If value Is Nothing Then Throw New ArgumentNullException("value")

                m_system = New FixedString(m_system.Length, value)
            End Set
        End Property

        ''' <summary>
        ''' The property is spelled sSystemVariante, while its field is m_sSystemvariante.
        ''' Deserialize and Clone use the property, and SizeOf and Serialize use the field.
        ''' </summary>
        Public Property sSystemVariante As FixedString
            Get
                Return m_sSystemvariante
            End Get
            Set(ByVal Value As FixedString)
                If Value Is Nothing Then Throw New ArgumentNullException("value")
                m_sSystemvariante = New FixedString(m_sSystemvariante.Length, Value)
            End Set
        End Property

        ''' <summary>
        ''' ptrLSP accepts any Integer, including 0 and negative values. The same holds for ptrSKO,
        ''' lPtrLspCnc, lPabv, lPabb and lPtrUmr.
        ''' </summary>
        Public Property ptrLSP As Integer
            Get
                Return m_ptrLSP
            End Get
            Set(ByVal Value As Integer)
                m_ptrLSP = Value
            End Set
        End Property

        Public Property ptrSKO As Integer
            Get
                Return m_ptrSKO
            End Get
            Set(ByVal Value As Integer)
                m_ptrSKO = Value
            End Set
        End Property

        ''' <summary>
        ''' The getter returns the internal array itself, so callers can change single elements in
        ''' place without going through the setter.
        ''' </summary>
        Public Property br As Single()
            Get
                Return m_br
            End Get
            Set(ByVal Value As Single())

                ' The setter never replaces the array. It only copies elements into it, so the
                ' element count stays at the declared four.
                If Value Is Nothing Then Throw New ArgumentNullException("value")
                ' An array of any other length is rejected. The record layout depends on a fixed
                ' element count.
                If Not m_br.Length = Value.Length Then Throw New ArgumentOutOfRangeException("value")

                ' The count comes from Value.Length, which the check above has made equal to four.
                ' For example, {1, 2, 3, 4} is copied element by element, and the caller's array
                ' stays separate from m_br.
                Array.Copy(value, m_br, Value.Length)
            End Set
        End Property

        Public Property hoe As Single()
            Get
                ' As with br, a caller holding this array can write hoe(3) = 2.5F directly, and
                ' the next Serialize writes 2.5 for that element without any setter running.
                Return m_hoe
            End Get
            Set(ByVal Value As Single())
                If Value Is Nothing Then Throw New ArgumentNullException("value")
                If Not m_hoe.Length = Value.Length Then Throw New ArgumentOutOfRangeException("value")

                Array.Copy(Value, m_hoe, Value.Length)
            End Set
        End Property

        ''' <summary>
        ''' glsbr and the three Singles after it are scalar properties with no checks. Negative or
        ''' zero values are stored as given.
        ''' </summary>
        Public Property glsbr As Single
            Get
                Return m_glsbr
            End Get
            Set(ByVal Value As Single)
                m_glsbr = Value
            End Set
        End Property

        Public Property glshoe As Single
            Get
                Return m_glshoe
            End Get
            Set(ByVal Value As Single)
                m_glshoe = Value
            End Set
        End Property

        Public Property bschbr As Single
            Get
                Return m_bschbr
            End Get
            Set(ByVal Value As Single)
                m_bschbr = Value
            End Set
        End Property

        Public Property bschhoe As Single
            Get
                Return m_bschhoe
            End Get
            Set(ByVal Value As Single)
                m_bschhoe = Value
            End Set
        End Property

        Public Property ebeschl As Single()
            Get
                Return m_ebeschl
            End Get
            Set(ByVal Value As Single())
                If Value Is Nothing Then Throw New ArgumentNullException("value")
                ' ebeschl also needs exactly four values. A three-element array such as New
                ' Single(2) {} fails here before anything is copied, so the old values stay.
                If Not m_ebeschl.Length = Value.Length Then Throw New ArgumentOutOfRangeException("value")

                Array.Copy(Value, m_ebeschl, Value.Length)
            End Set
        End Property

        Public Property anschl As FixedString
            Get
                Return m_anschl
            End Get
            Set(ByVal Value As FixedString)
                If Value Is Nothing Then Throw New ArgumentNullException("value")

                ' A value longer or shorter than 5 given here still leaves anschl at length 5. How
                ' the content is cut or filled is up to FixedString.
                m_anschl = New FixedString(m_anschl.Length, Value)
            End Set
        End Property

        Public Property anschlbez As FixedString
            Get
                Return m_anschlbez
            End Get
            Set(ByVal Value As FixedString)
                If Value Is Nothing Then Throw New ArgumentNullException("value")

                m_anschlbez = New FixedString(m_anschlbez.Length, Value)
            End Set
        End Property

        Public Property mvw As FixedString
            Get
                Return m_mvw
            End Get
            Set(ByVal Value As FixedString)
                If Value Is Nothing Then Throw New ArgumentNullException("value")

                m_mvw = New FixedString(m_mvw.Length, Value)
            End Set
        End Property

        Public Property mvwlage As Char
            Get
                Return m_mvwlage
            End Get
            Set(ByVal Value As Char)
                m_mvwlage = Value
            End Set
        End Property

        Public Property mvs As FixedString
            Get
                Return m_mvs
            End Get
            Set(ByVal Value As FixedString)
                If Value Is Nothing Then Throw New ArgumentNullException("value")

                m_mvs = New FixedString(m_mvs.Length, Value)
            End Set
        End Property

        Public Property mvslage As Char
            Get
                Return m_mvslage
            End Get
            Set(ByVal Value As Char)
                m_mvslage = Value
            End Set
        End Property

        ' Griff
        Public Property koordbr As FixedString
            Get
                Return m_koordbr
            End Get
            Set(ByVal Value As FixedString)
                If Value Is Nothing Then Throw New ArgumentNullException("value")

                ' koordbr keeps its length of 2 after every set, the same as koordhoe below.
                m_koordbr = New FixedString(m_koordbr.Length, Value)
            End Set
        End Property

        Public Property koordhoe As FixedString
            Get
                Return m_koordhoe
            End Get
            Set(ByVal Value As FixedString)
                If Value Is Nothing Then Throw New ArgumentNullException("value")

                m_koordhoe = New FixedString(m_koordhoe.Length, Value)
            End Set
        End Property

        Public Property grf As FixedString
            Get
                Return m_grf
            End Get
            Set(ByVal Value As FixedString)
                If Value Is Nothing Then Throw New ArgumentNullException("value")

                m_grf = New FixedString(m_grf.Length, Value)
            End Set
        End Property

        Public Property grflage As Char
            Get
                Return m_grflage
            End Get
            Set(ByVal Value As Char)
                m_grflage = Value
            End Set
        End Property

        Public Property posart As Short
            Get
                Return m_posart
            End Get
            Set(ByVal Value As Short)
                m_posart = Value
            End Set
        End Property


        Public Property stckart As Short
            Get
                Return m_stckart
            End Get
            Set(ByVal Value As Short)
                m_stckart = Value
            End Set
        End Property

        Public Property element As Short
            Get
                Return m_element
            End Get
            Set(ByVal Value As Short)
                m_element = Value
            End Set
        End Property

        Public Property feldneu As Short
            Get
                Return m_feldneu
            End Get
            Set(ByVal Value As Short)
                m_feldneu = Value
            End Set
        End Property

        Public Property anzkopp As Short
            Get
                Return m_anzkopp
            End Get
            Set(ByVal Value As Short)
                m_anzkopp = Value
            End Set
        End Property


        Public Property anzahl As Short
            Get
                Return m_anzahl
            End Get
            Set(ByVal Value As Short)
                m_anzahl = Value
            End Set
        End Property
        Public Property entwabstand As FixedString
            Get
                Return m_entwabstand
            End Get
            Set(ByVal Value As FixedString)
                If Value Is Nothing Then Throw New ArgumentNullException("value")

                m_entwabstand = New FixedString(m_entwabstand.Length, Value)
            End Set
        End Property

        Public Property bemEntw As FixedString
            Get
                Return m_bemEntw
            End Get
            Set(ByVal Value As FixedString)
                If Value Is Nothing Then Throw New ArgumentNullException("value")

                m_bemEntw = New FixedString(m_bemEntw.Length, Value)
            End Set
        End Property

        Public Property duebeln As FixedString
            Get
                Return m_duebeln
            End Get
            Set(ByVal Value As FixedString)
                If Value Is Nothing Then Throw New ArgumentNullException("value")

                m_duebeln = New FixedString(m_duebeln.Length, Value)
            End Set
        End Property

        Public Property bemDueb As FixedString
            Get
                Return m_bemDueb
            End Get
            Set(ByVal Value As FixedString)
                If Value Is Nothing Then Throw New ArgumentNullException("value")

                m_bemDueb = New FixedString(m_bemDueb.Length, Value)
            End Set
        End Property

        'Sproßen
        Public Property sprtyp As FixedString
            Get
                Return m_sprtyp
            End Get
            Set(ByVal Value As FixedString)
                If Value Is Nothing Then Throw New ArgumentNullException("value")

                m_sprtyp = New FixedString(m_sprtyp.Length, Value)
            End Set
        End Property

        Public Property sprvar As FixedString
            Get
                Return m_sprvar
            End Get
            Set(ByVal Value As FixedString)
                If Value Is Nothing Then Throw New ArgumentNullException("value")

                m_sprvar = New FixedString(m_sprvar.Length, Value)
            End Set
        End Property

        Public Property sprbez As FixedString
            Get
                Return m_sprbez
            End Get
            Set(ByVal Value As FixedString)
                If Value Is Nothing Then Throw New ArgumentNullException("value")

                m_sprbez = New FixedString(m_sprbez.Length, Value)
            End Set
        End Property


        'FIBs für Fügeprimitiv
        Public Property falzFIB As FixedStringCollection
            Get
                ' After the setter has run, the object returned here is the caller's own
                ' collection, not one built by this record.
                Return m_falzFIB
            End Get
            Set(ByVal Value As FixedStringCollection)
                ' Null is rejected, as with the other fields.
                If Value Is Nothing Then Throw New ArgumentNullException("value")

                ' Unlike the FixedString setters, this one stores the given collection itself. The
                ' record and the caller then share one instance, and changes on either side show
                ' in both.
                m_falzFIB = Value
            End Set
        End Property

        ''' <summary>
        ''' EinlbrUnten needs eleven values. New Single(10) {} is accepted, while New Single(9) {},
        ''' with ten elements, is rejected.
        ''' </summary>
        Public Property EinlbrUnten As Single()
            Get
                Return m_EinlbrUnten
            End Get
            Set(ByVal Value As Single())
                If Value Is Nothing Then Throw New ArgumentNullException("value")
                If Not m_EinlbrUnten.Length = Value.Length Then Throw New ArgumentOutOfRangeException("value")

                ' Copying starts only after both checks have passed, so a rejected value leaves
                ' all eleven old elements untouched.
                Array.Copy(Value, m_EinlbrUnten, Value.Length)
            End Set
        End Property

        Public Property sKbezBild As FixedString
            Get
                Return m_sKbezBild
            End Get
            Set(ByVal Value As FixedString)
                If Value Is Nothing Then Throw New ArgumentNullException("value")

                m_sKbezBild = New FixedString(m_sKbezBild.Length, Value)
            End Set
        End Property

        Public Property sKbezStil As Char
            Get
                Return m_sKbezStil
            End Get
            Set(ByVal Value As Char)
                m_sKbezStil = Value
            End Set
        End Property

        Public Property sBesTyp As FixedString
            Get
                Return m_sBesTyp
            End Get
            Set(ByVal Value As FixedString)
                If Value Is Nothing Then Throw New ArgumentNullException("value")

                m_sBesTyp = New FixedString(m_sBesTyp.Length, Value)
            End Set
        End Property

        Public Property iBS3key As Short
            Get
                Return m_iBS3key
            End Get
            Set(ByVal Value As Short)
                m_iBS3key = Value
            End Set
        End Property

        Public Property iAnzSprR As Short
            Get
                Return m_iAnzSprR
            End Get
            Set(ByVal Value As Short)
                m_iAnzSprR = Value
            End Set
        End Property

        Public Property sRahmenform As FixedString
            Get
                Return m_sRahmenform
            End Get
            Set(ByVal Value As FixedString)
                If Value Is Nothing Then Throw New ArgumentNullException("value")

                m_sRahmenform = New FixedString(m_sRahmenform.Length, Value)
            End Set
        End Property

        Public Property eMinBldX As Single
            Get
                Return m_eMinBldX
            End Get
            Set(ByVal Value As Single)
                m_eMinBldX = Value
            End Set
        End Property

        Public Property eMinBldY As Single
            Get
                Return m_eMinBldY
            End Get
            Set(ByVal Value As Single)
                m_eMinBldY = Value
            End Set
        End Property

        Public Property lPtrLspCnc As Integer
            Get
                Return m_lPtrLspCnc
            End Get
            Set(ByVal Value As Integer)
                m_lPtrLspCnc = Value
            End Set
        End Property

        Public Property sGrfErf As FixedString
            Get
                Return m_sGrfErf
            End Get
            Set(ByVal Value As FixedString)
                If Value Is Nothing Then Throw New ArgumentNullException("value")

                m_sGrfErf = New FixedString(m_sGrfErf.Length, Value)
            End Set
        End Property

        Public Property sGrfVorgabe As FixedString
            Get
                Return m_sGrfVorgabe
            End Get
            Set(ByVal Value As FixedString)
                If Value Is Nothing Then Throw New ArgumentNullException("value")

                m_sGrfVorgabe = New FixedString(m_sGrfVorgabe.Length, Value)
            End Set
        End Property

        Public Property sSystemBez As FixedString
            Get
                Return m_sSystemBez
            End Get
            Set(ByVal Value As FixedString)
                If Value Is Nothing Then Throw New ArgumentNullException("value")

                m_sSystemBez = New FixedString(m_sSystemBez.Length, Value)
            End Set
        End Property

        Public Property eGlaslFalzBr As Single
            Get
                Return m_eGlaslFalzBr
            End Get
            Set(ByVal Value As Single)
                m_eGlaslFalzBr = Value
            End Set
        End Property

        Public Property eGlaslFalzHoe As Single
            Get
                Return m_eGlaslFalzHoe
            End Get
            Set(ByVal Value As Single)
                m_eGlaslFalzHoe = Value
            End Set
        End Property

        Public Property sFlgAufgang As Char
            Get
                Return m_sFlgAufgang
            End Get
            Set(ByVal Value As Char)
                m_sFlgAufgang = Value
            End Set
        End Property

        Public Property sEinzelTyp As FixedString
            Get
                Return m_sEinzelTyp
            End Get
            Set(ByVal Value As FixedString)
                If Value Is Nothing Then Throw New ArgumentNullException("value")

                m_sEinzelTyp = New FixedString(m_sEinzelTyp.Length, Value)
            End Set
        End Property

        Public Property sBesOpType As FixedString
            Get
                Return m_sBesOpType
            End Get
            Set(ByVal Value As FixedString)
                If Value Is Nothing Then Throw New ArgumentNullException("value")

                m_sBesOpType = New FixedString(m_sBesOpType.Length, Value)
            End Set
        End Property

        Public Property sBesOpDir As FixedString
            Get
                Return m_sBesOpDir
            End Get
            Set(ByVal Value As FixedString)
                If Value Is Nothing Then Throw New ArgumentNullException("value")

                m_sBesOpDir = New FixedString(m_sBesOpDir.Length, Value)
            End Set
        End Property

        Public Property sBesOpStop As Char
            Get
                Return m_sBesOpStop
            End Get
            Set(ByVal Value As Char)
                m_sBesOpStop = Value
            End Set
        End Property

        Public Property lPabv As Integer
            Get
                Return m_lPabv
            End Get
            Set(ByVal Value As Integer)
                m_lPabv = Value
            End Set
        End Property

        Public Property lPabb As Integer
            Get
                Return m_lPabb
            End Get
            Set(ByVal Value As Integer)
                m_lPabb = Value
            End Set
        End Property

        Public Property iAeIrRahmen As Short
            Get
                Return m_iAeIrRahmen
            End Get
            Set(ByVal Value As Short)
                m_iAeIrRahmen = Value
            End Set
        End Property

        Public Property iStulpFeldLO As Short
            Get
                Return m_iStulpFeldLO
            End Get
            Set(ByVal Value As Short)
                m_iStulpFeldLO = Value
            End Set
        End Property

        Public Property iStulpFeldRU As Short
            Get
                Return m_iStulpFeldRU
            End Get
            Set(ByVal Value As Short)
                m_iStulpFeldRU = Value
            End Set
        End Property

        '11.10.07

        Public Property iStulpLage As Short
            Get
                Return m_iStulpLage
            End Get
            Set(ByVal Value As Short)
                m_iStulpLage = Value
            End Set
        End Property

        Public Property iPrfAendModus As Short
            Get
                Return m_iPrfAendModus
            End Get
            Set(ByVal Value As Short)
                m_iPrfAendModus = Value
            End Set
        End Property

        Public Property iPrfRahmenForm As Short
            Get
                Return m_iPrfRahmenForm
            End Get
            Set(ByVal Value As Short)
                m_iPrfRahmenForm = Value
            End Set
        End Property

        Public Property iPrfModellnummer As Short
            Get
                Return m_iPrfModellnummer
            End Get
            Set(ByVal Value As Short)
                m_iPrfModellnummer = Value
            End Set
        End Property

        Public Property ePrfFlgGewicht As Single
            Get
                Return m_ePrfFlgGewicht
            End Get
            Set(ByVal Value As Single)
                m_ePrfFlgGewicht = Value
            End Set
        End Property

        Public Property ePrfQm As Single
            Get
                Return m_ePrfQm
            End Get
            Set(ByVal Value As Single)
                m_ePrfQm = Value
            End Set
        End Property

        Public Property ePrfLfm As Single
            Get
                Return m_ePrfLfm
            End Get
            Set(ByVal Value As Single)
                m_ePrfLfm = Value
            End Set
        End Property

        Public Property tSprBild As lsmSprossenbilder()
            Get
                ' The internal array comes back as it is. Assigning tSprBild(0) through it changes
                ' this record without passing the length check below.
                Return m_tSprBild
            End Get
            Set(ByVal Value As lsmSprossenbilder())
                If Value Is Nothing Then Throw New ArgumentNullException("value")
                ' The length must match the ten declared entries. The elements are then copied
                ' into the existing array, which itself is never replaced.
                If Not m_tSprBild.Length = Value.Length Then Throw New ArgumentOutOfRangeException("value")

                ' Array.Copy copies each element value. If lsmSprossenbilder is a reference type,
                ' the record and the caller then share the same entry objects. If it is a
                ' structure, the entries are independent copies.
                Array.Copy(Value, m_tSprBild, Value.Length)
            End Set
        End Property

        Public Property iUrFlgNr As Short
            Get
                Return m_iUrFlgNr
            End Get
            Set(ByVal Value As Short)
                m_iUrFlgNr = Value
            End Set
        End Property

        Public Property iPrfStulpvar As Short()
            Get
                Return m_iPrfStulpvar
            End Get
            Set(ByVal Value As Short())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' iPrfStulpvar takes exactly two Shorts. {1S, 2S} is copied, while {1S} or {1S,
                ' 2S, 3S} throws ArgumentOutOfRangeException.
                If Not m_iPrfStulpvar.Length = Value.Length Then Throw New ArgumentOutOfRangeException("value")

                Array.Copy(Value, m_iPrfStulpvar, Value.Length)
            End Set
        End Property

        Public Property ePrfFlaechenAnteil As Single
            Get
                Return m_ePrfFlaechenAnteil
            End Get
            Set(ByVal Value As Single)
                m_ePrfFlaechenAnteil = Value
            End Set
        End Property

        Public Property sPrfPreisgruppe As FixedString
            Get
                Return m_sPrfPreisgruppe
            End Get
            Set(ByVal Value As FixedString)
                If value Is Nothing Then Throw New ArgumentNullException("value")

                m_sPrfPreisgruppe = New FixedString(m_sPrfPreisgruppe.Length, Value)
            End Set
        End Property

        Public Property iAnzUmr As Short
            Get
                Return m_iAnzUmr
            End Get
            Set(ByVal Value As Short)
                m_iAnzUmr = Value
            End Set
        End Property


        Public Property lPtrUmr As Integer
            Get
                Return m_lPtrUmr
            End Get
            Set(ByVal Value As Integer)
                m_lPtrUmr = Value
            End Set
        End Property

        ''' <summary>
        ''' In VB, the empty parentheses after eFlgGewicht and the properties below change nothing.
        ''' They take no arguments, like the properties without them.
        ''' </summary>
        Public Property eFlgGewicht() As Single
            Get
                Return m_eFlgGewicht
            End Get
            Set(ByVal Value As Single)
                m_eFlgGewicht = Value
            End Set
        End Property

        Public Property iUmrissGespiegelt() As Short
            Get
                Return m_iUmrissGespiegelt
            End Get
            Set(ByVal Value As Short)
                m_iUmrissGespiegelt = Value
            End Set
        End Property

        Public Property eOffsetFlgAussen As Single()
            Get
                Return m_eOffsetFlgAussen
            End Get
            Set(ByVal Value As Single())
                If Value Is Nothing Then Throw New ArgumentNullException("value")
                ' Two elements are required. {0.5F, -0.5F} passes the check and is copied into
                ' indices 0 and 1.
                If Not m_eOffsetFlgAussen.Length = Value.Length Then Throw New ArgumentOutOfRangeException("value")

                Array.Copy(Value, m_eOffsetFlgAussen, Value.Length)
            End Set
        End Property

        Public Property iNichtAuswertenGesamt() As Short
            Get
                Return m_iNichtAuswertenGesamt
            End Get
            Set(ByVal Value As Short)
                m_iNichtAuswertenGesamt = Value
            End Set
        End Property


        Public Property iNichtAuswertenProfile() As Short
            Get
                Return m_iNichtAuswertenProfile
            End Get
            Set(ByVal Value As Short)
                m_iNichtAuswertenProfile = Value
            End Set
        End Property


        Public Property iNichtAuswertenGlas() As Short
            Get
                Return m_iNichtAuswertenGlas
            End Get
            Set(ByVal Value As Short)
                m_iNichtAuswertenGlas = Value
            End Set
        End Property

        Public Property iNichtAuswertenBeschlag() As Short
            Get
                Return m_iNichtAuswertenBeschlag
            End Get
            Set(ByVal Value As Short)
                m_iNichtAuswertenBeschlag = Value
            End Set
        End Property

        Public Property frei As FixedString
            Get
                Return m_frei
            End Get
            Set(ByVal Value As FixedString)
                If Value Is Nothing Then Throw New ArgumentNullException("value")

                ' frei is rebuilt at length 61 on every set. It is the last value that Deserialize
                ' reads and Serialize writes.
                m_frei = New FixedString(m_frei.Length, Value)
            End Set
        End Property

        ''' <summary>
        ''' Every instance reports the same value, 1, because it comes from the shared constant.
        ''' </summary>
        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

#End Region

#Region "Methods"

        ''' <summary>
        ''' Reads the fields in exactly the order Serialize writes them. Each property is passed by
        ''' reference, so VB reads it through the getter and stores the result back through the
        ''' setter. The setter checks therefore apply to the data being read: FixedStrings are
        ''' rebuilt at their declared length, and an array of another length raises
        ''' ArgumentOutOfRangeException.
        ''' </summary>
        Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
            ' The stream reads over the caller's byte array. Each Utility.Deserialize call below
            ' takes the bytes of one field, so the calls must stay in exactly the order that
            ' Serialize writes.
            Dim astream As New ArchiveStream(transformation)
            ' If a read fails partway, the fields read so far already hold new values and the rest
            ' keep their old ones. The exception still passes on to the caller after the Finally
            ' block.
            Try

                ' satzken is the first field of the layout and comes first in Serialize too.
                Utility.Deserialize(astream, satzken)

                ' Whatever Utility.Deserialize leaves in the ByRef variable goes through the atnr
                ' setter, which rebuilds it at length 8.
                Utility.Deserialize(astream, atnr)

                Utility.Deserialize(astream, atnrind)

                Utility.Deserialize(astream, pos)
                ' posken is read as a Char, in the same place where Serialize writes m_posken,
                ' between pos and posind.
                Utility.Deserialize(astream, posken)
                Utility.Deserialize(astream, posind)

                ' The overload used follows the property type, Integer for lfnr. Changing a
                ' property's type changes which overload reads at that point.
                Utility.Deserialize(astream, lfnr)

                Utility.Deserialize(astream, lauf)

                Utility.Deserialize(astream, stck)

                Utility.Deserialize(astream, feld)

                Utility.Deserialize(astream, system)

                Utility.Deserialize(astream, sSystemVariante)

                ' ptrLSP and ptrSKO are read as two consecutive Integers, just before the br
                ' array.
                Utility.Deserialize(astream, ptrLSP)

                Utility.Deserialize(astream, ptrSKO)

                ' Arrays are read into their existing instances, with the four-element size fixed
                ' by the declarations.
                Utility.Deserialize(astream, br)

                ' hoe is read right after br. On the way back in, its setter again requires four
                ' elements.
                Utility.Deserialize(astream, hoe)

                Utility.Deserialize(astream, glsbr)

                Utility.Deserialize(astream, glshoe)

                Utility.Deserialize(astream, bschbr)

                Utility.Deserialize(astream, bschhoe)

                ' ebeschl comes after the four scalar Singles from glsbr to bschhoe, matching its
                ' place in Serialize.
                Utility.Deserialize(astream, ebeschl)

                Utility.Deserialize(astream, anschl)

                Utility.Deserialize(astream, anschlbez)

                Utility.Deserialize(astream, mvw)

                ' mvwlage is read between mvw and mvs, keeping the interleaved text-then-Char
                ' order of the declarations.
                Utility.Deserialize(astream, mvwlage)

                Utility.Deserialize(astream, mvs)

                Utility.Deserialize(astream, mvslage)

                Utility.Deserialize(astream, koordbr)
                Utility.Deserialize(astream, koordhoe)

                Utility.Deserialize(astream, grf)

                Utility.Deserialize(astream, grflage)

                ' The five Shorts from posart to anzkopp are read in the same sequence in which
                ' they are declared.
                Utility.Deserialize(astream, posart)

                Utility.Deserialize(astream, stckart)

                Utility.Deserialize(astream, element)

                Utility.Deserialize(astream, feldneu)

                Utility.Deserialize(astream, anzkopp)

                Utility.Deserialize(astream, anzahl)

                ' entwabstand and bemEntw are read before duebeln and bemDueb, which pairs each
                ' short text with its long text.
                Utility.Deserialize(astream, entwabstand)

                Utility.Deserialize(astream, bemEntw)

                Utility.Deserialize(astream, duebeln)

                Utility.Deserialize(astream, bemDueb)

                Utility.Deserialize(astream, sprtyp)

                Utility.Deserialize(astream, sprvar)

                Utility.Deserialize(astream, sprbez)

                ' Goes through the falzFIB setter, which keeps the object passed back as it is
                ' instead of rebuilding it.
                Utility.Deserialize(astream, falzFIB)

                ' EinlbrUnten passes through a setter that requires eleven elements, so the array
                ' that comes back from this call must have that length.
                Utility.Deserialize(astream, EinlbrUnten)

                Utility.Deserialize(astream, sKbezBild)
                Utility.Deserialize(astream, sKbezStil)

                Utility.Deserialize(astream, sBesTyp)

                ' iBS3key and iAnzSprR are read as two Shorts directly after sBesTyp.
                Utility.Deserialize(astream, iBS3key)
                Utility.Deserialize(astream, iAnzSprR)

                Utility.Deserialize(astream, sRahmenform)

                Utility.Deserialize(astream, eMinBldX)

                Utility.Deserialize(astream, eMinBldY)

                ' lPtrLspCnc, an Integer, comes right after the two eMinBld Singles.
                Utility.Deserialize(astream, lPtrLspCnc)
                Utility.Deserialize(astream, sGrfErf)
                Utility.Deserialize(astream, sGrfVorgabe)
                Utility.Deserialize(astream, sSystemBez)
                Utility.Deserialize(astream, eGlaslFalzBr)
                Utility.Deserialize(astream, eGlaslFalzHoe)
                Utility.Deserialize(astream, sFlgAufgang)

                Utility.Deserialize(astream, sEinzelTyp)
                Utility.Deserialize(astream, sBesOpType)
                Utility.Deserialize(astream, sBesOpDir)
                Utility.Deserialize(astream, sBesOpStop)

                ' lPabv and lPabb come first, followed by the run of Shorts from iAeIrRahmen to
                ' iPrfModellnummer.
                Utility.Deserialize(astream, lPabv)
                Utility.Deserialize(astream, lPabb)
                Utility.Deserialize(astream, iAeIrRahmen)
                Utility.Deserialize(astream, iStulpFeldLO)
                Utility.Deserialize(astream, iStulpFeldRU)
                Utility.Deserialize(astream, iStulpLage)
                Utility.Deserialize(astream, iPrfAendModus)
                Utility.Deserialize(astream, iPrfRahmenForm)
                Utility.Deserialize(astream, iPrfModellnummer)
                Utility.Deserialize(astream, ePrfFlgGewicht)
                Utility.Deserialize(astream, ePrfQm)
                Utility.Deserialize(astream, ePrfLfm)
                ' The ten entries of tSprBild follow here, in the same position as in Serialize
                ' and SizeOf.
                Utility.Deserialize(astream, tSprBild)
                Utility.Deserialize(astream, iUrFlgNr)
                ' iPrfStulpvar goes through the same length check as the other array properties,
                ' here for two elements.
                Utility.Deserialize(astream, iPrfStulpvar)
                Utility.Deserialize(astream, ePrfFlaechenAnteil)
                Utility.Deserialize(astream, sPrfPreisgruppe)
                Utility.Deserialize(astream, iAnzUmr)
                Utility.Deserialize(astream, lPtrUmr)
                Utility.Deserialize(astream, eFlgGewicht)
                Utility.Deserialize(astream, iUmrissGespiegelt)
                ' eOffsetFlgAussen is the last array read. Only the four iNichtAuswerten Shorts
                ' and frei come after it.
                Utility.Deserialize(astream, eOffsetFlgAussen)
                Utility.Deserialize(astream, iNichtAuswertenGesamt)
                Utility.Deserialize(astream, iNichtAuswertenProfile)
                Utility.Deserialize(astream, iNichtAuswertenGlas)
                Utility.Deserialize(astream, iNichtAuswertenBeschlag)
                ' frei is the last field of the layout. Any new field must come after it here and
                ' at the same point in Serialize and SizeOf, or before it in all of them.
                Utility.Deserialize(astream, frei)
            Finally
                ' Runs even when a read throws, so the stream over the given byte array is always
                ' closed.
                astream.Flush()
                ' astream is created in this method, so it is closed here. The transformation
                ' array itself remains with the caller.
                astream.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Builds an independent copy: FixedStrings and falzFIB are cloned, and array contents are
        ''' copied into the new record's own arrays. The copy shares no array or FixedString
        ''' instance with this record.
        ''' </summary>
        Public Function Clone() As lsmrecord Implements ISimpleCloneable(Of lsmrecord).Clone
            ' New() zeroes the arrays of c first. The copies below then overwrite every element,
            ' so those start values do not survive in the result.
            Dim c As New lsmrecord()

            ' satzken and the other scalar fields are value types, so plain assignment gives c its
            ' own copy.
            c.satzken = satzken
            ' The setter builds a further new FixedString at the field's length, so the copy keeps
            ' its declared size even if Clone returned another length.
            c.atnr = atnr.Clone
            c.atnrind = atnrind
            ' Each FixedString is cloned and then passed through c's setter, so c holds a new
            ' instance at its own declared length.
            c.pos = pos.Clone
            c.posken = posken
            c.posind = posind
            c.lfnr = lfnr
            c.lauf = lauf
            c.stck = stck
            c.feld = feld
            c.system = system.Clone
            c.sSystemVariante = sSystemVariante.Clone
            c.ptrLSP = ptrLSP
            c.ptrSKO = ptrSKO

            ' Copies straight into the new record's internal array through its getter. Both arrays
            ' have the declared length of four, so the lengths always match.
            Array.Copy(br, c.br, br.Length)

            ' hoe is copied the same way as br, straight into c's four-element array through its
            ' getter.
            Array.Copy(hoe, c.hoe, hoe.Length)

            c.glsbr = glsbr
            c.glshoe = glshoe
            c.bschbr = bschbr
            c.bschhoe = bschhoe

            ' ebeschl, also four elements, is copied without going through its setter.
            Array.Copy(ebeschl, c.ebeschl, ebeschl.Length)

            c.anschl = anschl.Clone
            c.anschlbez = anschlbez.Clone

            c.mvw = mvw.Clone
            ' Char fields such as mvwlage are value types, so direct assignment copies them.
            c.mvwlage = mvwlage
            c.mvs = mvs.Clone
            c.mvslage = mvslage
            c.koordbr = koordbr.Clone
            c.koordhoe = koordhoe.Clone
            c.grf = grf.Clone
            c.grflage = grflage
            c.posart = posart
            c.stckart = stckart
            c.element = element
            c.feldneu = feldneu
            c.anzkopp = anzkopp
            c.anzahl = anzahl
            ' entwabstand through sprbez are cloned in declaration order. Order does not affect
            ' the result here, because each clone goes into its own field.
            c.entwabstand = entwabstand.Clone
            c.bemEntw = bemEntw.Clone
            c.duebeln = duebeln.Clone
            c.bemDueb = bemDueb.Clone
            c.sprtyp = sprtyp.Clone
            c.sprvar = sprvar.Clone
            c.sprbez = sprbez.Clone
            ' The falzFIB setter stores what it gets, so passing a clone here keeps the two
            ' records from sharing one collection.
            c.falzFIB = falzFIB.Clone

            ' Array.Copy writes through the EinlbrUnten getter into c's eleven-element array and
            ' bypasses the setter. The lengths match because both records declare the array the
            ' same way.
            Array.Copy(EinlbrUnten, c.EinlbrUnten, EinlbrUnten.Length)

            c.sKbezBild = sKbezBild.Clone
            c.sKbezStil = sKbezStil
            c.sBesTyp = sBesTyp.Clone

            c.iBS3key = iBS3key
            c.iAnzSprR = iAnzSprR

            ' sRahmenform is cloned, while the Singles and the Integer after it are copied by
            ' value.
            c.sRahmenform = sRahmenform.Clone
            c.eMinBldX = eMinBldX
            c.eMinBldY = eMinBldY
            c.lPtrLspCnc = lPtrLspCnc
            c.sGrfErf = sGrfErf.Clone
            c.sGrfVorgabe = sGrfVorgabe.Clone
            c.sSystemBez = sSystemBez.Clone
            c.eGlaslFalzBr = eGlaslFalzBr
            c.eGlaslFalzHoe = eGlaslFalzHoe
            c.sFlgAufgang = sFlgAufgang
            ' sEinzelTyp, sBesOpType and sBesOpDir are cloned. The Char sBesOpStop is assigned
            ' directly.
            c.sEinzelTyp = sEinzelTyp.Clone
            c.sBesOpType = sBesOpType.Clone
            c.sBesOpDir = sBesOpDir.Clone
            c.sBesOpStop = sBesOpStop
            c.lPabv = lPabv
            c.lPabb = lPabb
            c.iAeIrRahmen = iAeIrRahmen
            c.iStulpFeldLO = iStulpFeldLO
            c.iStulpFeldRU = iStulpFeldRU
            c.iStulpLage = iStulpLage
            c.iPrfAendModus = iPrfAendModus
            c.iPrfRahmenForm = iPrfRahmenForm
            c.iPrfModellnummer = iPrfModellnummer
            ' The three ePrf Singles are copied by value, independently of eFlgGewicht further
            ' below.
            c.ePrfFlgGewicht = ePrfFlgGewicht
            c.ePrfQm = ePrfQm
            c.ePrfLfm = ePrfLfm
            ' tSprBild is copied with Utility.Clone and not with Array.Copy like the other arrays.
            Utility.Clone(tSprBild, c.tSprBild)
            c.iUrFlgNr = iUrFlgNr
            ' Both arrays have two elements, so the copy always fits.
            Array.Copy(iPrfStulpvar, c.iPrfStulpvar, iPrfStulpvar.Length)
            c.ePrfFlaechenAnteil = ePrfFlaechenAnteil
            ' sPrfPreisgruppe is cloned and then rebuilt at length 20 by c's setter.
            c.sPrfPreisgruppe = sPrfPreisgruppe.Clone
            c.iAnzUmr = iAnzUmr
            c.lPtrUmr = lPtrUmr
            c.eFlgGewicht = eFlgGewicht
            c.iUmrissGespiegelt = iUmrissGespiegelt

            ' eOffsetFlgAussen is copied element by element, indices 0 and 1, like the other
            ' Single arrays.
            Array.Copy(eOffsetFlgAussen, c.eOffsetFlgAussen, eOffsetFlgAussen.Length)
            c.iNichtAuswertenGesamt = iNichtAuswertenGesamt
            c.iNichtAuswertenProfile = iNichtAuswertenProfile
            c.iNichtAuswertenGlas = iNichtAuswertenGlas
            c.iNichtAuswertenBeschlag = iNichtAuswertenBeschlag
            ' frei is copied last, matching its place at the end of the layout.
            c.frei = frei.Clone

            ' c is returned only after every field has been copied. If any Clone call throws
            ' partway, no partly filled record reaches the caller.
            Return c
        End Function

        ''' <summary>
        ''' Total length of the serialized record, taken as the sum of the fields in layout order.
        ''' Each term must match the number of bytes Serialize writes for that field. Otherwise the
        ''' stream buffer in Serialize does not fit the data.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            ' The leading 0 only lets every field term start with the same plus sign. Because
            ' FixedString and array lengths never change after construction, the sum is the same
            ' for every instance.
            Return 0 +
                Utility.SizeOf(m_satzken) +
                Utility.SizeOf(m_atnr) +
                Utility.SizeOf(m_atnrind) +
                Utility.SizeOf(m_pos) +
                Utility.SizeOf(m_posken) +
                Utility.SizeOf(m_posind) +
                Utility.SizeOf(m_lfnr) +
                Utility.SizeOf(m_lauf) +
                Utility.SizeOf(m_stck) +
                Utility.SizeOf(m_feld) +
                Utility.SizeOf(m_system) +
                Utility.SizeOf(m_sSystemvariante) +
                Utility.SizeOf(m_ptrLSP) +
                Utility.SizeOf(m_ptrSKO) +
                Utility.SizeOf(m_br) +
                Utility.SizeOf(m_hoe) +
                Utility.SizeOf(m_glsbr) +
                Utility.SizeOf(m_glshoe) +
                Utility.SizeOf(m_bschbr) +
                Utility.SizeOf(m_bschhoe) +
                Utility.SizeOf(m_ebeschl) +
                Utility.SizeOf(m_anschl) +
                Utility.SizeOf(m_anschlbez) +
                Utility.SizeOf(m_mvw) +
                Utility.SizeOf(m_mvwlage) +
                Utility.SizeOf(m_mvs) +
                Utility.SizeOf(m_mvslage) +
                Utility.SizeOf(m_koordbr) +
                Utility.SizeOf(m_koordhoe) +
                Utility.SizeOf(m_grf) +
                Utility.SizeOf(m_grflage) +
                Utility.SizeOf(m_posart) +
                Utility.SizeOf(m_stckart) +
                Utility.SizeOf(m_element) +
                Utility.SizeOf(m_feldneu) +
                Utility.SizeOf(m_anzkopp) +
                Utility.SizeOf(m_anzahl) +
                Utility.SizeOf(m_entwabstand) +
                Utility.SizeOf(m_bemEntw) +
                Utility.SizeOf(m_duebeln) +
                Utility.SizeOf(m_bemDueb) +
                Utility.SizeOf(m_sprtyp) +
                Utility.SizeOf(m_sprvar) +
                Utility.SizeOf(m_sprbez) +
                Utility.SizeOf(m_falzFIB) +
                Utility.SizeOf(m_EinlbrUnten) +
                Utility.SizeOf(m_sKbezBild) +
                Utility.SizeOf(m_sKbezStil) +
                Utility.SizeOf(m_sBesTyp) +
                Utility.SizeOf(m_iBS3key) +
                Utility.SizeOf(m_iAnzSprR) +
                Utility.SizeOf(m_sRahmenform) +
                Utility.SizeOf(m_eMinBldX) +
                Utility.SizeOf(m_eMinBldY) +
                Utility.SizeOf(m_lPtrLspCnc) +
                Utility.SizeOf(m_sGrfErf) +
                Utility.SizeOf(m_sGrfVorgabe) +
                Utility.SizeOf(m_sSystemBez) +
                Utility.SizeOf(m_eGlaslFalzBr) +
                Utility.SizeOf(m_eGlaslFalzHoe) +
                Utility.SizeOf(m_sFlgAufgang) +
                Utility.SizeOf(m_sEinzelTyp) +
                Utility.SizeOf(m_sBesOpType) +
                Utility.SizeOf(m_sBesOpDir) +
                Utility.SizeOf(m_sBesOpStop) +
                Utility.SizeOf(m_lPabv) +
                Utility.SizeOf(m_lPabb) +
                Utility.SizeOf(m_iAeIrRahmen) +
                Utility.SizeOf(m_iStulpFeldLO) +
                Utility.SizeOf(m_iStulpFeldRU) +
                Utility.SizeOf(m_iStulpLage) +
                Utility.SizeOf(m_iPrfAendModus) +
                Utility.SizeOf(m_iPrfRahmenForm) +
                Utility.SizeOf(m_iPrfModellnummer) +
                Utility.SizeOf(m_ePrfFlgGewicht) +
                Utility.SizeOf(m_ePrfQm) +
                Utility.SizeOf(m_ePrfLfm) +
                Utility.SizeOf(m_tSprBild) +
                Utility.SizeOf(m_iUrFlgNr) +
                Utility.SizeOf(m_iPrfStulpvar) +
                Utility.SizeOf(m_ePrfFlaechenAnteil) +
                Utility.SizeOf(m_sPrfPreisgruppe) +
                Utility.SizeOf(m_iAnzUmr) +
                Utility.SizeOf(m_lPtrUmr) +
                Utility.SizeOf(m_eFlgGewicht) +
                Utility.SizeOf(m_iUmrissGespiegelt) +
                Utility.SizeOf(m_eOffsetFlgAussen) +
                Utility.SizeOf(m_iNichtAuswertenGesamt) +
                Utility.SizeOf(m_iNichtAuswertenProfile) +
                Utility.SizeOf(m_iNichtAuswertenGlas) +
                Utility.SizeOf(m_iNichtAuswertenBeschlag) +
                Utility.SizeOf(m_frei)

        End Function

        ''' <summary>
        ''' Writes the fields in the same order Deserialize reads them, with no header or version.
        ''' The bytes are only readable with this exact field list.
        ''' </summary>
        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            ' The stream is created with room for the full record as computed by SizeOf. A field
            ' written here but missing from SizeOf makes the data and the buffer size disagree.
            Dim astream As New ArchiveStream(SizeOf)
            ' ret stays Nothing until all writes succeed. A failing write leaves the method
            ' through the exception before Return, so Nothing is never handed out.
            Dim ret As Byte() = Nothing
            Try
                ' Serialize writes the private fields directly, while Deserialize goes through the
                ' properties. Both name the same values in the same order.
                astream.WriteBytes(Utility.Serialize(m_satzken))
                ' atnr is written at its stored length of 8, which its setter keeps fixed.
                astream.WriteBytes(Utility.Serialize(m_atnr))
                astream.WriteBytes(Utility.Serialize(m_atnrind))
                astream.WriteBytes(Utility.Serialize(m_pos))
                astream.WriteBytes(Utility.Serialize(m_posken))
                astream.WriteBytes(Utility.Serialize(m_posind))
                ' lfnr is written through the Integer overload, and lauf and feld after it through
                ' the Short overload.
                astream.WriteBytes(Utility.Serialize(m_lfnr))
                astream.WriteBytes(Utility.Serialize(m_lauf))
                astream.WriteBytes(Utility.Serialize(m_stck))
                astream.WriteBytes(Utility.Serialize(m_feld))
                astream.WriteBytes(Utility.Serialize(m_system))
                ' m_sSystemvariante here is the field behind the sSystemVariante property that
                ' Deserialize reads.
                astream.WriteBytes(Utility.Serialize(m_sSystemvariante))
                astream.WriteBytes(Utility.Serialize(m_ptrLSP))
                astream.WriteBytes(Utility.Serialize(m_ptrSKO))
                ' br is written from the same array the getter hands out, so in-place element
                ' changes made by callers are included.
                astream.WriteBytes(Utility.Serialize(m_br))
                astream.WriteBytes(Utility.Serialize(m_hoe))
                astream.WriteBytes(Utility.Serialize(m_glsbr))
                astream.WriteBytes(Utility.Serialize(m_glshoe))
                astream.WriteBytes(Utility.Serialize(m_bschbr))
                astream.WriteBytes(Utility.Serialize(m_bschhoe))
                ' ebeschl follows bschhoe here, just as it follows bschhoe in Deserialize and
                ' SizeOf.
                astream.WriteBytes(Utility.Serialize(m_ebeschl))
                astream.WriteBytes(Utility.Serialize(m_anschl))
                astream.WriteBytes(Utility.Serialize(m_anschlbez))
                astream.WriteBytes(Utility.Serialize(m_mvw))
                astream.WriteBytes(Utility.Serialize(m_mvwlage))
                astream.WriteBytes(Utility.Serialize(m_mvs))
                astream.WriteBytes(Utility.Serialize(m_mvslage))
                astream.WriteBytes(Utility.Serialize(m_koordbr))
                astream.WriteBytes(Utility.Serialize(m_koordhoe))
                astream.WriteBytes(Utility.Serialize(m_grf))
                ' grflage comes after grf and before the run of Shorts from posart to anzahl.
                astream.WriteBytes(Utility.Serialize(m_grflage))
                astream.WriteBytes(Utility.Serialize(m_posart))
                astream.WriteBytes(Utility.Serialize(m_stckart))
                astream.WriteBytes(Utility.Serialize(m_element))
                astream.WriteBytes(Utility.Serialize(m_feldneu))
                astream.WriteBytes(Utility.Serialize(m_anzkopp))
                ' anzahl is the last Short before the pairs of short and long texts.
                astream.WriteBytes(Utility.Serialize(m_anzahl))
                astream.WriteBytes(Utility.Serialize(m_entwabstand))
                astream.WriteBytes(Utility.Serialize(m_bemEntw))
                astream.WriteBytes(Utility.Serialize(m_duebeln))
                astream.WriteBytes(Utility.Serialize(m_bemDueb))
                ' sprtyp, sprvar and sprbez are written in that order, with lengths 9, 19 and 150.
                astream.WriteBytes(Utility.Serialize(m_sprtyp))
                astream.WriteBytes(Utility.Serialize(m_sprvar))
                astream.WriteBytes(Utility.Serialize(m_sprbez))
                ' falzFIB is written from whichever collection is stored, which after a set is the
                ' caller's object. SizeOf measures that same collection.
                astream.WriteBytes(Utility.Serialize(m_falzFIB))
                ' EinlbrUnten writes all eleven of its Singles here.
                astream.WriteBytes(Utility.Serialize(m_EinlbrUnten))
                astream.WriteBytes(Utility.Serialize(m_sKbezBild))
                astream.WriteBytes(Utility.Serialize(m_sKbezStil))
                astream.WriteBytes(Utility.Serialize(m_sBesTyp))
                astream.WriteBytes(Utility.Serialize(m_iBS3key))
                astream.WriteBytes(Utility.Serialize(m_iAnzSprR))
                ' sRahmenform comes before the Singles eMinBldX and eMinBldY.
                astream.WriteBytes(Utility.Serialize(m_sRahmenform))
                astream.WriteBytes(Utility.Serialize(m_eMinBldX))
                astream.WriteBytes(Utility.Serialize(m_eMinBldY))
                astream.WriteBytes(Utility.Serialize(m_lPtrLspCnc))
                astream.WriteBytes(Utility.Serialize(m_sGrfErf))
                astream.WriteBytes(Utility.Serialize(m_sGrfVorgabe))
                ' sSystemBez, length 30, is written between sGrfVorgabe and the two eGlasl
                ' Singles.
                astream.WriteBytes(Utility.Serialize(m_sSystemBez))
                astream.WriteBytes(Utility.Serialize(m_eGlaslFalzBr))
                astream.WriteBytes(Utility.Serialize(m_eGlaslFalzHoe))
                astream.WriteBytes(Utility.Serialize(m_sFlgAufgang))
                ' sEinzelTyp is followed by the two length-3 texts and the Char sBesOpStop.
                astream.WriteBytes(Utility.Serialize(m_sEinzelTyp))
                astream.WriteBytes(Utility.Serialize(m_sBesOpType))
                astream.WriteBytes(Utility.Serialize(m_sBesOpDir))
                astream.WriteBytes(Utility.Serialize(m_sBesOpStop))
                astream.WriteBytes(Utility.Serialize(m_lPabv))
                astream.WriteBytes(Utility.Serialize(m_lPabb))
                astream.WriteBytes(Utility.Serialize(m_iAeIrRahmen))
                astream.WriteBytes(Utility.Serialize(m_iStulpFeldLO))
                astream.WriteBytes(Utility.Serialize(m_iStulpFeldRU))
                astream.WriteBytes(Utility.Serialize(m_iStulpLage))
                ' iPrfAendModus is written as it is stored, whether or not its value is one of the
                ' two codes named at its declaration.
                astream.WriteBytes(Utility.Serialize(m_iPrfAendModus))
                astream.WriteBytes(Utility.Serialize(m_iPrfRahmenForm))
                astream.WriteBytes(Utility.Serialize(m_iPrfModellnummer))
                astream.WriteBytes(Utility.Serialize(m_ePrfFlgGewicht))
                astream.WriteBytes(Utility.Serialize(m_ePrfQm))
                astream.WriteBytes(Utility.Serialize(m_ePrfLfm))
                ' All ten tSprBild entries are written after ePrfLfm, the same position they hold
                ' in Deserialize.
                astream.WriteBytes(Utility.Serialize(m_tSprBild))
                astream.WriteBytes(Utility.Serialize(m_iUrFlgNr))
                ' iPrfStulpvar writes its two Shorts between iUrFlgNr and ePrfFlaechenAnteil.
                astream.WriteBytes(Utility.Serialize(m_iPrfStulpvar))
                astream.WriteBytes(Utility.Serialize(m_ePrfFlaechenAnteil))
                astream.WriteBytes(Utility.Serialize(m_sPrfPreisgruppe))
                astream.WriteBytes(Utility.Serialize(m_iAnzUmr))
                astream.WriteBytes(Utility.Serialize(m_lPtrUmr))
                astream.WriteBytes(Utility.Serialize(m_eFlgGewicht))
                astream.WriteBytes(Utility.Serialize(m_iUmrissGespiegelt))
                ' eOffsetFlgAussen writes its two Singles, and then the four iNichtAuswerten
                ' Shorts follow.
                astream.WriteBytes(Utility.Serialize(m_eOffsetFlgAussen))
                astream.WriteBytes(Utility.Serialize(m_iNichtAuswertenGesamt))
                astream.WriteBytes(Utility.Serialize(m_iNichtAuswertenProfile))
                astream.WriteBytes(Utility.Serialize(m_iNichtAuswertenGlas))
                astream.WriteBytes(Utility.Serialize(m_iNichtAuswertenBeschlag))
                ' frei, length 61, is the final write. Nothing else follows it in the record.
                astream.WriteBytes(Utility.Serialize(m_frei))
                ' The result is taken before the Finally block closes the stream.
                ret = astream.ToArray
            Finally
                ' Runs whether or not writing fails. If a write throws, the exception passes on
                ' and no byte array is returned.
                astream.Flush()
                astream.Close()
            End Try

            ' These bytes are the input that New(ByVal transformation() As Byte) and Deserialize
            ' take, in the same field order.
            Return ret
        End Function

#End Region

    End Class
End Namespace
