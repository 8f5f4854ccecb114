' Holds an Int16 pair iVon/iBis with plain properties and a Clone that copies both into a new
' instance. Both start at zero, and the setters accept any Int16 without checking one against the
' other.
Option Explicit On
Imports Telbetra.Framework.IO
Imports Telbetra.Framework

Namespace Types
	Public NotInheritable Class THSkantelTyp
		Implements ISimpleCloneable(Of THSkantelTyp)


#Region "Felder"

		Private m_iVon As Int16
		Private m_iBis As Int16

#End Region

#Region "Eigenschaften"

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

		Public Function Clone() As THSkantelTyp Implements ISimpleCloneable(Of THSkantelTyp).Clone
			Dim result As New THSkantelTyp()

			result.iVon = iVon
			result.iBis = iBis

			Return result
		End Function

#End Region

	End Class
End Namespace
