' Defines four record types, lsdrecord, lsedaten, lserecord and lsgbogen, that each turn
' themselves into a byte array and back through ITransformable and copy themselves through
' ISimpleCloneable. For each type, SizeOf adds up Utility.SizeOf over the fields. Serialize then
' allocates an ArchiveStream of that size and appends Utility.Serialize of each field, and
' Deserialize reads them back with Utility.Deserialize in the same order, so the byte layout is
' simply the field sequence. lserecord holds two lsedaten arrays and hands them to Utility as
' ITransformable arrays. Setters keep string widths and array lengths as declared.
Imports System.IO
Imports Telbetra.Construction.Text
Imports Telbetra.Framework.IO

Namespace Types
    ''' <summary>
    ''' A flat record of Int16, Int32, Single, Char, fixed-width string and small array fields. Each
    ''' FixedString and array setter writes into storage of the field's own width or length, so the
    ''' object keeps one shape. That lets Serialize, Deserialize and SizeOf walk the fields in a
    ''' single fixed order.
    ''' </summary>
    Public NotInheritable Class lsdrecord
        Implements ISimpleCloneable(Of lsdrecord)
        Implements ITransformable

        ''' <summary>
        ''' Exposed through Version only; neither Serialize nor Deserialize writes or checks it, so
        ''' it is not part of the byte layout produced here.
        ''' </summary>
        Private Const s_Version As Int32 = 1

        Private m_satzken As Int16
        ''' <summary>
        ''' The number passed to each FixedString is the field's width: 8 here and for m_pos, 30, 20
        ''' and 20 below, and 84 for m_sFrei. The setters read this width back through Length when
        ''' replacing the value.
        ''' </summary>
        Private m_atnr As New FixedString(8)
        Private m_atnrind As Int16
        Private m_pos As New FixedString(8)
        Private m_posken As Char
        Private m_posind As Int16
        Private m_lfnr As Int32
        Private m_lauf As Int16
        Private m_stck As Single
        Private m_feld As Int16
        Private m_glas As Int16
        Private m_ptrLSP As Int32
        Private m_br As Single
        Private m_hoe As Single
        Private m_art As Char
        Private m_dnr As Int16
        Private m_ausftyp As Int16
        Private m_ausftext As New FixedString(30)
        Private m_prnr As New FixedString(20)
        Private m_ptrSKO As Int32
        Private m_stckart As Int16
        Private m_lfm As Single
        Private m_element As Int16
        Private m_feldneu As Int16
        Private m_glasneu As Int16
        Private m_ptrLSPstulpLO As Int32
        Private m_ptrLSPstulpRU As Int32
        Private m_sGlasleiste As New FixedString(20)
        ''' <summary>
        ''' New Int16(1) {} declares upper bound 1, so the array has exactly 2 elements, indexes 0
        ''' and 1. The iFormelNr setter insists on that length.
        ''' </summary>
        Private m_iFormelNr() As Int16 = New Int16(1) {}
        Private m_iNichtAuswerten As Int16
        Private m_sFrei As New FixedString(84)

        Public Sub New()
            ' Utility.Initialize receives the array and 0S. The 2-element array already exists
            ' from its field initializer, so this step cannot change its length.
            Utility.Initialize(iFormelNr, 0S)
        End Sub

        ''' <summary>
        ''' Field initializers run before this body, so the string fields already have their widths
        ''' and iFormelNr its 2 slots when Deserialize fills them from bytes produced by Serialize.
        ''' </summary>
        Public Sub New(transformation() As Byte)
            Deserialize(transformation)
        End Sub

        Public Property satzken() As Int16
            Get
                Return m_satzken
            End Get
            Set(value As Int16)
                m_satzken = value
            End Set
        End Property

        Public Property atnr() As FixedString
            Get
                Return m_atnr
            End Get
            Set(value As FixedString)
                ' Nothing is rejected. Otherwise value is wrapped in a new FixedString of
                ' m_atnr.Length, so assigning a string of any width still leaves atnr 8 wide and
                ' never stores the caller's instance.
                If value Is Nothing Then Throw New ArgumentNullException(NameOf(value))
                m_atnr = New FixedString(m_atnr.Length, value)
            End Set
        End Property

        Public Property atnrind() As Int16
            Get
                Return m_atnrind
            End Get
            Set(value As Int16)
                m_atnrind = value
            End Set
        End Property

        Public Property pos() As FixedString
            Get
                Return m_pos
            End Get
            Set(value As FixedString)
                ' Same rule as atnr: the new FixedString takes the current width of m_pos, 8,
                ' whatever the width of value.
                If value Is Nothing Then Throw New ArgumentNullException(NameOf(value))
                m_pos = New FixedString(m_pos.Length, value)
            End Set
        End Property

        Public Property posken() As Char
            Get
                Return m_posken
            End Get
            Set(value As Char)
                m_posken = value
            End Set
        End Property

        Public Property posind() As Int16
            Get
                Return m_posind
            End Get
            Set(value As Int16)
                m_posind = value
            End Set
        End Property

        Public Property lfnr() As Int32
            Get
                Return m_lfnr
            End Get
            Set(value As Int32)
                m_lfnr = value
            End Set
        End Property

        Public Property lauf() As Int16
            Get
                Return m_lauf
            End Get
            Set(value As Int16)
                m_lauf = value
            End Set
        End Property

        Public Property stck() As Single
            Get
                Return m_stck
            End Get
            Set(value As Single)
                m_stck = value
            End Set
        End Property

        Public Property feld() As Int16
            Get
                Return m_feld
            End Get
            Set(value As Int16)
                m_feld = value
            End Set
        End Property

        Public Property glas() As Int16
            Get
                Return m_glas
            End Get
            Set(value As Int16)
                m_glas = value
            End Set
        End Property

        Public Property ptrLSP() As Int32
            Get
                Return m_ptrLSP
            End Get
            Set(value As Int32)
                m_ptrLSP = value
            End Set
        End Property

        Public Property br() As Single
            Get
                Return m_br
            End Get
            Set(value As Single)
                m_br = value
            End Set
        End Property

        Public Property hoe() As Single
            Get
                Return m_hoe
            End Get
            Set(value As Single)
                m_hoe = value
            End Set
        End Property

        Public Property art() As Char
            Get
                Return m_art
            End Get
            Set(value As Char)
                m_art = value
            End Set
        End Property

        Public Property dnr() As Int16
            Get
                Return m_dnr
            End Get
            Set(value As Int16)
                m_dnr = value
            End Set
        End Property

        Public Property ausftyp() As Int16
            Get
                Return m_ausftyp
            End Get
            Set(value As Int16)
                m_ausftyp = value
            End Set
        End Property

        Public Property ausftext() As FixedString
            Get
                Return m_ausftext
            End Get
            Set(value As FixedString)
                ' Keeps ausftext at its declared width of 30 by building the replacement from
                ' m_ausftext.Length.
                If value Is Nothing Then Throw New ArgumentNullException(NameOf(value))
                m_ausftext = New FixedString(m_ausftext.Length, value)
            End Set
        End Property

        Public Property prnr() As FixedString
            Get
                Return m_prnr
            End Get
            Set(value As FixedString)
                ' Keeps prnr at its declared width of 20 in the same way.
                If value Is Nothing Then Throw New ArgumentNullException(NameOf(value))
                m_prnr = New FixedString(m_prnr.Length, value)
            End Set
        End Property

        Public Property ptrSKO() As Int32
            Get
                Return m_ptrSKO
            End Get
            Set(value As Int32)
                m_ptrSKO = value
            End Set
        End Property

        Public Property stckart() As Int16
            Get
                Return m_stckart
            End Get
            Set(value As Int16)
                m_stckart = value
            End Set
        End Property

        Public Property lfm() As Single
            Get
                Return m_lfm
            End Get
            Set(value As Single)
                m_lfm = value
            End Set
        End Property

        Public Property element() As Int16
            Get
                Return m_element
            End Get
            Set(value As Int16)
                m_element = value
            End Set
        End Property

        Public Property feldneu() As Int16
            Get
                Return m_feldneu
            End Get
            Set(value As Int16)
                m_feldneu = value
            End Set
        End Property

        Public Property glasneu() As Int16
            Get
                Return m_glasneu
            End Get
            Set(value As Int16)
                m_glasneu = value
            End Set
        End Property

        Public Property ptrLSPstulpLO() As Int32
            Get
                Return m_ptrLSPstulpLO
            End Get
            Set(value As Int32)
                m_ptrLSPstulpLO = value
            End Set
        End Property

        Public Property ptrLSPstulpRU() As Int32
            Get
                Return m_ptrLSPstulpRU
            End Get
            Set(value As Int32)
                m_ptrLSPstulpRU = value
            End Set
        End Property

        Public Property sGlasleiste() As FixedString
            Get
                Return m_sGlasleiste
            End Get
            Set(value As FixedString)
                ' Keeps sGlasleiste at its declared width of 20 in the same way.
                If value Is Nothing Then Throw New ArgumentNullException(NameOf(value))
                m_sGlasleiste = New FixedString(m_sGlasleiste.Length, value)
            End Set
        End Property

        Public Property iFormelNr() As Int16()
            Get
                ' The getter hands out the record's own array, so writing an element through it
                ' changes this record directly, without passing through the length check in the
                ' setter.
                Return m_iFormelNr
            End Get
            Set(value As Int16())
                ' Only a whole-array assignment is checked. A 3-element array throws
                ' ArgumentOutOfRangeException because m_iFormelNr has 2 elements. A 2-element
                ' array is copied element by element into the existing array, so the caller's
                ' array is not kept.
                If value Is Nothing Then Throw New ArgumentNullException(NameOf(value))
                If m_iFormelNr.Length <> value.Length Then Throw New ArgumentOutOfRangeException(NameOf(value))
                Array.Copy(value, m_iFormelNr, value.Length)
            End Set
        End Property

        Public Property iNichtAuswerten() As Int16
            Get
                Return m_iNichtAuswerten
            End Get
            Set(value As Int16)
                m_iNichtAuswerten = value
            End Set
        End Property

        Public Property sFrei() As FixedString
            Get
                Return m_sFrei
            End Get
            Set(value As FixedString)
                ' Keeps sFrei at its declared width of 84 by building the replacement from
                ' m_sFrei.Length.
                If value Is Nothing Then Throw New ArgumentNullException(NameOf(value))
                m_sFrei = New FixedString(m_sFrei.Length, value)
            End Set
        End Property

        ''' <summary>
        ''' Returns the constant 1 from s_Version for every instance.
        ''' </summary>
        Public ReadOnly Property Version As Int32 Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        ''' <summary>
        ''' Reads the fields in declaration order, matching Serialize and SizeOf exactly. Inserting,
        ''' dropping or reordering one line shifts every later field and breaks the round trip with
        ''' bytes written by Serialize.
        ''' </summary>
        Public Sub Deserialize(transformation() As Byte) Implements ITransformable.Deserialize
            ' The stream wraps the incoming byte array; each Utility.Deserialize call reads the
            ' next field from it.
            Dim Stream As New ArchiveStream(transformation)
            Try
                Utility.Deserialize(Stream, satzken)
                Utility.Deserialize(Stream, atnr)
                Utility.Deserialize(Stream, atnrind)
                Utility.Deserialize(Stream, pos)
                Utility.Deserialize(Stream, posken)
                Utility.Deserialize(Stream, posind)
                Utility.Deserialize(Stream, lfnr)
                Utility.Deserialize(Stream, lauf)
                Utility.Deserialize(Stream, stck)
                Utility.Deserialize(Stream, feld)
                Utility.Deserialize(Stream, glas)
                Utility.Deserialize(Stream, ptrLSP)
                Utility.Deserialize(Stream, br)
                Utility.Deserialize(Stream, hoe)
                Utility.Deserialize(Stream, art)
                Utility.Deserialize(Stream, dnr)
                Utility.Deserialize(Stream, ausftyp)
                Utility.Deserialize(Stream, ausftext)
                Utility.Deserialize(Stream, prnr)
                Utility.Deserialize(Stream, ptrSKO)
                Utility.Deserialize(Stream, stckart)
                Utility.Deserialize(Stream, lfm)
                Utility.Deserialize(Stream, element)
                Utility.Deserialize(Stream, feldneu)
                Utility.Deserialize(Stream, glasneu)
                Utility.Deserialize(Stream, ptrLSPstulpLO)
                Utility.Deserialize(Stream, ptrLSPstulpRU)
                Utility.Deserialize(Stream, sGlasleiste)
                Utility.Deserialize(Stream, iFormelNr)
                Utility.Deserialize(Stream, iNichtAuswerten)
                Utility.Deserialize(Stream, sFrei)
            Finally
                ' Flush and Close run even when a read throws, so the stream is released; any
                ' exception still reaches the caller.
                Stream.Flush()
                Stream.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Starts from a fresh instance, so the new object has its own 2-element iFormelNr and
        ''' FixedStrings of the declared widths, and then copies every field across. Value-type
        ''' fields are copied by plain assignment.
        ''' </summary>
        Public Function Clone() As lsdrecord Implements ISimpleCloneable(Of lsdrecord).Clone
            Dim o = New lsdrecord()

            o.satzken = satzken
            ' atnr.Clone goes through the atnr setter, which wraps it in another new FixedString
            ' of width 8. The copy therefore never holds the source's FixedString instance; the
            ' same holds for the other string fields below.
            o.atnr = atnr.Clone
            o.atnrind = atnrind
            o.pos = pos.Clone
            o.posken = posken
            o.posind = posind
            o.lfnr = lfnr
            o.lauf = lauf
            o.stck = stck
            o.feld = feld
            o.glas = glas
            o.ptrLSP = ptrLSP
            o.br = br
            o.hoe = hoe
            o.art = art
            o.dnr = dnr
            o.ausftyp = ausftyp
            o.ausftext = ausftext.Clone
            o.prnr = prnr.Clone
            o.ptrSKO = ptrSKO
            o.stckart = stckart
            o.lfm = lfm
            o.element = element
            o.feldneu = feldneu
            o.glasneu = glasneu
            o.ptrLSPstulpLO = ptrLSPstulpLO
            o.ptrLSPstulpRU = ptrLSPstulpRU
            o.sGlasleiste = sGlasleiste.Clone
            ' Copies element values into the new object's own array, because the iFormelNr getter
            ' returns that object's internal array; the clone and the source do not share it.
            Array.Copy(iFormelNr, o.iFormelNr, iFormelNr.Length)
            o.iNichtAuswerten = iNichtAuswerten
            o.sFrei = sFrei.Clone

            Return o
        End Function

        ''' <summary>
        ''' Must list the same fields in the same order as Serialize, because Serialize uses this
        ''' sum as the capacity of its stream. Adding a field to one method without the others makes
        ''' the sizes disagree.
        ''' </summary>
        Public Function SizeOf() As Int32 Implements ITransformable.SizeOf
            Dim iSize = 0
            iSize += Utility.SizeOf(satzken)
            iSize += Utility.SizeOf(atnr)
            iSize += Utility.SizeOf(atnrind)
            iSize += Utility.SizeOf(pos)
            iSize += Utility.SizeOf(posken)
            iSize += Utility.SizeOf(posind)
            iSize += Utility.SizeOf(lfnr)
            iSize += Utility.SizeOf(lauf)
            iSize += Utility.SizeOf(stck)
            iSize += Utility.SizeOf(feld)
            iSize += Utility.SizeOf(glas)
            iSize += Utility.SizeOf(ptrLSP)
            iSize += Utility.SizeOf(br)
            iSize += Utility.SizeOf(hoe)
            iSize += Utility.SizeOf(art)
            iSize += Utility.SizeOf(dnr)
            iSize += Utility.SizeOf(ausftyp)
            iSize += Utility.SizeOf(ausftext)
            iSize += Utility.SizeOf(prnr)
            iSize += Utility.SizeOf(ptrSKO)
            iSize += Utility.SizeOf(stckart)
            iSize += Utility.SizeOf(lfm)
            iSize += Utility.SizeOf(element)
            iSize += Utility.SizeOf(feldneu)
            iSize += Utility.SizeOf(glasneu)
            iSize += Utility.SizeOf(ptrLSPstulpLO)
            iSize += Utility.SizeOf(ptrLSPstulpRU)
            iSize += Utility.SizeOf(sGlasleiste)
            iSize += Utility.SizeOf(iFormelNr)
            iSize += Utility.SizeOf(iNichtAuswerten)
            iSize += Utility.SizeOf(sFrei)

            Return iSize
        End Function

        ''' <summary>
        ''' Writes each field's bytes in declaration order, the inverse of Deserialize, and returns
        ''' them as one array.
        ''' </summary>
        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            ' Capacity comes from SizeOf(), which must count exactly the fields written below.
            Dim Stream As New ArchiveStream(SizeOf())
            Dim Result As Byte() = Nothing
            Try
                Stream.WriteBytes(Utility.Serialize(satzken))
                Stream.WriteBytes(Utility.Serialize(atnr))
                Stream.WriteBytes(Utility.Serialize(atnrind))
                Stream.WriteBytes(Utility.Serialize(pos))
                Stream.WriteBytes(Utility.Serialize(posken))
                Stream.WriteBytes(Utility.Serialize(posind))
                Stream.WriteBytes(Utility.Serialize(lfnr))
                Stream.WriteBytes(Utility.Serialize(lauf))
                Stream.WriteBytes(Utility.Serialize(stck))
                Stream.WriteBytes(Utility.Serialize(feld))
                Stream.WriteBytes(Utility.Serialize(glas))
                Stream.WriteBytes(Utility.Serialize(ptrLSP))
                Stream.WriteBytes(Utility.Serialize(br))
                Stream.WriteBytes(Utility.Serialize(hoe))
                Stream.WriteBytes(Utility.Serialize(art))
                Stream.WriteBytes(Utility.Serialize(dnr))
                Stream.WriteBytes(Utility.Serialize(ausftyp))
                Stream.WriteBytes(Utility.Serialize(ausftext))
                Stream.WriteBytes(Utility.Serialize(prnr))
                Stream.WriteBytes(Utility.Serialize(ptrSKO))
                Stream.WriteBytes(Utility.Serialize(stckart))
                Stream.WriteBytes(Utility.Serialize(lfm))
                Stream.WriteBytes(Utility.Serialize(element))
                Stream.WriteBytes(Utility.Serialize(feldneu))
                Stream.WriteBytes(Utility.Serialize(glasneu))
                Stream.WriteBytes(Utility.Serialize(ptrLSPstulpLO))
                Stream.WriteBytes(Utility.Serialize(ptrLSPstulpRU))
                Stream.WriteBytes(Utility.Serialize(sGlasleiste))
                Stream.WriteBytes(Utility.Serialize(iFormelNr))
                Stream.WriteBytes(Utility.Serialize(iNichtAuswerten))
                Stream.WriteBytes(Utility.Serialize(sFrei))

                ' The bytes are taken inside Try, before the Finally block closes the stream. If a
                ' write throws, the exception leaves the function, so the Nothing in Result is
                ' never returned.
                Result = Stream.ToArray
            Finally
                Stream.Flush()
                Stream.Close()
            End Try
            Return Result
        End Function

    End Class

    ''' <summary>
    ''' A small record of one Int16, a 5-element Int16 array and a FixedStringCollection. lserecord
    ''' stores it in its two arrays and passes it to Utility as an ITransformable.
    ''' </summary>
    Public NotInheritable Class lsedaten
        Implements ISimpleCloneable(Of lsedaten)
        Implements ITransformable

        Private Const s_Version As Int32 = 1

        Private m_iIndex As Int16
        ''' <summary>
        ''' Declared with upper bound 4, so the array has 5 elements, indexes 0 to 4. The iAnzahl
        ''' setter requires that length.
        ''' </summary>
        Private m_iAnzahl(4) As Int16
        ''' <summary>
        ''' The collection is built once with 4 and 20. Serialize, SizeOf and Clone all work on
        ''' whatever collection the field holds at that moment.
        ''' </summary>
        Private m_sKurzBez As New FixedStringCollection(4, 20)

        Public Sub New()
            ' Receives the 5-element array created by the field declaration along with 0S; its
            ' length stays 5.
            Utility.Initialize(iAnzahl, 0S)
        End Sub

        Public Sub New(transformation() As Byte)
            ' Field initializers have already created the 5-element array and the collection
            ' before Deserialize fills them from bytes written by Serialize.
            Deserialize(transformation)
        End Sub

        Public Property iIndex() As Int16
            Get
                Return m_iIndex
            End Get
            Set(value As Int16)
                m_iIndex = value
            End Set
        End Property

        Public Property iAnzahl() As Int16()
            Get
                Return m_iAnzahl
            End Get
            Set(value As Int16())
                If value Is Nothing Then Throw New ArgumentNullException(NameOf(value))
                ' A whole-array assignment must have exactly 5 elements, or
                ' ArgumentOutOfRangeException is thrown. Matching values are copied into the
                ' existing array, so the getter keeps returning the same array instance.
                If m_iAnzahl.Length <> value.Length Then Throw New ArgumentOutOfRangeException(NameOf(value))
                Array.Copy(value, m_iAnzahl, value.Length)
            End Set
        End Property

        Public Property sKurzBez() As FixedStringCollection
            Get
                Return m_sKurzBez
            End Get
            Set(value As FixedStringCollection)
                ' This setter checks only for Nothing and stores the caller's collection object
                ' itself instead of rebuilding it. Changes made later through the caller's
                ' reference show up in this record.
                If value Is Nothing Then Throw New ArgumentNullException(NameOf(value))
                m_sKurzBez = value
            End Set
        End Property

        Public ReadOnly Property Version As Int32 Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        ''' <summary>
        ''' Reads iIndex, iAnzahl and sKurzBez in that order, matching Serialize and SizeOf; the
        ''' three must stay in step.
        ''' </summary>
        Public Sub Deserialize(transformation() As Byte) Implements ITransformable.Deserialize
            Dim Stream As New ArchiveStream(transformation)
            Try
                Utility.Deserialize(Stream, iIndex)
                Utility.Deserialize(Stream, iAnzahl)
                Utility.Deserialize(Stream, sKurzBez)
            Finally
                Stream.Flush()
                Stream.Close()
            End Try
        End Sub

        Public Function Clone() As lsedaten Implements ISimpleCloneable(Of lsedaten).Clone
            Dim o = New lsedaten()

            o.iIndex = iIndex
            Array.Copy(iAnzahl, o.iAnzahl, iAnzahl.Length)
            ' Assigns the result of sKurzBez.Clone() rather than the shared reference. Through the
            ' setter above, the clone then holds that object directly.
            o.sKurzBez = sKurzBez.Clone()

            Return o
        End Function

        ''' <summary>
        ''' Sums the three fields in Serialize's order; Serialize uses the total as its stream
        ''' capacity.
        ''' </summary>
        Public Function SizeOf() As Int32 Implements ITransformable.SizeOf
            Dim iSize = 0
            iSize += Utility.SizeOf(iIndex)
            iSize += Utility.SizeOf(iAnzahl)
            iSize += Utility.SizeOf(sKurzBez)

            Return iSize
        End Function

        ''' <summary>
        ''' Writes iIndex, iAnzahl and sKurzBez in the order Deserialize reads them, and takes the
        ''' bytes before the Finally block closes the stream.
        ''' </summary>
        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim Stream As New ArchiveStream(SizeOf())
            Dim Result As Byte() = Nothing
            Try
                Stream.WriteBytes(Utility.Serialize(iIndex))
                Stream.WriteBytes(Utility.Serialize(iAnzahl))
                Stream.WriteBytes(Utility.Serialize(sKurzBez))
                Result = Stream.ToArray
            Finally
                Stream.Flush()
                Stream.Close()
            End Try
            Return Result
        End Function

    End Class

    ''' <summary>
    ''' A record of one Int32 and two arrays of lsedaten. Serialization, sizing and cloning of those
    ''' arrays are handed to Utility, with the arrays viewed as ITransformable().
    ''' </summary>
    Public NotInheritable Class lserecord
        Implements ISimpleCloneable(Of lserecord)
        Implements ITransformable

        Private Const s_Version As Int32 = 1

        Private m_lPtrLSP As Int32
        ''' <summary>
        ''' Upper bound 2 gives each array 3 slots. The setters require exactly 3 elements.
        ''' </summary>
        Private m_tGlasleiste(2) As lsedaten
        Private m_tGlasdicht(2) As lsedaten

        Public Sub New()
            ' Utility.Initialize is given each 3-slot array; until then the slots of a new
            ' lsedaten() hold Nothing.
            Utility.Initialize(tGlasleiste)
            Utility.Initialize(tGlasdicht)
        End Sub

        Public Sub New(transformation() As Byte)
            ' Deserialize receives the two 3-slot arrays exactly as their field declarations
            ' create them, without the Utility.Initialize step of the parameterless constructor.
            Deserialize(transformation)
        End Sub

        Public Property lPtrLSP() As Int32
            Get
                Return m_lPtrLSP
            End Get
            Set(value As Int32)
                m_lPtrLSP = value
            End Set
        End Property

        Public Property tGlasleiste() As lsedaten()
            Get
                Return m_tGlasleiste
            End Get
            Set(value As lsedaten())
                If value Is Nothing Then Throw New ArgumentNullException(NameOf(value))
                ' A whole-array assignment needs exactly 3 elements. Array.Copy on an lsedaten()
                ' copies references, not lsedaten objects, so afterwards this record and the
                ' caller's array point at the same lsedaten instances.
                If m_tGlasleiste.Length <> value.Length Then Throw New ArgumentOutOfRangeException(NameOf(value))
                Array.Copy(value, m_tGlasleiste, value.Length)
            End Set
        End Property

        Public Property tGlasdicht() As lsedaten()
            Get
                Return m_tGlasdicht
            End Get
            Set(value As lsedaten())
                If value Is Nothing Then Throw New ArgumentNullException(NameOf(value))
                ' Same rule for tGlasdicht: the length must be 3, and the copy shares the caller's
                ' lsedaten references.
                If m_tGlasdicht.Length <> value.Length Then Throw New ArgumentOutOfRangeException(NameOf(value))
                Array.Copy(value, m_tGlasdicht, value.Length)
            End Set
        End Property

        Public ReadOnly Property Version As Int32 Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        Public Sub Deserialize(transformation() As Byte) Implements ITransformable.Deserialize
            Dim Stream As New ArchiveStream(transformation)
            Try
                Utility.Deserialize(Stream, lPtrLSP)
                ' Converting lsedaten() to ITransformable() with CType is an array-covariance
                ' reference conversion that returns the same array object, so Utility works on
                ' this record's own slots. Storing an element that is not an lsedaten would raise
                ' ArrayTypeMismatchException.
                Utility.Deserialize(Stream, CType(tGlasleiste, ITransformable()))
                Utility.Deserialize(Stream, CType(tGlasdicht, ITransformable()))
            Finally
                Stream.Flush()
                Stream.Close()
            End Try
        End Sub

        ''' <summary>
        ''' The new instance comes from the parameterless constructor, so its arrays already went
        ''' through Utility.Initialize before Utility.Clone receives them as targets.
        ''' </summary>
        Public Function Clone() As lserecord Implements ISimpleCloneable(Of lserecord).Clone
            Dim o = New lserecord()

            o.lPtrLSP = lPtrLSP
            ' The getter on o returns o's own array, so whatever Utility.Clone writes lands in the
            ' new record rather than in a temporary.
            Utility.Clone(tGlasleiste, o.tGlasleiste)
            Utility.Clone(tGlasdicht, o.tGlasdicht)

            Return o
        End Function

        ''' <summary>
        ''' Sums lPtrLSP and both arrays in Serialize's order, using the same ITransformable() view
        ''' of the arrays as Serialize and Deserialize.
        ''' </summary>
        Public Function SizeOf() As Int32 Implements ITransformable.SizeOf
            Dim iSize = 0
            iSize += Utility.SizeOf(lPtrLSP)
            iSize += Utility.SizeOf(CType(tGlasleiste, ITransformable()))
            iSize += Utility.SizeOf(CType(tGlasdicht, ITransformable()))

            Return iSize
        End Function

        ''' <summary>
        ''' Writes lPtrLSP, then tGlasleiste, then tGlasdicht, the order Deserialize reads them back
        ''' in.
        ''' </summary>
        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim Stream As New ArchiveStream(SizeOf())
            Dim Result As Byte() = Nothing
            Try
                Stream.WriteBytes(Utility.Serialize(lPtrLSP))
                Stream.WriteBytes(Utility.Serialize(CType(tGlasleiste, ITransformable())))
                Stream.WriteBytes(Utility.Serialize(CType(tGlasdicht, ITransformable())))
                Result = Stream.ToArray
            Finally
                Stream.Flush()
                Stream.Close()
            End Try
            Return Result
        End Function

    End Class

    ''' <summary>
    ''' Six Single fields and no strings or arrays, so every member copies by plain assignment and
    ''' the byte layout is the six values in declaration order.
    ''' </summary>
    Public NotInheritable Class lsgbogen
        Implements ISimpleCloneable(Of lsgbogen)
        Implements ITransformable

        Private Const s_Version As Int32 = 1

        Private m_vx As Single
        Private m_vy As Single
        Private m_radius As Single
        Private m_stich As Single
        Private m_mitte As Single
        Private m_sprbr As Single

        ''' <summary>
        ''' Needs no Utility.Initialize call: Single fields default to 0 and there are no arrays or
        ''' fixed-width strings to prepare.
        ''' </summary>
        Public Sub New()
        End Sub

        Public Sub New(transformation() As Byte)
            Deserialize(transformation)
        End Sub

        Public Property vx() As Single
            Get
                Return m_vx
            End Get
            Set(value As Single)
                m_vx = value
            End Set
        End Property

        Public Property vy() As Single
            Get
                Return m_vy
            End Get
            Set(value As Single)
                m_vy = value
            End Set
        End Property

        Public Property radius() As Single
            Get
                Return m_radius
            End Get
            Set(value As Single)
                m_radius = value
            End Set
        End Property

        Public Property stich() As Single
            Get
                Return m_stich
            End Get
            Set(value As Single)
                m_stich = value
            End Set
        End Property

        Public Property mitte() As Single
            Get
                Return m_mitte
            End Get
            Set(value As Single)
                m_mitte = value
            End Set
        End Property

        Public Property sprbr() As Single
            Get
                Return m_sprbr
            End Get
            Set(value As Single)
                m_sprbr = value
            End Set
        End Property

        Public ReadOnly Property Version As Int32 Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        ''' <summary>
        ''' Reads the six values in the order Serialize writes them; swapping two lines would
        ''' silently exchange their values on load.
        ''' </summary>
        Public Sub Deserialize(transformation() As Byte) Implements ITransformable.Deserialize
            Dim Stream As New ArchiveStream(transformation)
            Try
                Utility.Deserialize(Stream, vx)
                Utility.Deserialize(Stream, vy)
                Utility.Deserialize(Stream, radius)
                Utility.Deserialize(Stream, stich)
                Utility.Deserialize(Stream, mitte)
                Utility.Deserialize(Stream, sprbr)
            Finally
                Stream.Flush()
                Stream.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Plain assignment copies each Single, so the clone shares no state with the source.
        ''' </summary>
        Public Function Clone() As lsgbogen Implements ISimpleCloneable(Of lsgbogen).Clone
            Dim o = New lsgbogen()

            o.vx = vx
            o.vy = vy
            o.radius = radius
            o.stich = stich
            o.mitte = mitte
            o.sprbr = sprbr

            Return o
        End Function

        ''' <summary>
        ''' Adds Utility.SizeOf of the six Singles in Serialize's order; Serialize uses the total as
        ''' its stream capacity.
        ''' </summary>
        Public Function SizeOf() As Int32 Implements ITransformable.SizeOf
            Dim iSize = 0
            iSize += Utility.SizeOf(vx)
            iSize += Utility.SizeOf(vy)
            iSize += Utility.SizeOf(radius)
            iSize += Utility.SizeOf(stich)
            iSize += Utility.SizeOf(mitte)
            iSize += Utility.SizeOf(sprbr)

            Return iSize
        End Function

        ''' <summary>
        ''' Writes the six Singles in declaration order and returns the bytes taken before the
        ''' Finally block closes the stream.
        ''' </summary>
        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim Stream As New ArchiveStream(SizeOf())
            Dim Result As Byte() = Nothing
            Try
                Stream.WriteBytes(Utility.Serialize(vx))
                Stream.WriteBytes(Utility.Serialize(vy))
                Stream.WriteBytes(Utility.Serialize(radius))
                Stream.WriteBytes(Utility.Serialize(stich))
                Stream.WriteBytes(Utility.Serialize(mitte))
                Stream.WriteBytes(Utility.Serialize(sprbr))
                Result = Stream.ToArray
            Finally
                Stream.Flush()
                Stream.Close()
            End Try
            Return Result
        End Function

    End Class

End Namespace
