' Holds the parameters of one field-update record: characters for stulp, level and rank criteria,
' Short values that the field comments describe as pointers, fitting, grip and full-sheet
' settings, and several fixed-length arrays. It produces copies through Clone. Every array and
' FixedString gets a fixed size at declaration, and the setters preserve those sizes. Array
' setters check the length and then copy into the existing array, and FixedString setters rebuild
' the value at the field's width. Clone depends on this arrangement, since the fresh instance it
' fills already owns arrays of matching lengths.
Imports Telbetra.Construction.Text

Namespace Types
    ''' <summary>
    ''' The class is NotInheritable, so Clone, which constructs a Tfeldupdate directly, always
    ''' yields the same runtime type as the source.
    ''' </summary>
    Public NotInheritable Class Tfeldupdate
        Implements ISimpleCloneable(Of Tfeldupdate)

#Region "Private Data"
        'Kennzeichen Stulp von Daten/Neueingabe
        Private m_kzstulp As Char
        'Verwende Daten unterhalb des Ebenekriterium
        Private m_ebene As Char
        'Rangigkeit
        Private m_rang As Char
        'Position des Stulps(von oen begrenzt)
        Private m_webvon As Char
        'Position des Stulps(nach unten begrenzt)
        Private m_webbis As Char
        'Prüfkriterium für sebvon
        Private m_sebvon As Char
        'Prüfkriterium für sebbis
        Private m_sebbis As Char
        'Pointer auf elementstamm
        Private m_etptr As Short
        'Pointer auf profilstamm
        Private m_ptptr As Short
        'Pointer auf profil-contingent (TPRFCON)
        Private m_iPrfCon As Short
        'Pointer auf System Z,F,S
        Private m_sysptr() As Short = New Short(2) {}
        'Anzahl Stangen, die für Z-,F-,S-Stulpverstärkungen benötigt werden.
        Private m_anzsch() As Short = New Short(2) {}
        'Streifenfuss Pointer
        Private m_fuptr() As Short = New Short(2) {}
        'Pointer auf Bohrung für TK-Richtzahl
        Private m_bptr As Short
        'einzusetzender Beschlagstyp (Standardbeschläge) oder Anzahl einzusetzender Beschlagstypen (kundenspez. Beschlag)
        Private m_iAnzBesEinParam As Short
        'einzusetzender Beschlagstyp (Standardbeschläge) bzw. Pointer auf kundenspez. Beschlagsdaten
        Private m_iBesEinParam As Short
        'Anzahl der im Fi. KSN statt Typ einzusetzende Anzahl versch. Beschläge
        Private m_iAnzBesParam As Short
        'Pointer auf Beschlagsdaten für TK-Richtzahlermittlung (TBESTEIL)
        Private m_iBesParam As Short
        'Laufende Spurnummer (TKBLASPUR)
        Private m_iLaufSpur As Short
        '"Nummer"-Türnummer der Elektroöffner für Türriegelkontakt
        Private m_iNrER As Short
        '"Wo"-Türnummer der Elektroöffner für Türriegelkontakt
        Private m_yWoER As Byte
        'Identifikationsnummer Dorn (Wichtiger als Textangabe 4 Züger Integer)
        Private m_sIdNr() As Byte = New Byte(4) {}
        'Identifikationsnummer Profil aus Datenbank(Wichtiger als Textangabe 4 Züger Integer)
        Private m_sIdWo() As Byte = New Byte(4) {}
        'Angabe, welche Variante des Aufschlages vorhanden ist.
        Private m_sModusAuf As Char
        'Verschlußart bei Besch1-Besch3 bzw. Aufschlagsart bei ReDoMat
        Private m_sAufschlag As FixedString = New FixedString(10)
        'Griffsitz
        Private m_eGriffsitz As Single
        'siehe Bemerkungsheft Babel 2264
        Private m_sGriffsitz As FixedString = New FixedString(6)
        'Pivotmass
        Private m_sPivotmass As FixedString = New FixedString(6)
        'Fehlertoleranz bEI RICHTIGEN BESCHLAGE
        Private m_iFehlerBes As Short
        'Variante des Bandsitzes...z.B.:prillabox
        Private m_iStVar() As Short = New Short(4) {}
        'Kennzeichen, ob Griffsitze sichtbar, also nicht gegengestulpt werden sollen.
        Private m_yGriffSichtbar As Byte
        'Kennzeichen, welcher Flügelprofilstulp den Griffsitz gegenstulpt, wenn yGriffSichtbar 0 ist
        Private m_yGriffStulpSichtbar As Byte
        'Mehrschlagsverriegelung
        Private m_sMV As FixedStringCollection = New FixedStringCollection(2, 4)
        '"Griff Links" oder "Griff Rechts"
        Private m_sGriffLage As Char
        '20100716 Babel 9196 Kann bei Verschachtelungen auftreten, daher String
        Private m_sBesBlob As String = String.Empty
        'griffSitz in Db
        Private m_sGriffsitzErf As String = String.Empty
        'Vollblattverarbeitet 0=nein 1=ja
        Private m_bVollblatt As Boolean
        'Vollblattverarbeitet 0=nein 1=ja
        Private m_bVollblattRahmen As Boolean
        'Dummy
        Private m_tVollblatt() As VollblattAnsicht = New VollblattAnsicht(1) {}
        'Waehlen lt.konstr.rahmen (siehe K3T: ANSICHT)
        Private m_iAnsichtK3T As Short
        'qm-Gewicht Ror
        Private m_eBesGewichtR As Single
        'qm-Gewicht Flg
        Private m_eBesGewichtF As Single
        'Beschlagumriss Spiegelung
        Private m_bBesUmrissGespiegelt As Boolean
        'Anzalh versch. Konturtypen in Beschlagumriss
        Private m_iBesKonTyp As Short
        'qm eines Füllungspanels bei Isothermen
        Private m_eBesQmPanel() As Single = New Single(1) {}
        'Beschlagsflagauswertung ja/nein
        Private m_bBesVolFlgAuswerten As Boolean
        'Beschlag-Sichtbare Griffsitze auch außen stricheln statt punktieren
        Private m_bGriffAussenStricheln As Boolean
#End Region

#Region "Construction/Destruction"
        ''' <summary>
        ''' The declarations fix the array sizes by upper bound. sysptr, anzsch and fuptr hold 3
        ''' Shorts each, sIdNr and sIdWo hold 5 Bytes each, iStVar holds 5 Shorts, tVollblatt has 2
        ''' entries and eBesQmPanel has 2 Singles. The constructor only passes these existing arrays
        ''' to Utility.Initialize.
        ''' </summary>
        Public Sub New()
            MyBase.New()

            ' Each value-type array gets a zero of matching type (0S, CByte(0), 0.0F) as the
            ' second argument, so the generic type parameter and the value agree.
            Utility.Initialize(Of Short)(sysptr, 0S)
            Utility.Initialize(Of Short)(anzsch, 0S)
            Utility.Initialize(Of Short)(fuptr, 0S)
            Utility.Initialize(Of Byte)(sIdNr, CByte(0))
            Utility.Initialize(Of Byte)(sIdWo, CByte(0))
            Utility.Initialize(Of Short)(iStVar, 0S)
            ' tVollblatt is the one array passed without a value argument. It is passed through
            ' its field instead of the property, but both refer to the same array object.
            Utility.Initialize(Of VollblattAnsicht)(m_tVollblatt)
            Utility.Initialize(Of Single)(eBesQmPanel, 0.0F)

        End Sub
#End Region

#Region "Public Properties"

#Region "kzstulp"
        ''' <summary>
        ''' The Char properties here store any character without validation. One that has never been
        ''' set holds ChrW(0).
        ''' </summary>
        Public Property kzstulp() As Char
            Get
                Return m_kzstulp
            End Get
            Set(ByVal value As Char)
                m_kzstulp = value
            End Set
        End Property
#End Region

#Region "ebene"
        Public Property ebene() As Char
            Get
                Return m_ebene
            End Get
            Set(ByVal value As Char)
                m_ebene = value
            End Set
        End Property
#End Region

#Region "rang"
        Public Property rang() As Char
            Get
                Return m_rang
            End Get
            Set(ByVal value As Char)
                m_rang = value
            End Set
        End Property
#End Region

#Region "webvon"
        Public Property webvon() As Char
            Get
                Return m_webvon
            End Get
            Set(ByVal value As Char)
                m_webvon = value
            End Set
        End Property
#End Region

#Region "webbis"
        Public Property webbis() As Char
            Get
                Return m_webbis
            End Get
            Set(ByVal value As Char)
                m_webbis = value
            End Set
        End Property
#End Region

#Region "sebvon"
        Public Property sebvon() As Char
            Get
                Return m_sebvon
            End Get
            Set(ByVal value As Char)
                m_sebvon = value
            End Set
        End Property
#End Region

#Region "sebbis"
        Public Property sebbis() As Char
            Get
                Return m_sebbis
            End Get
            Set(ByVal value As Char)
                m_sebbis = value
            End Set
        End Property
#End Region

#Region "etptr"
        ''' <summary>
        ''' The Short fields default to 0 and are stored exactly as given, with no range check
        ''' against the tables the field comments say they point into.
        ''' </summary>
        Public Property etptr() As Short
            Get
                Return m_etptr
            End Get
            Set(ByVal value As Short)
                m_etptr = value
            End Set
        End Property
#End Region

#Region "ptptr"
        Public Property ptptr() As Short
            Get
                Return m_ptptr
            End Get
            Set(ByVal value As Short)
                m_ptptr = value
            End Set
        End Property
#End Region

#Region "iPrfCon"
        Public Property iPrfCon() As Short
            Get
                Return m_iPrfCon
            End Get
            Set(ByVal value As Short)
                m_iPrfCon = value
            End Set
        End Property
#End Region

#Region "sysptr"
        Public Property sysptr() As Short()
            Get
                ' Returns the live array, so writing sysptr(1) changes this record directly. Code
                ' that needs a snapshot must copy the array or use Clone.
                Return m_sysptr
            End Get
            Set(ByVal value As Short())
                ' The null check runs before the length check. Nothing gives ArgumentNullException
                ' and any array not exactly 3 long gives ArgumentOutOfRangeException. Only after
                ' both checks pass are the values copied into the existing array, which remains
                ' the same object.
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If m_sysptr.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_sysptr, value.Length)
            End Set
        End Property
#End Region

#Region "anzsch"
        Public Property anzsch() As Short()
            Get
                Return m_anzsch
            End Get
            Set(ByVal value As Short())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' anzsch follows the same rule as sysptr: it takes exactly three values, for
                ' example {2S, 0S, 1S}, and any other length leaves the current counts untouched.
                If m_anzsch.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_anzsch, value.Length)
            End Set
        End Property
#End Region

#Region "fuptr"
        Public Property fuptr() As Short()
            Get
                Return m_fuptr
            End Get
            Set(ByVal value As Short())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' fuptr likewise keeps its three-element shape. Callers holding a reference from
                ' the getter see the new values after an assignment, because the array is refilled
                ' rather than replaced.
                If m_fuptr.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_fuptr, value.Length)
            End Set
        End Property
#End Region

#Region "bptr"
        Public Property bptr() As Short
            Get
                Return m_bptr
            End Get
            Set(ByVal value As Short)
                m_bptr = value
            End Set
        End Property
#End Region

#Region "iAnzBesEinParam"
        ''' <summary>
        ''' iAnzBesEinParam and iBesEinParam are stored independently. The field comments give each
        ''' one two possible meanings depending on the kind of fitting, and this class leaves that
        ''' choice entirely to the calling code.
        ''' </summary>
        Public Property iAnzBesEinParam() As Short
            Get
                Return m_iAnzBesEinParam
            End Get
            Set(ByVal value As Short)
                m_iAnzBesEinParam = value
            End Set
        End Property
#End Region

#Region "iBesEinParam"
        Public Property iBesEinParam() As Short
            Get
                Return m_iBesEinParam
            End Get
            Set(ByVal value As Short)
                m_iBesEinParam = value
            End Set
        End Property
#End Region

#Region "iAnzBesParam"
        Public Property iAnzBesParam() As Short
            Get
                Return m_iAnzBesParam
            End Get
            Set(ByVal value As Short)
                m_iAnzBesParam = value
            End Set
        End Property
#End Region

#Region "iBesParam"
        Public Property iBesParam() As Short
            Get
                Return m_iBesParam
            End Get
            Set(ByVal value As Short)
                m_iBesParam = value
            End Set
        End Property
#End Region

#Region "iLaufSpur"
        Public Property iLaufSpur() As Short
            Get
                Return m_iLaufSpur
            End Get
            Set(ByVal value As Short)
                m_iLaufSpur = value
            End Set
        End Property
#End Region

#Region "iNrER"
        Public Property iNrER() As Short
            Get
                Return m_iNrER
            End Get
            Set(ByVal value As Short)
                m_iNrER = value
            End Set
        End Property
#End Region

#Region "yWoER"
        ''' <summary>
        ''' yWoER is a Byte, so it can hold only 0 to 255. With Option Strict Off, assigning a
        ''' larger Integer raises an OverflowException at the conversion, before the setter runs.
        ''' </summary>
        Public Property yWoER() As Byte
            Get
                Return m_yWoER
            End Get
            Set(ByVal value As Byte)
                m_yWoER = value
            End Set
        End Property
#End Region

#Region "sIdNr"
        Public Property sIdNr() As Byte()
            Get
                Return m_sIdNr
            End Get
            Set(ByVal value As Byte())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' sIdNr accepts only a five-byte array (indices 0 to 4), matching Byte(4) in the
                ' declaration.
                If m_sIdNr.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_sIdNr, value.Length)
            End Set
        End Property
#End Region

#Region "sIdWo"
        Public Property sIdWo() As Byte()
            Get
                Return m_sIdWo
            End Get
            Set(ByVal value As Byte())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' sIdWo has the same five-byte rule as sIdNr, and both are copied byte by byte
                ' into their existing arrays.
                If m_sIdWo.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_sIdWo, value.Length)
            End Set
        End Property
#End Region

#Region "sModusAuf"
        Public Property sModusAuf() As Char
            Get
                Return m_sModusAuf
            End Get
            Set(ByVal value As Char)
                m_sModusAuf = value
            End Set
        End Property
#End Region

#Region "sAufschlag"
        Public Property sAufschlag() As FixedString
            Get
                Return m_sAufschlag
            End Get
            Set(ByVal value As FixedString)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' The value is rebuilt with this field's width of 10, so the stored FixedString is
                ' a new object, not the instance passed in.
                m_sAufschlag = New FixedString(m_sAufschlag.Length, value)
            End Set
        End Property
#End Region

#Region "eGriffsitz"
        ''' <summary>
        ''' eGriffsitz is a Single stored alongside the text sGriffsitz. The two are set separately,
        ''' and nothing in this class keeps them in agreement.
        ''' </summary>
        Public Property eGriffsitz() As Single
            Get
                Return m_eGriffsitz
            End Get
            Set(ByVal value As Single)
                m_eGriffsitz = value
            End Set
        End Property
#End Region

#Region "sGriffsitz"
        Public Property sGriffsitz() As FixedString
            Get
                Return m_sGriffsitz
            End Get
            Set(ByVal value As FixedString)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' The width of 6 from the declaration is kept regardless of the incoming value's
                ' length, and sPivotmass below follows the same pattern with its own width of 6.
                m_sGriffsitz = New FixedString(m_sGriffsitz.Length, value)
            End Set
        End Property
#End Region

#Region "sPivotmass"
        Public Property sPivotmass() As FixedString
            Get
                Return m_sPivotmass
            End Get
            Set(ByVal value As FixedString)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sPivotmass = New FixedString(m_sPivotmass.Length, value)
            End Set
        End Property
#End Region

#Region "iFehlerBes"
        Public Property iFehlerBes() As Short
            Get
                Return m_iFehlerBes
            End Get
            Set(ByVal value As Short)
                m_iFehlerBes = value
            End Set
        End Property
#End Region

#Region "iStVar"
        Public Property iStVar() As Short()
            Get
                Return m_iStVar
            End Get
            Set(ByVal value As Short())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' Exactly five Shorts are accepted, matching the array created by Short(4) at
                ' declaration.
                If m_iStVar.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_iStVar, value.Length)
            End Set
        End Property
#End Region

#Region "yGriffSichtbar"
        ''' <summary>
        ''' yGriffSichtbar and yGriffStulpSichtbar have independent setters. The dependency
        ''' described in the field comments, where yGriffStulpSichtbar matters when yGriffSichtbar
        ''' is 0, is not enforced here, and neither Byte is limited to 0 or 1.
        ''' </summary>
        Public Property yGriffSichtbar() As Byte
            Get
                Return m_yGriffSichtbar
            End Get
            Set(ByVal value As Byte)
                m_yGriffSichtbar = value
            End Set
        End Property
#End Region

#Region "yGriffStulpSichtbar"
        Public Property yGriffStulpSichtbar() As Byte
            Get
                Return m_yGriffStulpSichtbar
            End Get
            Set(ByVal value As Byte)
                m_yGriffStulpSichtbar = value
            End Set
        End Property
#End Region

#Region "sMV"
        Public Property sMV() As FixedStringCollection
            Get
                Return m_sMV
            End Get
            Set(ByVal value As FixedStringCollection)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' Unlike the other reference-typed properties, this setter stores the passed
                ' FixedStringCollection itself. The record and the caller then share one
                ' collection, and its shape is whatever the caller built rather than the one from
                ' the declaration.
                m_sMV = value
            End Set
        End Property
#End Region

#Region "sGriffLage"
        Public Property sGriffLage() As Char
            Get
                Return m_sGriffLage
            End Get
            Set(ByVal value As Char)
                m_sGriffLage = value
            End Set
        End Property
#End Region

#Region "sBesBlob"
        Public Property sBesBlob() As String
            Get
                Return m_sBesBlob
            End Get
            Set(ByVal value As String)
                ' The string properties reject Nothing but accept String.Empty, which is also
                ' their initial value, so these members are never Nothing.
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sBesBlob = value
            End Set
        End Property
#End Region

#Region "sGriffsitzErf"
        Public Property sGriffsitzErf() As String
            Get
                Return m_sGriffsitzErf
            End Get
            Set(ByVal value As String)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sGriffsitzErf = value
            End Set
        End Property
#End Region

#Region "bVollblatt"
        ''' <summary>
        ''' bVollblatt and bVollblattRahmen are separate flags, both False by default, and setting
        ''' one does not change the other.
        ''' </summary>
        Public Property bVollblatt() As Boolean
            Get
                Return m_bVollblatt
            End Get
            Set(ByVal value As Boolean)
                m_bVollblatt = value
            End Set
        End Property
#End Region

#Region "bVollblattRahmen"
        Public Property bVollblattRahmen() As Boolean
            Get
                Return m_bVollblattRahmen
            End Get
            Set(ByVal value As Boolean)
                m_bVollblattRahmen = value
            End Set
        End Property
#End Region

#Region "tVollblatt"
        Public Property tVollblatt() As VollblattAnsicht()
            Get
                Return m_tVollblatt
            End Get
            Set(ByVal value As VollblattAnsicht())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' tVollblatt needs exactly two entries. Array.Copy copies what each element holds,
                ' a reference for a class or the value for a structure, so whether the entries are
                ' shared with the caller depends on how VollblattAnsicht is declared.
                If m_tVollblatt.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_tVollblatt, value.Length)
            End Set
        End Property
#End Region

#Region "iAnsichtK3T"
        Public Property iAnsichtK3T() As Short
            Get
                Return m_iAnsichtK3T
            End Get
            Set(ByVal value As Short)
                m_iAnsichtK3T = value
            End Set
        End Property
#End Region

#Region "eBesGewichtR"
        Public Property eBesGewichtR() As Single
            Get
                Return m_eBesGewichtR
            End Get
            Set(ByVal value As Single)
                m_eBesGewichtR = value
            End Set
        End Property
#End Region

#Region "eBesGewichtF"
        Public Property eBesGewichtF() As Single
            Get
                Return m_eBesGewichtF
            End Get
            Set(ByVal value As Single)
                m_eBesGewichtF = value
            End Set
        End Property
#End Region

#Region "bBesUmrissGespiegelt"
        Public Property bBesUmrissGespiegelt() As Boolean
            Get
                Return m_bBesUmrissGespiegelt
            End Get
            Set(ByVal value As Boolean)
                m_bBesUmrissGespiegelt = value
            End Set
        End Property
#End Region

#Region "iBesKonTyp"
        Public Property iBesKonTyp() As Short
            Get
                Return m_iBesKonTyp
            End Get
            Set(ByVal value As Short)
                m_iBesKonTyp = value
            End Set
        End Property
#End Region

#Region "eBesQmPanel"
        Public Property eBesQmPanel() As Single()
            Get
                Return m_eBesQmPanel
            End Get
            Set(ByVal value As Single())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' eBesQmPanel takes exactly two Singles, matching Single(1) in the declaration,
                ' and any other length throws before copying.
                If m_eBesQmPanel.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_eBesQmPanel, value.Length)
            End Set
        End Property
#End Region

#Region "bBesVolFlgAuswerten"
        Public Property bBesVolFlgAuswerten() As Boolean
            Get
                Return m_bBesVolFlgAuswerten
            End Get
            Set(ByVal value As Boolean)
                m_bBesVolFlgAuswerten = value
            End Set
        End Property
#End Region

#Region "bGriffAussenStricheln"
        Public Property bGriffAussenStricheln() As Boolean
            Get
                Return m_bGriffAussenStricheln
            End Get
            Set(ByVal value As Boolean)
                m_bGriffAussenStricheln = value
            End Set
        End Property
#End Region

#End Region

#Region "Class Methods"
        Public Overloads Function Clone() As Tfeldupdate Implements ISimpleCloneable(Of Tfeldupdate).Clone
            ' The new instance's constructor has already created and initialised every array, so
            ' the steps below only fill them and never replace a destination array.
            Dim ergebnis As New Tfeldupdate

            ' The Char, Short, Byte, Single and Boolean members are value types, so they are
            ' copied outright through their setters.
            ergebnis.kzstulp = Me.kzstulp
            ergebnis.ebene = Me.ebene
            ergebnis.rang = Me.rang
            ergebnis.webvon = Me.webvon
            ergebnis.webbis = Me.webbis
            ergebnis.sebvon = Me.sebvon
            ergebnis.sebbis = Me.sebbis
            ergebnis.etptr = Me.etptr
            ergebnis.ptptr = Me.ptptr
            ergebnis.iPrfCon = Me.iPrfCon
            ' Array.Copy with the source length works because both instances were built with the
            ' same declared sizes, 3 in the case of sysptr. The elements are primitives, so the
            ' copied arrays are independent of the source.
            Array.Copy(Me.sysptr, ergebnis.sysptr, Me.sysptr.Length)
            Array.Copy(Me.anzsch, ergebnis.anzsch, Me.anzsch.Length)
            Array.Copy(Me.fuptr, ergebnis.fuptr, Me.fuptr.Length)
            ergebnis.bptr = Me.bptr
            ergebnis.iAnzBesEinParam = Me.iAnzBesEinParam
            ergebnis.iBesEinParam = Me.iBesEinParam
            ergebnis.iAnzBesParam = Me.iAnzBesParam
            ergebnis.iBesParam = Me.iBesParam
            ergebnis.iLaufSpur = Me.iLaufSpur
            ergebnis.iNrER = Me.iNrER
            ergebnis.yWoER = Me.yWoER
            Array.Copy(Me.sIdNr, ergebnis.sIdNr, Me.sIdNr.Length)
            Array.Copy(Me.sIdWo, ergebnis.sIdWo, Me.sIdWo.Length)
            ergebnis.sModusAuf = Me.sModusAuf
            ' The FixedString clones also pass through the setters, which wrap each one in a new
            ' FixedString at the target field's width.
            ergebnis.sAufschlag = Me.sAufschlag.Clone
            ergebnis.eGriffsitz = Me.eGriffsitz
            ergebnis.sGriffsitz = Me.sGriffsitz.Clone
            ergebnis.sPivotmass = Me.sPivotmass.Clone
            ergebnis.iFehlerBes = Me.iFehlerBes
            Array.Copy(Me.iStVar, ergebnis.iStVar, Me.iStVar.Length)
            ergebnis.yGriffSichtbar = Me.yGriffSichtbar
            ergebnis.yGriffStulpSichtbar = Me.yGriffStulpSichtbar
            ' sMV is the one member that becomes exactly the object produced by the clone call,
            ' because its setter stores the reference without rebuilding it.
            ergebnis.sMV = Me.sMV.Clone
            ergebnis.sGriffLage = Me.sGriffLage
            ' .NET strings are immutable, so sharing the same string reference between the
            ' original and the copy still leaves them independent.
            ergebnis.sBesBlob = Me.sBesBlob
            ergebnis.sGriffsitzErf = Me.sGriffsitzErf
            ergebnis.bVollblatt = Me.bVollblatt
            ergebnis.bVollblattRahmen = Me.bVollblattRahmen
            ' tVollblatt's entries go through Utility.Clone, while the primitive arrays use
            ' Array.Copy.
            Utility.Clone(Me.tVollblatt, ergebnis.tVollblatt)
            ergebnis.iAnsichtK3T = Me.iAnsichtK3T
            ergebnis.eBesGewichtR = Me.eBesGewichtR
            ergebnis.eBesGewichtF = Me.eBesGewichtF
            ergebnis.bBesUmrissGespiegelt = Me.bBesUmrissGespiegelt
            ergebnis.iBesKonTyp = Me.iBesKonTyp
            Array.Copy(Me.eBesQmPanel, ergebnis.eBesQmPanel, Me.eBesQmPanel.Length)
            ergebnis.bBesVolFlgAuswerten = Me.bBesVolFlgAuswerten
            ergebnis.bGriffAussenStricheln = Me.bGriffAussenStricheln
            Return ergebnis
        End Function
#End Region

    End Class
End Namespace
