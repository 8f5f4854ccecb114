' Holds a record of twenty-eight fields and turns it into a flat byte array and back through
' ArchiveStream and the Utility helpers. The fields are single bytes, Byte2, Byte4, Byte9, Byte11
' and Byte20 values, and three fixed-length arrays. Deserialize, SizeOf and Serialize list the
' fields in one shared order, and that order is the byte layout. The arrays fbwerte, tNF and
' eEinstAlu sit at positions 20, 22 and 28, between single fields. The instance owns these arrays:
' the setters and Clone copy elements into them instead of replacing them. Clone builds the copy
' through the parameterless constructor so it gets its own prepared arrays.
Option Strict On

Imports Telbetra.Construction.Types
Imports Telbetra.Framework.IO

Namespace Types
	''' <summary>
	''' Beschreibt die Struktur UMrahmenupdate.
	''' </summary>
	Public NotInheritable Class UMrahmenupdate
		Implements ISimpleCloneable(Of UMrahmenupdate)
		Implements ITransformable

#Region "Konstruktoren"

		''' <summary>
		''' Initialisiert eine neue Instanz der <see cref="UMrahmenupdate"/>-Klasse.
		''' </summary>
		Public Sub New()
			' The three array fields are prepared here in declaration order. Clone relies on this
			' constructor to give each copy arrays of its own.
			Utility.Initialize(fbwerte)
			Utility.Initialize(tNF)
			Utility.Initialize(eEinstAlu)
		End Sub

		''' <summary>
		''' Initialisiert eine neue Instanz der <see cref="UMrahmenupdate"/>-Klasse.
		''' </summary>
		''' <remarks>
		''' Die übergebene Transformation wird in dieser Instanz "ausgerollt".
		''' </remarks>
		Public Sub New(transformation As Byte())
			' Deserialize fills the fields in layout order. An exception from it propagates out of
			' this constructor, so no instance is returned.
			Deserialize(transformation)
		End Sub

#End Region

#Region "Felder"

		''' <summary>
		''' typ is the first field that Deserialize, SizeOf and Serialize handle, so its bytes open
		''' the encoded data.
		''' </summary>
		Private m_typ As Byte
		''' <summary>
		''' Feld 1
		''' </summary>
		Public Property typ As Byte
			Get
				Return m_typ
			End Get
			Set(value As Byte)
				m_typ = value
			End Set
		End Property

		''' <summary>
		''' Composite fields start as new objects, and the setters refuse Nothing. That lets
		''' Serialize, SizeOf and Clone call into them without a check.
		''' </summary>
		Private m_idnr1 As New Byte2
		''' <summary>
		''' Feld 2
		''' </summary>
		Public Property idnr1 As Byte2
			Get
				Return m_idnr1
			End Get
			Set(value As Byte2)
				If value Is Nothing Then Throw New ArgumentNullException(NameOf(value))
				m_idnr1 = value
			End Set
		End Property

		''' <summary>
		''' idnr2 and idnr3 are plain bytes, unlike idnr1 which is a Byte2. Clone copies them by
		''' value.
		''' </summary>
		Private m_idnr2 As Byte
		''' <summary>
		''' Feld 3
		''' </summary>
		Public Property idnr2 As Byte
			Get
				Return m_idnr2
			End Get
			Set(value As Byte)
				m_idnr2 = value
			End Set
		End Property

		Private m_idnr3 As Byte
		''' <summary>
		''' Feld 4
		''' </summary>
		Public Property idnr3 As Byte
			Get
				Return m_idnr3
			End Get
			Set(value As Byte)
				m_idnr3 = value
			End Set
		End Property

		Private m_ebvon As Byte
		''' <summary>
		''' Feld 5
		''' </summary>
		Public Property ebvon As Byte
			Get
				Return m_ebvon
			End Get
			Set(value As Byte)
				m_ebvon = value
			End Set
		End Property

		Private m_ebbis As Byte
		''' <summary>
		''' Feld 6
		''' </summary>
		Public Property ebbis As Byte
			Get
				Return m_ebbis
			End Get
			Set(value As Byte)
				m_ebbis = value
			End Set
		End Property

		Private m_chbyte As Byte
		''' <summary>
		''' Feld 7
		''' </summary>
		Public Property chbyte As Byte
			Get
				Return m_chbyte
			End Get
			Set(value As Byte)
				m_chbyte = value
			End Set
		End Property

		''' <summary>
		''' breite is the first Byte4 field in the layout. Clone copies it through its own Clone,
		''' like the later Byte4 field eDicke.
		''' </summary>
		Private m_breite As New Byte4
		''' <summary>
		''' Feld 8
		''' </summary>
		Public Property breite As Byte4
			Get
				Return m_breite
			End Get
			Set(value As Byte4)
				If value Is Nothing Then Throw New ArgumentNullException(NameOf(value))
				m_breite = value
			End Set
		End Property

		Private m_kzprof As Byte
		''' <summary>
		''' Feld 9
		''' </summary>
		Public Property kzprof As Byte
			Get
				Return m_kzprof
			End Get
			Set(value As Byte)
				m_kzprof = value
			End Set
		End Property

		''' <summary>
		''' profnr, aprofnr, eckvbA, eckvbE and sVarNF share the Byte11 type. Each has the same
		''' null-rejecting setter and is cloned, not shared, by Clone.
		''' </summary>
		Private m_profnr As New Byte11
		''' <summary>
		''' Feld 10
		''' </summary>
		Public Property profnr As Byte11
			Get
				Return m_profnr
			End Get
			Set(value As Byte11)
				If value Is Nothing Then Throw New ArgumentNullException(NameOf(value))
				m_profnr = value
			End Set
		End Property

		Private m_aprofnr As New Byte11
		''' <summary>
		''' Feld 11
		''' </summary>
		Public Property aprofnr As Byte11
			Get
				Return m_aprofnr
			End Get
			Set(value As Byte11)
				If value Is Nothing Then Throw New ArgumentNullException(NameOf(value))
				m_aprofnr = value
			End Set
		End Property

		''' <summary>
		''' kzeckA comes just before eckvbA, and kzeckE just before eckvbE, in every method's order.
		''' In the encoded data, each of these bytes therefore directly precedes its Byte11 value.
		''' </summary>
		Private m_kzeckA As Byte
		''' <summary>
		''' Feld 12
		''' </summary>
		Public Property kzeckA As Byte
			Get
				Return m_kzeckA
			End Get
			Set(value As Byte)
				m_kzeckA = value
			End Set
		End Property

		Private m_eckvbA As New Byte11
		''' <summary>
		''' Feld 13
		''' </summary>
		Public Property eckvbA As Byte11
			Get
				Return m_eckvbA
			End Get
			Set(value As Byte11)
				If value Is Nothing Then Throw New ArgumentNullException(NameOf(value))
				m_eckvbA = value
			End Set
		End Property

		Private m_kzeckE As Byte
		''' <summary>
		''' Feld 14
		''' </summary>
		Public Property kzeckE As Byte
			Get
				Return m_kzeckE
			End Get
			Set(value As Byte)
				m_kzeckE = value
			End Set
		End Property

		Private m_eckvbE As New Byte11
		''' <summary>
		''' Feld 15
		''' </summary>
		Public Property eckvbE As Byte11
			Get
				Return m_eckvbE
			End Get
			Set(value As Byte11)
				If value Is Nothing Then Throw New ArgumentNullException(NameOf(value))
				m_eckvbE = value
			End Set
		End Property

		''' <summary>
		''' text and sProfilVariante are the two Byte20 fields, and they sit far apart in the
		''' layout.
		''' </summary>
		Private m_text As New Byte20
		''' <summary>
		''' Feld 16
		''' </summary>
		Public Property text As Byte20
			Get
				Return m_text
			End Get
			Set(value As Byte20)
				If value Is Nothing Then Throw New ArgumentNullException(NameOf(value))
				m_text = value
			End Set
		End Property

		Private m_segm As New Byte2
		''' <summary>
		''' Feld 17
		''' </summary>
		Public Property segm As Byte2
			Get
				Return m_segm
			End Get
			Set(value As Byte2)
				If value Is Nothing Then Throw New ArgumentNullException(NameOf(value))
				m_segm = value
			End Set
		End Property

		Private m_bldrunten As Byte
		''' <summary>
		''' Feld 18
		''' </summary>
		Public Property bldrunten As Byte
			Get
				Return m_bldrunten
			End Get
			Set(value As Byte)
				m_bldrunten = value
			End Set
		End Property

		''' <summary>
		''' kzfb comes directly before the fbwerte array in all three methods' order.
		''' </summary>
		Private m_kzfb As Byte
		''' <summary>
		''' Feld 19
		''' </summary>
		Public Property kzfb As Byte
			Get
				Return m_kzfb
			End Get
			Set(value As Byte)
				m_kzfb = value
			End Set
		End Property

		''' <summary>
		''' 0 To 4 gives five Byte4 elements. The length stays fixed, because the setter accepts
		''' only equal-length arrays and copies into this one.
		''' </summary>
		Private m_fbwerte(0 To 4) As Byte4
		''' <summary>
		''' Feld 20
		''' </summary>
		Public Property fbwerte As Byte4()
			Get
				Return m_fbwerte
			End Get
			Set(value As Byte4())
				If value Is Nothing Then Throw New ArgumentNullException(NameOf(value))
				' For example, assigning a four-element array throws ArgumentOutOfRangeException
				' and leaves all five current elements unchanged, because this check runs before
				' Array.Copy.
				If m_fbwerte.Length <> value.Length Then Throw New ArgumentOutOfRangeException(NameOf(value))

				' The caller's array is not kept; its elements are copied, so the getter keeps
				' returning the same array object.
				Array.Copy(value, m_fbwerte, value.Length)
			End Set
		End Property

		''' <summary>
		''' iAnzNF is a separate Byte2 field placed just before tNF. Nothing in this class compares
		''' it with the length of the tNF array.
		''' </summary>
		Private m_iAnzNF As New Byte2
		''' <summary>
		''' Feld 21
		''' </summary>
		Public Property iAnzNF As Byte2
			Get
				Return m_iAnzNF
			End Get
			Set(value As Byte2)
				If value Is Nothing Then Throw New ArgumentNullException(NameOf(value))
				m_iAnzNF = value
			End Set
		End Property

		''' <summary>
		''' 0 To 3 gives four slots of UMnutfalz, another record type. Like the other arrays, the
		''' length is fixed by the setter's check.
		''' </summary>
		Private m_tNF(0 To 3) As UMnutfalz
		''' <summary>
		''' Feld 22
		''' </summary>
		Public Property tNF As UMnutfalz()
			Get
				Return m_tNF
			End Get
			Set(value As UMnutfalz())
				If value Is Nothing Then Throw New ArgumentNullException(NameOf(value))
				If m_tNF.Length <> value.Length Then Throw New ArgumentOutOfRangeException(NameOf(value))

				' The elements are copied into the existing four-slot array, so code holding the
				' array from the getter sees the new entries.
				Array.Copy(value, m_tNF, value.Length)
			End Set
		End Property

		Private m_sVarNF As New Byte11
		''' <summary>
		''' Feld 23
		''' </summary>
		Public Property sVarNF As Byte11
			Get
				Return m_sVarNF
			End Get
			Set(value As Byte11)
				If value Is Nothing Then Throw New ArgumentNullException(NameOf(value))
				m_sVarNF = value
			End Set
		End Property

		Private m_iChange As New Byte2
		''' <summary>
		''' Feld 24
		''' </summary>
		Public Property iChange As Byte2
			Get
				Return m_iChange
			End Get
			Set(value As Byte2)
				If value Is Nothing Then Throw New ArgumentNullException(NameOf(value))
				m_iChange = value
			End Set
		End Property

		Private m_eDicke As New Byte4
		''' <summary>
		''' Feld 25
		''' </summary>
		Public Property eDicke As Byte4
			Get
				Return m_eDicke
			End Get
			Set(value As Byte4)
				If value Is Nothing Then Throw New ArgumentNullException(NameOf(value))
				m_eDicke = value
			End Set
		End Property

		''' <summary>
		''' sProfilErw is the only Byte9 field, and it sits between eDicke and sProfilVariante in
		''' every method's order.
		''' </summary>
		Private m_sProfilErw As New Byte9
		''' <summary>
		''' Feld 26
		''' </summary>
		Public Property sProfilErw As Byte9
			Get
				Return m_sProfilErw
			End Get
			Set(value As Byte9)
				If value Is Nothing Then Throw New ArgumentNullException(NameOf(value))
				m_sProfilErw = value
			End Set
		End Property

		Private m_sProfilVariante As New Byte20
		''' <summary>
		''' Feld 27
		''' </summary>
		Public Property sProfilVariante As Byte20
			Get
				Return m_sProfilVariante
			End Get
			Set(value As Byte20)
				If value Is Nothing Then Throw New ArgumentNullException(NameOf(value))
				m_sProfilVariante = value
			End Set
		End Property

		''' <summary>
		''' 0 To 1 gives two Byte4 elements. As the last field in the layout, this array ends the
		''' encoded data.
		''' </summary>
		Private m_eEinstAlu(0 To 1) As Byte4
		''' <summary>
		''' Feld 28
		''' </summary>
		Public Property eEinstAlu As Byte4()
			Get
				Return m_eEinstAlu
			End Get
			Set(value As Byte4())
				If value Is Nothing Then Throw New ArgumentNullException(NameOf(value))
				If m_eEinstAlu.Length <> value.Length Then Throw New ArgumentOutOfRangeException(NameOf(value))

				Array.Copy(value, m_eEinstAlu, value.Length)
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
				' This order must match Serialize and SizeOf exactly. A read out of place would
				' shift every field after it.
				Utility.Deserialize(ar, typ)
				Utility.Deserialize(ar, idnr1)
				Utility.Deserialize(ar, idnr2)
				Utility.Deserialize(ar, idnr3)
				Utility.Deserialize(ar, ebvon)
				Utility.Deserialize(ar, ebbis)
				Utility.Deserialize(ar, chbyte)
				Utility.Deserialize(ar, breite)
				Utility.Deserialize(ar, kzprof)
				Utility.Deserialize(ar, profnr)
				Utility.Deserialize(ar, aprofnr)
				Utility.Deserialize(ar, kzeckA)
				Utility.Deserialize(ar, eckvbA)
				Utility.Deserialize(ar, kzeckE)
				Utility.Deserialize(ar, eckvbE)
				Utility.Deserialize(ar, text)
				Utility.Deserialize(ar, segm)
				Utility.Deserialize(ar, bldrunten)
				Utility.Deserialize(ar, kzfb)
				' The arrays are read in place among the single fields: fbwerte right after kzfb,
				' and tNF right after iAnzNF, matching Serialize.
				Utility.Deserialize(ar, fbwerte)
				Utility.Deserialize(ar, iAnzNF)
				Utility.Deserialize(ar, tNF)
				Utility.Deserialize(ar, sVarNF)
				Utility.Deserialize(ar, iChange)
				Utility.Deserialize(ar, eDicke)
				Utility.Deserialize(ar, sProfilErw)
				Utility.Deserialize(ar, sProfilVariante)
				' eEinstAlu is read last, so it lines up only if every earlier field used exactly
				' the bytes Serialize wrote for it.
				Utility.Deserialize(ar, eEinstAlu)
			Finally
				' Finally flushes and closes the stream even when a read throws, and the exception
				' still reaches the caller.
				ar.Flush()
				ar.Close()
			End Try
		End Sub

		Public Function SizeOf() As Integer Implements ITransformable.SizeOf
			' The result is the sum of each field's encoded size in layout order. Each array term
			' is one call covering the whole array: five fbwerte, four tNF and two eEinstAlu
			' elements, as Utility.SizeOf reports them.
			Return 0 +
				Utility.SizeOf(typ) +
				Utility.SizeOf(idnr1) +
				Utility.SizeOf(idnr2) +
				Utility.SizeOf(idnr3) +
				Utility.SizeOf(ebvon) +
				Utility.SizeOf(ebbis) +
				Utility.SizeOf(chbyte) +
				Utility.SizeOf(breite) +
				Utility.SizeOf(kzprof) +
				Utility.SizeOf(profnr) +
				Utility.SizeOf(aprofnr) +
				Utility.SizeOf(kzeckA) +
				Utility.SizeOf(eckvbA) +
				Utility.SizeOf(kzeckE) +
				Utility.SizeOf(eckvbE) +
				Utility.SizeOf(text) +
				Utility.SizeOf(segm) +
				Utility.SizeOf(bldrunten) +
				Utility.SizeOf(kzfb) +
				Utility.SizeOf(fbwerte) +
				Utility.SizeOf(iAnzNF) +
				Utility.SizeOf(tNF) +
				Utility.SizeOf(sVarNF) +
				Utility.SizeOf(iChange) +
				Utility.SizeOf(eDicke) +
				Utility.SizeOf(sProfilErw) +
				Utility.SizeOf(sProfilVariante) +
				Utility.SizeOf(eEinstAlu)
		End Function

		Public Function Serialize() As Byte() Implements ITransformable.Serialize
			' The stream is sized from SizeOf() before any bytes are written.
			Dim ar As New ArchiveStream(SizeOf())
			' b is still Nothing only when a write throws, and then Return is never reached.
			' Callers therefore get either the bytes or the exception.
			Dim b As Byte() = Nothing

			Try
				ar.WriteBytes(Utility.Serialize(typ))
				ar.WriteBytes(Utility.Serialize(idnr1))
				ar.WriteBytes(Utility.Serialize(idnr2))
				ar.WriteBytes(Utility.Serialize(idnr3))
				ar.WriteBytes(Utility.Serialize(ebvon))
				ar.WriteBytes(Utility.Serialize(ebbis))
				ar.WriteBytes(Utility.Serialize(chbyte))
				ar.WriteBytes(Utility.Serialize(breite))
				ar.WriteBytes(Utility.Serialize(kzprof))
				ar.WriteBytes(Utility.Serialize(profnr))
				ar.WriteBytes(Utility.Serialize(aprofnr))
				ar.WriteBytes(Utility.Serialize(kzeckA))
				ar.WriteBytes(Utility.Serialize(eckvbA))
				ar.WriteBytes(Utility.Serialize(kzeckE))
				ar.WriteBytes(Utility.Serialize(eckvbE))
				ar.WriteBytes(Utility.Serialize(text))
				ar.WriteBytes(Utility.Serialize(segm))
				ar.WriteBytes(Utility.Serialize(bldrunten))
				ar.WriteBytes(Utility.Serialize(kzfb))
				' Each array is written by one Utility.Serialize call at the position it also
				' holds in Deserialize and SizeOf.
				ar.WriteBytes(Utility.Serialize(fbwerte))
				ar.WriteBytes(Utility.Serialize(iAnzNF))
				ar.WriteBytes(Utility.Serialize(tNF))
				ar.WriteBytes(Utility.Serialize(sVarNF))
				ar.WriteBytes(Utility.Serialize(iChange))
				ar.WriteBytes(Utility.Serialize(eDicke))
				ar.WriteBytes(Utility.Serialize(sProfilErw))
				ar.WriteBytes(Utility.Serialize(sProfilVariante))
				ar.WriteBytes(Utility.Serialize(eEinstAlu))

				' The bytes are taken inside Try, before Finally flushes and closes the stream.
				b = ar.ToArray()
			Finally
				ar.Flush()
				ar.Close()
			End Try

			Return b
		End Function

#End Region

#Region "Implementierung von ISimpleCloneable(Of UMrahmenupdate)"

		Public Function Clone() As UMrahmenupdate Implements ISimpleCloneable(Of UMrahmenupdate).Clone
			' The parameterless constructor gives c its own prepared fbwerte, tNF and eEinstAlu
			' arrays. The Utility.Clone calls below fill those arrays, so c does not share them
			' with this instance.
			Dim c As New UMrahmenupdate()

			c.typ = typ
			' Composite fields are assigned through their Clone instead of the same reference, and
			' their setters throw if a Clone returns Nothing. Byte fields are copied by value.
			c.idnr1 = idnr1.Clone
			c.idnr2 = idnr2
			c.idnr3 = idnr3
			c.ebvon = ebvon
			c.ebbis = ebbis
			c.chbyte = chbyte
			c.breite = breite.Clone
			c.kzprof = kzprof
			c.profnr = profnr.Clone
			c.aprofnr = aprofnr.Clone
			c.kzeckA = kzeckA
			c.eckvbA = eckvbA.Clone
			c.kzeckE = kzeckE
			c.eckvbE = eckvbE.Clone
			c.text = text.Clone
			c.segm = segm.Clone
			c.bldrunten = bldrunten
			c.kzfb = kzfb
			' This fills c.fbwerte, the array c's constructor created, from this instance's five
			' fbwerte elements.
			Utility.Clone(fbwerte, c.fbwerte)
			c.iAnzNF = iAnzNF.Clone
			' The four UMnutfalz entries go into c's own tNF array, not into one shared with this
			' instance.
			Utility.Clone(tNF, c.tNF)
			c.sVarNF = sVarNF.Clone
			c.iChange = iChange.Clone
			c.eDicke = eDicke.Clone
			c.sProfilErw = sProfilErw.Clone
			c.sProfilVariante = sProfilVariante.Clone
			' eEinstAlu is cloned last, into the two-element array c already owns.
			Utility.Clone(eEinstAlu, c.eEinstAlu)

			Return c
		End Function

#End Region

	End Class
End Namespace
