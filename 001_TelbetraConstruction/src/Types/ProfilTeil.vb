' Holds one record of fixed-size values (a character, a short, three shorts, three echtkoord
' entries and a 3×3×3 grid of singles) and can make an independent copy of itself. The array
' fields are allocated once and never replaced. The array setters copy into them, so the lengths
' stay fixed for the life of the object.
Namespace Types

	Public NotInheritable Class ProfilTeil
		Implements ISimpleCloneable(Of ProfilTeil)

#Region "Fields"

		Private m_sKz As Char
		Private m_iStdPtr As Short
		Private m_iPnr(2) As Short
		Private m_tKoord(2) As echtkoord
		Private m_eNormkoord(2, 2, 2) As Single

#End Region

#Region "Constructors"

		''' <summary>
		''' The Initialize calls go through the property getters. Those getters hand back the field
		''' arrays themselves, so the calls act on the stored arrays.
		''' </summary>
		Sub New()
			Utility.Initialize(iPnr, CShort(0))
			Utility.Initialize(tKoord)
			Utility.Initialize(eNormkoord, 0.0F)
		End Sub

#End Region

#Region "Properties"

		Public Property sKz() As Char
			Get
				Return m_sKz
			End Get
			Set(ByVal Value As Char)
				m_sKz = Value
			End Set
		End Property

		Public Property iStdPtr() As Short
			Get
				Return m_iStdPtr
			End Get
			Set(ByVal Value As Short)
				m_iStdPtr = Value
			End Set
		End Property

		''' <summary>
		''' The array getters return the live arrays, so a caller that writes into a returned array
		''' changes this object directly.
		''' </summary>
		Public Property iPnr() As Short()
			Get
				Return m_iPnr
			End Get
			Set(ByVal Value As Short())
				If Value Is Nothing Then Throw New ArgumentNullException("value")
				If m_iPnr.Length <> Value.Length Then Throw New ArgumentOutOfRangeException("value")
				Array.Copy(Value, m_iPnr, Value.Length)
			End Set
		End Property

		Public Property tKoord() As echtkoord()
			Get
				Return m_tKoord
			End Get
			Set(ByVal Value As echtkoord())
				If Value Is Nothing Then Throw New ArgumentNullException("value")
				If m_tKoord.Length <> Value.Length Then Throw New ArgumentOutOfRangeException("value")
				Array.Copy(Value, m_tKoord, Value.Length)
			End Set
		End Property

		Public Property eNormkoord() As Single(,,)
			Get
				Return m_eNormkoord
			End Get
			Set(ByVal Value As Single(,,))
				If Value Is Nothing Then Throw New ArgumentNullException("value")
				' Only the total count is checked, which is 27 elements for the 3×3×3 grid. An
				' array of the same rank and 27 elements but a different shape passes this test
				' and is copied in row-major order.
				If m_eNormkoord.Length <> Value.Length Then Throw New ArgumentOutOfRangeException("value")
				Array.Copy(Value, m_eNormkoord, Value.Length)
			End Set
		End Property

#End Region

#Region "ISimpleCloneable Members"

		Public Function Clone() As ProfilTeil Implements ISimpleCloneable(Of ProfilTeil).Clone
			Dim other As New ProfilTeil()
			other.sKz = Me.sKz
			other.iStdPtr = Me.iStdPtr
			' Copying into the clone's own arrays, rather than assigning them, keeps the copy's
			' storage separate from this object's.
			Array.Copy(Me.iPnr, other.iPnr, Me.iPnr.Length)
			Utility.Clone(Me.tKoord, other.tKoord)
			Array.Copy(Me.eNormkoord, other.eNormkoord, Me.eNormkoord.Length)
			Return other
		End Function

#End Region

	End Class

End Namespace
