' When the CONFIG compilation constant is anything but "Hosted", this part of the partial class
' lsprecord exposes a profile record's data as properties over private m_ backing fields. The
' setters follow three patterns. Scalar Short, Integer, Single and Char values are stored exactly
' as given. A FixedString is rejected if it is Nothing, and otherwise rebuilt using the length of
' the field it replaces. Arrays are copied element by element into the array already held, and
' only when the lengths match; a FixedStringCollection is kept by reference. Getters return the
' stored objects themselves, so array elements can be changed without going through a setter.
' Counts, record numbers and Integer fields named as pointers are stored side by side, and no
' check keeps them consistent with each other.
#If CONFIG <> "Hosted" Then

Imports Telbetra.Construction.Text

Namespace Types

Partial Public NotInheritable Class lsprecord
    Implements ISimpleCloneable(Of lsprecord), ITransformable

#Region " Structure "

    ''' <summary>
    ''' The getter returns m_eVentStart itself, not a copy. Writing eVentStart(i) therefore changes
    ''' the record directly and skips the checks in the setter. The array's length cannot change
    ''' through this property, because the setter copies into the existing array instead of
    ''' replacing it.
    ''' </summary>
    Public Property eVentStart As Single()
        Get
            Return m_eVentStart
        End Get
        Set(value As Single())
            ' The null test has to come before the length test. Otherwise reading value.Length on
            ' Nothing would raise a NullReferenceException instead of the ArgumentNullException
            ' thrown here.
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            ' For example, if the stored array had 4 elements, a 3- or 5-element value would throw
            ' ArgumentOutOfRangeException and nothing would be copied. A 4-element value
            ' overwrites all four slots in place.
            If m_eVentStart.Length <> value.Length Then
                Throw New ArgumentOutOfRangeException("value")
            End If
            ' Copying into m_eVentStart instead of assigning value keeps the same array object.
            ' Any reference taken earlier from the getter sees the new numbers, and later changes
            ' to the caller's own array do not reach the record.
            Array.Copy(value, m_eVentStart, value.Length)
        End Set
    End Property

#Region " aus PrfSatz_1 "

#Region " Profilbezeichnung "

    ''' <summary>
    ''' Reading returns the stored FixedString instance. Assigning never keeps the caller's
    ''' instance, because the setter always builds a new one.
    ''' </summary>
    Public Property sPrfSystem As FixedString
        Get
            Return m_sPrfSystem
        End Get
        Set(value As FixedString)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            ' The new FixedString gets its length argument from m_sPrfSystem.Length, the field as
            ' it stands, and not from the value passed in. The field must therefore already hold
            ' an instance, or reading .Length throws a NullReferenceException. How a longer or
            ' shorter value is fitted to that length is decided inside FixedString.
            m_sPrfSystem = New FixedString(m_sPrfSystem.Length, value)
        End Set
    End Property

    ''' <exclude/>
    ''' <summary>
    ''' Profilsystem-Variante
    ''' </summary>
    ''' <history>
    ''' 20.10.99 Neu
    ''' </history>
    Public Property sPrfSystemVariante As FixedString
        Get
            Return m_sPrfSystemVariante
        End Get
        Set(value As FixedString)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            ' This uses the same rebuild-with-current-length pattern as sPrfSystem. The two fields
            ' are independent: setting one never changes the other.
            m_sPrfSystemVariante = New FixedString(m_sPrfSystemVariante.Length, value)
        End Set
    End Property

    ''' <summary>
    ''' Plain Short store. Any value is accepted, including zero and negatives, and nothing here
    ''' interprets the mode.
    ''' </summary>
    Public Property iPrfAendModus As Short
        Get
            Return m_iPrfAendModus
        End Get
        Set(value As Short)
            m_iPrfAendModus = value
        End Set
    End Property

    ''' <summary>
    ''' Stored as given. No other property in this part changes when the profile form number
    ''' changes.
    ''' </summary>
    Public Property iPrfProfilForm As Short
        Get
            Return m_iPrfProfilForm
        End Get
        Set(value As Short)
            m_iPrfProfilForm = value
        End Set
    End Property

    'Profil-Bme.
    Public Property sPrfPreisgruppe As FixedString
        Get
            Return m_sPrfPreisgruppe
        End Get
        Set(value As FixedString)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            ' The group text is rebuilt using the length of m_sPrfPreisgruppe, so the stored
            ' length stays what the field had before the assignment.
            m_sPrfPreisgruppe = New FixedString(m_sPrfPreisgruppe.Length, value)
        End Set
    End Property

    'Preisgruppe Oberfläche
    Public Property sPrfPreisgruppeOberfl As FixedString
        Get
            Return m_sPrfPreisgruppeOberfl
        End Get
        Set(value As FixedString)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            ' This is a separate field from sPrfPreisgruppe and keeps its own length. Setting one
            ' group does not copy into the other.
            m_sPrfPreisgruppeOberfl = New FixedString(m_sPrfPreisgruppeOberfl.Length, value)
        End Set
    End Property

    ''' <exclude/>
    ''' <summary>
    ''' Preisgruppen Beschichter für die Innen- und Aussenbeschichtung. DIe jeweils Vorderseite liegt im Index
    ''' 0 die Rückseite in Index 1
    ''' </summary>
    ''' <exclude/>
    ''' <history>
    ''' 19.02.13	Created
    ''' </history>
    Public Property sPrfPreisgruppeBeschichter As FixedStringCollection
        Get
            ' The getter hands out the collection object itself, so items changed through it
            ' change the record.
            Return m_sPrfPreisgruppeBeschichter
        End Get
        Set(value As FixedStringCollection)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            ' Unlike the FixedString setters, the collection is stored by reference and nothing
            ' checks its count. After assignment the record and the caller share one instance, and
            ' the item count is whatever the caller supplied.
            m_sPrfPreisgruppeBeschichter = value
        End Set
    End Property

#Region " Verstärkungsnummern "

    Public Property sPrfVstvar As FixedString
        Get
            Return m_sPrfVstvar
        End Get
        Set(value As FixedString)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            ' Same rebuild pattern as the other FixedString fields. Nothing here relates this
            ' variant text to iPrfStulpvar or sPrfNutfalzvar.
            m_sPrfVstvar = New FixedString(m_sPrfVstvar.Length, value)
        End Set
    End Property

#End Region

    Public Property sPrfNutfalzvar As FixedString
        Get
            Return m_sPrfNutfalzvar
        End Get
        Set(value As FixedString)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            ' The value keeps the length of the m_sPrfNutfalzvar field it replaces. Its contents
            ' are not checked here.
            m_sPrfNutfalzvar = New FixedString(m_sPrfNutfalzvar.Length, value)
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Stored as a Short, while the neighbouring variant fields are FixedString. No conversion
    ''' between the two kinds takes place.
    ''' </summary>
    Public Property iPrfStulpvar As Short
        Get
            Return m_iPrfStulpvar
        End Get
        Set(value As Short)
            m_iPrfStulpvar = value
        End Set
    End Property

    ''' <summary>
    ''' Plain Short store with no range check.
    ''' </summary>
    Public Property iPrfHerkunft As Short
        Get
            Return m_iPrfHerkunft
        End Get
        Set(value As Short)
            m_iPrfHerkunft = value
        End Set
    End Property

    ''' <summary>
    ''' This single Single is stored apart from the ePrfOberflAI array further down. Setting one
    ''' never updates the other.
    ''' </summary>
    Public Property ePrfOberfl As Single
        Get
            Return m_ePrfOberfl
        End Get
        Set(value As Single)
            m_ePrfOberfl = value
        End Set
    End Property

    ''' <summary>
    ''' Integer stored as given. Nothing in this part checks that the number is unique or positive.
    ''' </summary>
    Public Property lPrfIdNr As Integer
        Get
            Return m_lPrfIdNr
        End Get
        Set(value As Integer)
            m_lPrfIdNr = value
        End Set
    End Property

    ''' <summary>
    ''' Plain Short store. Nothing here resolves the base profile number against other records.
    ''' </summary>
    Public Property iPrfBasisProfil As Short
        Get
            Return m_iPrfBasisProfil
        End Get
        Set(value As Short)
            m_iPrfBasisProfil = value
        End Set
    End Property

    'Holzart
    Public Property sPrfHolzart As FixedString
        Get
            Return m_sPrfHolzart
        End Get
        Set(value As FixedString)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            ' The wood-type text is rebuilt using the field's current length, like every
            ' FixedString setter in this class.
            m_sPrfHolzart = New FixedString(m_sPrfHolzart.Length, value)
        End Set
    End Property

#Region " aus PrfSatz_3 "

    'Qustente in Profillänge
    Public Property sQusLage As Char
        Get
            Return m_sQusLage
        End Get
        Set(value As Char)
            ' Any Char is accepted, including ChrW(0). The setter does not restrict it to
            ' particular letters.
            m_sQusLage = value
        End Set
    End Property

    'Ansatzpunkt Qustente
    Public Property sQusAP As FixedString
        Get
            Return m_sQusAP
        End Get
        Set(value As FixedString)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            ' sQusAP, sQusEP and sQusMP each keep their own FixedString length. The setter does
            ' not interpret the text, so it does not check that the three points fit together.
            m_sQusAP = New FixedString(m_sQusAP.Length, value)
        End Set
    End Property

    'Endpunkt Qustente
    Public Property sQusEP As FixedString
        Get
            Return m_sQusEP
        End Get
        Set(value As FixedString)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            m_sQusEP = New FixedString(m_sQusEP.Length, value)
        End Set
    End Property

    'Mittelpunkt Qustente
    Public Property sQusMP As FixedString
        Get
            Return m_sQusMP
        End Get
        Set(value As FixedString)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            ' This follows the same pattern as sQusAP and sQusEP. Each of the three fields can be
            ' set in any order without affecting the others.
            m_sQusMP = New FixedString(m_sQusMP.Length, value)
        End Set
    End Property

    'Radius der Qustente
    Public Property eQusRadius As Single
        Get
            Return m_eQusRadius
        End Get
        Set(value As Single)
            ' Any Single is stored, including zero, negative values and NaN. No check links the
            ' radius to sQusMP.
            m_eQusRadius = value
        End Set
    End Property

#Region " Umrißverlauf "

    'Anzahl Umrißpunkte
    Public Property iAnzUmr As Short
        Get
            Return m_iAnzUmr
        End Get
        Set(value As Short)
            ' The count is stored independently of lPtrUmr. Setting it to 0 does not clear the
            ' pointer, and a non-zero count does not require one.
            m_iAnzUmr = value
        End Set
    End Property

    'Zeiger auf 1. Umrißsatz (UmrSatz_1)
    Public Property lPtrUmr As Integer
        Get
            Return m_lPtrUmr
        End Get
        Set(value As Integer)
            ' Stored as a plain Integer. Nothing here checks that it refers to an existing record
            ' or agrees with iAnzUmr.
            m_lPtrUmr = value
        End Set
    End Property

#End Region

#End Region

    'Typ des Halbfabrikatepositionierens von Zuschneidepunkt
    Public Property iTypHPvonZP As Short
        Get
            Return m_iTypHPvonZP
        End Get
        Set(value As Short)
            ' Plain Short store. The type code is not validated against any list here.
            m_iTypHPvonZP = value
        End Set
    End Property

    'Sperre für Sägeneinlauf, wenn überlappend
    Public Property iSprUeberlappend As Short
        Get
            Return m_iSprUeberlappend
        End Get
        Set(value As Short)
            ' Any Short is accepted. The setter does not limit it to 0 and 1.
            m_iSprUeberlappend = value
        End Set
    End Property

    'Kostenfaktoren für verschiedene Oberflächen
    Public Property ePrfOberflAI As Single()
        Get
            ' Returns the live cost-factor array, so individual factors can be edited in place
            ' without the length check.
            Return m_ePrfOberflAI
        End Get
        Set(value As Single())
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            ' Comparing with m_ePrfOberflAI.Length keeps the array size fixed for the record's
            ' lifetime. The caller must supply exactly as many factors as are already stored.
            If m_ePrfOberflAI.Length <> value.Length Then
                Throw New ArgumentOutOfRangeException("value")
            End If
            ' The element-wise copy leaves the caller's array independent of the record after the
            ' assignment.
            Array.Copy(value, m_ePrfOberflAI, value.Length)
        End Set
    End Property

    'Fkt D: Positionsnummer (Gehrung) nicht auswerten
    Public Property iNichtAuswerten As Short
        Get
            Return m_iNichtAuswerten
        End Get
        Set(value As Short)
            ' Stored as given. Whether a value means "don't evaluate" is decided by whoever reads
            ' the property, not here.
            m_iNichtAuswerten = value
        End Set
    End Property

    'Hersteller des Profils
    Public Property sHersteller As FixedString
        Get
            Return m_sHersteller
        End Get
        Set(value As FixedString)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            ' The manufacturer text is rebuilt using the existing field's length.
            m_sHersteller = New FixedString(m_sHersteller.Length, value)
        End Set
    End Property

    'Baugruppereserviert
    Public Property iPrfBaugruppe As Short
        Get
            Return m_iPrfBaugruppe
        End Get
        Set(value As Short)
            ' Plain Short store with no validation.
            m_iPrfBaugruppe = value
        End Set
    End Property

    'Profil: Kommission nicht auswerten
    Public Property iPSHnichtauswerten As Short
        Get
            Return m_iPSHnichtauswerten
        End Get
        Set(value As Short)
            ' Plain Short store. It is independent of iNichtAuswerten, and setting one leaves the
            ' other unchanged.
            m_iPSHnichtauswerten = value
        End Set
    End Property

    'Belegung frei
    Public Property sFrei1 As FixedString
        Get
            Return m_sFrei1
        End Get
        Set(value As FixedString)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            ' Same FixedString pattern as the named text fields. The field's length, not the
            ' value's, is used for the new instance.
            m_sFrei1 = New FixedString(m_sFrei1.Length, value)
        End Set
    End Property

#End Region

    Public Property skznr As FixedStringCollection
        Get
            ' Returns the stored collection object, which callers can modify directly.
            Return m_skznr
        End Get
        Set(value As FixedStringCollection)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            ' Kept by reference with no count check, so skznr may end up sharing an instance with
            ' the caller or with another collection property.
            m_skznr = value
        End Set
    End Property

    'Falzbezeichnungen (3x 4 Stellen !!!)
    Public Property gfalz As FixedStringCollection
        Get
            Return m_gfalz
        End Get
        Set(value As FixedStringCollection)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            ' The setter does not enforce the three-by-four layout in the comment above. The
            ' collection is kept exactly as supplied, and its item count and widths come from the
            ' caller.
            m_gfalz = value
        End Set
    End Property

    Public Property afalz As FixedStringCollection
        Get
            Return m_afalz
        End Get
        Set(value As FixedStringCollection)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            ' gfalz, afalz and falz are three separate fields. Assigning the same collection to
            ' two of them would make both properties refer to one shared object.
            m_afalz = value
        End Set
    End Property

    Public Property falz As FixedStringCollection
        Get
            Return m_falz
        End Get
        Set(value As FixedStringCollection)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            ' Stored by reference, like gfalz and afalz. Nothing here ties the three collections'
            ' counts together.
            m_falz = value
        End Set
    End Property

    'Anstrichnummer
    Public Property anstrichnr As FixedString
        Get
            Return m_anstrichnr
        End Get
        Set(value As FixedString)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            ' The coating number text is rebuilt using the length of m_anstrichnr.
            m_anstrichnr = New FixedString(m_anstrichnr.Length, value)
        End Set
    End Property

    'Oberflächen
    Public Property oberfl As FixedString
        Get
            Return m_oberfl
        End Get
        Set(value As FixedString)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            ' A FixedString, separate from the numeric ePrfOberfl and the ePrfOberflAI array. No
            ' conversion between them happens here.
            m_oberfl = New FixedString(m_oberfl.Length, value)
        End Set
    End Property

    'Langausformulierung, Kurztext : vgl.TZzeichen (12.11.92)
    Public Property sAusftextorg As FixedString
        Get
            Return m_sAusftextorg
        End Get
        Set(value As FixedString)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            ' Rebuilt using the length of m_sAusftextorg. The long text is not copied into
            ' sAusftextorgIA or sAusfnrorg.
            m_sAusftextorg = New FixedString(m_sAusftextorg.Length, value)
        End Set
    End Property

#Region " aus PrfSatz_4 "

    'Falzbodenkopf: 0 = / , 1 = \
    Public Property fblage As Char
        Get
            Return m_fblage
        End Get
        Set(value As Char)
            ' Storing fblage does not update fbhoeheaussen, fbtiefeaussen, fbhoeheinnen or
            ' fbtiefeinnen, whose values the comments tie to it. Keeping those four in step is up
            ' to the caller.
            m_fblage = value
        End Set
    End Property

    'Falzbodenkopf: Wert 0 fblage = 0 und Wert 1 fblage = 1
    Public Property fbhoeheaussen As Single
        Get
            Return m_fbhoeheaussen
        End Get
        Set(value As Single)
            ' Any Single is accepted. The setter does not check the value against the current
            ' fblage.
            m_fbhoeheaussen = value
        End Set
    End Property

    'Falzbodenkopf: Wert 1 fblage = 0 und Wert 0 bei fblage = 1
    Public Property fbtiefeaussen As Single
        Get
            Return m_fbtiefeaussen
        End Get
        Set(value As Single)
            m_fbtiefeaussen = value
        End Set
    End Property

    'Falzbodenkopf: Wert 1 fblage = 0 und Wert 0 bei fblage = 1
    Public Property fbhoeheinnen As Single
        Get
            Return m_fbhoeheinnen
        End Get
        Set(value As Single)
            ' Stored as given. It pairs with fbhoeheaussen only by convention, and no code here
            ' enforces that pairing.
            m_fbhoeheinnen = value
        End Set
    End Property

    'Falzbodenkopf: Wert 0 fblage = 0 und Wert 1 bei fblage = 1
    Public Property fbtiefeinnen As Single
        Get
            Return m_fbtiefeinnen
        End Get
        Set(value As Single)
            m_fbtiefeinnen = value
        End Set
    End Property

    'Nuttiefe
    Public Property fbnuttiefe As Single
        Get
            Return m_fbnuttiefe
        End Get
        Set(value As Single)
            ' Plain Single store, independent of the fblage-related fields above.
            m_fbnuttiefe = value
        End Set
    End Property

#End Region

    'Zeiger auf ersten(und meist einzigen) Satz der Segmente
    Public Property ptrLSPsegm As Integer
        Get
            Return m_ptrLSPsegm
        End Get
        Set(value As Integer)
            ' Stored without reference to anzsegm. A pointer can be set while the segment count is
            ' 0, and the other way round.
            m_ptrLSPsegm = value
        End Set
    End Property

    'Anzahl benötigter Segmentsätze
    Public Property anzsegm As Short
        Get
            Return m_anzsegm
        End Get
        Set(value As Short)
            ' Plain Short store. Negative counts are not rejected here.
            m_anzsegm = value
        End Set
    End Property

    'Zugelassene Schnittlängen in Profilmitte oder Bereich der Profilposition
    Public Property szl As Single()
        Get
            ' Returns the live length array, so single cut lengths can be replaced in place.
            Return m_szl
        End Get
        Set(value As Single())
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            ' The size of szl is fixed by the stored array. For example, if it held 6 entries,
            ' only another 6-entry array would be accepted.
            If m_szl.Length <> value.Length Then
                Throw New ArgumentOutOfRangeException("value")
            End If
            Array.Copy(value, m_szl, value.Length)
        End Set
    End Property

    'Feste Schnittlängen für nicht längenoptimierte Segmente
    Public Property fszl As Single()
        Get
            Return m_fszl
        End Get
        Set(value As Single())
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            If m_fszl.Length <> value.Length Then
                Throw New ArgumentOutOfRangeException("value")
            End If
            ' fszl has its own array and its own length check. Its size is not compared with szl.
            Array.Copy(value, m_fszl, value.Length)
        End Set
    End Property

    'Anlage linker Anschlag : die 1. Stelle wird für die Kennzeichnung der
    'zu verwendenden Anschlagseite angewendet. Der übrige Teil des Feldes
    'wird auf TECOS nicht angewendet, steht aber an Typ LA Projekte zur
    'Verfügung.
    Public Property anlagelu As FixedString
        Get
            Return m_anlagelu
        End Get
        Set(value As FixedString)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            ' The whole text is kept at the field's length. Picking out the first position, which
            ' the comment above gives a meaning, is left to the code that reads the property.
            m_anlagelu = New FixedString(m_anlagelu.Length, value)
        End Set
    End Property

    'Anlage rechter Anschlag : die 1. Stelle wird für die Kennzeichnung der
    'zu verwendenden Anschlagseite angewendet. Der übrige Teil des Feldes
    'wird auf TECOS nicht angewendet, steht aber an Typ LA Projekte zur
    'Verfügung.
    Public Property anlagero As FixedString
        Get
            Return m_anlagero
        End Get
        Set(value As FixedString)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            ' Same handling as anlagelu. The left and right stop texts are separate fields with
            ' separate lengths.
            m_anlagero = New FixedString(m_anlagero.Length, value)
        End Set
    End Property

    'Kappabstand links   99 fuer Sonderregelung
    Public Property abstandl As Short
        Get
            Return m_abstandl
        End Get
        Set(value As Short)
            ' The value 99 mentioned in the comment is stored like any other Short. No special
            ' rule is applied in this setter.
            m_abstandl = value
        End Set
    End Property

    'Kappabstand rechts
    Public Property abstandr As Short
        Get
            Return m_abstandr
        End Get
        Set(value As Short)
            ' Plain Short store, independent of abstandl.
            m_abstandr = value
        End Set
    End Property

    'Kappmass linke Gehrung
    Public Property kmassli As Single
        Get
            Return m_kmassli
        End Get
        Set(value As Single)
            ' Any Single is stored. kmassli and kmassre are not checked against each other.
            m_kmassli = value
        End Set
    End Property

    'Kappmass rechte Gehrung
    Public Property kmassre As Single
        Get
            Return m_kmassre
        End Get
        Set(value As Single)
            m_kmassre = value
        End Set
    End Property

    'Kantelnummer
    Public Property KantelNr As FixedString
        Get
            Return m_KantelNr
        End Get
        Set(value As FixedString)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            ' The lumber-block number text is rebuilt using the length of m_KantelNr.
            m_KantelNr = New FixedString(m_KantelNr.Length, value)
        End Set
    End Property

    'Holzausführung der Profilposition
    Public Property Holzausf As FixedString
        Get
            Return m_Holzausf
        End Get
        Set(value As FixedString)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            ' Rebuilt using the field's current length. This text is separate from sPrfHolzart.
            m_Holzausf = New FixedString(m_Holzausf.Length, value)
        End Set
    End Property

    'Kantelbreite
    Public Property KantBreite As Single
        Get
            Return m_KantBreite
        End Get
        Set(value As Single)
            ' KantBreite, KantStaerke and KantLaenge are three independent Singles. Zero or
            ' negative dimensions are accepted.
            m_KantBreite = value
        End Set
    End Property

    'Kantelstaerke
    Public Property KantStaerke As Single
        Get
            Return m_KantStaerke
        End Get
        Set(value As Single)
            m_KantStaerke = value
        End Set
    End Property

    'Kantellaenge
    Public Property KantLaenge As Single
        Get
            Return m_KantLaenge
        End Get
        Set(value As Single)
            m_KantLaenge = value
        End Set
    End Property

    'LängenZugabe
    Public Property LaengenZugabe As Single
        Get
            Return m_LaengenZugabe
        End Get
        Set(value As Single)
            ' Plain Single store. The allowance is not added to KantLaenge or to any other length
            ' here.
            m_LaengenZugabe = value
        End Set
    End Property

    'extra Geduldmaß für die Material-Verschnittermittlung
    Public Property GeduldVers As Single
        Get
            Return m_GeduldVers
        End Get
        Set(value As Single)
            ' Stored as given, with no range check.
            m_GeduldVers = value
        End Set
    End Property

    'Längenindex
    Public Property laengeidx As Char
        Get
            Return m_laengeidx
        End Get
        Set(value As Char)
            ' Any Char is accepted as the length index.
            m_laengeidx = value
        End Set
    End Property

    ''' <exclude/>
    ''' <summary>
    ''' Falzwechsel
    ''' </summary>
    ''' <history>
    ''' 20.10.99 Neu
    ''' </history>
    Public Property sSZTausch As Char
        Get
            Return m_sSZTausch
        End Get
        Set(value As Char)
            ' This Char and the sFalzwechsel collection below share the same summary text, but
            ' they are stored independently. Setting one does not change the other.
            m_sSZTausch = value
        End Set
    End Property

    ''' <exclude/>
    ''' <summary>
    ''' Falzwechsel
    ''' </summary>
    ''' <history>
    ''' 20.10.99 Neu
    ''' </history>
    Public Property sFalzwechsel As FixedStringCollection
        Get
            Return m_sFalzwechsel
        End Get
        Set(value As FixedStringCollection)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            ' Stored by reference with no count check, like the other FixedStringCollection
            ' properties.
            m_sFalzwechsel = value
        End Set
    End Property

    'Schnittbedingungen im UMR
    Public Property sKantForm As FixedStringCollection
        Get
            Return m_sKantForm
        End Get
        Set(value As FixedStringCollection)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            ' The cut-condition collection is kept as supplied and shared with the caller.
            m_sKantForm = value
        End Set
    End Property

    Public Property sStueckPreis As Char
        Get
            Return m_sStueckPreis
        End Get
        Set(value As Char)
            ' Plain Char store. No mapping to a price value happens here.
            m_sStueckPreis = value
        End Set
    End Property

    ''' <summary>
    ''' eSegmAussen and eSegmInnen are separate arrays. Each setter checks only against its own
    ''' stored length, so the two can differ in size.
    ''' </summary>
    Public Property eSegmAussen As Single()
        Get
            Return m_eSegmAussen
        End Get
        Set(value As Single())
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            If m_eSegmAussen.Length <> value.Length Then
                Throw New ArgumentOutOfRangeException("value")
            End If
            ' The element-wise copy keeps the stored outer segment array's identity, so any
            ' reference taken earlier from the getter stays current.
            Array.Copy(value, m_eSegmAussen, value.Length)
        End Set
    End Property

    Public Property eSegmInnen As Single()
        Get
            Return m_eSegmInnen
        End Get
        Set(value As Single())
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            If m_eSegmInnen.Length <> value.Length Then
                Throw New ArgumentOutOfRangeException("value")
            End If
            ' This copies into m_eSegmInnen under the same length rule as eSegmAussen.
            Array.Copy(value, m_eSegmInnen, value.Length)
        End Set
    End Property

    Public Property sSkizzeBereich As FixedString
        Get
            Return m_sSkizzeBereich
        End Get
        Set(value As FixedString)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            ' The sketch-area text is rebuilt using the length of m_sSkizzeBereich.
            m_sSkizzeBereich = New FixedString(m_sSkizzeBereich.Length, value)
        End Set
    End Property

    Public Property eEinstandMasskette As Single()
        Get
            Return m_eEinstandMasskette
        End Get
        Set(value As Single())
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            If m_eEinstandMasskette.Length <> value.Length Then
                Throw New ArgumentOutOfRangeException("value")
            End If
            ' The value must match the stored array's length exactly. A mismatch leaves the old
            ' values untouched and throws.
            Array.Copy(value, m_eEinstandMasskette, value.Length)
        End Set
    End Property

    Public Property eSzlVerb As Single()
        Get
            Return m_eSzlVerb
        End Get
        Set(value As Single())
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            If m_eSzlVerb.Length <> value.Length Then
                Throw New ArgumentOutOfRangeException("value")
            End If
            ' Same length-checked in-place copy as the other Single arrays. Its size is not
            ' compared with szl or fszl.
            Array.Copy(value, m_eSzlVerb, value.Length)
        End Set
    End Property

    Public Property eEinlBreite As Single
        Get
            Return m_eEinlBreite
        End Get
        Set(value As Single)
            ' Plain Single store.
            m_eEinlBreite = value
        End Set
    End Property

    Public Property lLspNrAnfang As Integer
        Get
            Return m_lLspNrAnfang
        End Get
        Set(value As Integer)
            ' The start and end numbers are stored separately. Nothing checks that lLspNrAnfang is
            ' at most lLspNrEnde.
            m_lLspNrAnfang = value
        End Set
    End Property

    Public Property lLspNrEnde As Integer
        Get
            Return m_lLspNrEnde
        End Get
        Set(value As Integer)
            ' Stored as given. It may be set before or after lLspNrAnfang, with no ordering rule.
            m_lLspNrEnde = value
        End Set
    End Property

    Public Property sAenderungNFvar As Char
        Get
            Return m_sAenderungNFvar
        End Get
        Set(value As Char)
            ' Any Char is accepted. Changing it does not alter sPrfNutfalzvar.
            m_sAenderungNFvar = value
        End Set
    End Property

    Public Property iGrzBrSegm As Short
        Get
            Return m_iGrzBrSegm
        End Get
        Set(value As Short)
            ' Plain Short store with no range check.
            m_iGrzBrSegm = value
        End Set
    End Property

    'Hornlänge
    Public Property eHornLg As Single
        Get
            Return m_eHornLg
        End Get
        Set(value As Single)
            ' Any Single is accepted. This value is separate from the per-section list eHornLgUO.
            m_eHornLg = value
        End Set
    End Property

    'Hornschnittkennzeichen, wenn auf der Stufenseite ein DEI-Anhornen gibt
    Public Property sHornSkz As FixedString
        Get
            Return m_sHornSkz
        End Get
        Set(value As FixedString)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            ' The marker text is rebuilt using the length of m_sHornSkz. It does not feed into
            ' sHornSkzUO.
            m_sHornSkz = New FixedString(m_sHornSkz.Length, value)
        End Set
    End Property

    'Falztiefe bei Gehrungsdriten
    Public Property eFalzTiefeGDT As Single()
        Get
            Return m_eFalzTiefeGDT
        End Get
        Set(value As Single())
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            If m_eFalzTiefeGDT.Length <> value.Length Then
                Throw New ArgumentOutOfRangeException("value")
            End If
            ' The fold depths are copied into the existing array only when the length matches the
            ' stored one.
            Array.Copy(value, m_eFalzTiefeGDT, value.Length)
        End Set
    End Property

    Public Property iHornLage As Short
        Get
            Return m_iHornLage
        End Get
        Set(value As Short)
            ' Plain Short store.
            m_iHornLage = value
        End Set
    End Property

    'Liste der voraus zu verschnittenen Abschnittslängen eines Profils
    Public Property eHornLgUO As Single()
        Get
            Return m_eHornLgUO
        End Get
        Set(value As Single())
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            If m_eHornLgUO.Length <> value.Length Then
                Throw New ArgumentOutOfRangeException("value")
            End If
            ' This length list is length-checked and copied, while sHornSkzUO below is replaced by
            ' reference with no count check. Nothing keeps the two lists the same size.
            Array.Copy(value, m_eHornLgUO, value.Length)
        End Set
    End Property

    'Liste der anzuhornenden Abschnitte
    Public Property sHornSkzUO As FixedStringCollection
        Get
            Return m_sHornSkzUO
        End Get
        Set(value As FixedStringCollection)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            ' The collection is shared with the caller after assignment, so later edits through
            ' either reference affect the record.
            m_sHornSkzUO = value
        End Set
    End Property

    'Suche nach 01 auf Grund Satznummer
    Public Property lLSPnrAufdKopie As Integer
        Get
            Return m_lLSPnrAufdKopie
        End Get
        Set(value As Integer)
            ' Integer record number stored as given. Nothing here performs the search the comment
            ' mentions.
            m_lLSPnrAufdKopie = value
        End Set
    End Property

    'Suche nach Gm K auf Grund Satzindex
    Public Property lLSPnrAufdGMK As Integer
        Get
            Return m_lLSPnrAufdGMK
        End Get
        Set(value As Integer)
            ' Stored independently of lLSPnrAufdKopie, with no validation.
            m_lLSPnrAufdGMK = value
        End Set
    End Property

    Public Property eGlasDicke As Single()
        Get
            Return m_eGlasDicke
        End Get
        Set(value As Single())
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            If m_eGlasDicke.Length <> value.Length Then
                Throw New ArgumentOutOfRangeException("value")
            End If
            ' The glass-thickness array keeps its stored length. Values are copied element by
            ' element, and any Single, including 0, is accepted.
            Array.Copy(value, m_eGlasDicke, value.Length)
        End Set
    End Property

    Public Property lLSPnrTbog As Integer
        Get
            Return m_lLSPnrTbog
        End Get
        Set(value As Integer)
            ' lLSPnrTbog, lLSPnrTgll and lLSPnrSegmTbog are separate Integers. None of them is
            ' checked against the others.
            m_lLSPnrTbog = value
        End Set
    End Property

    Public Property lLSPnrTgll As Integer
        Get
            Return m_lLSPnrTgll
        End Get
        Set(value As Integer)
            m_lLSPnrTgll = value
        End Set
    End Property

    Public Property iTeilbogen As Short
        Get
            Return m_iTeilbogen
        End Get
        Set(value As Short)
            ' Plain Short store. It is not tied to lLSPnrTbog.
            m_iTeilbogen = value
        End Set
    End Property

    'Aufbau des Kantels
    Public Property sKantelAufbau As FixedString
        Get
            Return m_sKantelAufbau
        End Get
        Set(value As FixedString)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            ' The build-up text is rebuilt using the length of m_sKantelAufbau.
            m_sKantelAufbau = New FixedString(m_sKantelAufbau.Length, value)
        End Set
    End Property

    'Lieferant des Kantels
    Public Property sKantelLieferant As FixedString
        Get
            Return m_sKantelLieferant
        End Get
        Set(value As FixedString)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            ' Same FixedString pattern. The supplier text keeps the field's current length.
            m_sKantelLieferant = New FixedString(m_sKantelLieferant.Length, value)
        End Set
    End Property

    'Anker zu Segmenten, wenn kleine Teile verbunden werden sollen
    Public Property iTeileVerbinden As Short()
        Get
            ' This is the only Short array here. Like the Single arrays, the getter hands out the
            ' live array.
            Return m_iTeileVerbinden
        End Get
        Set(value As Short())
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            ' The number of anchor entries is fixed by the stored array. A shorter or longer value
            ' throws without changing anything.
            If m_iTeileVerbinden.Length <> value.Length Then
                Throw New ArgumentOutOfRangeException("value")
            End If
            Array.Copy(value, m_iTeileVerbinden, value.Length)
        End Set
    End Property

    'Kennzeichen für das Austrennen der Glasleisten falls der Winkel nicht zu anderen Winkeln
    'passt
    Public Property iGlasleisteAustrennen As Short
        Get
            Return m_iGlasleisteAustrennen
        End Get
        Set(value As Short)
            ' Plain Short store. Nothing here evaluates angles.
            m_iGlasleisteAustrennen = value
        End Set
    End Property

    'Kappschnitte Ausführen ( 0=ja  -- 1=Nein )
    Public Property iKappschnitteAusfuehren As Short
        Get
            Return m_iKappschnitteAusfuehren
        End Get
        Set(value As Short)
            ' Values other than 0 and 1 are not rejected. Any Short is stored.
            m_iKappschnitteAusfuehren = value
        End Set
    End Property

    'einzelne Winkel im TUB Bogen
    Public Property eLgInnenkante As Single
        Get
            Return m_eLgInnenkante
        End Get
        Set(value As Single)
            ' Plain Single store with no range check.
            m_eLgInnenkante = value
        End Set
    End Property

    'Segmentnummer für Zuordnung der kleinen TUB Winkel
    Public Property lLSPnrSegmTbog As Integer
        Get
            Return m_lLSPnrSegmTbog
        End Get
        Set(value As Integer)
            ' Integer stored as given, with no lookup of the segment.
            m_lLSPnrSegmTbog = value
        End Set
    End Property

    'Kantelauswertung
    Public Property iKantelauswerten As Short
        Get
            Return m_iKantelauswerten
        End Get
        Set(value As Short)
            ' Plain Short store.
            m_iKantelauswerten = value
        End Set
    End Property

    ''' <exclude/>
    ''' <summary>
    ''' Hinweis auf laufende Nr des Vorgängersegmentes
    ''' </summary>
    ''' <history>
    ''' 31.01.00 Neu
    ''' </history>
    Public Property iLzNrFS As Short
        Get
            Return m_iLzNrFS
        End Get
        Set(value As Short)
            ' Stored as given. Nothing here verifies that a predecessor segment with this number
            ' exists.
            m_iLzNrFS = value
        End Set
    End Property

    ''' <exclude/>
    ''' <summary>
    ''' Gummidichtung
    ''' </summary>
    ''' <history>
    ''' 07.03.00 Neu
    ''' </history>
    Public Property sFrei2 As FixedString
        Get
            Return m_sFrei2
        End Get
        Set(value As FixedString)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            ' Handled like sFrei1: rebuilt using the field's current length after the Nothing
            ' check.
            m_sFrei2 = New FixedString(m_sFrei2.Length, value)
        End Set
    End Property

    ''' <summary>
    ''' Returns the live lspDichtungEA array, so its elements can be replaced through the getter.
    ''' </summary>
    Public Property tDichtungEA As lspDichtungEA()
        Get
            Return m_tDichtungEA
        End Get
        Set(value As lspDichtungEA())
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            If m_tDichtungEA.Length <> value.Length Then
                Throw New ArgumentOutOfRangeException("value")
            End If
            ' Array.Copy copies element values. Whether the record and the caller then share
            ' element objects depends on whether lspDichtungEA is a class or a structure.
            Array.Copy(value, m_tDichtungEA, value.Length)
        End Set
    End Property
    Public Property nrerg As FixedString
        Get
            Return m_nrerg
        End Get
        Set(value As FixedString)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            ' Rebuilt using the length of m_nrerg.
            m_nrerg = New FixedString(m_nrerg.Length, value)
        End Set
    End Property
    Public Property ptrLSPverst As Integer
        Get
            Return m_ptrLSPverst
        End Get
        Set(value As Integer)
            ' ptrLSPverst is stored apart from ptrLSPsegm and ptrLSPstulp. None of the three is
            ' checked.
            m_ptrLSPverst = value
        End Set
    End Property
    Public Property ancode As FixedStringCollection
        Get
            Return m_ancode
        End Get
        Set(value As FixedStringCollection)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            ' ancode and abcode are separate collection fields, each kept by reference with no
            ' count check.
            m_ancode = value
        End Set
    End Property
    Public Property abcode As FixedStringCollection
        Get
            Return m_abcode
        End Get
        Set(value As FixedStringCollection)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            ' Stored as supplied. It may hold a different number of items than ancode.
            m_abcode = value
        End Set
    End Property
    Public Property entwabstand As FixedString
        Get
            Return m_entwabstand
        End Get
        Set(value As FixedString)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            ' entwabstand and bemEntw are independent FixedStrings, each keeping its own length.
            m_entwabstand = New FixedString(m_entwabstand.Length, value)
        End Set
    End Property
    Public Property bemEntw As FixedString
        Get
            Return m_bemEntw
        End Get
        Set(value As FixedString)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            m_bemEntw = New FixedString(m_bemEntw.Length, value)
        End Set
    End Property
    Public Property duebeln As FixedString
        Get
            Return m_duebeln
        End Get
        Set(value As FixedString)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            ' duebeln and bemDueb follow the same pattern. Each setter leaves the other field
            ' unchanged.
            m_duebeln = New FixedString(m_duebeln.Length, value)
        End Set
    End Property
    Public Property bemDueb As FixedString
        Get
            Return m_bemDueb
        End Get
        Set(value As FixedString)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            m_bemDueb = New FixedString(m_bemDueb.Length, value)
        End Set
    End Property
    Public Property iDoppelteilNr As Short
        Get
            Return m_iDoppelteilNr
        End Get
        Set(value As Short)
            ' Plain Short store.
            m_iDoppelteilNr = value
        End Set
    End Property
    Public Property sAusfnrorg As FixedString
        Get
            Return m_sAusfnrorg
        End Get
        Set(value As FixedString)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            ' Rebuilt using the length of m_sAusfnrorg. It is separate from the text fields
            ' sAusftextorg and sAusftextorgIA.
            m_sAusfnrorg = New FixedString(m_sAusfnrorg.Length, value)
        End Set
    End Property
    Public Property sAusftextorgIA As FixedStringCollection
        Get
            Return m_sAusftextorgIA
        End Get
        Set(value As FixedStringCollection)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            ' Kept by reference with no count check, unlike the FixedString sAusftextorg, which is
            ' rebuilt.
            m_sAusftextorgIA = value
        End Set
    End Property
    Public Property sTrennKzorg As FixedString
        Get
            Return m_sTrennKzorg
        End Get
        Set(value As FixedString)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            ' Rebuilt using the length of m_sTrennKzorg.
            m_sTrennKzorg = New FixedString(m_sTrennKzorg.Length, value)
        End Set
    End Property
    ''' <summary>
    ''' Kennzeichen das bei der Gehrung des Bogens die Liegender und Stehender Breite zurückgerechnet werden sollen um so die eingesetzte
    ''' Bogenlänge beizubehalten und nicht zu verändern. Das Interesse liegt bei der Gestellseite
    ''' </summary>
    ''' <history>
    ''' 14.03.13	Created
    ''' </history>
    Public Property sKzKorrGehr As Char
        Get
            ' Any Char is stored. The width recalculation described above is not done in this
            ' setter.
            Return m_sKzKorrGehr
        End Get
        Set(value As Char)
            m_sKzKorrGehr = value
        End Set
    End Property
    Public Property ptrLSPstulp As Integer
        Get
            Return m_ptrLSPstulp
        End Get
        Set(value As Integer)
            ' Integer stored as given, with no validation.
            m_ptrLSPstulp = value
        End Set
    End Property
    Public Property eLgFeBiegeteil As Single
        Get
            Return m_eLgFeBiegeteil
        End Get
        Set(value As Single)
            ' eLgFeBiegeteil, eLgZuBiegeteil and the marker sInBiegeteil are stored independently.
            ' A length can be set whether or not the marker is set.
            m_eLgFeBiegeteil = value
        End Set
    End Property
    Public Property eLgZuBiegeteil As Single
        Get
            Return m_eLgZuBiegeteil
        End Get
        Set(value As Single)
            m_eLgZuBiegeteil = value
        End Set
    End Property
    Public Property sInBiegeteil As Char
        Get
            Return m_sInBiegeteil
        End Get
        Set(value As Char)
            m_sInBiegeteil = value
        End Set
    End Property
    ''' <summary>
    ''' Plain Single store.
    ''' </summary>
    Public Property eVerstkurzRoll As Single
        Get
            Return m_eVerstkurzRoll
        End Get
        Set(value As Single)
            m_eVerstkurzRoll = value
        End Set
    End Property
    ''' <summary>
    ''' iLageProfil, iWinkelZusProfil, iUeberschlagEntfernen and iFormelNr are all plain Short
    ''' stores with no range checks.
    ''' </summary>
    Public Property iLageProfil As Short
        Get
            Return m_iLageProfil
        End Get
        Set(value As Short)
            m_iLageProfil = value
        End Set
    End Property
    Public Property iWinkelZusProfil As Short
        Get
            Return m_iWinkelZusProfil
        End Get
        Set(value As Short)
            m_iWinkelZusProfil = value
        End Set
    End Property
    Public Property iUeberschlagEntfernen As Short
        Get
            Return m_iUeberschlagEntfernen
        End Get
        Set(value As Short)
            m_iUeberschlagEntfernen = value
        End Set
    End Property
    Public Property iFormelNr As Short
        Get
            Return m_iFormelNr
        End Get
        Set(value As Short)
            m_iFormelNr = value
        End Set
    End Property
    ''' <summary>
    ''' eLgUmlaufend and sInUmlaufend are independent. Setting the length does not set the marker.
    ''' </summary>
    Public Property eLgUmlaufend As Single
        Get
            Return m_eLgUmlaufend
        End Get
        Set(value As Single)
            m_eLgUmlaufend = value
        End Set
    End Property
    Public Property sInUmlaufend As Char
        Get
            Return m_sInUmlaufend
        End Get
        Set(value As Char)
            m_sInUmlaufend = value
        End Set
    End Property
    ''' <summary>
    ''' Any Char is accepted.
    ''' </summary>
    Public Property sLoseKopplung As Char
        Get
            Return m_sLoseKopplung
        End Get
        Set(value As Char)
            m_sLoseKopplung = value
        End Set
    End Property
    Public Property sDichtvar As FixedString
        Get
            Return m_sDichtvar
        End Get
        Set(value As FixedString)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            ' The seal-variant text is rebuilt using the length of m_sDichtvar.
            m_sDichtvar = New FixedString(m_sDichtvar.Length, value)
        End Set
    End Property
    Public Property iLageKammer As Short
        Get
            Return m_iLageKammer
        End Get
        Set(value As Short)
            ' Plain Short store.
            m_iLageKammer = value
        End Set
    End Property
    Public Property sKennung As FixedString
        Get
            Return m_sKennung
        End Get
        Set(value As FixedString)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            ' Rebuilt using the length of m_sKennung.
            m_sKennung = New FixedString(m_sKennung.Length, value)
        End Set
    End Property
    Public Property eVstLageUnten As Single
        Get
            Return m_eVstLageUnten
        End Get
        Set(value As Single)
            ' Single stored as given. It is not related to the three insertion-depth arrays that
            ' follow.
            m_eVstLageUnten = value
        End Set
    End Property
    ''' <summary>
    ''' eVstEinschubtiefeMax, eVstEinschubtiefeOben and eVstEinschubtiefeUnten are three separate
    ''' arrays. Each is checked only against its own stored length, so their sizes need not match
    ''' each other.
    ''' </summary>
    Public Property eVstEinschubtiefeMax As Single()
        Get
            Return m_eVstEinschubtiefeMax
        End Get
        Set(value As Single())
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            If m_eVstEinschubtiefeMax.Length <> value.Length Then
                Throw New ArgumentOutOfRangeException("value")
            End If
            Array.Copy(value, m_eVstEinschubtiefeMax, value.Length)
        End Set
    End Property
    Public Property eVstEinschubtiefeOben As Single()
        Get
            Return m_eVstEinschubtiefeOben
        End Get
        Set(value As Single())
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            If m_eVstEinschubtiefeOben.Length <> value.Length Then
                Throw New ArgumentOutOfRangeException("value")
            End If
            ' The value is copied in place into m_eVstEinschubtiefeOben, so references taken
            ' earlier from the getter see the new depths.
            Array.Copy(value, m_eVstEinschubtiefeOben, value.Length)
        End Set
    End Property
    Public Property eVstEinschubtiefeUnten As Single()
        Get
            Return m_eVstEinschubtiefeUnten
        End Get
        Set(value As Single())
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            If m_eVstEinschubtiefeUnten.Length <> value.Length Then
                Throw New ArgumentOutOfRangeException("value")
            End If
            ' Same length rule and in-place copy as the other two insertion-depth arrays.
            Array.Copy(value, m_eVstEinschubtiefeUnten, value.Length)
        End Set
    End Property
    Public Property iTechnKennung As Short
        Get
            Return m_iTechnKennung
        End Get
        Set(value As Short)
            ' Plain Short store.
            m_iTechnKennung = value
        End Set
    End Property
    Public Property sAusfInnenText As FixedString
        Get
            Return m_sAusfInnenText
        End Get
        Set(value As FixedString)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            ' The inner text and inner attribute fields are separate FixedStrings, each rebuilt
            ' using its own field's length.
            m_sAusfInnenText = New FixedString(m_sAusfInnenText.Length, value)
        End Set
    End Property
    Public Property sAusfInnenAttr As FixedString
        Get
            Return m_sAusfInnenAttr
        End Get
        Set(value As FixedString)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            m_sAusfInnenAttr = New FixedString(m_sAusfInnenAttr.Length, value)
        End Set
    End Property
    Public Property sAusfAussenText As FixedString
        Get
            Return m_sAusfAussenText
        End Get
        Set(value As FixedString)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            ' Like the inner pair, the outer text and outer attribute are stored independently of
            ' each other and of the inner fields.
            m_sAusfAussenText = New FixedString(m_sAusfAussenText.Length, value)
        End Set
    End Property
    Public Property sAusfAussenAttr As FixedString
        Get
            Return m_sAusfAussenAttr
        End Get
        Set(value As FixedString)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            m_sAusfAussenAttr = New FixedString(m_sAusfAussenAttr.Length, value)
        End Set
    End Property
    Public Property sGrdKoerperText As FixedString
        Get
            Return m_sGrdKoerperText
        End Get
        Set(value As FixedString)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            ' Rebuilt using the length of m_sGrdKoerperText. After the Nothing check it follows
            ' the same rule as every other FixedString property.
            m_sGrdKoerperText = New FixedString(m_sGrdKoerperText.Length, value)
        End Set
    End Property
#End Region

End Class

End Namespace

#End If
