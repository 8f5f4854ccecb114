' Holds two mutable record types that keep their data in private fields behind properties, and
' each can produce a copy of itself through Clone. TKSglasleiste mixes Single, Short, Byte and
' String scalars with a three-element Single array, a two-element String array and a FixedString.
' TKSglasleisteFormel is built mostly from three-element arrays plus four scalars. Both
' constructors pass each array to Utility.Initialize with a zero or String.Empty default. Array
' setters never replace the stored array: they require a non-null value of identical length and
' copy its elements in, so each instance keeps the arrays it was created with.
#Region "Imports"

Option Explicit On
Option Infer Off
Option Strict On

#End Region

Namespace Types

	''' <summary>
	''' Scalar properties store and return values unchanged; only the String, FixedString and array
	''' properties check their input. The arrays are sized by their declarations, so their lengths
	''' never change.
	''' </summary>
	Public NotInheritable Class TKSglasleiste
		Implements ISimpleCloneable(Of TKSglasleiste)

		Private m_eBreite As Single

		Private m_eBrI As Single

		Private m_eDicke As Single

		Private m_eTechAbw As Single

		Private m_eMechAbw As Single

		''' <summary>
		''' Upper bound 2 gives three elements; the field is never reassigned after construction.
		''' </summary>
		Private m_eTechMechAbw(2) As Single

		Private m_eKgLfm As Single

		Private m_eEinstGlasDicht As Single

		Private m_eKorrGlasL As Single

		Private m_eKorrGlas As Single

		Private m_eDiffBreite As Single

		Private m_iOptiKalk As Short

		Private m_iPtrGewKl As Short

		Private m_iPtrFormel As Short

		Private m_iPtrAusf As Short

		Private m_iZptr As Short

		Private m_iZanz As Short

		Private m_iTptr As Short

		Private m_iTanz As Short

		Private m_iTypNr As Short

		Private m_yFarbKz As Byte

		Private m_yVerw As Byte

		Private m_sFormelKz As String = String.Empty

		''' <summary>
		''' Created by passing 3 to the FixedString constructor; the sKennung setter reuses this
		''' instance's Length when it builds a replacement.
		''' </summary>
		Private m_sKennung As Global.Telbetra.Construction.Text.FixedString = New Global.Telbetra.Construction.Text.FixedString(3)

		Private m_sKbez As String = String.Empty

		Private m_sBez As String = String.Empty

		Private m_sOnline As String = String.Empty

		Private m_sSkizze As String = String.Empty

		Private m_sBestellkode As String = String.Empty

		Private m_sEankode As String = String.Empty

		''' <summary>
		''' Upper bound 1 gives two elements.
		''' </summary>
		Private m_sDruckText(1) As String

		''' <summary>
		''' The properties return the backing fields, so Initialize works on the same arrays that
		''' the setters later copy into.
		''' </summary>
		Public Sub New()

			Utility.Initialize(Of Single)(eTechMechAbw, 0.0F)
			Utility.Initialize(Of String)(sDruckText, String.Empty)

		End Sub

		Public Property eBreite As Single
			Get
				Return m_eBreite
			End Get
			Set(value As Single)
				m_eBreite = value
			End Set
		End Property

		Public Property eBrI As Single
			Get
				Return m_eBrI
			End Get
			Set(value As Single)
				m_eBrI = value
			End Set
		End Property

		Public Property eDicke As Single
			Get
				Return m_eDicke
			End Get
			Set(value As Single)
				m_eDicke = value
			End Set
		End Property

		Public Property eTechAbw As Single
			Get
				Return m_eTechAbw
			End Get
			Set(value As Single)
				m_eTechAbw = value
			End Set
		End Property

		Public Property eMechAbw As Single
			Get
				Return m_eMechAbw
			End Get
			Set(value As Single)
				m_eMechAbw = value
			End Set
		End Property

		''' <summary>
		''' The getter hands out the backing array itself, so a caller who writes to an element
		''' changes this object directly and skips the setter's checks. The setter copies element by
		''' element; for example, passing a two-element array throws ArgumentOutOfRangeException
		''' because the stored array has three.
		''' </summary>
		Public Property eTechMechAbw As Single()
			Get
				Return m_eTechMechAbw
			End Get
			Set(value As Single())
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				If m_eTechMechAbw.Length <> value.Length Then
					Throw New ArgumentOutOfRangeException("value")
				End If
				Array.Copy(value, m_eTechMechAbw, value.Length)
			End Set
		End Property

		Public Property eKgLfm As Single
			Get
				Return m_eKgLfm
			End Get
			Set(value As Single)
				m_eKgLfm = value
			End Set
		End Property

		Public Property eEinstGlasDicht As Single
			Get
				Return m_eEinstGlasDicht
			End Get
			Set(value As Single)
				m_eEinstGlasDicht = value
			End Set
		End Property

		Public Property eKorrGlasL As Single
			Get
				Return m_eKorrGlasL
			End Get
			Set(value As Single)
				m_eKorrGlasL = value
			End Set
		End Property

		Public Property eKorrGlas As Single
			Get
				Return m_eKorrGlas
			End Get
			Set(value As Single)
				m_eKorrGlas = value
			End Set
		End Property

		Public Property eDiffBreite As Single
			Get
				Return m_eDiffBreite
			End Get
			Set(value As Single)
				m_eDiffBreite = value
			End Set
		End Property

		Public Property iOptiKalk As Short
			Get
				Return m_iOptiKalk
			End Get
			Set(value As Short)
				m_iOptiKalk = value
			End Set
		End Property

		Public Property iPtrGewKl As Short
			Get
				Return m_iPtrGewKl
			End Get
			Set(value As Short)
				m_iPtrGewKl = value
			End Set
		End Property

		Public Property iPtrFormel As Short
			Get
				Return m_iPtrFormel
			End Get
			Set(value As Short)
				m_iPtrFormel = value
			End Set
		End Property

		Public Property iPtrAusf As Short
			Get
				Return m_iPtrAusf
			End Get
			Set(value As Short)
				m_iPtrAusf = value
			End Set
		End Property

		Public Property iZptr As Short
			Get
				Return m_iZptr
			End Get
			Set(value As Short)
				m_iZptr = value
			End Set
		End Property

		Public Property iZanz As Short
			Get
				Return m_iZanz
			End Get
			Set(value As Short)
				m_iZanz = value
			End Set
		End Property

		Public Property iTptr As Short
			Get
				Return m_iTptr
			End Get
			Set(value As Short)
				m_iTptr = value
			End Set
		End Property

		Public Property iTanz As Short
			Get
				Return m_iTanz
			End Get
			Set(value As Short)
				m_iTanz = value
			End Set
		End Property

		Public Property iTypNr As Short
			Get
				Return m_iTypNr
			End Get
			Set(value As Short)
				m_iTypNr = value
			End Set
		End Property

		Public Property yFarbKz As Byte
			Get
				Return m_yFarbKz
			End Get
			Set(value As Byte)
				m_yFarbKz = value
			End Set
		End Property

		Public Property yVerw As Byte
			Get
				Return m_yVerw
			End Get
			Set(value As Byte)
				m_yVerw = value
			End Set
		End Property

		''' <summary>
		''' Like the other String properties here, this rejects Nothing, so the field stays non-null
		''' from its String.Empty start onward; an empty string is accepted.
		''' </summary>
		Public Property sFormelKz As String
			Get
				Return m_sFormelKz
			End Get
			Set(value As String)
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				m_sFormelKz = value
			End Set
		End Property

		Public Property sKennung As Global.Telbetra.Construction.Text.FixedString
			Get
				Return m_sKennung
			End Get
			Set(value As Global.Telbetra.Construction.Text.FixedString)
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				' Builds a new FixedString from the current field's Length and the given value
				' instead of storing the caller's instance, so the length set at construction is
				' handed on to each replacement.
				m_sKennung = New Global.Telbetra.Construction.Text.FixedString(m_sKennung.Length, value)
			End Set
		End Property

		Public Property sKbez As String
			Get
				Return m_sKbez
			End Get
			Set(value As String)
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				m_sKbez = value
			End Set
		End Property

		Public Property sBez As String
			Get
				Return m_sBez
			End Get
			Set(value As String)
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				m_sBez = value
			End Set
		End Property

		Public Property sOnline As String
			Get
				Return m_sOnline
			End Get
			Set(value As String)
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				m_sOnline = value
			End Set
		End Property

		Public Property sSkizze As String
			Get
				Return m_sSkizze
			End Get
			Set(value As String)
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				m_sSkizze = value
			End Set
		End Property

		Public Property sBestellkode As String
			Get
				Return m_sBestellkode
			End Get
			Set(value As String)
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				m_sBestellkode = value
			End Set
		End Property

		Public Property sEankode As String
			Get
				Return m_sEankode
			End Get
			Set(value As String)
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				m_sEankode = value
			End Set
		End Property

		''' <summary>
		''' Same contract as eTechMechAbw: the value must be non-null with exactly two elements, and
		''' its contents are copied into the existing array.
		''' </summary>
		Public Property sDruckText As String()
			Get
				Return m_sDruckText
			End Get
			Set(value As String())
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				If m_sDruckText.Length <> value.Length Then
					Throw New ArgumentOutOfRangeException("value")
				End If
				Array.Copy(value, m_sDruckText, value.Length)
			End Set
		End Property

		''' <summary>
		''' Starting from a new instance means its constructor has already created and initialised
		''' the target arrays. Scalars are then copied through the setters, and Strings can be
		''' shared because they are immutable.
		''' </summary>
		Public Function Clone() As TKSglasleiste Implements ISimpleCloneable(Of TKSglasleiste).Clone

			Dim value As TKSglasleiste = New TKSglasleiste
			value.eBreite = eBreite
			value.eBrI = eBrI
			value.eDicke = eDicke
			value.eTechAbw = eTechAbw
			value.eMechAbw = eMechAbw
			' Copies into the clone's own array, reached through its getter, so the two instances
			' do not share element storage.
			Array.Copy(eTechMechAbw, value.eTechMechAbw, eTechMechAbw.Length)
			value.eKgLfm = eKgLfm
			value.eEinstGlasDicht = eEinstGlasDicht
			value.eKorrGlasL = eKorrGlasL
			value.eKorrGlas = eKorrGlas
			value.eDiffBreite = eDiffBreite
			value.iOptiKalk = iOptiKalk
			value.iPtrGewKl = iPtrGewKl
			value.iPtrFormel = iPtrFormel
			value.iPtrAusf = iPtrAusf
			value.iZptr = iZptr
			value.iZanz = iZanz
			value.iTptr = iTptr
			value.iTanz = iTanz
			value.iTypNr = iTypNr
			value.yFarbKz = yFarbKz
			value.yVerw = yVerw
			value.sFormelKz = sFormelKz
			' The FixedString is cloned first, and the setter then wraps that clone in another
			' FixedString of the target's Length.
			value.sKennung = sKennung.Clone
			value.sKbez = sKbez
			value.sBez = sBez
			value.sOnline = sOnline
			value.sSkizze = sSkizze
			value.sBestellkode = sBestellkode
			value.sEankode = sEankode
			Utility.Clone(sDruckText, value.sDruckText)
			Return value

		End Function

	End Class

	''' <summary>
	''' Mutable record built mostly from fixed-size arrays, with four scalars alongside them.
	''' </summary>
	Public NotInheritable Class TKSglasleisteFormel
		Implements ISimpleCloneable(Of TKSglasleisteFormel)

		''' <summary>
		''' Upper bound 2 gives three elements; m_eZugabeFaktor, m_eZugabeFix, m_eAbLg, m_sOnline
		''' and m_sAnschluss are declared with the same size.
		''' </summary>
		Private m_eKorrMass(2) As Single

		Private m_eZugabeFaktor(2) As Single

		Private m_eZugabeFix(2) As Single

		Private m_eAbLg(2) As Single

		Private m_iKz As Short

		Private m_iEckePtr As Short

		Private m_iPtrFormel As Short

		Private m_yFormel As Byte

		Private m_sOnline(2) As String

		Private m_sAnschluss(2) As String

		''' <summary>
		''' Each of the six arrays gets its default through Utility.Initialize: zero for the Single
		''' arrays and String.Empty for the String arrays.
		''' </summary>
		Public Sub New()

			Utility.Initialize(Of Single)(eKorrMass, 0.0F)
			Utility.Initialize(Of Single)(eZugabeFaktor, 0.0F)
			Utility.Initialize(Of Single)(eZugabeFix, 0.0F)
			Utility.Initialize(Of Single)(eAbLg, 0.0F)
			Utility.Initialize(Of String)(sOnline, String.Empty)
			Utility.Initialize(Of String)(sAnschluss, String.Empty)

		End Sub

		''' <summary>
		''' Every array property in this class follows one contract. Nothing raises
		''' ArgumentNullException, and a length other than three raises ArgumentOutOfRangeException.
		''' Otherwise the elements are copied into the array created at construction, which the
		''' getter returns by reference.
		''' </summary>
		Public Property eKorrMass As Single()
			Get
				Return m_eKorrMass
			End Get
			Set(value As Single())
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				If m_eKorrMass.Length <> value.Length Then
					Throw New ArgumentOutOfRangeException("value")
				End If
				Array.Copy(value, m_eKorrMass, value.Length)
			End Set
		End Property

		Public Property eZugabeFaktor As Single()
			Get
				Return m_eZugabeFaktor
			End Get
			Set(value As Single())
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				If m_eZugabeFaktor.Length <> value.Length Then
					Throw New ArgumentOutOfRangeException("value")
				End If
				Array.Copy(value, m_eZugabeFaktor, value.Length)
			End Set
		End Property

		Public Property eZugabeFix As Single()
			Get
				Return m_eZugabeFix
			End Get
			Set(value As Single())
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				If m_eZugabeFix.Length <> value.Length Then
					Throw New ArgumentOutOfRangeException("value")
				End If
				Array.Copy(value, m_eZugabeFix, value.Length)
			End Set
		End Property

		Public Property eAbLg As Single()
			Get
				Return m_eAbLg
			End Get
			Set(value As Single())
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				If m_eAbLg.Length <> value.Length Then
					Throw New ArgumentOutOfRangeException("value")
				End If
				Array.Copy(value, m_eAbLg, value.Length)
			End Set
		End Property

		Public Property iKz As Short
			Get
				Return m_iKz
			End Get
			Set(value As Short)
				m_iKz = value
			End Set
		End Property

		Public Property iEckePtr As Short
			Get
				Return m_iEckePtr
			End Get
			Set(value As Short)
				m_iEckePtr = value
			End Set
		End Property

		Public Property iPtrFormel As Short
			Get
				Return m_iPtrFormel
			End Get
			Set(value As Short)
				m_iPtrFormel = value
			End Set
		End Property

		Public Property yFormel As Byte
			Get
				Return m_yFormel
			End Get
			Set(value As Byte)
				m_yFormel = value
			End Set
		End Property

		Public Property sOnline As String()
			Get
				Return m_sOnline
			End Get
			Set(value As String())
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				If m_sOnline.Length <> value.Length Then
					Throw New ArgumentOutOfRangeException("value")
				End If
				Array.Copy(value, m_sOnline, value.Length)
			End Set
		End Property

		Public Property sAnschluss As String()
			Get
				Return m_sAnschluss
			End Get
			Set(value As String())
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				If m_sAnschluss.Length <> value.Length Then
					Throw New ArgumentOutOfRangeException("value")
				End If
				Array.Copy(value, m_sAnschluss, value.Length)
			End Set
		End Property

		''' <summary>
		''' Array.Copy writes straight into the arrays of the newly built instance. The String
		''' arrays go through Utility.Clone, with the clone's array as the target.
		''' </summary>
		Public Function Clone() As TKSglasleisteFormel Implements ISimpleCloneable(Of TKSglasleisteFormel).Clone

			Dim value As TKSglasleisteFormel = New TKSglasleisteFormel
			Array.Copy(eKorrMass, value.eKorrMass, eKorrMass.Length)
			Array.Copy(eZugabeFaktor, value.eZugabeFaktor, eZugabeFaktor.Length)
			Array.Copy(eZugabeFix, value.eZugabeFix, eZugabeFix.Length)
			Array.Copy(eAbLg, value.eAbLg, eAbLg.Length)
			value.iKz = iKz
			value.iEckePtr = iEckePtr
			value.iPtrFormel = iPtrFormel
			value.yFormel = yFormel
			Utility.Clone(sOnline, value.sOnline)
			Utility.Clone(sAnschluss, value.sAnschluss)
			Return value

		End Function

	End Class

End Namespace
