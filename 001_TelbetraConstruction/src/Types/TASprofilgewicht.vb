Namespace Types
''' <summary>
'''  TAS für Gewichtsklassen
'''	Primärschlüssel = key.
'''	Preis je Kg = dKgPreis (Komma-gehaftet)
'''
'''  (Konstruktor im Gateway = erst Initialize()-Aufruf nötig !)
''' </summary>
Public NotInheritable Class TASprofilgewicht
	Implements ISimpleCloneable(Of TASprofilgewicht)

#Region " Variable Deklaration "

	Private m_sKey As String = String.Empty
	Private m_dKgPreis As Double

#End Region

#Region " Property Deklaration "

	''' <summary>
	'''  Schlüssel
	'''	Primärkey 
	''' </summary>
	Public Property sKey As String
		Get
			Return Me.m_sKey
		End Get
		Set(ByVal value As String)
			' Must not be Nothing because it serves as the key. An empty key is still accepted.
			If value Is Nothing Then Throw New ArgumentNullException("value")
			Me.m_sKey = value
		End Set
	End Property

	''' <summary>
	'''  preis je kg
	''' </summary>
	Public Property dKgPreis As Double
		Get
			Return Me.m_dKgPreis
		End Get
		Set(ByVal value As Double)
			Me.m_dKgPreis = value
		End Set
	End Property

#End Region

#Region " Implementations "

	Public Function Clone() As TASprofilgewicht Implements ISimpleCloneable(Of TASprofilgewicht).Clone
		' One immutable string and one Double, so this is a full copy.
		Return New TASprofilgewicht() _
		  With {.sKey = Me.sKey,
			.dKgPreis = Me.dKgPreis}
	End Function

#End Region

End Class
End Namespace
