' Defines a fixed-layout record of 42 fields that can be turned into a byte array, rebuilt from
' one, and copied. Serialize asks SizeOf for the total size, creates an archive stream of that
' capacity, and writes every field's bytes in one fixed order. Deserialize, which the byte-array
' constructor also uses, walks a stream over the given bytes in that same order. Clone copies the
' fields one by one into a fresh instance. Throughout, each FixedString field keeps the width it
' was declared with and the two arrays keep their ten slots, because every setter copies into that
' existing shape.
Namespace Types

    ''' <summary>
    ''' Sealed record type that lists its fields in the same order in five places: the field
    ''' declarations, Deserialize, Clone, SizeOf and Serialize. A field added, removed or moved in
    ''' one of those places has to be changed identically in the other four. Otherwise the bytes
    ''' Serialize writes no longer line up with what Deserialize reads, and Serialize's preallocated
    ''' capacity no longer matches the data it writes.
    ''' </summary>
    Public NotInheritable Class lsbrecord
        Implements ISimpleCloneable(Of lsbrecord), ITransformable

#Region " Constants "

        ''' <summary>
        ''' Reported through the Version property only. Serialize writes no version into the byte
        ''' stream, so nothing in this class can tell which layout a given byte array was written
        ''' with.
        ''' </summary>
        Private Const s_Version As Integer = 1

#End Region

#Region " Members "

        Private m_satzken As Int16
        ''' <summary>
        ''' The number passed here fixes this field's width for the object's whole life (8 for
        ''' atnr), because the atnr setter rebuilds its value at m_atnr.Length. Across the record
        ''' there are twelve FixedString fields, and their declared widths add up to 385.
        ''' </summary>
        Private m_atnr As New Text.FixedString(8)
        Private m_atnrind As Int16
        Private m_posken As Char
        Private m_pos As New Text.FixedString(8)
        Private m_posind As Int16
        Private m_lfnr As Integer
        Private m_stck As Single
        Private m_feld As Int16
        Private m_art As New Text.FixedString(5)
        Private m_typ As New Text.FixedString(8)
        Private m_breite As Single
        Private m_hoehe As Single
        Private m_bschstck As Int16
        Private m_bschlfnr As Int16
        ''' <summary>
        ''' At widths 100 and 180, bstnr and bez are the two widest text fields. Their sizes feed
        ''' into SizeOf like every other field's.
        ''' </summary>
        Private m_bstnr As New Text.FixedString(100)
        Private m_bez As New Text.FixedString(180)
        Private m_epr As Single
        Private m_rab As Single
        Private m_zeit As Single
        Private m_platz As Int16
        Private m_element As Int16
        Private m_feldneu As Int16
        Private m_sSortkz As Char
        Private m_sArtTyp As New Text.FixedString(10)
        Private m_eLaenge1 As Single
        Private m_eLaenge2 As Single
        Private m_eMontagePos As Single
        Private m_iSeiteNr As Int16
        Private m_sBesGruppe As New Text.FixedString(6)
        Private m_iMontageArt As Int16
        Private m_eNettoPreis As Single
        Private m_eGesPreis As Single
        Private m_sRabattGrp As New Text.FixedString(20)
        Private m_rab2 As Single
        Private m_iInGarnitur As Int16
        Private m_sArtGrp As New Text.FixedString(20)
        Private m_sSchenkelInfo As New Text.FixedString(15)
        Private m_iNichtAuswerten As Int16
        ''' <summary>
        ''' A "0 To 9" bound gives ten elements, so each of the two arrays has exactly ten slots.
        ''' The array setters accept only arrays of this same length.
        ''' </summary>
        Private m_iPlatzListe(0 To 9) As Int16
        Private m_eZeitListe(0 To 9) As Single
        Private m_sFrei As New Text.FixedString(5)

#End Region

#Region " Construction "

        ''' <summary>
        ''' Builds an empty record. The two arrays already exist with ten slots each from their
        ''' field initializers, and this constructor passes them to Utility.Initialize together with
        ''' a zero value of the matching element type.
        ''' </summary>
        Public Sub New()
            ' The explicit type argument (Of Int16) ties the call to the array's element type, and
            ' the literal 0S is an Int16 zero to match it. The next line does the same for Single
            ' with 0!.
            Utility.Initialize(Of Int16)(iPlatzListe, 0S)
            Utility.Initialize(Of Single)(eZeitListe, 0!)
        End Sub

        ''' <summary>
        ''' Starts from the field initializers, then overwrites them through Deserialize. The bytes
        ''' must follow the field order and widths that Serialize produces, because Deserialize
        ''' reads them in sequence with no markers between fields.
        ''' </summary>
        Public Sub New(ByVal transformation As Byte())
            Deserialize(transformation)
        End Sub

#End Region

#Region " Properties "

#Region " Metadaten "

        Public Property satzken() As Int16
            Get
                Return m_satzken
            End Get
            Set(ByVal value As Int16)
                m_satzken = value
            End Set
        End Property

        ''' <summary>
        ''' The getter returns the stored FixedString object itself. The setter never stores the
        ''' caller's object; it stores a new FixedString built at the current width.
        ''' </summary>
        Public Property atnr() As Text.FixedString
            Get
                Return m_atnr
            End Get
            Set(ByVal value As Text.FixedString)
                ' A null value is rejected here, before the rebuild on the next line can run. This
                ' keeps m_atnr non-null, which Clone, SizeOf and Serialize depend on because they
                ' use this property without checking for null.
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                ' Passing m_atnr.Length as the width keeps the declared 8 regardless of the
                ' incoming value's own length. For example, assigning a FixedString of width 20
                ' still leaves atnr at width 8.
                m_atnr = New Text.FixedString(m_atnr.Length, value)
            End Set
        End Property

        Public Property atnrind() As Int16
            Get
                Return m_atnrind
            End Get
            Set(ByVal value As Int16)
                m_atnrind = value
            End Set
        End Property

        Public Property posken() As Char
            Get
                Return m_posken
            End Get
            Set(ByVal value As Char)
                m_posken = value
            End Set
        End Property

        Public Property pos() As Text.FixedString
            Get
                Return m_pos
            End Get
            Set(ByVal value As Text.FixedString)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                ' Same rule as atnr: pos stays at its declared width of 8, and the caller's object
                ' is not kept.
                m_pos = New Text.FixedString(m_pos.Length, value)
            End Set
        End Property

        Public Property posind() As Int16
            Get
                Return m_posind
            End Get
            Set(ByVal value As Int16)
                m_posind = value
            End Set
        End Property

        Public Property lfnr() As Integer
            Get
                Return m_lfnr
            End Get
            Set(ByVal value As Integer)
                m_lfnr = value
            End Set
        End Property

        Public Property stck() As Single
            Get
                Return m_stck
            End Get
            Set(ByVal value As Single)
                m_stck = value
            End Set
        End Property

        Public Property feld() As Int16
            Get
                Return m_feld
            End Get
            Set(ByVal value As Int16)
                m_feld = value
            End Set
        End Property

        Public Property art() As Text.FixedString
            Get
                Return m_art
            End Get
            Set(ByVal value As Text.FixedString)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                ' art stays at width 5 and typ on the setter below stays at width 8, whatever
                ' width the assigned values have.
                m_art = New Text.FixedString(m_art.Length, value)
            End Set
        End Property

        Public Property typ() As Text.FixedString
            Get
                Return m_typ
            End Get
            Set(ByVal value As Text.FixedString)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                m_typ = New Text.FixedString(m_typ.Length, value)
            End Set
        End Property

        Public Property breite() As Single
            Get
                Return m_breite
            End Get
            Set(ByVal value As Single)
                m_breite = value
            End Set
        End Property

        Public Property hoehe() As Single
            Get
                Return m_hoehe
            End Get
            Set(ByVal value As Single)
                m_hoehe = value
            End Set
        End Property

        Public Property bschstck() As Int16
            Get
                Return m_bschstck
            End Get
            Set(ByVal value As Int16)
                m_bschstck = value
            End Set
        End Property

        Public Property bschlfnr() As Int16
            Get
                Return m_bschlfnr
            End Get
            Set(ByVal value As Int16)
                m_bschlfnr = value
            End Set
        End Property

        Public Property bstnr() As Text.FixedString
            Get
                Return m_bstnr
            End Get
            Set(ByVal value As Text.FixedString)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                m_bstnr = New Text.FixedString(m_bstnr.Length, value)
            End Set
        End Property

        Public Property bez() As Text.FixedString
            Get
                Return m_bez
            End Get
            Set(ByVal value As Text.FixedString)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                ' bez stays at 180 and bstnr above stays at 100. Text assigned to them is rebuilt
                ' at those widths.
                m_bez = New Text.FixedString(m_bez.Length, value)
            End Set
        End Property

        Public Property epr() As Single
            Get
                Return m_epr
            End Get
            Set(ByVal value As Single)
                m_epr = value
            End Set
        End Property

        Public Property rab() As Single
            Get
                Return m_rab
            End Get
            Set(ByVal value As Single)
                m_rab = value
            End Set
        End Property

        Public Property zeit() As Single
            Get
                Return m_zeit
            End Get
            Set(ByVal value As Single)
                m_zeit = value
            End Set
        End Property

        Public Property platz() As Int16
            Get
                Return m_platz
            End Get
            Set(ByVal value As Int16)
                m_platz = value
            End Set
        End Property

        Public Property element() As Int16
            Get
                Return m_element
            End Get
            Set(ByVal value As Int16)
                m_element = value
            End Set
        End Property

        Public Property feldneu() As Int16
            Get
                Return m_feldneu
            End Get
            Set(ByVal value As Int16)
                m_feldneu = value
            End Set
        End Property

        Public Property sSortkz() As Char
            Get
                Return m_sSortkz
            End Get
            Set(ByVal value As Char)
                m_sSortkz = value
            End Set
        End Property

        Public Property sArtTyp() As Text.FixedString
            Get
                Return m_sArtTyp
            End Get
            Set(ByVal value As Text.FixedString)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                ' The remaining FixedString setters all follow the same pattern: reject null, then
                ' rebuild at the field's existing width. Here that width is 10 for sArtTyp; it is
                ' 6 for sBesGruppe, 20 for sRabattGrp and sArtGrp, 15 for sSchenkelInfo and 5 for
                ' sFrei.
                m_sArtTyp = New Text.FixedString(m_sArtTyp.Length, value)
            End Set
        End Property

        Public Property eLaenge1() As Single
            Get
                Return m_eLaenge1
            End Get
            Set(ByVal value As Single)
                m_eLaenge1 = value
            End Set
        End Property

        Public Property eLaenge2() As Single
            Get
                Return m_eLaenge2
            End Get
            Set(ByVal value As Single)
                m_eLaenge2 = value
            End Set
        End Property

        Public Property eMontagePos() As Single
            Get
                Return m_eMontagePos
            End Get
            Set(ByVal value As Single)
                m_eMontagePos = value
            End Set
        End Property

        Public Property iSeiteNr() As Int16
            Get
                Return m_iSeiteNr
            End Get
            Set(ByVal value As Int16)
                m_iSeiteNr = value
            End Set
        End Property

        Public Property sBesGruppe() As Text.FixedString
            Get
                Return m_sBesGruppe
            End Get
            Set(ByVal value As Text.FixedString)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                m_sBesGruppe = New Text.FixedString(m_sBesGruppe.Length, value)
            End Set
        End Property

        Public Property iMontageArt() As Int16
            Get
                Return m_iMontageArt
            End Get
            Set(ByVal value As Int16)
                m_iMontageArt = value
            End Set
        End Property

        Public Property eNettoPreis() As Single
            Get
                Return m_eNettoPreis
            End Get
            Set(ByVal value As Single)
                m_eNettoPreis = value
            End Set
        End Property

        Public Property eGesPreis() As Single
            Get
                Return m_eGesPreis
            End Get
            Set(ByVal value As Single)
                m_eGesPreis = value
            End Set
        End Property

        Public Property sRabattGrp() As Text.FixedString
            Get
                Return m_sRabattGrp
            End Get
            Set(ByVal value As Text.FixedString)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                m_sRabattGrp = New Text.FixedString(m_sRabattGrp.Length, value)
            End Set
        End Property

        Public Property rab2() As Single
            Get
                Return m_rab2
            End Get
            Set(ByVal value As Single)
                m_rab2 = value
            End Set
        End Property

        Public Property iInGarnitur() As Int16
            Get
                Return m_iInGarnitur
            End Get
            Set(ByVal value As Int16)
                m_iInGarnitur = value
            End Set
        End Property

        Public Property sArtGrp() As Text.FixedString
            Get
                Return m_sArtGrp
            End Get
            Set(ByVal value As Text.FixedString)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                m_sArtGrp = New Text.FixedString(m_sArtGrp.Length, value)
            End Set
        End Property

        Public Property sSchenkelInfo() As Text.FixedString
            Get
                Return m_sSchenkelInfo
            End Get
            Set(ByVal value As Text.FixedString)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                m_sSchenkelInfo = New Text.FixedString(m_sSchenkelInfo.Length, value)
            End Set
        End Property

        Public Property iNichtAuswerten() As Int16
            Get
                Return m_iNichtAuswerten
            End Get
            Set(ByVal value As Int16)
                m_iNichtAuswerten = value
            End Set
        End Property

        ''' <summary>
        ''' The getter hands out the live array rather than a copy, so a caller that writes
        ''' iPlatzListe(3) changes this record directly. Clone depends on this when it copies into
        ''' the new record's arrays.
        ''' </summary>
        Public Property iPlatzListe() As Int16()
            Get
                Return m_iPlatzListe
            End Get
            Set(ByVal value As Int16())
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                ' Only arrays with the same length as the field's array, which is ten, are
                ' accepted. An array of 9 or 11 elements throws ArgumentOutOfRangeException and
                ' leaves the stored values untouched.
                If (m_iPlatzListe.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
                ' Copies element by element into the existing array instead of replacing the
                ' reference. The field therefore keeps pointing at the same array, and the
                ' caller's array stays separate from the record afterwards.
                Array.Copy(value, m_iPlatzListe, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Same contract as iPlatzListe, but for ten Single values: the getter returns the live
        ''' array, and the setter requires a length of ten and copies into place.
        ''' </summary>
        Public Property eZeitListe() As Single()
            Get
                Return m_eZeitListe
            End Get
            Set(ByVal value As Single())
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                If (m_eZeitListe.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_eZeitListe, value.Length)
            End Set
        End Property

        Public Property sFrei() As Text.FixedString
            Get
                Return m_sFrei
            End Get
            Set(ByVal value As Text.FixedString)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                m_sFrei = New Text.FixedString(m_sFrei.Length, value)
            End Set
        End Property

#End Region

#End Region

#Region " ITransformable Member "

        ''' <summary>
        ''' Returns the constant s_Version. The value is not part of the serialized bytes.
        ''' </summary>
        Public ReadOnly Property Version() As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        ''' <summary>
        ''' Rebuilds every field from a byte array in exactly the order Serialize writes them,
        ''' starting with satzken and ending with sFrei. Each read is handed the property rather
        ''' than the backing field, so the FixedString fields and the arrays are passed in with
        ''' their declared widths and lengths.
        ''' </summary>
        Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
            ' The stream wraps the caller's byte array. Each Utility.Deserialize call continues
            ' from wherever the previous one stopped reading.
            Dim arvstream As New Framework.IO.ArchiveStream(transformation)
            Try
                ' The sequence below must stay in step with Serialize. Swapping, for example, the
                ' reads of epr and rab would silently put each value into the other field, because
                ' both are Single and take up the same space.
                Utility.Deserialize(arvstream, satzken)
                Utility.Deserialize(arvstream, atnr)
                Utility.Deserialize(arvstream, atnrind)
                Utility.Deserialize(arvstream, posken)
                Utility.Deserialize(arvstream, pos)
                Utility.Deserialize(arvstream, posind)
                Utility.Deserialize(arvstream, lfnr)
                Utility.Deserialize(arvstream, stck)
                Utility.Deserialize(arvstream, feld)
                Utility.Deserialize(arvstream, art)
                Utility.Deserialize(arvstream, typ)
                Utility.Deserialize(arvstream, breite)
                Utility.Deserialize(arvstream, hoehe)
                Utility.Deserialize(arvstream, bschstck)
                Utility.Deserialize(arvstream, bschlfnr)
                Utility.Deserialize(arvstream, bstnr)
                Utility.Deserialize(arvstream, bez)
                Utility.Deserialize(arvstream, epr)
                Utility.Deserialize(arvstream, rab)
                Utility.Deserialize(arvstream, zeit)
                Utility.Deserialize(arvstream, platz)
                Utility.Deserialize(arvstream, element)
                Utility.Deserialize(arvstream, feldneu)
                Utility.Deserialize(arvstream, sSortkz)
                Utility.Deserialize(arvstream, sArtTyp)
                Utility.Deserialize(arvstream, eLaenge1)
                Utility.Deserialize(arvstream, eLaenge2)
                Utility.Deserialize(arvstream, eMontagePos)
                Utility.Deserialize(arvstream, iSeiteNr)
                Utility.Deserialize(arvstream, sBesGruppe)
                Utility.Deserialize(arvstream, iMontageArt)
                Utility.Deserialize(arvstream, eNettoPreis)
                Utility.Deserialize(arvstream, eGesPreis)
                Utility.Deserialize(arvstream, sRabattGrp)
                Utility.Deserialize(arvstream, rab2)
                Utility.Deserialize(arvstream, iInGarnitur)
                Utility.Deserialize(arvstream, sArtGrp)
                Utility.Deserialize(arvstream, sSchenkelInfo)
                Utility.Deserialize(arvstream, iNichtAuswerten)
                ' The element type is spelled out for the two arrays, just as Serialize and SizeOf
                ' do for the same fields.
                Utility.Deserialize(Of Int16)(arvstream, iPlatzListe)
                Utility.Deserialize(Of Single)(arvstream, eZeitListe)
                Utility.Deserialize(arvstream, sFrei)
            Finally
                ' Runs even when a read throws partway through, for example on a byte array
                ' shorter than the layout expects. The stream is flushed and closed in every case,
                ' and the exception still propagates to the caller.
                arvstream.Flush()
                arvstream.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Produces a copy that shares no FixedString or array instance with the original record.
        ''' Value-typed fields such as Int16, Single, Integer and Char are copied directly.
        ''' </summary>
        Public Function Clone() As lsbrecord Implements ISimpleCloneable(Of lsbrecord).Clone
            ' The default constructor gives the copy its own ten-slot arrays and its own
            ' FixedString fields at the declared widths. The assignments below then fill them in.
            Dim reTypeCloneable As New lsbrecord

            reTypeCloneable.satzken = satzken
            ' Each FixedString is cloned and then passed through the copy's setter, which rebuilds
            ' it once more at the copy's own width. The copy therefore ends up with the same
            ' widths as the original.
            reTypeCloneable.atnr = atnr.Clone
            reTypeCloneable.atnrind = atnrind
            reTypeCloneable.posken = posken
            reTypeCloneable.pos = pos.Clone
            reTypeCloneable.posind = posind
            reTypeCloneable.lfnr = lfnr
            reTypeCloneable.stck = stck
            reTypeCloneable.feld = feld
            reTypeCloneable.art = art.Clone
            reTypeCloneable.typ = typ.Clone
            reTypeCloneable.breite = breite
            reTypeCloneable.hoehe = hoehe
            reTypeCloneable.bschstck = bschstck
            reTypeCloneable.bschlfnr = bschlfnr
            reTypeCloneable.bstnr = bstnr.Clone
            reTypeCloneable.bez = bez.Clone
            reTypeCloneable.epr = epr
            reTypeCloneable.rab = rab
            reTypeCloneable.zeit = zeit
            reTypeCloneable.platz = platz
            reTypeCloneable.element = element
            reTypeCloneable.feldneu = feldneu
            reTypeCloneable.sSortkz = sSortkz
            reTypeCloneable.sArtTyp = sArtTyp.Clone
            reTypeCloneable.eLaenge1 = eLaenge1
            reTypeCloneable.eLaenge2 = eLaenge2
            reTypeCloneable.eMontagePos = eMontagePos
            reTypeCloneable.iSeiteNr = iSeiteNr
            reTypeCloneable.sBesGruppe = sBesGruppe.Clone
            reTypeCloneable.iMontageArt = iMontageArt
            reTypeCloneable.eNettoPreis = eNettoPreis
            reTypeCloneable.eGesPreis = eGesPreis
            reTypeCloneable.sRabattGrp = sRabattGrp.Clone
            reTypeCloneable.rab2 = rab2
            reTypeCloneable.iInGarnitur = iInGarnitur
            reTypeCloneable.sArtGrp = sArtGrp.Clone
            reTypeCloneable.sSchenkelInfo = sSchenkelInfo.Clone
            reTypeCloneable.iNichtAuswerten = iNichtAuswerten
            ' Array.Copy writes into the arrays the new instance already owns. After this, a
            ' change made through one record's iPlatzListe or eZeitListe does not show up in the
            ' other.
            Array.Copy(iPlatzListe, reTypeCloneable.iPlatzListe, iPlatzListe.Length)
            Array.Copy(eZeitListe, reTypeCloneable.eZeitListe, eZeitListe.Length)
            reTypeCloneable.sFrei = sFrei.Clone

            Return reTypeCloneable
        End Function

        ''' <summary>
        ''' Returns the total byte size of the serialized form, which Serialize uses as the capacity
        ''' of its stream. The terms follow the same field order and the same per-field types as
        ''' Serialize.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            ' The leading "0 +" lets every field term sit on its own continued line in the same
            ' shape. Each value-typed field is sized with an explicit type argument, while each
            ' FixedString is sized from its own instance and so reflects its declared width.
            Return 0 + _
                Utility.SizeOf(Of Int16)(satzken) + _
                Utility.SizeOf(atnr) + _
                Utility.SizeOf(Of Int16)(atnrind) + _
                Utility.SizeOf(Of Char)(posken) + _
                Utility.SizeOf(pos) + _
                Utility.SizeOf(Of Int16)(posind) + _
                Utility.SizeOf(Of Integer)(lfnr) + _
                Utility.SizeOf(Of Single)(stck) + _
                Utility.SizeOf(Of Int16)(feld) + _
                Utility.SizeOf(art) + _
                Utility.SizeOf(typ) + _
                Utility.SizeOf(Of Single)(breite) + _
                Utility.SizeOf(Of Single)(hoehe) + _
                Utility.SizeOf(Of Int16)(bschstck) + _
                Utility.SizeOf(Of Int16)(bschlfnr) + _
                Utility.SizeOf(bstnr) + _
                Utility.SizeOf(bez) + _
                Utility.SizeOf(Of Single)(epr) + _
                Utility.SizeOf(Of Single)(rab) + _
                Utility.SizeOf(Of Single)(zeit) + _
                Utility.SizeOf(Of Int16)(platz) + _
                Utility.SizeOf(Of Int16)(element) + _
                Utility.SizeOf(Of Int16)(feldneu) + _
                Utility.SizeOf(Of Char)(sSortkz) + _
                Utility.SizeOf(sArtTyp) + _
                Utility.SizeOf(Of Single)(eLaenge1) + _
                Utility.SizeOf(Of Single)(eLaenge2) + _
                Utility.SizeOf(Of Single)(eMontagePos) + _
                Utility.SizeOf(Of Int16)(iSeiteNr) + _
                Utility.SizeOf(sBesGruppe) + _
                Utility.SizeOf(Of Int16)(iMontageArt) + _
                Utility.SizeOf(Of Single)(eNettoPreis) + _
                Utility.SizeOf(Of Single)(eGesPreis) + _
                Utility.SizeOf(sRabattGrp) + _
                Utility.SizeOf(Of Single)(rab2) + _
                Utility.SizeOf(Of Int16)(iInGarnitur) + _
                Utility.SizeOf(sArtGrp) + _
                Utility.SizeOf(sSchenkelInfo) + _
                Utility.SizeOf(Of Int16)(iNichtAuswerten) + _
                Utility.SizeOf(Of Int16)(iPlatzListe) + _
                Utility.SizeOf(Of Single)(eZeitListe) + _
                Utility.SizeOf(sFrei)
        End Function

        ''' <summary>
        ''' Writes all 42 fields into a stream created with capacity SizeOf, then returns the
        ''' accumulated bytes. Deserialize must read them back in this exact sequence.
        ''' </summary>
        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            ' The capacity comes from SizeOf, which lists the same fields with the same types.
            ' When a field is changed here, SizeOf must be updated to match.
            Dim arvstream As New Framework.IO.ArchiveStream(SizeOf)
            Dim retValue As Byte() = Nothing

            Try
                arvstream.WriteBytes(Utility.Serialize(Of Int16)(satzken))
                arvstream.WriteBytes(Utility.Serialize(atnr))
                arvstream.WriteBytes(Utility.Serialize(Of Int16)(atnrind))
                arvstream.WriteBytes(Utility.Serialize(Of Char)(posken))
                arvstream.WriteBytes(Utility.Serialize(pos))
                arvstream.WriteBytes(Utility.Serialize(Of Int16)(posind))
                arvstream.WriteBytes(Utility.Serialize(Of Integer)(lfnr))
                arvstream.WriteBytes(Utility.Serialize(Of Single)(stck))
                arvstream.WriteBytes(Utility.Serialize(Of Int16)(feld))
                arvstream.WriteBytes(Utility.Serialize(art))
                arvstream.WriteBytes(Utility.Serialize(typ))
                arvstream.WriteBytes(Utility.Serialize(Of Single)(breite))
                arvstream.WriteBytes(Utility.Serialize(Of Single)(hoehe))
                arvstream.WriteBytes(Utility.Serialize(Of Int16)(bschstck))
                arvstream.WriteBytes(Utility.Serialize(Of Int16)(bschlfnr))
                arvstream.WriteBytes(Utility.Serialize(bstnr))
                arvstream.WriteBytes(Utility.Serialize(bez))
                arvstream.WriteBytes(Utility.Serialize(Of Single)(epr))
                arvstream.WriteBytes(Utility.Serialize(Of Single)(rab))
                arvstream.WriteBytes(Utility.Serialize(Of Single)(zeit))
                arvstream.WriteBytes(Utility.Serialize(Of Int16)(platz))
                arvstream.WriteBytes(Utility.Serialize(Of Int16)(element))
                arvstream.WriteBytes(Utility.Serialize(Of Int16)(feldneu))
                arvstream.WriteBytes(Utility.Serialize(Of Char)(sSortkz))
                arvstream.WriteBytes(Utility.Serialize(sArtTyp))
                arvstream.WriteBytes(Utility.Serialize(Of Single)(eLaenge1))
                arvstream.WriteBytes(Utility.Serialize(Of Single)(eLaenge2))
                arvstream.WriteBytes(Utility.Serialize(Of Single)(eMontagePos))
                arvstream.WriteBytes(Utility.Serialize(Of Int16)(iSeiteNr))
                arvstream.WriteBytes(Utility.Serialize(sBesGruppe))
                arvstream.WriteBytes(Utility.Serialize(Of Int16)(iMontageArt))
                arvstream.WriteBytes(Utility.Serialize(Of Single)(eNettoPreis))
                arvstream.WriteBytes(Utility.Serialize(Of Single)(eGesPreis))
                arvstream.WriteBytes(Utility.Serialize(sRabattGrp))
                arvstream.WriteBytes(Utility.Serialize(Of Single)(rab2))
                arvstream.WriteBytes(Utility.Serialize(Of Int16)(iInGarnitur))
                arvstream.WriteBytes(Utility.Serialize(sArtGrp))
                arvstream.WriteBytes(Utility.Serialize(sSchenkelInfo))
                arvstream.WriteBytes(Utility.Serialize(Of Int16)(iNichtAuswerten))
                ' Each array is written as a whole, using its element type. Because both setters
                ' require a length of ten, every record writes exactly ten Int16 and ten Single
                ' values here.
                arvstream.WriteBytes(Utility.Serialize(Of Int16)(iPlatzListe))
                arvstream.WriteBytes(Utility.Serialize(Of Single)(eZeitListe))
                arvstream.WriteBytes(Utility.Serialize(sFrei))
                ' The bytes are taken inside the Try, before the Finally block closes the stream.
                ' If any write throws, this line is never reached and the exception propagates
                ' instead.
                retValue = arvstream.ToArray
            Finally
                ' The stream is flushed and closed on both success and failure, so no exit path
                ' leaves it open.
                arvstream.Flush()
                arvstream.Close()
            End Try

            ' Normally holds the bytes taken from the stream. Any exception thrown in the Try
            ' propagates past this line, so Nothing is never returned.
            Return retValue
        End Function

#End Region

    End Class

End Namespace
