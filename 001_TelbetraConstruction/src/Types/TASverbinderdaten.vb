Namespace Types
''' <summary>
'''  Verbinderdaten
''' </summary>
Public NotInheritable Class TASverbinderdaten
	Implements ISimpleCloneable(Of TASverbinderdaten)

#Region " Variable Deklaration "

	Private m_eWinkelVon As Single
	Private m_eWinkelBis As Single
	Private m_eLaenge As Single
	Private m_iPtrVerb As Short
	Private m_iLage As Short
	Private m_sFormel As String = String.Empty
	Private m_sOnline As String = String.Empty

#End Region

#Region " Property Deklaration "

	''' <summary>
	'''  Bereich von Winkel 
	''' </summary>
	Public Property eWinkelVon As Single
		Get
			Return Me.m_eWinkelVon
		End Get
		Set(ByVal value As Single)
			' No check ties eWinkelVon to eWinkelBis. A reversed range is stored as given.
			Me.m_eWinkelVon = value
		End Set
	End Property

	''' <summary>
	'''  Bereich bis Winkel 
	''' </summary>
	Public Property eWinkelBis As Single
		Get
			Return Me.m_eWinkelBis
		End Get
		Set(ByVal value As Single)
			Me.m_eWinkelBis = value
		End Set
	End Property

	''' <summary>
	'''  Abzug Verbinderstangenlänge (TCGA)
	''' </summary>
	Public Property eLaenge As Single
		Get
			Return Me.m_eLaenge
		End Get
		Set(ByVal value As Single)
			Me.m_eLaenge = value
		End Set
	End Property

	''' <summary>
	'''  Verbinderzeiger auf TblVerbinder Index in VarVerbinder (kleinste laenge vorn)
	''' </summary>
	Public Property iPtrVerb As Short
		Get
			Return Me.m_iPtrVerb
		End Get
		Set(ByVal value As Short)
			' Stored only as an index. The smallest-length-first order of the target table is not
			' checked here.
			Me.m_iPtrVerb = value
		End Set
	End Property

	''' <summary>
	'''  Lage 0=oben  1=unten   2=links   3=rechts
	''' </summary>
	Public Property iLage As Short
		Get
			Return Me.m_iLage
		End Get
		Set(ByVal value As Short)
			' Any Short is stored. Only 0 to 3 carry the meanings listed above.
			Me.m_iLage = value
		End Set
	End Property

	''' <summary>
	'''  ???  15- 107+110        
	'''  oder 108+109+112+..
	'''  Bei Phoenix nur VVEART=08 bei VVA 15109 
	'''  d.h. bei Verb.=pos15.. gibt es genau ein Teil immer 
	'''  also Pos 109 112=bei self oder 108 bei Metall 
	''' </summary>
	Public Property sFormel As String
		Get
			Return Me.m_sFormel
		End Get
		Set(ByVal value As String)
			If value Is Nothing Then Throw New ArgumentNullException("value")
			' The formula text is stored as given. Any string other than Nothing is accepted,
			' including an empty one.
			Me.m_sFormel = value
		End Set
	End Property

	''' <summary>
	'''  ist hier o oder? $  wird für expoert bestimmt to online firm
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

#End Region

#Region " Implementations "

	Public Function Clone() As TASverbinderdaten Implements ISimpleCloneable(Of TASverbinderdaten).Clone
		' Values and immutable strings only, so this is a full copy.
		Return New TASverbinderdaten() _
		  With {.eWinkelVon = Me.eWinkelVon,
			.eWinkelBis = Me.eWinkelBis,
			.eLaenge = Me.eLaenge,
			.iPtrVerb = Me.iPtrVerb,
			.iLage = Me.iLage,
			.sFormel = Me.sFormel,
			.sOnline = Me.sOnline}
	End Function

#End Region

End Class
End Namespace
