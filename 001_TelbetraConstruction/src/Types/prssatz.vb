' Holds seven shorts, a character and two FixedStringCollection values, and supports only cloning,
' with no byte serialization. Clone copies the value fields directly and clones each collection,
' so the copy shares no collection with the original.
Imports Telbetra.Construction.Types

Namespace Types

	Public NotInheritable Class prssatz
		Implements ISimpleCloneable(Of prssatz)

#Region "Constants"
#End Region

#Region "Fields"

		Private m_kode As Short
		Private m_ax As Short
		Private m_ay As Short
		Private m_ex As Short
		Private m_ey As Short
		Private m_nr1 As Short
		Private m_nr2 As Short
		''' <summary>
		''' Both collections are created along with the object. The setters reject Nothing, so koppl
		''' and kpsys are never Nothing.
		''' </summary>
		Private m_koppl As New Text.FixedStringCollection(2, 1)
		Private m_ident As Char
		Private m_kpsys As New Text.FixedStringCollection(2, 20)

#End Region

#Region "Properties"

		Public Property kode() As Short
			Get
				Return m_kode
			End Get
			Set(ByVal Value As Short)
				m_kode = Value
			End Set
		End Property

		Public Property ax() As Short
			Get
				Return m_ax
			End Get
			Set(ByVal Value As Short)
				m_ax = Value
			End Set
		End Property

		Public Property ay() As Short
			Get
				Return m_ay
			End Get
			Set(ByVal Value As Short)
				m_ay = Value
			End Set
		End Property

		Public Property ex() As Short
			Get
				Return m_ex
			End Get
			Set(ByVal Value As Short)
				m_ex = Value
			End Set
		End Property

		Public Property ey() As Short
			Get
				Return m_ey
			End Get
			Set(ByVal Value As Short)
				m_ey = Value
			End Set
		End Property

		Public Property nr1() As Short
			Get
				Return m_nr1
			End Get
			Set(ByVal Value As Short)
				m_nr1 = Value
			End Set
		End Property

		Public Property nr2() As Short
			Get
				Return m_nr2
			End Get
			Set(ByVal Value As Short)
				m_nr2 = Value
			End Set
		End Property

		Public Property koppl() As Text.FixedStringCollection
			Get
				Return m_koppl
			End Get
			Set(ByVal Value As Text.FixedStringCollection)
				' The collection is kept by reference, not copied, so later changes made through
				' the caller's variable show up here as well.
				If Value Is Nothing Then Throw New ArgumentNullException("value")
				m_koppl = Value
			End Set
		End Property

		Public Property ident() As Char
			Get
				Return m_ident
			End Get
			Set(ByVal Value As Char)
				m_ident = Value
			End Set
		End Property

		Public Property kpsys() As Text.FixedStringCollection
			Get
				Return m_kpsys
			End Get
			Set(ByVal Value As Text.FixedStringCollection)
				' Same rule as koppl: Nothing is rejected and the given collection is shared, not
				' copied.
				If Value Is Nothing Then Throw New ArgumentNullException("value")
				m_kpsys = Value
			End Set
		End Property

#End Region

#Region "ctors() and finalizers"
#End Region

#Region "Private variables and methods"
#End Region

#Region "Methods"
#End Region

#Region "Base class method overrides"
#End Region

#Region "ISimpleCloneable Members"

		Public Function Clone() As prssatz Implements ISimpleCloneable(Of prssatz).Clone
			Dim other As New prssatz()
			With other
				.kode = Me.kode
				.ax = Me.ax
				.ay = Me.ay
				.ex = Me.ex
				.ey = Me.ey
				.nr1 = Me.nr1
				.nr2 = Me.nr2
				' Cloning each collection rather than assigning it keeps the copy's koppl and
				' kpsys separate from this object's.
				.koppl = Me.koppl.Clone()
				.ident = Me.ident
				.kpsys = Me.kpsys.Clone()
			End With
			Return other
		End Function

#End Region

	End Class

End Namespace
