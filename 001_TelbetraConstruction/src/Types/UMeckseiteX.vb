' Holds a five-field record (four single bytes and one Byte2) and converts it to and from a flat
' byte array using the framework's ArchiveStream and Utility helpers. Serialize writes the fields
' in a fixed order into a stream created with the total from SizeOf. Deserialize reads them back
' in that same order, so the field lists in Deserialize, SizeOf and Serialize must stay aligned.
' Clone gives the copy its own nr through Byte2.Clone, while the byte fields copy by value.
Imports Telbetra.Framework.Serialization
Imports Telbetra.Framework.IO
Imports System
Imports System.Linq
Imports Telbetra.Framework

Namespace Types

	Public NotInheritable Class UMeckseiteX
		Implements ISimpleCloneable(Of UMeckseiteX)
		Implements ITransformable

		Private m_kenn As Byte
		''' <summary>
		''' Created up front so nr is never Nothing; the nr setter rejects Nothing to keep that
		''' true.
		''' </summary>
		Private m_nr As Byte2 = New Byte2()
		Private m_vb As Byte
		Private m_zwischen As Byte
		Private m_sitz As Byte

		Public Sub New()

		End Sub

		''' <summary>
		''' Expects bytes in the layout Serialize writes, field by field in the same order.
		''' </summary>
		Public Sub New(transformation As Byte())

			Deserialize(transformation)

		End Sub

		Public Property kenn As Byte
			Get
				Return m_kenn
			End Get
			Set(value As Byte)
				m_kenn = value
			End Set
		End Property

		Public Property nr As Byte2
			Get
				Return m_nr
			End Get
			Set(value As Byte2)
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				m_nr = value
			End Set
		End Property

		Public Property vb As Byte
			Get
				Return m_vb
			End Get
			Set(value As Byte)
				m_vb = value
			End Set
		End Property

		Public Property zwischen As Byte
			Get
				Return m_zwischen
			End Get
			Set(value As Byte)
				m_zwischen = value
			End Set
		End Property

		Public Property sitz As Byte
			Get
				Return m_sitz
			End Get
			Set(value As Byte)
				m_sitz = value
			End Set
		End Property

		''' <summary>
		''' Reported only through ITransformable; Serialize does not write it into the byte array.
		''' </summary>
		Private Const s_Version As Integer = 1

		Public ReadOnly Property Version As Integer Implements ITransformable.Version
			Get
				Return s_Version
			End Get
		End Property

		Public Sub Deserialize(transformation As Byte()) Implements ITransformable.Deserialize
			Dim stream As New ArchiveStream(transformation)
			Try
				' Each call receives the property rather than m_kenn, so any value the call writes
				' back is stored through the setter.
				Utility.Deserialize(stream, kenn)
				Utility.Deserialize(stream, nr)
				Utility.Deserialize(stream, vb)
				Utility.Deserialize(stream, zwischen)
				Utility.Deserialize(stream, sitz)
			Finally
				stream.Flush()
				stream.Close()
			End Try
		End Sub

		Public Function Clone() As UMeckseiteX Implements ISimpleCloneable(Of UMeckseiteX).Clone

			Return New UMeckseiteX With {
				.kenn = Me.kenn,
				.nr = Me.nr.Clone(),
				.vb = Me.vb,
				.zwischen = Me.zwischen,
				.sitz = Me.sitz}

		End Function

		Public Function SizeOf() As Integer Implements ITransformable.SizeOf

			Return 0 _
			+ Utility.SizeOf(Me.kenn) _
			+ Utility.SizeOf(Me.nr) _
			+ Utility.SizeOf(Me.vb) _
			+ Utility.SizeOf(Me.zwischen) _
			+ Utility.SizeOf(Me.sitz)

		End Function

		Public Function Serialize() As Byte() Implements ITransformable.Serialize

			' SizeOf is computed from the current field values before any byte is written.
			Dim stream As New ArchiveStream(SizeOf())
			Dim blob As Byte() = Nothing
			Try
				stream.WriteBytes(Utility.Serialize(Me.kenn))
				stream.WriteBytes(Utility.Serialize(Me.nr))
				stream.WriteBytes(Utility.Serialize(Me.vb))
				stream.WriteBytes(Utility.Serialize(Me.zwischen))
				stream.WriteBytes(Utility.Serialize(Me.sitz))

				blob = stream.ToArray()
			Finally
				stream.Flush()
				stream.Close()
			End Try

			Return blob

		End Function

	End Class


End Namespace
