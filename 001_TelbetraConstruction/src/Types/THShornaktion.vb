' Holds two three-element Single arrays and one Int16 value, with a Clone that copies them into a
' new instance. The arrays are created at declaration and never replaced: the setters copy
' equal-length input into them, so each keeps exactly three elements.
Option Explicit On
Imports Telbetra.Framework

Namespace Types
	Public NotInheritable Class THShornaktion
		Implements ISimpleCloneable(Of THShornaktion)


#Region "Felder"

		Private m_ePx(2) As [Single]
		Private m_ePy(2) As [Single]
		Private m_iWas As Int16

#End Region

#Region "Konstruktor"

		Public Sub New()
			Utility.Initialize(ePx, 0.0F)
			Utility.Initialize(ePy, 0.0F)
		End Sub

#End Region

#Region "Eigenschaften"

		Public Property ePx() As Single()
			Get
				Return m_ePx
			End Get
			Set(ByVal value As Single())
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				' Example: assigning a two-element array throws ArgumentOutOfRangeException and
				' leaves all three stored values as they were.
				If m_ePx.Length <> value.Length Then
					Throw New ArgumentOutOfRangeException("value")
				End If
				Array.Copy(value, m_ePx, value.Length)
			End Set
		End Property

		Public Property ePy() As Single()
			Get
				Return m_ePy
			End Get
			Set(ByVal value As Single())
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				If m_ePy.Length <> value.Length Then
					Throw New ArgumentOutOfRangeException("value")
				End If
				Array.Copy(value, m_ePy, value.Length)
			End Set
		End Property

		Public Property iWas() As Int16
			Get
				Return m_iWas
			End Get
			Set(ByVal value As Int16)
				m_iWas = value
			End Set
		End Property

#End Region

#Region "Methoden"

		Public Function Clone() As THShornaktion Implements ISimpleCloneable(Of THShornaktion).Clone
			Dim result As New THShornaktion()

			' Copies into the array the new instance already owns, so the copy does not share
			' storage with this one.
			Array.Copy(ePx, result.ePx, ePx.Length)

			Array.Copy(ePy, result.ePy, ePy.Length)

			result.iWas = iWas

			Return result
		End Function

#End Region

	End Class
End Namespace
