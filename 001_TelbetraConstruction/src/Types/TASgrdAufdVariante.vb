' Holds a profile short name and a profile variant as two strings that are never null, and Clone
' copies both into a new instance.
Namespace Types
''' <summary>
'''  TAS für Gegenrahmen, die auf andere Profile aufgedoppelt werden können
''' </summary>
Public NotInheritable Class TASgrdAufdVariante
	Implements ISimpleCloneable(Of TASgrdAufdVariante)

#Region " Variable Deklaration "

	Private m_sKbez As String = String.Empty
	Private m_sProfVariante As String = String.Empty

#End Region

#Region " Property Deklaration "

	''' <summary>
	'''  Name des Profils
	''' </summary>
	Public Property sKbez As String
		Get
			Return Me.m_sKbez
		End Get
		Set(ByVal value As String)
			' Rejecting null keeps each field either at its empty default or at a real string;
			' Clone also goes through these setters.
			If value Is Nothing Then Throw New ArgumentNullException("value")
			Me.m_sKbez = value
		End Set
	End Property

	''' <summary>
	'''  Profil-Variante
	''' </summary>
	Public Property sProfVariante As String
		Get
			Return Me.m_sProfVariante
		End Get
		Set(ByVal value As String)
			If value Is Nothing Then Throw New ArgumentNullException("value")
			Me.m_sProfVariante = value
		End Set
	End Property

#End Region

#Region " Implementations "

	''' <summary>
	''' The object initializer runs the setters after the parameterless constructor; since strings
	''' are immutable, sharing the references leaves the clone independent.
	''' </summary>
	Public Function Clone() As TASgrdAufdVariante Implements ISimpleCloneable(Of TASgrdAufdVariante).Clone
		Return New TASgrdAufdVariante() _
		  With {.sKbez = Me.sKbez,
			.sProfVariante = Me.sProfVariante}
	End Function

#End Region

End Class
End Namespace
