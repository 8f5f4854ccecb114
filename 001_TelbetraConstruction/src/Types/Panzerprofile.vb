' Holds one record of profile data as a mutable set of properties. Scalars and the two plain
' strings are stored as given. Five text values are kept as FixedString instances with widths of
' 30, 2, 8, 20 and 2, and each of their setters rebuilds the value at the width set in the field
' declaration. Clone copies every property into a new instance through those same setters, cloning
' each FixedString first.
Imports Telbetra.Construction.Text

Namespace Types

	Public NotInheritable Class Panzerprofile
		Implements ISimpleCloneable(Of Panzerprofile)

#Region "Private Values"

		Dim m_bSperre As Boolean
		Dim m_iVerwendung As Short
		Dim m_sProfArt As Char
		''' <summary>
		''' Starts as Nothing until sProfNr is assigned. The setter rejects Nothing, so once a value
		''' is set the field cannot go back to Nothing; m_sFormel below behaves the same way.
		''' </summary>
		Dim m_sProfNr As String
		Dim m_iStdPtr As Short
		Dim m_sFormel As String
		Dim m_eLgKorr As Single
		Dim m_iStatus As Short
		''' <summary>
		''' These widths are the only place the text widths are fixed. Each FixedString setter reads
		''' the width back through Length, so changing a number here changes every later assignment
		''' to that property.
		''' </summary>
		Dim m_sBez As FixedString = New FixedString(30)
		Dim m_sSkizzeBereich As FixedString = New FixedString(2)
		Dim m_sSkizze As FixedString = New FixedString(8)
		Dim m_sEinheit As FixedString = New FixedString(20)
		Dim m_sKzEinheit As FixedString = New FixedString(2)
		Dim m_bFarbneutral As Boolean
		Dim m_bEndstab As Boolean
		Dim m_eBreite As Single
		Dim m_eDeckBreite As Single
		Dim m_eDicke As Single
		Dim m_eMechAbw As Single
		Dim m_eTechAbw As Single
		Dim m_eKgLfm As Single
		Dim m_iStck As Short
		Dim m_eLfm As Single
		Dim m_eLaenge As Single

#End Region

#Region "Public Properties"

		Public Property bSperre As Boolean
			Get
				Return m_bSperre
			End Get
			Set(value As Boolean)
				m_bSperre = value
			End Set
		End Property
		Public Property iVerwendung As Short
			Get
				Return m_iVerwendung
			End Get
			Set(value As Short)
				m_iVerwendung = value
			End Set
		End Property
		Public Property sProfArt As Char
			Get
				Return m_sProfArt
			End Get
			Set(value As Char)
				m_sProfArt = value
			End Set
		End Property
		Public Property sProfNr As String
			Get
				Return m_sProfNr
			End Get
			Set(value As String)
				If value Is Nothing Then
					Throw New System.ArgumentNullException("value")
				End If

				m_sProfNr = value
			End Set
		End Property
		Public Property iStdPtr As Short
			Get
				Return m_iStdPtr
			End Get
			Set(value As Short)
				m_iStdPtr = value
			End Set
		End Property
		Public Property sFormel As String
			Get
				Return m_sFormel
			End Get
			Set(value As String)
				If value Is Nothing Then
					Throw New System.ArgumentNullException("value")
				End If

				m_sFormel = value
			End Set
		End Property
		Public Property eLgKorr As Single
			Get
				Return m_eLgKorr
			End Get
			Set(value As Single)
				m_eLgKorr = value
			End Set
		End Property
		Public Property iStatus As Short
			Get
				Return m_iStatus
			End Get
			Set(value As Short)
				m_iStatus = value
			End Set
		End Property
		''' <summary>
		''' The getter returns the stored FixedString itself, not a copy, so a caller holding the
		''' result and this object refer to the same instance.
		''' </summary>
		Public Property sBez As FixedString
			Get
				Return m_sBez
			End Get
			Set(value As FixedString)
				If value Is Nothing Then
					Throw New System.ArgumentNullException("value")
				End If

				' Wraps the incoming value in a new FixedString of the field's current width (30
				' here) rather than storing the caller's instance. The field therefore keeps its
				' declared width whatever width the argument had.
				m_sBez = New FixedString(m_sBez.Length, value)
			End Set
		End Property
		Public Property sSkizzeBereich As FixedString
			Get
				Return m_sSkizzeBereich
			End Get
			Set(value As FixedString)
				If value Is Nothing Then
					Throw New System.ArgumentNullException("value")
				End If

				' Same pattern, at the width of 2 set in the field declaration.
				m_sSkizzeBereich = New FixedString(m_sSkizzeBereich.Length, value)
			End Set
		End Property
		Public Property sSkizze As FixedString
			Get
				Return m_sSkizze
			End Get
			Set(value As FixedString)
				If value Is Nothing Then
					Throw New System.ArgumentNullException("value")
				End If

				m_sSkizze = New FixedString(m_sSkizze.Length, value)
			End Set
		End Property
		Public Property sEinheit As FixedString
			Get
				Return m_sEinheit
			End Get
			Set(value As FixedString)
				If value Is Nothing Then
					Throw New System.ArgumentNullException("value")
				End If

				m_sEinheit = New FixedString(m_sEinheit.Length, value)
			End Set
		End Property
		Public Property sKzEinheit As FixedString
			Get
				Return m_sKzEinheit
			End Get
			Set(value As FixedString)
				If value Is Nothing Then
					Throw New System.ArgumentNullException("value")
				End If

				m_sKzEinheit = New FixedString(m_sKzEinheit.Length, value)
			End Set
		End Property
		Public Property bFarbneutral As Boolean
			Get
				Return m_bFarbneutral
			End Get
			Set(value As Boolean)
				m_bFarbneutral = value
			End Set
		End Property
		Public Property bEndstab As Boolean
			Get
				Return m_bEndstab
			End Get
			Set(value As Boolean)
				m_bEndstab = value
			End Set

		End Property
		Public Property eBreite As Single
			Get
				Return m_eBreite
			End Get
			Set(value As Single)
				m_eBreite = value
			End Set
		End Property
		Public Property eDeckBreite As Single
			Get
				Return m_eDeckBreite
			End Get
			Set(value As Single)
				m_eDeckBreite = value
			End Set
		End Property
		Public Property eDicke As Single
			Get
				Return m_eDicke
			End Get
			Set(value As Single)
				m_eDicke = value
			End Set
		End Property
		Public Property eMechAbw As Single
			Get
				Return m_eMechAbw
			End Get
			Set(value As Single)
				m_eMechAbw = value
			End Set
		End Property
		Public Property eTechAbw As Single
			Get
				Return m_eTechAbw
			End Get
			Set(value As Single)
				m_eTechAbw = value
			End Set
		End Property
		Public Property eKgLfm As Single
			Get
				Return m_eKgLfm
			End Get
			Set(value As Single)
				m_eKgLfm = value
			End Set
		End Property
		Public Property iStck As Short
			Get
				Return m_iStck
			End Get
			Set(value As Short)
				m_iStck = value
			End Set
		End Property
		Public Property eLfm As Single
			Get
				Return m_eLfm
			End Get
			Set(value As Single)
				m_eLfm = value
			End Set
		End Property
		Public Property eLaenge As Single
			Get
				Return m_eLaenge
			End Get
			Set(value As Single)
				m_eLaenge = value
			End Set
		End Property

#End Region


#Region "Constructors"


		''' <summary>
		''' Builds the copy with an object initializer, so each value passes through the public
		''' setters: FixedString values are cloned and then rewrapped at the target field's width.
		''' The sProfNr and sFormel setters throw on Nothing, so cloning an instance whose two
		''' strings were never assigned raises ArgumentNullException.
		''' </summary>
		Public Function Clone() As Panzerprofile Implements ISimpleCloneable(Of Panzerprofile).Clone
			Return New Panzerprofile() With {
				.bSperre = bSperre, .iVerwendung = iVerwendung, .sProfArt = sProfArt, .sProfNr = sProfNr, .iStdPtr = iStdPtr,
					 .sFormel = sFormel, .eLgKorr = eLgKorr, .iStatus = iStatus, .sBez = sBez.Clone, .sSkizzeBereich = sSkizzeBereich.Clone,
					 .sSkizze = sSkizze.Clone, .sEinheit = sEinheit.Clone, .sKzEinheit = sKzEinheit.Clone, .bFarbneutral = bFarbneutral,
					 .bEndstab = bEndstab, .eBreite = eBreite, .eDeckBreite = eDeckBreite, .eDicke = eDicke, .eMechAbw = eMechAbw, .eTechAbw = eTechAbw,
					 .eKgLfm = eKgLfm, .iStck = iStck, .eLfm = eLfm, .eLaenge = eLaenge
											 }
		End Function

#End Region

	End Class

End Namespace
