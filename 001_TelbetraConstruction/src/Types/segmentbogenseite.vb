' Stores three Char values, two Shorts, an echtkoord, a Single and two three-element Short arrays,
' and implements cloning and byte conversion for them. SizeOf totals each member's encoded size,
' Serialize writes the members into a stream presized with that total, and Deserialize reads them
' back in the identical order. Clone produces an independent copy: the echtkoord is cloned, and
' the Short arrays are copied value by value into the copy's own arrays.
Imports Telbetra.Framework

Namespace Types
Public NotInheritable Class Segmentbogenseite
	Implements ISimpleCloneable(Of Segmentbogenseite)
	Implements ITransformable

#Region "Declarations"
	''' <summary>
	''' Char fields start as the null character until set or deserialized. Each is written with the
	''' Char encoding that SizeOf also counts.
	''' </summary>
	Private m_kz As Char
	Private m_snr As Short
	Private m_ptr As Short
	Private m_typ As Char
	Private m_kurs As Char
	Private m_innen As New echtkoord
	Private m_breite As Single
	''' <summary>
	''' An upper bound of 2 gives both arrays three elements, and their setters accept only arrays
	''' of that length.
	''' </summary>
	Private m_vart(2) As Short
	Private m_vbptr(2) As Short
	Private Const s_Version As Integer = 1
#End Region

#Region "Constructors"
	Public Sub New()
		' The fill value is given as a Short through CShort, so it matches the element type of the
		' Short arrays.
		Utility.Initialize(vart, CShort(0))
		Utility.Initialize(vbptr, CShort(0))
	End Sub

	Public Sub New(transformation() As Byte)
		Deserialize(transformation)
	End Sub
#End Region

#Region "Properties"
	Public Property kz As Char
		Get
			Return m_kz
		End Get
		Set(ByVal value As Char)
			m_kz = value
		End Set
	End Property

	Public Property snr As Short
		Get
			Return m_snr
		End Get
		Set(ByVal value As Short)
			m_snr = value
		End Set
	End Property

	Public Property ptr As Short
		Get
			Return m_ptr
		End Get
		Set(ByVal value As Short)
			m_ptr = value
		End Set
	End Property

	Public Property typ As Char
		Get
			Return m_typ
		End Get
		Set(ByVal value As Char)
			m_typ = value
		End Set
	End Property

	Public Property kurs As Char
		Get
			Return m_kurs
		End Get
		Set(ByVal value As Char)
			m_kurs = value
		End Set
	End Property

	Public Property innen As echtkoord
		Get
			Return m_innen
		End Get
		Set(ByVal value As echtkoord)
			If value Is Nothing Then
				Throw New ArgumentNullException("value")
			Else
				m_innen = value
			End If
		End Set
	End Property

	Public Property breite As Single
		Get
			Return m_breite
		End Get
		Set(ByVal value As Single)
			m_breite = value
		End Set
	End Property

	''' <summary>
	''' The getter returns the internal array, so callers may change elements in place. Assigning
	''' copies the three Short values in, and a longer or shorter array throws before anything is
	''' copied.
	''' </summary>
	Public Property vart As Short()
		Get
			Return m_vart
		End Get
		Set(ByVal value As Short())
			If value Is Nothing Then
				Throw New ArgumentNullException("value")
			ElseIf (m_vart.Length <> value.Length) Then
				Throw New ArgumentOutOfRangeException("value")
			Else
				Array.Copy(value, m_vart, value.Length)
			End If
		End Set
	End Property

	Public Property vbptr As Short()
		Get
			Return m_vbptr
		End Get
		Set(ByVal value As Short())
			If value Is Nothing Then
				Throw New ArgumentNullException("value")
			ElseIf (m_vbptr.Length <> value.Length) Then
				Throw New ArgumentOutOfRangeException("value")
			Else
				Array.Copy(value, m_vbptr, value.Length)
			End If
		End Set
	End Property
#End Region

#Region "Interfaces"

	Public ReadOnly Property Version As Integer Implements ITransformable.Version
		Get
			Return s_Version
		End Get
	End Property

	''' <summary>
	''' Reads in exactly the order Serialize writes: kz, snr, ptr, typ, kurs, innen, breite, vart,
	''' vbptr. A change to this order must be made in all three of Serialize, Deserialize and
	''' SizeOf, or every later value is read from the wrong bytes.
	''' </summary>
	Public Sub Deserialize(transformation() As Byte) Implements ITransformable.Deserialize
		Dim a As New IO.ArchiveStream(transformation)
		Try
			Utility.Deserialize(a, kz)
			Utility.Deserialize(a, snr)
			Utility.Deserialize(a, ptr)
			Utility.Deserialize(a, typ)
			Utility.Deserialize(a, kurs)
			Utility.Deserialize(a, innen)
			Utility.Deserialize(a, breite)
			Utility.Deserialize(Of Short)(a, vart)
			Utility.Deserialize(Of Short)(a, vbptr)
		Finally
			a.Flush()
			a.Close()
		End Try
	End Sub

	Public Function Clone() As Segmentbogenseite Implements ISimpleCloneable(Of Segmentbogenseite).Clone
		Dim result As New Segmentbogenseite
		result.kz = kz
		result.snr = snr
		result.ptr = ptr
		result.typ = typ
		result.kurs = kurs
		result.innen = innen.Clone
		result.breite = breite
		Array.Copy(vart, result.vart, vart.Length)
		Array.Copy(vbptr, result.vbptr, vbptr.Length)
		Return result
	End Function

	Public Function SizeOf() As Integer Implements ITransformable.SizeOf
		Return 0 + _
			Utility.SizeOf(Of Char)(kz) + _
			Utility.SizeOf(Of Short)(snr) + _
			Utility.SizeOf(Of Short)(ptr) + _
			Utility.SizeOf(Of Char)(typ) + _
			Utility.SizeOf(Of Char)(kurs) + _
			Utility.SizeOf(innen) + _
			Utility.SizeOf(Of Single)(breite) + _
			Utility.SizeOf(Of Short)(vart) + _
			Utility.SizeOf(Of Short)(vbptr)
	End Function

	Public Function Serialize() As Byte() Implements ITransformable.Serialize
		Dim result As Byte() = Nothing
		Dim a As New IO.ArchiveStream(SizeOf)
		Try
			a.WriteBytes(Utility.Serialize(Of Char)(kz))
			a.WriteBytes(Utility.Serialize(Of Short)(snr))
			a.WriteBytes(Utility.Serialize(Of Short)(ptr))
			a.WriteBytes(Utility.Serialize(Of Char)(typ))
			a.WriteBytes(Utility.Serialize(Of Char)(kurs))
			a.WriteBytes(Utility.Serialize(innen))
			a.WriteBytes(Utility.Serialize(Of Single)(breite))
			a.WriteBytes(Utility.Serialize(Of Short)(vart))
			a.WriteBytes(Utility.Serialize(Of Short)(vbptr))
			result = a.ToArray
		Finally
			a.Flush()
			a.Close()
		End Try
		Return result
	End Function
#End Region

End Class
End Namespace
