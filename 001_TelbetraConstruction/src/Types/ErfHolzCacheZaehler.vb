Option Explicit On
Option Compare Binary
Option Strict On
Option Infer On

Namespace Types
	''' <summary>
	''' Kapselt einen ErfHolzCache_Zaehler TypeCS.h
	''' </summary>
	Public NotInheritable Class ErfHolzCacheZaehler
		Implements ISimpleCloneable(Of ErfHolzCacheZaehler)

		''' <summary>
		''' Verwaltet die System-Id
		''' </summary>
		Private m_iZusSystem As Short

		''' <summary>
		''' Verwaltet die Profil-Id
		''' </summary>
		Private m_iZusProfil As Short

		''' <summary>
		''' Erzeugt eine Instanz.
		''' </summary>
		Public Sub New()
		End Sub

		''' <summary>
		''' Liest oder schreibt die System-Id
		''' </summary>
		Public Property iZusSystem As Short
			Get
				Return m_iZusSystem
			End Get
			Set(ByVal value As Short)
				m_iZusSystem = value
			End Set
		End Property

		''' <summary>
		''' Liest oder schreibt die Profil-Id
		''' </summary>
		Public Property iZusProfil As Short
			Get
				Return m_iZusProfil
			End Get
			Set(ByVal value As Short)
				m_iZusProfil = value
			End Set
		End Property

		''' <summary>
		''' Erzeugt eine neue Kopie.
		''' </summary>
		Public Function Clone() As ErfHolzCacheZaehler Implements ISimpleCloneable(Of ErfHolzCacheZaehler).Clone
			' Only copying is provided. There is no ITransformable and no byte layout. Both ids
			' are Short values, so the clone is independent of the original.
			Return New ErfHolzCacheZaehler() With {
				.iZusSystem = Me.iZusSystem,
				.iZusProfil = Me.iZusProfil
			}
		End Function
	End Class
End Namespace
