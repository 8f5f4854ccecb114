' Defines two mutable record types with the same pattern as the glass-bead records: private fields
' behind pass-through properties, arrays created at declaration with a fixed size, and array
' setters that reject Nothing or a wrong length and otherwise copy into the existing array.
' TKSflgsystemProfil carries a Single, two Shorts, two Bytes and a three-element Byte array.
' TKSflgsystemVariante carries Short scalars, a Boolean, three non-null Strings, two four-element
' Short arrays and a two-element String array. Each Clone creates a new instance, whose
' constructor sets up the arrays, and then fills it through setters, Array.Copy and Utility.Clone.
#Region "Imports"

Option Explicit On
Option Infer Off
Option Strict On

#End Region

Namespace Types

	Public NotInheritable Class TKSflgsystemProfil
		Implements ISimpleCloneable(Of TKSflgsystemProfil)

		Private m_eDiffAI As Single

		Private m_iStdPtr As Short

		Private m_iLageBezug As Short

		Private m_yLage As Byte

		Private m_yWas As Byte

		''' <summary>
		''' Upper bound 2 gives three bytes; the setter requires exactly that length.
		''' </summary>
		Private m_yEckPtr(2) As Byte

		Public Sub New()
			Utility.Initialize(Of Byte)(yEckPtr, CByte(0))
		End Sub

		Public Property eDiffAI As Single
			Get
				Return m_eDiffAI
			End Get
			Set(value As Single)
				m_eDiffAI = value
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

		Public Property iLageBezug As Short
			Get
				Return m_iLageBezug
			End Get
			Set(value As Short)
				m_iLageBezug = value
			End Set
		End Property

		Public Property yLage As Byte
			Get
				Return m_yLage
			End Get
			Set(value As Byte)
				m_yLage = value
			End Set
		End Property

		Public Property yWas As Byte
			Get
				Return m_yWas
			End Get
			Set(value As Byte)
				m_yWas = value
			End Set
		End Property

		''' <summary>
		''' The getter exposes the backing array, so element writes by callers skip validation. The
		''' setter copies instead; for example, a four-byte array throws
		''' ArgumentOutOfRangeException.
		''' </summary>
		Public Property yEckPtr As Byte()
			Get
				Return m_yEckPtr
			End Get
			Set(value As Byte())
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				If m_yEckPtr.Length <> value.Length Then
					Throw New ArgumentOutOfRangeException("value")
				End If
				Array.Copy(value, m_yEckPtr, value.Length)
			End Set
		End Property

		''' <summary>
		''' Array.Copy targets result.yEckPtr, the clone's own array, so later element writes
		''' through either instance's getter stay separate.
		''' </summary>
		Public Function Clone() As TKSflgsystemProfil Implements ISimpleCloneable(Of TKSflgsystemProfil).Clone
			Dim result As TKSflgsystemProfil = New TKSflgsystemProfil
			result.eDiffAI = Me.eDiffAI
			result.iStdPtr = Me.iStdPtr
			result.iLageBezug = Me.iLageBezug
			result.yLage = Me.yLage
			result.yWas = Me.yWas
			Array.Copy(Me.yEckPtr, result.yEckPtr, Me.yEckPtr.Length)
			Return result
		End Function

	End Class

	Public NotInheritable Class TKSflgsystemVariante
		Implements ISimpleCloneable(Of TKSflgsystemVariante)

		Private m_iPtrAllg As Short

		Private m_iPtrEgBl As Short

		Private m_bSystemGedreht As Boolean

		''' <summary>
		''' Upper bound 3 gives four elements, the same as m_iFanz; both setters enforce a length of
		''' four.
		''' </summary>
		Private m_iFptr(3) As Short

		Private m_iFanz(3) As Short

		Private m_iZptr As Short

		Private m_iZanz As Short

		Private m_sKbez As String = String.Empty

		Private m_sBez As String = String.Empty

		Private m_sSystem As String = String.Empty

		Private m_sDruckText(1) As String

		''' <summary>
		''' Initialize receives the backing arrays through the getters, with zero for the Short
		''' arrays and String.Empty for sDruckText.
		''' </summary>
		Public Sub New()

			Utility.Initialize(Of Short)(iFptr, CShort(0))
			Utility.Initialize(Of Short)(iFanz, CShort(0))
			Utility.Initialize(Of String)(sDruckText, String.Empty)

		End Sub

		Public Property iPtrAllg As Short
			Get
				Return m_iPtrAllg
			End Get
			Set(value As Short)
				m_iPtrAllg = value
			End Set
		End Property

		Public Property iPtrEgBl As Short
			Get
				Return m_iPtrEgBl
			End Get
			Set(value As Short)
				m_iPtrEgBl = value
			End Set
		End Property

		Public Property bSystemGedreht As Boolean
			Get
				Return m_bSystemGedreht
			End Get
			Set(value As Boolean)
				m_bSystemGedreht = value
			End Set
		End Property

		Public Property iFptr As Short()
			Get
				Return m_iFptr
			End Get
			Set(value As Short())
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				If m_iFptr.Length <> value.Length Then
					Throw New ArgumentOutOfRangeException("value")
				End If
				Array.Copy(value, m_iFptr, value.Length)
			End Set
		End Property

		Public Property iFanz As Short()
			Get
				Return m_iFanz
			End Get
			Set(value As Short())
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				If m_iFanz.Length <> value.Length Then
					Throw New ArgumentOutOfRangeException("value")
				End If
				Array.Copy(value, m_iFanz, value.Length)
			End Set
		End Property

		Public Property iZptr As Short
			Get
				Return m_iZptr
			End Get
			Set(value As Short)
				m_iZptr = value
			End Set
		End Property

		Public Property iZanz As Short
			Get
				Return m_iZanz
			End Get
			Set(value As Short)
				m_iZanz = value
			End Set
		End Property

		Public Property sKbez As String
			Get
				Return m_sKbez
			End Get
			Set(value As String)
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				m_sKbez = value
			End Set
		End Property

		Public Property sBez As String
			Get
				Return m_sBez
			End Get
			Set(value As String)
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				m_sBez = value
			End Set
		End Property

		Public Property sSystem As String
			Get
				Return m_sSystem
			End Get
			Set(value As String)
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				m_sSystem = value
			End Set
		End Property

		Public Property sDruckText As String()
			Get
				Return m_sDruckText
			End Get
			Set(value As String())
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				If m_sDruckText.Length <> value.Length Then
					Throw New ArgumentOutOfRangeException("value")
				End If
				Array.Copy(value, m_sDruckText, value.Length)
			End Set
		End Property

		''' <summary>
		''' The String scalars pass the setters' null checks because the source fields start as
		''' String.Empty and can never be set to Nothing. The Short arrays are copied with
		''' Array.Copy and sDruckText with Utility.Clone, each into the new instance's own arrays.
		''' </summary>
		Public Function Clone() As TKSflgsystemVariante Implements ISimpleCloneable(Of TKSflgsystemVariante).Clone

			Dim value As TKSflgsystemVariante = New TKSflgsystemVariante
			value.iPtrAllg = iPtrAllg
			value.iPtrEgBl = iPtrEgBl
			value.bSystemGedreht = bSystemGedreht
			Array.Copy(iFptr, value.iFptr, iFptr.Length)
			Array.Copy(iFanz, value.iFanz, iFanz.Length)
			value.iZptr = iZptr
			value.iZanz = iZanz
			value.sKbez = sKbez
			value.sBez = sBez
			value.sSystem = sSystem
			Utility.Clone(sDruckText, value.sDruckText)
			Return value

		End Function

	End Class

End Namespace
