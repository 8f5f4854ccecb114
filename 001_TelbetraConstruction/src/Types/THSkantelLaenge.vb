' Holds a Single, a Double and a text value, with Clone copying all three into a new instance.
Option Explicit On
Imports Telbetra.Framework.IO
Imports Telbetra.Framework

Namespace Types
	Public NotInheritable Class THSkantelLaenge
		Implements ISimpleCloneable(Of THSkantelLaenge)


#Region "Felder"

		Private m_eLaenge As [Single]
		''' <summary>
		''' dPreis is Double while eLaenge is Single, so the two differ in precision. Clone copies
		''' each at its own type without any conversion.
		''' </summary>
		Private m_dPreis As [Double]
		Private m_sBestellNr As [String] = [String].Empty

#End Region

#Region "Eigenschaften"

		Public Property eLaenge() As Single
			Get
				Return m_eLaenge
			End Get
			Set(ByVal value As Single)
				m_eLaenge = value
			End Set
		End Property

		Public Property dPreis() As [Double]
			Get
				Return m_dPreis
			End Get
			Set(ByVal value As [Double])
				m_dPreis = value
			End Set
		End Property

		Public Property sBestellNr() As String
			Get
				Return m_sBestellNr
			End Get
			Set(ByVal value As String)
				' The null check, together with the empty initial value, keeps sBestellNr non-null
				' on every instance.
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				m_sBestellNr = value
			End Set
		End Property

#End Region

#Region "Methoden"

		Public Function Clone() As THSkantelLaenge Implements ISimpleCloneable(Of THSkantelLaenge).Clone
			Dim result As New THSkantelLaenge()

			result.eLaenge = eLaenge
			result.dPreis = dPreis
			result.sBestellNr = sBestellNr

			Return result
		End Function

#End Region

	End Class
End Namespace
