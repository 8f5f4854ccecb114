Namespace Types
''' <summary>
'''  TAS für Verbindungstypen
'''	index =iVerwPtr
'''  (Konstruktor im Gateway = erst Initialize()-Aufruf nötig !)
''' </summary>
Public NotInheritable Class TASverbinder
	Implements ISimpleCloneable(Of TASverbinder)

#Region " Variable Deklaration "

	Private m_iGehrung As Short
	Private m_sKbez As String = String.Empty
	Private m_sLangBez As String = String.Empty 'Die Varianten-Bezeichnung 
	Private m_sOnline As String = String.Empty

#End Region

#Region " Property Deklaration "

	''' <summary>
	'''  Gehrung ja/nein
	''' </summary>
	Public Property iGehrung As Short
		Get
			Return Me.m_iGehrung
		End Get
		Set(ByVal value As Short)
			' Any Short is stored. The yes/no meaning is not reduced to two values here.
			Me.m_iGehrung = value
		End Set
	End Property

	''' <summary>
	'''  19 Zeichen-'Namen' der Verbinder-Variante, inkl. dem Gehrungs-Kz!
	''' </summary>
	Public Property sKbez As String
		Get
			Return Me.m_sKbez
		End Get
		Set(ByVal value As String)
			' The 19 characters from the summary are not checked. Any string other than Nothing is
			' accepted, including an empty one.
			If value Is Nothing Then Throw New ArgumentNullException("value")
			Me.m_sKbez = value
		End Set
	End Property

	''' <summary>
	'''  Die Varianten-Bezeichnung 
	''' </summary>
	Public Property sLangBez As String
		Get
			Return Me.m_sLangBez
		End Get
		Set(ByVal value As String)
			If value Is Nothing Then Throw New ArgumentNullException("value")
			Me.m_sLangBez = value
		End Set
	End Property

	''' <summary>
	'''  Bisher reserviert
	'''	ist hier o oder  $ wird für den Export bestimmt to online firm
	''' </summary>
	Public Property sOnline As String
		Get
			Return Me.m_sOnline
		End Get
		Set(ByVal value As String)
			If value Is Nothing Then Throw New ArgumentNullException("value")
			' The o or $ markers from the summary are not enforced. Any string other than Nothing
			' is stored.
			Me.m_sOnline = value
		End Set
	End Property

#End Region

#Region " Implementations "

	Public Function Clone() As TASverbinder Implements ISimpleCloneable(Of TASverbinder).Clone
		' One Short and three immutable strings, so the copy shares nothing that can change.
		Return New TASverbinder() _
		  With {.iGehrung = Me.iGehrung,
			.sKbez = Me.sKbez,
			.sLangBez = Me.sLangBez,
			.sOnline = Me.sOnline}
	End Function

#End Region

End Class
End Namespace
