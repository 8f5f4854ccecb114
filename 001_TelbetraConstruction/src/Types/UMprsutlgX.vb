' Holds a record of sixteen fields and turns it into a flat byte array and back. The fields are
' single bytes plus Byte2, Byte4 and Byte6X values, and the conversion runs through ArchiveStream
' and the Utility helpers. Deserialize, SizeOf and Serialize walk the fields in one shared order,
' and that order is the byte layout, so a field moved in one of them must move in all three.
' Serialize sizes its stream with SizeOf before writing. The byte-array constructor fills a fresh
' instance through Deserialize, and Clone builds a new instance from copies of every field.
Option Strict On

Imports Telbetra.Construction.Types
Imports Telbetra.Framework.IO

Namespace Types
	''' <summary>
	''' Beschreibt die Struktur UMprsutlgX.
	''' </summary>
	Public NotInheritable Class UMprsutlgX
		Implements ISimpleCloneable(Of UMprsutlgX)
		Implements ITransformable

#Region "Konstruktoren"

		''' <summary>
		''' Initialisiert eine neue Instanz der <see cref="UMprsutlgX"/>-Klasse.
		''' </summary>
		Public Sub New()
		End Sub

		''' <summary>
		''' Initialisiert eine neue Instanz der <see cref="UMprsutlgX"/>-Klasse.
		''' </summary>
		''' <remarks>
		''' Die übergebene Transformation wird in dieser Instanz "ausgerollt".
		''' </remarks>
		Public Sub New(transformation As Byte())
			' Deserialize overwrites the objects the field initializers created, in its own field
			' order. It has no Catch, so an exception from a read leaves this constructor and no
			' instance is returned.
			Deserialize(transformation)
		End Sub

#End Region

#Region "Felder"

		''' <summary>
		''' Composite fields start as new objects, so a fresh instance never holds Nothing here. The
		''' setters keep it that way, which lets Serialize, SizeOf and Clone call into these values
		''' without a check.
		''' </summary>
		Private m_koord1 As New Byte2
		''' <summary>
		''' Feld 1
		''' </summary>
		Public Property koord1 As Byte2
			Get
				Return m_koord1
			End Get
			Set(value As Byte2)
				' Without this check, a Nothing assigned here would surface later as a
				' NullReferenceException in Clone, far from the assignment that caused it.
				If value Is Nothing Then Throw New ArgumentNullException(NameOf(value))
				m_koord1 = value
			End Set
		End Property

		''' <summary>
		''' Plain byte fields need no null check, and Clone copies them by value.
		''' </summary>
		Private m_typ1 As Byte
		''' <summary>
		''' Feld 2
		''' </summary>
		Public Property typ1 As Byte
			Get
				Return m_typ1
			End Get
			Set(value As Byte)
				m_typ1 = value
			End Set
		End Property

		Private m_merkmal1 As Byte
		''' <summary>
		''' Feld 3
		''' </summary>
		Public Property merkmal1 As Byte
			Get
				Return m_merkmal1
			End Get
			Set(value As Byte)
				m_merkmal1 = value
			End Set
		End Property

		Private m_ken1 As Byte
		''' <summary>
		''' Feld 4
		''' </summary>
		Public Property ken1 As Byte
			Get
				Return m_ken1
			End Get
			Set(value As Byte)
				m_ken1 = value
			End Set
		End Property

		Private m_nr1 As New Byte2
		''' <summary>
		''' Feld 5
		''' </summary>
		Public Property nr1 As Byte2
			Get
				Return m_nr1
			End Get
			Set(value As Byte2)
				If value Is Nothing Then Throw New ArgumentNullException(NameOf(value))
				m_nr1 = value
			End Set
		End Property

		Private m_koord2 As New Byte2
		''' <summary>
		''' Feld 6
		''' </summary>
		Public Property koord2 As Byte2
			Get
				Return m_koord2
			End Get
			Set(value As Byte2)
				If value Is Nothing Then Throw New ArgumentNullException(NameOf(value))
				m_koord2 = value
			End Set
		End Property

		Private m_typ2 As Byte
		''' <summary>
		''' Feld 7
		''' </summary>
		Public Property typ2 As Byte
			Get
				Return m_typ2
			End Get
			Set(value As Byte)
				m_typ2 = value
			End Set
		End Property

		Private m_merkmal2 As Byte
		''' <summary>
		''' Feld 8
		''' </summary>
		Public Property merkmal2 As Byte
			Get
				Return m_merkmal2
			End Get
			Set(value As Byte)
				m_merkmal2 = value
			End Set
		End Property

		Private m_ken2 As Byte
		''' <summary>
		''' Feld 9
		''' </summary>
		Public Property ken2 As Byte
			Get
				Return m_ken2
			End Get
			Set(value As Byte)
				m_ken2 = value
			End Set
		End Property

		Private m_nr2 As New Byte2
		''' <summary>
		''' Feld 10
		''' </summary>
		Public Property nr2 As Byte2
			Get
				Return m_nr2
			End Get
			Set(value As Byte2)
				If value Is Nothing Then Throw New ArgumentNullException(NameOf(value))
				m_nr2 = value
			End Set
		End Property

		Private m_teilung As Byte
		''' <summary>
		''' Feld 11
		''' </summary>
		Public Property teilung As Byte
			Get
				Return m_teilung
			End Get
			Set(value As Byte)
				m_teilung = value
			End Set
		End Property

		''' <summary>
		''' eax and eay follow each other in every method's order, so in the encoded data eay starts
		''' where eax ends.
		''' </summary>
		Private m_eax As New Byte2
		''' <summary>
		''' Feld 12
		''' </summary>
		Public Property eax As Byte2
			Get
				Return m_eax
			End Get
			Set(value As Byte2)
				If value Is Nothing Then Throw New ArgumentNullException(NameOf(value))
				m_eax = value
			End Set
		End Property

		Private m_eay As New Byte2
		''' <summary>
		''' Feld 13
		''' </summary>
		Public Property eay As Byte2
			Get
				Return m_eay
			End Get
			Set(value As Byte2)
				If value Is Nothing Then Throw New ArgumentNullException(NameOf(value))
				m_eay = value
			End Set
		End Property

		''' <summary>
		''' eingabe is the only Byte6X field in this record. It goes through the same null-rejecting
		''' setter and Utility calls as the Byte2 and Byte4 fields.
		''' </summary>
		Private m_eingabe As New Byte6X
		''' <summary>
		''' Feld 14
		''' </summary>
		Public Property eingabe As Byte6X
			Get
				Return m_eingabe
			End Get
			Set(value As Byte6X)
				If value Is Nothing Then Throw New ArgumentNullException(NameOf(value))
				m_eingabe = value
			End Set
		End Property

		Private m_sperre As Byte
		''' <summary>
		''' Feld 15
		''' </summary>
		Public Property sperre As Byte
			Get
				Return m_sperre
			End Get
			Set(value As Byte)
				m_sperre = value
			End Set
		End Property

		''' <summary>
		''' wert is the last field in the layout, so its bytes end the encoded data.
		''' </summary>
		Private m_wert As New Byte4
		''' <summary>
		''' Feld 16
		''' </summary>
		Public Property wert As Byte4
			Get
				Return m_wert
			End Get
			Set(value As Byte4)
				If value Is Nothing Then Throw New ArgumentNullException(NameOf(value))
				m_wert = value
			End Set
		End Property

#End Region

#Region "Implementierung von ITransformable"

		''' <summary>
		''' Fixed at 1 and the same for every instance. Deserialize here neither reads nor compares
		''' it.
		''' </summary>
		Private Const s_Version As Integer = 1

		Public ReadOnly Property Version As Integer Implements ITransformable.Version
			Get
				Return s_Version
			End Get
		End Property

		Public Sub Deserialize(transformation() As Byte) Implements ITransformable.Deserialize
			' Every Utility.Deserialize call below reads from this one stream, so each field
			' starts where the previous one stopped.
			Dim ar As New ArchiveStream(transformation)

			Try
				' This order must match Serialize and SizeOf exactly. Swapping two lines would
				' read one field's bytes into another and shift every later field.
				Utility.Deserialize(ar, koord1)
				Utility.Deserialize(ar, typ1)
				Utility.Deserialize(ar, merkmal1)
				Utility.Deserialize(ar, ken1)
				Utility.Deserialize(ar, nr1)
				Utility.Deserialize(ar, koord2)
				Utility.Deserialize(ar, typ2)
				Utility.Deserialize(ar, merkmal2)
				Utility.Deserialize(ar, ken2)
				Utility.Deserialize(ar, nr2)
				Utility.Deserialize(ar, teilung)
				Utility.Deserialize(ar, eax)
				Utility.Deserialize(ar, eay)
				Utility.Deserialize(ar, eingabe)
				Utility.Deserialize(ar, sperre)
				Utility.Deserialize(ar, wert)
			Finally
				' Finally flushes and closes the stream even when a read throws, and the exception
				' still reaches the caller.
				ar.Flush()
				ar.Close()
			End Try
		End Sub

		Public Function SizeOf() As Integer Implements ITransformable.SizeOf
			' The result is the sum of each field's encoded size as Utility.SizeOf reports it. The
			' leading 0 lets every field line share the same form.
			Return 0 +
				Utility.SizeOf(koord1) +
				Utility.SizeOf(typ1) +
				Utility.SizeOf(merkmal1) +
				Utility.SizeOf(ken1) +
				Utility.SizeOf(nr1) +
				Utility.SizeOf(koord2) +
				Utility.SizeOf(typ2) +
				Utility.SizeOf(merkmal2) +
				Utility.SizeOf(ken2) +
				Utility.SizeOf(nr2) +
				Utility.SizeOf(teilung) +
				Utility.SizeOf(eax) +
				Utility.SizeOf(eay) +
				Utility.SizeOf(eingabe) +
				Utility.SizeOf(sperre) +
				Utility.SizeOf(wert)
		End Function

		Public Function Serialize() As Byte() Implements ITransformable.Serialize
			' The stream is created from SizeOf(), so it is sized for the bytes the writes below
			' add.
			Dim ar As New ArchiveStream(SizeOf())
			' b is still Nothing only when a write throws, and then Return is never reached.
			' Callers therefore get either the bytes or the exception.
			Dim b As Byte() = Nothing

			Try
				ar.WriteBytes(Utility.Serialize(koord1))
				ar.WriteBytes(Utility.Serialize(typ1))
				ar.WriteBytes(Utility.Serialize(merkmal1))
				ar.WriteBytes(Utility.Serialize(ken1))
				ar.WriteBytes(Utility.Serialize(nr1))
				ar.WriteBytes(Utility.Serialize(koord2))
				ar.WriteBytes(Utility.Serialize(typ2))
				ar.WriteBytes(Utility.Serialize(merkmal2))
				ar.WriteBytes(Utility.Serialize(ken2))
				ar.WriteBytes(Utility.Serialize(nr2))
				ar.WriteBytes(Utility.Serialize(teilung))
				ar.WriteBytes(Utility.Serialize(eax))
				ar.WriteBytes(Utility.Serialize(eay))
				ar.WriteBytes(Utility.Serialize(eingabe))
				ar.WriteBytes(Utility.Serialize(sperre))
				ar.WriteBytes(Utility.Serialize(wert))

				' The array is taken inside Try, before Finally flushes and closes the stream.
				b = ar.ToArray()
			Finally
				ar.Flush()
				ar.Close()
			End Try

			Return b
		End Function

#End Region

#Region "Implementierung von ISimpleCloneable(Of UMprsutlgX)"

		Public Function Clone() As UMprsutlgX Implements ISimpleCloneable(Of UMprsutlgX).Clone
			' Each composite field is assigned through its own Clone instead of the same
			' reference, and byte fields are copied by value. The object initializer runs the
			' setters, so a Clone that returned Nothing would throw ArgumentNullException here.
			Return New UMprsutlgX With {
				.koord1 = koord1.Clone,
				.typ1 = typ1,
				.merkmal1 = merkmal1,
				.ken1 = ken1,
				.nr1 = nr1.Clone,
				.koord2 = koord2.Clone,
				.typ2 = typ2,
				.merkmal2 = merkmal2,
				.ken2 = ken2,
				.nr2 = nr2.Clone,
				.teilung = teilung,
				.eax = eax.Clone,
				.eay = eay.Clone,
				.eingabe = eingabe.Clone,
				.sperre = sperre,
				.wert = wert.Clone
			}
		End Function

#End Region

	End Class
End Namespace
