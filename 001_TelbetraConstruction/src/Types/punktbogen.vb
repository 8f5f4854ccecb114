' Holds six single-precision values and one character, with cloning and byte conversion through
' ArchiveStream. Serialize, Deserialize and SizeOf all take the fields in the order rs, rh, gx,
' gy, st, wi, kz, and that order is the byte layout. The first six fields share one type, so a
' reordering among them still reads without error but silently moves values between fields. For
' that reason the three lists must be changed together.
Imports Telbetra.Construction.Types

Namespace Types

	Public NotInheritable Class punktbogen
		Implements ISimpleCloneable(Of punktbogen), ITransformable

#Region "Constants"

		''' <summary>
		''' Returned only by Version; Serialize does not put it into the bytes.
		''' </summary>
		Private Const s_Version As Integer = 1

#End Region

#Region "Constructors"

		Sub New()
			MyBase.New()
		End Sub

		''' <summary>
		''' Fills the new object only from the bytes. An exception from Deserialize propagates out
		''' of New, so no object is produced.
		''' </summary>
		Sub New(ByVal transformation As Byte())
			Deserialize(transformation)
		End Sub

#End Region

#Region "Fields"

		Private m_rs As Single
		Private m_rh As Single
		Private m_gx As Single
		Private m_gy As Single
		Private m_st As Single
		Private m_wi As Single
		''' <summary>
		''' The only non-Single field, and the last one written and read. Anything appended after it
		''' must be added to Serialize, Deserialize and SizeOf alike.
		''' </summary>
		Private m_kz As Char

#End Region

#Region "Properties"

		Public Property rs() As Single
			Get
				Return m_rs
			End Get
			Set(ByVal Value As Single)
				m_rs = Value
			End Set
		End Property

		Public Property rh() As Single
			Get
				Return m_rh
			End Get
			Set(ByVal Value As Single)
				m_rh = Value
			End Set
		End Property

		Public Property gx() As Single
			Get
				Return m_gx
			End Get
			Set(ByVal Value As Single)
				m_gx = Value
			End Set
		End Property

		Public Property gy() As Single
			Get
				Return m_gy
			End Get
			Set(ByVal Value As Single)
				m_gy = Value
			End Set
		End Property

		Public Property st() As Single
			Get
				Return m_st
			End Get
			Set(ByVal Value As Single)
				m_st = Value
			End Set
		End Property

		Public Property wi() As Single
			Get
				Return m_wi
			End Get
			Set(ByVal Value As Single)
				m_wi = Value
			End Set
		End Property

		Public Property kz() As Char
			Get
				Return m_kz
			End Get
			Set(ByVal Value As Char)
				m_kz = Value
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

#Region "ITransformable"

		Public ReadOnly Property Version() As Integer Implements ITransformable.Version
			Get
				Return s_Version
			End Get
		End Property

		''' <summary>
		''' The Finally block closes the stream even when a read throws, and the exception still
		''' reaches the caller.
		''' </summary>
		Public Sub Deserialize(ByVal transformation As Byte()) Implements ITransformable.Deserialize
			Dim stream As New Telbetra.Framework.IO.ArchiveStream(transformation)
			Try
				Utility.Deserialize(stream, Me.rs)
				Utility.Deserialize(stream, Me.rh)
				Utility.Deserialize(stream, Me.gx)
				Utility.Deserialize(stream, Me.gy)
				Utility.Deserialize(stream, Me.st)
				Utility.Deserialize(stream, Me.wi)
				Utility.Deserialize(stream, Me.kz)
			Finally
				stream.Flush()
				stream.Close()
			End Try
		End Sub

#End Region

#Region "ISimpleCloneable Members"

		''' <summary>
		''' All seven fields are value types, so assigning them one by one yields a fully separate
		''' copy.
		''' </summary>
		Public Function Clone() As punktbogen Implements ISimpleCloneable(Of punktbogen).Clone
			Dim other As New punktbogen()
			With other
				.rs = Me.rs
				.rh = Me.rh
				.gx = Me.gx
				.gy = Me.gy
				.st = Me.st
				.wi = Me.wi
				.kz = Me.kz
			End With
			Return other
		End Function

		Public Function SizeOf() As Integer Implements ITransformable.SizeOf
			Return 0 _
				 + Utility.SizeOf(Me.rs) _
				 + Utility.SizeOf(Me.rh) _
				 + Utility.SizeOf(Me.gx) _
				 + Utility.SizeOf(Me.gy) _
				 + Utility.SizeOf(Me.st) _
				 + Utility.SizeOf(Me.wi) _
				 + Utility.SizeOf(Me.kz)
		End Function

		Public Function Serialize() As Byte() Implements ITransformable.Serialize
			Dim result As Byte() = Nothing
			' The capacity comes from SizeOf, which has to count the same seven fields written
			' below in the same set.
			Dim stream As New Telbetra.Framework.IO.ArchiveStream(Me.SizeOf())
			Try
				stream.WriteBytes(Utility.Serialize(Me.rs))
				stream.WriteBytes(Utility.Serialize(Me.rh))
				stream.WriteBytes(Utility.Serialize(Me.gx))
				stream.WriteBytes(Utility.Serialize(Me.gy))
				stream.WriteBytes(Utility.Serialize(Me.st))
				stream.WriteBytes(Utility.Serialize(Me.wi))
				stream.WriteBytes(Utility.Serialize(Me.kz))
				result = stream.ToArray()
			Finally
				stream.Flush()
				stream.Close()
			End Try
			Return result
		End Function

#End Region

	End Class

End Namespace
