' Holds one record of Int16, Single and Boolean values, three FixedString texts and three
' fixed-size arrays, and deep-copies it in Clone. Each FixedString setter rebuilds the incoming
' value with the current field's Length. Each array setter copies elements into the existing
' array, so lengths and array identity never change after construction. The constructor gives all
' three arrays their starting values.
Option Explicit On
Imports Telbetra.Framework
Imports Telbetra.Framework.IO
Imports Telbetra.Construction.Text

Namespace Types
	Public NotInheritable Class THSglassprossequer
		Implements ISimpleCloneable(Of THSglassprossequer)


#Region "Felder"

		Private m_bDickeBearbeitbar As Boolean
		Private m_iKenn As Int16
		''' <summary>
		''' The length given here is what the profnr setter reuses through m_profnr.Length, so 11 is
		''' passed again on every later assignment.
		''' </summary>
		Private m_profnr As New FixedString(11)
		Private m_sBez As New FixedString(30)
		Private m_loptr As Int16
		Private m_ruptr As Int16
		Private m_iZptr As Int16
		Private m_iZanz As Int16
		Private m_sSkizze As New FixedString(8)
		Private m_iBrCheck As Int16
		''' <summary>
		''' VB array bounds are upper indices, so this array holds two elements (0 and 1). Likewise
		''' m_eDicke has four and m_sDruckText has two.
		''' </summary>
		Private m_eBrMinMax(1) As [Single]
		Private m_eZuBrZus As [Single]
		Private m_eDicke(3) As [Single]
		Private m_sDruckText(1) As [String]

#End Region

#Region "Konstruktor"

		Public Sub New()
			Utility.Initialize(eBrMinMax, 0.0F)
			Utility.Initialize(eDicke, 0.0F)
			' A new String array starts with Nothing in every slot, while the Single arrays
			' already start at zero. This call is what gives the sDruckText slots their
			' String.Empty starting values.
			Utility.Initialize(sDruckText, String.Empty)
		End Sub

#End Region

#Region "Eigenschaften"

		Public Property bDickeBearbeitbar() As Boolean
			Get
				Return m_bDickeBearbeitbar
			End Get
			Set(ByVal value As Boolean)
				m_bDickeBearbeitbar = value
			End Set
		End Property

		Public Property iKenn() As Int16
			Get
				Return m_iKenn
			End Get
			Set(ByVal value As Int16)
				m_iKenn = value
			End Set
		End Property

		Public Property profnr() As FixedString
			Get
				Return m_profnr
			End Get
			Set(ByVal value As FixedString)
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				' Passing the current Length rather than value's own length keeps the field at its
				' declared size, whatever length the caller's FixedString has.
				m_profnr = New FixedString(m_profnr.Length, value)
			End Set
		End Property

		Public Property sBez() As FixedString
			Get
				Return m_sBez
			End Get
			Set(ByVal value As FixedString)
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				m_sBez = New FixedString(m_sBez.Length, value)
			End Set
		End Property

		Public Property loptr() As Int16
			Get
				Return m_loptr
			End Get
			Set(ByVal value As Int16)
				m_loptr = value
			End Set
		End Property

		Public Property ruptr() As Int16
			Get
				Return m_ruptr
			End Get
			Set(ByVal value As Int16)
				m_ruptr = value
			End Set
		End Property

		Public Property iZptr() As Int16
			Get
				Return m_iZptr
			End Get
			Set(ByVal value As Int16)
				m_iZptr = value
			End Set
		End Property

		Public Property iZanz() As Int16
			Get
				Return m_iZanz
			End Get
			Set(ByVal value As Int16)
				m_iZanz = value
			End Set
		End Property

		Public Property sSkizze() As FixedString
			Get
				Return m_sSkizze
			End Get
			Set(ByVal value As FixedString)
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				m_sSkizze = New FixedString(m_sSkizze.Length, value)
			End Set
		End Property

		Public Property iBrCheck() As Int16
			Get
				Return m_iBrCheck
			End Get
			Set(ByVal value As Int16)
				m_iBrCheck = value
			End Set
		End Property

		Public Property eBrMinMax() As [Single]()
			Get
				Return m_eBrMinMax
			End Get
			Set(ByVal value As Single())
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				' Example: m_eBrMinMax has two elements, so assigning a three-element array throws
				' ArgumentOutOfRangeException and nothing is copied. A two-element array
				' overwrites both slots of the existing array. The getter returns that same array,
				' so callers can also change single elements in place.
				If m_eBrMinMax.Length <> value.Length Then
					Throw New ArgumentOutOfRangeException("value")
				End If
				Array.Copy(value, m_eBrMinMax, value.Length)
			End Set
		End Property

		Public Property eZuBrZus() As [Single]
			Get
				Return m_eZuBrZus
			End Get
			Set(ByVal value As [Single])
				m_eZuBrZus = value
			End Set
		End Property

		Public Property eDicke() As [Single]()
			Get
				Return m_eDicke
			End Get
			Set(ByVal value As Single())
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				If m_eDicke.Length <> value.Length Then
					Throw New ArgumentOutOfRangeException("value")
				End If
				Array.Copy(value, m_eDicke, value.Length)
			End Set
		End Property

		Public Property sDruckText() As [String]()
			Get
				Return m_sDruckText
			End Get
			Set(ByVal value As [String]())
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				If m_sDruckText.Length <> value.Length Then
					Throw New ArgumentOutOfRangeException("value")
				End If
				Array.Copy(value, m_sDruckText, value.Length)
			End Set
		End Property

#End Region

#Region "Methoden"

		Public Function Clone() As THSglassprossequer Implements ISimpleCloneable(Of THSglassprossequer).Clone
			Dim result As New THSglassprossequer

			result.bDickeBearbeitbar = bDickeBearbeitbar
			result.iKenn = iKenn
			' The cloned FixedString then goes through the setter, which builds yet another
			' FixedString at the declared length, so the copy never holds the source's FixedString
			' objects.
			result.profnr = profnr.Clone
			result.sBez = sBez.Clone
			result.loptr = loptr
			result.ruptr = ruptr
			result.iZptr = iZptr
			result.iZanz = iZanz
			result.sSkizze = sSkizze.Clone
			result.iBrCheck = iBrCheck

			' Copies into the arrays the new instance already owns, so the source and the copy
			' keep separate arrays. The lengths match because they are fixed at the field
			' declarations.
			Array.Copy(eBrMinMax, result.eBrMinMax, eBrMinMax.Length)

			result.eZuBrZus = eZuBrZus

			Array.Copy(eDicke, result.eDicke, eDicke.Length)

			Utility.Clone(sDruckText, result.sDruckText)

			Return result
		End Function

#End Region


	End Class
End Namespace
