Option Explicit On
Option Compare Binary
Option Strict On
Option Infer On

Namespace Types
	''' <summary>
	''' Kapselt einen ermitnf
	''' </summary>
	Public NotInheritable Class ErmittlungNF
		Implements ISimpleCloneable(Of ErmittlungNF)

		''' <summary>
		''' Verwaltet die Index ohne
		''' </summary>
		Private m_iIdx As Short

		''' <summary>
		''' Verwaltet die Basis Profil
		''' </summary>
		Private m_bBasisProfil As Boolean

		''' <summary>
		''' Verwaltet die Profil-nr
		''' </summary>
		Private m_lLSPnr As Integer

		''' <summary>
		''' Verwaltet die eAbstX
		''' </summary>
		Private m_eAbstX As Single

		''' <summary>
		''' Verwaltet die eAbstY
		''' </summary>
		Private m_eAbstY As Single

		''' <summary>
		''' Verwaltet die eAbst
		''' </summary>
		Private m_eAbst As Single

		''' <summary>
		''' Verwaltet die eBreite
		''' </summary>
		Private m_eBreite As Single

		''' <summary>
		''' Erzeugt eine Instanz.
		''' </summary>
		Public Sub New()
		End Sub

		''' <summary>
		''' Liest oder schreibt die Index ohne
		''' </summary>
		Public Property iIdx As Short
			Get
				Return m_iIdx
			End Get
			Set(ByVal value As Short)
				m_iIdx = value
			End Set
		End Property

		''' <summary>
		''' Liest oder schreibt die Basis-profil
		''' </summary>
		Public Property bBasisProfil As Boolean
			Get
				Return m_bBasisProfil
			End Get
			Set(ByVal value As Boolean)
				m_bBasisProfil = value
			End Set
		End Property

		''' <summary>
		''' Liest oder schreibt die Profil-nr
		''' </summary>
		Public Property lLSPnr As Integer
			Get
				' lLSPnr is an Integer while iIdx is a Short. With Option Strict On, assigning it
				' to a Short needs an explicit narrowing conversion.
				Return m_lLSPnr
			End Get
			Set(ByVal value As Integer)
				m_lLSPnr = value
			End Set
		End Property

		''' <summary>
		''' Liest oder schreibt die eAbstX
		''' </summary>
		Public Property eAbstX As Single
			Get
				Return m_eAbstX
			End Get
			Set(ByVal value As Single)
				m_eAbstX = value
			End Set
		End Property

		''' <summary>
		''' Liest oder schreibt die eAbstY
		''' </summary>
		Public Property eAbstY As Single
			Get
				Return m_eAbstY
			End Get
			Set(ByVal value As Single)
				m_eAbstY = value
			End Set
		End Property

		''' <summary>
		''' Liest oder schreibt die eAbst
		''' </summary>
		Public Property eAbst As Single
			Get
				Return m_eAbst
			End Get
			Set(ByVal value As Single)
				m_eAbst = value
			End Set
		End Property


		''' <summary>
		''' Liest oder schreibt die eBreite
		''' </summary>
		Public Property eBreite As Single
			Get
				Return m_eBreite
			End Get
			Set(ByVal value As Single)
				m_eBreite = value
			End Set
		End Property

		''' <summary>
		''' Erzeugt eine neue Kopie.
		''' </summary>
		Public Function Clone() As ErmittlungNF Implements ISimpleCloneable(Of ErmittlungNF).Clone
			' This type does not implement ITransformable, so this class never writes instances to
			' bytes. Every field is a value type, so the copy shares nothing.
			Return New ErmittlungNF() With {
				.iIdx = Me.iIdx,
				.bBasisProfil = Me.bBasisProfil,
				.lLSPnr = Me.lLSPnr,
				.eAbstX = Me.eAbstX,
				.eAbstY = Me.eAbstY,
				.eAbst = Me.eAbst,
				.eBreite = Me.eBreite
			}
		End Function
	End Class
End Namespace
