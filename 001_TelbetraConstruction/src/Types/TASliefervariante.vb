' Holds a short name plus a 2×3 Short table whose array is created once per instance and only
' written into, never replaced; Clone copies both into a fresh instance.
Namespace Types
''' <summary>
'''  TAS für Standard - Lieferarten
'''	Dient zum Durchsuchen von Standard-Lieferarten
''' </summary>
Public NotInheritable Class TASliefervariante
	Implements ISimpleCloneable(Of TASliefervariante)

#Region " Variable Deklaration "

	Private m_sKbez As String = String.Empty
	''' <summary>
	''' Bounds 0..1 by 0..2 give 6 elements.
	''' </summary>
	Private m_iLieferArt As Short(,) = New Short(0 To 2 - 1, 0 To 3 - 1) {}

#End Region

#Region " Konstruktoren "

	Public Sub New()

		Utility.Initialize(Me.iLieferArt, CShort(0))

	End Sub

#End Region

#Region " Property Deklaration "

	''' <summary>
	'''  Kurzbezeichnung
	''' </summary>
	Public Property sKbez As String
		Get
			Return Me.m_sKbez
		End Get
		Set(ByVal value As String)
			If value Is Nothing Then Throw New ArgumentNullException("value")
			Me.m_sKbez = value
		End Set
	End Property

	''' <summary>
	'''  Lieferart-Variante
	''' </summary>
	Public Property iLieferArt As Short(,)
		Get
			' Returns the live array, so writes through it change this instance.
			Return Me.m_iLieferArt
		End Get
		Set(value As Short(,))
			If value Is Nothing Then Throw New ArgumentNullException("value")
			' Only the total count is compared, so a 3×2 array (6 = 6) is also accepted and copied
			' in row-major order.
			If Me.m_iLieferArt.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")

			Array.Copy(value, Me.m_iLieferArt, value.Length)
		End Set
	End Property

#End Region

#Region " Implementations "

	Public Function Clone() As TASliefervariante Implements ISimpleCloneable(Of TASliefervariante).Clone
		Dim oTas As New TASliefervariante()

		oTas.sKbez = sKbez									' Kurzbezeichnung
		' The clone gets its own table holding the same six values.
		Array.Copy(Me.iLieferArt, oTas.iLieferArt, Me.iLieferArt.Length)

		Return oTas
	End Function

#End Region

End Class
End Namespace
