Namespace Types
''' <summary>
'''  TAS für Preisgruppenliste
'''	recordlength max. (65/12)*255=1202 Element-Anzahl max. 65
'''	(je profil wird max. 1 Preisgruppe je liefervariante entspr. Profilneigung vergeben)
'''
'''  (Konstruktor im Gateway = erst Initialize()-Aufruf nötig !)
''' </summary>
Public NotInheritable Class TASpreisgruppenliste
	Implements ISimpleCloneable(Of TASpreisgruppenliste)

#Region " Variable Deklaration "

	''' <summary>
	''' Any Single is stored. The setter checks neither sign nor range.
	''' </summary>
	Private m_eRabatt As Single
	Private m_iPtrPG As Short
	Private m_sRabattGrp As String = String.Empty 'Die Varianten-Langbezeichnung

#End Region

#Region " Property Deklaration "

	''' <summary>
	'''  Rabatt 
	'''	siehe Prod.rabattstruktur
	''' </summary>
	Public Property eRabatt As Single
		Get
			Return Me.m_eRabatt
		End Get
		Set(ByVal value As Single)
			Me.m_eRabatt = value
		End Set
	End Property

	Public Property iPtrPG As Short
		Get
			Return Me.m_iPtrPG
		End Get
		Set(ByVal value As Short)
			' Stored only as an index. Nothing here checks its range or its target.
			Me.m_iPtrPG = value
		End Set
	End Property

	''' <summary>
	'''  Die Varianten-Langbezeichnung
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

#End Region

#Region " Implementations "

	Public Function Clone() As TASpreisgruppenliste Implements ISimpleCloneable(Of TASpreisgruppenliste).Clone
		' Values and an immutable string only, so the copy shares nothing that can change.
		Return New TASpreisgruppenliste() _
		  With {.eRabatt = Me.eRabatt,
			.iPtrPG = Me.iPtrPG,
			.sRabattGrp = Me.sRabattGrp}
	End Function

#End Region

End Class
End Namespace
