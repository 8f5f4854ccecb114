' Holds one record of two Shorts and three Chars and converts it to and from a byte array with
' ArchiveStream and the Utility helpers. Serialize writes the five values into a stream presized
' by SizeOf. Deserialize, which the byte-array constructor also runs, reads them back in the same
' order, so the byte layout is purely positional. Clone returns a value copy; all five fields are
' value types, so nothing is shared.
Imports Telbetra.Framework.IO

Namespace Types

	Public NotInheritable Class unterebene

		Implements ITransformable
		Implements ISimpleCloneable(Of unterebene)

		''' <summary>The version of this class. This is used for serialization purposes.</summary>
		Private Const s_Version As Integer = 1

		Private m_koord As Short
		Private m_typ As Char
		Private m_merkmal As Char
		Private m_kens As Char
		Private m_nrs As Short

		#Region "Construction"

		Public Sub New()
			' no initializing needed here
		End Sub

		Public Sub New(ByVal transformation() As Byte)
			' If Deserialize throws, the exception leaves this constructor and no instance reaches
			' the caller.
			Deserialize(transformation)
		End Sub

		#End Region

		#Region "Properties"

		Public Property koord() As Short
			Get
				Return m_koord
			End Get
			Set(ByVal Value As Short)
				m_koord = Value
			End Set
		End Property

		Public Property typ() As Char
			Get
				Return m_typ
			End Get
			Set(ByVal Value As Char)
				m_typ = Value
			End Set
		End Property

		Public Property merkmal() As Char
			Get
				Return m_merkmal
			End Get
			Set(ByVal Value As Char)
				m_merkmal = Value
			End Set
		End Property

		Public Property kens() As Char
			Get
				Return m_kens
			End Get
			Set(ByVal Value As Char)
				m_kens = Value
			End Set
		End Property

		Public Property nrs() As Short
			Get
				Return m_nrs
			End Get
			Set(ByVal Value As Short)
				m_nrs = Value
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
				' The order here must equal the order in Serialize and SizeOf. Version is exposed
				' but not read from the stream, so if the layout is reordered, the values are
				' assigned to the wrong fields without any error.
				Utility.Deserialize(archive, koord)
				Utility.Deserialize(archive, typ)
				Utility.Deserialize(archive, merkmal)
				Utility.Deserialize(archive, kens)
				Utility.Deserialize(archive, nrs)
			Finally
				' Runs even when a read throws, so the stream is closed on failing input while
				' fields already read keep their new values.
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

		Public Function Clone() As unterebene Implements ISimpleCloneable(Of unterebene).Clone
			Return New unterebene() With {
				.koord = koord,
				.typ = typ,
				.merkmal = merkmal,
				.kens = kens,
				.nrs = nrs
			}
		End Function

		Public Function SizeOf() As Integer Implements ITransformable.SizeOf
			' Sum of the five encoded sizes, which Serialize uses as the archive's initial size.
			Return 0 +
				Utility.SizeOf(koord) +
				Utility.SizeOf(typ) +
				Utility.SizeOf(merkmal) +
				Utility.SizeOf(kens) +
				Utility.SizeOf(nrs)
		End Function

		''' <summary>
		''' Transforms this real world object into a byte array.
		''' </summary>
		''' <returns>The byte array, containing the transformed object, ready to be persistet on disc.</returns>
		Public Function Serialize() As Byte() Implements ITransformable.Serialize
			Dim archive As New ArchiveStream(SizeOf())
			Dim transformation As Byte() = Nothing
			Try
				archive.WriteBytes(Utility.Serialize(koord))
				archive.WriteBytes(Utility.Serialize(typ))
				archive.WriteBytes(Utility.Serialize(merkmal))
				archive.WriteBytes(Utility.Serialize(kens))
				archive.WriteBytes(Utility.Serialize(nrs))
				' ToArray has to run before the Finally closes the stream.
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
