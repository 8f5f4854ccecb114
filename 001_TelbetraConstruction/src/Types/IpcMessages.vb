' Plain record classes holding counters, index entries and info blocks. Each class keeps its
' values in private fields behind properties and offers a Clone method. Clone builds a new
' instance and copies every value across: value types and strings are assigned directly, and
' arrays are copied with Array.Copy into the new instance's own arrays, except tGehr, which goes
' through Utility.Clone. Array-valued properties have fixed lengths set by their field
' initializers, and their setters copy into those arrays instead of replacing them.
' IndexanliegendeFelder and InfoAufdAnschluss can also be written to and read from byte arrays
' through ArchiveStream, with SizeOf, Serialize and Deserialize walking the same fields in the
' same order.
Imports Telbetra.Framework
Imports Telbetra.Framework.IO
Imports Telbetra.Construction.Text

Namespace Types

    ''' <summary>
    ''' Max. Anzahl der Felder in der EH2: {(Anz * 9) + 1} mal
    ''' + Max. Anzahl der Felder in der EH3: {(Anz * 9) + 1} mal
    ''' + Max. Anzahl der Horizontalrichtungen (EH9 iAnz(1)) mal
    ''' + Max. Anzahl der Vertikalrichtungen (EH9 iAnz(2)) mal
    ''' </summary>
    Public NotInheritable Class ImportSprossenEingabe
        Implements ISimpleCloneable(Of ImportSprossenEingabe)

        ''' <summary>
        ''' iEingabeNr and iStufe are plain Shorts with no range checks, so any value from -32768 to
        ''' 32767 is stored as given.
        ''' </summary>
        Private m_iEingabeNr As Short
        Private m_iStufe As Short
        ''' <summary>
        ''' New Short(2 - 1) {} declares an upper bound of 1, so iVarNr has exactly two elements, at
        ''' indices 0 and 1. The setter later insists on this length.
        ''' </summary>
        Private m_iVarNr() As Short = New Short(2 - 1) {}
        ''' <summary>
        ''' Upper bound 2 gives three elements, indices 0 to 2. This length stays fixed for the life
        ''' of the instance because the setter copies into this array rather than replacing it.
        ''' </summary>
        Private m_iTypNr() As Short = New Short(3 - 1) {}
        ''' <summary>
        ''' Both string fields start as empty strings, so the non-null rule that the sFeldNr and
        ''' sSeiten setters enforce already holds before any assignment.
        ''' </summary>
        Private m_sFeldNr As String = String.Empty
        Private m_sSeiten As String = String.Empty

        ''' <summary>
        ''' Both arrays are already allocated by their field initializers when this body runs, so
        ''' Utility.Initialize receives the instance's own backing arrays through the getters.
        ''' </summary>
        Public Sub New()
            Call Utility.Initialize(Me.iVarNr, 0S)
            Call Utility.Initialize(Me.iTypNr, 0S)
        End Sub

        Public Property iEingabeNr() As Short
            Get
                Return m_iEingabeNr
            End Get
            Set(value As Short)
                m_iEingabeNr = value
            End Set
        End Property

        Public Property iStufe() As Short
            Get
                Return m_iStufe
            End Get
            Set(value As Short)
                m_iStufe = value
            End Set
        End Property

        ''' <summary>
        ''' The getter hands out the backing array itself, so an element write by a caller, such as
        ''' iVarNr(0) = 5, changes this instance directly. Only assigning a whole array goes through
        ''' the checks in the setter.
        ''' </summary>
        Public Property iVarNr() As Short()
            Get
                Return m_iVarNr
            End Get
            Set(ByVal value As Short())
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                ' Only an array of the same length is accepted. Assigning a three-element array to
                ' the two-element iVarNr throws before any element is copied, so a failed
                ' assignment leaves the old values intact.
                If (m_iVarNr.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
                ' The elements are copied into the existing array, so the array the caller passed
                ' in is not stored. Later writes to that array do not affect this instance.
                Array.Copy(value, m_iVarNr, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Same fixed-length copy rule as iVarNr, here with three elements. A two- or four-element
        ''' array is rejected with ArgumentOutOfRangeException.
        ''' </summary>
        Public Property iTypNr() As Short()
            Get
                Return m_iTypNr
            End Get
            Set(ByVal value As Short())
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                If (m_iTypNr.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_iTypNr, value.Length)
            End Set
        End Property

        Public Property sFeldNr() As String
            Get
                Return m_sFeldNr
            End Get
            Set(value As String)
                ' A Nothing value is rejected, so sFeldNr is never null. Clone can then pass it
                ' straight to the setter of the new instance without tripping this check.
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                m_sFeldNr = value
            End Set
        End Property

        Public Property sSeiten() As String
            Get
                Return m_sSeiten
            End Get
            Set(value As String)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                m_sSeiten = value
            End Set
        End Property

        ''' <summary>
        ''' The constructor of the new instance has already allocated iVarNr and iTypNr at their
        ''' fixed lengths, so Array.Copy can fill them directly. Original and copy therefore never
        ''' share an array.
        ''' </summary>
        Public Function Clone() As ImportSprossenEingabe Implements ISimpleCloneable(Of ImportSprossenEingabe).Clone
            Dim _result As New ImportSprossenEingabe()
            _result.iEingabeNr = Me.iEingabeNr
            _result.iStufe = Me.iStufe
            Array.Copy(Me.iVarNr, _result.iVarNr, Me.iVarNr.Length)
            Array.Copy(Me.iTypNr, _result.iTypNr, Me.iTypNr.Length)
            ' Strings are immutable, so passing the same reference to the new instance gives an
            ' independent value in effect.
            _result.sFeldNr = Me.sFeldNr
            _result.sSeiten = Me.sSeiten
            Return DirectCast(_result, ImportSprossenEingabe)
        End Function

    End Class

    ''' <summary>
    ''' A flat set of nineteen Short counters, twelve of them in pairs of a plain and a U-suffixed
    ''' value. The class has no logic beyond property access and Clone.
    ''' </summary>
    Public NotInheritable Class ImportZaehler
        Implements ISimpleCloneable(Of ImportZaehler)

        ''' <summary>
        ''' Every counter is a Short and so holds at most 32767. Converting a larger Integer with
        ''' CShort to store it here throws OverflowException instead of wrapping.
        ''' </summary>
        Private m_iAnzElemente As Short
        Private m_iAnzElementeU As Short
        Private m_iAnzKnoten As Short
        Private m_iAnzKnotenU As Short
        Private m_iAnzKanten As Short
        Private m_iAnzKantenU As Short
        Private m_iAnzKopplungen As Short
        Private m_iAnzKopplungenU As Short
        Private m_iAnzFelder As Short
        Private m_iAnzFelderU As Short
        Private m_iAnzSeiten As Short
        Private m_iAnzSeitenU As Short
        Private m_iAnzProfile As Short
        Private m_iAnzAufdTeilen As Short
        Private m_iAnzScheiben As Short
        Private m_iAnzGlasUmriss As Short
        Private m_iAnzSprEingabe As Short
        Private m_iAnzAufdHinzu As Short
        Private m_iAnzEinlHinzu As Short

#Region "Properties"

        Public Property iAnzElemente() As Short
            Get
                Return m_iAnzElemente
            End Get
            Set(ByVal value As Short)
                m_iAnzElemente = value
            End Set
        End Property

        Public Property iAnzElementeU() As Short
            Get
                Return m_iAnzElementeU
            End Get
            Set(ByVal value As Short)
                m_iAnzElementeU = value
            End Set
        End Property

        Public Property iAnzKnoten() As Short
            Get
                Return m_iAnzKnoten
            End Get
            Set(ByVal value As Short)
                m_iAnzKnoten = value
            End Set
        End Property

        Public Property iAnzKnotenU() As Short
            Get
                Return m_iAnzKnotenU
            End Get
            Set(ByVal value As Short)
                m_iAnzKnotenU = value
            End Set
        End Property

        Public Property iAnzKanten() As Short
            Get
                Return m_iAnzKanten
            End Get
            Set(ByVal value As Short)
                m_iAnzKanten = value
            End Set
        End Property

        Public Property iAnzKantenU() As Short
            Get
                Return m_iAnzKantenU
            End Get
            Set(ByVal value As Short)
                m_iAnzKantenU = value
            End Set
        End Property

        Public Property iAnzKopplungen() As Short
            Get
                Return m_iAnzKopplungen
            End Get
            Set(ByVal value As Short)
                m_iAnzKopplungen = value
            End Set
        End Property

        Public Property iAnzKopplungenU() As Short
            Get
                Return m_iAnzKopplungenU
            End Get
            Set(ByVal value As Short)
                m_iAnzKopplungenU = value
            End Set
        End Property

        Public Property iAnzFelder() As Short
            Get
                Return m_iAnzFelder
            End Get
            Set(ByVal value As Short)
                m_iAnzFelder = value
            End Set
        End Property

        Public Property iAnzFelderU() As Short
            Get
                Return m_iAnzFelderU
            End Get
            Set(ByVal value As Short)
                m_iAnzFelderU = value
            End Set
        End Property

        Public Property iAnzSeiten() As Short
            Get
                Return m_iAnzSeiten
            End Get
            Set(ByVal value As Short)
                m_iAnzSeiten = value
            End Set
        End Property

        Public Property iAnzSeitenU() As Short
            Get
                Return m_iAnzSeitenU
            End Get
            Set(ByVal value As Short)
                m_iAnzSeitenU = value
            End Set
        End Property

        Public Property iAnzProfile() As Short
            Get
                Return m_iAnzProfile
            End Get
            Set(ByVal value As Short)
                m_iAnzProfile = value
            End Set
        End Property

        Public Property iAnzAufdTeilen() As Short
            Get
                Return m_iAnzAufdTeilen
            End Get
            Set(ByVal value As Short)
                m_iAnzAufdTeilen = value
            End Set
        End Property

        Public Property iAnzScheiben() As Short
            Get
                Return m_iAnzScheiben
            End Get
            Set(ByVal value As Short)
                m_iAnzScheiben = value
            End Set
        End Property

        Public Property iAnzGlasUmriss() As Short
            Get
                Return m_iAnzGlasUmriss
            End Get
            Set(ByVal value As Short)
                m_iAnzGlasUmriss = value
            End Set
        End Property

        Public Property iAnzSprEingabe() As Short
            Get
                Return m_iAnzSprEingabe
            End Get
            Set(ByVal value As Short)
                m_iAnzSprEingabe = value
            End Set
        End Property

        Public Property iAnzAufdHinzu() As Short
            Get
                Return m_iAnzAufdHinzu
            End Get
            Set(ByVal value As Short)
                m_iAnzAufdHinzu = value
            End Set
        End Property

        Public Property iAnzEinlHinzu() As Short
            Get
                Return m_iAnzEinlHinzu
            End Get
            Set(ByVal value As Short)
                m_iAnzEinlHinzu = value
            End Set
        End Property

#End Region


#Region "Methods"

        ''' <summary>
        ''' Copies each of the nineteen counters one by one. A counter field added to the class
        ''' needs its own line here, or every clone will carry that counter as zero.
        ''' </summary>
        Public Function Clone() As ImportZaehler Implements ISimpleCloneable(Of ImportZaehler).Clone
            Dim _result As New ImportZaehler()

            _result.iAnzElemente = Me.iAnzElemente
            _result.iAnzElementeU = Me.iAnzElementeU
            _result.iAnzKnoten = Me.iAnzKnoten
            _result.iAnzKnotenU = Me.iAnzKnotenU
            _result.iAnzKanten = Me.iAnzKanten
            _result.iAnzKantenU = Me.iAnzKantenU
            _result.iAnzKopplungen = Me.iAnzKopplungen
            _result.iAnzKopplungenU = Me.iAnzKopplungenU
            ' Unqualified property names resolve to Me inside the instance, so these two lines
            ' copy from the source exactly like the Me-qualified ones around them.
            _result.iAnzFelder = iAnzFelder
            _result.iAnzFelderU = iAnzFelderU
            _result.iAnzSeiten = Me.iAnzSeiten
            _result.iAnzSeitenU = Me.iAnzSeitenU
            _result.iAnzProfile = Me.iAnzProfile
            _result.iAnzAufdTeilen = Me.iAnzAufdTeilen
            _result.iAnzScheiben = Me.iAnzScheiben
            _result.iAnzGlasUmriss = Me.iAnzGlasUmriss
            _result.iAnzSprEingabe = Me.iAnzSprEingabe
            _result.iAnzAufdHinzu = Me.iAnzAufdHinzu
            _result.iAnzEinlHinzu = Me.iAnzEinlHinzu

            Return DirectCast(_result, ImportZaehler)
        End Function

#End Region

    End Class

    ''' <summary>
    ''' An entry of five Shorts, two Chars and a Boolean that can be turned into a byte array and
    ''' rebuilt from one, besides being cloned.
    ''' </summary>
    Public NotInheritable Class IndexanliegendeFelder
        Implements ISimpleCloneable(Of IndexanliegendeFelder), _
                   ITransformable

        Private m_iAnzFeld As Short
        Private m_iPtrDaten As Short
        Private m_iVonFeld As Short
        Private m_iBisFeld As Short
        Private m_iProfTyp As Short
        ''' <summary>
        ''' Char fields default to ChrW(0) until they are set or deserialized. Code that reads
        ''' sGedreht or sStcklage from a default-constructed instance sees that character, not a
        ''' space.
        ''' </summary>
        Private m_sGedreht As Char
        Private m_sStcklage As Char
        Private m_bSenkrecht As Boolean

        ''' <summary>
        ''' Leaves every field at its .NET default: zero for the Shorts, ChrW(0) for the Chars and
        ''' False for bSenkrecht.
        ''' </summary>
        Public Sub New()
            ' alles andere null
        End Sub

        ''' <summary>
        ''' Builds the instance straight from a byte array such as one produced by Serialize. The
        ''' bytes must follow the field order that Deserialize reads.
        ''' </summary>
        Public Sub New(ByVal transformation As Byte())
            Me.Deserialize(transformation)
        End Sub

#Region "Properties"

        Public Property iAnzFeld() As Short
            Get
                Return m_iAnzFeld
            End Get
            Set(ByVal value As Short)
                m_iAnzFeld = value
            End Set
        End Property

        Public Property iPtrDaten() As Short
            Get
                Return m_iPtrDaten
            End Get
            Set(ByVal value As Short)
                m_iPtrDaten = value
            End Set
        End Property

        Public Property iVonFeld() As Short
            Get
                Return m_iVonFeld
            End Get
            Set(ByVal value As Short)
                m_iVonFeld = value
            End Set
        End Property

        Public Property iBisFeld() As Short
            Get
                Return m_iBisFeld
            End Get
            Set(ByVal value As Short)
                m_iBisFeld = value
            End Set
        End Property

        Public Property iProfTyp() As Short
            Get
                Return m_iProfTyp
            End Get
            Set(ByVal value As Short)
                m_iProfTyp = value
            End Set
        End Property

        Public Property sGedreht() As Char
            Get
                Return m_sGedreht
            End Get
            Set(ByVal value As Char)
                m_sGedreht = value
            End Set
        End Property

        Public Property sStcklage() As Char
            Get
                Return m_sStcklage
            End Get
            Set(ByVal value As Char)
                m_sStcklage = value
            End Set
        End Property

        Public Property bSenkrecht() As Boolean
            Get
                Return m_bSenkrecht
            End Get
            Set(ByVal value As Boolean)
                m_bSenkrecht = value
            End Set
        End Property

#End Region


#Region "Methods"

        ''' <summary>
        ''' The layout version reported through ITransformable.Version. It is a constant, so every
        ''' instance reports 1 whatever data it holds.
        ''' </summary>
        Private Const s_Version As Integer = 1

        Public ReadOnly Property Version() As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        ''' <summary>
        ''' Reads the eight values in the exact order in which Serialize writes them: five Shorts,
        ''' then two Chars, then the Boolean. Reordering any line here, in Serialize or in SizeOf
        ''' breaks the round trip for byte arrays that already exist.
        ''' </summary>
        Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
            Dim _arStream As New ArchiveStream(transformation)
            ' The Finally block flushes and closes the stream even when a read throws. The stream
            ' is released before the exception reaches the caller, and the fields read before the
            ' failure keep their new values.
            Try
                Utility.Deserialize(_arStream, Me.iAnzFeld)
                Utility.Deserialize(_arStream, Me.iPtrDaten)
                Utility.Deserialize(_arStream, Me.iVonFeld)
                Utility.Deserialize(_arStream, Me.iBisFeld)
                Utility.Deserialize(_arStream, Me.iProfTyp)
                Utility.Deserialize(_arStream, Me.sGedreht)
                Utility.Deserialize(_arStream, Me.sStcklage)
                Utility.Deserialize(_arStream, Me.bSenkrecht)
            Finally
                _arStream.Flush()
                _arStream.Close()
            End Try
        End Sub

        ''' <summary>
        ''' A field-by-field copy. All eight members are value types (Short, Char, Boolean), so no
        ''' inner object is shared between original and copy.
        ''' </summary>
        Public Function Clone() As IndexanliegendeFelder Implements ISimpleCloneable(Of IndexanliegendeFelder).Clone
            Dim _result As New IndexanliegendeFelder()

            _result.iAnzFeld = Me.iAnzFeld
            _result.iPtrDaten = Me.iPtrDaten
            _result.iVonFeld = Me.iVonFeld
            _result.iBisFeld = Me.iBisFeld
            _result.iProfTyp = Me.iProfTyp
            _result.sGedreht = Me.sGedreht
            _result.sStcklage = Me.sStcklage
            _result.bSenkrecht = Me.bSenkrecht

            Return DirectCast(_result, IndexanliegendeFelder)
        End Function

        ''' <summary>
        ''' Sums the serialized size of each field over the same eight fields as Serialize.
        ''' Serialize passes this total to the ArchiveStream it writes into, so a field added to
        ''' Serialize but not here makes the two disagree.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Dim _result As Integer = 0
            _result += Utility.SizeOf(Me.iAnzFeld)
            _result += Utility.SizeOf(Me.iPtrDaten)
            _result += Utility.SizeOf(Me.iVonFeld)
            _result += Utility.SizeOf(Me.iBisFeld)
            _result += Utility.SizeOf(Me.iProfTyp)
            _result += Utility.SizeOf(Me.sGedreht)
            _result += Utility.SizeOf(Me.sStcklage)
            _result += Utility.SizeOf(Me.bSenkrecht)
            Return _result
        End Function

        ''' <summary>
        ''' Writes each field's bytes in declaration order into a stream created with the SizeOf
        ''' total, then returns the collected bytes.
        ''' </summary>
        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim _arStream As New ArchiveStream(Me.SizeOf())
            Dim _result As Byte() = Nothing
            Try
                _arStream.WriteBytes(Utility.Serialize(Me.iAnzFeld))
                _arStream.WriteBytes(Utility.Serialize(Me.iPtrDaten))
                _arStream.WriteBytes(Utility.Serialize(Me.iVonFeld))
                _arStream.WriteBytes(Utility.Serialize(Me.iBisFeld))
                _arStream.WriteBytes(Utility.Serialize(Me.iProfTyp))
                _arStream.WriteBytes(Utility.Serialize(Me.sGedreht))
                _arStream.WriteBytes(Utility.Serialize(Me.sStcklage))
                _arStream.WriteBytes(Utility.Serialize(Me.bSenkrecht))
                ' The byte array is taken inside Try, before the Flush and Close calls in Finally
                ' run against the stream.
                _result = _arStream.ToArray()
            Finally
                _arStream.Flush()
                _arStream.Close()
            End Try
            ' Reached only when every write succeeded. Any exception leaves through the Finally
            ' block instead, so a failed write never returns Nothing to the caller.
            Return _result
        End Function

#End Region

    End Class

    ''' <summary>
    ''' A cloneable record of four Shorts. Unlike IndexanliegendeFelder, it has no byte
    ''' serialization.
    ''' </summary>
    Public NotInheritable Class IndexAnliegendeFelderErf
        Implements ISimpleCloneable(Of IndexAnliegendeFelderErf)

        Private m_iAnzFeld As Short
        Private m_iPtrDaten As Short
        Private m_iSortLage As Short
        Private m_iFalzwechsel As Short


        Public Sub New()
            ' alles andere null
        End Sub


#Region "Properties"

        Public Property iAnzFeld() As Short
            Get
                Return m_iAnzFeld
            End Get
            Set(ByVal value As Short)
                m_iAnzFeld = value
            End Set
        End Property

        Public Property iPtrDaten() As Short
            Get
                Return m_iPtrDaten
            End Get
            Set(ByVal value As Short)
                m_iPtrDaten = value
            End Set
        End Property

        Public Property iSortLage() As Short
            Get
                Return m_iSortLage
            End Get
            Set(ByVal value As Short)
                m_iSortLage = value
            End Set
        End Property

        Public Property iFalzwechsel() As Short
            Get
                Return m_iFalzwechsel
            End Get
            Set(ByVal value As Short)
                m_iFalzwechsel = value
            End Set
        End Property

#End Region


#Region "Methods"

        ''' <summary>
        ''' Copies all four Shorts. As value types, they leave no shared state between original and
        ''' copy.
        ''' </summary>
        Public Function Clone() As IndexAnliegendeFelderErf Implements ISimpleCloneable(Of IndexAnliegendeFelderErf).Clone
            Dim _result As New IndexAnliegendeFelderErf()

            _result.iAnzFeld = Me.iAnzFeld
            _result.iPtrDaten = Me.iPtrDaten
            _result.iSortLage = Me.iSortLage
            _result.iFalzwechsel = Me.iFalzwechsel

            Return DirectCast(_result, IndexAnliegendeFelderErf)
        End Function

#End Region

    End Class

    ''' <summary>
    ''' wird bei den Elementen im Gebäude abgespeichert,
    ''' werden sortiert nach Kunde/Auftrag/AP(astNr)/AnlND/GitterNr
    ''' * astNr: "Laufende Positionsnummer" des lgps.DAT zugeordneten
    '''          Elementes (wie seine 4 Silben beim Eingeben)
    ''' * AnlND: immer von unten nach oben nummeriert: 1-9999
    ''' urspruenglich: IDXGMK.DAT, Aufbau und Reihenfolge unverändert seit mehr als 15 Jahren!
    ''' </summary>
    Public NotInheritable Class IndexsatzGMK
        Implements ISimpleCloneable(Of IndexsatzGMK)

        ''' <summary>
        ''' The three l-prefixed values are Integers (32-bit, up to 2147483647), while the remaining
        ''' numbers are Shorts that stop at 32767.
        ''' </summary>
        Private m_lPosGMK As Integer
        Private m_lBytesGMK As Integer
        Private m_lLspPos As Integer
        Private m_iLaufPfNr As Short
        Private m_iElemNr As Short
        Private m_iFeldNr As Short
        Private m_iVerbund As Short
        Private m_iGlasNr As Short
        Private m_iSprrNr As Short
        Private m_iLfdNr As Short
        ''' <summary>
        ''' Starts empty and the sKen setter refuses Nothing, so sKen is never null from
        ''' construction onward.
        ''' </summary>
        Private m_sKen As String = String.Empty

#Region "Properties"

        Public Property lPosGMK() As Integer
            Get
                Return m_lPosGMK
            End Get
            Set(ByVal value As Integer)
                m_lPosGMK = value
            End Set
        End Property

        Public Property lBytesGMK() As Integer
            Get
                Return m_lBytesGMK
            End Get
            Set(ByVal value As Integer)
                m_lBytesGMK = value
            End Set
        End Property

        Public Property lLspPos() As Integer
            Get
                Return m_lLspPos
            End Get
            Set(ByVal value As Integer)
                m_lLspPos = value
            End Set
        End Property

        Public Property iLaufPfNr() As Short
            Get
                Return m_iLaufPfNr
            End Get
            Set(ByVal value As Short)
                m_iLaufPfNr = value
            End Set
        End Property

        Public Property iElemNr() As Short
            Get
                Return m_iElemNr
            End Get
            Set(ByVal value As Short)
                m_iElemNr = value
            End Set
        End Property

        Public Property iFeldNr() As Short
            Get
                Return m_iFeldNr
            End Get
            Set(ByVal value As Short)
                m_iFeldNr = value
            End Set
        End Property

        Public Property iVerbund() As Short
            Get
                Return m_iVerbund
            End Get
            Set(ByVal value As Short)
                m_iVerbund = value
            End Set
        End Property

        Public Property iGlasNr() As Short
            Get
                Return m_iGlasNr
            End Get
            Set(ByVal value As Short)
                m_iGlasNr = value
            End Set
        End Property

        Public Property iSprrNr() As Short
            Get
                Return m_iSprrNr
            End Get
            Set(ByVal value As Short)
                m_iSprrNr = value
            End Set
        End Property

        Public Property iLfdNr() As Short
            Get
                Return m_iLfdNr
            End Get
            Set(ByVal value As Short)
                m_iLfdNr = value
            End Set
        End Property

        Public Property sKen() As String
            Get
                Return m_sKen
            End Get
            Set(ByVal value As String)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                m_sKen = value
            End Set
        End Property

#End Region

#Region "Methods"

        ''' <summary>
        ''' Unqualified names read the properties of Me. sKen is a String, so sharing its reference
        ''' still leaves the copy with an independent value.
        ''' </summary>
        Public Function Clone() As IndexsatzGMK Implements ISimpleCloneable(Of IndexsatzGMK).Clone
            Dim _result As New IndexsatzGMK()

            _result.lPosGMK = lPosGMK
            _result.lBytesGMK = lBytesGMK
            _result.lLspPos = lLspPos
            _result.iLaufPfNr = iLaufPfNr
            _result.iElemNr = iElemNr
            _result.iFeldNr = iFeldNr
            _result.iVerbund = iVerbund
            _result.iGlasNr = iGlasNr
            _result.iSprrNr = iSprrNr
            _result.iLfdNr = iLfdNr
            _result.sKen = Me.sKen

            Return DirectCast(_result, IndexsatzGMK)
        End Function

#End Region

    End Class

    ''' <summary>
    ''' Three Short values with a plain field-by-field Clone and no validation.
    ''' </summary>
    Public NotInheritable Class InfoAnliegend
        Implements ISimpleCloneable(Of InfoAnliegend)

        Private m_iIdx As Short
        Private m_iIdFP As Short
        Private m_iIdSL As Short

#Region "Properties"

        Public Property iIdx() As Short
            Get
                Return m_iIdx
            End Get
            Set(ByVal value As Short)
                m_iIdx = value
            End Set
        End Property

        Public Property iIdFP() As Short
            Get
                Return m_iIdFP
            End Get
            Set(ByVal value As Short)
                m_iIdFP = value
            End Set
        End Property

        Public Property iIdSL() As Short
            Get
                Return m_iIdSL
            End Get
            Set(ByVal value As Short)
                m_iIdSL = value
            End Set
        End Property

#End Region

#Region "Methods"

        ''' <summary>
        ''' Each of the three Shorts is assigned directly. Value types leave nothing shared with the
        ''' source.
        ''' </summary>
        Public Function Clone() As InfoAnliegend Implements ISimpleCloneable(Of InfoAnliegend).Clone
            Dim _result As New InfoAnliegend()

            _result.iIdx = Me.iIdx
            _result.iIdFP = Me.iIdFP
            _result.iIdSL = Me.iIdSL

            Return DirectCast(_result, InfoAnliegend)
        End Function

#End Region

    End Class

    ''' <summary>
    ''' Satz siehe ADDINF.DAT
    ''' </summary>
    Public NotInheritable Class InfoAufdAnschluss
        Implements ISimpleCloneable(Of InfoAufdAnschluss), _
                   ITransformable

        ''' <summary>
        ''' Fields are declared in the order that Serialize, Deserialize and SizeOf handle them:
        ''' Short, two Singles, Boolean, two FixedStrings, Short, two Singles, Short, Char.
        ''' </summary>
        Private m_iSnr As Short
        Private m_eBreite As Single
        Private m_eGP As Single
        Private m_bWschiene As Boolean
        ''' <summary>
        ''' A fixed-length text of width 11. The setters rebuild each new value at this field's
        ''' Length, so the width set by this initializer is carried into every later assignment.
        ''' </summary>
        Private m_sAnschluss As FixedString = New FixedString(11)
        Private m_sAussenfalz As FixedString = New FixedString(11)
        Private m_iVerbKenn As Short
        Private m_eX3p As Single
        Private m_eY3p As Single
        Private m_iBogPtr As Short
        Private m_sBogTyp As Char

        ''' <summary>
        ''' The Shorts and Singles start at zero, bWschiene at False and sBogTyp at ChrW(0). The two
        ''' FixedString fields come from their initializers.
        ''' </summary>
        Public Sub New()
            ' alles andere null
        End Sub

        ''' <summary>
        ''' In Visual Basic, instance field initializers run before the constructor body, so
        ''' sAnschluss and sAussenfalz already exist with width 11 when Deserialize assigns them.
        ''' </summary>
        Public Sub New(ByVal transformation As Byte())
            Me.Deserialize(transformation)
        End Sub

#Region "Properties"

        Public Property iSnr() As Short
            Get
                Return m_iSnr
            End Get
            Set(ByVal value As Short)
                m_iSnr = value
            End Set
        End Property

        Public Property eBreite() As Single
            Get
                Return m_eBreite
            End Get
            Set(ByVal value As Single)
                m_eBreite = value
            End Set
        End Property

        Public Property eGP() As Single
            Get
                Return m_eGP
            End Get
            Set(ByVal value As Single)
                m_eGP = value
            End Set
        End Property

        Public Property bWschiene() As Boolean
            Get
                Return m_bWschiene
            End Get
            Set(ByVal value As Boolean)
                m_bWschiene = value
            End Set
        End Property

        Public Property sAnschluss() As FixedString
            Get
                Return m_sAnschluss
            End Get
            Set(ByVal value As FixedString)
                ' Rejects Nothing, then wraps the value in a new FixedString built with the
                ' current field's Length, instead of storing the caller's object.
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                m_sAnschluss = New FixedString(m_sAnschluss.Length, value)
            End Set
        End Property

        Public Property sAussenfalz() As FixedString
            Get
                Return m_sAussenfalz
            End Get
            Set(ByVal value As FixedString)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                m_sAussenfalz = New FixedString(m_sAussenfalz.Length, value)
            End Set
        End Property

        Public Property iVerbKenn() As Short
            Get
                Return m_iVerbKenn
            End Get
            Set(ByVal value As Short)
                m_iVerbKenn = value
            End Set
        End Property

        Public Property eX3p() As Single
            Get
                Return m_eX3p
            End Get
            Set(ByVal value As Single)
                m_eX3p = value
            End Set
        End Property

        Public Property eY3p() As Single
            Get
                Return m_eY3p
            End Get
            Set(ByVal value As Single)
                m_eY3p = value
            End Set
        End Property

        Public Property iBogPtr() As Short
            Get
                Return m_iBogPtr
            End Get
            Set(ByVal value As Short)
                m_iBogPtr = value
            End Set
        End Property

        Public Property sBogTyp() As Char
            Get
                Return m_sBogTyp
            End Get
            Set(ByVal value As Char)
                m_sBogTyp = value
            End Set
        End Property

#End Region


#Region "Methods"

        ''' <summary>
        ''' A constant layout version exposed through the Version property, so every instance
        ''' reports 1.
        ''' </summary>
        Private Const s_Version As Integer = 1

        Public ReadOnly Property Version() As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        ''' <summary>
        ''' Reads the eleven values in the order that Serialize writes them. The two FixedStrings
        ''' sit between the Boolean and iVerbKenn, so the stream position of every later field
        ''' depends on how wide they are when serialized.
        ''' </summary>
        Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
            Dim _arStream As New ArchiveStream(transformation)
            Try
                Utility.Deserialize(_arStream, Me.iSnr)
                Utility.Deserialize(_arStream, Me.eBreite)
                Utility.Deserialize(_arStream, Me.eGP)
                Utility.Deserialize(_arStream, Me.bWschiene)
                Utility.Deserialize(_arStream, Me.sAnschluss)
                Utility.Deserialize(_arStream, Me.sAussenfalz)
                Utility.Deserialize(_arStream, Me.iVerbKenn)
                Utility.Deserialize(_arStream, Me.eX3p)
                Utility.Deserialize(_arStream, Me.eY3p)
                Utility.Deserialize(_arStream, Me.iBogPtr)
                Utility.Deserialize(_arStream, Me.sBogTyp)
            Finally
                _arStream.Flush()
                _arStream.Close()
            End Try
        End Sub

        ''' <summary>
        ''' The FixedStrings are cloned and then pass through the setters, which wrap them again at
        ''' width 11. The other nine fields are value types and are copied directly.
        ''' </summary>
        Public Function Clone() As InfoAufdAnschluss Implements ISimpleCloneable(Of InfoAufdAnschluss).Clone
            Dim _result As New InfoAufdAnschluss()

            _result.iSnr = Me.iSnr
            _result.eBreite = Me.eBreite
            _result.eGP = Me.eGP
            _result.bWschiene = Me.bWschiene
            _result.sAnschluss = Me.sAnschluss.Clone()
            _result.sAussenfalz = Me.sAussenfalz.Clone()
            _result.iVerbKenn = Me.iVerbKenn
            _result.eX3p = Me.eX3p
            _result.eY3p = Me.eY3p
            _result.iBogPtr = Me.iBogPtr
            _result.sBogTyp = Me.sBogTyp

            Return DirectCast(_result, InfoAufdAnschluss)
        End Function

        ''' <summary>
        ''' Must list the same eleven fields in the same order as Serialize and Deserialize. The
        ''' total is used to create the stream that Serialize writes into.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Dim _result As Integer = 0
            _result += Utility.SizeOf(Me.iSnr)
            _result += Utility.SizeOf(Me.eBreite)
            _result += Utility.SizeOf(Me.eGP)
            _result += Utility.SizeOf(Me.bWschiene)
            _result += Utility.SizeOf(Me.sAnschluss)
            _result += Utility.SizeOf(Me.sAussenfalz)
            _result += Utility.SizeOf(Me.iVerbKenn)
            _result += Utility.SizeOf(Me.eX3p)
            _result += Utility.SizeOf(Me.eY3p)
            _result += Utility.SizeOf(Me.iBogPtr)
            _result += Utility.SizeOf(Me.sBogTyp)
            Return _result
        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim _arStream As New ArchiveStream(Me.SizeOf())
            Dim _result As Byte() = Nothing
            Try
                _arStream.WriteBytes(Utility.Serialize(Me.iSnr))
                _arStream.WriteBytes(Utility.Serialize(Me.eBreite))
                _arStream.WriteBytes(Utility.Serialize(Me.eGP))
                _arStream.WriteBytes(Utility.Serialize(Me.bWschiene))
                _arStream.WriteBytes(Utility.Serialize(Me.sAnschluss))
                _arStream.WriteBytes(Utility.Serialize(Me.sAussenfalz))
                _arStream.WriteBytes(Utility.Serialize(Me.iVerbKenn))
                _arStream.WriteBytes(Utility.Serialize(Me.eX3p))
                _arStream.WriteBytes(Utility.Serialize(Me.eY3p))
                _arStream.WriteBytes(Utility.Serialize(Me.iBogPtr))
                _arStream.WriteBytes(Utility.Serialize(Me.sBogTyp))
                ' Taken inside Try, so the returned bytes are read before Finally flushes and
                ' closes the stream. An exception skips the Return and propagates instead.
                _result = _arStream.ToArray()
            Finally
                _arStream.Flush()
                _arStream.Close()
            End Try
            Return _result
        End Function

#End Region

    End Class


    ''' <summary>
    ''' Entspricht BOX.COM 
    ''' </summary>
    Public NotInheritable Class Infoblock
        Implements ISimpleCloneable(Of Infoblock)

        ''' <summary>
        ''' Two echtkoord entries (upper bound 1). The constructor's Initialize call and Clone's
        ''' Utility.Clone call both act on this array in place.
        ''' </summary>
        Private m_tGehr() As echtkoord = New echtkoord(2 - 1) {}
        Private m_bFib As Boolean
        Private m_iWas As Short
        Private m_iSeite As Short
        Private m_sLgprofil As FixedString = New FixedString(11)
        Private m_sQuprofil As FixedString = New FixedString(11)
        Private m_eBreite As Single
        Private m_eFalz As Single
        Private m_eFalzFormel As Single
        Private m_eZE As Single
        ''' <summary>
        ''' A 3 by 3 grid, indices 0 to 2 in each dimension, nine Singles in all.
        ''' </summary>
        Private m_eGfalz(3 - 1, 3 - 1) As Single
        Private m_iKennEndp As Short
        Private m_iStdPtr As Short
        Private m_iKennQuer As Short
        ''' <summary>
        ''' iKennLg, iStdPtrLg and iAnz each hold three Shorts, indices 0 to 2. Their setters accept
        ''' only arrays of that length.
        ''' </summary>
        Private m_iKennLg() As Short = New Short(3 - 1) {}
        Private m_iStdPtrLg() As Short = New Short(3 - 1) {}
        Private m_iInnen As Short
        Private m_iAnz() As Short = New Short(3 - 1) {}
        Private m_sSkenn As Char
        ''' <summary>
        ''' Replaceable only inside this class, because the setter below is Private. Outside code
        ''' can change it only through the object the getter returns.
        ''' </summary>
        Private m_sVbkenn As FixedStringArray2D = New FixedStringArray2D(New Dimension(2), New Dimension(2), 1)
        Private m_iUrSeite As Short
        ''' <summary>
        ''' Another 3 by 3 grid, nine Shorts in all.
        ''' </summary>
        Private m_iVbseite(3 - 1, 3 - 1) As Short

        ''' <summary>
        ''' Applies Utility.Initialize to every array field through its getter, so the arrays
        ''' allocated by the field initializers are the ones handed over. tGehr is passed no fill
        ''' value, while the numeric arrays are passed zero.
        ''' </summary>
        Public Sub New()
            Call Utility.Initialize(Me.tGehr)
            Call Utility.Initialize(Me.eGfalz, 0.0F)
            Call Utility.Initialize(Me.iKennLg, 0S)
            Call Utility.Initialize(Me.iStdPtrLg, 0S)
            Call Utility.Initialize(Me.iAnz, 0S)
            Call Utility.Initialize(Me.iVbseite, 0S)
        End Sub

#Region "Properties"

        Public Property tGehr() As echtkoord()
            Get
                Return m_tGehr
            End Get
            Set(ByVal value As echtkoord())
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                If (m_tGehr.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
                ' The elements of value are copied into the existing two-element array, so the
                ' array passed in is not stored. A one- or three-element array is rejected before
                ' copying.
                Array.Copy(value, m_tGehr, value.Length)
            End Set
        End Property

        Public Property bFib() As Boolean
            Get
                Return m_bFib
            End Get
            Set(value As Boolean)
                m_bFib = value
            End Set
        End Property

        Public Property iWas() As Short
            Get
                Return m_iWas
            End Get
            Set(value As Short)
                m_iWas = value
            End Set
        End Property

        Public Property iSeite() As Short
            Get
                Return m_iSeite
            End Get
            Set(value As Short)
                m_iSeite = value
            End Set
        End Property

        Public Property sLgprofil() As FixedString
            Get
                Return m_sLgprofil
            End Get
            Set(value As FixedString)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                ' Rejects Nothing and rebuilds the value at the current width of sLgprofil, which
                ' is 11 from the initializer, rather than keeping the caller's object. sQuprofil
                ' below follows the same rule.
                m_sLgprofil = New FixedString(m_sLgprofil.Length, value)
            End Set
        End Property

        Public Property sQuprofil() As FixedString
            Get
                Return m_sQuprofil
            End Get
            Set(value As FixedString)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                m_sQuprofil = New FixedString(m_sQuprofil.Length, value)
            End Set
        End Property

        Public Property eBreite() As Single
            Get
                Return m_eBreite
            End Get
            Set(value As Single)
                m_eBreite = value
            End Set
        End Property

        Public Property eFalz() As Single
            Get
                Return m_eFalz
            End Get
            Set(value As Single)
                m_eFalz = value
            End Set
        End Property

        Public Property eFalzFormel() As Single
            Get
                Return m_eFalzFormel
            End Get
            Set(value As Single)
                m_eFalzFormel = value
            End Set
        End Property

        Public Property eZE() As Single
            Get
                Return m_eZE
            End Get
            Set(value As Single)
                m_eZE = value
            End Set
        End Property

        Public Property eGfalz() As Single(,)
            Get
                Return m_eGfalz
            End Get
            Set(ByVal value As Single(,))
                ' Only the total element count is compared, so any rank-2 Single array with nine
                ' elements passes. Array.Copy then fills this grid in row-major order: a 1 by 9
                ' array, for example, puts its elements 3 to 5 into row 1.
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                If (m_eGfalz.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_eGfalz, value.Length)
            End Set
        End Property

        Public Property iKennEndp() As Short
            Get
                Return m_iKennEndp
            End Get
            Set(value As Short)
                m_iKennEndp = value
            End Set
        End Property

        Public Property iStdPtr() As Short
            Get
                Return m_iStdPtr
            End Get
            Set(value As Short)
                m_iStdPtr = value
            End Set
        End Property

        Public Property iKennQuer() As Short
            Get
                Return m_iKennQuer
            End Get
            Set(value As Short)
                m_iKennQuer = value
            End Set
        End Property

        Public Property iKennLg() As Short()
            Get
                Return m_iKennLg
            End Get
            Set(ByVal value As Short())
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                If (m_iKennLg.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_iKennLg, value.Length)
            End Set
        End Property

        Public Property iStdPtrLg() As Short()
            Get
                Return m_iStdPtrLg
            End Get
            Set(ByVal value As Short())
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                If (m_iStdPtrLg.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_iStdPtrLg, value.Length)
            End Set
        End Property

        Public Property iInnen() As Short
            Get
                Return m_iInnen
            End Get
            Set(value As Short)
                m_iInnen = value
            End Set
        End Property

        Public Property iAnz() As Short()
            Get
                Return m_iAnz
            End Get
            Set(ByVal value As Short())
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                If (m_iAnz.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_iAnz, value.Length)
            End Set
        End Property

        Public Property sSkenn() As Char
            Get
                Return m_sSkenn
            End Get
            Set(value As Char)
                m_sSkenn = value
            End Set
        End Property

        Public Property sVbkenn() As FixedStringArray2D
            Get
                Return m_sVbkenn
            End Get
            Private Set(ByVal value As FixedStringArray2D)
                ' Unlike the FixedString setters, this stores the given object itself. Clone
                ' passes it a fresh clone, so the copy does not share sVbkenn with its source.
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                m_sVbkenn = value
            End Set
        End Property

        Public Property iUrSeite() As Short
            Get
                Return m_iUrSeite
            End Get
            Set(value As Short)
                m_iUrSeite = value
            End Set
        End Property

        Public Property iVbseite() As Short(,)
            Get
                Return m_iVbseite
            End Get
            Set(ByVal value As Short(,))
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                If (m_iVbseite.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_iVbseite, value.Length)
            End Set
        End Property

#End Region


#Region "Methods"

        Public Function Clone() As Infoblock Implements ISimpleCloneable(Of Infoblock).Clone
            Dim _result As New Infoblock()

            ' tGehr is handed to Utility.Clone together with the new instance's own array, rather
            ' than being copied with Array.Copy like the numeric arrays.
            Utility.Clone(Me.tGehr, _result.tGehr)
            _result.bFib = Me.bFib
            _result.iWas = Me.iWas
            _result.iSeite = Me.iSeite
            ' The cloned FixedStrings pass through the setters, which wrap them again at width 11.
            _result.sLgprofil = Me.sLgprofil.Clone()
            _result.sQuprofil = Me.sQuprofil.Clone()
            _result.eBreite = Me.eBreite
            _result.eFalz = Me.eFalz
            _result.eFalzFormel = Me.eFalzFormel
            _result.eZE = Me.eZE
            ' Both sides are 3 by 3 arrays of the same shape, so copying Length elements moves all
            ' nine values to the same row and column.
            Array.Copy(Me.eGfalz, _result.eGfalz, Me.eGfalz.Length)
            _result.iKennEndp = Me.iKennEndp
            _result.iStdPtr = Me.iStdPtr
            _result.iKennQuer = Me.iKennQuer
            Array.Copy(Me.iKennLg, _result.iKennLg, Me.iKennLg.Length)
            Array.Copy(Me.iStdPtrLg, _result.iStdPtrLg, Me.iStdPtrLg.Length)
            _result.iInnen = Me.iInnen
            Array.Copy(Me.iAnz, _result.iAnz, Me.iAnz.Length)
            _result.sSkenn = Me.sSkenn
            ' The Private setter of sVbkenn is reachable here because Clone runs inside the class.
            _result.sVbkenn = Me.sVbkenn.Clone()
            _result.iUrSeite = Me.iUrSeite
            Array.Copy(Me.iVbseite, _result.iVbseite, Me.iVbseite.Length)

            Return DirectCast(_result, Infoblock)
        End Function

#End Region

    End Class

End Namespace
