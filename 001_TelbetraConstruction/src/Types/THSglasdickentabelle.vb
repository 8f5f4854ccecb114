' Holds one record of nine numeric or flag values and two text values behind plain get/set
' properties. Clone produces an independent copy, so a caller can change a record without touching
' the original. No property depends on another and no call order is needed. The one rule the class
' enforces is that its two String properties can never hold Nothing.
Namespace Types
	Public NotInheritable Class THSglasdickentabelle
		Implements ISimpleCloneable(Of THSglasdickentabelle)

#Region "Felder"

		Private m_eGlasDicke As Single
		Private m_eFalzTiefe As Single
		Private m_eKorrMass As Single
		Private m_eZugabeHobel As Single
		Private m_eZugabeEndprofil As Single
		Private m_bFalzTiefeFormel As Boolean
		Private m_iOpDicke As Int16
		Private m_iAuswahlMass As Int16
		Private m_iPgmNr As Int16
		''' <summary>
		''' This field and m_sFalzTiefe start as String.Empty, and their setters reject Nothing, so
		''' both string properties always return a non-null value, even on a fresh instance.
		''' </summary>
		Private m_sSkizze As String = String.Empty
		Private m_sFalzTiefe As String = String.Empty

#End Region

#Region "Eigenschaften"

		Public Property eGlasDicke() As Single
			Get
				Return m_eGlasDicke
			End Get
			Set(ByVal value As Single)
				m_eGlasDicke = value
			End Set
		End Property

		Public Property eFalzTiefe() As Single
			Get
				Return m_eFalzTiefe
			End Get
			Set(ByVal value As Single)
				m_eFalzTiefe = value
			End Set
		End Property

		Public Property eKorrMass() As Single
			Get
				Return m_eKorrMass
			End Get
			Set(ByVal value As Single)
				m_eKorrMass = value
			End Set
		End Property

		Public Property eZugabeHobel() As Single
			Get
				Return m_eZugabeHobel
			End Get
			Set(ByVal value As Single)
				m_eZugabeHobel = value
			End Set
		End Property

		Public Property eZugabeEndprofil() As Single
			Get
				Return m_eZugabeEndprofil
			End Get
			Set(ByVal value As Single)
				m_eZugabeEndprofil = value
			End Set
		End Property

		Public Property bFalzTiefeFormel() As Boolean
			Get
				Return m_bFalzTiefeFormel
			End Get
			Set(ByVal value As Boolean)
				m_bFalzTiefeFormel = value
			End Set
		End Property

		Public Property iOpDicke() As Int16
			Get
				Return m_iOpDicke
			End Get
			Set(ByVal value As Int16)
				m_iOpDicke = value
			End Set
		End Property

		Public Property iAuswahlMass() As Int16
			Get
				Return m_iAuswahlMass
			End Get
			Set(ByVal value As Int16)
				m_iAuswahlMass = value
			End Set
		End Property

		Public Property iPgmNr() As Int16
			Get
				Return m_iPgmNr
			End Get
			Set(ByVal value As Int16)
				m_iPgmNr = value
			End Set
		End Property

		Public Property sSkizze() As String
			Get
				Return m_sSkizze
			End Get
			Set(ByVal value As String)
				' Throws instead of storing Nothing, and the previous value stays in place when
				' the exception is raised.
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				m_sSkizze = value
			End Set
		End Property

		Public Property sFalzTiefe() As String
			Get
				Return m_sFalzTiefe
			End Get
			Set(ByVal value As String)
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				m_sFalzTiefe = value
			End Set
		End Property

#End Region

#Region "Methoden"

		''' <summary>
		''' Builds the copy through the public setters rather than the fields. The numbers and the
		''' flag are value types and strings are immutable, so later changes to either object never
		''' show up in the other.
		''' </summary>
		Public Function Clone() As THSglasdickentabelle Implements ISimpleCloneable(Of THSglasdickentabelle).Clone
			Dim result As New THSglasdickentabelle

			result.eGlasDicke = eGlasDicke
			result.eFalzTiefe = eFalzTiefe
			result.eKorrMass = eKorrMass
			result.eZugabeHobel = eZugabeHobel
			result.eZugabeEndprofil = eZugabeEndprofil
			result.bFalzTiefeFormel = bFalzTiefeFormel
			result.iOpDicke = iOpDicke
			result.iAuswahlMass = iAuswahlMass
			result.iPgmNr = iPgmNr
			' Cannot raise the setter's ArgumentNullException, because sSkizze on the source is
			' never Nothing.
			result.sSkizze = sSkizze
			result.sFalzTiefe = sFalzTiefe

			Return result
		End Function

#End Region

	End Class
End Namespace
