Option Explicit On
Option Compare Binary
Option Strict On
Option Infer On

Namespace Types
	''' <summary>
	''' Kapselt Profilnummer und Lage.
	''' </summary>
	Public NotInheritable Class EckVbSDausStammdaten
		Implements ISimpleCloneable(Of EckVbSDausStammdaten)

		''' <summary>
		''' Verwaltet die Profilnummer.
		''' </summary>
		Private m_iPnr As Short

		''' <summary>
		''' Verwaltet die Lage.
		''' </summary>
		Private m_iLage As Short

		''' <summary>
		''' Erzeugt eine Instanz.
		''' </summary>
		Public Sub New()
		End Sub

		''' <summary>
		''' Liest oder schreibt die Profilnummer.
		''' </summary>
		Public Property iPnr As Short
			Get
				Return m_iPnr
			End Get
			Set(ByVal value As Short)
				m_iPnr = value
			End Set
		End Property

		''' <summary>
		''' Liest oder schreibt die Lage.
		''' </summary>
		Public Property iLage As Short
			Get
				Return m_iLage
			End Get
			Set(ByVal value As Short)
				m_iLage = value
			End Set
		End Property

		''' <summary>
		''' Erzeugt eine neue Kopie.
		''' </summary>
		Public Function Clone() As EckVbSDausStammdaten Implements ISimpleCloneable(Of EckVbSDausStammdaten).Clone
			' Only copying is provided. This type does not implement ITransformable, so it has no
			' byte layout. Both fields are Short values, so the copy is independent.
			Return New EckVbSDausStammdaten() With {
				.iPnr = Me.iPnr,
				.iLage = Me.iLage
			}
		End Function
	End Class
End Namespace
