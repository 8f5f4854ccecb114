' Holds a seven-field record (one Byte2, four single bytes and two Byte20 values) and converts it
' to and from a flat byte array through ArchiveStream and the Utility helpers. Serialize writes
' the fields in declaration order into a stream created with the SizeOf total, and Deserialize
' reads them back in that order. Clone copies bytes by value and gives each ByteN field its own
' Clone() result.
Imports Telbetra.Framework.Serialization
Imports Telbetra.Framework.IO
Imports System
Imports System.Linq
Imports Telbetra.Framework

Namespace Types

	Public NotInheritable Class UMelemupdate
		Implements ISimpleCloneable(Of UMelemupdate)
		Implements ITransformable

		''' <summary>
		''' Reference-typed fields are created up front and their setters reject Nothing, so
		''' Serialize and SizeOf can pass them to Utility without a null check.
		''' </summary>
		Private m_iChByte As Byte2 = New Byte2()
		Private m_sWebVon As Byte
		Private m_sWebBis As Byte
		Private m_sSebVon As Byte
		Private m_sSebBis As Byte
		Private m_sRahmensystem As Byte20 = New Byte20()
		Private m_sSystemVariante As Byte20 = New Byte20()

		Public Sub New()

		End Sub

		''' <summary>
		''' Builds the instance directly from bytes in the layout Serialize produces.
		''' </summary>
		Public Sub New(transformation As Byte())

			Deserialize(transformation)

		End Sub

		Public Property iChByte As Byte2
			Get
				Return m_iChByte
			End Get
			Set(value As Byte2)
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				m_iChByte = value
			End Set
		End Property

		Public Property sWebVon As Byte
			Get
				Return m_sWebVon
			End Get
			Set(value As Byte)
				m_sWebVon = value
			End Set
		End Property

		Public Property sWebBis As Byte
			Get
				Return m_sWebBis
			End Get
			Set(value As Byte)
				m_sWebBis = value
			End Set
		End Property

		Public Property sSebVon As Byte
			Get
				Return m_sSebVon
			End Get
			Set(value As Byte)
				m_sSebVon = value
			End Set
		End Property

		Public Property sSebBis As Byte
			Get
				Return m_sSebBis
			End Get
			Set(value As Byte)
				m_sSebBis = value
			End Set
		End Property

		Public Property sRahmensystem As Byte20
			Get
				Return m_sRahmensystem
			End Get
			Set(value As Byte20)
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				m_sRahmensystem = value
			End Set
		End Property

		Public Property sSystemVariante As Byte20
			Get
				Return m_sSystemVariante
			End Get
			Set(value As Byte20)
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				m_sSystemVariante = value
			End Set
		End Property

		''' <summary>
		''' Returned only through ITransformable.Version; the serialized bytes carry no version.
		''' </summary>
		Private Const s_Version As Integer = 1

		Public ReadOnly Property Version As Integer Implements ITransformable.Version
			Get
				Return s_Version
			End Get
		End Property

		''' <summary>
		''' Reads the seven fields in the order Serialize writes them. It passes properties, so any
		''' values written back go through the setters.
		''' </summary>
		Public Sub Deserialize(transformation As Byte()) Implements ITransformable.Deserialize
			Dim stream As New ArchiveStream(transformation)
			Try
				Utility.Deserialize(stream, iChByte)
				Utility.Deserialize(stream, sWebVon)
				Utility.Deserialize(stream, sWebBis)
				Utility.Deserialize(stream, sSebVon)
				Utility.Deserialize(stream, sSebBis)
				Utility.Deserialize(stream, sRahmensystem)
				Utility.Deserialize(stream, sSystemVariante)
			Finally
				' Flush and Close run whether or not a read throws.
				stream.Flush()
				stream.Close()
			End Try
		End Sub

		Public Function Clone() As UMelemupdate Implements ISimpleCloneable(Of UMelemupdate).Clone

			' The object initializer assignments go through the setters, so a Clone() that
			' returned Nothing would throw there.
			Return New UMelemupdate With {
				.iChByte = Me.iChByte.Clone(),
				.sWebVon = Me.sWebVon,
				.sWebBis = Me.sWebBis,
				.sSebVon = Me.sSebVon,
				.sSebBis = Me.sSebBis,
				.sRahmensystem = Me.sRahmensystem.Clone(),
				.sSystemVariante = Me.sSystemVariante.Clone()}

		End Function

		''' <summary>
		''' The total must cover exactly the fields Serialize writes, since Serialize uses it to
		''' create the stream.
		''' </summary>
		Public Function SizeOf() As Integer Implements ITransformable.SizeOf

			Return 0 _
			+ Utility.SizeOf(Me.iChByte) _
			+ Utility.SizeOf(Me.sWebVon) _
			+ Utility.SizeOf(Me.sWebBis) _
			+ Utility.SizeOf(Me.sSebVon) _
			+ Utility.SizeOf(Me.sSebBis) _
			+ Utility.SizeOf(Me.sRahmensystem) _
			+ Utility.SizeOf(Me.sSystemVariante)

		End Function

		Public Function Serialize() As Byte() Implements ITransformable.Serialize

			Dim stream As New ArchiveStream(SizeOf())
			Dim blob As Byte() = Nothing
			Try
				stream.WriteBytes(Utility.Serialize(Me.iChByte))
				stream.WriteBytes(Utility.Serialize(Me.sWebVon))
				stream.WriteBytes(Utility.Serialize(Me.sWebBis))
				stream.WriteBytes(Utility.Serialize(Me.sSebVon))
				stream.WriteBytes(Utility.Serialize(Me.sSebBis))
				stream.WriteBytes(Utility.Serialize(Me.sRahmensystem))
				stream.WriteBytes(Utility.Serialize(Me.sSystemVariante))

				' Taken inside Try, before the Finally closes the stream.
				blob = stream.ToArray()
			Finally
				stream.Flush()
				stream.Close()
			End Try

			Return blob

		End Function

	End Class


End Namespace
