' Defines two record types, UMeinleger and the smaller UMeinlegerX, each converting a fixed set of
' byte and ByteN fields to and from a flat byte array through ArchiveStream and the Utility
' helpers. In both classes, Serialize writes every field in declaration order into a stream
' created with the total from SizeOf. Deserialize reads the fields back in that identical order,
' so the member lists in Deserialize, Clone, SizeOf and Serialize must change together. Clone
' copies single bytes by value and gives each ByteN field its own Clone() result. The two classes
' differ in field count and in the types of profnr, eckvbA, eckvbE and text, so their byte layouts
' are not interchangeable.
Imports Telbetra.Framework.Serialization
Imports Telbetra.Framework.IO
Imports System
Imports System.Linq
Imports Telbetra.Framework

Namespace Types

	''' <summary>
	''' Eighteen fields, seven single bytes and eleven ByteN values, serialized in the order they
	''' are declared below.
	''' </summary>
	Public NotInheritable Class UMeinleger
		Implements ISimpleCloneable(Of UMeinleger)
		Implements ITransformable

		Private m_kz As Byte
		Private m_ebene As Byte
		Private m_rang As Byte
		''' <summary>
		''' Each ByteN field is created with its declaration so a new instance never exposes
		''' Nothing; every reference-typed setter throws ArgumentNullException to keep it that way.
		''' </summary>
		Private m_zwnr As Byte2 = New Byte2()
		Private m_anfecke As Byte
		Private m_endecke As Byte
		Private m_breite As Byte4 = New Byte4()
		Private m_profnr As Byte11 = New Byte11()
		Private m_eckvbA As Byte2S = New Byte2S()
		Private m_eckvbE As Byte2S = New Byte2S()
		Private m_text As Byte20 = New Byte20()
		Private m_eDicke As Byte4 = New Byte4()
		Private m_iChange As Byte2 = New Byte2()
		Private m_sProfilErw As Byte9 = New Byte9()
		Private m_sProfilVariante As Byte20 = New Byte20()
		Private m_sEbeneBis As Byte
		Private m_sRangBis As Byte
		Private m_eSoAlu As Byte4 = New Byte4()

		Public Sub New()

		End Sub

		''' <summary>
		''' Builds the instance straight from bytes; the field initializers run before the body, so
		''' Deserialize starts from fresh ByteN objects.
		''' </summary>
		Public Sub New(transformation As Byte())

			Deserialize(transformation)

		End Sub

		Public Property kz As Byte
			Get
				Return m_kz
			End Get
			Set(value As Byte)
				m_kz = value
			End Set
		End Property

		Public Property ebene As Byte
			Get
				Return m_ebene
			End Get
			Set(value As Byte)
				m_ebene = value
			End Set
		End Property

		Public Property rang As Byte
			Get
				Return m_rang
			End Get
			Set(value As Byte)
				m_rang = value
			End Set
		End Property

		Public Property zwnr As Byte2
			Get
				Return m_zwnr
			End Get
			Set(value As Byte2)
				' This is the same null guard used by every reference-typed setter here; the Byte
				' properties need none because a Byte cannot hold Nothing.
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				m_zwnr = value
			End Set
		End Property

		Public Property anfecke As Byte
			Get
				Return m_anfecke
			End Get
			Set(value As Byte)
				m_anfecke = value
			End Set
		End Property

		Public Property endecke As Byte
			Get
				Return m_endecke
			End Get
			Set(value As Byte)
				m_endecke = value
			End Set
		End Property

		Public Property breite As Byte4
			Get
				Return m_breite
			End Get
			Set(value As Byte4)
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				m_breite = value
			End Set
		End Property

		Public Property profnr As Byte11
			Get
				Return m_profnr
			End Get
			Set(value As Byte11)
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				m_profnr = value
			End Set
		End Property

		Public Property eckvbA As Byte2S
			Get
				Return m_eckvbA
			End Get
			Set(value As Byte2S)
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				m_eckvbA = value
			End Set
		End Property

		Public Property eckvbE As Byte2S
			Get
				Return m_eckvbE
			End Get
			Set(value As Byte2S)
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				m_eckvbE = value
			End Set
		End Property

		Public Property text As Byte20
			Get
				Return m_text
			End Get
			Set(value As Byte20)
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				m_text = value
			End Set
		End Property

		Public Property eDicke As Byte4
			Get
				Return m_eDicke
			End Get
			Set(value As Byte4)
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				m_eDicke = value
			End Set
		End Property

		Public Property iChange As Byte2
			Get
				Return m_iChange
			End Get
			Set(value As Byte2)
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				m_iChange = value
			End Set
		End Property

		Public Property sProfilErw As Byte9
			Get
				Return m_sProfilErw
			End Get
			Set(value As Byte9)
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				m_sProfilErw = value
			End Set
		End Property

		Public Property sProfilVariante As Byte20
			Get
				Return m_sProfilVariante
			End Get
			Set(value As Byte20)
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				m_sProfilVariante = value
			End Set
		End Property

		Public Property sEbeneBis As Byte
			Get
				Return m_sEbeneBis
			End Get
			Set(value As Byte)
				m_sEbeneBis = value
			End Set
		End Property

		Public Property sRangBis As Byte
			Get
				Return m_sRangBis
			End Get
			Set(value As Byte)
				m_sRangBis = value
			End Set
		End Property

		Public Property eSoAlu As Byte4
			Get
				Return m_eSoAlu
			End Get
			Set(value As Byte4)
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				m_eSoAlu = value
			End Set
		End Property

		''' <summary>
		''' Returned through ITransformable.Version; Serialize does not write it, so the byte array
		''' carries no version marker.
		''' </summary>
		Private Const s_Version As Integer = 1

		Public ReadOnly Property Version As Integer Implements ITransformable.Version
			Get
				Return s_Version
			End Get
		End Property

		''' <summary>
		''' Reads the eighteen fields in exactly the order Serialize writes them. Moving or
		''' inserting a line here without the matching change in Serialize and SizeOf shifts every
		''' later field.
		''' </summary>
		Public Sub Deserialize(transformation As Byte()) Implements ITransformable.Deserialize
			Dim stream As New ArchiveStream(transformation)
			Try
				' Each call receives the property, not the m_ field, so whatever the call writes
				' back is stored through the setter, including its null check.
				Utility.Deserialize(stream, kz)
				Utility.Deserialize(stream, ebene)
				Utility.Deserialize(stream, rang)
				Utility.Deserialize(stream, zwnr)
				Utility.Deserialize(stream, anfecke)
				Utility.Deserialize(stream, endecke)
				Utility.Deserialize(stream, breite)
				Utility.Deserialize(stream, profnr)
				Utility.Deserialize(stream, eckvbA)
				Utility.Deserialize(stream, eckvbE)
				Utility.Deserialize(stream, text)
				Utility.Deserialize(stream, eDicke)
				Utility.Deserialize(stream, iChange)
				Utility.Deserialize(stream, sProfilErw)
				Utility.Deserialize(stream, sProfilVariante)
				Utility.Deserialize(stream, sEbeneBis)
				Utility.Deserialize(stream, sRangBis)
				Utility.Deserialize(stream, eSoAlu)
			Finally
				' Flush and Close run even if a read throws, and the exception still reaches the
				' caller.
				stream.Flush()
				stream.Close()
			End Try
		End Sub

		''' <summary>
		''' Built with an object initializer, so each assignment passes through the property
		''' setters. The ByteN values are cloned instead of handing the same references to the copy.
		''' </summary>
		Public Function Clone() As UMeinleger Implements ISimpleCloneable(Of UMeinleger).Clone

			Return New UMeinleger With {
				.kz = Me.kz,
				.ebene = Me.ebene,
				.rang = Me.rang,
				.zwnr = Me.zwnr.Clone(),
				.anfecke = Me.anfecke,
				.endecke = Me.endecke,
				.breite = Me.breite.Clone(),
				.profnr = Me.profnr.Clone(),
				.eckvbA = Me.eckvbA.Clone(),
				.eckvbE = Me.eckvbE.Clone(),
				.text = Me.text.Clone(),
				.eDicke = Me.eDicke.Clone(),
				.iChange = Me.iChange.Clone(),
				.sProfilErw = Me.sProfilErw.Clone(),
				.sProfilVariante = Me.sProfilVariante.Clone(),
				.sEbeneBis = Me.sEbeneBis,
				.sRangBis = Me.sRangBis,
				.eSoAlu = Me.eSoAlu.Clone()}

		End Function

		Public Function SizeOf() As Integer Implements ITransformable.SizeOf

			' The sum starts from 0 so every field line has the same + form. The total is the size
			' handed to ArchiveStream in Serialize, so it must cover the same fields Serialize
			' writes.
			Return 0 _
			+ Utility.SizeOf(Me.kz) _
			+ Utility.SizeOf(Me.ebene) _
			+ Utility.SizeOf(Me.rang) _
			+ Utility.SizeOf(Me.zwnr) _
			+ Utility.SizeOf(Me.anfecke) _
			+ Utility.SizeOf(Me.endecke) _
			+ Utility.SizeOf(Me.breite) _
			+ Utility.SizeOf(Me.profnr) _
			+ Utility.SizeOf(Me.eckvbA) _
			+ Utility.SizeOf(Me.eckvbE) _
			+ Utility.SizeOf(Me.text) _
			+ Utility.SizeOf(Me.eDicke) _
			+ Utility.SizeOf(Me.iChange) _
			+ Utility.SizeOf(Me.sProfilErw) _
			+ Utility.SizeOf(Me.sProfilVariante) _
			+ Utility.SizeOf(Me.sEbeneBis) _
			+ Utility.SizeOf(Me.sRangBis) _
			+ Utility.SizeOf(Me.eSoAlu)

		End Function

		Public Function Serialize() As Byte() Implements ITransformable.Serialize

			' SizeOf is taken from the current values before any byte is written.
			Dim stream As New ArchiveStream(SizeOf())
			Dim blob As Byte() = Nothing
			Try
				' The write order must match the read order in Deserialize, field for field.
				stream.WriteBytes(Utility.Serialize(Me.kz))
				stream.WriteBytes(Utility.Serialize(Me.ebene))
				stream.WriteBytes(Utility.Serialize(Me.rang))
				stream.WriteBytes(Utility.Serialize(Me.zwnr))
				stream.WriteBytes(Utility.Serialize(Me.anfecke))
				stream.WriteBytes(Utility.Serialize(Me.endecke))
				stream.WriteBytes(Utility.Serialize(Me.breite))
				stream.WriteBytes(Utility.Serialize(Me.profnr))
				stream.WriteBytes(Utility.Serialize(Me.eckvbA))
				stream.WriteBytes(Utility.Serialize(Me.eckvbE))
				stream.WriteBytes(Utility.Serialize(Me.text))
				stream.WriteBytes(Utility.Serialize(Me.eDicke))
				stream.WriteBytes(Utility.Serialize(Me.iChange))
				stream.WriteBytes(Utility.Serialize(Me.sProfilErw))
				stream.WriteBytes(Utility.Serialize(Me.sProfilVariante))
				stream.WriteBytes(Utility.Serialize(Me.sEbeneBis))
				stream.WriteBytes(Utility.Serialize(Me.sRangBis))
				stream.WriteBytes(Utility.Serialize(Me.eSoAlu))

				' The array is taken inside Try, before the Finally closes the stream; if a write
				' throws, the exception leaves the method and blob is never returned.
				blob = stream.ToArray()
			Finally
				stream.Flush()
				stream.Close()
			End Try

			Return blob

		End Function

	End Class


	''' <summary>
	''' An eleven-field variant. It shares the first seven fields and their types with UMeinleger,
	''' but profnr is Byte11X, eckvbA and eckvbE are Byte2 instead of Byte2S, and text is Byte20X.
	''' The seven fields that follow text in UMeinleger are absent.
	''' </summary>
	Public NotInheritable Class UMeinlegerX
		Implements ISimpleCloneable(Of UMeinlegerX)
		Implements ITransformable

		Private m_kz As Byte
		Private m_ebene As Byte
		Private m_rang As Byte
		Private m_zwnr As Byte2 = New Byte2()
		Private m_anfecke As Byte
		Private m_endecke As Byte
		Private m_breite As Byte4 = New Byte4()
		''' <summary>
		''' Byte11X here versus Byte11 in UMeinleger, one of the type differences that keep the two
		''' layouts apart.
		''' </summary>
		Private m_profnr As Byte11X = New Byte11X()
		Private m_eckvbA As Byte2 = New Byte2()
		Private m_eckvbE As Byte2 = New Byte2()
		Private m_text As Byte20X = New Byte20X()

		Public Sub New()

		End Sub

		''' <summary>
		''' Expects bytes in the UMeinlegerX layout; bytes from UMeinleger.Serialize follow a
		''' different sequence of types.
		''' </summary>
		Public Sub New(transformation As Byte())

			Deserialize(transformation)

		End Sub

		Public Property kz As Byte
			Get
				Return m_kz
			End Get
			Set(value As Byte)
				m_kz = value
			End Set
		End Property

		Public Property ebene As Byte
			Get
				Return m_ebene
			End Get
			Set(value As Byte)
				m_ebene = value
			End Set
		End Property

		Public Property rang As Byte
			Get
				Return m_rang
			End Get
			Set(value As Byte)
				m_rang = value
			End Set
		End Property

		Public Property zwnr As Byte2
			Get
				Return m_zwnr
			End Get
			Set(value As Byte2)
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				m_zwnr = value
			End Set
		End Property

		Public Property anfecke As Byte
			Get
				Return m_anfecke
			End Get
			Set(value As Byte)
				m_anfecke = value
			End Set
		End Property

		Public Property endecke As Byte
			Get
				Return m_endecke
			End Get
			Set(value As Byte)
				m_endecke = value
			End Set
		End Property

		Public Property breite As Byte4
			Get
				Return m_breite
			End Get
			Set(value As Byte4)
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				m_breite = value
			End Set
		End Property

		Public Property profnr As Byte11X
			Get
				Return m_profnr
			End Get
			Set(value As Byte11X)
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				m_profnr = value
			End Set
		End Property

		Public Property eckvbA As Byte2
			Get
				Return m_eckvbA
			End Get
			Set(value As Byte2)
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				m_eckvbA = value
			End Set
		End Property

		Public Property eckvbE As Byte2
			Get
				Return m_eckvbE
			End Get
			Set(value As Byte2)
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				m_eckvbE = value
			End Set
		End Property

		Public Property text As Byte20X
			Get
				Return m_text
			End Get
			Set(value As Byte20X)
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				m_text = value
			End Set
		End Property

		Private Const s_Version As Integer = 1

		Public ReadOnly Property Version As Integer Implements ITransformable.Version
			Get
				Return s_Version
			End Get
		End Property

		''' <summary>
		''' Reads eleven fields in the same order Serialize writes them and stops after text.
		''' </summary>
		Public Sub Deserialize(transformation As Byte()) Implements ITransformable.Deserialize
			Dim stream As New ArchiveStream(transformation)
			Try
				Utility.Deserialize(stream, kz)
				Utility.Deserialize(stream, ebene)
				Utility.Deserialize(stream, rang)
				Utility.Deserialize(stream, zwnr)
				Utility.Deserialize(stream, anfecke)
				Utility.Deserialize(stream, endecke)
				Utility.Deserialize(stream, breite)
				Utility.Deserialize(stream, profnr)
				Utility.Deserialize(stream, eckvbA)
				Utility.Deserialize(stream, eckvbE)
				Utility.Deserialize(stream, text)
			Finally
				stream.Flush()
				stream.Close()
			End Try
		End Sub

		''' <summary>
		''' Follows the same pattern as UMeinleger.Clone: bytes by value, and each ByteN or ByteNX
		''' field through its own Clone().
		''' </summary>
		Public Function Clone() As UMeinlegerX Implements ISimpleCloneable(Of UMeinlegerX).Clone

			Return New UMeinlegerX With {
				.kz = Me.kz,
				.ebene = Me.ebene,
				.rang = Me.rang,
				.zwnr = Me.zwnr.Clone(),
				.anfecke = Me.anfecke,
				.endecke = Me.endecke,
				.breite = Me.breite.Clone(),
				.profnr = Me.profnr.Clone(),
				.eckvbA = Me.eckvbA.Clone(),
				.eckvbE = Me.eckvbE.Clone(),
				.text = Me.text.Clone()}

		End Function

		''' <summary>
		''' Sums the same eleven fields Serialize writes; adding a field means adding it here, in
		''' Serialize and in Deserialize.
		''' </summary>
		Public Function SizeOf() As Integer Implements ITransformable.SizeOf

			Return 0 _
			+ Utility.SizeOf(Me.kz) _
			+ Utility.SizeOf(Me.ebene) _
			+ Utility.SizeOf(Me.rang) _
			+ Utility.SizeOf(Me.zwnr) _
			+ Utility.SizeOf(Me.anfecke) _
			+ Utility.SizeOf(Me.endecke) _
			+ Utility.SizeOf(Me.breite) _
			+ Utility.SizeOf(Me.profnr) _
			+ Utility.SizeOf(Me.eckvbA) _
			+ Utility.SizeOf(Me.eckvbE) _
			+ Utility.SizeOf(Me.text)

		End Function

		Public Function Serialize() As Byte() Implements ITransformable.Serialize

			' As in UMeinleger, the stream is created with the SizeOf total of the current values.
			Dim stream As New ArchiveStream(SizeOf())
			Dim blob As Byte() = Nothing
			Try
				stream.WriteBytes(Utility.Serialize(Me.kz))
				stream.WriteBytes(Utility.Serialize(Me.ebene))
				stream.WriteBytes(Utility.Serialize(Me.rang))
				stream.WriteBytes(Utility.Serialize(Me.zwnr))
				stream.WriteBytes(Utility.Serialize(Me.anfecke))
				stream.WriteBytes(Utility.Serialize(Me.endecke))
				stream.WriteBytes(Utility.Serialize(Me.breite))
				stream.WriteBytes(Utility.Serialize(Me.profnr))
				stream.WriteBytes(Utility.Serialize(Me.eckvbA))
				stream.WriteBytes(Utility.Serialize(Me.eckvbE))
				' text is the last field written, matching the end of Deserialize.
				stream.WriteBytes(Utility.Serialize(Me.text))

				blob = stream.ToArray()
			Finally
				stream.Flush()
				stream.Close()
			End Try

			Return blob

		End Function

	End Class


End Namespace
