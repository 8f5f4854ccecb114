' Holds a record of a Short, two Singles, a three-element Short array and a Boolean, and converts
' it to and from bytes with ArchiveStream and the Utility helpers. Serialize, SizeOf and
' Deserialize handle the five values in the same order, so the byte layout is positional. The
' array keeps a length of three for the object's whole life: both constructors allocate it, the
' setter copies into it instead of replacing it, and Clone copies it element by element.
Imports Telbetra.Framework.IO

Namespace Types

	''' <summary>
	''' Describes the turned page area. Reference see Page
	''' </summary>
	Public NotInheritable Class UrBereichPunkt

		Implements ITransformable
		Implements ISimpleCloneable(Of UrBereichPunkt)

		''' <summary>The version of this class. This is used for serialization purposes.</summary>
		Private Const s_Version As Integer = 1

		Private m_iLage As Short
		Private m_ePx As Single
		Private m_ePy As Single
		Private m_iSeite() As Short
		Private m_bSperre As Boolean

		#Region "Construction"

		Public Sub New()
			' ReDim with upper bound 2 gives indices 0 to 2, so three elements.
			ReDim m_iSeite(2)
			Utility.Initialize(iSeite, 0S)
		End Sub

		Public Sub New(ByVal transformation() As Byte)
			' Allocated before Deserialize so that reading iSeite has an existing three-element
			' target; the setter refuses any other length.
			ReDim m_iSeite(2)
			Deserialize(transformation)
		End Sub

		#End Region

		#Region "Properties"

		Public Property iLage() As Short
			Get
				Return m_iLage
			End Get
			Set
				m_iLage = Value
			End Set
		End Property

		Public Property ePx() As Single
			Get
				Return m_ePx
			End Get
			Set
				m_ePx = Value
			End Set
		End Property

		Public Property ePy() As Single
			Get
				Return m_ePy
			End Get
			Set
				m_ePy = Value
			End Set
		End Property

		Public Property iSeite() As Short()
			Get
				' Returns the internal array itself, so writes into the returned array change this
				' instance.
				Return m_iSeite
			End Get
			Set(ByVal Value() As Short)
				If Value Is Nothing Then Throw New ArgumentNullException("value")
				' Example: with the three-element array in place, a value of length 4 throws here
				' and leaves the stored elements unchanged.
				If m_iSeite.Length <> Value.Length Then Throw New ArgumentOutOfRangeException("value")
				' Copies into the existing array, so the caller's array is not kept and later
				' changes to it do not reach this instance.
				Array.Copy(Value, m_iSeite, Value.Length)
			End Set
		End Property

		Public Property bSperre() As Boolean
			Get
				Return m_bSperre
			End Get
			Set(ByVal Value As Boolean)
				m_bSperre = Value
			End Set
		End Property

		#End Region

		#Region "ITransformable Implementation"

		''' <summary>
		''' Reconstruct the realworld object from the given binary stream.
		''' </summary>
		''' <param name="transformation">The binary data, representing a serialized version of this instance.</param>
		Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
			Dim archive As New ArchiveStream(transformation)
			Try
				Utility.Deserialize(archive, iLage)
				Utility.Deserialize(archive, ePx)
				Utility.Deserialize(archive, ePy)
				Utility.Deserialize(archive, iSeite)
				Utility.Deserialize(archive, bSperre)
			Finally
				archive.Flush()
				archive.Close()
			End Try
		End Sub

		Public ReadOnly Property Version() As Integer Implements ITransformable.Version
			Get
				Return s_Version
			End Get
		End Property

		#End Region

		#Region "ISimpleCloneable Implementation"

		Public Function Clone() As UrBereichPunkt Implements ISimpleCloneable(Of UrBereichPunkt).Clone
			Dim clon As New UrBereichPunkt()
			clon.iLage = iLage
			clon.ePx = ePx
			clon.ePy = ePy
			' The new instance already owns its own three-element array from its constructor, so
			' copying into it keeps the clone independent of this one.
			Array.Copy(Me.iSeite, clon.iSeite, Me.iSeite.Length)
			clon.bSperre = bSperre
			Return clon
		End Function

		Public Function SizeOf() As Integer Implements ITransformable.SizeOf
			' Serialize sizes its archive from this sum; the iSeite term stands for the whole
			' three-element array.
			Return 0 +
				Utility.SizeOf(iLage) +
				Utility.SizeOf(ePx) +
				Utility.SizeOf(ePy) +
				Utility.SizeOf(iSeite) +
				Utility.SizeOf(bSperre)
		End Function

		''' <summary>
		''' Transforms this real world object into a byte array.
		''' </summary>
		''' <returns>The byte array, containing the transformed object, ready to be persistet on disc.</returns>
		Public Function Serialize() As Byte() Implements ITransformable.Serialize
			Dim archive As New ArchiveStream(SizeOf())
			Dim transformation As Byte() = Nothing
			Try
				archive.WriteBytes(Utility.Serialize(iLage))
				archive.WriteBytes(Utility.Serialize(ePx))
				archive.WriteBytes(Utility.Serialize(ePy))
				archive.WriteBytes(Utility.Serialize(iSeite))
				archive.WriteBytes(Utility.Serialize(bSperre))
				transformation = archive.ToArray()
			Finally
				archive.Flush()
				archive.Close()
			End Try
			Return transformation
		End Function

		#End Region

	End Class

End Namespace
