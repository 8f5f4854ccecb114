Option Strict On
Imports System
Imports Telbetra.Framework
Imports Telbetra.Framework.IO

Namespace Types

    ''' <summary>
    ''' Typ für Feldbereich
    ''' </summary>
    Public NotInheritable Class Tfeldseite
        Implements ISimpleCloneable(Of Tfeldseite)


#Region "Construction"

        ''' <summary>
        ''' Konstruktor
        ''' </summary>
        Sub New()
            ' vbptr is the only array in this record. The echtkoord members are already created by
            ' their field initialisers, which run before the rest of this body.
            MyBase.New()

            ' Initialization
            Utility.Initialize(Of Int16)(vbptr, 0)

        End Sub

#End Region

#Region "standard properties"

        ''' <summary>
        ''' All Char fields start as ChrW(0) until set, and Clone copies them by value.
        ''' </summary>
        Private m_kz As Char
        ''' <summary>
        ''' Getter and setter pass the value straight through with no check and no change
        ''' notification, so any Char, ChrW(0) included, is stored and read back unchanged; hz, typ,
        ''' sTypER, sTypiER and kurs below follow the same pattern.
        ''' </summary>
        Public Property kz() As Char
            Get
                Return m_kz
            End Get
            Set(ByVal value As Char)
                m_kz = value
            End Set
        End Property

        Private m_hz As Char
        Public Property hz() As Char
            Get
                Return m_hz
            End Get
            Set(ByVal value As Char)
                m_hz = value
            End Set
        End Property

        ''' <summary>
        ''' Being a Char, typ holds exactly one UTF-16 unit; under Option Strict On a String such as
        ''' "A" must be converted explicitly, for example with CChar, before it can be assigned
        ''' here.
        ''' </summary>
        Private m_typ As Char
        Public Property typ() As Char
            Get
                Return m_typ
            End Get
            Set(ByVal value As Char)
                m_typ = value
            End Set
        End Property

        Private m_sTypER As Char
        Public Property sTypER() As Char
            Get
                Return m_sTypER
            End Get
            Set(ByVal value As Char)
                m_sTypER = value
            End Set
        End Property

        Private m_sTypiER As Char
        Public Property sTypiER() As Char
            Get
                Return m_sTypiER
            End Get
            Set(ByVal value As Char)
                m_sTypiER = value
            End Set
        End Property

        Private m_kurs As Char
        Public Property kurs() As Char
            Get
                Return m_kurs
            End Get
            Set(ByVal value As Char)
                m_kurs = value
            End Set
        End Property

        ''' <summary>
        ''' Each echtkoord member is created up front and can never be set to Nothing, so readers
        ''' need no null check. The setter stores the caller's object, not a copy, so later changes
        ''' to that object show here.
        ''' </summary>
        Private m_tNorm As New echtkoord()
        ''' <summary>
        ''' The getter hands out the stored object itself, so changing members through the returned
        ''' reference alters this record without the setter running.
        ''' </summary>
        Public Property tNorm() As echtkoord
            Get
                Return m_tNorm
            End Get
            Set(ByVal value As echtkoord)
                ' The check comes before the assignment, so a failed set leaves the previous
                ' object in place and the field never holds Nothing, which the call tNorm.Clone()
                ' in Clone depends on.
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_tNorm = value
            End Set
        End Property

        ''' <summary>
        ''' Same contract as tNorm: created with the record, Nothing refused, and an assigned object
        ''' shared with the caller rather than copied.
        ''' </summary>
        Private m_aussen As New echtkoord()
        Public Property aussen() As echtkoord
            Get
                Return m_aussen
            End Get
            Set(ByVal value As echtkoord)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_aussen = value
            End Set
        End Property

        ''' <summary>
        ''' New echtkoord without parentheses calls the same parameterless constructor as New
        ''' echtkoord() on the other coordinate fields.
        ''' </summary>
        Private m_tAussenER As New echtkoord
        Public Property tAussenER() As echtkoord
            Get
                Return m_tAussenER
            End Get
            Set(ByVal value As echtkoord)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_tAussenER = value
            End Set
        End Property

        ''' <summary>
        ''' Byte, so 0 to 255; ySperreLose has the same range.
        ''' </summary>
        Private m_yLage As Byte
        ''' <summary>
        ''' Under Option Strict On an Integer must be converted explicitly, and CByte(300) throws
        ''' OverflowException before the setter is reached, so out-of-range values never arrive
        ''' here.
        ''' </summary>
        Public Property yLage() As Byte
            Get
                Return m_yLage
            End Get
            Set(ByVal value As Byte)
                m_yLage = value
            End Set
        End Property

        ''' <summary>
        ''' No code here relates anfecke to endecke; the two Char values are set independently and
        ''' may be equal or differ.
        ''' </summary>
        Private m_anfecke As Char
        Public Property anfecke() As Char
            Get
                Return m_anfecke
            End Get
            Set(ByVal value As Char)
                m_anfecke = value
            End Set
        End Property

        Private m_endecke As Char
        Public Property endecke() As Char
            Get
                Return m_endecke
            End Get
            Set(ByVal value As Char)
                m_endecke = value
            End Set
        End Property

        ''' <summary>
        ''' Upper bound 2: three entries. The setter copies into the existing array, so the getter's
        ''' reference never changes. A wrong length throws before anything is copied.
        ''' </summary>
        Private m_vbptr(2) As Int16
        ''' <summary>
        ''' Because the getter returns the live array, rec.vbptr(0) = 5 writes into this record
        ''' directly and bypasses the setter's checks; only assigning a whole array goes through
        ''' them.
        ''' </summary>
        Public Property vbptr() As Int16()
            Get
                Return m_vbptr
            End Get
            Set(ByVal value() As Int16)
                ' Nothing is refused first, so reading value.Length on the next line cannot fail
                ' with a NullReferenceException.
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' Worked case: m_vbptr has length 3, so assigning New Int16() {4, 5, 6} passes and
                ' is copied, while {4, 5} or {4, 5, 6, 7} throws and the old three values stay.
                If m_vbptr.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                ' Int16 elements are values, so after the copy the caller's array and this
                ' record's array are independent; changing the caller's array later has no effect
                ' here.
                Array.Copy(value, m_vbptr, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Pointers and counts in this record are Int16 and stay within -32768 to 32767. No setter
        ''' checks a range or that a pointer is valid.
        ''' </summary>
        Private m_iNrER As Int16
        ''' <summary>
        ''' Every Int16 member starts at 0, and the record itself cannot tell an explicit 0 from a
        ''' value that was never set.
        ''' </summary>
        Public Property iNrER() As Int16
            Get
                Return m_iNrER
            End Get
            Set(ByVal value As Int16)
                m_iNrER = value
            End Set
        End Property

        Private m_wptr As Int16
        ''' <summary>
        ''' Like the other Int16 pointers, wptr keeps whatever is assigned, negative values
        ''' included; any code that indexes with it has to check the range itself.
        ''' </summary>
        Public Property wptr() As Int16
            Get
                Return m_wptr
            End Get
            Set(ByVal value As Int16)
                m_wptr = value
            End Set
        End Property

        Private m_zptr As Int16
        Public Property zptr() As Int16
            Get
                Return m_zptr
            End Get
            Set(ByVal value As Int16)
                m_zptr = value
            End Set
        End Property

        ''' <summary>
        ''' The width and thickness values are Single, with roughly seven significant digits. No
        ''' setter rejects NaN, infinity or negative numbers.
        ''' </summary>
        Private m_breite As [Single]
        ''' <summary>
        ''' Under Option Strict On a Double such as 12.5 must be converted with CSng before
        ''' assignment; the setter then stores it as given, without rounding to any unit or grid.
        ''' </summary>
        Public Property breite() As [Single]
            Get
                Return m_breite
            End Get
            Set(ByVal value As [Single])
                m_breite = value
            End Set
        End Property

        Private m_eBreiteER As [Single]
        ''' <summary>
        ''' Not derived from breite: the two widths are set separately and nothing here keeps them
        ''' in any relation to each other.
        ''' </summary>
        Public Property eBreiteER() As [Single]
            Get
                Return m_eBreiteER
            End Get
            Set(ByVal value As [Single])
                m_eBreiteER = value
            End Set
        End Property

        Private m_eDicke As [Single]
        Public Property eDicke() As [Single]
            Get
                Return m_eDicke
            End Get
            Set(ByVal value As [Single])
                m_eDicke = value
            End Set
        End Property

        Private m_eSoAlu As [Single]
        Public Property eSoAlu() As [Single]
            Get
                Return m_eSoAlu
            End Get
            Set(ByVal value As [Single])
                m_eSoAlu = value
            End Set
        End Property

        Private m_eBesFalzluft As [Single]
        Public Property eBesFalzluft() As [Single]
            Get
                Return m_eBesFalzluft
            End Get
            Set(ByVal value As [Single])
                m_eBesFalzluft = value
            End Set
        End Property

        ''' <summary>
        ''' eKorrEinstBes and eKorrEinstStd are stored side by side; no code here chooses between
        ''' them or combines them, so that choice lies with the callers.
        ''' </summary>
        Private m_eKorrEinstBes As [Single]
        Public Property eKorrEinstBes() As [Single]
            Get
                Return m_eKorrEinstBes
            End Get
            Set(ByVal value As [Single])
                m_eKorrEinstBes = value
            End Set
        End Property

        Private m_eKorrEinstStd As [Single]
        Public Property eKorrEinstStd() As [Single]
            Get
                Return m_eKorrEinstStd
            End Get
            Set(ByVal value As [Single])
                m_eKorrEinstStd = value
            End Set
        End Property

        Private m_eVschU As [Single]
        Public Property eVschU() As [Single]
            Get
                Return m_eVschU
            End Get
            Set(ByVal value As [Single])
                m_eVschU = value
            End Set
        End Property

        Private m_eGlasDicke As [Single]
        Public Property eGlasDicke() As [Single]
            Get
                Return m_eGlasDicke
            End Get
            Set(ByVal value As [Single])
                m_eGlasDicke = value
            End Set
        End Property

        ''' <summary>
        ''' Shares the echtkoord rules of tNorm: never Nothing, returned and stored by reference,
        ''' and given its own Clone call in Clone.
        ''' </summary>
        Private m_einlg As New echtkoord()
        Public Property einlg() As echtkoord
            Get
                Return m_einlg
            End Get
            Set(ByVal value As echtkoord)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_einlg = value
            End Set
        End Property

        ''' <summary>
        ''' anzeinl is not checked against einlg or einlbr; a count of 0 with a non-zero einlbr, or
        ''' a negative count, is stored as given.
        ''' </summary>
        Private m_anzeinl As Int16
        Public Property anzeinl() As Int16
            Get
                Return m_anzeinl
            End Get
            Set(ByVal value As Int16)
                m_anzeinl = value
            End Set
        End Property

        Private m_einlbr As [Single]
        Public Property einlbr() As [Single]
            Get
                Return m_einlbr
            End Get
            Set(ByVal value As [Single])
                m_einlbr = value
            End Set
        End Property

        Private m_eEinlbrER As [Single]
        Public Property eEinlbrER() As [Single]
            Get
                Return m_eEinlbrER
            End Get
            Set(ByVal value As [Single])
                m_eEinlbrER = value
            End Set
        End Property

        Private m_innen As New echtkoord()
        Public Property innen() As echtkoord
            Get
                Return m_innen
            End Get
            Set(ByVal value As echtkoord)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_innen = value
            End Set
        End Property

        ''' <summary>
        ''' Unless a caller assigns the same echtkoord to several properties, tLicht, innen and
        ''' aussen are separate objects, so changing one through its getter leaves the others
        ''' untouched.
        ''' </summary>
        Private m_tLicht As New echtkoord()
        Public Property tLicht() As echtkoord
            Get
                Return m_tLicht
            End Get
            Set(ByVal value As echtkoord)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_tLicht = value
            End Set
        End Property

        Private m_abzglas As [Single]
        Public Property abzglas() As [Single]
            Get
                Return m_abzglas
            End Get
            Set(ByVal value As [Single])
                m_abzglas = value
            End Set
        End Property

        ''' <summary>
        ''' glasax and glasay, like beschax and beschay below, are stored as two independent
        ''' Singles; no code here pairs them into a point or checks one against the other.
        ''' </summary>
        Private m_glasax As [Single]
        Public Property glasax() As [Single]
            Get
                Return m_glasax
            End Get
            Set(ByVal value As [Single])
                m_glasax = value
            End Set
        End Property


        Private m_glasay As [Single]
        Public Property glasay() As [Single]
            Get
                Return m_glasay
            End Get
            Set(ByVal value As [Single])
                m_glasay = value
            End Set
        End Property

        Private m_eAbzBes As [Single]
        Public Property eAbzBes() As [Single]
            Get
                Return m_eAbzBes
            End Get
            Set(ByVal value As [Single])
                m_eAbzBes = value
            End Set
        End Property

        Private m_beschax As [Single]
        Public Property beschax() As [Single]
            Get
                Return m_beschax
            End Get
            Set(ByVal value As [Single])
                m_beschax = value
            End Set
        End Property

        Private m_beschay As [Single]
        Public Property beschay() As [Single]
            Get
                Return m_beschay
            End Get
            Set(ByVal value As [Single])
                m_beschay = value
            End Set
        End Property

        ''' <summary>
        ''' stdptr and the iStdA, iStdI and iStdB values are set independently; setting stdptr
        ''' leaves the other three as they were.
        ''' </summary>
        Private m_stdptr As Int16
        Public Property stdptr() As Int16
            Get
                Return m_stdptr
            End Get
            Set(ByVal value As Int16)
                m_stdptr = value
            End Set
        End Property

        Private m_iStdA As Int16
        Public Property iStdA() As Int16
            Get
                Return m_iStdA
            End Get
            Set(ByVal value As Int16)
                m_iStdA = value
            End Set
        End Property

        Private m_iStdI As Int16
        Public Property iStdI() As Int16
            Get
                Return m_iStdI
            End Get
            Set(ByVal value As Int16)
                m_iStdI = value
            End Set
        End Property

        Private m_iStdB As Int16
        Public Property iStdB() As Int16
            Get
                Return m_iStdB
            End Get
            Set(ByVal value As Int16)
                m_iStdB = value
            End Set
        End Property

        Private m_tptr As Int16
        Public Property tptr() As Int16
            Get
                Return m_tptr
            End Get
            Set(ByVal value As Int16)
                m_tptr = value
            End Set
        End Property

        Private m_snr As Int16
        Public Property snr() As Int16
            Get
                Return m_snr
            End Get
            Set(ByVal value As Int16)
                m_snr = value
            End Set
        End Property

        Private m_i2PktBock As Int16
        Public Property i2PktBock() As Int16
            Get
                Return m_i2PktBock
            End Get
            Set(ByVal value As Int16)
                m_i2PktBock = value
            End Set
        End Property

        ''' <summary>
        ''' ptr is a plain stored value; this record never looks anything up by it.
        ''' </summary>
        Private m_ptr As Int16
        Public Property ptr() As Int16
            Get
                Return m_ptr
            End Get
            Set(ByVal value As Int16)
                m_ptr = value
            End Set
        End Property

        ''' <summary>
        ''' iPtrI and iPtrL are set on their own, and each keeps 0 until assigned.
        ''' </summary>
        Private m_iPtrI As Int16
        Public Property iPtrI() As Int16
            Get
                Return m_iPtrI
            End Get
            Set(ByVal value As Int16)
                m_iPtrI = value
            End Set
        End Property

        Private m_iPtrL As Int16
        Public Property iPtrL() As Int16
            Get
                Return m_iPtrL
            End Get
            Set(ByVal value As Int16)
                m_iPtrL = value
            End Set
        End Property

        ''' <summary>
        ''' A single Int16 here, not the three-element array of the same name in Tfeldueberblick.
        ''' </summary>
        Private m_gptr As Int16
        Public Property gptr() As Int16
            Get
                Return m_gptr
            End Get
            Set(ByVal value As Int16)
                m_gptr = value
            End Set
        End Property

        ''' <summary>
        ''' Glas aktiv oder inaktiv 
        ''' 0 = inaktiv ( nur Wert setzen )
        ''' 1 = aktiv ( + Glas einzeichnen )
        ''' </summary>
        Private m_iChange As Int16
        ''' <summary>
        ''' The setter accepts any Int16; values other than 0 and 1 are not rejected.
        ''' </summary>
        Public Property iChange() As Int16
            Get
                Return m_iChange
            End Get
            Set(ByVal value As Int16)
                m_iChange = value
            End Set
        End Property

        ''' <summary>
        ''' Index auf die Eckanschlagsböcke ( Randanschläge )
        ''' </summary>
        ''' <remarks>Join mit _schema _dat.FeldUeberblicks.fptr auf _dat.Einzelteils.ptr</remarks>
        Private m_iPtrEA As Int16
        ''' <summary>
        ''' Stored without lookup: nothing in this class checks that the index matches an existing
        ''' entry, and the default 0 is kept until a caller sets it.
        ''' </summary>
        Public Property iPtrEA() As Int16
            Get
                Return m_iPtrEA
            End Get
            Set(ByVal value As Int16)
                m_iPtrEA = value
            End Set
        End Property

        ''' <summary>
        ''' Index auf die Eckanschlagsböcke ( Verbindungsstücke )
        ''' </summary>
        ''' <remarks>Join mit _schema _dat.FeldUeberblicks.fptr auf _dat.Einzelteils.ptr</remarks>
        Private m_iPtrDV As Int16
        ''' <summary>
        ''' Independent of iPtrEA; the two indexes may hold the same value without either setter
        ''' noticing.
        ''' </summary>
        Public Property iPtrDV() As Int16
            Get
                Return m_iPtrDV
            End Get
            Set(ByVal value As Int16)
                m_iPtrDV = value
            End Set
        End Property

        ''' <summary>
        ''' Each count and its pointer (iAnzEABG with iPtrEABG, iAnzDVBG with iPtrDVBG) is set on
        ''' its own. Nothing here keeps the two consistent.
        ''' </summary>
        Private m_iAnzEABG As Int16
        Public Property iAnzEABG() As Int16
            Get
                Return m_iAnzEABG
            End Get
            Set(ByVal value As Int16)
                m_iAnzEABG = value
            End Set
        End Property

        Private m_iPtrEABG As Int16
        Public Property iPtrEABG() As Int16
            Get
                Return m_iPtrEABG
            End Get
            Set(ByVal value As Int16)
                m_iPtrEABG = value
            End Set
        End Property

        Private m_iAnzDVBG As Int16
        Public Property iAnzDVBG() As Int16
            Get
                Return m_iAnzDVBG
            End Get
            Set(ByVal value As Int16)
                m_iAnzDVBG = value
            End Set
        End Property

        Private m_iPtrDVBG As Int16
        Public Property iPtrDVBG() As Int16
            Get
                Return m_iPtrDVBG
            End Get
            Set(ByVal value As Int16)
                m_iPtrDVBG = value
            End Set
        End Property

        ''' <summary>
        ''' iPtrZP and iPtrDuoZP are separate values; setting one does not clear or change the
        ''' other.
        ''' </summary>
        Private m_iPtrZP As Int16
        Public Property iPtrZP() As Int16
            Get
                Return m_iPtrZP
            End Get
            Set(ByVal value As Int16)
                m_iPtrZP = value
            End Set
        End Property

        Private m_iPtrDuoZP As Int16
        Public Property iPtrDuoZP() As Int16
            Get
                Return m_iPtrDuoZP
            End Get
            Set(ByVal value As Int16)
                m_iPtrDuoZP = value
            End Set
        End Property

        ''' <summary>
        ''' Drehen den Stulp beim Übertragen nach D2
        ''' </summary>
        Private m_bStulpDrehen As Boolean
        ''' <summary>
        ''' Starts False on a new record, and Clone passes its value on unchanged.
        ''' </summary>
        Public Property bStulpDrehen() As Boolean
            Get
                Return m_bStulpDrehen
            End Get
            Set(ByVal value As Boolean)
                m_bStulpDrehen = value
            End Set
        End Property

        Private m_ySperreLose As Byte
        Public Property ySperreLose() As Byte
            Get
                Return m_ySperreLose
            End Get
            Set(ByVal value As Byte)
                m_ySperreLose = value
            End Set
        End Property

        ''' <summary>
        ''' Nummer der Vorschalter -  Anlegefalzdefinitionen
        ''' </summary>
        Private m_sAnlFalz As String = String.Empty
        ''' <summary>
        ''' Never Nothing: the field starts empty and the setter rejects Nothing, so Clone can pass
        ''' it on without a check.
        ''' </summary>
        Public Property sAnlFalz() As [String]
            Get
                ' A new record returns String.Empty here, never Nothing, so callers can use Length
                ' or Trim on the result directly.
                Return m_sAnlFalz
            End Get
            Set(ByVal value As [String])
                ' Only Nothing is refused; an empty or whitespace string is accepted, so an
                ' explicitly cleared value reads the same as one never set.
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sAnlFalz = value
            End Set
        End Property

#End Region

#Region "Methods"
        ''' <summary>
        ''' Erzeuge eine Kopie
        ''' </summary>
        ''' <returns>Kopie</returns>
        Public Function Clone() As Tfeldseite Implements ISimpleCloneable(Of Tfeldseite).Clone
            ' A fresh record already has three slots in vbptr for the Array.Copy below, and new
            ' echtkoord members that the clones below replace.
            Dim t_Clone As New Tfeldseite()

            ' Every property is copied in declaration order. A property added to the class needs a
            ' line here, or copies keep its default value.
            t_Clone.kz = kz
            ' Char, Byte, Int16, Single and Boolean members are values, so each of these
            ' assignments copies the value itself and later changes to either record do not reach
            ' the other.
            t_Clone.hz = hz
            t_Clone.typ = typ
            t_Clone.sTypER = sTypER
            t_Clone.sTypiER = sTypiER
            t_Clone.kurs = kurs
            ' Each echtkoord is cloned, so the copy shares no coordinate objects with this record.
            ' Assigning tNorm directly would store the same object in both.
            t_Clone.tNorm = tNorm.Clone()
            ' The copy goes through the public setter, so if echtkoord.Clone returned Nothing the
            ' setter would throw ArgumentNullException and Clone would return no copy.
            t_Clone.aussen = aussen.Clone()
            t_Clone.tAussenER = tAussenER.Clone()
            t_Clone.yLage = yLage
            t_Clone.anfecke = anfecke
            t_Clone.endecke = endecke
            ' Copies into the clone's own array, keeping the two arrays separate.
            Array.Copy(vbptr, t_Clone.vbptr, vbptr.Length)
            ' vbptr is copied element by element just above rather than through its setter; both
            ' arrays hold three elements, so the length check the setter would make is already
            ' met.
            t_Clone.iNrER = iNrER
            t_Clone.wptr = wptr
            t_Clone.zptr = zptr
            t_Clone.breite = breite
            t_Clone.eBreiteER = eBreiteER
            t_Clone.eDicke = eDicke
            t_Clone.eSoAlu = eSoAlu
            t_Clone.eBesFalzluft = eBesFalzluft
            t_Clone.eKorrEinstBes = eKorrEinstBes
            t_Clone.eKorrEinstStd = eKorrEinstStd
            t_Clone.eVschU = eVschU
            t_Clone.eGlasDicke = eGlasDicke
            ' einlg is cloned, while anzeinl and einlbr on the next lines copy as plain values, so
            ' all three carry over into the copy together.
            t_Clone.einlg = einlg.Clone()
            t_Clone.anzeinl = anzeinl
            t_Clone.einlbr = einlbr
            t_Clone.eEinlbrER = eEinlbrER
            ' Each property gets its own Clone call, so two properties that share one echtkoord in
            ' the source receive the results of separate calls in the copy.
            t_Clone.innen = innen.Clone()
            t_Clone.tLicht = tLicht.Clone()
            t_Clone.abzglas = abzglas
            t_Clone.glasax = glasax
            t_Clone.glasay = glasay
            t_Clone.eAbzBes = eAbzBes
            t_Clone.beschax = beschax
            t_Clone.beschay = beschay
            t_Clone.stdptr = stdptr
            t_Clone.iStdA = iStdA
            t_Clone.iStdI = iStdI
            t_Clone.iStdB = iStdB
            t_Clone.tptr = tptr
            t_Clone.snr = snr
            t_Clone.i2PktBock = i2PktBock
            t_Clone.ptr = ptr
            t_Clone.iPtrI = iPtrI
            t_Clone.iPtrL = iPtrL
            t_Clone.gptr = gptr
            ' iChange is copied exactly, including values other than 0 and 1.
            t_Clone.iChange = iChange
            t_Clone.iPtrEA = iPtrEA
            t_Clone.iPtrDV = iPtrDV
            t_Clone.iAnzEABG = iAnzEABG
            t_Clone.iPtrEABG = iPtrEABG
            t_Clone.iAnzDVBG = iAnzDVBG
            t_Clone.iPtrDVBG = iPtrDVBG
            t_Clone.iPtrZP = iPtrZP
            t_Clone.iPtrDuoZP = iPtrDuoZP
            t_Clone.bStulpDrehen = bStulpDrehen
            t_Clone.ySperreLose = ySperreLose
            ' Strings cannot change in place, so copying the reference keeps the copy independent.
            t_Clone.sAnlFalz = sAnlFalz

            ' Tfeldseite is NotInheritable, so the returned object is exactly this type and no
            ' derived-class fields can be left uncopied. The class declares no Equals override, so
            ' Object.Equals compares references and a clone is not equal to its source even when
            ' every value matches.
            Return t_Clone
        End Function

#End Region

    End Class
End Namespace
