' Defines a fixed-layout record (UMsprosse) and a small position record (UMsprosseEinzelPosition),
' each of which converts to and from a byte array through ITransformable and copies itself through
' ISimpleCloneable. Construction gives every scalar field and every fixed-size array an instance
' before any other member runs. Deserialize reads the fields from an ArchiveStream, and Serialize
' writes them to a stream whose size comes from SizeOf. Deserialize, SizeOf, Serialize and Clone
' each walk the same field list in the same declaration order, so adding, removing or moving a
' field means changing all four in step. UMsprosse holds two UMsprosseEinzelPosition objects in
' tPos, and those go through the same Utility calls as its other array fields.
Imports Telbetra.Framework.IO

Namespace Types

	''' <summary>
	''' Record of scalar fields and arrays with fixed bounds. Each array property returns the stored
	''' array itself, so a caller who changes an element through a getter changes this object
	''' directly.
	''' </summary>
	Public NotInheritable Class UMsprosse
		Implements ISimpleCloneable(Of UMsprosse)
		Implements ITransformable
		''' <summary>
		''' kz and jz are the only plain Byte fields. They need no allocation, have no Nothing
		''' check, and Clone copies them by plain assignment.
		''' </summary>
		Private m_kz As Byte
		''' <summary>
		''' Scalar object fields get their instance from the initializer. Every later assignment
		''' goes through a setter that refuses Nothing, so none of them can hold Nothing afterwards.
		''' </summary>
		Private m_typeingabe As New Byte2
		''' <summary>
		''' Arrays are declared with bounds, so their length never changes. Setters copy into them
		''' instead of replacing them. 0 To 1 gives two elements, and each starts as Nothing until
		''' the constructor passes the array to Utility.Initialize.
		''' </summary>
		Private m_anzahl(0 To 1) As Byte2
		Private m_variante(0 To 1) As Byte2S
		Private m_breite(0 To 1) As Byte4
		Private m_profnr(0 To 1) As Byte11
		''' <summary>
		''' Two dimensions of 0 To 1 give 4 elements. The setter's Length check counts all 4.
		''' </summary>
		Private m_eckvb(0 To 1, 0 To 1) As Byte2S
		Private m_mitfeld As New Byte5
		Private m_mass(0 To 2) As Byte5
		Private m_segmanz As New Byte2S
		Private m_segmbreite As New Byte5
		Private m_ezlage As New UMsprosseneinzellage
		Private m_feld As New Byte5
		Private m_flgid As New Byte2S
		Private m_iEcke1Nr As New Byte2
		Private m_iEcke2Nr As New Byte2
		Private m_iSeite1Nr As New Byte2
		Private m_iSeite2Nr As New Byte2
		Private m_iVonseiteNr As New Byte2
		Private m_tPos(0 To 1) As UMsprosseEinzelPosition
		Private m_iSitz(0 To 1) As Byte2
		''' <summary>
		''' Three dimensions give 2×2×3 = 12 elements, and the setter's Length check compares
		''' against that 12.
		''' </summary>
		Private m_sEckvb(0 To 1, 0 To 1, 0 To 2) As Byte2S
		Private m_iFarbNr(0 To 1) As Byte2
		Private m_jz As Byte
		Private m_tWiener(0 To 1) As UMsprosseWienerSave
		Private m_eAnkerPos(0 To 1) As Byte4
		Private m_eLzAktPosX(0 To 2) As Byte4
		Private m_eLzAktPosY(0 To 2) As Byte4
		Private m_sEckVbG As New Byte3
		Private m_sSprosseFarbKeyIA(0 To 1, 0 To 1) As Byte20
		Private m_eDicke(0 To 1) As Byte4
		Private m_sProfilErw(0 To 1) As Byte9
		Private m_sProfilVariante(0 To 1) As Byte20

		''' <summary>
		''' Reported only through Version. Serialize writes no version marker, so the byte array
		''' itself does not show which version produced it.
		''' </summary>
		Private Const s_Version As Integer = 1

		''' <summary>
		''' After the field initializers, every element of a bounded array is Nothing. For that
		''' reason each of the 18 arrays is passed to Utility.Initialize here, before Clone, SizeOf,
		''' Serialize or Deserialize can reach them.
		''' </summary>
		Public Sub New()
			MyBase.New()
			' The getter returns the stored array, so Initialize works on m_anzahl itself and not
			' on a copy.
			Utility.Initialize(Me.anzahl)
			Utility.Initialize(Me.variante)
			Utility.Initialize(Me.breite)
			Utility.Initialize(Me.profnr)
			Utility.Initialize(Me.eckvb)
			Utility.Initialize(Me.mass)
			Utility.Initialize(Me.tPos)
			Utility.Initialize(Me.iSitz)
			Utility.Initialize(Me.sEckvb)
			Utility.Initialize(Me.iFarbNr)
			Utility.Initialize(Me.tWiener)
			Utility.Initialize(Me.eAnkerPos)
			Utility.Initialize(Me.eLzAktPosX)
			Utility.Initialize(Me.eLzAktPosY)
			Utility.Initialize(Me.sSprosseFarbKeyIA)
			Utility.Initialize(Me.eDicke)
			Utility.Initialize(Me.sProfilErw)
			Utility.Initialize(Me.sProfilVariante)
		End Sub
		''' <summary>
		''' Runs the field initializers, the Initialize calls of the parameterless constructor
		''' and then Deserialize.
		''' </summary>
		Sub New(ByVal transformation() As Byte)
			Me.New()
			Me.Deserialize(transformation)
		End Sub
		Public Property kz As Byte
			Get
				Return Me.m_kz
			End Get
			Set(ByVal value As Byte)
				Me.m_kz = value
			End Set
		End Property
		''' <summary>
		''' Scalar setters store the given instance as it is, so the caller and this object share it
		''' afterwards. Clone avoids that sharing by assigning .Clone results.
		''' </summary>
		Public Property typeingabe As Byte2
			Get
				Return Me.m_typeingabe
			End Get
			Set(ByVal value As Byte2)
				If (value Is Nothing) Then Throw New ArgumentNullException("value")
				Me.m_typeingabe = value
			End Set
		End Property
		Public Property anzahl As Byte2()
			Get
				' Returns the live array. The constructor, Deserialize and Clone all depend on
				' this to reach the stored elements.
				Return Me.m_anzahl
			End Get
			Set(ByVal value As Byte2())
				If (value Is Nothing) Then Throw New ArgumentNullException("value")
				' Length counts all elements, so only a two-element array is accepted. For
				' example, a three-element value throws ArgumentOutOfRangeException and leaves
				' m_anzahl unchanged.
				If (Me.m_anzahl.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
				' Array.Copy puts the element references into the existing array, so the array
				' object stays the same while its elements become the ones in value, shared with
				' the caller.
				Array.Copy(value, Me.m_anzahl, value.Length)
			End Set
		End Property
		Public Property variante As Byte2S()
			Get
				Return Me.m_variante
			End Get
			Set(ByVal value As Byte2S())
				If (value Is Nothing) Then Throw New ArgumentNullException("value")
				If (Me.m_variante.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
				Array.Copy(value, Me.m_variante, value.Length)
			End Set
		End Property
		Public Property breite As Byte4()
			Get
				Return Me.m_breite
			End Get
			Set(ByVal value As Byte4())
				If (value Is Nothing) Then Throw New ArgumentNullException("value")
				If (Me.m_breite.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
				Array.Copy(value, Me.m_breite, value.Length)
			End Set
		End Property
		Public Property profnr As Byte11()
			Get
				Return Me.m_profnr
			End Get
			Set(ByVal value As Byte11())
				If (value Is Nothing) Then Throw New ArgumentNullException("value")
				If (Me.m_profnr.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
				Array.Copy(value, Me.m_profnr, value.Length)
			End Set
		End Property
		''' <summary>
		''' Two-dimensional property. The setter compares only the total count and not the shape of
		''' each dimension.
		''' </summary>
		Public Property eckvb As Byte2S(,)
			Get
				Return Me.m_eckvb
			End Get
			Set(ByVal value As Byte2S(,))
				If (value Is Nothing) Then Throw New ArgumentNullException("value")
				' Any 2-D value with 4 elements passes, for example a 1-by-4 array. Array.Copy
				' then fills m_eckvb in row-major order, so value(0,2) lands in m_eckvb(1,0).
				If (Me.m_eckvb.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
				Array.Copy(value, Me.m_eckvb, value.Length)
			End Set
		End Property
		Public Property mitfeld As Byte5
			Get
				Return Me.m_mitfeld
			End Get
			Set(ByVal value As Byte5)
				If (value Is Nothing) Then Throw New ArgumentNullException("value")
				Me.m_mitfeld = value
			End Set
		End Property
		Public Property mass As Byte5()
			Get
				Return Me.m_mass
			End Get
			Set(ByVal value As Byte5())
				If (value Is Nothing) Then Throw New ArgumentNullException("value")
				If (Me.m_mass.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
				Array.Copy(value, Me.m_mass, value.Length)
			End Set
		End Property
		Public Property segmanz As Byte2S
			Get
				Return Me.m_segmanz
			End Get
			Set(ByVal value As Byte2S)
				If (value Is Nothing) Then Throw New ArgumentNullException("value")
				Me.m_segmanz = value
			End Set
		End Property
		Public Property segmbreite As Byte5
			Get
				Return Me.m_segmbreite
			End Get
			Set(ByVal value As Byte5)
				If (value Is Nothing) Then Throw New ArgumentNullException("value")
				Me.m_segmbreite = value
			End Set
		End Property
		''' <summary>
		''' Nested record type held as a single field. Deserialize, SizeOf, Serialize and Clone
		''' treat it like the other scalar fields.
		''' </summary>
		Public Property ezlage As UMsprosseneinzellage
			Get
				Return Me.m_ezlage
			End Get
			Set(ByVal value As UMsprosseneinzellage)
				If (value Is Nothing) Then Throw New ArgumentNullException("value")
				Me.m_ezlage = value
			End Set
		End Property
		Public Property feld As Byte5
			Get
				Return Me.m_feld
			End Get
			Set(ByVal value As Byte5)
				If (value Is Nothing) Then Throw New ArgumentNullException("value")
				Me.m_feld = value
			End Set
		End Property
		Public Property flgid As Byte2S
			Get
				Return Me.m_flgid
			End Get
			Set(ByVal value As Byte2S)
				If (value Is Nothing) Then Throw New ArgumentNullException("value")
				Me.m_flgid = value
			End Set
		End Property
		Public Property iEcke1Nr As Byte2
			Get
				Return Me.m_iEcke1Nr
			End Get
			Set(ByVal value As Byte2)
				If (value Is Nothing) Then Throw New ArgumentNullException("value")
				Me.m_iEcke1Nr = value
			End Set
		End Property
		Public Property iEcke2Nr As Byte2
			Get
				Return Me.m_iEcke2Nr
			End Get
			Set(ByVal value As Byte2)
				If (value Is Nothing) Then Throw New ArgumentNullException("value")
				Me.m_iEcke2Nr = value
			End Set
		End Property
		Public Property iSeite1Nr As Byte2
			Get
				Return Me.m_iSeite1Nr
			End Get
			Set(ByVal value As Byte2)
				If (value Is Nothing) Then Throw New ArgumentNullException("value")
				Me.m_iSeite1Nr = value
			End Set
		End Property
		Public Property iSeite2Nr As Byte2
			Get
				Return Me.m_iSeite2Nr
			End Get
			Set(ByVal value As Byte2)
				If (value Is Nothing) Then Throw New ArgumentNullException("value")
				Me.m_iSeite2Nr = value
			End Set
		End Property
		Public Property iVonseiteNr As Byte2
			Get
				Return Me.m_iVonseiteNr
			End Get
			Set(ByVal value As Byte2)
				If (value Is Nothing) Then Throw New ArgumentNullException("value")
				Me.m_iVonseiteNr = value
			End Set
		End Property
		''' <summary>
		''' Holds two UMsprosseEinzelPosition records, the class defined below. The setter copies
		''' references, so the elements become shared with value.
		''' </summary>
		Public Property tPos As UMsprosseEinzelPosition()
			Get
				Return Me.m_tPos
			End Get
			Set(ByVal value As UMsprosseEinzelPosition())
				If (value Is Nothing) Then Throw New ArgumentNullException("value")
				If (Me.m_tPos.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
				Array.Copy(value, Me.m_tPos, value.Length)
			End Set
		End Property
		Public Property iSitz As Byte2()
			Get
				Return Me.m_iSitz
			End Get
			Set(ByVal value As Byte2())
				If (value Is Nothing) Then Throw New ArgumentNullException("value")
				If (Me.m_iSitz.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
				Array.Copy(value, Me.m_iSitz, value.Length)
			End Set
		End Property
		''' <summary>
		''' Three-dimensional property with the same rules as eckvb.
		''' </summary>
		Public Property sEckvb As Byte2S(,,)
			Get
				Return Me.m_sEckvb
			End Get
			Set(ByVal value As Byte2S(,,))
				If (value Is Nothing) Then Throw New ArgumentNullException("value")
				If (Me.m_sEckvb.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
				' The value must be three-dimensional with 12 elements in total. Copying follows
				' row-major order with the last index changing fastest, so value(0,1,2) fills the
				' sixth slot, m_sEckvb(0,1,2).
				Array.Copy(value, Me.m_sEckvb, value.Length)
			End Set
		End Property
		Public Property iFarbNr As Byte2()
			Get
				Return Me.m_iFarbNr
			End Get
			Set(ByVal value As Byte2())
				If (value Is Nothing) Then Throw New ArgumentNullException("value")
				If (Me.m_iFarbNr.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
				Array.Copy(value, Me.m_iFarbNr, value.Length)
			End Set
		End Property
		''' <summary>
		''' Plain Byte like kz, so any value from 0 to 255 is accepted without a check.
		''' </summary>
		Public Property jz As Byte
			Get
				Return Me.m_jz
			End Get
			Set(ByVal value As Byte)
				Me.m_jz = value
			End Set
		End Property
		Public Property tWiener As UMsprosseWienerSave()
			Get
				Return Me.m_tWiener
			End Get
			Set(ByVal value As UMsprosseWienerSave())
				If (value Is Nothing) Then Throw New ArgumentNullException("value")
				If (Me.m_tWiener.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
				Array.Copy(value, Me.m_tWiener, value.Length)
			End Set
		End Property
		Public Property eAnkerPos As Byte4()
			Get
				Return Me.m_eAnkerPos
			End Get
			Set(ByVal value As Byte4())
				If (value Is Nothing) Then Throw New ArgumentNullException("value")
				If (Me.m_eAnkerPos.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
				Array.Copy(value, Me.m_eAnkerPos, value.Length)
			End Set
		End Property
		Public Property eLzAktPosX As Byte4()
			Get
				Return Me.m_eLzAktPosX
			End Get
			Set(ByVal value As Byte4())
				If (value Is Nothing) Then Throw New ArgumentNullException("value")
				If (Me.m_eLzAktPosX.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
				Array.Copy(value, Me.m_eLzAktPosX, value.Length)
			End Set
		End Property
		Public Property eLzAktPosY As Byte4()
			Get
				Return Me.m_eLzAktPosY
			End Get
			Set(ByVal value As Byte4())
				If (value Is Nothing) Then Throw New ArgumentNullException("value")
				If (Me.m_eLzAktPosY.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
				Array.Copy(value, Me.m_eLzAktPosY, value.Length)
			End Set
		End Property
		Public Property sEckVbG As Byte3
			Get
				Return Me.m_sEckVbG
			End Get
			Set(ByVal value As Byte3)
				If (value Is Nothing) Then Throw New ArgumentNullException("value")
				Me.m_sEckVbG = value
			End Set
		End Property
		''' <summary>
		''' Two-dimensional with 4 elements; it has the same Length and row-major copy rules as
		''' eckvb.
		''' </summary>
		Public Property sSprosseFarbKeyIA As Byte20(,)
			Get
				Return Me.m_sSprosseFarbKeyIA
			End Get
			Set(ByVal value As Byte20(,))
				If (value Is Nothing) Then Throw New ArgumentNullException("value")
				If (Me.m_sSprosseFarbKeyIA.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
				Array.Copy(value, Me.m_sSprosseFarbKeyIA, value.Length)
			End Set
		End Property
		Public Property eDicke As Byte4()
			Get
				Return Me.m_eDicke
			End Get
			Set(ByVal value As Byte4())
				If (value Is Nothing) Then Throw New ArgumentNullException("value")
				If (Me.m_eDicke.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
				Array.Copy(value, Me.m_eDicke, value.Length)
			End Set
		End Property
		Public Property sProfilErw As Byte9()
			Get
				Return Me.m_sProfilErw
			End Get
			Set(ByVal value As Byte9())
				If (value Is Nothing) Then Throw New ArgumentNullException("value")
				If (Me.m_sProfilErw.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
				Array.Copy(value, Me.m_sProfilErw, value.Length)
			End Set
		End Property
		Public Property sProfilVariante As Byte20()
			Get
				Return Me.m_sProfilVariante
			End Get
			Set(ByVal value As Byte20())
				If (value Is Nothing) Then Throw New ArgumentNullException("value")
				If (Me.m_sProfilVariante.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
				Array.Copy(value, Me.m_sProfilVariante, value.Length)
			End Set
		End Property

		''' <summary>
		''' Fixed at the constant 1 for every instance. No other member reads it.
		''' </summary>
		Public ReadOnly Property Version As Integer Implements ITransformable.Version
			Get
				Return s_Version
			End Get
		End Property
		''' <summary>
		''' Reads the fields in the order Serialize writes them, so the bytes must follow this exact
		''' layout. Nothing here compares the array's length or a version with SizeOf before
		''' reading.
		''' </summary>
		Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
			' Wraps the given bytes. Serialize instead creates its stream from a size.
			Dim tIO As New Telbetra.Framework.IO.ArchiveStream(transformation)
			Try
				' Me.kz is a Byte value, so the read value can reach m_kz only through a ByRef
				' parameter. Visual Basic writes such a property argument back through the setter
				' after the call.
				Utility.Deserialize(tIO, Me.kz)
				' Scalar object properties pass the stored instance. If the value is written back
				' through the setter, that write is also refused when it is Nothing.
				Utility.Deserialize(tIO, Me.typeingabe)
				' Array properties pass the stored array, so whatever the call places in its
				' elements ends up in this object's own array.
				Utility.Deserialize(tIO, Me.anzahl)
				Utility.Deserialize(tIO, Me.variante)
				Utility.Deserialize(tIO, Me.breite)
				Utility.Deserialize(tIO, Me.profnr)
				Utility.Deserialize(tIO, Me.eckvb)
				Utility.Deserialize(tIO, Me.mitfeld)
				Utility.Deserialize(tIO, Me.mass)
				Utility.Deserialize(tIO, Me.segmanz)
				Utility.Deserialize(tIO, Me.segmbreite)
				Utility.Deserialize(tIO, Me.ezlage)
				Utility.Deserialize(tIO, Me.feld)
				Utility.Deserialize(tIO, Me.flgid)
				Utility.Deserialize(tIO, Me.iEcke1Nr)
				Utility.Deserialize(tIO, Me.iEcke2Nr)
				Utility.Deserialize(tIO, Me.iSeite1Nr)
				Utility.Deserialize(tIO, Me.iSeite2Nr)
				Utility.Deserialize(tIO, Me.iVonseiteNr)
				' tPos is read as one array field at this place in the layout, between iVonseiteNr
				' and iSitz.
				Utility.Deserialize(tIO, Me.tPos)
				Utility.Deserialize(tIO, Me.iSitz)
				Utility.Deserialize(tIO, Me.sEckvb)
				Utility.Deserialize(tIO, Me.iFarbNr)
				Utility.Deserialize(tIO, Me.jz)
				Utility.Deserialize(tIO, Me.tWiener)
				Utility.Deserialize(tIO, Me.eAnkerPos)
				Utility.Deserialize(tIO, Me.eLzAktPosX)
				Utility.Deserialize(tIO, Me.eLzAktPosY)
				Utility.Deserialize(tIO, Me.sEckVbG)
				Utility.Deserialize(tIO, Me.sSprosseFarbKeyIA)
				Utility.Deserialize(tIO, Me.eDicke)
				Utility.Deserialize(tIO, Me.sProfilErw)
				Utility.Deserialize(tIO, Me.sProfilVariante)
			Finally
				' Also runs when a read throws, so the stream is closed either way. Fields read
				' before the failure keep their new values, and later fields keep their old ones.
				tIO.Flush()
				tIO.Close()
			End Try
		End Sub

		''' <summary>
		''' Builds a field-by-field copy. Scalar objects are copied through their own Clone, arrays
		''' through Utility.Clone, and the two Byte fields by assignment.
		''' </summary>
		Public Function Clone() As UMsprosse Implements ISimpleCloneable(Of UMsprosse).Clone
			' The parameterless constructor has already created and passed every array to
			' Utility.Initialize, so each array target below exists with the right bounds.
			Dim result As New UMsprosse
			result.kz = Me.kz
			' Assigns a new Clone result so that the copy does not share the instance, because the
			' setter stores whatever object it is given.
			result.typeingabe = Me.typeingabe.Clone
			' The arguments are the source array first and the new object's live array second,
			' reached through its getter; this is the same pattern for every array field below.
			Utility.Clone(Me.anzahl, result.anzahl)
			Utility.Clone(Me.variante, result.variante)
			Utility.Clone(Me.breite, result.breite)
			Utility.Clone(Me.profnr, result.profnr)
			Utility.Clone(Me.eckvb, result.eckvb)
			result.mitfeld = Me.mitfeld.Clone
			Utility.Clone(Me.mass, result.mass)
			result.segmanz = Me.segmanz.Clone
			result.segmbreite = Me.segmbreite.Clone
			' The nested record is copied through its own Clone, like the Byte-typed scalars.
			result.ezlage = Me.ezlage.Clone
			result.feld = Me.feld.Clone
			result.flgid = Me.flgid.Clone
			result.iEcke1Nr = Me.iEcke1Nr.Clone
			result.iEcke2Nr = Me.iEcke2Nr.Clone
			result.iSeite1Nr = Me.iSeite1Nr.Clone
			result.iSeite2Nr = Me.iSeite2Nr.Clone
			result.iVonseiteNr = Me.iVonseiteNr.Clone
			Utility.Clone(Me.tPos, result.tPos)
			Utility.Clone(Me.iSitz, result.iSitz)
			Utility.Clone(Me.sEckvb, result.sEckvb)
			Utility.Clone(Me.iFarbNr, result.iFarbNr)
			' Byte value, so assignment is enough to make an independent copy.
			result.jz = Me.jz
			Utility.Clone(Me.tWiener, result.tWiener)
			Utility.Clone(Me.eAnkerPos, result.eAnkerPos)
			Utility.Clone(Me.eLzAktPosX, result.eLzAktPosX)
			Utility.Clone(Me.eLzAktPosY, result.eLzAktPosY)
			result.sEckVbG = Me.sEckVbG.Clone
			Utility.Clone(Me.sSprosseFarbKeyIA, result.sSprosseFarbKeyIA)
			Utility.Clone(Me.eDicke, result.eDicke)
			Utility.Clone(Me.sProfilErw, result.sProfilErw)
			Utility.Clone(Me.sProfilVariante, result.sProfilVariante)
			Return result
		End Function
		''' <summary>
		''' Adds Utility.SizeOf for every field in layout order. Serialize passes the total to
		''' ArchiveStream when it creates its stream, so a field missing here but written there
		''' would make the two disagree.
		''' </summary>
		Public Function SizeOf() As Integer Implements ITransformable.SizeOf
			' Starts at zero. Each field below adds its own contribution, and an array field adds
			' through a single call on the whole array.
			Dim result As Integer = 0
			'| kz As Byte
			result += Utility.SizeOf(Me.kz)
			'|typeingabe As Byte2
			result += Utility.SizeOf(Me.typeingabe)
			'|anzahl(0 To 1) As Byte2
			result += Utility.SizeOf(Me.anzahl)
			'|variante(0 To 1) As Byte2S
			result += Utility.SizeOf(Me.variante)
			'|breite(0 To 1) As Byte4
			result += Utility.SizeOf(Me.breite)
			'|profnr(0 To 1) As Byte11
			result += Utility.SizeOf(Me.profnr)
			'|eckvb(0 To 1, 0 To 1) As Byte2S
			result += Utility.SizeOf(Me.eckvb)
			'|mitfeld As Byte5
			result += Utility.SizeOf(Me.mitfeld)
			'|mass(0 To 2) As Byte5
			result += Utility.SizeOf(Me.mass)
			'|segmanz As Byte2S
			result += Utility.SizeOf(Me.segmanz)
			'|segmbreite As Byte5
			result += Utility.SizeOf(Me.segmbreite)
			'|ezlage As UMsprosseneinzellage
			result += Utility.SizeOf(Me.ezlage)
			'|feld As Byte5
			result += Utility.SizeOf(Me.feld)
			'|flgid As Byte2S
			result += Utility.SizeOf(Me.flgid)
			'|iEcke1Nr As Byte2
			result += Utility.SizeOf(Me.iEcke1Nr)
			'|iEcke2Nr As Byte2
			result += Utility.SizeOf(Me.iEcke2Nr)
			'|iSeite1Nr As Byte2
			result += Utility.SizeOf(Me.iSeite1Nr)
			'|iSeite2Nr As Byte2
			result += Utility.SizeOf(Me.iSeite2Nr)
			'|iVonseiteNr As Byte2
			result += Utility.SizeOf(Me.iVonseiteNr)
			'|tPos(0 To 1) As UMsprosseEinzelPosition
			result += Utility.SizeOf(Me.tPos)
			'|iSitz(0 To 1) As Byte2
			result += Utility.SizeOf(Me.iSitz)
			'|sEckvb(0 To 1, 0 To 1, 0 To 2) As Byte2S
			result += Utility.SizeOf(Me.sEckvb)
			'|iFarbNr(0 To 1) As Byte2
			result += Utility.SizeOf(Me.iFarbNr)
			'|jz As Byte
			result += Utility.SizeOf(Me.jz)
			'|tWiener(0 To 1) As UMsprosseWienerSave
			result += Utility.SizeOf(Me.tWiener)
			'|eAnkerPos(0 To 1) As Byte4
			result += Utility.SizeOf(Me.eAnkerPos)
			'|eLzAktPosX(0 To 2) As Byte4
			result += Utility.SizeOf(Me.eLzAktPosX)
			'|eLzAktPosY(0 To 2) As Byte4
			result += Utility.SizeOf(Me.eLzAktPosY)
			'|sEckVbG As Byte3
			result += Utility.SizeOf(Me.sEckVbG)
			'|sSprosseFarbKeyIA(0 To 1, 0 To 1) As Byte20
			result += Utility.SizeOf(Me.sSprosseFarbKeyIA)
			'|eDicke(0 To 1) As Byte4
			result += Utility.SizeOf(Me.eDicke)
			'|sProfilErw(0 To 1) As Byte9
			result += Utility.SizeOf(Me.sProfilErw)
			'|sProfilVariante(0 To 1) As Byte20
			result += Utility.SizeOf(Me.sProfilVariante)
			' The result depends only on the field contents that Utility.SizeOf inspects. Nothing
			' in this method changes any field.
			Return result
		End Function
		''' <summary>
		''' Writes the Utility.Serialize bytes of each field into an ArchiveStream in the same order
		''' Deserialize reads them back, then returns the stream's contents.
		''' </summary>
		Public Function Serialize() As Byte() Implements ITransformable.Serialize
			' The stream is created from SizeOf, so any change to the field list here must also
			' appear in SizeOf.
			Dim tIO As New Telbetra.Framework.IO.ArchiveStream(Me.SizeOf)
			' Stays Nothing unless every write and ToArray succeed. In any other case the
			' exception leaves the method first.
			Dim tResult() As Byte = Nothing
			Try
				'| kz As Byte 
				tIO.WriteBytes(Utility.Serialize(Me.kz))
				'|typeingabe As Byte2 
				tIO.WriteBytes(Utility.Serialize(Me.typeingabe))
				'|anzahl(0 To 1) As Byte2 
				tIO.WriteBytes(Utility.Serialize(Me.anzahl))
				'|variante(0 To 1) As Byte2S 
				tIO.WriteBytes(Utility.Serialize(Me.variante))
				'|breite(0 To 1) As Byte4 
				tIO.WriteBytes(Utility.Serialize(Me.breite))
				'|profnr(0 To 1) As Byte11 
				tIO.WriteBytes(Utility.Serialize(Me.profnr))
				'|eckvb(0 To 1, 0 To 1) As Byte2S 
				tIO.WriteBytes(Utility.Serialize(Me.eckvb))
				'|mitfeld As Byte5 
				tIO.WriteBytes(Utility.Serialize(Me.mitfeld))
				'|mass(0 To 2) As Byte5 
				tIO.WriteBytes(Utility.Serialize(Me.mass))
				'|segmanz As Byte2S 
				tIO.WriteBytes(Utility.Serialize(Me.segmanz))
				'|segmbreite As Byte5 
				tIO.WriteBytes(Utility.Serialize(Me.segmbreite))
				'|ezlage As UMsprosseneinzellage 
				tIO.WriteBytes(Utility.Serialize(Me.ezlage))
				'|feld As Byte5 
				tIO.WriteBytes(Utility.Serialize(Me.feld))
				'|flgid As Byte2S 
				tIO.WriteBytes(Utility.Serialize(Me.flgid))
				'|iEcke1Nr As Byte2 
				tIO.WriteBytes(Utility.Serialize(Me.iEcke1Nr))
				'|iEcke2Nr As Byte2 
				tIO.WriteBytes(Utility.Serialize(Me.iEcke2Nr))
				'|iSeite1Nr As Byte2 
				tIO.WriteBytes(Utility.Serialize(Me.iSeite1Nr))
				'|iSeite2Nr As Byte2 
				tIO.WriteBytes(Utility.Serialize(Me.iSeite2Nr))
				'|iVonseiteNr As Byte2 
				tIO.WriteBytes(Utility.Serialize(Me.iVonseiteNr))
				'|tPos(0 To 1) As UMsprosseEinzelPosition 
				tIO.WriteBytes(Utility.Serialize(Me.tPos))
				'|iSitz(0 To 1) As Byte2 
				tIO.WriteBytes(Utility.Serialize(Me.iSitz))
				'|sEckvb(0 To 1, 0 To 1, 0 To 2) As Byte2S 
				tIO.WriteBytes(Utility.Serialize(Me.sEckvb))
				'|iFarbNr(0 To 1) As Byte2 
				tIO.WriteBytes(Utility.Serialize(Me.iFarbNr))
				'|jz As Byte 
				tIO.WriteBytes(Utility.Serialize(Me.jz))
				'|tWiener(0 To 1) As UMsprosseWienerSave 
				tIO.WriteBytes(Utility.Serialize(Me.tWiener))
				'|eAnkerPos(0 To 1) As Byte4 
				tIO.WriteBytes(Utility.Serialize(Me.eAnkerPos))
				'|eLzAktPosX(0 To 2) As Byte4 
				tIO.WriteBytes(Utility.Serialize(Me.eLzAktPosX))
				'|eLzAktPosY(0 To 2) As Byte4 
				tIO.WriteBytes(Utility.Serialize(Me.eLzAktPosY))
				'|sEckVbG As Byte3 
				tIO.WriteBytes(Utility.Serialize(Me.sEckVbG))
				'|sSprosseFarbKeyIA(0 To 1, 0 To 1) As Byte20 
				tIO.WriteBytes(Utility.Serialize(Me.sSprosseFarbKeyIA))
				'|eDicke(0 To 1) As Byte4 
				tIO.WriteBytes(Utility.Serialize(Me.eDicke))
				'|sProfilErw(0 To 1) As Byte9 
				tIO.WriteBytes(Utility.Serialize(Me.sProfilErw))
				'|sProfilVariante(0 To 1) As Byte20 
				tIO.WriteBytes(Utility.Serialize(Me.sProfilVariante))
				' ToArray runs inside Try, before the Finally closes the stream. Taking it after
				' Close would mean reading from a closed stream.
				tResult = tIO.ToArray
			Finally
				' Closes the stream whether the writes succeeded or threw. An exception is passed
				' on to the caller once this block finishes.
				tIO.Flush()
				tIO.Close()
			End Try
			Return tResult
		End Function
	End Class

	''' <summary>
	''' Seven-field record used twice in UMsprosse.tPos. It follows the same pattern but has no
	''' arrays, so its field initializers alone give every field an instance.
	''' </summary>
	Public NotInheritable Class UMsprosseEinzelPosition
		Implements ISimpleCloneable(Of UMsprosseEinzelPosition)
		Implements ITransformable

		''' <summary>
		''' Six Byte2 fields come first and then one Byte4. This declaration order is the byte order
		''' used by Deserialize and Serialize.
		''' </summary>
		Private m_iWas As New Byte2
		Private m_iWasNr As New Byte2
		Private m_iWasBer As New Byte2
		Private m_iWasBerNr As New Byte2
		Private m_iSnr As New Byte2
		Private m_iSnrNr As New Byte2
		Private m_eRelAbst As New Byte4

		Private Const s_Version As Integer = 1

		Public Sub New()
			MyBase.New()
		End Sub
		''' <summary>
		''' Does not call Me.New(), but Visual Basic still runs the field initializers first, so
		''' Deserialize finds every field already holding an instance.
		''' </summary>
		Sub New(ByVal transformation() As Byte)
			Me.Deserialize(transformation)
		End Sub
		Public Property iWas As Byte2
			Get
				Return Me.m_iWas
			End Get
			Set(ByVal value As Byte2)
				If (value Is Nothing) Then Throw New ArgumentNullException("value")
				Me.m_iWas = value
			End Set
		End Property
		Public Property iWasNr As Byte2
			Get
				Return Me.m_iWasNr
			End Get
			Set(ByVal value As Byte2)
				If (value Is Nothing) Then Throw New ArgumentNullException("value")
				Me.m_iWasNr = value
			End Set
		End Property
		Public Property iWasBer As Byte2
			Get
				Return Me.m_iWasBer
			End Get
			Set(ByVal value As Byte2)
				If (value Is Nothing) Then Throw New ArgumentNullException("value")
				Me.m_iWasBer = value
			End Set
		End Property
		Public Property iWasBerNr As Byte2
			Get
				Return Me.m_iWasBerNr
			End Get
			Set(ByVal value As Byte2)
				If (value Is Nothing) Then Throw New ArgumentNullException("value")
				Me.m_iWasBerNr = value
			End Set
		End Property
		Public Property iSnr As Byte2
			Get
				Return Me.m_iSnr
			End Get
			Set(ByVal value As Byte2)
				If (value Is Nothing) Then Throw New ArgumentNullException("value")
				Me.m_iSnr = value
			End Set
		End Property
		Public Property iSnrNr As Byte2
			Get
				Return Me.m_iSnrNr
			End Get
			Set(ByVal value As Byte2)
				If (value Is Nothing) Then Throw New ArgumentNullException("value")
				Me.m_iSnrNr = value
			End Set
		End Property
		Public Property eRelAbst As Byte4
			Get
				Return Me.m_eRelAbst
			End Get
			Set(ByVal value As Byte4)
				If (value Is Nothing) Then Throw New ArgumentNullException("value")
				Me.m_eRelAbst = value
			End Set
		End Property

		''' <summary>
		''' Fixed at 1 like the outer record. Serialize does not write it.
		''' </summary>
		Public ReadOnly Property Version As Integer Implements ITransformable.Version
			Get
				Return s_Version
			End Get
		End Property
		''' <summary>
		''' Reads the six Byte2 fields and then eRelAbst, matching the write order in Serialize
		''' exactly.
		''' </summary>
		Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
			' Wraps the given bytes. A byte array whose layout differs from Serialize's output is
			' read field by field all the same.
			Dim tIO As New Telbetra.Framework.IO.ArchiveStream(transformation)
			Try
				Utility.Deserialize(tIO, Me.iWas)
				Utility.Deserialize(tIO, Me.iWasNr)
				Utility.Deserialize(tIO, Me.iWasBer)
				Utility.Deserialize(tIO, Me.iWasBerNr)
				Utility.Deserialize(tIO, Me.iSnr)
				Utility.Deserialize(tIO, Me.iSnrNr)
				Utility.Deserialize(tIO, Me.eRelAbst)
			Finally
				' Runs on success or failure. After a failed read, only the fields read before the
				' failure hold new values.
				tIO.Flush()
				tIO.Close()
			End Try
		End Sub

		Public Function Clone() As UMsprosseEinzelPosition Implements ISimpleCloneable(Of UMsprosseEinzelPosition).Clone
			' New runs first, then the object initializer sets each property through its setter.
			' Each initializer instance is replaced by a clone, and every clone passes the
			' setter's Nothing check.
			Return New UMsprosseEinzelPosition With {.iWas = Me.iWas.Clone, .iWasNr = Me.iWasNr.Clone, .iWasBer = Me.iWasBer.Clone,
				.iWasBerNr = Me.iWasBerNr.Clone, .iSnr = Me.iSnr.Clone, .iSnrNr = Me.iSnrNr.Clone, .eRelAbst = Me.eRelAbst.Clone}
		End Function
		''' <summary>
		''' Sums the sizes of the seven fields. Serialize uses the result to create its stream.
		''' </summary>
		Public Function SizeOf() As Integer Implements ITransformable.SizeOf
			Dim result As Integer = 0
			'| iWas As Byte2
			result += Utility.SizeOf(Me.iWas)
			'|iWasNr As Byte2
			result += Utility.SizeOf(Me.iWasNr)
			'|iWasBer As Byte2
			result += Utility.SizeOf(Me.iWasBer)
			'|iWasBerNr As Byte2
			result += Utility.SizeOf(Me.iWasBerNr)
			'|iSnr As Byte2
			result += Utility.SizeOf(Me.iSnr)
			'|iSnrNr As Byte2
			result += Utility.SizeOf(Me.iSnrNr)
			'|eRelAbst As Byte4
			result += Utility.SizeOf(Me.eRelAbst)
			Return result
		End Function
		''' <summary>
		''' Writes the seven fields in declaration order into a stream created from SizeOf, the
		''' order Deserialize expects.
		''' </summary>
		Public Function Serialize() As Byte() Implements ITransformable.Serialize
			Dim tIO As New Telbetra.Framework.IO.ArchiveStream(Me.SizeOf)
			Dim tResult() As Byte = Nothing
			Try
				'| iWas As Byte2 
				tIO.WriteBytes(Utility.Serialize(Me.iWas))
				'|iWasNr As Byte2 
				tIO.WriteBytes(Utility.Serialize(Me.iWasNr))
				'|iWasBer As Byte2 
				tIO.WriteBytes(Utility.Serialize(Me.iWasBer))
				'|iWasBerNr As Byte2 
				tIO.WriteBytes(Utility.Serialize(Me.iWasBerNr))
				'|iSnr As Byte2 
				tIO.WriteBytes(Utility.Serialize(Me.iSnr))
				'|iSnrNr As Byte2 
				tIO.WriteBytes(Utility.Serialize(Me.iSnrNr))
				'|eRelAbst As Byte4 
				tIO.WriteBytes(Utility.Serialize(Me.eRelAbst))
				' Taken before the Finally closes the stream. If a write throws, nothing is
				' returned.
				tResult = tIO.ToArray
			Finally
				tIO.Flush()
				tIO.Close()
			End Try
			Return tResult
		End Function
	End Class

End Namespace
