Imports Telbetra.Construction.Text

Namespace Types
''' <summary>
'''  TAS Profildatei (Verbinder)
'''
''' (ACHTUNG: Lagerdaten MÜSSEN pro Mandant !!! gepflegt werden!!)
''' LagerdatenÜbersicht nur als Hilfsfile bei phön-uc etc-Aufruf
''' </summary>
Public NotInheritable Class TASverbinderprofil
	Implements ISimpleCloneable(Of TASverbinderprofil)

#Region " Variable Deklaration "

	''' <summary>
	''' Three stock lengths, indexes 0 to 2, allocated once. Afterwards only their values change.
	''' </summary>
	Private m_eLgStange As Single() = New Single(0 To 3 - 1) {}
	Private m_eBreite As Single
	Private m_eBrI As Single
	Private m_eDicke As Single
	Private m_eLg As Single 'Länge 0=Stangen Länge  1=1.Liefer Länge  2=2.Liefer Länge  3=3.Liefer Länge
	Private m_eKgLfm As Single
	Private m_eAusfPreis As Single
	Private m_eAusfRabatt As Single
	Private m_eAusfVerschn As Single
	Private m_iAusfTechKenn As Short
	Private m_iOptiKalkAusf As Short
	Private m_iOptiKalk As Short
	Private m_bSetAuswertung As Boolean
	Private m_iPtrGewKl As Short
	Private m_iZptr As Short 'Pointer auf den ersten Profil-Zusatz
	Private m_iZanz As Short 'Anzahl der für dieses Profil gültigen Zusätze
	Private m_iTptr As Short
	Private m_iTanz As Short
	Private m_iAnzLg As Short
	Private m_iPtrLg As Short
	Private m_iTypNr As Short

	Private m_yEinheit As Byte
	''' <summary>
	''' The length of 3 is set here. The setter keeps this length for every value assigned later.
	''' </summary>
	Private m_sKennung As New FixedString(3)
	Private m_sKbez As String = String.Empty
	Private m_sBez As String = String.Empty
	Private m_sOnline As String = String.Empty
	Private m_sBestellkode As String = String.Empty
	Private m_sEankode As String = String.Empty
	Private m_sAusfGrp As String = String.Empty
	Private m_sAusfOnline As String = String.Empty
	Private m_sPrGrp As String = String.Empty
	Private m_sPrGrpPrf As String = String.Empty
	Private m_sRabattGrp As String = String.Empty
	Private m_sAusfBestellkode As String = String.Empty
	''' <summary>
	''' Two print texts, indexes 0 and 1.
	''' </summary>
	Private m_sDruckText As String() = New String(0 To 2 - 1) {}

#End Region

#Region " Konstruktoren "

	Public Sub New()

		' Field initializers run before this line, so both arrays already have their fixed
		' lengths.
		Utility.Initialize(Me.eLgStange, CSng(0))
		Utility.Initialize(Me.sDruckText, String.Empty)

	End Sub

#End Region

#Region " Property Deklaration "

	Public Property eLgStange As Single()
		Get
			' Returns the live array. Element writes through this getter bypass the setter's null
			' and length checks.
			Return Me.m_eLgStange
		End Get
		Set(value As Single())
			If value Is Nothing Then Throw New ArgumentNullException("value")
			' Exactly three values are required. Any other length throws instead of resizing the
			' field.
			If Me.m_eLgStange.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")

			' Copies into the existing array, so the caller keeps its own array.
			Array.Copy(value, Me.m_eLgStange, value.Length)
		End Set
	End Property

	''' <summary>
	'''  Breite (soll 0 sein bei Verb., hier wird die Breite der VARIANTE aufgeführt)
	''' </summary>
	Public Property eBreite As Single
		Get
			Return Me.m_eBreite
		End Get
		Set(ByVal value As Single)
			Me.m_eBreite = value
		End Set
	End Property

	''' <summary>
	'''  Breite innere Nut
	''' </summary>
	Public Property eBrI As Single
		Get
			Return Me.m_eBrI
		End Get
		Set(ByVal value As Single)
			Me.m_eBrI = value
		End Set
	End Property

	''' <summary>
	'''  Dicke Profil
	''' </summary>
	Public Property eDicke As Single
		Get
			Return Me.m_eDicke
		End Get
		Set(ByVal value As Single)
			Me.m_eDicke = value
		End Set
	End Property

	''' <summary>
	'''  Länge
	'''	von err 0-4
	'''	siehe Dok DatasType 5.2
	'''	0=Stangenlänge
	'''	1= 1.Liefer Länge
	'''	2= 2.Liefer Länge
	'''	3= 3.Liefer Länge
	'''	--> die Länge ist von der dataset err abhängig, die aufsteigend aufgerufen wird von
	'''	suchprofil procedure
	''' </summary>
	Public Property eLg As Single
		Get
			Return Me.m_eLg
		End Get
		Set(ByVal value As Single)
			' A single value. Which of the listed lengths it holds is decided by the caller, and
			' the record keeps no index for it.
			Me.m_eLg = value
		End Set
	End Property

	''' <summary>
	'''  Kilogramm je lfdm
	''' </summary>
	Public Property eKgLfm As Single
		Get
			Return Me.m_eKgLfm
		End Get
		Set(ByVal value As Single)
			Me.m_eKgLfm = value
		End Set
	End Property

	''' <summary>
	'''  Ausfertigungs-Preis in DM
	''' </summary>
	Public Property eAusfPreis As Single
		Get
			Return Me.m_eAusfPreis
		End Get
		Set(ByVal value As Single)
			Me.m_eAusfPreis = value
		End Set
	End Property

	''' <summary>
	'''  Ausfertigung Rabatt
	''' </summary>
	Public Property eAusfRabatt As Single
		Get
			Return Me.m_eAusfRabatt
		End Get
		Set(ByVal value As Single)
			Me.m_eAusfRabatt = value
		End Set
	End Property

	''' <summary>
	'''  Ausfertigung Verschnitt
	''' </summary>
	Public Property eAusfVerschn As Single
		Get
			Return Me.m_eAusfVerschn
		End Get
		Set(ByVal value As Single)
			Me.m_eAusfVerschn = value
		End Set
	End Property

	''' <summary>
	'''  Ausfertigung technische Kennung  00=normal , Binär-Abfrage für andere
	'''	0000 0000 0000 0000 (0x0000 0000)
	'''	| +-------------------- Bit 0  =  0->normal
	'''	| |           +-------- Bit 17 =  0->kein Bohrlochauszug
	'''	| |            + ------ Bit 18 =  1-> Profil künftig nicht mehr verwendbar ?????
	'''	| |            | +----- Bit 20 =  1->Profil-Endprodukt z.B. für Jalousien-Programm ??
	'''	| |            | | +--- Bit 22 =  1->Profil ist eine Applikationsreferenz
	'''	| |  |         | | |+-- Bit 23 =  1->Profil kann als Applikation/Oberfläche-Darstellung 
	'''	| |            | | ||         in der Artikel-Tabelle nicht benutzt werden
	'''	| |            |  |||
	''' </summary>
	Public Property iAusfTechKenn As Short
		Get
			Return Me.m_iAusfTechKenn
		End Get
		Set(ByVal value As Short)
			' Any Short is stored as it stands. The setter tests no bits.
			Me.m_iAusfTechKenn = value
		End Set
	End Property

	''' <summary>
	'''  Optimierungs-Kalk Ausf  (Bez.t.Verb.)
	''' </summary>
	Public Property iOptiKalkAusf As Short
		Get
			Return Me.m_iOptiKalkAusf
		End Get
		Set(ByVal value As Short)
			Me.m_iOptiKalkAusf = value
		End Set
	End Property

	''' <summary>
	'''  Optimierungs-Kalk(z/.B. kann nur nachträglich 5 lang bestellt werden, oder nur länge 1000)
	'''	Bez.t.Verbinder
	''' </summary>
	Public Property iOptiKalk As Short
		Get
			Return Me.m_iOptiKalk
		End Get
		Set(ByVal value As Short)
			Me.m_iOptiKalk = value
		End Set
	End Property

	''' <summary>
	'''  Bei =T wurde eine weitere Aufwertung in AufWeite selgefunden
	''' </summary>
	Public Property bSetAuswertung As Boolean
		Get
			Return Me.m_bSetAuswertung
		End Get
		Set(ByVal value As Boolean)
			Me.m_bSetAuswertung = value
		End Set
	End Property

	''' <summary>
	'''  Pointer auf Preisgruppe
	''' </summary>
	Public Property iPtrGewKl As Short
		Get
			Return Me.m_iPtrGewKl
		End Get
		Set(ByVal value As Short)
			Me.m_iPtrGewKl = value
		End Set
	End Property

	''' <summary>
	'''  Pointer auf den ersten Zusatz 
	''' </summary>
	Public Property iZptr As Short
		Get
			Return Me.m_iZptr
		End Get
		Set(ByVal value As Short)
			Me.m_iZptr = value
		End Set
	End Property

	''' <summary>
	'''  Anzahl der für dieses Profil gültigen Zusätze
	''' </summary>
	Public Property iZanz As Short
		Get
			Return Me.m_iZanz
		End Get
		Set(ByVal value As Short)
			Me.m_iZanz = value
		End Set
	End Property

	''' <summary>
	'''  (Textpointer) Farbe
	''' </summary>
	Public Property iTptr As Short
		Get
			Return Me.m_iTptr
		End Get
		Set(ByVal value As Short)
			Me.m_iTptr = value
		End Set
	End Property

	''' <summary>
	'''  (Textanzahl) Farbe max. 255
	''' </summary>
	Public Property iTanz As Short
		Get
			Return Me.m_iTanz
		End Get
		Set(ByVal value As Short)
			' Stored as a Short without a check against the limit of 255 from the summary.
			Me.m_iTanz = value
		End Set
	End Property

	''' <summary>
	'''  Anzahl Lagerlängen
	''' </summary>
	Public Property iAnzLg As Short
		Get
			Return Me.m_iAnzLg
		End Get
		Set(ByVal value As Short)
			' Not tied to the three-element eLgStange. A count above three is stored as given.
			Me.m_iAnzLg = value
		End Set
	End Property

	''' <summary>
	'''  Pointer auf sKuerz
	''' </summary>
	Public Property iPtrLg As Short
		Get
			Return Me.m_iPtrLg
		End Get
		Set(ByVal value As Short)
			' Stored only as an index. This record neither resolves the target nor checks its
			' range.
			Me.m_iPtrLg = value
		End Set
	End Property

	''' <summary>
	'''  Gruppentyp Nummer (GruppenText Kürzel am Gr.Rahmen)
	'''	siehe DataTypes 4 
	''' </summary>
	Public Property iTypNr As Short
		Get
			Return Me.m_iTypNr
		End Get
		Set(ByVal value As Short)
			Me.m_iTypNr = value
		End Set
	End Property

	''' <summary>
	'''  Stück 1 Laufende Meter 2 usw(davon einheit kannabhängige preis abgeleitet)
	'''	-> siehe Dok Dataset4
	'''	(EINHEIT-Error)  :
	'''	1 = Stück
	'''	2 = laufende meter
	'''	3 = quadratmeter
	'''	4 = Viertelstab
	'''	5 = Einheit 1000 stück
	''' </summary>
	Public Property yEinheit As Byte
		Get
			Return Me.m_yEinheit
		End Get
		Set(ByVal value As Byte)
			' Any Byte is accepted. Codes outside 1 to 5 are not rejected here.
			Me.m_yEinheit = value
		End Set
	End Property

	''' <summary>
	'''  Kennung Typ o=profil 1=stange 2= zubehör 
	'''	char1=>Typ  (P=Profil, S=Stange, Z=Zubehör)
	'''	char2=>Bereich    (unterschiedliche Mandanten kannst dich benutzen, so dass jeder
	'''	ein eigenes Profilmaterialspektrum aufbauen kann. Diese Setzen sich innerhalb
	'''	eines Zahlenblocks fort, die einzelnen Varianten zugeordnet werden können).
	'''  Wenn 0 im char 2 dann Infos im selben Suchblock, Sonst Suche in anderem Block.
	''' </summary>
	Public Property sKennung As FixedString
		Get
			Return Me.m_sKennung
		End Get
		Set(ByVal value As FixedString)
			If value Is Nothing Then Throw New ArgumentNullException("value")

			' Builds a new FixedString with the length of the current field, which is 3. The
			' caller's instance itself is never stored.
			Me.m_sKennung = New FixedString(m_sKennung.Length, value)
		End Set
	End Property

	''' <summary>
	'''  Kurzbezeichnung
	''' </summary>
	Public Property sKbez As String
		Get
			Return Me.m_sKbez
		End Get
		Set(ByVal value As String)
			If value Is Nothing Then Throw New ArgumentNullException("value")
			Me.m_sKbez = value
		End Set
	End Property

	''' <summary>
	'''  Bezeichnung long
	''' </summary>
	Public Property sBez As String
		Get
			Return Me.m_sBez
		End Get
		Set(ByVal value As String)
			If value Is Nothing Then Throw New ArgumentNullException("value")
			Me.m_sBez = value
		End Set
	End Property

	''' <summary>
	'''  Wird für den Export bestimmt, to online firm
	'''  AusfTextOn  |  o ohne
	'''  dAusfTextOn |  o ohne
	'''	dAusfText  |  ohne sprich >4
	''' </summary>
	Public Property sOnline As String
		Get
			Return Me.m_sOnline
		End Get
		Set(ByVal value As String)
			If value Is Nothing Then Throw New ArgumentNullException("value")
			Me.m_sOnline = value
		End Set
	End Property

	''' <summary>
	'''  Bestellkode +o ohne
	'''  sMwstText   +
	'''  nur für online-firmen, um eigene profile ???
	''' </summary>
	Public Property sBestellkode As String
		Get
			Return Me.m_sBestellkode
		End Get
		Set(ByVal value As String)
			If value Is Nothing Then Throw New ArgumentNullException("value")
			Me.m_sBestellkode = value
		End Set
	End Property

	''' <summary>
	'''  char 13   eankode (scanbereich)
	'''	nur für online-firmen, um eigene profile !?
	''' </summary>
	Public Property sEankode As String
		Get
			Return Me.m_sEankode
		End Get
		Set(ByVal value As String)
			If value Is Nothing Then Throw New ArgumentNullException("value")
			Me.m_sEankode = value
		End Set
	End Property

	''' <summary>
	'''  Zur Indizierung der sProfText-Tabelle
	'''  der Ausfertigung dieses Profils
	''' </summary>
	Public Property sAusfGrp As String
		Get
			Return Me.m_sAusfGrp
		End Get
		Set(ByVal value As String)
			If value Is Nothing Then Throw New ArgumentNullException("value")
			Me.m_sAusfGrp = value
		End Set
	End Property

	''' <summary>
	'''  AusfTextOn |  o ohne
	'''  dAusfTextOn |  o ohne
	'''  eAusfText...
	'''	Dieses Feld bleibt leer(is $ für expo data )
	'''	da Dieser Begriff nur Beim Exportieren auftritt
	'''	Online-Text alt -> neu mit phönsatz bearbeiten
	''' </summary>
	Public Property sAusfOnline As String
		Get
			Return Me.m_sAusfOnline
		End Get
		Set(ByVal value As String)
			If value Is Nothing Then Throw New ArgumentNullException("value")
			' Empty is both the start value and an accepted value, so a record that is never given
			' an export text keeps String.Empty.
			Me.m_sAusfOnline = value
		End Set
	End Property

	''' <summary>
	'''  Preisgruppe randl, 1...n
	''' </summary>
	Public Property sPrGrp As String
		Get
			Return Me.m_sPrGrp
		End Get
		Set(ByVal value As String)
			If value Is Nothing Then Throw New ArgumentNullException("value")
			Me.m_sPrGrp = value
		End Set
	End Property

	''' <summary>
	'''  Preisgruppe des Profils, da mehrere preisgruppen möglich sind (Qualität randl           änge)
	''' </summary>
	Public Property sPrGrpPrf As String
		Get
			Return Me.m_sPrGrpPrf
		End Get
		Set(ByVal value As String)
			If value Is Nothing Then Throw New ArgumentNullException("value")
			Me.m_sPrGrpPrf = value
		End Set
	End Property

	''' <summary>
	'''  Rabatt-Gruppen Kürzel
	''' </summary>
	Public Property sRabattGrp As String
		Get
			Return Me.m_sRabattGrp
		End Get
		Set(ByVal value As String)
			If value Is Nothing Then Throw New ArgumentNullException("value")
			Me.m_sRabattGrp = value
		End Set
	End Property

	''' <summary>
	'''  Z.B. 00000282
	''' </summary>
	Public Property sAusfBestellkode As String
		Get
			Return Me.m_sAusfBestellkode
		End Get
		Set(ByVal value As String)
			If value Is Nothing Then Throw New ArgumentNullException("value")
			Me.m_sAusfBestellkode = value
		End Set
	End Property

	''' <summary>
	'''  Druckt-Texte für dieses Profil, die diesem Formular übergeben werden sollen 
	'''  z.B.Phön-Stückliste
	'''  meist Ausf.Titel-Texte
	''' </summary>
	Public Property sDruckText As String()
		Get
			' Returns the live two-element array. Element writes through this getter are not
			' checked.
			Return Me.m_sDruckText
		End Get
		Set(value As String())
			If value Is Nothing Then Throw New ArgumentNullException("value")
			' Exactly two texts are required. Any other length throws.
			If Me.m_sDruckText.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")

			' Copies into the existing array, so the caller keeps its own array.
			Array.Copy(value, Me.m_sDruckText, value.Length)
		End Set
	End Property

#End Region

#Region " Implementations "

	Public Function Clone() As TASverbinderprofil Implements ISimpleCloneable(Of TASverbinderprofil).Clone
		' A new record already has its own arrays and its own FixedString, so the copy fills those
		' instead of sharing this record's.
		Dim oTas As New TASverbinderprofil()

		' Copies the three stock lengths into the copy's own array.
		Array.Copy(Me.eLgStange, oTas.eLgStange, Me.eLgStange.Length)
		oTas.eBreite = eBreite												' Breite (soll 0 sein bei Verb., hier wird die Breite der VARIANTE aufgeführt)
		oTas.eBrI = eBrI													' Breite innere Nut
		oTas.eDicke = eDicke												' Dicke Profil
		oTas.eLg = eLg														' Länge  von err 0-4 siehe Dok DatasType 5.2 ->>  1= 1.Liefer Länge usw-  die Länge ist von der dataset err abhängig
		oTas.eKgLfm = eKgLfm												' Kilogramm je lfdm
		oTas.eAusfPreis = eAusfPreis										' Ausfertigungs-Preis in DM
		oTas.eAusfRabatt = eAusfRabatt										' Ausfertigung Rabatt
		oTas.eAusfVerschn = eAusfVerschn									' Ausfertigung Verschnitt
		oTas.iAusfTechKenn = iAusfTechKenn									' Ausfertigung technische Kennung  00=normal , Binär-Abfrage für andere
		oTas.iOptiKalkAusf = iOptiKalkAusf									' Optimierungs-Kalk Ausf  (Bez.t.Verb.)
		oTas.iOptiKalk = iOptiKalk											' Optimierungs-Kalk(z/.B. kann nur nachträglich 5 lang bestellt werden, oder nur länge 1000)
		oTas.bSetAuswertung = bSetAuswertung								' Bei =T wurde eine weitere Aufwertung in AufWeite selgefunden
		oTas.iPtrGewKl = iPtrGewKl											' Pointer auf Preisgruppe
		oTas.iZptr = iZptr													' Pointer auf den ersten Zusatz 
		oTas.iZanz = iZanz													' Anzahl der für dieses Profil gültigen Zusätze
		oTas.iTptr = iTptr													' (Textpointer) Farbe
		oTas.iTanz = iTanz													' (Textanzahl) Farbe max. 255
		oTas.iAnzLg = iAnzLg												' Anzahl Lagerlängen
		oTas.iPtrLg = iPtrLg												' Pointer auf sKuerz
		oTas.iTypNr = iTypNr												' Gruppentyp Nummer (GruppenText Kürzel am Gr.Rahmen)

		oTas.yEinheit = yEinheit											' Stück 1 Laufende Meter 2 usw(davon einheit kannabhängige preis abgeleitet)
		' The FixedString is cloned first and then wrapped again by the setter, so the copy holds
		' an instance of its own.
		oTas.sKennung = sKennung.Clone()									' Kennung Typ o=profil 1=stange 2= zubehör 
		oTas.sKbez = sKbez													' Kurzbezeichnung
		oTas.sBez = sBez													' Bezeichnung long
		oTas.sOnline = sOnline												' Wird Für den Export Bestimmt, to online firm
		oTas.sBestellkode = sBestellkode									' Bestellkode +o ohne   sMwstText   +
		oTas.sEankode = sEankode											' char 13   eankode (scanbereich)
		oTas.sAusfGrp = sAusfGrp											' Ausfertigung der Gruppe 
		oTas.sAusfOnline = sAusfOnline										' AusfTextOn |  o ohne  dAusfTextOn |  o ohne   eAusfText...
		oTas.sPrGrp = sPrGrp												' Preisgruppe randl, 1...n
		oTas.sPrGrpPrf = sPrGrpPrf											' Preisgruppe randl in der das Profil liegt
		oTas.sRabattGrp = sRabattGrp
		oTas.sAusfBestellkode = sAusfBestellkode							' Z.B. 00000282
		' Fills the copy's own two-element array rather than handing over this record's array.
		Utility.Clone(Me.sDruckText, oTas.sDruckText)						' Druck-Texte für dieses Profil, die diesem Formular übergeben werden sollen

		Return oTas
	End Function

#End Region

End Class
End Namespace
