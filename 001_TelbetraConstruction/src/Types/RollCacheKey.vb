' Holds a Byte24 key, a string and several Short and Int32 values, and supports copying only, with
' no byte serialization. Both reference properties reject Nothing, so neither is ever a null
' reference.
Imports System.Math

Namespace Types

	Public NotInheritable Class RollCacheKey
		Implements ISimpleCloneable(Of RollCacheKey)

		Property iWas As Short

		''' <summary>
		''' Starts as a new instance, so sKey is non-Nothing even before any assignment.
		''' </summary>
		Private m_sKey As New Byte24

		Property sKey As Byte24
			Get
				Return m_sKey
			End Get
			Set(value As Byte24)
				If value Is Nothing Then Throw New ArgumentNullException("value")
				m_sKey = value
			End Set
		End Property

		Property iAnz As Short

		Property iPtr As Int32

		Property iAnzZus As Short

		Property iPtrZus As Int32

		Private m_sAusf As String = String.Empty

		Property sAusf As String
			Get
				Return m_sAusf
			End Get
			Set(value As String)
				If value Is Nothing Then Throw New ArgumentNullException("value")
				m_sAusf = value
			End Set
		End Property


#Region "Interface ISimpleCloneable"

		''' <summary>
		''' sKey is cloned so the copy has its own Byte24. sAusf is shared, which is harmless
		''' because .NET strings are immutable.
		''' </summary>
		Public Function Clone() As RollCacheKey Implements ISimpleCloneable(Of RollCacheKey).Clone
			Return New RollCacheKey With {
				.iWas = Me.iWas,
				.sKey = Me.sKey.Clone,
				.iAnz = Me.iAnz,
				.iPtr = Me.iPtr,
				.iAnzZus = Me.iAnzZus,
				.iPtrZus = Me.iPtrZus,
				.sAusf = Me.sAusf
			}
		End Function

#End Region

	End Class

End Namespace
