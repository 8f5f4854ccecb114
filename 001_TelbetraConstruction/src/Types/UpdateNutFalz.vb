' Holds two Integer values in memory and offers only a value copy; it implements no ITransformable
' byte conversion, so it cannot be written to or read from an archive.
Namespace Types

	Public NotInheritable Class UpdateNutFalz

		Implements ISimpleCloneable(Of UpdateNutFalz)

		Private m_lLspNrTeil As Integer
		Private m_lLspNrGes As Integer

		#Region "Construction"

		Public Sub New()
			' no initializing needed here
		End Sub

		#End Region

		#Region "Properties"

		Public Property lLspNrTeil() As Integer
			Get
				Return m_lLspNrTeil
			End Get
			Set(ByVal Value As Integer)
				m_lLspNrTeil = Value
			End Set
		End Property

		Public Property lLspNrGes() As Integer
			Get
				Return m_lLspNrGes
			End Get
			Set(ByVal Value As Integer)
				m_lLspNrGes = Value
			End Set
		End Property

		#End Region

		#Region "ISimpleCloneable Implementation"

		Public Function Clone() As UpdateNutFalz Implements ISimpleCloneable(Of UpdateNutFalz).Clone
			' Both values are Integers, so the copy shares nothing with the original.
			Return New UpdateNutFalz() With {
				.lLspNrTeil = lLspNrTeil,
				.lLspNrGes = lLspNrGes
			}
		End Function

		#End Region

	End Class

End Namespace
