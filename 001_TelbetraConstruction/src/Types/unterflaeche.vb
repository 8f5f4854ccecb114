' Holds six Short values in memory and can copy itself; it implements no byte conversion, so
' unlike the ITransformable records it cannot be written to or read from an archive.
Namespace Types

	Public NotInheritable Class unterflaeche

		Implements ISimpleCloneable(Of unterflaeche)

		Private m_nr As Short
		Private m_ecke1 As Short
		Private m_ecke2 As Short
		Private m_iNrGeb As Short
		Private m_iEckeGeb1 As Short
		Private m_iEckeGeb2 As Short

		#Region "Construction"

		Public Sub New()
			' no initializing needed here
		End Sub

		#End Region

		#Region "Properties"

		Public Property nr() As Short
			Get
				Return m_nr
			End Get
			Set(ByVal Value As Short)
				m_nr = Value
			End Set
		End Property

		Public Property ecke1() As Short
			Get
				Return m_ecke1
			End Get
			Set(ByVal Value As Short)
				m_ecke1 = Value
			End Set
		End Property

		Public Property ecke2() As Short
			Get
				Return m_ecke2
			End Get
			Set(ByVal Value As Short)
				m_ecke2 = Value
			End Set
		End Property

		Public Property iNrGeb() As Short
			Get
				Return m_iNrGeb
			End Get
			Set(ByVal Value As Short)
				m_iNrGeb = Value
			End Set
		End Property

		Public Property iEckeGeb1() As Short
			Get
				Return m_iEckeGeb1
			End Get
			Set(ByVal Value As Short)
				m_iEckeGeb1 = Value
			End Set
		End Property

		Public Property iEckeGeb2() As Short
			Get
				Return m_iEckeGeb2
			End Get
			Set(ByVal Value As Short)
				m_iEckeGeb2 = Value
			End Set
		End Property

		#End Region

		#Region "ISimpleCloneable Implementation"

		Public Function Clone() As unterflaeche Implements ISimpleCloneable(Of unterflaeche).Clone
			' Copies each of the six Shorts into a new instance, and as value types they leave no
			' shared state. A field added later must also be added here, or the clone will carry
			' that field's default value.
			Return New unterflaeche() With {
				.nr = nr,
				.ecke1 = ecke1,
				.ecke2 = ecke2,
				.iNrGeb = iNrGeb,
				.iEckeGeb1 = iEckeGeb1,
				.iEckeGeb2 = iEckeGeb2
			}
		End Function

		#End Region

	End Class

End Namespace
