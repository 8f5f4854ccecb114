Imports Telbetra.Construction.Text

Namespace Types
''' <summary>
'''  TAS für Rollprofile
'''	(Konstruktor im Gateway = erst Initialize()-Aufruf nötig !)
''' </summary>
Public NotInheritable Class TASrollprofil
	Implements ISimpleCloneable(Of TASrollprofil)

#Region " Variable Deklaration "

	Private m_eBreite As Single
	Private m_eBrI As Single
	Private m_eDicke As Single
	Private m_eTechAbw As Single
	Private m_eMechAbw As Single
	''' <summary>
	''' Three deviation values, indexes 0 to 2. The array is created once and afterwards only its
	''' contents change.
	''' </summary>
	Private m_eTechMechAbw As Single() = New Single(0 To 3 - 1) {}
	Private m_eKgLfm As Single
	Private m_eNippelmass As Single
	Private m_eNutbreite As Single
	Private m_eNuttiefe As Single
	Private m_eEinstZusatz As Single
	Private m_iOptiKalk As Short
	Private m_iPtrGewKl As Short
	Private m_iPtrAusf As Short
	Private m_iZptr As Short 'Pointer auf den ersten Profil-Zusatz
	Private m_iZanz As Short 'Anzahl der für dieses Profil gültigen Zusätze
	Private m_iTptr As Short
	Private m_iTanz As Short
	Private m_iTypNr As Short

	Private m_yFarbKz As Byte
	Private m_yVerw As Byte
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
	''' <summary>
	''' Two print texts, indexes 0 and 1.
	''' </summary>
	Private m_sDruckText As String() = New String(0 To 2 - 1) {}

#End Region

#Region " Konstruktoren "

	Public Sub New()

		' Field initializers run before this line, so both arrays already have their fixed
		' lengths.
		Utility.Initialize(Me.eTechMechAbw, CSng(0))
		Utility.Initialize(Me.sDruckText, String.Empty)

	End Sub

#End Region

#Region " Auto-Properties "

	''' <summary>
	'''  Brutto-Breite (netto + abzug beschlagaussparung)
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
	'''  Breite innen 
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
	'''  technisch definierte Abweichung von eBreite
	''' </summary>
	Public Property eTechAbw As Single
		Get
			Return Me.m_eTechAbw
		End Get
		Set(ByVal value As Single)
			Me.m_eTechAbw = value
		End Set
	End Property

	''' <summary>
	'''  mechanisch definierte Abweichung von eBreite MAX 15
	''' </summary>
	Public Property eMechAbw As Single
		Get
			Return Me.m_eMechAbw
		End Get
		Set(ByVal value As Single)
			Me.m_eMechAbw = value
		End Set
	End Property

	''' <summary>
	'''  alle technisch und mechanischen Abweichungen z/.B siehe Dok-Dataset 5.1
	''' </summary>
	Public Property eTechMechAbw As Single()
		Get
			' Returns the live array. Element writes through this getter bypass the setter's null
			' and length checks.
			Return Me.m_eTechMechAbw
		End Get
		Set(value As Single())
			If value Is Nothing Then Throw New ArgumentNullException("value")
			' Exactly three values are required. Any other length throws instead of resizing the
			' field.
			If Me.m_eTechMechAbw.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")

			' Copies into the existing array, so the caller keeps its own array.
			Array.Copy(value, Me.m_eTechMechAbw, value.Length)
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
	'''  Nippelmäß
	''' </summary>
	Public Property eNippelmass As Single
		Get
			Return Me.m_eNippelmass
		End Get
		Set(ByVal value As Single)
			Me.m_eNippelmass = value
		End Set
	End Property

	''' <summary>
	'''  Nutbreite
	''' </summary>
	Public Property eNutbreite As Single
		Get
			Return Me.m_eNutbreite
		End Get
		Set(ByVal value As Single)
			Me.m_eNutbreite = value
		End Set
	End Property

	''' <summary>
	'''  nuttiefe
	''' </summary>
	Public Property eNuttiefe As Single
		Get
			Return Me.m_eNuttiefe
		End Get
		Set(ByVal value As Single)
			Me.m_eNuttiefe = value
		End Set
	End Property

	''' <summary>
	'''  Einstandabzug z.B. einstandsmäß
	''' </summary>
	Public Property eEinstZusatz As Single
		Get
			Return Me.m_eEinstZusatz
		End Get
		Set(ByVal value As Single)
			Me.m_eEinstZusatz = value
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
	'''  Nicht Profil bezogene Ausfertigungstexte,sind zwar Profil bezogen
	'''	Kommen aber aus der Palette, Z.b. 525=Stufensystem  526=Weisskleber etc. 
	'''	siehe Dok DataType 7.2 darf 0 sein
	''' </summary>
	Public Property iPtrAusf As Short
		Get
			Return Me.m_iPtrAusf
		End Get
		Set(ByVal value As Short)
			Me.m_iPtrAusf = value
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
			' Together with iZptr, this count describes a block of Zusätze. The class stores both
			' values but never checks them against each other.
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
	'''  Anzahl Beschicht.PartCodes für dieses Profil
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
	'''  Gruppentyp Nummer (GruppenText Kürzel am Gr.Rahmen)
	'''	siehe DataTypes 4 
	'''	Bereits beim PH Schreiben 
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
	'''  schreinerfarbenzuschlag
	'''	0=keine, 1=nur Innenfarben, 2=Alles
	''' </summary>
	Public Property yFarbKz As Byte
		Get
			Return Me.m_yFarbKz
		End Get
		Set(ByVal value As Byte)
			' Values other than 0, 1 and 2 are stored as given.
			Me.m_yFarbKz = value
		End Set
	End Property

	''' <summary>
	'''  soll das Profil verwendet werden?0/N o=N =Ja
	'''	P-modus =Ja alle Profile mit 0 o- 
	''' </summary>
	Public Property yVerw As Byte
		Get
			Return Me.m_yVerw
		End Get
		Set(ByVal value As Byte)
			' Any Byte is accepted. The setter does not reduce it to the two states from the
			' summary.
			Me.m_yVerw = value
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
	'''	char1=> Typ, char2=> Bereich char3=>Art
	'''	char4= ???
	'''	char5= 0 darf da stehen 1= relevant bei online-firmen, um eigene profile 
	'''	2 =Bereich aufgeteilt (z.b. im Min Griffbereich)
	'''	zuordnen zu können, oder um 0 1 2 z.b. eigene Bestellämter zu 
	'''	erkennen. Dokument DataTypes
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
	'''  AusfTextOn  |  o ohne
	'''  dAusfTextOn  |  o ohne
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
	'''  Bestellkode  |  o ohne
	'''  sMwstText    |
	'''  nur für online-firmen, um eigene profile!? s.o.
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
	'''  Druck-Texte für dieses Profil, die diesem Formular übergeben werden sollen
	'''	meist Ausf.Titel-Texte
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

			Array.Copy(value, Me.m_sDruckText, value.Length)
		End Set
	End Property

#End Region

#Region " Implementations "

	Public Function Clone() As TASrollprofil Implements ISimpleCloneable(Of TASrollprofil).Clone
		' A new record already has its own arrays and its own FixedString, so the copy fills those
		' instead of sharing this record's.
		Dim oTas As New TASrollprofil()

		oTas.eBreite = eBreite												' Brutto-Breite (netto + abzug beschlagaussparung)
		oTas.eBrI = eBrI													' Breite innen 
		oTas.eDicke = eDicke												' Dicke Profil
		oTas.eTechAbw = eTechAbw											' technisch definierte Abweichung von eBreite
		oTas.eMechAbw = eMechAbw											' mechanisch definierte Abweichung von eBreite MAX 15
		' Copies the three values into the copy's own array.
		Array.Copy(eTechMechAbw, oTas.eTechMechAbw, eTechMechAbw.Length)	' alle technisch und mechanischen Abweichungen z/.B siehe Dok-Dataset 5.1
		oTas.eKgLfm = eKgLfm												' Kilogramm je lfdm
		oTas.eNippelmass = eNippelmass										' Nippelmäß
		oTas.eNutbreite = eNutbreite										' Nutbreite
		oTas.eNuttiefe = eNuttiefe											' nuttiefe
		oTas.eEinstZusatz = eEinstZusatz									' Einstandabzug z.B. einstandsmäß
		oTas.iOptiKalk = iOptiKalk											' Optimierungs-Kalk(z/.B. kann nur nachträglich 5 lang bestellt werden, oder nur länge 1000)
		oTas.iPtrGewKl = iPtrGewKl											' Pointer auf Preisgruppe
		oTas.iPtrAusf = iPtrAusf											' Nicht Profil bezogene Ausfertigungstexte,sind zwar Profil bezogen
		oTas.iZptr = iZptr													' Pointer auf den ersten Zusatz 
		oTas.iZanz = iZanz													' Anzahl der für dieses Profil gültigen Zusätze
		oTas.iTptr = iTptr													' (Textpointer) Farbe
		oTas.iTanz = iTanz													' (Textanzahl) Farbe max. 255
		oTas.iTypNr = iTypNr												' Gruppentyp Nummer (GruppenText Kürzel am Gr.Rahmen)

		oTas.yFarbKz = yFarbKz												' schreinerfarbenzuschlag
		oTas.yVerw = yVerw													' soll das Profil verwendet werden?0/N o=N =Ja
		oTas.yEinheit = yEinheit											' Stück 1 Laufende Meter 2 usw(davon einheit kannabhängige preis abgeleitet)
		' The FixedString is cloned first and then wrapped again by the setter, so the copy holds
		' an instance of its own.
		oTas.sKennung = sKennung.Clone()									' Kennung Typ o=profil 1=stange 2= zubehör
		oTas.sKbez = sKbez													' Kurzbezeichnung
		oTas.sBez = sBez													' Bezeichnung long
		oTas.sOnline = sOnline												'  AusfTextOn  |  o ohne
		oTas.sBestellkode = sBestellkode									'  Bestellkode  |  o ohne   sMwstText    |
		oTas.sEankode = sEankode											'  char 13   eankode (scanbereich)
		' Fills the copy's own two-element array rather than handing over this record's array.
		Utility.Clone(sDruckText, oTas.sDruckText)							' Druck-Texte für dieses Profil, die diesem Formular übergeben werden sollen

		Return oTas
	End Function

#End Region

End Class
End Namespace
