' Plain data records for a construction program, each holding fixed-length strings, Short, Single
' and Boolean scalars, and arrays of fixed size. Most properties do more than store a value.
' FixedString setters wrap the incoming value in a new FixedString sized like the existing field.
' Array setters check the element count and copy into the array the record already owns. String
' setters refuse Nothing. Each class has a Clone that builds a fresh instance and fills it through
' those same setters, so the copy gets its own arrays and strings. THSaufdinnen also turns its six
' fields into bytes and back, and SizeOf, Serialize and Deserialize all walk those fields in one
' shared order.
Imports Telbetra.Construction.Text

Namespace Types
	''' <summary>
	''' Enthält die Daten zu einem Handelseinzeltyp (entspricht dem bisherigen PIMS)
	''' </summary>
	Public NotInheritable Class Thandeleinzeltyp
		Implements ISimpleCloneable(Of Thandeleinzeltyp)

		''' <summary>
		''' Declared with length 20. The kbez setter reads this Length back when it builds a
		''' replacement, so this number decides the size of every later value as well.
		''' </summary>
		Private m_kbez As New FixedString(20)
		Private m_ptrPrtab As Short
		Private m_iPtrPrCon As Short
		Private m_bNehmeAusTyp As Boolean
		Private m_bMitBS2 As Boolean
		Private m_iAnzEbene As Short
		Private m_iAnzRang As Short
		''' <summary>
		''' Bounds 7,7 give an 8 by 8 table of 64 bytes. The two other tables below have the same
		''' shape, and each table setter compares the incoming array against that count of 64.
		''' </summary>
		Private m_yFeldTab(7, 7) As Byte
		Private m_yStulpMuster(7, 7) As Byte
		Private m_yStulpKz(7, 7) As Byte
		''' <summary>
		''' The three strings start as empty strings rather than Nothing, and their setters refuse
		''' Nothing, so readers of sBez, sDaten and sElementKennung always get a non-null string.
		''' </summary>
		Private m_sBez As String = String.Empty
		Private m_sDaten As String = String.Empty
		Private m_sElementKennung As String = String.Empty

		''' <summary>
		''' Initialisiert eine neue Instanz der Thandeleinzeltyp-Klasse
		''' </summary>
		Public Sub New()
			' The getters hand back the private tables themselves, so these calls fill the fields
			' directly with zero. A new Byte array already holds zeros, so these calls set the
			' value the tables already have.
			Utility.Initialize(Of Byte)(Me.yFeldTab, CByte(0))
			Utility.Initialize(Of Byte)(Me.yStulpMuster, CByte(0))
			Utility.Initialize(Of Byte)(Me.yStulpKz, CByte(0))
		End Sub

		''' <summary>
		''' Ruft die Kombinationsnummer a us dem Bezeichnungsbuchstabenpaar ab
		''' </summary>
		Public Property kbez() As FixedString
			Get
				' The stored instance itself is returned, not a copy, so any change a caller makes
				' through it is seen by this record.
				Return Me.m_kbez
			End Get
			Set(ByVal value As FixedString)
				If (value Is Nothing) Then Throw New ArgumentNullException("value")
				' A new FixedString is built from the caller's value with the field's current
				' Length as the size, so the declared length of 20 is passed on to every
				' replacement and the record never holds the caller's own object.
				Me.m_kbez = New FixedString(Me.m_kbez.Length, value)
			End Set
		End Property

		''' <summary>
		''' Ruft die Profilzählnummer
		''' </summary>
		Public Property ptrPrtab() As Short
			Get
				Return Me.m_ptrPrtab
			End Get
			Set(ByVal value As Short)
				Me.m_ptrPrtab = value
			End Set
		End Property

		''' <summary>
		''' Ruft die Datenstrukturzähler ab
		''' </summary>
		Public Property iPtrPrCon() As Short
			Get
				Return Me.m_iPtrPrCon
			End Get
			Set(ByVal value As Short)
				Me.m_iPtrPrCon = value
			End Set
		End Property

		''' <summary>
		''' Ruft ab, ob die Preisliste 1 aus dem Typ übernommen wurde
		''' </summary>
		Public Property bNehmeAusTyp() As Boolean
			Get
				Return Me.m_bNehmeAusTyp
			End Get
			Set(ByVal value As Boolean)
				Me.m_bNehmeAusTyp = value
			End Set
		End Property

		''' <summary>
		''' Ruft ab, ob zur der Preisliste 1 eine Preisliste 2 ermittelt wird
		''' </summary>
		Public Property bMitBS2() As Boolean
			Get
				Return Me.m_bMitBS2
			End Get
			Set(ByVal value As Boolean)
				Me.m_bMitBS2 = value
			End Set
		End Property

		''' <summary>
		''' Ruft fe.Einbr.Anz.Ebene im Handel ab
		''' </summary>
		Public Property iAnzEbene() As Short
			Get
				Return Me.m_iAnzEbene
			End Get
			Set(ByVal value As Short)
				Me.m_iAnzEbene = value
			End Set
		End Property

		''' <summary>
		''' Ruft fe.Einbr.Anz.Rang im Handel ab
		''' </summary>
		Public Property iAnzRang() As Short
			Get
				Return Me.m_iAnzRang
			End Get
			Set(ByVal value As Short)
				Me.m_iAnzRang = value
			End Set
		End Property

		''' <summary>
		''' Ruft das Feld zur Ermittlung der Feldanzahl im Handel ab
		''' </summary>
		Public Property yFeldTab() As Byte(,)
			Get
				' The private array is returned directly, so a caller can write single cells
				' without going through the setter or its checks.
				Return Me.m_yFeldTab
			End Get
			Set(ByVal value As Byte(,))
				If (value Is Nothing) Then Throw New ArgumentNullException("value")
				' Only the total element count is compared, not the shape. A 4 by 16 array also
				' has 64 elements and passes. Array.Copy then copies in row-major order, so its
				' cell (1,0), the 17th element, lands at (2,0) here.
				If (Me.m_yFeldTab.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
				' Copies into the existing array instead of swapping the reference. An array a
				' caller fetched earlier from the getter stays the live one, and the caller's
				' source array stays separate from the record.
				Array.Copy(value, Me.m_yFeldTab, value.Length)
			End Set
		End Property

		''' <summary>
		''' Ruft die Aufteilung fuer f.Pg der Program- abschnitte im Handel ab
		''' </summary>
		Public Property yStulpMuster() As Byte(,)
			Get
				Return Me.m_yStulpMuster
			End Get
			Set(ByVal value As Byte(,))
				If (value Is Nothing) Then Throw New ArgumentNullException("value")
				' Uses the same count check and in-place copy as yFeldTab, so the same 64-element
				' rule applies.
				If (Me.m_yStulpMuster.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
				Array.Copy(value, Me.m_yStulpMuster, value.Length)
			End Set
		End Property

		''' <summary>
		''' Ruft die Kennzeichnung ob Teilung auf verschiedene Stulpe abChar(3, 7).
		''' Wenn True, dann nicht moeglich
		''' </summary>
		Public Property yStulpKz() As Byte(,)
			Get
				Return Me.m_yStulpKz
			End Get
			Set(ByVal value As Byte(,))
				If (value Is Nothing) Then Throw New ArgumentNullException("value")
				' An array of any other count, for example 8 by 4, throws before anything is
				' copied and leaves the current table unchanged.
				If (Me.m_yStulpKz.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
				Array.Copy(value, Me.m_yStulpKz, value.Length)
			End Set
		End Property

		''' <summary>
		''' Ruft die Bezeichnung des Codes 1 im Handel ab
		''' </summary>
		Public Property sBez() As String
			Get
				Return Me.m_sBez
			End Get
			Set(ByVal value As String)
				' Nothing is refused so that the field keeps a non-null value. An empty string is
				' accepted.
				If (value Is Nothing) Then Throw New ArgumentNullException("value")
				Me.m_sBez = value
			End Set
		End Property

		''' <summary>
		''' Ruft die Terminaldaten (History Buffer 1000 Bytes) ab
		''' </summary>
		Public Property sDaten() As String
			Get
				Return Me.m_sDaten
			End Get
			Set(ByVal value As String)
				If (value Is Nothing) Then Throw New ArgumentNullException("value")
				Me.m_sDaten = value
			End Set
		End Property

		''' <summary>
		''' Ruft die Elementkennzeichnung aus der Stückliste ab
		''' </summary>
		Public Property sElementKennung() As String
			Get
				Return Me.m_sElementKennung
			End Get
			Set(ByVal value As String)
				If (value Is Nothing) Then Throw New ArgumentNullException("value")
				Me.m_sElementKennung = value
			End Set
		End Property

		''' <summary>
		''' Erzeugt eine E kopie des Objekts
		''' </summary>
		Public Function Clone() As Thandeleinzeltyp Implements ISimpleCloneable(Of Thandeleinzeltyp).Clone
			' The new instance starts with its own zeroed tables and empty strings from the
			' constructor, and the assignments below overwrite them.
			Dim value As New Thandeleinzeltyp

			' Goes through the kbez setter, so the clone from FixedString.Clone is wrapped once
			' more in a new FixedString of the target's length 20.
			value.kbez = Me.kbez.Clone
			value.ptrPrtab = Me.ptrPrtab
			value.iPtrPrCon = Me.iPtrPrCon
			value.bNehmeAusTyp = Me.bNehmeAusTyp
			value.bMitBS2 = Me.bMitBS2
			value.iAnzEbene = Me.iAnzEbene
			value.iAnzRang = Me.iAnzRang
			' Copies into the table the new instance already owns. Both arrays are 8 by 8, so
			' every (row, column) cell keeps its position.
			Array.Copy(Me.yFeldTab, value.yFeldTab, Me.yFeldTab.Length)
			Array.Copy(Me.yStulpMuster, value.yStulpMuster, Me.yStulpMuster.Length)
			Array.Copy(Me.yStulpKz, value.yStulpKz, Me.yStulpKz.Length)
			' .NET strings are immutable, so the original and the copy can share the same string
			' instance without affecting each other.
			value.sBez = Me.sBez
			value.sDaten = Me.sDaten
			value.sElementKennung = Me.sElementKennung

			' The result shares no table with the original, so changing a cell in either one
			' leaves the other as it was.
			Return value
		End Function

	End Class

	''' <summary>
	''' Enthält die Daten zu einer Handelspreistabelle (entspricht dem bisherigen PIM2)
	''' </summary>
	Public NotInheritable Class Thandelpreistabelle
		Implements ISimpleCloneable(Of Thandelpreistabelle)

		''' <summary>
		''' Uses length 20, the same as kbez in Thandeleinzeltyp, and the setter below carries this
		''' length over to replacements.
		''' </summary>
		Private m_kbez As New FixedString(20)
		Private m_sBez As String = String.Empty

		''' <summary>
		''' Ruft die Preisbezeichnung ab
		''' </summary>
		Public Property kbez() As FixedString
			Get
				Return Me.m_kbez
			End Get
			Set(ByVal value As FixedString)
				If (value Is Nothing) Then Throw New ArgumentNullException("value")
				' Rebuilds the value with the field's own Length, as in the other records, so the
				' caller's object is not kept.
				Me.m_kbez = New FixedString(Me.m_kbez.Length, value)
			End Set
		End Property

		''' <summary>
		''' Ruft die Bezeichnung ab
		''' </summary>
		Public Property sBez() As String
			Get
				Return Me.m_sBez
			End Get
			Set(ByVal value As String)
				If (value Is Nothing) Then Throw New ArgumentNullException("value")
				Me.m_sBez = value
			End Set
		End Property

		''' <summary>
		''' Erzeugt eine E kopie des Objekts
		''' </summary>
		Public Function Clone() As Thandelpreistabelle Implements ISimpleCloneable(Of Thandelpreistabelle).Clone
			' No explicit constructor exists, so the new instance begins with the field
			' initialisers: a 20-length FixedString and an empty string.
			Dim value As New Thandelpreistabelle

			value.kbez = Me.kbez.Clone
			value.sBez = Me.sBez

			Return value
		End Function

	End Class

	''' <summary>
	''' Enthaelt die Daten zu einem Ersatzprofil (dtb.dtbptr)
	''' </summary>
	Public NotInheritable Class THSaufdinnen
		Implements ISimpleCloneable(Of THSaufdinnen)
		Implements ITransformable

		''' <summary>
		''' profnr, skizze and sPrgNr are fixed at lengths 11, 8 and 3. Together with the two
		''' Singles and the length-3 sKantForm, these six fields are the only data that SizeOf,
		''' Serialize and Deserialize handle, and in this order.
		''' </summary>
		Private m_profnr As New FixedString(11)
		Private m_skizze As New FixedString(8)
		Private m_sPrgNr As New FixedString(3)
		Private m_eZuBrHobel As Single
		Private m_eKoppl As Single
		Private m_sKantForm As New FixedString(3)

		''' <summary>
		''' Version des Typs
		''' </summary>
		Private Const s_Version As Integer = 1

		''' <summary>
		''' Initialisiert eine neue Instanz der THSaufdinnen-Klasse
		''' </summary>
		Public Sub New()
		End Sub

		''' <summary>
		''' Initialisiert eine neue Instanz der THSaufdinnen-Klasse auf basis einer serialisierten Form
		''' </summary>
		Public Sub New(ByVal transformation As Byte())
			' The field initialisers have already created the FixedStrings before Deserialize
			' runs, and the bytes are read over them. The input is expected in the layout that
			' Serialize produces.
			Me.Deserialize(transformation)
		End Sub

		''' <summary>
		''' Profilnummer
		''' </summary>
		Public Property profnr() As FixedString
			Get
				Return Me.m_profnr
			End Get
			Set(ByVal value As FixedString)
				If (value Is Nothing) Then Throw New ArgumentNullException("value")
				Me.m_profnr = New FixedString(Me.m_profnr.Length, value)
			End Set
		End Property

		''' <summary>
		''' Name der Profilskizze
		''' </summary>
		Public Property skizze() As FixedString
			Get
				Return Me.m_skizze
			End Get
			Set(ByVal value As FixedString)
				If (value Is Nothing) Then Throw New ArgumentNullException("value")
				Me.m_skizze = New FixedString(Me.m_skizze.Length, value)
			End Set
		End Property

		''' <summary>
		''' Programmnummer
		''' </summary>
		Public Property sPrgNr() As FixedString
			Get
				Return Me.m_sPrgNr
			End Get
			Set(ByVal value As FixedString)
				If (value Is Nothing) Then Throw New ArgumentNullException("value")
				Me.m_sPrgNr = New FixedString(Me.m_sPrgNr.Length, value)
			End Set
		End Property

		''' <summary>
		''' Zumasshobel
		''' </summary>
		Public Property eZuBrHobel() As Single
			Get
				Return Me.m_eZuBrHobel
			End Get
			Set(ByVal value As Single)
				Me.m_eZuBrHobel = value
			End Set
		End Property

		''' <summary>
		''' Koppelnut
		''' </summary>
		Public Property eKoppl() As Single
			Get
				Return Me.m_eKoppl
			End Get
			Set(ByVal value As Single)
				Me.m_eKoppl = value
			End Set
		End Property

		''' <summary>
		''' Kantformnummer
		''' </summary>
		Public Property sKantForm() As FixedString
			Get
				Return Me.m_sKantForm
			End Get
			Set(ByVal value As FixedString)
				If (value Is Nothing) Then Throw New ArgumentNullException("value")
				Me.m_sKantForm = New FixedString(Me.m_sKantForm.Length, value)
			End Set
		End Property

#Region "ITransformable Members"

		''' <summary>
		''' Ruft die Version der Implementierung ab
		''' </summary>
		Public ReadOnly Property Version() As Integer Implements ITransformable.Version
			Get
				' Returns the constant 1. Serialize does not write this number into the byte
				' array, so it is exposed only through this property.
				Return THSaufdinnen.s_Version
			End Get
		End Property

		''' <summary>
		''' Füllt das Objekt mit den Daten der serialisierten Form
		''' </summary>
		Public Sub Deserialize(ByVal transformation As Byte()) Implements ITransformable.Deserialize
			' Wraps the given bytes in an ArchiveStream, which the calls below read from front to
			' back.
			Dim buffer As New Telbetra.Framework.IO.ArchiveStream(transformation)

			Try
				' The read order must match the write order in Serialize: profnr, skizze, sPrgNr,
				' eZuBrHobel, eKoppl, sKantForm. If the two sides differ, every later field is
				' read from the wrong offset.
				Utility.Deserialize(buffer, Me.profnr)
				Utility.Deserialize(buffer, Me.skizze)
				Utility.Deserialize(buffer, Me.sPrgNr)
				' The Single fields use the generic overload with the type given explicitly,
				' unlike the FixedString fields above.
				Utility.Deserialize(Of Single)(buffer, Me.eZuBrHobel)
				Utility.Deserialize(Of Single)(buffer, Me.eKoppl)
				Utility.Deserialize(buffer, Me.sKantForm)
			Finally
				' Runs even when a read throws. In that case the fields read before the failure
				' already hold their new values, and the later ones keep their old values.
				buffer.Flush()
				buffer.Close()
			End Try
		End Sub

		''' <summary>
		''' Erzeugt eine Kopie des Objekts
		''' </summary>
		Public Function Clone() As THSaufdinnen Implements ISimpleCloneable(Of THSaufdinnen).Clone
			' Builds the copy through the setters, so each fixed string is cloned and then
			' rewrapped at the target's own length.
			Dim value As New THSaufdinnen

			value.profnr = Me.profnr.Clone
			value.skizze = Me.skizze.Clone
			value.sPrgNr = Me.sPrgNr.Clone
			value.eZuBrHobel = Me.eZuBrHobel
			value.eKoppl = Me.eKoppl
			value.sKantForm = Me.sKantForm.Clone

			Return value
		End Function

		''' <summary>
		''' Ruft die Größe zurück, die erforderlich wäre, um das Objekt zu serialisieren
		''' </summary>
		Public Function SizeOf() As Integer Implements ITransformable.SizeOf
			' Adds up the serialized size of each field in the same order that Serialize writes
			' them. The leading 0 only lets every term sit on its own continued line. Serialize
			' uses this total as the initial size of its buffer.
			Return 0 + _
				Utility.SizeOf(Me.profnr) + _
				Utility.SizeOf(Me.skizze) + _
				Utility.SizeOf(Me.sPrgNr) + _
				Utility.SizeOf(Of Single)(Me.eZuBrHobel) + _
				Utility.SizeOf(Of Single)(Me.eKoppl) + _
				Utility.SizeOf(Me.sKantForm)
		End Function

		''' <summary>
		''' Serialisiert das Objekt in binärer Form
		''' </summary>
		Public Function Serialize() As Byte() Implements ITransformable.Serialize
			' The buffer is created with room for the number of bytes SizeOf reports, so the
			' writes below are expected to fill it exactly.
			Dim buffer As New Telbetra.Framework.IO.ArchiveStream(Me.SizeOf)
			' Stays Nothing until ToArray succeeds. If a write throws, the exception leaves after
			' the Finally block and this method returns nothing.
			Dim value As Byte() = Nothing

			Try
				' Each field is turned into bytes by Utility.Serialize and appended. The sequence
				' here defines the byte layout that Deserialize reads back.
				buffer.WriteBytes(Utility.Serialize(Me.profnr))
				buffer.WriteBytes(Utility.Serialize(Me.skizze))
				buffer.WriteBytes(Utility.Serialize(Me.sPrgNr))
				buffer.WriteBytes(Utility.Serialize(Of Single)(Me.eZuBrHobel))
				buffer.WriteBytes(Utility.Serialize(Of Single)(Me.eKoppl))
				buffer.WriteBytes(Utility.Serialize(Me.sKantForm))

				' The bytes are taken before the Finally block closes the stream.
				value = buffer.ToArray
			Finally
				buffer.Flush()
				buffer.Close()
			End Try

			Return value
		End Function

#End Region

	End Class

	''' <summary>
	''' Record with two flags, a number of Short values, an 11-character profile number, a
	''' 30-character description, a two-element width range, four thicknesses and two print texts.
	''' It has a Clone method but no byte form.
	''' </summary>
	Public NotInheritable Class THSaufdquer
		Implements ISimpleCloneable(Of THSaufdquer)

		Private m_bDickeBearbeitbar As Boolean
		Private m_bBasisProfil As Boolean

		Private m_profnr As New FixedString(11)
		Private m_sBez As New FixedString(30)
		Private m_iPtr As Short
		Private m_aptr As Short
		Private m_iZptr As Short
		Private m_iZanz As Short
		Private m_iBrCheck As Short
		''' <summary>
		''' Bounds 1 give two elements. According to the property summary, index 0 is the minimum
		''' width and index 1 the maximum.
		''' </summary>
		Private m_eBrMinMax(1) As Single
		Private m_eZuBrZus As Single
		''' <summary>
		''' Bounds 3 give four thickness values, and the eDicke setter accepts only four-element
		''' arrays.
		''' </summary>
		Private m_eDicke(3) As Single

		''' <summary>
		''' Two strings, each set to an empty string by the constructor.
		''' </summary>
		Private m_sDruckText(1) As String

		''' <summary>
		''' Initialisiert eine neue Instanz der THSaufdquer-Klasse
		''' </summary>
		Public Sub New()
			' Single arrays already start at 0.0. A String array does not, so without the third
			' call both elements of sDruckText would start as Nothing.
			Utility.Initialize(Of Single)(Me.eBrMinMax, 0.0F)
			Utility.Initialize(Of Single)(Me.eDicke, 0.0F)
			Utility.Initialize(Of String)(Me.sDruckText, String.Empty)
		End Sub

		Public Property bDickeBearbeitbar() As Boolean
			Get
				Return Me.m_bDickeBearbeitbar
			End Get
			Set(ByVal value As Boolean)
				Me.m_bDickeBearbeitbar = value
			End Set
		End Property

		Public Property bBasisProfil() As Boolean
			Get
				Return Me.m_bBasisProfil
			End Get
			Set(ByVal value As Boolean)
				Me.m_bBasisProfil = value
			End Set
		End Property

		''' <summary>
		''' Profilnummer
		''' </summary>
		Public Property profnr() As FixedString
			Get
				Return Me.m_profnr
			End Get
			Set(ByVal value As FixedString)
				If (value Is Nothing) Then Throw New ArgumentNullException("value")
				' Keeps the declared length of 11 by rebuilding the value from the caller's
				' FixedString.
				Me.m_profnr = New FixedString(Me.m_profnr.Length, value)
			End Set
		End Property

		''' <summary>
		''' Bezeichnung
		''' </summary>
		Public Property sBez() As FixedString
			Get
				Return Me.m_sBez
			End Get
			Set(ByVal value As FixedString)
				If (value Is Nothing) Then Throw New ArgumentNullException("value")
				' The description is rebuilt at length 30, so its size does not depend on the
				' length of the value passed in.
				Me.m_sBez = New FixedString(Me.m_sBez.Length, value)
			End Set
		End Property

		Public Property iPtr() As Short
			Get
				Return Me.m_iPtr
			End Get
			Set(ByVal value As Short)
				Me.m_iPtr = value
			End Set
		End Property

		Public Property aptr() As Short
			Get
				Return Me.m_aptr
			End Get
			Set(ByVal value As Short)
				Me.m_aptr = value
			End Set
		End Property

		Public Property iZptr() As Short
			Get
				Return Me.m_iZptr
			End Get
			Set(ByVal value As Short)
				Me.m_iZptr = value
			End Set
		End Property

		Public Property iZanz() As Short
			Get
				Return Me.m_iZanz
			End Get
			Set(ByVal value As Short)
				Me.m_iZanz = value
			End Set
		End Property

		''' <summary>
		''' Breitenpruefung
		''' </summary>
		Public Property iBrCheck() As Short
			Get
				Return Me.m_iBrCheck
			End Get
			Set(ByVal value As Short)
				Me.m_iBrCheck = value
			End Set
		End Property

		''' <summary>
		''' Brettbreite minimal und maximal.  ***  Im Handel nur auf unbearbeitbare Bretter anwenden  ***
		''' </summary>
		Public Property eBrMinMax() As Single()
			Get
				Return Me.m_eBrMinMax
			End Get
			Set(ByVal value As Single())
				If (value Is Nothing) Then Throw New ArgumentNullException("value")
				' Any other length, for example three elements, throws ArgumentOutOfRangeException
				' before copying, so the current two values stay unchanged.
				If (Me.m_eBrMinMax.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
				Array.Copy(value, Me.m_eBrMinMax, value.Length)
			End Set
		End Property

		''' <summary>
		''' Zuschlag fuer min.Blindbreite bis zu 3 / m : bedeutet bis zu 3 mm
		''' </summary>
		Public Property eZuBrZus() As Single
			Get
				Return Me.m_eZuBrZus
			End Get
			Set(ByVal value As Single)
				Me.m_eZuBrZus = value
			End Set
		End Property

		Public Property eDicke() As Single()
			Get
				Return Me.m_eDicke
			End Get
			Set(ByVal value As Single())
				If (value Is Nothing) Then Throw New ArgumentNullException("value")
				' Needs exactly four elements. The copy goes into the existing array, so a
				' reference fetched earlier from the getter still sees the new values.
				If (Me.m_eDicke.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
				Array.Copy(value, Me.m_eDicke, value.Length)
			End Set
		End Property

		''' <summary>
		''' Revdateityp Druckerkopftext
		''' </summary>
		Public Property sDruckText() As String()
			Get
				Return Me.m_sDruckText
			End Get
			Set(ByVal value As String())
				If (value Is Nothing) Then Throw New ArgumentNullException("value")
				' The array itself must have two elements, but its elements are copied as given. A
				' two-element array that holds Nothing is accepted.
				If (Me.m_sDruckText.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
				Array.Copy(value, Me.m_sDruckText, value.Length)
			End Set
		End Property

		''' <summary>
		''' Erzeugt eine Kopie des Objekts
		''' </summary>
		Public Function Clone() As THSaufdquer Implements ISimpleCloneable(Of THSaufdquer).Clone
			' The constructor first gives the copy its own zeroed arrays and empty print texts,
			' and the assignments below then overwrite them.
			Dim value As New THSaufdquer

			value.bDickeBearbeitbar = Me.bDickeBearbeitbar
			value.bBasisProfil = Me.bBasisProfil
			value.profnr = Me.profnr.Clone
			value.sBez = Me.sBez.Clone
			value.iPtr = Me.iPtr
			value.aptr = Me.aptr
			value.iZptr = Me.iZptr
			value.iZanz = Me.iZanz
			value.iBrCheck = Me.iBrCheck
			' Copies into the new instance's own arrays, so changing the copy's widths or
			' thicknesses does not touch the original.
			Array.Copy(Me.eBrMinMax, value.eBrMinMax, Me.eBrMinMax.Length)
			value.eZuBrZus = Me.eZuBrZus
			Array.Copy(Me.eDicke, value.eDicke, Me.eDicke.Length)
			' The print texts go through Utility.Clone into the target's existing two-element
			' array, not through the sDruckText setter.
			Utility.Clone(Me.sDruckText, value.sDruckText)

			Return value
		End Function

	End Class

	''' <summary>
	''' Record with an 11-character profile number, a 30-character description, a drawing name, a
	''' program number, five groove/rebate definitions, six Single values, an article price and a
	''' 20-character article name. Like the other records it can be cloned but not serialized.
	''' </summary>
	Public NotInheritable Class THSbldaussen
		Implements ISimpleCloneable(Of THSbldaussen)

		Private m_profnr As New FixedString(11)
		Private m_sBez As New FixedString(30)
		Private m_skizze As New FixedString(8)
		Private m_sPrgNr As New FixedString(3)
		Private m_eZuBrHobel As Single
		Private m_zakurz As Single
		Private m_iAnzNF As Short
		Private m_iPtrNF As Short
		''' <summary>
		''' Bounds 4 give five definitions, and the tNutFalz setter accepts only arrays of exactly
		''' five.
		''' </summary>
		Private m_tNutFalz(4) As TNutFalzDefinition
		''' <summary>
		''' Bounds 5 give six Single values, which the constructor fills with 0.0.
		''' </summary>
		Private m_fbwerte(5) As Single
		Private m_sKantForm As New FixedString(3)

		Private m_eArtikelPreis As Single
		''' <summary>
		''' Fixed at 20 characters. Its setter rebuilds each new value at that length.
		''' </summary>
		Private m_sArtikel As New FixedString(20)

		Private m_sDruckText(1) As String

		''' <summary>
		''' Initialisiert eine neue Instanz der THSbldaussen-Klasse
		''' </summary>
		Public Sub New()
			' Called with no fill value, unlike the Single and String arrays after it.
			Utility.Initialize(Of TNutFalzDefinition)(Me.tNutFalz)
			Utility.Initialize(Of Single)(Me.fbwerte, 0.0F)
			Utility.Initialize(Of String)(Me.sDruckText, String.Empty)
		End Sub

		''' <summary>
		''' Profilnummer
		''' </summary>
		Public Property profnr() As FixedString
			Get
				Return Me.m_profnr
			End Get
			Set(ByVal value As FixedString)
				If (value Is Nothing) Then Throw New ArgumentNullException("value")
				Me.m_profnr = New FixedString(Me.m_profnr.Length, value)
			End Set
		End Property

		''' <summary>
		''' Bezeichnung
		''' </summary>
		Public Property sBez() As FixedString
			Get
				Return Me.m_sBez
			End Get
			Set(ByVal value As FixedString)
				If (value Is Nothing) Then Throw New ArgumentNullException("value")
				Me.m_sBez = New FixedString(Me.m_sBez.Length, value)
			End Set
		End Property

		''' <summary>
		''' Skizzen-Nr.
		''' </summary>
		Public Property skizze() As FixedString
			Get
				Return Me.m_skizze
			End Get
			Set(ByVal value As FixedString)
				If (value Is Nothing) Then Throw New ArgumentNullException("value")
				Me.m_skizze = New FixedString(Me.m_skizze.Length, value)
			End Set
		End Property

		''' <summary>
		''' Programm-Nr.
		''' </summary>
		Public Property sPrgNr() As FixedString
			Get
				Return Me.m_sPrgNr
			End Get
			Set(ByVal value As FixedString)
				If (value Is Nothing) Then Throw New ArgumentNullException("value")
				Me.m_sPrgNr = New FixedString(Me.m_sPrgNr.Length, value)
			End Set
		End Property

		Public Property eZuBrHobel() As Single
			Get
				Return Me.m_eZuBrHobel
			End Get
			Set(ByVal value As Single)
				Me.m_eZuBrHobel = value
			End Set
		End Property

		''' <summary>
		''' kurz+blieb
		''' </summary>
		Public Property zakurz() As Single
			Get
				Return Me.m_zakurz
			End Get
			Set(ByVal value As Single)
				Me.m_zakurz = value
			End Set
		End Property

		''' <summary>
		''' Anzahl der Nuten bzw. Falze
		''' </summary>
		Public Property iAnzNF() As Short
			Get
				Return Me.m_iAnzNF
			End Get
			Set(ByVal value As Short)
				Me.m_iAnzNF = value
			End Set
		End Property

		Public Property iPtrNF() As Short
			Get
				Return Me.m_iPtrNF
			End Get
			Set(ByVal value As Short)
				Me.m_iPtrNF = value
			End Set
		End Property

		''' <summary>
		''' Nuten/Falze definitionen
		''' </summary>
		Public Property tNutFalz() As TNutFalzDefinition()
			Get
				Return Me.m_tNutFalz
			End Get
			Set(ByVal value As TNutFalzDefinition())
				If (value Is Nothing) Then Throw New ArgumentNullException("value")
				' The count must be exactly five. Fewer or more elements throw, and the stored
				' definitions stay as they were.
				If (Me.m_tNutFalz.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
				Array.Copy(value, Me.m_tNutFalz, value.Length)
			End Set
		End Property

		''' <summary>
		''' Bohrwerkzeuge
		''' </summary>
		Public Property fbwerte() As Single()
			Get
				Return Me.m_fbwerte
			End Get
			Set(ByVal value As Single())
				If (value Is Nothing) Then Throw New ArgumentNullException("value")
				If (Me.m_fbwerte.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
				' Copies the six values into the existing array, so the caller's array stays
				' separate from the record.
				Array.Copy(value, Me.m_fbwerte, value.Length)
			End Set
		End Property

		''' <summary>
		''' Kantformnummer
		''' </summary>
		Public Property sKantForm() As FixedString
			Get
				Return Me.m_sKantForm
			End Get
			Set(ByVal value As FixedString)
				If (value Is Nothing) Then Throw New ArgumentNullException("value")
				Me.m_sKantForm = New FixedString(Me.m_sKantForm.Length, value)
			End Set
		End Property

		''' <summary>
		''' Preis pro Artikel
		''' </summary>
		Public Property eArtikelPreis() As Single
			Get
				Return Me.m_eArtikelPreis
			End Get
			Set(ByVal value As Single)
				Me.m_eArtikelPreis = value
			End Set
		End Property

		''' <summary>
		''' Produktname
		''' </summary>
		Public Property sArtikel() As FixedString
			Get
				Return Me.m_sArtikel
			End Get
			Set(ByVal value As FixedString)
				If (value Is Nothing) Then Throw New ArgumentNullException("value")
				' Rebuilt at the field's own length of 20, as the other FixedString setters do.
				Me.m_sArtikel = New FixedString(Me.m_sArtikel.Length, value)
			End Set
		End Property

		''' <summary>
		''' Revdate-Druckerkopftext
		''' </summary>
		Public Property sDruckText() As String()
			Get
				Return Me.m_sDruckText
			End Get
			Set(ByVal value As String())
				If (value Is Nothing) Then Throw New ArgumentNullException("value")
				If (Me.m_sDruckText.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
				Array.Copy(value, Me.m_sDruckText, value.Length)
			End Set
		End Property

		''' <summary>
		''' Erzeugt eine Kopie des Objekts
		''' </summary>
		Public Function Clone() As THSbldaussen Implements ISimpleCloneable(Of THSbldaussen).Clone
			' The new instance begins with the constructor's own arrays, and the copies below fill
			' them.
			Dim value As New THSbldaussen

			value.profnr = Me.profnr.Clone
			value.sBez = Me.sBez.Clone
			value.skizze = Me.skizze.Clone
			value.sPrgNr = Me.sPrgNr.Clone
			value.eZuBrHobel = Me.eZuBrHobel
			value.zakurz = Me.zakurz
			value.iAnzNF = Me.iAnzNF
			value.iPtrNF = Me.iPtrNF
			' The definitions are copied with Utility.Clone, while the Single array on the next
			' line uses a plain Array.Copy of its values.
			Utility.Clone(Of TNutFalzDefinition)(Me.tNutFalz, value.tNutFalz)
			Array.Copy(Me.fbwerte, value.fbwerte, Me.fbwerte.Length)
			value.sKantForm = Me.sKantForm.Clone
			value.eArtikelPreis = Me.eArtikelPreis
			value.sArtikel = Me.sArtikel.Clone
			' The print texts are copied into the target's own two-element array.
			Utility.Clone(Me.sDruckText, value.sDruckText)

			' Apart from immutable strings, the result shares no array or FixedString with the
			' original.
			Return value
		End Function

	End Class

	''' <summary>
	''' Enthaelt die Daten zu einem Ersatzprofil (dtb.dtbptr)
	''' </summary>
	Public NotInheritable Class THSbldinnen
		Implements ISimpleCloneable(Of THSbldinnen)

		''' <summary>
		''' There is no initialiser, so until it is set this Char holds ChrW(0).
		''' </summary>
		Private m_kz As Char
		Private m_profnr As New FixedString(11)
		Private m_sBez As New FixedString(30)
		Private m_skizze As New FixedString(8)
		Private m_sPrgNr As New FixedString(3)
		Private m_eZuBrHobel As Single
		Private m_sFalz As Single
		Private m_eGlas As Single
		Private m_eglasf As Single
		Private m_eglasl As Single
		Private m_eglasd As Single
		Private m_eKorrAlu As Single
		Private m_vptr As Short
		Private m_iAnzGd As Short
		Private m_iStartGd As Short
		Private m_sKantForm As New FixedString(3)
		''' <summary>
		''' This is the only plain String field in the record. It starts empty, and its setter
		''' refuses Nothing.
		''' </summary>
		Private m_sVglTab As String = String.Empty

		''' <summary>
		''' Ruft der Satzkennzeichen (kz=K) ab
		''' </summary>
		Public Property kz() As Char
			Get
				Return Me.m_kz
			End Get
			Set(ByVal value As Char)
				Me.m_kz = value
			End Set
		End Property

		''' <summary>
		''' Profilnummer
		''' </summary>
		Public Property profnr() As FixedString
			Get
				Return Me.m_profnr
			End Get
			Set(ByVal value As FixedString)
				If (value Is Nothing) Then Throw New ArgumentNullException("value")
				Me.m_profnr = New FixedString(Me.m_profnr.Length, value)
			End Set
		End Property

		''' <summary>
		''' Bezeichnung
		''' </summary>
		Public Property sBez() As FixedString
			Get
				Return Me.m_sBez
			End Get
			Set(ByVal value As FixedString)
				If (value Is Nothing) Then Throw New ArgumentNullException("value")
				Me.m_sBez = New FixedString(Me.m_sBez.Length, value)
			End Set
		End Property

		''' <summary>
		''' Ruft die Skizzen-Nr. ab
		''' </summary>
		Public Property skizze() As FixedString
			Get
				Return Me.m_skizze
			End Get
			Set(ByVal value As FixedString)
				If (value Is Nothing) Then Throw New ArgumentNullException("value")
				Me.m_skizze = New FixedString(Me.m_skizze.Length, value)
			End Set
		End Property

		''' <summary>
		''' Ruft die Programm-Nr. ab
		''' </summary>
		Public Property sPrgNr() As FixedString
			Get
				Return Me.m_sPrgNr
			End Get
			Set(ByVal value As FixedString)
				If (value Is Nothing) Then Throw New ArgumentNullException("value")
				Me.m_sPrgNr = New FixedString(Me.m_sPrgNr.Length, value)
			End Set
		End Property

		''' <summary>
		''' Ruft das Zumasshobel ab
		''' </summary>
		Public Property eZuBrHobel() As Single
			Get
				Return Me.m_eZuBrHobel
			End Get
			Set(ByVal value As Single)
				Me.m_eZuBrHobel = value
			End Set
		End Property

		''' <summary>
		''' Ruft die Falztiefe ab
		''' </summary>
		Public Property sFalz() As Single
			Get
				Return Me.m_sFalz
			End Get
			Set(ByVal value As Single)
				' The value is stored as a Single, so it can hold fractions.
				Me.m_sFalz = value
			End Set
		End Property

		''' <summary>
		''' Ruft die Glasnuttiefe ab
		''' </summary>
		Public Property eGlas() As Single
			Get
				Return Me.m_eGlas
			End Get
			Set(ByVal value As Single)
				Me.m_eGlas = value
			End Set
		End Property

		''' <summary>
		''' Flügelglas min. Nuttiefe
		''' </summary>
		Public Property eglasf() As Single
			Get
				Return Me.m_eglasf
			End Get
			Set(ByVal value As Single)
				Me.m_eglasf = value
			End Set
		End Property

		''' <summary>
		''' Leistenglas min. Nuttiefe
		''' </summary>
		Public Property eglasl() As Single
			Get
				Return Me.m_eglasl
			End Get
			Set(ByVal value As Single)
				Me.m_eglasl = value
			End Set
		End Property

		''' <summary>
		''' Doppelsteg min. Nuttiefe
		''' </summary>
		Public Property eglasd() As Single
			Get
				Return Me.m_eglasd
			End Get
			Set(ByVal value As Single)
				Me.m_eglasd = value
			End Set
		End Property

		''' <summary>
		''' Korrekturwert Alu
		''' </summary>
		Public Property eKorrALu() As Single
			Get
				Return Me.m_eKorrAlu
			End Get
			Set(ByVal value As Single)
				Me.m_eKorrAlu = value
			End Set
		End Property

		''' <summary>
		''' Ruft den Zeiger der Zukauf/Pauschalberechnung ab
		''' </summary>
		Public Property vptr() As Short
			Get
				Return Me.m_vptr
			End Get
			Set(ByVal value As Short)
				Me.m_vptr = value
			End Set
		End Property

		''' <summary>
		''' Ruft die Anzahl der unterschiedlichen Gutdicken je Profil ab
		''' </summary>
		Public Property iAnzGd() As Short
			Get
				Return Me.m_iAnzGd
			End Get
			Set(ByVal value As Short)
				Me.m_iAnzGd = value
			End Set
		End Property

		''' <summary>
		''' Ruft den Startindex der Gutdicken in gd[6] ab
		''' </summary>
		Public Property iStartGd() As Short
			Get
				Return Me.m_iStartGd
			End Get
			Set(ByVal value As Short)
				' Stored as given. No range check ties it to iAnzGd or to any table size.
				Me.m_iStartGd = value
			End Set
		End Property

		''' <summary>
		''' Ruft die Kantformnummer ab
		''' </summary>
		Public Property sKantForm() As FixedString
			Get
				Return Me.m_sKantForm
			End Get
			Set(ByVal value As FixedString)
				If (value Is Nothing) Then Throw New ArgumentNullException("value")
				Me.m_sKantForm = New FixedString(Me.m_sKantForm.Length, value)
			End Set
		End Property

		Public Property sVglTab() As String
			Get
				Return Me.m_sVglTab
			End Get
			Set(ByVal value As String)
				If (value Is Nothing) Then Throw New ArgumentNullException("value")
				Me.m_sVglTab = value
			End Set
		End Property

		''' <summary>
		''' Erzeugt eine Kopie des Objekts
		''' </summary>
		Public Function Clone() As THSbldinnen Implements ISimpleCloneable(Of THSbldinnen).Clone
			' No explicit constructor exists, so the copy begins from the field initialisers
			' before the values below are assigned.
			Dim value As New THSbldinnen

			value.kz = Me.kz
			' Each FixedString is cloned and then rewrapped by the setter at the lengths 11, 30, 8
			' and 3 declared above.
			value.profnr = Me.profnr.Clone
			value.sBez = Me.sBez.Clone
			value.skizze = Me.skizze.Clone
			value.sPrgNr = Me.sPrgNr.Clone
			value.eZuBrHobel = Me.eZuBrHobel
			value.sFalz = Me.sFalz
			value.eGlas = Me.eGlas
			value.eglasf = Me.eglasf
			value.eglasl = Me.eglasl
			value.eglasd = Me.eglasd
			value.eKorrALu = Me.eKorrALu
			value.vptr = Me.vptr
			value.iAnzGd = Me.iAnzGd
			value.iStartGd = Me.iStartGd
			value.sKantForm = Me.sKantForm.Clone
			' Strings are immutable, so handing the same instance to the copy keeps the two
			' records independent.
			value.sVglTab = Me.sVglTab

			Return value
		End Function

	End Class

	''' <summary>
	''' Record with two flags, several Short values, an 11-character profile number, a 30-character
	''' description, a two-element width range, four thicknesses, one extra Single and two print
	''' texts. It is copied through Clone and has no byte form.
	''' </summary>
	Public NotInheritable Class THSbldquer
		Implements ISimpleCloneable(Of THSbldquer)

		Private m_bDickeBearbeitbar As Boolean
		Private m_bBasisProfil As Boolean
		Private m_iKenn As Short
		Private m_iZulFuellVar As Short
		Private m_iZptr As Short
		Private m_iZanz As Short

		Private m_profnr As New FixedString(11)
		Private m_sBez As New FixedString(30)
		Private m_iBrCheck As Short
		''' <summary>
		''' Two elements: index 0 is the minimum width and index 1 the maximum, as the property
		''' summary describes.
		''' </summary>
		Private m_eBrMinMax(1) As Single
		Private m_eZuBrZus As Single
		''' <summary>
		''' Four thickness values. The eDicke setter refuses any array of another length.
		''' </summary>
		Private m_eDicke(3) As Single
		Private m_eAbzugFG As Single

		''' <summary>
		''' Two print texts. The constructor gives each one an empty string.
		''' </summary>
		Private m_sDruckText(1) As String

		''' <summary>
		''' Initialisiert eine neue Instanz einer THSbldquer-Klasse
		''' </summary>
		Public Sub New()
			' Single arrays already start at 0.0. The String fill in the third call is what keeps
			' sDruckText from starting as two Nothing elements.
			Utility.Initialize(Of Single)(Me.eBrMinMax, 0.0F)
			Utility.Initialize(Of Single)(Me.eDicke, 0.0F)
			Utility.Initialize(Of String)(Me.sDruckText, String.Empty)
		End Sub

		Public Property bDickeBearbeitbar() As Boolean
			Get
				Return Me.m_bDickeBearbeitbar
			End Get
			Set(ByVal value As Boolean)
				Me.m_bDickeBearbeitbar = value
			End Set
		End Property

		Public Property bBasisProfil() As Boolean
			Get
				Return Me.m_bBasisProfil
			End Get
			Set(ByVal value As Boolean)
				Me.m_bBasisProfil = value
			End Set
		End Property

		''' <summary>
		''' Füllvariante Kennzeichen fuer C-Program
		''' </summary>
		Public Property iKenn() As Short
			Get
				Return Me.m_iKenn
			End Get
			Set(ByVal value As Short)
				Me.m_iKenn = value
			End Set
		End Property

		Public Property iZulFuellVar() As Short
			Get
				Return Me.m_iZulFuellVar
			End Get
			Set(ByVal value As Short)
				Me.m_iZulFuellVar = value
			End Set
		End Property

		Public Property iZptr() As Short
			Get
				Return Me.m_iZptr
			End Get
			Set(ByVal value As Short)
				Me.m_iZptr = value
			End Set
		End Property

		Public Property iZanz() As Short
			Get
				Return Me.m_iZanz
			End Get
			Set(ByVal value As Short)
				Me.m_iZanz = value
			End Set
		End Property

		''' <summary>
		''' Profilnummer
		''' </summary>
		Public Property profnr() As FixedString
			Get
				Return Me.m_profnr
			End Get
			Set(ByVal value As FixedString)
				If (value Is Nothing) Then Throw New ArgumentNullException("value")
				' Keeps the declared length of 11 by building a fresh FixedString from the
				' caller's value.
				Me.m_profnr = New FixedString(Me.m_profnr.Length, value)
			End Set
		End Property

		Public Property sBez() As FixedString
			Get
				Return Me.m_sBez
			End Get
			Set(ByVal value As FixedString)
				If (value Is Nothing) Then Throw New ArgumentNullException("value")
				Me.m_sBez = New FixedString(Me.m_sBez.Length, value)
			End Set
		End Property

		''' <summary>
		''' Breitenpruefung
		''' </summary>
		Public Property iBrCheck() As Short
			Get
				Return Me.m_iBrCheck
			End Get
			Set(ByVal value As Short)
				Me.m_iBrCheck = value
			End Set
		End Property

		''' <summary>
		''' Brettbreite minimal und maximal  *** nur auf unbearbeitbare Bretter anwenden
		''' </summary>
		Public Property eBrMinMax() As Single()
			Get
				Return Me.m_eBrMinMax
			End Get
			Set(ByVal value As Single())
				If (value Is Nothing) Then Throw New ArgumentNullException("value")
				' A mismatch, for example a one-element array, throws before Array.Copy runs, so
				' the stored minimum and maximum are kept.
				If (Me.m_eBrMinMax.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
				Array.Copy(value, Me.m_eBrMinMax, value.Length)
			End Set
		End Property

		''' <summary>
		''' Zuschlag fuer min.Blindbreite bis zu 3/m : bedeutet bis zu 3 mm
		''' </summary>
		Public Property eZuBrZus() As Single
			Get
				Return Me.m_eZuBrZus
			End Get
			Set(ByVal value As Single)
				Me.m_eZuBrZus = value
			End Set
		End Property

		''' <summary>
		''' Profildicken
		''' </summary>
		Public Property eDicke() As Single()
			Get
				Return Me.m_eDicke
			End Get
			Set(ByVal value As Single())
				If (value Is Nothing) Then Throw New ArgumentNullException("value")
				' Copies in place, so a reference taken earlier from the getter still sees the new
				' thicknesses.
				If (Me.m_eDicke.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
				Array.Copy(value, Me.m_eDicke, value.Length)
			End Set
		End Property

		''' <summary>
		''' Abzug FG-Beilage   (Im Handel auf Breite bezogen πband 1 nur en Wert)
		''' </summary>
		Public Property eAbzugFG() As Single
			Get
				Return Me.m_eAbzugFG
			End Get
			Set(ByVal value As Single)
				Me.m_eAbzugFG = value
			End Set
		End Property

		''' <summary>
		''' Druckerkopftext
		''' </summary>
		Public Property sDruckText() As String()
			Get
				Return Me.m_sDruckText
			End Get
			Set(ByVal value As String())
				If (value Is Nothing) Then Throw New ArgumentNullException("value")
				' Only the array length of two is checked. Its elements, including any Nothing,
				' are copied as given.
				If (Me.m_sDruckText.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
				Array.Copy(value, Me.m_sDruckText, value.Length)
			End Set
		End Property

		''' <summary>
		''' Erzeugt eine Kopie des Objekts
		''' </summary>
		Public Function Clone() As THSbldquer Implements ISimpleCloneable(Of THSbldquer).Clone
			' The copy gets its own arrays from the constructor, and the values below are then
			' written into them.
			Dim value As New THSbldquer

			value.bDickeBearbeitbar = Me.bDickeBearbeitbar
			value.bBasisProfil = Me.bBasisProfil
			value.iKenn = Me.iKenn
			value.iZulFuellVar = Me.iZulFuellVar
			value.iZptr = Me.iZptr
			value.iZanz = Me.iZanz
			value.profnr = Me.profnr.Clone
			value.sBez = Me.sBez.Clone
			value.iBrCheck = Me.iBrCheck
			' Copies the two width values into the copy's own array, so later edits on either
			' record stay separate.
			Array.Copy(Me.eBrMinMax, value.eBrMinMax, Me.eBrMinMax.Length)
			value.eZuBrZus = Me.eZuBrZus
			Array.Copy(Me.eDicke, value.eDicke, Me.eDicke.Length)
			value.eAbzugFG = Me.eAbzugFG
			' The print texts go through Utility.Clone into the target's existing array, as in
			' THSaufdquer.
			Utility.Clone(Me.sDruckText, value.sDruckText)

			' The result holds the same values as the original but shares none of its arrays or
			' FixedStrings.
			Return value
		End Function

	End Class

End Namespace
