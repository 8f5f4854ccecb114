Namespace Types
''' <summary>
'''  TAS für Preisgruppen
'''	recordlength max. (65/12)*255=1202 Element-Anzahl max. 65
'''	(je profil wird max. 1 Preisgruppe je liefervariante entspr. Profilneigung vergeben)
'''
'''  (Konstruktor im Gateway = erst Initialize()-Aufruf nötig !)
''' </summary>
Public NotInheritable Class TASpreisgruppe
	Implements ISimpleCloneable(Of TASpreisgruppe)

#Region " Variable Deklaration "

	''' <summary>
	''' Starts as String.Empty, like the other string field, so Clone never passes Nothing to a
	''' setter.
	''' </summary>
	Private m_sBeschichter As String = String.Empty ' (> Item-LÄNGE!)
	Private m_sPreisGruppe As String = String.Empty
	Private m_iAnzPG As Short
	Private m_iPtrPG As Short

#End Region

#Region " Property Deklaration "

	''' <summary>
	'''  Beschichter
	''' </summary>
	Public Property sBeschichter As String
		Get
			Return Me.m_sBeschichter
		End Get
		Set(ByVal value As String)
			If value Is Nothing Then Throw New ArgumentNullException("value")
			Me.m_sBeschichter = value
		End Set
	End Property

	''' <summary>
	'''  Preisgruppe
	''' </summary>
	Public Property sPreisGruppe As String
		Get
			Return Me.m_sPreisGruppe
		End Get
		Set(ByVal value As String)
			If value Is Nothing Then Throw New ArgumentNullException("value")
			Me.m_sPreisGruppe = value
		End Set
	End Property

	''' <summary>
	'''  Anzahl der Preisgruppen diese Variante
	'''	(am mischteil zu erkennen, (VV= als befüllt) hier max 255)
	''' </summary>
	Public Property iAnzPG As Short
		Get
			Return Me.m_iAnzPG
		End Get
		Set(ByVal value As Short)
			' Any Short is accepted. The limit of 255 from the summary is left to the caller,
			' while the type itself allows up to 32767.
			Me.m_iAnzPG = value
		End Set
	End Property

	''' <summary>
	'''  Pointer auf verbinder
	''' </summary>
	Public Property iPtrPG As Short
		Get
			Return Me.m_iPtrPG
		End Get
		Set(ByVal value As Short)
			' Stored only as an index. This record neither resolves the target nor checks its
			' range.
			Me.m_iPtrPG = value
		End Set
	End Property

#End Region

#Region " Implementations "

	Public Function Clone() As TASpreisgruppe Implements ISimpleCloneable(Of TASpreisgruppe).Clone
		' All four fields are values or immutable strings, so this is a full copy.
		Return New TASpreisgruppe() _
		  With {.sBeschichter = Me.sBeschichter,
			.sPreisGruppe = Me.sPreisGruppe,
			.iAnzPG = Me.iAnzPG,
			.iPtrPG = Me.iPtrPG}
	End Function

#End Region

End Class
End Namespace
