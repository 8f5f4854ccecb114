' Holds five Int16 values and one text value behind plain properties, with Clone producing an
' equal new instance. Nothing here ties the numbers to each other or to sHornSkz. The one enforced
' rule is that sHornSkz never holds Nothing.
Option Explicit On
Imports Telbetra.Framework.IO
Imports Telbetra.Framework

Namespace Types
	Public NotInheritable Class THShornskizze
		Implements ISimpleCloneable(Of THShornskizze)


#Region "Felder"

		Private m_iLage As Int16
		Private m_iAnzAktion As Int16
		Private m_iStartSkizze As Int16
		Private m_iBrSkizze As Int16
		Private m_iHoSkizze As Int16
		''' <summary>
		''' Starts empty and the setter throws on Nothing, so sHornSkz is non-null on every
		''' instance, including fresh ones.
		''' </summary>
		Private m_sHornSkz As [String] = [String].Empty

#End Region

#Region "Eigenschaften"

		Public Property iLage() As Int16
			Get
				Return m_iLage
			End Get
			Set(ByVal value As Int16)
				m_iLage = value
			End Set
		End Property

		Public Property iAnzAktion() As Int16
			Get
				Return m_iAnzAktion
			End Get
			Set(ByVal value As Int16)
				m_iAnzAktion = value
			End Set
		End Property

		Public Property iStartSkizze() As Int16
			Get
				Return m_iStartSkizze
			End Get
			Set(ByVal value As Int16)
				m_iStartSkizze = value
			End Set
		End Property

		Public Property iBrSkizze() As Int16
			Get
				Return m_iBrSkizze
			End Get
			Set(ByVal value As Int16)
				m_iBrSkizze = value
			End Set
		End Property

		Public Property iHoSkizze() As Int16
			Get
				Return m_iHoSkizze
			End Get
			Set(ByVal value As Int16)
				m_iHoSkizze = value
			End Set
		End Property

		Public Property sHornSkz() As [String]
			Get
				Return m_sHornSkz
			End Get
			Set(ByVal value As [String])
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				m_sHornSkz = value
			End Set
		End Property

#End Region

#Region "Methoden"

		''' <summary>
		''' Every member is a value type or an immutable String, so copying them one by one yields a
		''' copy that later changes to either object do not reach.
		''' </summary>
		Public Function Clone() As THShornskizze Implements ISimpleCloneable(Of THShornskizze).Clone
			Dim result As New THShornskizze()

			result.iLage = iLage
			result.iAnzAktion = iAnzAktion
			result.iStartSkizze = iStartSkizze
			result.iBrSkizze = iBrSkizze
			result.iHoSkizze = iHoSkizze
			result.sHornSkz = sHornSkz

			Return result
		End Function

#End Region

	End Class
End Namespace
