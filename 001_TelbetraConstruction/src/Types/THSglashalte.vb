' Holds one record of five Single values, two Int16 values and five text values behind get/set
' properties, plus a Clone that copies every one of them into a new instance. The properties are
' independent of one another and the class needs no call order. Its one enforced rule is that the
' String properties never hold Nothing: each starts as [String].Empty, and each setter throws
' ArgumentNullException for Nothing.
Option Explicit On
Imports Telbetra.Framework.IO
Imports Telbetra.Framework

Namespace Types
	Public NotInheritable Class THSglashalte
		Implements ISimpleCloneable(Of THSglashalte)


#Region "Felder"

		Private m_eBreite As Single
		Private m_eEinstLp As Single
		Private m_ePreisEndk As Single
		Private m_eArtPreis As Single
		Private m_eArtVerschn As Single
		Private m_iStAbd As Int16
		Private m_iAusfNr As Int16
		''' <summary>
		''' All five string fields start empty rather than Nothing. That is what lets Clone pass
		''' them through the throwing setters without risk, even on a new, never-assigned instance.
		''' </summary>
		Private m_sFormel As [String] = [String].Empty
		Private m_sKbez As [String] = [String].Empty
		Private m_sBez As [String] = [String].Empty
		Private m_sEndkappe As [String] = [String].Empty
		Private m_sArtNr As [String] = [String].Empty

#End Region

#Region "Eigenschaften"

		Public Property eBreite() As Single
			Get
				Return m_eBreite
			End Get
			Set(ByVal value As Single)
				m_eBreite = value
			End Set
		End Property

		Public Property eEinstLp() As Single
			Get
				Return m_eEinstLp
			End Get
			Set(ByVal value As Single)
				m_eEinstLp = value
			End Set
		End Property

		Public Property ePreisEndk() As Single
			Get
				Return m_ePreisEndk
			End Get
			Set(ByVal value As Single)
				m_ePreisEndk = value
			End Set
		End Property

		Public Property eArtPreis() As Single
			Get
				Return m_eArtPreis
			End Get
			Set(ByVal value As Single)
				m_eArtPreis = value
			End Set
		End Property

		Public Property eArtVerschn() As Single
			Get
				Return m_eArtVerschn
			End Get
			Set(ByVal value As Single)
				m_eArtVerschn = value
			End Set
		End Property

		Public Property iStAbd() As Int16
			Get
				Return m_iStAbd
			End Get
			Set(ByVal value As Int16)
				m_iStAbd = value
			End Set
		End Property

		Public Property iAusfNr() As Int16
			Get
				Return m_iAusfNr
			End Get
			Set(ByVal value As Int16)
				m_iAusfNr = value
			End Set
		End Property

		Public Property sFormel() As [String]
			Get
				Return m_sFormel
			End Get
			Set(ByVal value As [String])
				' Rejects Nothing before the assignment, so a failed set leaves m_sFormel
				' unchanged.
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				m_sFormel = value
			End Set
		End Property

		Public Property sKbez() As [String]
			Get
				Return m_sKbez
			End Get
			Set(ByVal value As [String])
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				m_sKbez = value
			End Set
		End Property

		Public Property sBez() As [String]
			Get
				Return m_sBez
			End Get
			Set(ByVal value As [String])
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				m_sBez = value
			End Set
		End Property

		Public Property sEndkappe() As [String]
			Get
				Return m_sEndkappe
			End Get
			Set(ByVal value As [String])
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				m_sEndkappe = value
			End Set
		End Property

		Public Property sArtNr() As [String]
			Get
				Return m_sArtNr
			End Get
			Set(ByVal value As [String])
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				m_sArtNr = value
			End Set
		End Property

#End Region

#Region "Methoden"

		''' <summary>
		''' Copies value by value through the setters. Single and Int16 are value types and String
		''' is immutable, so the result shares no mutable state with this instance, and either one
		''' can be changed afterwards without affecting the other.
		''' </summary>
		Public Function Clone() As THSglashalte Implements ISimpleCloneable(Of THSglashalte).Clone
			Dim result As New THSglashalte()

			result.eBreite = eBreite
			result.eEinstLp = eEinstLp
			result.ePreisEndk = ePreisEndk
			result.eArtPreis = eArtPreis
			result.eArtVerschn = eArtVerschn
			result.iStAbd = iStAbd
			result.iAusfNr = iAusfNr
			' The five string copies go through setters that would throw on Nothing. That cannot
			' happen here, because the source getters never return Nothing.
			result.sFormel = sFormel
			result.sKbez = sKbez
			result.sBez = sBez
			result.sEndkappe = sEndkappe
			result.sArtNr = sArtNr

			Return result
		End Function

#End Region

	End Class
End Namespace
