Option Strict On
Option Explicit On
Imports System.Runtime.InteropServices
Imports Telbetra.Construction.Text
Imports Telbetra.Framework.IO
Imports Telbetra.Construction.Types

Namespace Types
    ''' <summary>
    ''' Fixed-layout record for one glazing-list line. Serialize, Deserialize and SizeOf walk the
    ''' same fields in the same order, and Clone copies each of them. A field that is added, removed
    ''' or moved must change in all four places. Otherwise bytes written by one side are read into
    ''' the wrong fields by the other.
    ''' </summary>
    Public NotInheritable Class lsgrecord
        Implements ISimpleCloneable(Of lsgrecord), ITransformable

        ''' <summary>
        ''' The fields are declared in exactly the order that Serialize writes them and Deserialize
        ''' reads them, so this list can be checked line by line against both methods. satzken is
        ''' the first value of every stored record, and Deserialize reads it before anything else.
        ''' </summary>
        Private m_satzken As Short
        ''' <summary>
        ''' Each FixedString gets its width here, and every setter below rebuilds the assigned value
        ''' at that width. So atnr stays 8 wide whatever the width of the assigned value. These
        ''' widths are part of the stored layout.
        ''' </summary>
        Private m_atnr As New FixedString(8)
        ''' <summary>
        ''' Short fields hold -32768 to 32767 and start at 0 in a new record. Neither constructor
        ''' sets them explicitly; only a setter or Deserialize changes them.
        ''' </summary>
        Private m_atnrind As Short
        ''' <summary>
        ''' pos has width 8, like atnr. In the layout the two are separated only by atnrind.
        ''' </summary>
        Private m_pos As New FixedString(8)
        ''' <summary>
        ''' A Char field starts as Chr(0) in a new record. The setter stores any single UTF-16 code
        ''' unit without a check.
        ''' </summary>
        Private m_posken As Char
        ''' <summary>
        ''' posind comes straight after posken in every list. Changing the type of posken would
        ''' therefore change where posind and every later field are read from.
        ''' </summary>
        Private m_posind As Short
        ''' <summary>
        ''' Integer fields such as lfnr accept the full 32-bit signed range, and nothing in this
        ''' class checks them.
        ''' </summary>
        Private m_lfnr As Integer
        ''' <summary>
        ''' namegp has width 8, the same as atnr and pos, and it is the third FixedString in the
        ''' layout.
        ''' </summary>
        Private m_namegp As New FixedString(8)
        ''' <summary>
        ''' Single fields keep whatever the setter is given, NaN and infinities included, because no
        ''' setter in this class checks a Single.
        ''' </summary>
        Private m_stck As Single
        Private m_feld As Short
        Private m_glas As Short
        ''' <summary>
        ''' breite and hoehe are adjacent Singles in every list. If they were swapped in only one of
        ''' Serialize or Deserialize, nothing would fail at run time, because both have the same
        ''' type and the bytes would still fit; the two values would simply trade places.
        ''' </summary>
        Private m_breite As Single
        Private m_hoehe As Single
        ''' <summary>
        ''' eBreiteSkizze and eHoeheSkizze are a second adjacent pair of Singles. A swap in one list
        ''' alone would likewise read back without any error.
        ''' </summary>
        Private m_eBreiteSkizze As Single
        Private m_eHoeheSkizze As Single
        ''' <summary>
        ''' anzsch is the last scalar before the two Integer arrays, so ptrLSPgll starts in the byte
        ''' stream right after it.
        ''' </summary>
        Private m_anzsch As Short
        ''' <summary>
        ''' VB array bounds are upper bounds, so ptrLSPgll holds 3 Integers (indexes 0 to 2) and
        ''' ptrLSD holds 2. The setters reject arrays of any other length.
        ''' </summary>
        Private m_ptrLSPgll(2) As Integer
        ''' <summary>
        ''' With upper bound 1 this array holds 2 Integers, and the ptrLSD setter compares every
        ''' incoming array against that length.
        ''' </summary>
        Private m_ptrLSD(1) As Integer
        ''' <summary>
        ''' kbez has width 6. Only bermodjn (3) and sSprachKode (5) are narrower FixedStrings in
        ''' this record.
        ''' </summary>
        Private m_kbez As New FixedString(6)
        ''' <summary>
        ''' The lbez setter stores whatever collection it is given, so these constructor arguments
        ''' only shape the collection a new record starts with.
        ''' </summary>
        Private m_lbez As New FixedStringCollection(4, 30)
        ''' <summary>
        ''' dicke is a single Short. prsdicke further down is a separate 16-entry Short array with
        ''' its own place in the layout.
        ''' </summary>
        Private m_dicke As Short
        ''' <summary>
        ''' VB names are case-insensitive, so the property names Sortkz and sortkzliste must stay
        ''' distinct beyond letter case. A member called sortkz would clash with Sortkz.
        ''' </summary>
        Private m_Sortkz As Char
        Private m_sortkzliste As Char
        ''' <summary>
        ''' epr is a single Single. prsepr below is a separate 16-entry Single array and is written
        ''' much later in the record.
        ''' </summary>
        Private m_epr As Single
        Private m_gpr As Single
        Private m_anzsprfeld As Short
        ''' <summary>
        ''' ptrSKO is an Integer between the Shorts anzsprfeld and iPosart. A type change here would
        ''' move every later field in the byte stream.
        ''' </summary>
        Private m_ptrSKO As Integer
        Private m_iPosart As Short
        Private m_stckart As Short
        ''' <summary>
        ''' lfm, qm and kg are three Singles in a row. As with breite and hoehe, changing their
        ''' order in only one list would still read without error but mix up the values.
        ''' </summary>
        Private m_lfm As Single
        Private m_qm As Single
        Private m_kg As Single
        ''' <summary>
        ''' glasaufbau has width 40, the widest FixedString after frei (85). The setter pads or fits
        ''' every assignment to that width.
        ''' </summary>
        Private m_glasaufbau As New FixedString(40)
        ''' <summary>
        ''' tSonder holds 3 entries, from upper bound 2.
        ''' </summary>
        Private m_tSonder(2) As Sonderdaten
        Private m_rabsatz As Single
        ''' <summary>
        ''' sknrf has width 8 and sits between the tSonder and bogen arrays in the layout.
        ''' </summary>
        Private m_sknrf As New FixedString(8)
        ''' <summary>
        ''' bogen holds 9 entries, from upper bound 8.
        ''' </summary>
        Private m_bogen(8) As lsgbogen
        ''' <summary>
        ''' sprosse holds 3 entries.
        ''' </summary>
        Private m_sprosse(2) As lsgsprosse
        ''' <summary>
        ''' tFarbeSpr holds 9 entries.
        ''' </summary>
        Private m_tFarbeSpr(8) As lsgFarbeSprosse
        ''' <summary>
        ''' bermodjn has width 3, the narrowest FixedString in the record.
        ''' </summary>
        Private m_bermodjn As New FixedString(3)
        Private m_element As Short
        Private m_feldneu As Short
        Private m_glasneu As Short
        Private m_glasart As Char
        ''' <summary>
        ''' sandwstck is a Single and sandhptsatz, right after it, is an Integer. Neither setter
        ''' checks its value.
        ''' </summary>
        Private m_sandwstck As Single
        Private m_sandhptsatz As Integer
        Private m_modellnr As Short
        Private m_modellproz As Single
        Private m_erfkostproz As Single
        Private m_erfkostmodus As Char
        Private m_sVerglOrt As Char
        ''' <summary>
        ''' The field initializer creates tOnline, so every record has one before any constructor
        ''' body runs. The setter rejects Nothing, so that stays true afterwards.
        ''' </summary>
        Private m_tOnline As New ModellOnlinedaten
        Private m_eVerglKosten As Single
        Private m_iPrsAusfIdx As Short
        Private m_eSprModell As Single
        Private m_eSprKosten As Single
        ''' <summary>
        ''' sSprModus is a Char like erfkostmodus and sVerglOrt, and each of them starts as Chr(0).
        ''' </summary>
        Private m_sSprModus As Char
        Private m_eGlasPreis As Single
        Private m_iRandvbleisteNr As Short
        Private m_iRandvbleisteFarbNr As Short
        ''' <summary>
        ''' iAnzWiener is the first field that Serialize, SizeOf and Clone reach through its backing
        ''' field rather than its property. Deserialize still goes through the property for it.
        ''' </summary>
        Private m_iAnzWiener As Short
        Private m_lPtrWiener As Integer
        ''' <summary>
        ''' iDickeA, iDickeM and iDickeI are three Shorts in a row. Their order in the four lists
        ''' decides which stored value lands in which of them.
        ''' </summary>
        Private m_iDickeA As Short
        Private m_iDickeM As Short
        Private m_iDickeI As Short
        Private m_iSzr1 As Short
        Private m_iSzr2 As Short
        Private m_eMautZuschlag As Single
        Private m_iLieferArt As Short
        ''' <summary>
        ''' This FixedString and the next two are written back to back with widths 20, 35 and 15.
        ''' </summary>
        Private m_sBezRandvbleiste As New FixedString(20)
        Private m_sBezRandvbleisteFarbe As New FixedString(35)
        Private m_sBezRandvbleisteRal As New FixedString(15)
        Private m_iFeldArt As Short
        Private m_iPrfAendModus As Short
        Private m_iPrfScheibenArt As Short
        ''' <summary>
        ''' Six ePrfPreis Singles follow one another and differ only in their name suffix. Naming
        ''' the wrong one in a single list would write or read a neighbour's value with no error
        ''' raised.
        ''' </summary>
        Private m_ePrfPreisSzr1 As Single
        Private m_ePrfPreisSzr2 As Single
        Private m_ePrfPreis3fach As Single
        Private m_ePrfPreisRand As Single
        Private m_ePrfPreisModell As Single
        Private m_ePrfPreisWiener As Single
        ''' <summary>
        ''' tSprBild holds 10 entries, from upper bound 9.
        ''' </summary>
        Private m_tSprBild(9) As lsgSprossenbilder
        ''' <summary>
        ''' ePrfFlaechenAnteil sits between the two 10-entry arrays tSprBild and tPrfWiener in every
        ''' list.
        ''' </summary>
        Private m_ePrfFlaechenAnteil As Single
        ''' <summary>
        ''' tPrfWiener also holds 10 entries.
        ''' </summary>
        Private m_tPrfWiener(9) As lsgPrfWiener
        Private m_ePrfKostenErf As Single
        Private m_iPrfSandwichArtikel As Short
        ''' <summary>
        ''' tProdukt is created here, so it is never Nothing, and its setter keeps it that way.
        ''' </summary>
        Private m_tProdukt As New lsgProdukt
        Private m_iIstGlasProdukt As Short
        ''' <summary>
        ''' iLieferzeit is declared Integer, unlike the Short fields around it that share its i
        ''' prefix. Its stored size follows the declared type, not the prefix.
        ''' </summary>
        Private m_iLieferzeit As Integer
        ''' <summary>
        ''' tTFG is created by its initializer like tProdukt, so SizeOf, Serialize and Clone can use
        ''' it without a Nothing check.
        ''' </summary>
        Private m_tTFG As New lsgTFG
        ''' <summary>
        ''' sSprachKode has width 5.
        ''' </summary>
        Private m_sSprachKode As New FixedString(5)
        ''' <summary>
        ''' iAnzUmr and lPtrUmr pair a Short with an Integer, the same type pattern as iAnzWiener
        ''' and lPtrWiener.
        ''' </summary>
        Private m_iAnzUmr As Short
        Private m_lPtrUmr As Integer
        Private m_iBreiteHoeheTausch As Short
        Private m_iIstSandwichProdukt As Short
        Private m_iAuswertenSandwichArtikel As Short
        Private m_iNichtAuswerten As Short
        ''' <summary>
        ''' frei is written and read like every other field, so its 85 characters take up room in
        ''' every stored record.
        ''' </summary>
        Private m_frei As New FixedString(85)
        ''' <summary>
        ''' prskbez starts shaped by (15, 6). Clone hands the setter the result of prskbez.Clone, so
        ''' a copy's shape follows the source record's collection rather than these arguments.
        ''' </summary>
        Private m_prskbez As New FixedStringCollection(15, 6)
        ''' <summary>
        ''' prsepr and prsdicke each hold 16 entries, from upper bound 15.
        ''' </summary>
        Private m_prsepr(15) As Single
        ''' <summary>
        ''' prsdicke is the last entry in Serialize, Deserialize, SizeOf and Clone, so the stored
        ''' record ends with its values.
        ''' </summary>
        Private m_prsdicke(15) As Short

        ''' <summary>
        ''' The byte layout holds no version number, because Serialize never writes this value.
        ''' Deserialize therefore reads any input as the current layout, and the number is only
        ''' reported through ITransformable.Version.
        ''' </summary>
        Private Const s_Version As Integer = 1

        ''' <summary>
        ''' Every array already has its full length from the field declarations; these calls only
        ''' give the slots their starting values.
        ''' </summary>
        Public Sub New()
            ' The ptrLSPgll getter returns the backing array, so the zeros land in the record
            ' itself.
            Call Utility.Initialize(Of Integer)(ptrLSPgll, 0)
            ' ptrLSD gets the same treatment as ptrLSPgll: the getter returns the backing array,
            ' so its 2 slots are set in place.
            Call Utility.Initialize(Of Integer)(ptrLSD, 0)
            ' tSonder is passed without a fill value, unlike the numeric arrays. The overload
            ' chosen for this element type decides what each of the 3 slots starts with.
            Call Utility.Initialize(tSonder)
            ' bogen, sprosse and tFarbeSpr are reached through getters that return the backing
            ' arrays, so these three calls act on the record's own storage.
            Call Utility.Initialize(bogen)
            Call Utility.Initialize(sprosse)
            Call Utility.Initialize(tFarbeSpr)
            ' tSprBild and tPrfWiener are initialised through their backing fields, which are the
            ' same arrays the properties return.
            Call Utility.Initialize(Me.m_tSprBild)
            Call Utility.Initialize(Me.m_tPrfWiener)
            ' The suffixes make 0.0F a Single and 0S a Short, so each fill value has the element
            ' type of prsepr and prsdicke under Option Strict.
            Call Utility.Initialize(prsepr, 0.0F)
            Call Utility.Initialize(prsdicke, 0S)
        End Sub

        ''' <summary>
        ''' Builds the record directly from stored bytes. The Initialize calls of the default
        ''' constructor are skipped, so every array slot takes its value from the input alone. The
        ''' input must hold a whole record in the field order of Deserialize.
        ''' </summary>
        Public Sub New(ByVal transformation As Byte())
            ' Field initializers run before this call, so every FixedString, collection, nested
            ' object and array already exists at its declared size when the first read happens. If
            ' Deserialize throws, the exception leaves the constructor and the caller gets no
            ' object.
            Call Me.Deserialize(transformation)
        End Sub

        ''' <summary>
        ''' A plain read-write Short with no range check. Any value from -32768 to 32767 is kept and
        ''' later written as the first field of the record.
        ''' </summary>
        Public Property satzken() As Short
            Get
                Return m_satzken
            End Get
            Set(ByVal value As Short)
                m_satzken = value
            End Set
        End Property

        Public Property atnr() As FixedString
            Get
                ' The getter returns the stored instance, not a copy, so the caller and the record
                ' hold the same object until the next set replaces it.
                Return m_atnr
            End Get
            Set(ByVal value As FixedString)
                ' Nothing is rejected, so m_atnr is never Nothing, and SizeOf, Serialize and Clone
                ' use it without checks.
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' A new instance at the current width is stored in place of the caller's object.
                ' So the width stays 8, and later changes to the caller's FixedString do not reach
                ' this record.
                m_atnr = New FixedString(m_atnr.Length, value)
            End Set
        End Property

        Public Property atnrind() As Short
            Get
                Return m_atnrind
            End Get
            Set(ByVal value As Short)
                m_atnrind = value
            End Set
        End Property

        Public Property pos() As FixedString
            Get
                Return m_pos
            End Get
            Set(ByVal value As FixedString)
                ' The check runs before m_pos is replaced, so a failed set leaves the old pos and
                ' its width in place.
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' Same rule as atnr: pos keeps its width of 8.
                m_pos = New FixedString(m_pos.Length, value)
            End Set
        End Property

        Public Property posken() As Char
            Get
                Return m_posken
            End Get
            Set(ByVal value As Char)
                ' Under Option Strict a String cannot be assigned here without an explicit
                ' conversion; the setter takes exactly one Char.
                m_posken = value
            End Set
        End Property

        Public Property posind() As Short
            Get
                Return m_posind
            End Get
            Set(ByVal value As Short)
                m_posind = value
            End Set
        End Property

        ''' <summary>
        ''' lfnr is an Integer, so a caller's Long must be converted first. CInt of a value outside
        ''' the 32-bit signed range throws OverflowException before this setter runs.
        ''' </summary>
        Public Property lfnr() As Integer
            Get
                Return m_lfnr
            End Get
            Set(ByVal value As Integer)
                m_lfnr = value
            End Set
        End Property

        Public Property namegp() As FixedString
            Get
                Return m_namegp
            End Get
            Set(ByVal value As FixedString)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' namegp keeps its width of 8.
                m_namegp = New FixedString(m_namegp.Length, value)
            End Set
        End Property

        Public Property stck() As Single
            Get
                Return m_stck
            End Get
            Set(ByVal value As Single)
                ' A caller holding a Double must convert it under Option Strict. CSng rounds to
                ' the nearest Single, so for example 0.1 comes back as the Single closest to it,
                ' not as exactly 0.1.
                m_stck = value
            End Set
        End Property

        Public Property feld() As Short
            Get
                Return m_feld
            End Get
            Set(ByVal value As Short)
                ' Under Option Strict, an Integer going into feld must be converted with CShort,
                ' which throws OverflowException for anything outside -32768 to 32767, for example
                ' 40000.
                m_feld = value
            End Set
        End Property

        Public Property glas() As Short
            Get
                Return m_glas
            End Get
            Set(ByVal value As Short)
                m_glas = value
            End Set
        End Property

        Public Property breite() As Single
            Get
                Return m_breite
            End Get
            Set(ByVal value As Single)
                m_breite = value
            End Set
        End Property

        Public Property hoehe() As Single
            Get
                Return m_hoehe
            End Get
            Set(ByVal value As Single)
                m_hoehe = value
            End Set
        End Property

        Public Property eBreiteSkizze() As Single
            Get
                Return m_eBreiteSkizze
            End Get
            Set(ByVal value As Single)
                m_eBreiteSkizze = value
            End Set
        End Property

        Public Property eHoeheSkizze() As Single
            Get
                Return m_eHoeheSkizze
            End Get
            Set(ByVal value As Single)
                m_eHoeheSkizze = value
            End Set
        End Property

        Public Property anzsch() As Short
            Get
                Return m_anzsch
            End Get
            Set(ByVal value As Short)
                m_anzsch = value
            End Set
        End Property

        Public Property ptrLSPgll() As Integer()
            Get
                ' The getter hands out the backing array itself, so writing into it changes the
                ' record without going through the setter.
                Return m_ptrLSPgll
            End Get
            Set(ByVal value As Integer())
                ' A Nothing array is rejected before anything in the record changes.
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' The length must be exactly 3. A shorter or longer array throws and leaves the
                ' old contents untouched.
                If m_ptrLSPgll.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                ' The contents are copied into the existing array instead of replacing it. A
                ' reference obtained earlier from the getter therefore still points at the
                ' record's data.
                Array.Copy(value, m_ptrLSPgll, value.Length)
            End Set
        End Property

        Public Property ptrLSD() As Integer()
            Get
                ' The ptrLSD getter returns the backing array as well, so writing its 2 slots
                ' changes the record without calling the setter.
                Return m_ptrLSD
            End Get
            Set(ByVal value As Integer())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' Exactly 2 entries are accepted.
                If m_ptrLSD.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_ptrLSD, value.Length)
            End Set
        End Property

        Public Property kbez() As FixedString
            Get
                Return m_kbez
            End Get
            Set(ByVal value As FixedString)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' kbez keeps its width of 6.
                m_kbez = New FixedString(m_kbez.Length, value)
            End Set
        End Property

        Public Property lbez() As FixedStringCollection
            Get
                ' After a set this is the caller's own collection object, so changes made through
                ' either reference are seen by both.
                Return m_lbez
            End Get
            Set(ByVal value As FixedStringCollection)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' Unlike the FixedString setters, this setter does not rebuild the collection; it
                ' stores it by reference. Its shape then comes from the caller, and the caller and
                ' this record share one object.
                m_lbez = value
            End Set
        End Property

        Public Property dicke() As Short
            Get
                Return m_dicke
            End Get
            Set(ByVal value As Short)
                ' dicke has no range check; 0 and negative values are stored as given.
                m_dicke = value
            End Set
        End Property

        Public Property Sortkz() As Char
            Get
                Return m_Sortkz
            End Get
            Set(ByVal value As Char)
                m_Sortkz = value
            End Set
        End Property

        Public Property sortkzliste() As Char
            Get
                Return m_sortkzliste
            End Get
            Set(ByVal value As Char)
                m_sortkzliste = value
            End Set
        End Property

        Public Property epr() As Single
            Get
                Return m_epr
            End Get
            Set(ByVal value As Single)
                m_epr = value
            End Set
        End Property

        Public Property gpr() As Single
            Get
                Return m_gpr
            End Get
            Set(ByVal value As Single)
                m_gpr = value
            End Set
        End Property

        Public Property anzsprfeld() As Short
            Get
                Return m_anzsprfeld
            End Get
            Set(ByVal value As Short)
                m_anzsprfeld = value
            End Set
        End Property

        Public Property ptrSKO() As Integer
            Get
                Return m_ptrSKO
            End Get
            Set(ByVal value As Integer)
                ' ptrSKO is stored unchanged; nothing in this class reads it other than SizeOf,
                ' Serialize and Clone.
                m_ptrSKO = value
            End Set
        End Property

        Public Property iPosart() As Short
            Get
                Return m_iPosart
            End Get
            Set(ByVal value As Short)
                m_iPosart = value
            End Set
        End Property

        Public Property stckart() As Short
            Get
                Return m_stckart
            End Get
            Set(ByVal value As Short)
                m_stckart = value
            End Set
        End Property

        Public Property lfm() As Single
            Get
                Return m_lfm
            End Get
            Set(ByVal value As Single)
                m_lfm = value
            End Set
        End Property

        Public Property qm() As Single
            Get
                Return m_qm
            End Get
            Set(ByVal value As Single)
                m_qm = value
            End Set
        End Property

        Public Property kg() As Single
            Get
                Return m_kg
            End Get
            Set(ByVal value As Single)
                m_kg = value
            End Set
        End Property

        Public Property glasaufbau() As FixedString
            Get
                Return m_glasaufbau
            End Get
            Set(ByVal value As FixedString)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' glasaufbau keeps its width of 40.
                m_glasaufbau = New FixedString(m_glasaufbau.Length, value)
            End Set
        End Property

        Public Property tSonder() As Sonderdaten()
            Get
                ' The getter returns the backing 3-entry array. Writing a slot through it bypasses
                ' the setter, whose length check only guards the replacement of the whole array.
                Return m_tSonder
            End Get
            Set(ByVal value As Sonderdaten())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' Exactly 3 entries are accepted.
                If m_tSonder.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                ' Array.Copy copies element values. Where the element type is a class, this copies
                ' references, so the slots then point at the caller's objects.
                Array.Copy(value, m_tSonder, value.Length)
            End Set
        End Property

        Public Property rabsatz() As Single
            Get
                Return m_rabsatz
            End Get
            Set(ByVal value As Single)
                m_rabsatz = value
            End Set
        End Property

        Public Property sknrf() As FixedString
            Get
                Return m_sknrf
            End Get
            Set(ByVal value As FixedString)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' sknrf keeps its width of 8.
                m_sknrf = New FixedString(m_sknrf.Length, value)
            End Set
        End Property

        Public Property bogen() As lsgbogen()
            Get
                ' The bogen getter also returns the backing array, so its 9 slots can be changed
                ' in place by any caller.
                Return m_bogen
            End Get
            Set(ByVal value As lsgbogen())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' Exactly 9 entries are accepted.
                If m_bogen.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_bogen, value.Length)
            End Set
        End Property

        Public Property sprosse() As lsgsprosse()
            Get
                Return m_sprosse
            End Get
            Set(ByVal value As lsgsprosse())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' Exactly 3 entries are accepted.
                If m_sprosse.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                ' Because the lengths are equal, every one of the 3 slots is overwritten, in index
                ' order 0 to 2, and nothing of the old contents remains.
                Array.Copy(value, m_sprosse, value.Length)
            End Set
        End Property

        Public Property tFarbeSpr() As lsgFarbeSprosse()
            Get
                Return m_tFarbeSpr
            End Get
            Set(ByVal value As lsgFarbeSprosse())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' Exactly 9 entries are accepted.
                If m_tFarbeSpr.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                ' All 9 slots are overwritten together. If the length check above throws, none of
                ' them has changed.
                Array.Copy(value, m_tFarbeSpr, value.Length)
            End Set
        End Property

        Public Property bermodjn() As FixedString
            Get
                Return m_bermodjn
            End Get
            Set(ByVal value As FixedString)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' bermodjn keeps its width of 3.
                m_bermodjn = New FixedString(m_bermodjn.Length, value)
            End Set
        End Property

        Public Property element() As Short
            Get
                Return m_element
            End Get
            Set(ByVal value As Short)
                m_element = value
            End Set
        End Property

        Public Property feldneu() As Short
            Get
                Return m_feldneu
            End Get
            Set(ByVal value As Short)
                m_feldneu = value
            End Set
        End Property

        Public Property glasneu() As Short
            Get
                Return m_glasneu
            End Get
            Set(ByVal value As Short)
                m_glasneu = value
            End Set
        End Property

        Public Property glasart() As Char
            Get
                Return m_glasart
            End Get
            Set(ByVal value As Char)
                m_glasart = value
            End Set
        End Property

        Public Property sandwstck() As Single
            Get
                Return m_sandwstck
            End Get
            Set(ByVal value As Single)
                m_sandwstck = value
            End Set
        End Property

        Public Property sandhptsatz() As Integer
            Get
                Return m_sandhptsatz
            End Get
            Set(ByVal value As Integer)
                m_sandhptsatz = value
            End Set
        End Property

        Public Property modellnr() As Short
            Get
                Return m_modellnr
            End Get
            Set(ByVal value As Short)
                m_modellnr = value
            End Set
        End Property

        Public Property modellproz() As Single
            Get
                Return m_modellproz
            End Get
            Set(ByVal value As Single)
                m_modellproz = value
            End Set
        End Property

        Public Property erfkostproz() As Single
            Get
                Return m_erfkostproz
            End Get
            Set(ByVal value As Single)
                m_erfkostproz = value
            End Set
        End Property

        Public Property erfkostmodus() As Char
            Get
                Return m_erfkostmodus
            End Get
            Set(ByVal value As Char)
                m_erfkostmodus = value
            End Set
        End Property

        Public Property sVerglOrt() As Char
            Get
                Return m_sVerglOrt
            End Get
            Set(ByVal value As Char)
                m_sVerglOrt = value
            End Set
        End Property

        Public Property tOnline() As ModellOnlinedaten
            Get
                ' The getter returns the stored object itself. After a set, that is the caller's
                ' object, so changes through any of these references show up in this record.
                Return m_tOnline
            End Get
            Set(ByVal value As ModellOnlinedaten)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' Stored by reference, as with lbez, so the object is shared with the caller.
                m_tOnline = value
            End Set
        End Property

        Public Property eVerglKosten() As Single
            Get
                Return m_eVerglKosten
            End Get
            Set(ByVal value As Single)
                m_eVerglKosten = value
            End Set
        End Property

        Public Property iPrsAusfIdx() As Short
            Get
                Return m_iPrsAusfIdx
            End Get
            Set(ByVal value As Short)
                m_iPrsAusfIdx = value
            End Set
        End Property

        Public Property eSprModell() As Single
            Get
                Return m_eSprModell
            End Get
            Set(ByVal value As Single)
                m_eSprModell = value
            End Set
        End Property

        Public Property eSprKosten() As Single
            Get
                Return m_eSprKosten
            End Get
            Set(ByVal value As Single)
                m_eSprKosten = value
            End Set
        End Property

        Public Property sSprModus() As Char
            Get
                Return m_sSprModus
            End Get
            Set(ByVal value As Char)
                m_sSprModus = value
            End Set
        End Property

        Public Property eGlasPreis() As Single
            Get
                Return m_eGlasPreis
            End Get
            Set(ByVal value As Single)
                m_eGlasPreis = value
            End Set
        End Property

        Public Property iRandvbleisteNr() As Short
            Get
                Return m_iRandvbleisteNr
            End Get
            Set(ByVal value As Short)
                m_iRandvbleisteNr = value
            End Set
        End Property

        Public Property iRandvbleisteFarbNr() As Short
            Get
                Return m_iRandvbleisteFarbNr
            End Get
            Set(ByVal value As Short)
                m_iRandvbleisteFarbNr = value
            End Set
        End Property

        Public Property iAnzWiener() As Short
            Get
                Return m_iAnzWiener
            End Get
            Set(ByVal value As Short)
                m_iAnzWiener = value
            End Set
        End Property

        ''' <summary>
        ''' From this property on, Me.m_ is written out explicitly. It names the same backing field
        ''' as the plain m_ form used above, so the behaviour is identical.
        ''' </summary>
        Public Property lPtrWiener() As Integer
            Get
                Return Me.m_lPtrWiener
            End Get
            Set(ByVal value As Integer)
                Me.m_lPtrWiener = value
            End Set
        End Property

        Public Property iDickeA() As Short
            Get
                Return Me.m_iDickeA
            End Get
            Set(ByVal value As Short)
                Me.m_iDickeA = value
            End Set
        End Property

        Public Property iDickeM() As Short
            Get
                Return Me.m_iDickeM
            End Get
            Set(ByVal value As Short)
                Me.m_iDickeM = value
            End Set
        End Property

        Public Property iDickeI() As Short
            Get
                Return Me.m_iDickeI
            End Get
            Set(ByVal value As Short)
                Me.m_iDickeI = value
            End Set
        End Property

        Public Property iSzr1() As Short
            Get
                Return Me.m_iSzr1
            End Get
            Set(ByVal value As Short)
                Me.m_iSzr1 = value
            End Set
        End Property

        Public Property iSzr2() As Short
            Get
                Return Me.m_iSzr2
            End Get
            Set(ByVal value As Short)
                Me.m_iSzr2 = value
            End Set
        End Property

        Public Property eMautZuschlag() As Single
            Get
                Return Me.m_eMautZuschlag
            End Get
            Set(ByVal value As Single)
                Me.m_eMautZuschlag = value
            End Set
        End Property

        Public Property iLieferArt() As Short
            Get
                Return m_iLieferArt
            End Get
            Set(ByVal value As Short)
                m_iLieferArt = value
            End Set
        End Property

        Public Property sBezRandvbleiste() As FixedString
            Get
                Return m_sBezRandvbleiste
            End Get
            Set(ByVal value As FixedString)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' sBezRandvbleiste keeps its width of 20.
                m_sBezRandvbleiste = New FixedString(m_sBezRandvbleiste.Length, value)
            End Set
        End Property

        Public Property sBezRandvbleisteFarbe() As FixedString
            Get
                Return m_sBezRandvbleisteFarbe
            End Get
            Set(ByVal value As FixedString)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' sBezRandvbleisteFarbe keeps its width of 35.
                m_sBezRandvbleisteFarbe = New FixedString(m_sBezRandvbleisteFarbe.Length, value)
            End Set
        End Property

        Public Property sBezRandvbleisteRal() As FixedString
            Get
                Return m_sBezRandvbleisteRal
            End Get
            Set(ByVal value As FixedString)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' sBezRandvbleisteRal keeps its width of 15.
                m_sBezRandvbleisteRal = New FixedString(m_sBezRandvbleisteRal.Length, value)
            End Set
        End Property

        Public Property iFeldArt() As Short
            Get
                Return m_iFeldArt
            End Get
            Set(ByVal value As Short)
                m_iFeldArt = value
            End Set
        End Property

        Public Property iPrfAendModus() As Short
            Get
                Return m_iPrfAendModus
            End Get
            Set(ByVal value As Short)
                m_iPrfAendModus = value
            End Set
        End Property

        Public Property iPrfScheibenArt() As Short
            Get
                Return m_iPrfScheibenArt
            End Get
            Set(ByVal value As Short)
                m_iPrfScheibenArt = value
            End Set
        End Property

        Public Property ePrfPreisSzr1() As Single
            Get
                Return m_ePrfPreisSzr1
            End Get
            Set(ByVal value As Single)
                m_ePrfPreisSzr1 = value
            End Set
        End Property

        Public Property ePrfPreisSzr2() As Single
            Get
                Return m_ePrfPreisSzr2
            End Get
            Set(ByVal value As Single)
                m_ePrfPreisSzr2 = value
            End Set
        End Property

        Public Property ePrfPreis3fach() As Single
            Get
                Return m_ePrfPreis3fach
            End Get
            Set(ByVal value As Single)
                m_ePrfPreis3fach = value
            End Set
        End Property

        Public Property ePrfPreisRand() As Single
            Get
                Return m_ePrfPreisRand
            End Get
            Set(ByVal value As Single)
                m_ePrfPreisRand = value
            End Set
        End Property

        Public Property ePrfPreisModell() As Single
            Get
                Return m_ePrfPreisModell
            End Get
            Set(ByVal value As Single)
                m_ePrfPreisModell = value
            End Set
        End Property

        Public Property ePrfPreisWiener() As Single
            Get
                Return m_ePrfPreisWiener
            End Get
            Set(ByVal value As Single)
                m_ePrfPreisWiener = value
            End Set
        End Property

        Public Property tSprBild() As lsgSprossenbilder()
            Get
                ' The getter returns m_tSprBild itself, the same array the constructor initializes
                ' and Serialize writes through the field.
                Return Me.m_tSprBild
            End Get
            Set(ByVal value As lsgSprossenbilder())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' Exactly 10 entries are accepted.
                If Me.m_tSprBild.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                ' All 10 slots are copied, so after a successful set the record holds exactly the
                ' caller's 10 element values.
                Array.Copy(value, Me.m_tSprBild, value.Length)
            End Set
        End Property

        Public Property ePrfFlaechenAnteil() As Single
            Get
                Return Me.m_ePrfFlaechenAnteil
            End Get
            Set(ByVal value As Single)
                Me.m_ePrfFlaechenAnteil = value
            End Set
        End Property

        Public Property tPrfWiener() As lsgPrfWiener()
            Get
                Return Me.m_tPrfWiener
            End Get
            Set(ByVal value As lsgPrfWiener())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' Exactly 10 entries are accepted.
                If Me.m_tPrfWiener.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                ' Copies the 10 element values into the existing m_tPrfWiener array, the same
                ' array Clone fills directly through the field.
                Array.Copy(value, Me.m_tPrfWiener, value.Length)
            End Set
        End Property

        Public Property ePrfKostenErf() As Single
            Get
                Return Me.m_ePrfKostenErf
            End Get
            Set(ByVal value As Single)
                Me.m_ePrfKostenErf = value
            End Set
        End Property

        Public Property iPrfSandwichArtikel() As Short
            Get
                Return Me.m_iPrfSandwichArtikel
            End Get
            Set(ByVal value As Short)
                Me.m_iPrfSandwichArtikel = value
            End Set
        End Property

        Public Property tProdukt() As lsgProdukt
            Get
                ' Returns the stored tProdukt. Clone avoids sharing it by calling its Clone before
                ' handing it to the copy's setter.
                Return Me.m_tProdukt
            End Get
            Set(ByVal value As lsgProdukt)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' Stored by reference, so the object is shared with the caller.
                Me.m_tProdukt = value
            End Set
        End Property

        Public Property iIstGlasProdukt() As Short
            Get
                Return Me.m_iIstGlasProdukt
            End Get
            Set(ByVal value As Short)
                Me.m_iIstGlasProdukt = value
            End Set
        End Property

        Public Property iLieferzeit() As Integer
            Get
                Return Me.m_iLieferzeit
            End Get
            Set(ByVal value As Integer)
                Me.m_iLieferzeit = value
            End Set
        End Property

        Public Property tTFG() As lsgTFG
            Get
                ' Returns the stored tTFG, which stays the same object until the setter replaces
                ' it.
                Return Me.m_tTFG
            End Get
            Set(ByVal value As lsgTFG)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' Stored by reference, so the object is shared with the caller.
                Me.m_tTFG = value
            End Set
        End Property

        Public Property sSprachKode() As FixedString
            Get
                Return Me.m_sSprachKode
            End Get
            Set(ByVal value As FixedString)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' sSprachKode keeps its width of 5.
                Me.m_sSprachKode = New FixedString(Me.m_sSprachKode.Length, value)
            End Set
        End Property

        Public Property iAnzUmr() As Short
            Get
                Return Me.m_iAnzUmr
            End Get
            Set(ByVal value As Short)
                Me.m_iAnzUmr = value
            End Set
        End Property

        Public Property lPtrUmr() As Integer
            Get
                Return Me.m_lPtrUmr
            End Get
            Set(ByVal value As Integer)
                Me.m_lPtrUmr = value
            End Set
        End Property

        Public Property iBreiteHoeheTausch() As Short
            Get
                Return Me.m_iBreiteHoeheTausch
            End Get
            Set(ByVal value As Short)
                Me.m_iBreiteHoeheTausch = value
            End Set
        End Property

        Public Property iIstSandwichProdukt() As Short
            Get
                Return Me.m_iIstSandwichProdukt
            End Get
            Set(ByVal value As Short)
                Me.m_iIstSandwichProdukt = value
            End Set
        End Property

        Public Property iAuswertenSandwichArtikel() As Short
            Get
                Return Me.m_iAuswertenSandwichArtikel
            End Get
            Set(ByVal value As Short)
                Me.m_iAuswertenSandwichArtikel = value
            End Set
        End Property

        Public Property iNichtAuswerten() As Short
            Get
                Return Me.m_iNichtAuswerten
            End Get
            Set(ByVal value As Short)
                Me.m_iNichtAuswerten = value
            End Set
        End Property

        Public Property frei() As FixedString
            Get
                Return Me.m_frei
            End Get
            Set(ByVal value As FixedString)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' frei keeps its width of 85.
                Me.m_frei = New FixedString(Me.m_frei.Length, value)
            End Set
        End Property

        Public Property prskbez() As FixedStringCollection
            Get
                ' Returns the stored prskbez collection itself, with whatever shape the last set
                ' or the initializer gave it.
                Return Me.m_prskbez
            End Get
            Set(ByVal value As FixedStringCollection)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' Stored by reference, as with lbez, so the collection's shape comes from the
                ' caller.
                Me.m_prskbez = value
            End Set
        End Property

        Public Property prsepr() As Single()
            Get
                ' Returns the backing 16-entry Single array, which Clone and the constructor also
                ' address through this getter.
                Return Me.m_prsepr
            End Get
            Set(ByVal value As Single())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' Exactly 16 entries are accepted.
                If Me.m_prsepr.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                ' Copies all 16 values. A Single[] of any other length has already thrown above,
                ' leaving the record unchanged.
                Array.Copy(value, Me.m_prsepr, value.Length)
            End Set
        End Property

        Public Property prsdicke() As Short()
            Get
                Return Me.m_prsdicke
            End Get
            Set(ByVal value As Short())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' Exactly 16 entries are accepted.
                If Me.m_prsdicke.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                ' Copies all 16 Short values into the existing array, so earlier references from
                ' the getter stay attached to the record.
                Array.Copy(value, Me.m_prsdicke, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Reports the constant only; the serialized bytes carry no version.
        ''' </summary>
        Public ReadOnly Property Version() As Integer Implements ITransformable.Version
            Get
                ' s_Version is a Const, so every instance returns 1, whatever bytes it was built
                ' from.
                Return s_Version
            End Get
        End Property

        ''' <summary>
        ''' Reads the fields in exactly the order Serialize writes them. Each value is assigned as
        ''' soon as it is read. If the input is too short or malformed, the exception leaves the
        ''' fields read so far overwritten and the rest unchanged.
        ''' </summary>
        Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
            ' The stream wraps the given bytes, and fields are taken from it one after another in
            ' call order.
            Dim ais As New ArchiveStream(transformation)
            ' There is no Catch, so an exception from any read reaches the caller after the
            ' Finally block has run.
            Try
                ' satzken is read first because Serialize writes it first. A read is only assigned
                ' to satzken through a ByRef parameter, and VB then stores the result through the
                ' property setter after the call.
                Call Utility.Deserialize(ais, satzken)
                ' If this parameter is ByRef, VB passes the getter's value and afterwards assigns
                ' the result through the setter. That refits it to width 8, and a Nothing coming
                ' back would throw ArgumentNullException there.
                Call Utility.Deserialize(ais, atnr)
                Call Utility.Deserialize(ais, atnrind)
                ' pos is read at width 8 only if Utility.Deserialize takes the width from the
                ' object it is given; the record itself does not pass a width.
                Call Utility.Deserialize(ais, pos)
                Call Utility.Deserialize(ais, posken)
                Call Utility.Deserialize(ais, posind)
                Call Utility.Deserialize(ais, lfnr)
                Call Utility.Deserialize(ais, namegp)
                Call Utility.Deserialize(ais, stck)
                Call Utility.Deserialize(ais, feld)
                Call Utility.Deserialize(ais, glas)
                Call Utility.Deserialize(ais, breite)
                Call Utility.Deserialize(ais, hoehe)
                Call Utility.Deserialize(ais, eBreiteSkizze)
                Call Utility.Deserialize(ais, eHoeheSkizze)
                Call Utility.Deserialize(ais, anzsch)
                ' Two outcomes are possible. If the call fills the array in place, the getter's
                ' backing array receives the values directly; if a new array comes back through a
                ' ByRef parameter, the setter's check for exactly 3 entries applies.
                Call Utility.Deserialize(ais, ptrLSPgll)
                Call Utility.Deserialize(ais, ptrLSD)
                Call Utility.Deserialize(ais, kbez)
                ' If a new collection comes back through a ByRef parameter, the setter stores it
                ' as is. lbez then has the shape read from the input rather than the initializer's
                ' (4, 30).
                Call Utility.Deserialize(ais, lbez)
                Call Utility.Deserialize(ais, dicke)
                Call Utility.Deserialize(ais, Sortkz)
                Call Utility.Deserialize(ais, sortkzliste)
                Call Utility.Deserialize(ais, epr)
                Call Utility.Deserialize(ais, gpr)
                Call Utility.Deserialize(ais, anzsprfeld)
                Call Utility.Deserialize(ais, ptrSKO)
                Call Utility.Deserialize(ais, iPosart)
                Call Utility.Deserialize(ais, stckart)
                Call Utility.Deserialize(ais, lfm)
                Call Utility.Deserialize(ais, qm)
                Call Utility.Deserialize(ais, kg)
                Call Utility.Deserialize(ais, glasaufbau)
                ' tSonder is read at this exact point because Serialize writes it between
                ' glasaufbau and rabsatz. Every later field depends on how many bytes this read
                ' consumes.
                Call Utility.Deserialize(ais, tSonder)
                Call Utility.Deserialize(ais, rabsatz)
                Call Utility.Deserialize(ais, sknrf)
                Call Utility.Deserialize(ais, bogen)
                Call Utility.Deserialize(ais, sprosse)
                Call Utility.Deserialize(ais, tFarbeSpr)
                Call Utility.Deserialize(ais, bermodjn)
                Call Utility.Deserialize(ais, element)
                Call Utility.Deserialize(ais, feldneu)
                Call Utility.Deserialize(ais, glasneu)
                Call Utility.Deserialize(ais, glasart)
                Call Utility.Deserialize(ais, sandwstck)
                Call Utility.Deserialize(ais, sandhptsatz)
                Call Utility.Deserialize(ais, modellnr)
                Call Utility.Deserialize(ais, modellproz)
                Call Utility.Deserialize(ais, erfkostproz)
                Call Utility.Deserialize(ais, erfkostmodus)
                Call Utility.Deserialize(ais, sVerglOrt)
                ' tOnline is never Nothing before this read, because its initializer created it. A
                ' Nothing returned through a ByRef parameter would be rejected by the setter.
                Call Utility.Deserialize(ais, tOnline)
                Call Utility.Deserialize(ais, eVerglKosten)
                Call Utility.Deserialize(ais, iPrsAusfIdx)
                Call Utility.Deserialize(ais, eSprModell)
                Call Utility.Deserialize(ais, eSprKosten)
                Call Utility.Deserialize(ais, sSprModus)
                Call Utility.Deserialize(ais, eGlasPreis)
                Call Utility.Deserialize(ais, iRandvbleisteNr)
                Call Utility.Deserialize(ais, iRandvbleisteFarbNr)
                ' Deserialize keeps using properties here, while Serialize switches to backing
                ' fields at this field. The getters return those fields, so both sides still
                ' address the same values.
                Call Utility.Deserialize(ais, iAnzWiener)
                Call Utility.Deserialize(ais, lPtrWiener)
                Call Utility.Deserialize(ais, iDickeA)
                Call Utility.Deserialize(ais, iDickeM)
                Call Utility.Deserialize(ais, iDickeI)
                Call Utility.Deserialize(ais, iSzr1)
                Call Utility.Deserialize(ais, iSzr2)
                Call Utility.Deserialize(ais, eMautZuschlag)
                Call Utility.Deserialize(ais, iLieferArt)
                Call Utility.Deserialize(ais, sBezRandvbleiste)
                Call Utility.Deserialize(ais, sBezRandvbleisteFarbe)
                Call Utility.Deserialize(ais, sBezRandvbleisteRal)
                Call Utility.Deserialize(ais, iFeldArt)
                Call Utility.Deserialize(ais, iPrfAendModus)
                Call Utility.Deserialize(ais, iPrfScheibenArt)
                Call Utility.Deserialize(ais, ePrfPreisSzr1)
                Call Utility.Deserialize(ais, ePrfPreisSzr2)
                Call Utility.Deserialize(ais, ePrfPreis3fach)
                Call Utility.Deserialize(ais, ePrfPreisRand)
                Call Utility.Deserialize(ais, ePrfPreisModell)
                Call Utility.Deserialize(ais, ePrfPreisWiener)
                ' The tSprBild property returns m_tSprBild, so this reads into the same 10-entry
                ' array that Serialize writes through the field.
                Call Utility.Deserialize(ais, tSprBild)
                Call Utility.Deserialize(ais, ePrfFlaechenAnteil)
                Call Utility.Deserialize(ais, tPrfWiener)
                Call Utility.Deserialize(ais, ePrfKostenErf)
                Call Utility.Deserialize(ais, iPrfSandwichArtikel)
                ' tProdukt and tTFG below are nested objects read at their place in the sequence.
                ' Their own stored size decides where iIstGlasProdukt and sSprachKode start.
                Call Utility.Deserialize(ais, tProdukt)
                Call Utility.Deserialize(ais, iIstGlasProdukt)
                Call Utility.Deserialize(ais, iLieferzeit)
                Call Utility.Deserialize(ais, tTFG)
                Call Utility.Deserialize(ais, sSprachKode)
                Call Utility.Deserialize(ais, iAnzUmr)
                Call Utility.Deserialize(ais, lPtrUmr)
                Call Utility.Deserialize(ais, iBreiteHoeheTausch)
                Call Utility.Deserialize(ais, iIstSandwichProdukt)
                Call Utility.Deserialize(ais, iAuswertenSandwichArtikel)
                Call Utility.Deserialize(ais, iNichtAuswerten)
                ' The 85 characters of frei are read like any other field. Skipping this read
                ' would shift prskbez, prsepr and prsdicke onto the wrong bytes.
                Call Utility.Deserialize(ais, frei)
                ' prskbez is read with the shape of the collection currently stored, or replaced
                ' through its setter if a new collection comes back ByRef.
                Call Utility.Deserialize(ais, prskbez)
                Call Utility.Deserialize(ais, prsepr)
                ' This is the last read. The code after it does not check for bytes left in the
                ' input, so a longer input is taken without complaint.
                Call Utility.Deserialize(ais, prsdicke)
            Finally
                ' Runs on success and on failure alike, so the stream is closed even when a read
                ' throws.
                ais.Flush()
                ' Close is reached only if Flush returns normally. An exception thrown by Flush
                ' inside Finally replaces any exception that was already on its way out from the
                ' reads.
                ais.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Every member that has a Clone is cloned rather than assigned, so the copy shares none of
        ''' those objects with the source.
        ''' </summary>
        Public Function Clone() As lsgrecord Implements ISimpleCloneable(Of lsgrecord).Clone
            ' The field declarations give the new record arrays of full length, which the
            ' Array.Copy and Utility.Clone calls below need as targets.
            Dim copy As New lsgrecord

            ' Scalars are value types, so a plain assignment gives the copy its own value; later
            ' changes to either record do not reach the other.
            copy.satzken = satzken
            ' Goes through the setter, which rebuilds the clone at the copy's own width of 8.
            copy.atnr = atnr.Clone
            copy.atnrind = atnrind
            ' pos and namegp follow the atnr path: Clone first, then the copy's setter rebuilds
            ' the result at width 8.
            copy.pos = pos.Clone
            copy.posken = posken
            copy.posind = posind
            copy.lfnr = lfnr
            copy.namegp = namegp.Clone
            copy.stck = stck
            copy.feld = feld
            copy.glas = glas
            copy.breite = breite
            copy.hoehe = hoehe
            copy.eBreiteSkizze = eBreiteSkizze
            copy.eHoeheSkizze = eHoeheSkizze
            copy.anzsch = anzsch
            ' The getter on copy returns its backing array, so the values go straight into the
            ' copy's storage. They are Integers, so the copy's array is independent of the source.
            Array.Copy(ptrLSPgll, copy.ptrLSPgll, ptrLSPgll.Length)
            ' The 2 Integers of ptrLSD go straight into the copy's own backing array, which the
            ' default constructor already set up.
            Array.Copy(ptrLSD, copy.ptrLSD, ptrLSD.Length)
            copy.kbez = kbez.Clone
            ' Cloned first because the setter keeps the reference; otherwise both records would
            ' share one lbez.
            copy.lbez = lbez.Clone
            copy.dicke = dicke
            copy.Sortkz = Sortkz
            copy.sortkzliste = sortkzliste
            copy.epr = epr
            copy.gpr = gpr
            copy.anzsprfeld = anzsprfeld
            copy.ptrSKO = ptrSKO
            copy.iPosart = iPosart
            copy.stckart = stckart
            copy.lfm = lfm
            copy.qm = qm
            copy.kg = kg
            ' glasaufbau is cloned and then refitted by the copy's setter to width 40.
            copy.glasaufbau = glasaufbau.Clone
            ' copy.tSonder yields the copy's backing array. If Utility.Clone fills it in place,
            ' the copy's slots change directly; if it returns a new array ByRef, the setter's
            ' 3-entry check applies.
            Call Utility.Clone(tSonder, copy.tSonder)
            copy.rabsatz = rabsatz
            copy.sknrf = sknrf.Clone
            ' bogen, sprosse and tFarbeSpr go the same way as tSonder, each through the copy's
            ' getter.
            Call Utility.Clone(bogen, copy.bogen)
            Call Utility.Clone(sprosse, copy.sprosse)
            Call Utility.Clone(tFarbeSpr, copy.tFarbeSpr)
            copy.bermodjn = bermodjn.Clone
            copy.element = element
            copy.feldneu = feldneu
            copy.glasneu = glasneu
            copy.glasart = glasart
            copy.sandwstck = sandwstck
            copy.sandhptsatz = sandhptsatz
            copy.modellnr = modellnr
            copy.modellproz = modellproz
            copy.erfkostproz = erfkostproz
            copy.erfkostmodus = erfkostmodus
            copy.sVerglOrt = sVerglOrt
            ' Same as lbez: the setter keeps the reference, so only this Clone keeps the two
            ' records apart.
            copy.tOnline = tOnline.Clone
            copy.eVerglKosten = eVerglKosten
            copy.iPrsAusfIdx = iPrsAusfIdx
            copy.eSprModell = eSprModell
            copy.eSprKosten = eSprKosten
            copy.sSprModus = sSprModus
            copy.eGlasPreis = eGlasPreis
            copy.iRandvbleisteNr = iRandvbleisteNr
            copy.iRandvbleisteFarbNr = iRandvbleisteFarbNr
            ' From here the source is read through its backing fields. The getters return those
            ' fields unchanged, so the result is the same.
            copy.iAnzWiener = Me.m_iAnzWiener
            copy.lPtrWiener = Me.m_lPtrWiener
            copy.iDickeA = Me.m_iDickeA
            copy.iDickeM = Me.m_iDickeM
            copy.iDickeI = Me.m_iDickeI
            copy.iSzr1 = Me.m_iSzr1
            copy.iSzr2 = Me.m_iSzr2
            copy.eMautZuschlag = Me.m_eMautZuschlag
            copy.iLieferArt = Me.m_iLieferArt
            ' All three FixedStrings are cloned and refitted by the copy's setters to 20, 35 and
            ' 15.
            copy.sBezRandvbleiste = Me.m_sBezRandvbleiste.Clone
            copy.sBezRandvbleisteFarbe = Me.m_sBezRandvbleisteFarbe.Clone
            copy.sBezRandvbleisteRal = Me.m_sBezRandvbleisteRal.Clone
            copy.iFeldArt = Me.m_iFeldArt
            copy.iPrfAendModus = Me.m_iPrfAendModus
            copy.iPrfScheibenArt = Me.m_iPrfScheibenArt
            copy.ePrfPreisSzr1 = Me.m_ePrfPreisSzr1
            copy.ePrfPreisSzr2 = Me.m_ePrfPreisSzr2
            copy.ePrfPreis3fach = Me.m_ePrfPreis3fach
            copy.ePrfPreisRand = Me.m_ePrfPreisRand
            copy.ePrfPreisModell = Me.m_ePrfPreisModell
            copy.ePrfPreisWiener = Me.m_ePrfPreisWiener
            ' The copy's private fields are reachable here because both objects are of this class.
            Call Utility.Clone(Me.m_tSprBild, copy.m_tSprBild)
            copy.ePrfFlaechenAnteil = Me.m_ePrfFlaechenAnteil
            ' The copy's field is passed directly, so if Utility.Clone replaced the array ByRef,
            ' the field would take it without the setter's 10-entry check.
            Call Utility.Clone(Me.m_tPrfWiener, copy.m_tPrfWiener)
            copy.ePrfKostenErf = Me.m_ePrfKostenErf
            copy.iPrfSandwichArtikel = Me.m_iPrfSandwichArtikel
            ' Cloned before the setter stores it by reference, so the copy and the source never
            ' share a tProdukt.
            copy.tProdukt = Me.m_tProdukt.Clone
            copy.iIstGlasProdukt = Me.m_iIstGlasProdukt
            copy.iLieferzeit = Me.m_iLieferzeit
            ' tTFG is cloned for the same reason: its setter keeps the reference it is given.
            copy.tTFG = Me.m_tTFG.Clone
            copy.sSprachKode = Me.m_sSprachKode.Clone
            copy.iAnzUmr = Me.m_iAnzUmr
            copy.lPtrUmr = Me.m_lPtrUmr
            copy.iBreiteHoeheTausch = Me.m_iBreiteHoeheTausch
            copy.iIstSandwichProdukt = Me.m_iIstSandwichProdukt
            copy.iAuswertenSandwichArtikel = Me.m_iAuswertenSandwichArtikel
            copy.iNichtAuswerten = Me.m_iNichtAuswerten
            ' frei is cloned like every other FixedString and refitted to width 85.
            copy.frei = Me.m_frei.Clone
            ' Without this Clone, the by-reference setter would leave both records sharing one
            ' prskbez.
            copy.prskbez = Me.m_prskbez.Clone
            ' The elements are Single and Short values, so the copied arrays are fully
            ' independent.
            Array.Copy(Me.m_prsepr, copy.prsepr, Me.m_prsepr.Length)
            Array.Copy(Me.m_prsdicke, copy.prsdicke, Me.m_prsdicke.Length)
            ' If any Clone or setter above throws, the partly filled copy is dropped and the
            ' exception reaches the caller, so no half-built record is returned.
            Return copy
        End Function

        ''' <summary>
        ''' Sums the stored size of every field, in the order Serialize writes them. Serialize sizes
        ''' its stream from this value, so every field Serialize writes must also be counted here.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            ' The leading 0 only starts the sum. Each term lines up with one Serialize line below.
            Return CInt(0 + _
                        Utility.SizeOf(satzken) + _
                        Utility.SizeOf(atnr) + _
                        Utility.SizeOf(atnrind) + _
                        Utility.SizeOf(pos) + _
                        Utility.SizeOf(posken) + _
                        Utility.SizeOf(posind) + _
                        Utility.SizeOf(lfnr) + _
                        Utility.SizeOf(namegp) + _
                        Utility.SizeOf(stck) + _
                        Utility.SizeOf(feld) + _
                        Utility.SizeOf(glas) + _
                        Utility.SizeOf(breite) + _
                        Utility.SizeOf(hoehe) + _
                        Utility.SizeOf(eBreiteSkizze) + _
                        Utility.SizeOf(eHoeheSkizze) + _
                        Utility.SizeOf(anzsch) + _
                        Utility.SizeOf(ptrLSPgll) + _
                        Utility.SizeOf(ptrLSD) + _
                        Utility.SizeOf(kbez) + _
                        Utility.SizeOf(lbez) + _
                        Utility.SizeOf(dicke) + _
                        Utility.SizeOf(Sortkz) + _
                        Utility.SizeOf(sortkzliste) + _
                        Utility.SizeOf(epr) + _
                        Utility.SizeOf(gpr) + _
                        Utility.SizeOf(anzsprfeld) + _
                        Utility.SizeOf(ptrSKO) + _
                        Utility.SizeOf(iPosart) + _
                        Utility.SizeOf(stckart) + _
                        Utility.SizeOf(lfm) + _
                        Utility.SizeOf(qm) + _
                        Utility.SizeOf(kg) + _
                        Utility.SizeOf(glasaufbau) + _
                        Utility.SizeOf(tSonder) + _
                        Utility.SizeOf(rabsatz) + _
                        Utility.SizeOf(sknrf) + _
                        Utility.SizeOf(bogen) + _
                        Utility.SizeOf(sprosse) + _
                        Utility.SizeOf(tFarbeSpr) + _
                        Utility.SizeOf(bermodjn) + _
                        Utility.SizeOf(element) + _
                        Utility.SizeOf(feldneu) + _
                        Utility.SizeOf(glasneu) + _
                        Utility.SizeOf(glasart) + _
                        Utility.SizeOf(sandwstck) + _
                        Utility.SizeOf(sandhptsatz) + _
                        Utility.SizeOf(modellnr) + _
                        Utility.SizeOf(modellproz) + _
                        Utility.SizeOf(erfkostproz) + _
                        Utility.SizeOf(erfkostmodus) + _
                        Utility.SizeOf(sVerglOrt) + _
                        Utility.SizeOf(tOnline) + _
                        Utility.SizeOf(eVerglKosten) + _
                        Utility.SizeOf(iPrsAusfIdx) + _
                        Utility.SizeOf(eSprModell) + _
                        Utility.SizeOf(eSprKosten) + _
                        Utility.SizeOf(sSprModus) + _
                        Utility.SizeOf(eGlasPreis) + _
                        Utility.SizeOf(iRandvbleisteNr) + _
                        Utility.SizeOf(iRandvbleisteFarbNr) + _
                        Utility.SizeOf(Me.m_iAnzWiener) + _
                        Utility.SizeOf(Me.m_lPtrWiener) + _
                        Utility.SizeOf(Me.m_iDickeA) + _
                        Utility.SizeOf(Me.m_iDickeM) + _
                        Utility.SizeOf(Me.m_iDickeI) + _
                        Utility.SizeOf(Me.m_iSzr1) + _
                        Utility.SizeOf(Me.m_iSzr2) + _
                        Utility.SizeOf(Me.m_eMautZuschlag) + _
                        Utility.SizeOf(Me.m_iLieferArt) + _
                        Utility.SizeOf(Me.m_sBezRandvbleiste) + _
                        Utility.SizeOf(Me.m_sBezRandvbleisteFarbe) + _
                        Utility.SizeOf(Me.m_sBezRandvbleisteRal) + _
                        Utility.SizeOf(Me.m_iFeldArt) + _
                        Utility.SizeOf(Me.m_iPrfAendModus) + _
                        Utility.SizeOf(Me.m_iPrfScheibenArt) + _
                        Utility.SizeOf(Me.m_ePrfPreisSzr1) + _
                        Utility.SizeOf(Me.m_ePrfPreisSzr2) + _
                        Utility.SizeOf(Me.m_ePrfPreis3fach) + _
                        Utility.SizeOf(Me.m_ePrfPreisRand) + _
                        Utility.SizeOf(Me.m_ePrfPreisModell) + _
                        Utility.SizeOf(Me.m_ePrfPreisWiener) + _
                        Utility.SizeOf(Me.m_tSprBild) + _
                        Utility.SizeOf(Me.m_ePrfFlaechenAnteil) + _
                        Utility.SizeOf(Me.m_tPrfWiener) + _
                        Utility.SizeOf(Me.m_ePrfKostenErf) + _
                        Utility.SizeOf(Me.m_iPrfSandwichArtikel) + _
                        Utility.SizeOf(Me.m_tProdukt) + _
                        Utility.SizeOf(Me.m_iIstGlasProdukt) + _
                        Utility.SizeOf(Me.m_iLieferzeit) + _
                        Utility.SizeOf(Me.m_tTFG) + _
                        Utility.SizeOf(Me.m_sSprachKode) + _
                        Utility.SizeOf(Me.m_iAnzUmr) + _
                        Utility.SizeOf(Me.m_lPtrUmr) + _
                        Utility.SizeOf(Me.m_iBreiteHoeheTausch) + _
                        Utility.SizeOf(Me.m_iIstSandwichProdukt) + _
                        Utility.SizeOf(Me.m_iAuswertenSandwichArtikel) + _
                        Utility.SizeOf(Me.m_iNichtAuswerten) + _
                        Utility.SizeOf(Me.m_frei) + _
                        Utility.SizeOf(Me.m_prskbez) + _
                        Utility.SizeOf(Me.m_prsepr) + _
                        Utility.SizeOf(Me.m_prsdicke) _
                        )
        End Function

        ''' <summary>
        ''' Writes every field in the order Deserialize reads them and returns the bytes. The output
        ''' is a bare sequence of fields with no header and no version.
        ''' </summary>
        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            ' Sized by SizeOf, so the stream starts with room for the whole record.
            Dim ais As New ArchiveStream(Me.SizeOf)
            ' Stays Nothing until every write has succeeded. If a write throws, the exception
            ' leaves the method and nothing is returned.
            Dim ab() As Byte = Nothing
            ' There is no Catch; the Finally block only closes the stream.
            Try
                With ais
                    ' satzken is written first, matching the first read in Deserialize, so both
                    ' sides agree on where the record starts.
                    Call .WriteBytes(Utility.Serialize(satzken))
                    ' Each FixedString is written at the width its setter keeps, for example 8 for
                    ' atnr, so its size does not depend on the text that was assigned.
                    Call .WriteBytes(Utility.Serialize(atnr))
                    Call .WriteBytes(Utility.Serialize(atnrind))
                    Call .WriteBytes(Utility.Serialize(pos))
                    Call .WriteBytes(Utility.Serialize(posken))
                    Call .WriteBytes(Utility.Serialize(posind))
                    Call .WriteBytes(Utility.Serialize(lfnr))
                    Call .WriteBytes(Utility.Serialize(namegp))
                    Call .WriteBytes(Utility.Serialize(stck))
                    Call .WriteBytes(Utility.Serialize(feld))
                    Call .WriteBytes(Utility.Serialize(glas))
                    Call .WriteBytes(Utility.Serialize(breite))
                    Call .WriteBytes(Utility.Serialize(hoehe))
                    Call .WriteBytes(Utility.Serialize(eBreiteSkizze))
                    Call .WriteBytes(Utility.Serialize(eHoeheSkizze))
                    Call .WriteBytes(Utility.Serialize(anzsch))
                    ' All 3 entries of ptrLSPgll are written, whatever their values. Unused slots
                    ' still take up room in the record.
                    Call .WriteBytes(Utility.Serialize(ptrLSPgll))
                    Call .WriteBytes(Utility.Serialize(ptrLSD))
                    Call .WriteBytes(Utility.Serialize(kbez))
                    ' lbez is written with the shape it has now. SizeOf measures the same object,
                    ' so after a setter stores a collection of another shape, both the stream size
                    ' and the output follow it.
                    Call .WriteBytes(Utility.Serialize(lbez))
                    Call .WriteBytes(Utility.Serialize(dicke))
                    Call .WriteBytes(Utility.Serialize(Sortkz))
                    Call .WriteBytes(Utility.Serialize(sortkzliste))
                    Call .WriteBytes(Utility.Serialize(epr))
                    Call .WriteBytes(Utility.Serialize(gpr))
                    Call .WriteBytes(Utility.Serialize(anzsprfeld))
                    Call .WriteBytes(Utility.Serialize(ptrSKO))
                    Call .WriteBytes(Utility.Serialize(iPosart))
                    Call .WriteBytes(Utility.Serialize(stckart))
                    Call .WriteBytes(Utility.Serialize(lfm))
                    Call .WriteBytes(Utility.Serialize(qm))
                    Call .WriteBytes(Utility.Serialize(kg))
                    Call .WriteBytes(Utility.Serialize(glasaufbau))
                    ' All 3 entries of tSonder are written in index order, matching the single
                    ' array read in Deserialize.
                    Call .WriteBytes(Utility.Serialize(tSonder))
                    Call .WriteBytes(Utility.Serialize(rabsatz))
                    Call .WriteBytes(Utility.Serialize(sknrf))
                    Call .WriteBytes(Utility.Serialize(bogen))
                    Call .WriteBytes(Utility.Serialize(sprosse))
                    Call .WriteBytes(Utility.Serialize(tFarbeSpr))
                    Call .WriteBytes(Utility.Serialize(bermodjn))
                    Call .WriteBytes(Utility.Serialize(element))
                    Call .WriteBytes(Utility.Serialize(feldneu))
                    Call .WriteBytes(Utility.Serialize(glasneu))
                    Call .WriteBytes(Utility.Serialize(glasart))
                    Call .WriteBytes(Utility.Serialize(sandwstck))
                    Call .WriteBytes(Utility.Serialize(sandhptsatz))
                    Call .WriteBytes(Utility.Serialize(modellnr))
                    Call .WriteBytes(Utility.Serialize(modellproz))
                    Call .WriteBytes(Utility.Serialize(erfkostproz))
                    Call .WriteBytes(Utility.Serialize(erfkostmodus))
                    Call .WriteBytes(Utility.Serialize(sVerglOrt))
                    ' tOnline is written at this point in the sequence, between sVerglOrt and
                    ' eVerglKosten, as in the other three lists.
                    Call .WriteBytes(Utility.Serialize(tOnline))
                    Call .WriteBytes(Utility.Serialize(eVerglKosten))
                    Call .WriteBytes(Utility.Serialize(iPrsAusfIdx))
                    Call .WriteBytes(Utility.Serialize(eSprModell))
                    Call .WriteBytes(Utility.Serialize(eSprKosten))
                    Call .WriteBytes(Utility.Serialize(sSprModus))
                    Call .WriteBytes(Utility.Serialize(eGlasPreis))
                    Call .WriteBytes(Utility.Serialize(iRandvbleisteNr))
                    Call .WriteBytes(Utility.Serialize(iRandvbleisteFarbNr))
                    ' From here the values come from the backing fields. The getters return the
                    ' same values, so the bytes do not change because of that.
                    Call .WriteBytes(Utility.Serialize(Me.m_iAnzWiener))
                    Call .WriteBytes(Utility.Serialize(Me.m_lPtrWiener))
                    Call .WriteBytes(Utility.Serialize(Me.m_iDickeA))
                    Call .WriteBytes(Utility.Serialize(Me.m_iDickeM))
                    Call .WriteBytes(Utility.Serialize(Me.m_iDickeI))
                    Call .WriteBytes(Utility.Serialize(Me.m_iSzr1))
                    Call .WriteBytes(Utility.Serialize(Me.m_iSzr2))
                    Call .WriteBytes(Utility.Serialize(Me.m_eMautZuschlag))
                    Call .WriteBytes(Utility.Serialize(Me.m_iLieferArt))
                    Call .WriteBytes(Utility.Serialize(Me.m_sBezRandvbleiste))
                    Call .WriteBytes(Utility.Serialize(Me.m_sBezRandvbleisteFarbe))
                    Call .WriteBytes(Utility.Serialize(Me.m_sBezRandvbleisteRal))
                    Call .WriteBytes(Utility.Serialize(Me.m_iFeldArt))
                    Call .WriteBytes(Utility.Serialize(Me.m_iPrfAendModus))
                    Call .WriteBytes(Utility.Serialize(Me.m_iPrfScheibenArt))
                    Call .WriteBytes(Utility.Serialize(Me.m_ePrfPreisSzr1))
                    Call .WriteBytes(Utility.Serialize(Me.m_ePrfPreisSzr2))
                    Call .WriteBytes(Utility.Serialize(Me.m_ePrfPreis3fach))
                    Call .WriteBytes(Utility.Serialize(Me.m_ePrfPreisRand))
                    Call .WriteBytes(Utility.Serialize(Me.m_ePrfPreisModell))
                    Call .WriteBytes(Utility.Serialize(Me.m_ePrfPreisWiener))
                    ' tSprBild is written through its field, the same array the tSprBild property
                    ' returns to Deserialize and to callers.
                    Call .WriteBytes(Utility.Serialize(Me.m_tSprBild))
                    Call .WriteBytes(Utility.Serialize(Me.m_ePrfFlaechenAnteil))
                    Call .WriteBytes(Utility.Serialize(Me.m_tPrfWiener))
                    Call .WriteBytes(Utility.Serialize(Me.m_ePrfKostenErf))
                    Call .WriteBytes(Utility.Serialize(Me.m_iPrfSandwichArtikel))
                    Call .WriteBytes(Utility.Serialize(Me.m_tProdukt))
                    Call .WriteBytes(Utility.Serialize(Me.m_iIstGlasProdukt))
                    Call .WriteBytes(Utility.Serialize(Me.m_iLieferzeit))
                    Call .WriteBytes(Utility.Serialize(Me.m_tTFG))
                    Call .WriteBytes(Utility.Serialize(Me.m_sSprachKode))
                    Call .WriteBytes(Utility.Serialize(Me.m_iAnzUmr))
                    Call .WriteBytes(Utility.Serialize(Me.m_lPtrUmr))
                    Call .WriteBytes(Utility.Serialize(Me.m_iBreiteHoeheTausch))
                    Call .WriteBytes(Utility.Serialize(Me.m_iIstSandwichProdukt))
                    Call .WriteBytes(Utility.Serialize(Me.m_iAuswertenSandwichArtikel))
                    Call .WriteBytes(Utility.Serialize(Me.m_iNichtAuswerten))
                    ' The 85 characters of frei are written in full even when they hold nothing
                    ' meaningful, so they count in every record's size.
                    Call .WriteBytes(Utility.Serialize(Me.m_frei))
                    Call .WriteBytes(Utility.Serialize(Me.m_prskbez))
                    Call .WriteBytes(Utility.Serialize(Me.m_prsepr))
                    ' This is the last write, matching the last read in Deserialize and the last
                    ' term in SizeOf.
                    Call .WriteBytes(Utility.Serialize(Me.m_prsdicke))
                    ' Taken inside the Try, before the Finally closes the stream.
                    ab = .ToArray
                End With
            Finally
                ' ToArray has already been taken, so closing the stream here does not change the
                ' bytes held in ab.
                ais.Flush()
                ais.Close()
            End Try
            ' This line is reached only when no exception occurred, and ab then holds what ToArray
            ' returned.
            Return ab
        End Function

    End Class
End Namespace
