' Holds a text value and an Int16 pair iVon/iBis, with Clone copying all three into a new
' instance.
Option Explicit On
Imports Telbetra.Framework.IO
Imports Telbetra.Framework

Namespace Types
	Public NotInheritable Class THSkantelKopf
		Implements ISimpleCloneable(Of THSkantelKopf)


#Region "Felder"

		''' <summary>
		''' Starts as [String].Empty and the setter rejects Nothing, so sHolzart is never Nothing.
		''' </summary>
		Private m_sHolzart As [String] = [String].Empty
		Private m_iVon As Int16
		Private m_iBis As Int16

#End Region

#Region "Eigenschaften"

		Public Property sHolzart() As [String]
			Get
				Return m_sHolzart
			End Get
			Set(ByVal value As [String])
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				m_sHolzart = value
			End Set
		End Property

		''' <summary>
		''' The iVon and iBis setters each accept any Int16 on their own; this class checks no order
		''' between the two.
		''' </summary>
		Public Property iVon() As Int16
			Get
				Return m_iVon
			End Get
			Set(ByVal value As Int16)
				m_iVon = value
			End Set
		End Property

		Public Property iBis() As Int16
			Get
				Return m_iBis
			End Get
			Set(ByVal value As Int16)
				m_iBis = value
			End Set
		End Property

#End Region

#Region "Methoden"

		Public Function Clone() As THSkantelKopf Implements ISimpleCloneable(Of THSkantelKopf).Clone
			Dim result As New THSkantelKopf()

			result.sHolzart = sHolzart
			result.iVon = iVon
			result.iBis = iBis

			Return result
		End Function

#End Region

	End Class
End Namespace
