' Holds a set of Single and Short values, a string collection and a coordinate array, and turns
' them into a flat byte array and back through ITransformable. Serialize sizes an ArchiveStream
' with SizeOf and then appends each member's bytes in a fixed order. Deserialize reads the same
' members back in that same order from a stream over the given bytes, so all three methods must
' list the fields identically. Clone builds a parameterless instance and copies every member into
' it, cloning the string collection and coordinates rather than sharing them. The array properties
' keep their own fixed-length storage and copy any incoming array into it.
Imports Telbetra.Framework
Imports Telbetra.Construction.Text

Namespace Types
Public NotInheritable Class Segmentzusatz
	Implements ISimpleCloneable(Of Segmentzusatz)
	Implements ITransformable

#Region "Declarations"
	Private m_mpx As Single
	Private m_mpy As Single
	Private m_aussenrad As Single
	Private m_innenrad As Single
	Private m_vken As New FixedStringCollection(2, 1)
	''' <summary>
	''' VB bounds are upper indices, so wiha holds three elements (0 to 2) and i holds five (0 to
	''' 4); these are the exact lengths the array setters demand.
	''' </summary>
	Private m_wiha(2) As echtkoord
	Private m_i(4) As Single
	Private m_ofw As Single
	Private m_anzseg As Short
	Private m_segbreite As Short
	Private m_istbreite As Single
	Private Const s_Version As Integer = 1
#End Region

#Region "Constructors"
	Public Sub New()
		' Only this constructor fills the arrays through Utility.Initialize; the byte-array
		' constructor leaves their contents to Deserialize.
		Utility.Initialize(wiha)
		Utility.Initialize(i, 0)
	End Sub

	Public Sub New(transformation() As Byte)
		Deserialize(transformation)
	End Sub
#End Region

#Region "Properties"
	Public Property mpx As Single
		Get
			Return m_mpx
		End Get
		Set(ByVal value As Single)
			m_mpx = value
		End Set
	End Property

	Public Property mpy As Single
		Get
			Return m_mpy
		End Get
		Set(ByVal value As Single)
			m_mpy = value
		End Set
	End Property

	Public Property aussenrad As Single
		Get
			Return m_aussenrad
		End Get
		Set(ByVal value As Single)
			m_aussenrad = value
		End Set
	End Property

	Public Property innenrad As Single
		Get
			Return m_innenrad
		End Get
		Set(ByVal value As Single)
			m_innenrad = value
		End Set
	End Property

	Public Property vken As FixedStringCollection
		Get
			Return m_vken
		End Get
		Set(ByVal value As FixedStringCollection)
			If value Is Nothing Then
				Throw New ArgumentNullException("value")
			Else
				m_vken = value
			End If
		End Set
	End Property

	''' <summary>
	''' The getter returns the live internal array, so element writes by callers change this object
	''' directly. Assigning a new array instead copies it element by element and throws unless it
	''' has exactly three elements. Because echtkoord is a reference type, Array.Copy copies
	''' references, so the elements stay shared with the caller's array.
	''' </summary>
	Public Property wiha As echtkoord()
		Get
			Return m_wiha
		End Get
		Set(ByVal value As echtkoord())
			If value Is Nothing Then
				Throw New ArgumentNullException("value")
			ElseIf (m_wiha.Length <> value.Length) Then
				Throw New ArgumentOutOfRangeException("value")
			Else
				Array.Copy(value, m_wiha, value.Length)
			End If
		End Set
	End Property

	Public Property i As Single()
		Get
			Return m_i
		End Get
		Set(ByVal value As Single())
			If value Is Nothing Then
				Throw New ArgumentNullException("value")
			ElseIf (m_i.Length <> value.Length) Then
				Throw New ArgumentOutOfRangeException("value")
			Else
				Array.Copy(value, m_i, value.Length)
			End If
		End Set
	End Property

	Public Property ofw As Single
		Get
			Return m_ofw
		End Get
		Set(ByVal value As Single)
			m_ofw = value
		End Set
	End Property

	Public Property anzseg As Short
		Get
			Return m_anzseg
		End Get
		Set(ByVal value As Short)
			m_anzseg = value
		End Set
	End Property

	Public Property segbreite As Short
		Get
			Return m_segbreite
		End Get
		Set(ByVal value As Short)
			m_segbreite = value
		End Set
	End Property

	Public Property istbreite As Single
		Get
			Return m_istbreite
		End Get
		Set(ByVal value As Single)
			m_istbreite = value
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
	''' Reads from the start in the order Serialize writes: four Singles, the collection, the three
	''' coordinates, the five Singles of i, ofw, the two Shorts, then istbreite. Reordering any line
	''' here without the same change in Serialize and SizeOf shifts every later field. The Finally
	''' block closes the stream even if a read throws.
	''' </summary>
	Public Sub Deserialize(transformation() As Byte) Implements ITransformable.Deserialize
		Dim a As New IO.ArchiveStream(transformation)
		Try
			Utility.Deserialize(a, mpx)
			Utility.Deserialize(a, mpy)
			Utility.Deserialize(a, aussenrad)
			Utility.Deserialize(a, innenrad)
			Utility.Deserialize(a, vken)
			Utility.Deserialize(a, wiha)
			Utility.Deserialize(Of Single)(a, i)
			Utility.Deserialize(a, ofw)
			Utility.Deserialize(a, anzseg)
			Utility.Deserialize(a, segbreite)
			Utility.Deserialize(a, istbreite)
		Finally
			a.Flush()
			a.Close()
		End Try
	End Sub

	Public Function Clone() As Segmentzusatz Implements ISimpleCloneable(Of Segmentzusatz).Clone
		Dim result As New Segmentzusatz
		result.mpx = mpx
		result.mpy = mpy
		result.aussenrad = aussenrad
		result.innenrad = innenrad
		result.vken = vken.Clone
		Utility.Clone(wiha, result.wiha)
		' Copies into the array the new instance already owns; Single is a value type, so the
		' copied values are fully independent of this object.
		Array.Copy(i, result.i, i.Length)
		result.ofw = ofw
		result.anzseg = anzseg
		result.segbreite = segbreite
		result.istbreite = istbreite
		Return result
	End Function

	Public Function SizeOf() As Integer Implements ITransformable.SizeOf
		Return 0 + _
			Utility.SizeOf(Of Single)(mpx) + _
			Utility.SizeOf(Of Single)(mpy) + _
			Utility.SizeOf(Of Single)(aussenrad) + _
			Utility.SizeOf(Of Single)(innenrad) + _
			Utility.SizeOf(vken) + _
			Utility.SizeOf(wiha) + _
			Utility.SizeOf(Of Single)(i) + _
			Utility.SizeOf(Of Single)(ofw) + _
			Utility.SizeOf(Of Short)(anzseg) + _
			Utility.SizeOf(Of Short)(segbreite) + _
			Utility.SizeOf(Of Single)(istbreite)
	End Function

	Public Function Serialize() As Byte() Implements ITransformable.Serialize
		Dim result As Byte() = Nothing
		Dim a As New IO.ArchiveStream(SizeOf)
		Try
			a.WriteBytes(Utility.Serialize(Of Single)(mpx))
			a.WriteBytes(Utility.Serialize(Of Single)(mpy))
			a.WriteBytes(Utility.Serialize(Of Single)(aussenrad))
			a.WriteBytes(Utility.Serialize(Of Single)(innenrad))
			a.WriteBytes(Utility.Serialize(vken))
			a.WriteBytes(Utility.Serialize(wiha))
			a.WriteBytes(Utility.Serialize(Of Single)(i))
			a.WriteBytes(Utility.Serialize(Of Single)(ofw))
			a.WriteBytes(Utility.Serialize(Of Short)(anzseg))
			a.WriteBytes(Utility.Serialize(Of Short)(segbreite))
			a.WriteBytes(Utility.Serialize(Of Single)(istbreite))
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
