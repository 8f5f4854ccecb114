' Holds one fixed-layout record and turns it to and from a byte array. Its fields are numbers,
' characters, fixed-width strings and fixed-length arrays. Serialize sizes an ArchiveStream with
' SizeOf and appends each field's Utility.Serialize bytes. Deserialize reads the same fields back
' in the same order, whether it is called directly or through the byte-array constructor. The
' field lists in Deserialize, SizeOf and Serialize must stay in one order and cover the same
' fields, because the values sit one after another in the bytes. Clone builds a fresh instance and
' fills it through Clone calls and element copies, so it does not reuse the source's string, array
' or nested instances.
Option Strict On
Option Explicit On
Option Infer Off

Imports Telbetra.Construction.Text
Imports Telbetra.Framework.IO.ArchiveStream

Namespace Types

    ''' <summary>
    ''' Sealed, so no subclass can add fields that Serialize, SizeOf and Deserialize would not
    ''' handle. It implements ITransformable through Version, Deserialize, SizeOf and Serialize, and
    ''' ISimpleCloneable through the typed Clone. Each field has a public property with the same
    ''' name minus the m_ prefix. The transform and clone code works through those properties, not
    ''' the fields, so the setter checks apply there too.
    ''' </summary>
    Public NotInheritable Class lzwrecord
        Implements ISimpleCloneable(Of lzwrecord)
        Implements ITransformable

        ' Deklarationen

        Private m_satzken1 As Short
        ''' <summary>
        ''' Short fields such as this one are 16-bit signed values, from -32768 to 32767, and start
        ''' at zero in a new record; their setters accept any Short without a range check.
        ''' </summary>
        Private m_satzken2 As Short
        ''' <summary>
        ''' Each fixed-width string gets its width from its New FixedString(n) initializer. Every
        ''' setter below rebuilds an incoming value with the Length of the instance already held, so
        ''' these initializers fix each width for the life of the record; atnr is 8 wide.
        ''' </summary>
        Private m_atnr As New FixedString(8)
        Private m_atnrind As Short
        ''' <summary>
        ''' Char fields such as this one start at the null character (Chr(0)) in a new record until
        ''' a setter or Deserialize assigns them.
        ''' </summary>
        Private m_posken As Char
        ''' <summary>
        ''' Also 8 wide, the same width as atnr. Like every FixedString field, it is never left as
        ''' Nothing, because its setter rejects Nothing and the initializer creates an instance.
        ''' </summary>
        Private m_pos As New FixedString(8)
        Private m_posind As Short
        ''' <summary>
        ''' A 32-bit Integer. The other Integer fields are ptrLSP, ptrLSG, ptrLSR and lPrfIdNr; each
        ''' is serialized with whatever byte count Utility.SizeOf reports for an Integer.
        ''' </summary>
        Private m_lfnr As Integer
        Private m_lauf As Short
        ''' <summary>
        ''' Single fields hold 32-bit floating-point values. Not every whole number above 16777216
        ''' can be stored exactly; for example, 16777217 comes back as 16777216. Many fields below
        ''' share this type.
        ''' </summary>
        Private m_stck As Single
        Private m_feld As Short
        Private m_hauptident As Short
        Private m_teilident As New Byte2S          ' WICHTIG: Statusbyte bei initialisierung in Ini.VB (dim)
        Private m_profilgruppe As New FixedString(20)
        Private m_ausf As New FixedString(4)
        Private m_typ As Short
        Private m_prnr As New FixedString(20)
        Private m_nrerg As New FixedString(10)
        ''' <summary>
        ''' At 60 wide, bez is wider than most strings here. Only oberfl (65), sFormelGH (100),
        ''' sLangtext (110) and free2 (132) are wider.
        ''' </summary>
        Private m_bez As New FixedString(60)
        Private m_stckprf As Single
        Private m_stange As Single
        Private m_epr As Single
        Private m_verschn As Single
        Private m_ptrLSP As Integer
        Private m_ptrLSG As Integer
        Private m_posart As Short
        Private m_elementart As Short
        Private m_feldart As Short
        Private m_stckart As Short
        Private m_laenge As Single
        Private m_qm As Single
        Private m_breite As Single
        Private m_hoehe As Single
        Private m_deckbreite As Single
        Private m_dicke As Single
        Private m_stueckdeck As Short
        Private m_glfeld As Short
        Private m_lsstiefe As Single
        ''' <summary>
        ''' A width of 30, shared with formelhoehe, formelbreite, formeltiefe and formelstck.
        ''' </summary>
        Private m_formberechm As New FixedString(30)
        ''' <summary>
        ''' VB array declarations give the upper bound, so this creates four Singles at indexes 0 to
        ''' 3. The br setter rejects any array whose length isn't 4, and Clone copies exactly
        ''' Me.br.Length elements.
        ''' </summary>
        Private m_br(3) As Single
        ''' <summary>
        ''' Four Singles at indexes 0 to 3, the same length as m_br. The hoe setter enforces this
        ''' length in the same way.
        ''' </summary>
        Private m_hoe(3) As Single
        Private m_pam As Single
        Private m_plm As Single
        Private m_plm2 As Single
        ''' <summary>
        ''' An upper bound of 23 gives 24 Shorts at indexes 0 to 23. The anschl setter accepts only
        ''' 24-element arrays.
        ''' </summary>
        Private m_anschl(23) As Short
        Private m_element As Short
        Private m_feldneu As Short
        ''' <summary>
        ''' Like the other Char fields it starts at Chr(0). Serialize and SizeOf treat it through
        ''' the Char overloads of Utility, as they do posken, JumboFlag and Sortkz.
        ''' </summary>
        Private m_JumboOffset As Char
        Private m_ZubehoerFlag As Short
        Private m_JumboFlag As Char         '    G Fahne: 131 = Jumbo formel benutzt
        Private m_preisflag As Short

        ' ab 270301
        Private m_RabattGr As New FixedString(4)
        Private m_Rabatt As Single
        ''' <summary>
        ''' 30 wide, like formelbreite and formeltiefe next to it.
        ''' </summary>
        Private m_formelhoehe As New FixedString(30)
        Private m_formelbreite As New FixedString(30)
        Private m_formeltiefe As New FixedString(30)

        ' ab 280301:
        Private m_VzZeit As Single
        ''' <summary>
        ''' Only 4 wide, the same as RabattGr and ausf. Its setter rebuilds longer values at this
        ''' width.
        ''' </summary>
        Private m_VzPlatz As New FixedString(4)

        Private m_mindestmass As Single
        Private m_formelstck As New FixedString(30)

        ' ab 290301:
        Private m_bezpos As New FixedString(8)

        ' 020501:
        Private m_ZubLaufNr As Short

        ' ab 050501:
        Private m_einheit As New FixedString(20)

        ' 030701:
        Private m_struktverlauf As Char

        ' 080105:
        Private m_pzindex As Short

        ' 240406
        Private m_ptadresse As New FixedStringCollection(3, 4)

        ' 190407:
        Private m_ptindex As Short                  ' 4 Arrayplätze wahrscheinlich nicht mehr möglich
            'hinzugekommen: -> 4. und 5. Element in OP_Satzaus
            '                      -> 20. und 21. Element in Angebot-Satzaus

        ' 140809:
        Private m_ptZeilenAnz As Short

        ' 210211
        Private m_matepr As Single
        Private m_matgpr As Single
        Private m_grundepr As Single
        Private m_grundgpr As Single
        Private m_urvkepr As Single
        Private m_urvkgpr As Single
        Private m_einheitnr As Short
        Private m_ptZeilennr As Short

        ' 150211
        Private m_Sortkz As Char

        ' 110911
        Private m_anforderung As Char
        Private m_bmodausgewertet As Char
        Private m_iPrsAusfIdx As Short
        Private m_sPrsAusf As Char
        Private m_ptrLSR As Integer
        Private m_bVieleZArtikel As Short

        ' 070213
        ' Bei Darf-Position: Bezahlte Sortkz (US), alle anderen: Summe der Sortkz (Anzahl US)
        Private m_dzbezpos As Single

        ' 070712
        Private m_warengruppe As New FixedString(20)

        ' 171012
        Private m_sInnenFarbe As New FixedString(20)
        Private m_sAussenFarbe As New FixedString(20)
        ''' <summary>
        ''' The only string declared 16 wide. Its setter keeps that width whatever length the
        ''' assigned FixedString has.
        ''' </summary>
        Private m_sHolzartbez As New FixedString(16)
        Private m_sEinheitV7 As New FixedString(20)
        Private m_sWarenGrpV7 As New FixedString(20)
        Private m_eGewichtV7 As Single

        ' 090113
        Private m_oberfl As FixedString = New FixedString(65)
        Private m_iLieferArt As Short
        Private m_iPrfHerkunft As Short
        Private m_ePrfWert As Single
        Private m_lPrfIdNr As Integer
        ''' <summary>
        ''' Written with an explicit type plus New rather than As New, but the effect is the same: a
        ''' FixedString of width 50 is created with the record.
        ''' </summary>
        Private m_sBestellkode As FixedString = New FixedString(50)
        Private m_sArtNrIntern As FixedString = New FixedString(20)
        ''' <summary>
        ''' At 110 wide, this is the second-widest string field after free2.
        ''' </summary>
        Private m_sLangtext As FixedString = New FixedString(110)
        Private m_sProfilvariante As FixedString = New FixedString(20)
        Private m_iAuswertenSandwichArtikel As Short
        Private m_iNichtAuswerten As Short
        ''' <summary>
        ''' The widest string field, at 132. It is serialized, sized, deserialized and cloned like
        ''' every other field, in the same position in each list.
        ''' </summary>
        Private m_free2 As FixedString = New FixedString(132)

        ' 050914
        Private m_iSatzkenGH As Short
        Private m_iIdxArtNrGH As Short
        Private m_eBreiteZusGH As Single
        Private m_iIdxVwGH As Short
        Private m_iFeldNrGH As Short
        Private m_iIdxVbGH As Short
        Private m_iDichtArtGH As Short
        Private m_iLageGH As Short
        Private m_iWinkelGH As Short
        Private m_bZprofilGH As Short
        Private m_sProfArtGH As Char
        Private m_iTechKennGH As Short
        ''' <summary>
        ''' 100 wide. In SizeOf it adds whatever Utility.SizeOf reports for a FixedString of that
        ''' width.
        ''' </summary>
        Private m_sFormelGH As FixedString = New FixedString(100)
        Private m_iPtrZpGH As Short
        Private m_iSprTypGH As Short
        Private m_iSprArtGH As Short
        Private m_iTypHpQsGH As Short
        Private m_iFeldSeiteGH As Short
        Private m_sMkKoppNrGH As Char
        ''' <summary>
        ''' 20 wide, the last FixedString in the field order. Only iFormelWGH follows it in the
        ''' serialized layout.
        ''' </summary>
        Private m_sKoppsysGH As FixedString = New FixedString(20)
        ''' <summary>
        ''' An upper bound of 4 gives five Shorts, indexes 0 to 4. It is the last value that
        ''' Serialize writes and Deserialize reads.
        ''' </summary>
        Private m_iFormelWGH(4) As Short

#Region "Initialization"

        ''' <summary>
        ''' Builds an empty record. The field initializers run before this body, so every
        ''' fixed-width string and fixed-length array already exists; numbers are zero and Char
        ''' fields are Chr(0).
        ''' </summary>
        Public Sub New()
            ' Passes the four-element br array with a Single zero to Utility.Initialize. The
            ' argument is the br property, and its setter only copies elements into m_br, so the
            ' field keeps the array created at declaration.
            Utility.Initialize(br, 0.0F)
            Utility.Initialize(hoe, 0.0F)
            Utility.Initialize(anschl, 0S)
            ' iFormelWGH gets a Short zero, matching its element type. Clone relies on this
            ' constructor, so the copy starts from the same initialised state.
            Utility.Initialize(iFormelWGH, 0S)
        End Sub

        ''' <summary>
        ''' Rebuilds a record from bytes laid out by Serialize. The field initializers have already
        ''' run here, so every string and array exists at its declared size; Utility.Initialize is
        ''' not called on this path. If Deserialize throws, the exception leaves the constructor and
        ''' no instance is produced.
        ''' </summary>
        Public Sub New(ByVal transformation() As Byte)
            ' Everything is read from transformation by Deserialize; the caller keeps ownership of
            ' the byte array.
            Deserialize(transformation)
        End Sub

#End Region

#Region "Properties"

        ''' <summary>
        ''' Value-type properties such as this one store and return the value unchanged, with no
        ''' range check. Negative numbers, zero and Chr(0) are all accepted.
        ''' </summary>
        Public Property satzken1() As Short
            Get
                Return Me.m_satzken1
            End Get
            Set(ByVal value As Short)
                Me.m_satzken1 = value
            End Set
        End Property

        Public Property satzken2() As Short
            Get
                Return Me.m_satzken2
            End Get
            Set(ByVal value As Short)
                Me.m_satzken2 = value
            End Set
        End Property

        ''' <summary>
        ''' The getter returns the stored FixedString itself, not a copy, so a caller holding it
        ''' refers to this record's own instance until the setter replaces it.
        ''' </summary>
        Public Property atnr() As FixedString
            Get
                Return Me.m_atnr
            End Get
            Set(ByVal value As FixedString)
                ' Rejects Nothing, so m_atnr is never null. The next assignment reads
                ' m_atnr.Length and so always has an instance to read.
                If value Is Nothing Then Throw New ArgumentNullException("value")

                ' Wraps the value in a new FixedString built with the current Length (8), so the
                ' declared width carries over to every assignment. The caller's instance is not
                ' stored.
                Me.m_atnr = New FixedString(Me.m_atnr.Length, value)
            End Set
        End Property

        Public Property atnrind() As Short
            Get
                Return Me.m_atnrind
            End Get
            Set(ByVal value As Short)
                Me.m_atnrind = value
            End Set
        End Property

        Public Property posken() As Char
            Get
                Return Me.m_posken
            End Get
            Set(ByVal value As Char)
                Me.m_posken = value
            End Set
        End Property

        Public Property pos() As FixedString
            Get
                Return Me.m_pos
            End Get
            Set(ByVal value As FixedString)
                If value Is Nothing Then Throw New ArgumentNullException("value")

                ' Like atnr, the value is rebuilt at width 8. Assigning a wider or narrower
                ' FixedString never changes the width of this field.
                Me.m_pos = New FixedString(Me.m_pos.Length, value)
            End Set
        End Property

        Public Property posind() As Short
            Get
                Return Me.m_posind
            End Get
            Set(ByVal value As Short)
                Me.m_posind = value
            End Set
        End Property

        Public Property lfnr() As Integer
            Get
                Return Me.m_lfnr
            End Get
            Set(ByVal value As Integer)
                Me.m_lfnr = value
            End Set
        End Property

        Public Property lauf() As Short
            Get
                Return Me.m_lauf
            End Get
            Set(ByVal value As Short)
                Me.m_lauf = value
            End Set
        End Property

        Public Property stck() As Single
            Get
                Return Me.m_stck
            End Get
            Set(ByVal value As Single)
                Me.m_stck = value
            End Set
        End Property

        Public Property feld() As Short
            Get
                Return Me.m_feld
            End Get
            Set(ByVal value As Short)
                Me.m_feld = value
            End Set
        End Property

        Public Property hauptident() As Short
            Get
                Return Me.m_hauptident
            End Get
            Set(ByVal value As Short)
                Me.m_hauptident = value
            End Set
        End Property

        ''' <summary>
        ''' Returns the stored Byte2S object itself, so changes made through the returned reference
        ''' reach this record.
        ''' </summary>
        Public Property teilident() As Byte2S
            Get
                Return Me.m_teilident
            End Get
            Set(ByVal value As Byte2S)
                ' Rejects Nothing, which keeps m_teilident usable by Serialize, SizeOf and Clone.
                ' All three use it without a null check.
                If value Is Nothing Then Throw New ArgumentNullException("value")

                ' Unlike the FixedString setters, this stores the caller's Byte2S by reference, so
                ' caller and record share it afterwards. That is why Clone assigns teilident.Clone
                ' here rather than the source's instance.
                Me.m_teilident = value
            End Set
        End Property

        Public Property profilgruppe() As FixedString
            Get
                Return Me.m_profilgruppe
            End Get
            Set(ByVal value As FixedString)
                If value Is Nothing Then Throw New ArgumentNullException("value")

                ' Rebuilt at width 20, which it shares with prnr, einheit, warengruppe and several
                ' later strings.
                Me.m_profilgruppe = New FixedString(Me.m_profilgruppe.Length, value)
            End Set
        End Property

        Public Property ausf() As FixedString
            Get
                Return Me.m_ausf
            End Get
            Set(ByVal value As FixedString)
                If value Is Nothing Then Throw New ArgumentNullException("value")

                ' Rebuilt at width 4. Each assignment allocates a fresh FixedString even when the
                ' incoming value is already 4 wide.
                Me.m_ausf = New FixedString(Me.m_ausf.Length, value)
            End Set
        End Property

        Public Property typ() As Short
            Get
                Return Me.m_typ
            End Get
            Set(ByVal value As Short)
                Me.m_typ = value
            End Set
        End Property

        Public Property prnr() As FixedString
            Get
                Return Me.m_prnr
            End Get
            Set(ByVal value As FixedString)
                If value Is Nothing Then Throw New ArgumentNullException("value")

                Me.m_prnr = New FixedString(Me.m_prnr.Length, value)
            End Set
        End Property

        Public Property nrerg() As FixedString
            Get
                Return Me.m_nrerg
            End Get
            Set(ByVal value As FixedString)
                If value Is Nothing Then Throw New ArgumentNullException("value")

                ' Rebuilt at width 10, the only field with that width.
                Me.m_nrerg = New FixedString(Me.m_nrerg.Length, value)
            End Set
        End Property

        Public Property bez() As FixedString
            Get
                Return Me.m_bez
            End Get
            Set(ByVal value As FixedString)
                If value Is Nothing Then Throw New ArgumentNullException("value")

                ' Rebuilt at width 60 from whatever FixedString is passed in.
                Me.m_bez = New FixedString(Me.m_bez.Length, value)
            End Set
        End Property

        Public Property stckprf() As Single
            Get
                Return Me.m_stckprf
            End Get
            Set(ByVal value As Single)
                Me.m_stckprf = value
            End Set
        End Property

        Public Property stange() As Single
            Get
                Return Me.m_stange
            End Get
            Set(ByVal value As Single)
                Me.m_stange = value
            End Set
        End Property

        Public Property epr() As Single
            Get
                Return Me.m_epr
            End Get
            Set(ByVal value As Single)
                Me.m_epr = value
            End Set
        End Property

        Public Property verschn() As Single
            Get
                Return Me.m_verschn
            End Get
            Set(ByVal value As Single)
                Me.m_verschn = value
            End Set
        End Property

        Public Property ptrLSP() As Integer
            Get
                Return Me.m_ptrLSP
            End Get
            Set(ByVal value As Integer)
                Me.m_ptrLSP = value
            End Set
        End Property

        Public Property ptrLSG() As Integer
            Get
                Return Me.m_ptrLSG
            End Get
            Set(ByVal value As Integer)
                Me.m_ptrLSG = value
            End Set
        End Property

        Public Property posart() As Short
            Get
                Return Me.m_posart
            End Get
            Set(ByVal value As Short)
                Me.m_posart = value
            End Set
        End Property

        Public Property elementart() As Short
            Get
                Return Me.m_elementart
            End Get
            Set(ByVal value As Short)
                Me.m_elementart = value
            End Set
        End Property

        Public Property feldart() As Short
            Get
                Return Me.m_feldart
            End Get
            Set(ByVal value As Short)
                Me.m_feldart = value
            End Set
        End Property

        Public Property stckart() As Short
            Get
                Return Me.m_stckart
            End Get
            Set(ByVal value As Short)
                Me.m_stckart = value
            End Set
        End Property

        Public Property laenge() As Single
            Get
                Return Me.m_laenge
            End Get
            Set(ByVal value As Single)
                Me.m_laenge = value
            End Set
        End Property

        Public Property qm() As Single
            Get
                Return Me.m_qm
            End Get
            Set(ByVal value As Single)
                Me.m_qm = value
            End Set
        End Property

        Public Property breite() As Single
            Get
                Return Me.m_breite
            End Get
            Set(ByVal value As Single)
                Me.m_breite = value
            End Set
        End Property

        Public Property hoehe() As Single
            Get
                Return Me.m_hoehe
            End Get
            Set(ByVal value As Single)
                Me.m_hoehe = value
            End Set
        End Property

        Public Property deckbreite() As Single
            Get
                Return Me.m_deckbreite
            End Get
            Set(ByVal value As Single)
                Me.m_deckbreite = value
            End Set
        End Property

        Public Property dicke() As Single
            Get
                Return Me.m_dicke
            End Get
            Set(ByVal value As Single)
                Me.m_dicke = value
            End Set
        End Property

        Public Property stueckdeck() As Short
            Get
                Return Me.m_stueckdeck
            End Get
            Set(ByVal value As Short)
                Me.m_stueckdeck = value
            End Set
        End Property

        Public Property glfeld() As Short
            Get
                Return Me.m_glfeld
            End Get
            Set(ByVal value As Short)
                Me.m_glfeld = value
            End Set
        End Property

        Public Property lsstiefe() As Single
            Get
                Return Me.m_lsstiefe
            End Get
            Set(ByVal value As Single)
                Me.m_lsstiefe = value
            End Set
        End Property

        Public Property formberechm() As FixedString
            Get
                Return Me.m_formberechm
            End Get
            Set(ByVal value As FixedString)
                If value Is Nothing Then Throw New ArgumentNullException("value")

                ' Rebuilt at width 30. The five formula strings (formberechm, formelhoehe,
                ' formelbreite, formeltiefe and formelstck) all keep that width this way.
                Me.m_formberechm = New FixedString(Me.m_formberechm.Length, value)
            End Set
        End Property

        ''' <summary>
        ''' The getter returns m_br itself, so writing br(2) = 1.5F through it changes the record
        ''' directly without going through the setter.
        ''' </summary>
        Public Property br() As Single()
            Get
                Return Me.m_br
            End Get
            Set(ByVal value As Single())
                ' Nothing is rejected before its Length is read in the next check.
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' The length must equal the four elements of m_br. For example, New Single(3) {}
                ' (four elements) passes, while New Single(2) {} (three elements) throws
                ' ArgumentOutOfRangeException because 4 <> 3.
                If Me.m_br.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")

                ' Copies into the existing array instead of replacing it. Any array obtained
                ' earlier from the getter sees the new values, and the four-element length can
                ' never change.
                Array.Copy(value, Me.m_br, value.Length)
            End Set
        End Property

        Public Property hoe() As Single()
            Get
                Return Me.m_hoe
            End Get
            Set(ByVal value As Single())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' The same four-element rule as br. A hoe assignment with any other length throws
                ' before any element is copied, so a failed assignment leaves m_hoe unchanged.
                If Me.m_hoe.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")

                ' The element copy keeps m_hoe as the same array object, so Clone and the
                ' serializer always see four values.
                Array.Copy(value, Me.m_hoe, value.Length)
            End Set
        End Property

        Public Property pam() As Single
            Get
                Return Me.m_pam
            End Get
            Set(ByVal value As Single)
                Me.m_pam = value
            End Set
        End Property

        Public Property plm() As Single
            Get
                Return Me.m_plm
            End Get
            Set(ByVal value As Single)
                Me.m_plm = value
            End Set
        End Property

        Public Property plm2() As Single
            Get
                Return Me.m_plm2
            End Get
            Set(ByVal value As Single)
                Me.m_plm2 = value
            End Set
        End Property

        Public Property anschl() As Short()
            Get
                Return Me.m_anschl
            End Get
            Set(ByVal value As Short())
                ' Rejects Nothing before the length comparison below reads value.Length.
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' Only 24-element arrays pass. For example, a 20-element array fails because 24 <>
                ' 20, and the stored values stay as they were.
                If Me.m_anschl.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")

                ' The caller's array is not kept. Later changes to it don't reach the record.
                Array.Copy(value, Me.m_anschl, value.Length)
            End Set
        End Property

        Public Property element() As Short
            Get
                Return Me.m_element
            End Get
            Set(ByVal value As Short)
                Me.m_element = value
            End Set
        End Property

        Public Property feldneu() As Short
            Get
                Return Me.m_feldneu
            End Get
            Set(ByVal value As Short)
                Me.m_feldneu = value
            End Set
        End Property

        Public Property JumboOffset() As Char
            Get
                Return Me.m_JumboOffset
            End Get
            Set(ByVal value As Char)
                Me.m_JumboOffset = value
            End Set
        End Property

        Public Property ZubehoerFlag() As Short
            Get
                Return Me.m_ZubehoerFlag
            End Get
            Set(ByVal value As Short)
                Me.m_ZubehoerFlag = value
            End Set
        End Property

        Public Property JumboFlag() As Char
            Get
                Return Me.m_JumboFlag
            End Get
            Set(ByVal value As Char)
                Me.m_JumboFlag = value
            End Set
        End Property

        Public Property preisflag() As Short
            Get
                Return Me.m_preisflag
            End Get
            Set(ByVal value As Short)
                Me.m_preisflag = value
            End Set
        End Property

        Public Property RabattGr() As FixedString
            Get
                Return Me.m_RabattGr
            End Get
            Set(ByVal value As FixedString)
                If value Is Nothing Then Throw New ArgumentNullException("value")

                ' Rebuilt at width 4 like ausf and VzPlatz.
                Me.m_RabattGr = New FixedString(Me.m_RabattGr.Length, value)
            End Set
        End Property

        Public Property Rabatt() As Single
            Get
                Return Me.m_Rabatt
            End Get
            Set(ByVal value As Single)
                Me.m_Rabatt = value
            End Set
        End Property

        Public Property formelhoehe() As FixedString
            Get
                Return Me.m_formelhoehe
            End Get
            Set(ByVal value As FixedString)
                If value Is Nothing Then Throw New ArgumentNullException("value")

                Me.m_formelhoehe = New FixedString(Me.m_formelhoehe.Length, value)
            End Set
        End Property

        Public Property formelbreite() As FixedString
            Get
                Return Me.m_formelbreite
            End Get
            Set(ByVal value As FixedString)
                If value Is Nothing Then Throw New ArgumentNullException("value")

                Me.m_formelbreite = New FixedString(Me.m_formelbreite.Length, value)
            End Set
        End Property

        Public Property formeltiefe() As FixedString
            Get
                Return Me.m_formeltiefe
            End Get
            Set(ByVal value As FixedString)
                If value Is Nothing Then Throw New ArgumentNullException("value")

                Me.m_formeltiefe = New FixedString(Me.m_formeltiefe.Length, value)
            End Set
        End Property

        Public Property VzZeit() As Single
            Get
                Return Me.m_VzZeit
            End Get
            Set(ByVal value As Single)
                Me.m_VzZeit = value
            End Set
        End Property

        Public Property VzPlatz() As FixedString
            Get
                Return Me.m_VzPlatz
            End Get
            Set(ByVal value As FixedString)
                If value Is Nothing Then Throw New ArgumentNullException("value")

                ' Width 4. A FixedString from another 4-wide field can be assigned here directly,
                ' because the setter makes its own instance.
                Me.m_VzPlatz = New FixedString(Me.m_VzPlatz.Length, value)
            End Set
        End Property

        Public Property mindestmass() As Single
            Get
                Return Me.m_mindestmass
            End Get
            Set(ByVal value As Single)
                Me.m_mindestmass = value
            End Set
        End Property

        Public Property formelstck() As FixedString
            Get
                Return Me.m_formelstck
            End Get
            Set(ByVal value As FixedString)
                If value Is Nothing Then Throw New ArgumentNullException("value")

                Me.m_formelstck = New FixedString(Me.m_formelstck.Length, value)
            End Set
        End Property

        Public Property bezpos() As FixedString
            Get
                Return Me.m_bezpos
            End Get
            Set(ByVal value As FixedString)
                If value Is Nothing Then Throw New ArgumentNullException("value")

                Me.m_bezpos = New FixedString(Me.m_bezpos.Length, value)
            End Set
        End Property

        Public Property ZubLaufNr() As Short
            Get
                Return Me.m_ZubLaufNr
            End Get
            Set(ByVal value As Short)
                Me.m_ZubLaufNr = value
            End Set
        End Property

        Public Property einheit() As FixedString
            Get
                Return Me.m_einheit
            End Get
            Set(ByVal value As FixedString)
                If value Is Nothing Then Throw New ArgumentNullException("value")

                Me.m_einheit = New FixedString(Me.m_einheit.Length, value)
            End Set
        End Property

        Public Property struktverlauf() As Char
            Get
                Return Me.m_struktverlauf
            End Get
            Set(ByVal value As Char)
                Me.m_struktverlauf = value
            End Set
        End Property

        Public Property pzindex() As Short
            Get
                Return Me.m_pzindex
            End Get
            Set(ByVal value As Short)
                Me.m_pzindex = value
            End Set
        End Property

        ''' <summary>
        ''' Returns the stored collection itself, so changes made through it affect this record.
        ''' </summary>
        Public Property ptadresse() As FixedStringCollection
            Get
                Return Me.m_ptadresse
            End Get
            Set(ByVal value As FixedStringCollection)
                ' Rejects Nothing, so Serialize, SizeOf and Clone always have a collection to work
                ' with.
                If value Is Nothing Then Throw New ArgumentNullException("value")

                ' Stored by reference, like teilident. No rebuild step keeps the shape set by the
                ' FixedStringCollection(3, 4) initializer, so an assigned collection replaces it
                ' as it is.
                Me.m_ptadresse = value
            End Set
        End Property

        Public Property ptindex() As Short
            Get
                Return Me.m_ptindex
            End Get
            Set(ByVal value As Short)
                Me.m_ptindex = value
            End Set
        End Property

        Public Property ptZeilenAnz() As Short
            Get
                Return Me.m_ptZeilenAnz
            End Get
            Set(ByVal value As Short)
                Me.m_ptZeilenAnz = value
            End Set
        End Property

        Public Property matepr() As Single
            Get
                Return Me.m_matepr
            End Get
            Set(ByVal value As Single)
                Me.m_matepr = value
            End Set
        End Property

        Public Property matgpr() As Single
            Get
                Return Me.m_matgpr
            End Get
            Set(ByVal value As Single)
                Me.m_matgpr = value
            End Set
        End Property

        Public Property grundepr() As Single
            Get
                Return Me.m_grundepr
            End Get
            Set(ByVal value As Single)
                Me.m_grundepr = value
            End Set
        End Property

        Public Property grundgpr() As Single
            Get
                Return Me.m_grundgpr
            End Get
            Set(ByVal value As Single)
                Me.m_grundgpr = value
            End Set
        End Property

        Public Property urvkepr() As Single
            Get
                Return Me.m_urvkepr
            End Get
            Set(ByVal value As Single)
                Me.m_urvkepr = value
            End Set
        End Property

        Public Property urvkgpr() As Single
            Get
                Return Me.m_urvkgpr
            End Get
            Set(ByVal value As Single)
                Me.m_urvkgpr = value
            End Set
        End Property

        Public Property einheitnr() As Short
            Get
                Return Me.m_einheitnr
            End Get
            Set(ByVal value As Short)
                Me.m_einheitnr = value
            End Set
        End Property

        Public Property ptZeilennr() As Short
            Get
                Return Me.m_ptZeilennr
            End Get
            Set(ByVal value As Short)
                Me.m_ptZeilennr = value
            End Set
        End Property

        Public Property Sortkz() As Char
            Get
                Return Me.m_Sortkz
            End Get
            Set(ByVal value As Char)
                Me.m_Sortkz = value
            End Set
        End Property

        Public Property anforderung() As Char
            Get
                Return Me.m_anforderung
            End Get
            Set(ByVal value As Char)
                Me.m_anforderung = value
            End Set
        End Property

        Public Property bmodausgewertet() As Char
            Get
                Return Me.m_bmodausgewertet
            End Get
            Set(ByVal value As Char)
                Me.m_bmodausgewertet = value
            End Set
        End Property

        Public Property iPrsAusfIdx() As Short
            Get
                Return Me.m_iPrsAusfIdx
            End Get
            Set(ByVal value As Short)
                Me.m_iPrsAusfIdx = value
            End Set
        End Property

        Public Property sPrsAusf() As Char
            Get
                Return Me.m_sPrsAusf
            End Get
            Set(ByVal value As Char)
                Me.m_sPrsAusf = value
            End Set
        End Property

        Public Property ptrLSR() As Integer
            Get
                Return Me.m_ptrLSR
            End Get
            Set(ByVal value As Integer)
                Me.m_ptrLSR = value
            End Set
        End Property

        Public Property bVieleZArtikel() As Short
            Get
                Return Me.m_bVieleZArtikel
            End Get
            Set(ByVal value As Short)
                Me.m_bVieleZArtikel = value
            End Set
        End Property

        Public Property dzbezpos() As Single
            Get
                Return Me.m_dzbezpos
            End Get
            Set(ByVal value As Single)
                Me.m_dzbezpos = value
            End Set
        End Property


        Public Property warengruppe() As FixedString
            Get
                Return Me.m_warengruppe
            End Get
            Set(ByVal value As FixedString)
                If value Is Nothing Then Throw New ArgumentNullException("value")

                Me.m_warengruppe = New FixedString(Me.m_warengruppe.Length, value)
            End Set
        End Property

        Public Property sInnenFarbe() As FixedString
            Get
                Return Me.m_sInnenFarbe
            End Get
            Set(ByVal value As FixedString)
                If value Is Nothing Then Throw New ArgumentNullException("value")

                Me.m_sInnenFarbe = New FixedString(Me.m_sInnenFarbe.Length, value)
            End Set
        End Property

        Public Property sAussenFarbe() As FixedString
            Get
                Return Me.m_sAussenFarbe
            End Get
            Set(ByVal value As FixedString)
                If value Is Nothing Then Throw New ArgumentNullException("value")

                Me.m_sAussenFarbe = New FixedString(Me.m_sAussenFarbe.Length, value)
            End Set
        End Property

        Public Property sHolzartbez() As FixedString
            Get
                Return Me.m_sHolzartbez
            End Get
            Set(ByVal value As FixedString)
                If value Is Nothing Then Throw New ArgumentNullException("value")

                Me.m_sHolzartbez = New FixedString(Me.m_sHolzartbez.Length, value)
            End Set
        End Property

        Public Property sEinheitV7() As FixedString
            Get
                Return Me.m_sEinheitV7
            End Get
            Set(ByVal value As FixedString)
                If value Is Nothing Then Throw New ArgumentNullException("value")

                Me.m_sEinheitV7 = New FixedString(Me.m_sEinheitV7.Length, value)
            End Set
        End Property

        Public Property sWarenGrpV7() As FixedString
            Get
                Return Me.m_sWarenGrpV7
            End Get
            Set(ByVal value As FixedString)
                If value Is Nothing Then Throw New ArgumentNullException("value")

                Me.m_sWarenGrpV7 = New FixedString(Me.m_sWarenGrpV7.Length, value)
            End Set
        End Property

        Public Property eGewichtV7() As Single
            Get
                Return Me.m_eGewichtV7
            End Get
            Set(ByVal value As Single)
                Me.m_eGewichtV7 = value
            End Set
        End Property

        Public Property oberfl() As FixedString
            Get
                Return Me.m_oberfl
            End Get
            Set(ByVal value As FixedString)
                If value Is Nothing Then Throw New ArgumentNullException("value")

                ' Rebuilt at width 65, the width set in the declaration of m_oberfl.
                Me.m_oberfl = New FixedString(Me.m_oberfl.Length, value)
            End Set
        End Property


        Public Property iLieferArt() As Short
            Get
                Return Me.m_iLieferArt
            End Get
            Set(ByVal value As Short)
                Me.m_iLieferArt = value
            End Set
        End Property

        Public Property iPrfHerkunft() As Short
            Get
                Return Me.m_iPrfHerkunft
            End Get
            Set(ByVal value As Short)
                Me.m_iPrfHerkunft = value
            End Set
        End Property

        Public Property ePrfWert() As Single
            Get
                Return Me.m_ePrfWert
            End Get
            Set(ByVal value As Single)
                Me.m_ePrfWert = value
            End Set
        End Property

        Public Property lPrfIdNr() As Integer
            Get
                Return Me.m_lPrfIdNr
            End Get
            Set(ByVal value As Integer)
                Me.m_lPrfIdNr = value
            End Set
        End Property


        Public Property sBestellkode() As FixedString
            Get
                Return Me.m_sBestellkode
            End Get
            Set(ByVal value As FixedString)
                If value Is Nothing Then Throw New ArgumentNullException("value")

                Me.m_sBestellkode = New FixedString(Me.m_sBestellkode.Length, value)
            End Set
        End Property

        Public Property sArtNrIntern() As FixedString
            Get
                Return Me.m_sArtNrIntern
            End Get
            Set(ByVal value As FixedString)
                If value Is Nothing Then Throw New ArgumentNullException("value")

                Me.m_sArtNrIntern = New FixedString(Me.m_sArtNrIntern.Length, value)
            End Set
        End Property

        Public Property sLangtext() As FixedString
            Get
                Return Me.m_sLangtext
            End Get
            Set(ByVal value As FixedString)
                If value Is Nothing Then Throw New ArgumentNullException("value")

                ' Rebuilt at width 110 on every assignment.
                Me.m_sLangtext = New FixedString(Me.m_sLangtext.Length, value)
            End Set
        End Property

        Public Property sProfilvariante() As FixedString
            Get
                Return Me.m_sProfilvariante
            End Get
            Set(ByVal value As FixedString)
                If value Is Nothing Then Throw New ArgumentNullException("value")

                Me.m_sProfilvariante = New FixedString(Me.m_sProfilvariante.Length, value)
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

        Public Property free2() As FixedString
            Get
                Return Me.m_free2
            End Get
            Set(ByVal value As FixedString)
                If value Is Nothing Then Throw New ArgumentNullException("value")

                ' Rebuilt at width 132, the widest field in the record.
                Me.m_free2 = New FixedString(Me.m_free2.Length, value)
            End Set
        End Property

        ' iSatzkenGH, iIdxArtNrGH, eBreiteZusGH,
        ' iIdxVwGH, iFeldNrGH, iIdxVbGH, iDichtArtGH, iLageGH, iWinkelGH, bZprofilGH,
        ' sProfArtGH, iTechKennGH, sFormelGH, iPtrZpGH, iSprTypGH, iSprArtGH, iTypHpQsGH,
        ' iFeldSeiteGH, sMkKoppNrGH, sKoppsysGH, iFormelWGH(4)

        Public Property iSatzkenGH() As Short
            Get
                Return Me.m_iSatzkenGH
            End Get
            Set(ByVal value As Short)
                Me.m_iSatzkenGH = value
            End Set
        End Property

        Public Property iIdxArtNrGH() As Short
            Get
                Return Me.m_iIdxArtNrGH
            End Get
            Set(ByVal value As Short)
                Me.m_iIdxArtNrGH = value
            End Set
        End Property

        Public Property eBreiteZusGH() As Single
            Get
                Return Me.m_eBreiteZusGH
            End Get
            Set(ByVal value As Single)
                Me.m_eBreiteZusGH = value
            End Set
        End Property

        Public Property iIdxVwGH() As Short
            Get
                Return Me.m_iIdxVwGH
            End Get
            Set(ByVal value As Short)
                Me.m_iIdxVwGH = value
            End Set
        End Property

        Public Property iFeldNrGH() As Short
            Get
                Return Me.m_iFeldNrGH
            End Get
            Set(ByVal value As Short)
                Me.m_iFeldNrGH = value
            End Set
        End Property

        Public Property iIdxVbGH() As Short
            Get
                Return Me.m_iIdxVbGH
            End Get
            Set(ByVal value As Short)
                Me.m_iIdxVbGH = value
            End Set
        End Property

        Public Property iDichtArtGH() As Short
            Get
                Return Me.m_iDichtArtGH
            End Get
            Set(ByVal value As Short)
                Me.m_iDichtArtGH = value
            End Set
        End Property

        Public Property iLageGH() As Short
            Get
                Return Me.m_iLageGH
            End Get
            Set(ByVal value As Short)
                Me.m_iLageGH = value
            End Set
        End Property

        Public Property iWinkelGH() As Short
            Get
                Return Me.m_iWinkelGH
            End Get
            Set(ByVal value As Short)
                Me.m_iWinkelGH = value
            End Set
        End Property

        Public Property bZprofilGH() As Short
            Get
                Return Me.m_bZprofilGH
            End Get
            Set(ByVal value As Short)
                Me.m_bZprofilGH = value
            End Set
        End Property

        Public Property sProfArtGH() As Char
            Get
                Return Me.m_sProfArtGH
            End Get
            Set(ByVal value As Char)
                Me.m_sProfArtGH = value
            End Set
        End Property

        Public Property iTechKennGH() As Short
            Get
                Return Me.m_iTechKennGH
            End Get
            Set(ByVal value As Short)
                Me.m_iTechKennGH = value
            End Set
        End Property

        Public Property sFormelGH() As FixedString
            Get
                Return Me.m_sFormelGH
            End Get
            Set(ByVal value As FixedString)
                If value Is Nothing Then Throw New ArgumentNullException("value")

                ' Rebuilt at width 100. Like the other setters, it reads the Length of the current
                ' m_sFormelGH, which is never Nothing.
                Me.m_sFormelGH = New FixedString(Me.m_sFormelGH.Length, value)
            End Set
        End Property

        Public Property iPtrZpGH() As Short
            Get
                Return Me.m_iPtrZpGH
            End Get
            Set(ByVal value As Short)
                Me.m_iPtrZpGH = value
            End Set
        End Property

        Public Property iSprTypGH() As Short
            Get
                Return Me.m_iSprTypGH
            End Get
            Set(ByVal value As Short)
                Me.m_iSprTypGH = value
            End Set
        End Property

        Public Property iSprArtGH() As Short
            Get
                Return Me.m_iSprArtGH
            End Get
            Set(ByVal value As Short)
                Me.m_iSprArtGH = value
            End Set
        End Property

        Public Property iTypHpQsGH() As Short
            Get
                Return Me.m_iTypHpQsGH
            End Get
            Set(ByVal value As Short)
                Me.m_iTypHpQsGH = value
            End Set
        End Property

        Public Property iFeldSeiteGH() As Short
            Get
                Return Me.m_iFeldSeiteGH
            End Get
            Set(ByVal value As Short)
                Me.m_iFeldSeiteGH = value
            End Set
        End Property

        Public Property sMkKoppNrGH() As Char
            Get
                Return Me.m_sMkKoppNrGH
            End Get
            Set(ByVal value As Char)
                Me.m_sMkKoppNrGH = value
            End Set
        End Property

        Public Property sKoppsysGH() As FixedString
            Get
                Return Me.m_sKoppsysGH
            End Get
            Set(ByVal value As FixedString)
                If value Is Nothing Then Throw New ArgumentNullException("value")

                Me.m_sKoppsysGH = New FixedString(Me.m_sKoppsysGH.Length, value)
            End Set
        End Property

        ''' <summary>
        ''' Returns the live five-element array, so element writes through the getter change the
        ''' record directly.
        ''' </summary>
        Public Property iFormelWGH() As Short()
            Get
                Return Me.m_iFormelWGH
            End Get
            Set(ByVal value As Short())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' Accepts only arrays of five elements, matching the upper bound 4 in the
                ' declaration.
                If Me.m_iFormelWGH.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")

                ' The element copy keeps m_iFormelWGH as the same five-element array object that
                ' Serialize and Clone read.
                Array.Copy(value, Me.m_iFormelWGH, value.Length)
            End Set
        End Property


#End Region

#Region "ITransformable"

        ''' <summary>
        ''' Reported through the Version property. The Serialize and Deserialize shown here neither
        ''' write nor compare it, so the byte layout itself does not carry it.
        ''' </summary>
        Private Const s_Version As Integer = 1

        Public ReadOnly Property Version() As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        ''' <summary>
        ''' Overwrites every field of this instance from bytes laid out by Serialize. The fields are
        ''' read one after another in the same order, so the bytes must come from a record with the
        ''' same field list.
        ''' </summary>
        Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
            Dim s As Telbetra.Framework.IO.ArchiveStream = Nothing

            Try
                ' The stream wraps the given byte array. If the constructor throws, s stays
                ' Nothing and the Finally block skips Flush and Close.
                s = New Telbetra.Framework.IO.ArchiveStream(transformation)

                ' Reading starts with satzken1, the first value Serialize writes. Moving, adding
                ' or removing a read here without the same change in Serialize and SizeOf puts
                ' every following field on the wrong bytes.
                Utility.Deserialize(s, Me.satzken1)
                Utility.Deserialize(s, Me.satzken2)
                Utility.Deserialize(s, Me.atnr)
                Utility.Deserialize(s, Me.atnrind)
                Utility.Deserialize(s, Me.posken)
                Utility.Deserialize(s, Me.pos)
                Utility.Deserialize(s, Me.posind)
                Utility.Deserialize(s, Me.lfnr)
                Utility.Deserialize(s, Me.lauf)
                Utility.Deserialize(s, Me.stck)
                Utility.Deserialize(s, Me.feld)
                Utility.Deserialize(s, Me.hauptident)
                ' The cast makes the call bind to the Utility.Deserialize overload that takes
                ' ITransformable, so teilident is read through its own transform. Serialize and
                ' SizeOf use the same cast at the same position.
                Utility.Deserialize(s, CType(Me.teilident, ITransformable))
                Utility.Deserialize(s, Me.profilgruppe)
                Utility.Deserialize(s, Me.ausf)
                Utility.Deserialize(s, Me.typ)
                Utility.Deserialize(s, Me.prnr)
                Utility.Deserialize(s, Me.nrerg)
                Utility.Deserialize(s, Me.bez)
                Utility.Deserialize(s, Me.stckprf)
                Utility.Deserialize(s, Me.stange)
                Utility.Deserialize(s, Me.epr)
                Utility.Deserialize(s, Me.verschn)
                Utility.Deserialize(s, Me.ptrLSP)
                Utility.Deserialize(s, Me.ptrLSG)
                Utility.Deserialize(s, Me.posart)
                Utility.Deserialize(s, Me.elementart)
                Utility.Deserialize(s, Me.feldart)
                Utility.Deserialize(s, Me.stckart)
                Utility.Deserialize(s, Me.laenge)
                Utility.Deserialize(s, Me.qm)
                Utility.Deserialize(s, Me.breite)
                Utility.Deserialize(s, Me.hoehe)
                Utility.Deserialize(s, Me.deckbreite)
                Utility.Deserialize(s, Me.dicke)
                Utility.Deserialize(s, Me.stueckdeck)
                Utility.Deserialize(s, Me.glfeld)
                Utility.Deserialize(s, Me.lsstiefe)
                Utility.Deserialize(s, Me.formberechm)
                ' The arrays here have the lengths set at declaration: br and hoe four, anschl 24
                ' and iFormelWGH five. Their setters reject any other length.
                Utility.Deserialize(s, Me.br)
                Utility.Deserialize(s, Me.hoe)
                Utility.Deserialize(s, Me.pam)
                Utility.Deserialize(s, Me.plm)
                Utility.Deserialize(s, Me.plm2)
                Utility.Deserialize(s, Me.anschl)
                Utility.Deserialize(s, Me.element)
                Utility.Deserialize(s, Me.feldneu)
                Utility.Deserialize(s, Me.JumboOffset)
                Utility.Deserialize(s, Me.ZubehoerFlag)
                Utility.Deserialize(s, Me.JumboFlag)
                Utility.Deserialize(s, Me.preisflag)
                Utility.Deserialize(s, Me.RabattGr)
                Utility.Deserialize(s, Me.Rabatt)
                Utility.Deserialize(s, Me.formelhoehe)
                Utility.Deserialize(s, Me.formelbreite)
                Utility.Deserialize(s, Me.formeltiefe)
                Utility.Deserialize(s, Me.VzZeit)
                Utility.Deserialize(s, Me.VzPlatz)
                Utility.Deserialize(s, Me.mindestmass)
                Utility.Deserialize(s, Me.formelstck)
                Utility.Deserialize(s, Me.bezpos)
                Utility.Deserialize(s, Me.ZubLaufNr)
                Utility.Deserialize(s, Me.einheit)
                Utility.Deserialize(s, Me.struktverlauf)
                Utility.Deserialize(s, Me.pzindex)
                ' The collection is read at the same position where Serialize writes it, between
                ' pzindex and ptindex.
                Utility.Deserialize(s, Me.ptadresse)
                Utility.Deserialize(s, Me.ptindex)
                Utility.Deserialize(s, Me.ptZeilenAnz)
                Utility.Deserialize(s, Me.matepr)
                Utility.Deserialize(s, Me.matgpr)
                Utility.Deserialize(s, Me.grundepr)
                Utility.Deserialize(s, Me.grundgpr)
                Utility.Deserialize(s, Me.urvkepr)
                Utility.Deserialize(s, Me.urvkgpr)
                Utility.Deserialize(s, Me.einheitnr)
                Utility.Deserialize(s, Me.ptZeilennr)
                Utility.Deserialize(s, Me.Sortkz)
                Utility.Deserialize(s, Me.anforderung)
                Utility.Deserialize(s, Me.bmodausgewertet)
                Utility.Deserialize(s, Me.iPrsAusfIdx)
                Utility.Deserialize(s, Me.sPrsAusf)
                Utility.Deserialize(s, Me.ptrLSR)
                Utility.Deserialize(s, Me.bVieleZArtikel)
                Utility.Deserialize(s, Me.dzbezpos)
                Utility.Deserialize(s, Me.warengruppe)

                ' The blank lines only group related fields. The read order runs on without a
                ' break and matches Serialize exactly.
                Utility.Deserialize(s, Me.sInnenFarbe)
                Utility.Deserialize(s, Me.sAussenFarbe)
                Utility.Deserialize(s, Me.sHolzartbez)
                Utility.Deserialize(s, Me.sEinheitV7)
                Utility.Deserialize(s, Me.sWarenGrpV7)
                Utility.Deserialize(s, Me.eGewichtV7)

                Utility.Deserialize(s, Me.oberfl)
                Utility.Deserialize(s, Me.iLieferArt)
                Utility.Deserialize(s, Me.iPrfHerkunft)
                Utility.Deserialize(s, Me.ePrfWert)
                Utility.Deserialize(s, Me.lPrfIdNr)

                Utility.Deserialize(s, Me.sBestellkode)
                Utility.Deserialize(s, Me.sArtNrIntern)
                Utility.Deserialize(s, Me.sLangtext)
                Utility.Deserialize(s, Me.sProfilvariante)

                Utility.Deserialize(s, Me.iAuswertenSandwichArtikel)
                Utility.Deserialize(s, Me.iNichtAuswerten)
                Utility.Deserialize(s, Me.free2)

                ' The GH-suffixed fields come last, in the same order as their declarations and as
                ' the SizeOf and Serialize lists.
                Utility.Deserialize(s, Me.iSatzkenGH)
                Utility.Deserialize(s, Me.iIdxArtNrGH)
                Utility.Deserialize(s, Me.eBreiteZusGH)
                Utility.Deserialize(s, Me.iIdxVwGH)
                Utility.Deserialize(s, Me.iFeldNrGH)
                Utility.Deserialize(s, Me.iIdxVbGH)
                Utility.Deserialize(s, Me.iDichtArtGH)
                Utility.Deserialize(s, Me.iLageGH)
                Utility.Deserialize(s, Me.iWinkelGH)
                Utility.Deserialize(s, Me.bZprofilGH)
                Utility.Deserialize(s, Me.sProfArtGH)
                Utility.Deserialize(s, Me.iTechKennGH)
                Utility.Deserialize(s, Me.sFormelGH)
                Utility.Deserialize(s, Me.iPtrZpGH)
                Utility.Deserialize(s, Me.iSprTypGH)
                Utility.Deserialize(s, Me.iSprArtGH)
                Utility.Deserialize(s, Me.iTypHpQsGH)
                Utility.Deserialize(s, Me.iFeldSeiteGH)
                Utility.Deserialize(s, Me.sMkKoppNrGH)
                Utility.Deserialize(s, Me.sKoppsysGH)
                ' iFormelWGH is the last field in all three lists. New fields have to go into each
                ' list at the same relative position.
                Utility.Deserialize(s, Me.iFormelWGH)
            Finally
                ' Runs whether the reads finished or threw. A failed read still propagates, so
                ' fields read before it keep their new values and the rest keep their earlier
                ' ones.
                If s IsNot Nothing Then
                    s.Flush()
                    s.Close()
                End If
            End Try
        End Sub

#End Region

#Region "ISimpleCloneable"

        ''' <summary>
        ''' Produces an independent copy. A fresh instance comes from the parameterless constructor,
        ''' then each field is assigned through its setter. Strings and nested objects are cloned,
        ''' and arrays are copied element by element.
        ''' </summary>
        Public Overloads Function Clone() As lzwrecord Implements ISimpleCloneable(Of lzwrecord).Clone
            ' The parameterless constructor gives other its own fixed-width strings and arrays,
            ' which the assignments and Array.Copy calls below fill.
            Dim other As New lzwrecord

            other.satzken1 = Me.satzken1
            other.satzken2 = Me.satzken2
            ' Clone is called on the source string, and the atnr setter then wraps that result
            ' again at other's width of 8, so the copy never holds the source's instance.
            other.atnr = Me.atnr.Clone
            other.atnrind = Me.atnrind
            other.posken = Me.posken
            other.pos = Me.pos.Clone
            other.posind = Me.posind
            other.lfnr = Me.lfnr
            other.lauf = Me.lauf
            other.stck = Me.stck
            other.feld = Me.feld
            other.hauptident = Me.hauptident
            ' Cloning matters here because the teilident setter stores the reference it is given.
            ' Assigning Me.teilident directly would make both records share one Byte2S.
            other.teilident = Me.teilident.Clone
            other.profilgruppe = Me.profilgruppe.Clone
            other.ausf = Me.ausf.Clone
            other.typ = Me.typ
            other.prnr = Me.prnr.Clone
            other.nrerg = Me.nrerg.Clone
            other.bez = Me.bez.Clone
            other.stckprf = Me.stckprf
            other.stange = Me.stange
            other.epr = Me.epr
            other.verschn = Me.verschn
            other.ptrLSP = Me.ptrLSP
            other.ptrLSG = Me.ptrLSG
            other.posart = Me.posart
            other.elementart = Me.elementart
            other.feldart = Me.feldart
            other.stckart = Me.stckart
            other.laenge = Me.laenge
            other.qm = Me.qm
            other.breite = Me.breite
            other.hoehe = Me.hoehe
            other.deckbreite = Me.deckbreite
            other.dicke = Me.dicke
            other.stueckdeck = Me.stueckdeck
            other.glfeld = Me.glfeld
            other.lsstiefe = Me.lsstiefe
            other.formberechm = Me.formberechm.Clone
            ' Copies the four values into other's own br array. Changing either record's br later
            ' does not affect the other.
            Array.Copy(Me.br, other.br, Me.br.Length)
            Array.Copy(Me.hoe, other.hoe, Me.hoe.Length)
            other.pam = Me.pam
            other.plm = Me.plm
            other.plm2 = Me.plm2
            ' Copies all 24 anschl values. Both arrays have that length, so Array.Copy stays in
            ' range.
            Array.Copy(Me.anschl, other.anschl, Me.anschl.Length)
            other.element = Me.element
            other.feldneu = Me.feldneu
            other.JumboOffset = Me.JumboOffset
            other.ZubehoerFlag = Me.ZubehoerFlag
            other.JumboFlag = Me.JumboFlag
            other.preisflag = Me.preisflag
            other.RabattGr = Me.RabattGr.Clone
            other.Rabatt = Me.Rabatt
            other.formelhoehe = Me.formelhoehe.Clone
            other.formelbreite = Me.formelbreite.Clone
            other.formeltiefe = Me.formeltiefe.Clone
            other.VzZeit = Me.VzZeit
            other.VzPlatz = Me.VzPlatz.Clone
            other.mindestmass = Me.mindestmass
            other.formelstck = Me.formelstck.Clone
            other.bezpos = Me.bezpos.Clone
            other.ZubLaufNr = Me.ZubLaufNr

            other.einheit = Me.einheit.Clone
            other.struktverlauf = Me.struktverlauf
            other.pzindex = Me.pzindex
            ' ptadresse is also stored by reference, so the clone gets its own collection from
            ' ptadresse.Clone rather than the source's.
            other.ptadresse = Me.ptadresse.Clone
            other.ptindex = Me.ptindex
            other.ptZeilenAnz = Me.ptZeilenAnz
            other.matepr = Me.matepr
            other.matgpr = Me.matgpr
            other.grundepr = Me.grundepr
            other.grundgpr = Me.grundgpr
            other.urvkepr = Me.urvkepr
            other.urvkgpr = Me.urvkgpr
            other.einheitnr = Me.einheitnr
            other.ptZeilennr = Me.ptZeilennr

            other.Sortkz = Me.Sortkz

            other.anforderung = Me.anforderung
            other.bmodausgewertet = Me.bmodausgewertet
            other.iPrsAusfIdx = Me.iPrsAusfIdx
            other.sPrsAusf = Me.sPrsAusf
            other.ptrLSR = Me.ptrLSR
            other.bVieleZArtikel = Me.bVieleZArtikel
            other.dzbezpos = Me.dzbezpos
            other.warengruppe = Me.warengruppe.Clone
            other.sInnenFarbe = Me.sInnenFarbe.Clone
            other.sAussenFarbe = Me.sAussenFarbe.Clone
            other.sHolzartbez = Me.sHolzartbez.Clone
            other.sEinheitV7 = Me.sEinheitV7.Clone
            other.sWarenGrpV7 = Me.sWarenGrpV7.Clone
            other.eGewichtV7 = Me.eGewichtV7
            other.oberfl = Me.oberfl.Clone
            other.iLieferArt = Me.iLieferArt
            other.iPrfHerkunft = Me.iPrfHerkunft
            other.ePrfWert = Me.ePrfWert
            other.lPrfIdNr = Me.lPrfIdNr
            other.sBestellkode = Me.sBestellkode.Clone
            other.sArtNrIntern = Me.sArtNrIntern.Clone
            other.sLangtext = Me.sLangtext.Clone
            other.sProfilvariante = Me.sProfilvariante.Clone
            other.iAuswertenSandwichArtikel = Me.iAuswertenSandwichArtikel
            other.iNichtAuswerten = Me.iNichtAuswerten
            other.free2 = Me.free2.Clone

            other.iSatzkenGH = Me.iSatzkenGH
            other.iIdxArtNrGH = Me.iIdxArtNrGH
            other.eBreiteZusGH = Me.eBreiteZusGH
            other.iIdxVwGH = Me.iIdxVwGH
            other.iFeldNrGH = Me.iFeldNrGH
            other.iIdxVbGH = Me.iIdxVbGH
            other.iDichtArtGH = Me.iDichtArtGH
            other.iLageGH = Me.iLageGH
            other.iWinkelGH = Me.iWinkelGH
            other.bZprofilGH = Me.bZprofilGH
            other.sProfArtGH = Me.sProfArtGH
            other.iTechKennGH = Me.iTechKennGH
            other.sFormelGH = Me.sFormelGH.Clone
            other.iPtrZpGH = Me.iPtrZpGH
            other.iSprTypGH = Me.iSprTypGH
            other.iSprArtGH = Me.iSprArtGH
            other.iTypHpQsGH = Me.iTypHpQsGH
            other.iFeldSeiteGH = Me.iFeldSeiteGH
            other.sMkKoppNrGH = Me.sMkKoppNrGH
            other.sKoppsysGH = Me.sKoppsysGH.Clone
            ' Copies the five formula values into other's array, the last field in the record.
            Array.Copy(Me.iFormelWGH, other.iFormelWGH, Me.iFormelWGH.Length)

            ' The returned record equals the source field for field and shares no arrays with it.
            Return other
        End Function


#End Region

#Region "ISizeOf"

        ''' <summary>
        ''' Adds up Utility.SizeOf for each field, in the same order Serialize writes them.
        ''' Serialize passes the total to the ArchiveStream constructor, so this list must name
        ''' every field Serialize writes.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Dim size As Integer = 0

            ' Starts from zero and adds each field's size in turn. For example, two Shorts and a
            ' FixedString add whatever Utility reports for each of them.
            size += Utility.SizeOf(Me.satzken1)
            size += Utility.SizeOf(Me.satzken2)
            size += Utility.SizeOf(Me.atnr)
            size += Utility.SizeOf(Me.atnrind)
            size += Utility.SizeOf(Me.posken)
            size += Utility.SizeOf(Me.pos)
            size += Utility.SizeOf(Me.posind)
            size += Utility.SizeOf(Me.lfnr)
            size += Utility.SizeOf(Me.lauf)
            size += Utility.SizeOf(Me.stck)
            size += Utility.SizeOf(Me.feld)
            size += Utility.SizeOf(Me.hauptident)
            ' The same ITransformable cast as in Serialize and Deserialize, so the size comes from
            ' the overload that handles teilident as a transformable object.
            size += Utility.SizeOf(CType(Me.teilident, ITransformable))
            size += Utility.SizeOf(Me.profilgruppe)
            size += Utility.SizeOf(Me.ausf)
            size += Utility.SizeOf(Me.typ)
            size += Utility.SizeOf(Me.prnr)
            size += Utility.SizeOf(Me.nrerg)
            size += Utility.SizeOf(Me.bez)
            size += Utility.SizeOf(Me.stckprf)
            size += Utility.SizeOf(Me.stange)
            size += Utility.SizeOf(Me.epr)
            size += Utility.SizeOf(Me.verschn)
            size += Utility.SizeOf(Me.ptrLSP)
            size += Utility.SizeOf(Me.ptrLSG)
            size += Utility.SizeOf(Me.posart)
            size += Utility.SizeOf(Me.elementart)
            size += Utility.SizeOf(Me.feldart)
            size += Utility.SizeOf(Me.stckart)
            size += Utility.SizeOf(Me.laenge)
            size += Utility.SizeOf(Me.qm)
            size += Utility.SizeOf(Me.breite)
            size += Utility.SizeOf(Me.hoehe)
            size += Utility.SizeOf(Me.deckbreite)
            size += Utility.SizeOf(Me.dicke)
            size += Utility.SizeOf(Me.stueckdeck)
            size += Utility.SizeOf(Me.glfeld)
            size += Utility.SizeOf(Me.lsstiefe)
            size += Utility.SizeOf(Me.formberechm)
            ' Each array contributes according to its declared length: br and hoe four Singles,
            ' anschl 24 Shorts and iFormelWGH five Shorts.
            size += Utility.SizeOf(Me.br)
            size += Utility.SizeOf(Me.hoe)
            size += Utility.SizeOf(Me.pam)
            size += Utility.SizeOf(Me.plm)
            size += Utility.SizeOf(Me.plm2)
            size += Utility.SizeOf(Me.anschl)
            size += Utility.SizeOf(Me.element)
            size += Utility.SizeOf(Me.feldneu)
            size += Utility.SizeOf(Me.JumboOffset)
            size += Utility.SizeOf(Me.ZubehoerFlag)
            size += Utility.SizeOf(Me.JumboFlag)
            size += Utility.SizeOf(Me.preisflag)
            size += Utility.SizeOf(Me.RabattGr)
            size += Utility.SizeOf(Me.Rabatt)
            size += Utility.SizeOf(Me.formelhoehe)
            size += Utility.SizeOf(Me.formelbreite)
            size += Utility.SizeOf(Me.formeltiefe)
            size += Utility.SizeOf(Me.VzZeit)
            size += Utility.SizeOf(Me.VzPlatz)
            size += Utility.SizeOf(Me.mindestmass)
            size += Utility.SizeOf(Me.formelstck)
            size += Utility.SizeOf(Me.bezpos)
            size += Utility.SizeOf(Me.ZubLaufNr)
            size += Utility.SizeOf(Me.einheit)
            size += Utility.SizeOf(Me.struktverlauf)
            size += Utility.SizeOf(Me.pzindex)
            size += Utility.SizeOf(Me.ptadresse)
            size += Utility.SizeOf(Me.ptindex)
            size += Utility.SizeOf(Me.ptZeilenAnz)
            size += Utility.SizeOf(Me.matepr)
            size += Utility.SizeOf(Me.matgpr)
            size += Utility.SizeOf(Me.grundepr)
            size += Utility.SizeOf(Me.grundgpr)
            size += Utility.SizeOf(Me.urvkepr)
            size += Utility.SizeOf(Me.urvkgpr)
            size += Utility.SizeOf(Me.einheitnr)
            size += Utility.SizeOf(Me.ptZeilennr)
            size += Utility.SizeOf(Me.Sortkz)
            size += Utility.SizeOf(Me.anforderung)
            size += Utility.SizeOf(Me.bmodausgewertet)
            size += Utility.SizeOf(Me.iPrsAusfIdx)
            size += Utility.SizeOf(Me.sPrsAusf)
            size += Utility.SizeOf(Me.ptrLSR)
            size += Utility.SizeOf(Me.bVieleZArtikel)
            size += Utility.SizeOf(Me.dzbezpos)
            size += Utility.SizeOf(Me.warengruppe)
            size += Utility.SizeOf(Me.sInnenFarbe)
            size += Utility.SizeOf(Me.sAussenFarbe)
            size += Utility.SizeOf(Me.sHolzartbez)
            size += Utility.SizeOf(Me.sEinheitV7)
            size += Utility.SizeOf(Me.sWarenGrpV7)
            size += Utility.SizeOf(Me.eGewichtV7)
            size += Utility.SizeOf(Me.oberfl)
            size += Utility.SizeOf(Me.iLieferArt)
            size += Utility.SizeOf(Me.iPrfHerkunft)
            size += Utility.SizeOf(Me.ePrfWert)
            size += Utility.SizeOf(Me.lPrfIdNr)
            size += Utility.SizeOf(Me.sBestellkode)
            size += Utility.SizeOf(Me.sArtNrIntern)
            size += Utility.SizeOf(Me.sLangtext)
            size += Utility.SizeOf(Me.sProfilvariante)
            size += Utility.SizeOf(Me.iAuswertenSandwichArtikel)
            size += Utility.SizeOf(Me.iNichtAuswerten)
            size += Utility.SizeOf(Me.free2)
            size += Utility.SizeOf(Me.iSatzkenGH)
            size += Utility.SizeOf(Me.iIdxArtNrGH)
            size += Utility.SizeOf(Me.eBreiteZusGH)
            size += Utility.SizeOf(Me.iIdxVwGH)
            size += Utility.SizeOf(Me.iFeldNrGH)
            size += Utility.SizeOf(Me.iIdxVbGH)
            size += Utility.SizeOf(Me.iDichtArtGH)
            size += Utility.SizeOf(Me.iLageGH)
            size += Utility.SizeOf(Me.iWinkelGH)
            size += Utility.SizeOf(Me.bZprofilGH)
            size += Utility.SizeOf(Me.sProfArtGH)
            size += Utility.SizeOf(Me.iTechKennGH)
            size += Utility.SizeOf(Me.sFormelGH)
            size += Utility.SizeOf(Me.iPtrZpGH)
            size += Utility.SizeOf(Me.iSprTypGH)
            size += Utility.SizeOf(Me.iSprArtGH)
            size += Utility.SizeOf(Me.iTypHpQsGH)
            size += Utility.SizeOf(Me.iFeldSeiteGH)
            size += Utility.SizeOf(Me.sMkKoppNrGH)
            size += Utility.SizeOf(Me.sKoppsysGH)
            size += Utility.SizeOf(Me.iFormelWGH)

            ' The total depends only on field types, widths and array lengths, which the setters
            ' keep fixed.
            Return size
        End Function

        ''' <summary>
        ''' Writes every field, in declaration order, into an ArchiveStream sized by SizeOf and
        ''' returns the collected bytes. Deserialize and the byte-array constructor read them back
        ''' in the same order.
        ''' </summary>
        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            ' Created before the Try and sized with SizeOf, which walks the same field list this
            ' method writes.
            Dim s As Telbetra.Framework.IO.ArchiveStream = New Telbetra.Framework.IO.ArchiveStream(SizeOf())
            Dim result() As Byte = Nothing

            Try

                ' Each field becomes bytes through Utility.Serialize and is appended with
                ' WriteBytes. satzken1 comes first, as in Deserialize.
                s.WriteBytes(Utility.Serialize(Me.satzken1))

                s.WriteBytes(Utility.Serialize(Me.satzken2))
                s.WriteBytes(Utility.Serialize(Me.atnr))
                s.WriteBytes(Utility.Serialize(Me.atnrind))
                s.WriteBytes(Utility.Serialize(Me.posken))
                s.WriteBytes(Utility.Serialize(Me.pos))
                s.WriteBytes(Utility.Serialize(Me.posind))
                s.WriteBytes(Utility.Serialize(Me.lfnr))
                s.WriteBytes(Utility.Serialize(Me.lauf))
                s.WriteBytes(Utility.Serialize(Me.stck))
                s.WriteBytes(Utility.Serialize(Me.feld))
                s.WriteBytes(Utility.Serialize(Me.hauptident))
                ' Casting to ITransformable selects the overload that serializes teilident as a
                ' nested transformable, the counterpart of the cast in Deserialize.
                s.WriteBytes(Utility.Serialize(CType(Me.teilident, ITransformable)))
                s.WriteBytes(Utility.Serialize(Me.profilgruppe))
                s.WriteBytes(Utility.Serialize(Me.ausf))
                s.WriteBytes(Utility.Serialize(Me.typ))
                s.WriteBytes(Utility.Serialize(Me.prnr))
                s.WriteBytes(Utility.Serialize(Me.nrerg))
                s.WriteBytes(Utility.Serialize(Me.bez))
                s.WriteBytes(Utility.Serialize(Me.stckprf))
                s.WriteBytes(Utility.Serialize(Me.stange))
                s.WriteBytes(Utility.Serialize(Me.epr))
                s.WriteBytes(Utility.Serialize(Me.verschn))
                s.WriteBytes(Utility.Serialize(Me.ptrLSP))
                s.WriteBytes(Utility.Serialize(Me.ptrLSG))
                s.WriteBytes(Utility.Serialize(Me.posart))
                s.WriteBytes(Utility.Serialize(Me.elementart))
                s.WriteBytes(Utility.Serialize(Me.feldart))
                s.WriteBytes(Utility.Serialize(Me.stckart))
                s.WriteBytes(Utility.Serialize(Me.laenge))
                s.WriteBytes(Utility.Serialize(Me.qm))
                s.WriteBytes(Utility.Serialize(Me.breite))
                s.WriteBytes(Utility.Serialize(Me.hoehe))
                s.WriteBytes(Utility.Serialize(Me.deckbreite))
                s.WriteBytes(Utility.Serialize(Me.dicke))
                s.WriteBytes(Utility.Serialize(Me.stueckdeck))
                s.WriteBytes(Utility.Serialize(Me.glfeld))
                s.WriteBytes(Utility.Serialize(Me.lsstiefe))
                s.WriteBytes(Utility.Serialize(Me.formberechm))
                s.WriteBytes(Utility.Serialize(Me.br))
                s.WriteBytes(Utility.Serialize(Me.hoe))
                s.WriteBytes(Utility.Serialize(Me.pam))
                s.WriteBytes(Utility.Serialize(Me.plm))
                s.WriteBytes(Utility.Serialize(Me.plm2))
                s.WriteBytes(Utility.Serialize(Me.anschl))
                s.WriteBytes(Utility.Serialize(Me.element))
                s.WriteBytes(Utility.Serialize(Me.feldneu))
                s.WriteBytes(Utility.Serialize(Me.JumboOffset))
                s.WriteBytes(Utility.Serialize(Me.ZubehoerFlag))
                s.WriteBytes(Utility.Serialize(Me.JumboFlag))
                s.WriteBytes(Utility.Serialize(Me.preisflag))
                s.WriteBytes(Utility.Serialize(Me.RabattGr))
                s.WriteBytes(Utility.Serialize(Me.Rabatt))
                s.WriteBytes(Utility.Serialize(Me.formelhoehe))
                s.WriteBytes(Utility.Serialize(Me.formelbreite))
                s.WriteBytes(Utility.Serialize(Me.formeltiefe))
                s.WriteBytes(Utility.Serialize(Me.VzZeit))
                s.WriteBytes(Utility.Serialize(Me.VzPlatz))
                s.WriteBytes(Utility.Serialize(Me.mindestmass))
                s.WriteBytes(Utility.Serialize(Me.formelstck))
                s.WriteBytes(Utility.Serialize(Me.bezpos))
                s.WriteBytes(Utility.Serialize(Me.ZubLaufNr))
                s.WriteBytes(Utility.Serialize(Me.einheit))
                s.WriteBytes(Utility.Serialize(Me.struktverlauf))
                s.WriteBytes(Utility.Serialize(Me.pzindex))
                ' ptadresse is written at the same position where Deserialize reads it and SizeOf
                ' measures it.
                s.WriteBytes(Utility.Serialize(Me.ptadresse))
                s.WriteBytes(Utility.Serialize(Me.ptindex))
                s.WriteBytes(Utility.Serialize(Me.ptZeilenAnz))
                s.WriteBytes(Utility.Serialize(Me.matepr))
                s.WriteBytes(Utility.Serialize(Me.matgpr))
                s.WriteBytes(Utility.Serialize(Me.grundepr))
                s.WriteBytes(Utility.Serialize(Me.grundgpr))
                s.WriteBytes(Utility.Serialize(Me.urvkepr))
                s.WriteBytes(Utility.Serialize(Me.urvkgpr))
                s.WriteBytes(Utility.Serialize(Me.einheitnr))
                s.WriteBytes(Utility.Serialize(Me.ptZeilennr))
                s.WriteBytes(Utility.Serialize(Me.Sortkz))
                s.WriteBytes(Utility.Serialize(Me.anforderung))
                s.WriteBytes(Utility.Serialize(Me.bmodausgewertet))
                s.WriteBytes(Utility.Serialize(Me.iPrsAusfIdx))
                s.WriteBytes(Utility.Serialize(Me.sPrsAusf))
                s.WriteBytes(Utility.Serialize(Me.ptrLSR))
                s.WriteBytes(Utility.Serialize(Me.bVieleZArtikel))
                s.WriteBytes(Utility.Serialize(Me.dzbezpos))
                s.WriteBytes(Utility.Serialize(Me.warengruppe))

                ' The blank lines only group fields. The write order continues straight on and
                ' matches Deserialize and SizeOf.
                s.WriteBytes(Utility.Serialize(Me.sInnenFarbe))
                s.WriteBytes(Utility.Serialize(Me.sAussenFarbe))
                s.WriteBytes(Utility.Serialize(Me.sHolzartbez))
                s.WriteBytes(Utility.Serialize(Me.sEinheitV7))
                s.WriteBytes(Utility.Serialize(Me.sWarenGrpV7))
                s.WriteBytes(Utility.Serialize(Me.eGewichtV7))

                s.WriteBytes(Utility.Serialize(Me.oberfl))
                s.WriteBytes(Utility.Serialize(Me.iLieferArt))
                s.WriteBytes(Utility.Serialize(Me.iPrfHerkunft))
                s.WriteBytes(Utility.Serialize(Me.ePrfWert))
                s.WriteBytes(Utility.Serialize(Me.lPrfIdNr))

                s.WriteBytes(Utility.Serialize(Me.sBestellkode))
                s.WriteBytes(Utility.Serialize(Me.sArtNrIntern))
                s.WriteBytes(Utility.Serialize(Me.sLangtext))
                s.WriteBytes(Utility.Serialize(Me.sProfilvariante))

                s.WriteBytes(Utility.Serialize(Me.iAuswertenSandwichArtikel))
                s.WriteBytes(Utility.Serialize(Me.iNichtAuswerten))
                s.WriteBytes(Utility.Serialize(Me.free2))

                ' The GH-suffixed fields are written last, in declaration order, ending with
                ' iFormelWGH.
                s.WriteBytes(Utility.Serialize(Me.iSatzkenGH))
                s.WriteBytes(Utility.Serialize(Me.iIdxArtNrGH))
                s.WriteBytes(Utility.Serialize(Me.eBreiteZusGH))
                s.WriteBytes(Utility.Serialize(Me.iIdxVwGH))
                s.WriteBytes(Utility.Serialize(Me.iFeldNrGH))
                s.WriteBytes(Utility.Serialize(Me.iIdxVbGH))
                s.WriteBytes(Utility.Serialize(Me.iDichtArtGH))
                s.WriteBytes(Utility.Serialize(Me.iLageGH))
                s.WriteBytes(Utility.Serialize(Me.iWinkelGH))
                s.WriteBytes(Utility.Serialize(Me.bZprofilGH))
                s.WriteBytes(Utility.Serialize(Me.sProfArtGH))
                s.WriteBytes(Utility.Serialize(Me.iTechKennGH))
                s.WriteBytes(Utility.Serialize(Me.sFormelGH))
                s.WriteBytes(Utility.Serialize(Me.iPtrZpGH))
                s.WriteBytes(Utility.Serialize(Me.iSprTypGH))
                s.WriteBytes(Utility.Serialize(Me.iSprArtGH))
                s.WriteBytes(Utility.Serialize(Me.iTypHpQsGH))
                s.WriteBytes(Utility.Serialize(Me.iFeldSeiteGH))
                s.WriteBytes(Utility.Serialize(Me.sMkKoppNrGH))
                s.WriteBytes(Utility.Serialize(Me.sKoppsysGH))
                s.WriteBytes(Utility.Serialize(Me.iFormelWGH))

                ' ToArray runs inside the Try, before Finally closes the stream, so the bytes are
                ' copied out while the stream is still open.
                result = s.ToArray()
            Finally
                ' Flushes and closes the stream whether writing finished or threw. An exception
                ' still propagates to the caller after this runs.
                If s IsNot Nothing Then
                    s.Flush()
                    s.Close()
                End If
            End Try

            ' Deserialize, or the byte-array constructor, reads this array in the same field
            ' order.
            Return result
        End Function

#End Region

    End Class

End Namespace
