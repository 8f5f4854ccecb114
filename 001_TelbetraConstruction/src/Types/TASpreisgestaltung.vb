Namespace Types
''' <summary>
'''  TAS für Preisgestaltungen
'''  (auch für Abwicklung!)
''' </summary>
Public NotInheritable Class TASpreisgestaltung
	Implements ISimpleCloneable(Of TASpreisgestaltung)

#Region " Variable Deklaration "

	''' <summary>
	''' None of the numeric setters check range or unit. Any value is stored as given.
	''' </summary>
	Private m_dPreis As Double
	Private m_eMinAbwickl As Single
	Private m_eMinLg As Single
	Private m_eZusBisLg As Single
	Private m_eZusBisLgProz As Single
	Private m_eZusBisQm As Single
	Private m_eZusBisQmProz As Single
	Private m_iAbwicklFl As Short
	Private m_iPreisbasis As Short
	Private m_sBez As String = String.Empty

#End Region

#Region " Property Deklaration "

	''' <summary>
	'''  Preis ( dPreis DM oder %Wert etc )
	''' </summary>
	Public Property dPreis As Double
		Get
			Return Me.m_dPreis
		End Get
		Set(ByVal value As Double)
			Me.m_dPreis = value
		End Set
	End Property

	Public Property eMinAbwickl As Single
		Get
			Return Me.m_eMinAbwickl
		End Get
		Set(ByVal value As Single)
			Me.m_eMinAbwickl = value
		End Set
	End Property

	Public Property eMinLg As Single
		Get
			Return Me.m_eMinLg
		End Get
		Set(ByVal value As Single)
			Me.m_eMinLg = value
		End Set
	End Property

	''' <summary>
	'''  Zusatzpreis bis zur hier angegeben TOTAL-länge (eZusBisL;Zusatzpreis bis länge)
	'''	Wenn ein Preis pro lfdm berechnet wird
	''' </summary>
	Public Property eZusBisLg As Single
		Get
			Return Me.m_eZusBisLg
		End Get
		Set(ByVal value As Single)
			Me.m_eZusBisLg = value
		End Set
	End Property

	''' <summary>
	'''  Zusatzpreis bis zur hierangeg.Länge in %
	'''	Wenn ein Zusatz pro lfdm mit Prozentanteil kalkuliert wird
	''' </summary>
	Public Property eZusBisLgProz As Single
		Get
			Return Me.m_eZusBisLgProz
		End Get
		Set(ByVal value As Single)
			Me.m_eZusBisLgProz = value
		End Set
	End Property

	''' <summary>
	'''  Zusatzpreis bis zur hier angegeb.QUADRATmeterfläche
	'''	Wenn ein Preis pro Fläche in qm berechnet wird
	''' </summary>
	Public Property eZusBisQm As Single
		Get
			Return Me.m_eZusBisQm
		End Get
		Set(ByVal value As Single)
			Me.m_eZusBisQm = value
		End Set
	End Property

	''' <summary>
	'''  Zusatzpreis bis zur hier angegeb.QM.fläche in %
	'''	Wenn ein Zusatz pro Fläche in qm und Prozentanteil kalkuliert wird
	''' </summary>
	Public Property eZusBisQmProz As Single
		Get
			Return Me.m_eZusBisQmProz
		End Get
		Set(ByVal value As Single)
			Me.m_eZusBisQmProz = value
		End Set
	End Property

	''' <summary>
	'''  Abwickl.Fläche in qm; bei o wird nicht ausgewertet
	'''	kleine Fläche (&lt;eZusBisQm)
	'''	#muss kleinste Fläche vorne stehen
	''' </summary>
	Public Property iAbwicklFl As Short
		Get
			Return Me.m_iAbwicklFl
		End Get
		Set(ByVal value As Short)
			' Any Short is accepted. Per the summary, 0 means not evaluated, and keeping the
			' smallest area first is up to whoever fills the list.
			Me.m_iAbwicklFl = value
		End Set
	End Property

	''' <summary>
	'''  Art der Preisbasis ( 1 pro lfm, 2 pro qm, 3 pro qm + Prozentanteil usw siehe Dok)
	''' </summary>
	Public Property iPreisbasis As Short
		Get
			Return Me.m_iPreisbasis
		End Get
		Set(ByVal value As Short)
			' Any Short is stored. The codes 1, 2 and 3 from the summary are not checked here.
			Me.m_iPreisbasis = value
		End Set
	End Property

	''' <summary>
	'''  Preis-Bezeichnung z.B. kleine abwicklung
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

#End Region

#Region " Implementations "

	Public Function Clone() As TASpreisgestaltung Implements ISimpleCloneable(Of TASpreisgestaltung).Clone
		' All fields are values or immutable strings. sBez cannot be Nothing, so its setter does
		' not throw.
		Return New TASpreisgestaltung() _
		  With {.dPreis = Me.dPreis,
			.eMinAbwickl = Me.eMinAbwickl,
			.eMinLg = Me.eMinLg,
			.eZusBisLg = Me.eZusBisLg,
			.eZusBisLgProz = Me.eZusBisLgProz,
			.eZusBisQm = Me.eZusBisQm,
			.eZusBisQmProz = Me.eZusBisQmProz,
			.iAbwicklFl = Me.iAbwicklFl,
			.iPreisbasis = Me.iPreisbasis,
			.sBez = Me.sBez}
	End Function

#End Region

End Class
End Namespace
