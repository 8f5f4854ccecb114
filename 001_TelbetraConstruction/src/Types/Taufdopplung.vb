' A large record mixes Char flags, Short indexes and counts, Single sizes, Booleans, an echtkoord
' value, a FixedStringCollection and six small fixed-length arrays; its Clone produces a copy that
' shares no array with the original. The array properties hand out the owned array and accept new
' content only as an element copy of matching length, so their lengths never change. The
' object-valued properties tNorm and eck behave differently: their setters replace the stored
' reference, so code holding the old object no longer sees the record's current value. The
' constructor passes each array to Utility.Initialize, and Clone builds its result through that
' constructor before copying every field.
Namespace Types

    Public NotInheritable Class Taufdopplung
        Implements ISimpleCloneable(Of Taufdopplung)

        ''' <summary>
        ''' Char fields without an initializer start as the null character, ChrW(0), until they are
        ''' assigned.
        ''' </summary>
        Private m_kz As Char

        Public Property kz() As Char
            Get
                Return m_kz
            End Get
            Set(value As Char)
                m_kz = value
            End Set
        End Property

        Private m_hz As Char

        Public Property hz() As Char
            Get
                Return m_hz
            End Get
            Set(value As Char)
                m_hz = value
            End Set
        End Property

        Private m_iChange As Short

        Public Property iChange() As Short
            Get
                Return m_iChange
            End Get
            Set(value As Short)
                m_iChange = value
            End Set
        End Property

        Private m_snr As Short

        Public Property snr() As Short
            Get
                Return m_snr
            End Get
            Set(value As Short)
                m_snr = value
            End Set
        End Property

        ''' <summary>
        ''' breite and eDicke are Singles with no range check, so zero or negative sizes are stored
        ''' as given.
        ''' </summary>
        Private m_breite As Single

        Public Property breite() As Single
            Get
                Return m_breite
            End Get
            Set(value As Single)
                m_breite = value
            End Set
        End Property

        Private m_eDicke As Single

        Public Property eDicke() As Single
            Get
                Return m_eDicke
            End Get
            Set(value As Single)
                m_eDicke = value
            End Set
        End Property

        ''' <summary>
        ''' The object is created with the record and guarded by a setter that refuses Nothing, so
        ''' tNorm is never Nothing and Clone can call tNorm.Clone without a check.
        ''' </summary>
        Private m_tNorm As New echtkoord

        Public Property tNorm() As echtkoord
            Get
                Return m_tNorm
            End Get
            Set(value As echtkoord)
                ' The setter stores the given instance itself, not a copy, so later changes made
                ' through the caller's reference show up in this record.
                If value Is Nothing Then Throw New System.ArgumentNullException("value")
                m_tNorm = value
            End Set
        End Property

        Private m_stdptr As Short

        Public Property stdptr() As Short
            Get
                Return m_stdptr
            End Get
            Set(value As Short)
                m_stdptr = value
            End Set
        End Property

        Private m_aptr As Short

        Public Property aptr() As Short
            Get
                Return m_aptr
            End Get
            Set(value As Short)
                m_aptr = value
            End Set
        End Property

        ''' <summary>
        ''' The upper bound of 2 gives three Short entries, index 0 to 2; iEckNr, yUebIdx and yEvIdx
        ''' below have the same three-entry length.
        ''' </summary>
        Private m_vbptr As Short() = New Short(2) {}

        Public Property vbptr() As Short()
            Get
                ' Returns the owned array, so callers can change single entries directly without
                ' passing the length check.
                Return m_vbptr
            End Get
            Set(value As Short())
                ' The setter rejects Nothing and any length other than 3 before copying; a
                ' four-entry array, for example, throws ArgumentOutOfRangeException and the old
                ' values remain.
                If value Is Nothing Then Throw New System.ArgumentNullException("value")
                If m_vbptr.Length <> value.Length Then Throw New System.ArgumentOutOfRangeException("value")
                System.Array.Copy(value, m_vbptr, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' The collection is constructed with the arguments 2 and 1 when the record is created,
        ''' and, like tNorm, it is never Nothing because its setter refuses Nothing.
        ''' </summary>
        Private m_eck As New Telbetra.Construction.Text.FixedStringCollection(2, 1)

        Public Property eck() As Telbetra.Construction.Text.FixedStringCollection
            Get
                Return m_eck
            End Get
            Set(value As Telbetra.Construction.Text.FixedStringCollection)
                ' The setter keeps the caller's collection instance itself, so the record and the
                ' caller share it afterwards.
                If value Is Nothing Then Throw New System.ArgumentNullException("value")
                m_eck = value
            End Set
        End Property

        Private m_tptr As Short

        Public Property tptr() As Short
            Get
                Return m_tptr
            End Get
            Set(value As Short)
                m_tptr = value
            End Set
        End Property

        Private m_fbptr As Short

        Public Property fbptr() As Short
            Get
                Return m_fbptr
            End Get
            Set(value As Short)
                m_fbptr = value
            End Set
        End Property

        Private m_iPtrNF As Short

        Public Property iPtrNF() As Short
            Get
                Return m_iPtrNF
            End Get
            Set(value As Short)
                m_iPtrNF = value
            End Set
        End Property

        ''' <summary>
        ''' Boolean fields default to False, so a new record starts with both flags off.
        ''' </summary>
        Private m_bGeteilt As Boolean

        Public Property bGeteilt() As Boolean
            Get
                Return m_bGeteilt
            End Get
            Set(value As Boolean)
                m_bGeteilt = value
            End Set
        End Property

        Private m_bAusgabeITF As Boolean

        Public Property bAusgabeITF() As Boolean
            Get
                Return m_bAusgabeITF
            End Get
            Set(value As Boolean)
                m_bAusgabeITF = value
            End Set
        End Property

        Private m_iEckNr As Short() = New Short(2) {}

        Public Property iEckNr() As Short()
            Get
                Return m_iEckNr
            End Get
            Set(value As Short())
                If value Is Nothing Then Throw New System.ArgumentNullException("value")
                If m_iEckNr.Length <> value.Length Then Throw New System.ArgumentOutOfRangeException("value")
                System.Array.Copy(value, m_iEckNr, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Byte entries limit each value to the range 0 through 255, unlike the Short arrays around
        ''' it.
        ''' </summary>
        Private m_yUebIdx As Byte() = New Byte(2) {}

        Public Property yUebIdx() As Byte()
            Get
                Return m_yUebIdx
            End Get
            Set(value As Byte())
                If value Is Nothing Then Throw New System.ArgumentNullException("value")
                If m_yUebIdx.Length <> value.Length Then Throw New System.ArgumentOutOfRangeException("value")
                System.Array.Copy(value, m_yUebIdx, value.Length)
            End Set
        End Property

        Private m_yEvIdx As Byte() = New Byte(2) {}

        Public Property yEvIdx() As Byte()
            Get
                Return m_yEvIdx
            End Get
            Set(value As Byte())
                If value Is Nothing Then Throw New System.ArgumentNullException("value")
                If m_yEvIdx.Length <> value.Length Then Throw New System.ArgumentOutOfRangeException("value")
                System.Array.Copy(value, m_yEvIdx, value.Length)
            End Set
        End Property

        Private m_iUrIdx As Short

        Public Property iUrIdx() As Short
            Get
                Return m_iUrIdx
            End Get
            Set(value As Short)
                m_iUrIdx = value
            End Set
        End Property

        Private m_iSchicht As Short

        Public Property iSchicht() As Short
            Get
                Return m_iSchicht
            End Get
            Set(value As Short)
                m_iSchicht = value
            End Set
        End Property

        Private m_iPnr As Short

        Public Property iPnr() As Short
            Get
                Return m_iPnr
            End Get
            Set(value As Short)
                m_iPnr = value
            End Set
        End Property

        Private m_iTeilNr As Short

        Public Property iTeilNr() As Short
            Get
                Return m_iTeilNr
            End Get
            Set(value As Short)
                m_iTeilNr = value
            End Set
        End Property

        Private m_iLieferArt As Short

        Public Property iLieferArt() As Short
            Get
                Return m_iLieferArt
            End Get
            Set(value As Short)
                m_iLieferArt = value
            End Set
        End Property

        Private m_iFeldNr As Short

        Public Property iFeldNr() As Short
            Get
                Return m_iFeldNr
            End Get
            Set(value As Short)
                m_iFeldNr = value
            End Set
        End Property

        ''' <summary>
        ''' Pointer fields such as iPtrZP, iPtrEA and iPtrDV have no range check, so any Short,
        ''' including a negative one, is stored.
        ''' </summary>
        Private m_iPtrZP As Short

        Public Property iPtrZP() As Short
            Get
                Return m_iPtrZP
            End Get
            Set(value As Short)
                m_iPtrZP = value
            End Set
        End Property

        Private m_iPtrEA As Short

        Public Property iPtrEA() As Short
            Get
                Return m_iPtrEA
            End Get
            Set(value As Short)
                m_iPtrEA = value
            End Set
        End Property

        Private m_iPtrDV As Short

        Public Property iPtrDV() As Short
            Get
                Return m_iPtrDV
            End Get
            Set(value As Short)
                m_iPtrDV = value
            End Set
        End Property

        ''' <summary>
        ''' Count and pointer pairs such as iAnzEABG with iPtrEABG, and iAnzDVBG with iPtrDVBG, are
        ''' separate fields, and no member here checks them against each other.
        ''' </summary>
        Private m_iAnzEABG As Short

        Public Property iAnzEABG() As Short
            Get
                Return m_iAnzEABG
            End Get
            Set(value As Short)
                m_iAnzEABG = value
            End Set
        End Property

        Private m_iPtrEABG As Short

        Public Property iPtrEABG() As Short
            Get
                Return m_iPtrEABG
            End Get
            Set(value As Short)
                m_iPtrEABG = value
            End Set
        End Property

        Private m_iAnzDVBG As Short

        Public Property iAnzDVBG() As Short
            Get
                Return m_iAnzDVBG
            End Get
            Set(value As Short)
                m_iAnzDVBG = value
            End Set
        End Property

        Private m_iPtrDVBG As Short

        Public Property iPtrDVBG() As Short
            Get
                Return m_iPtrDVBG
            End Get
            Set(value As Short)
                m_iPtrDVBG = value
            End Set
        End Property

        Private m_iVstWas As Short

        Public Property iVstWas() As Short
            Get
                Return m_iVstWas
            End Get
            Set(value As Short)
                m_iVstWas = value
            End Set
        End Property

        Private m_iVstIdx As Short

        Public Property iVstIdx() As Short
            Get
                Return m_iVstIdx
            End Get
            Set(value As Short)
                m_iVstIdx = value
            End Set
        End Property

        ''' <summary>
        ''' The upper bound of 1 gives two entries, index 0 and index 1, the same length as eZugabe;
        ''' this class does not keep the two arrays in step.
        ''' </summary>
        Private m_iPtrZugabe As Short() = New Short(1) {}

        Public Property iPtrZugabe() As Short()
            Get
                Return m_iPtrZugabe
            End Get
            Set(value As Short())
                If value Is Nothing Then Throw New System.ArgumentNullException("value")
                If m_iPtrZugabe.Length <> value.Length Then Throw New System.ArgumentOutOfRangeException("value")
                System.Array.Copy(value, m_iPtrZugabe, value.Length)
            End Set
        End Property

        Private m_eZugabe As Single() = New Single(1) {}

        Public Property eZugabe() As Single()
            Get
                Return m_eZugabe
            End Get
            Set(value As Single())
                ' A two-entry array is required; for example, {0.5, 1} is accepted and copied,
                ' while a single-entry array throws ArgumentOutOfRangeException.
                If value Is Nothing Then Throw New System.ArgumentNullException("value")
                If m_eZugabe.Length <> value.Length Then Throw New System.ArgumentOutOfRangeException("value")
                System.Array.Copy(value, m_eZugabe, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Every array property goes through Utility.Initialize with a zero of its element type,
        ''' and this also runs for the instance Clone creates before its arrays are overwritten.
        ''' </summary>
        Public Sub New()
            Utility.Initialize(Of Short)(vbptr, CShort((0)))
            Utility.Initialize(Of Short)(iEckNr, CShort((0)))
            Utility.Initialize(Of Byte)(yUebIdx, CByte((0)))
            Utility.Initialize(Of Byte)(yEvIdx, CByte((0)))
            Utility.Initialize(Of Short)(iPtrZugabe, CShort((0)))
            Utility.Initialize(Of Single)(eZugabe, CSng((0)))
        End Sub

        Public Function Clone() As Taufdopplung Implements ISimpleCloneable(Of Taufdopplung).Clone
            Dim r As New Taufdopplung()
            r.kz = kz
            r.hz = hz
            r.iChange = iChange
            r.snr = snr
            r.breite = breite
            r.eDicke = eDicke
            ' The copy gets its own coordinate object from tNorm.Clone, and the tNorm setter
            ' throws if that call returns Nothing.
            r.tNorm = tNorm.Clone()
            r.stdptr = stdptr
            r.aptr = aptr
            ' Copies the three Short entries into r's own array; because Short is a value type
            ' this gives an independent copy, and the same holds for the other Array.Copy lines
            ' below.
            System.Array.Copy(vbptr, r.vbptr, vbptr.Length)
            ' The collection returned by eck.Clone replaces, through the setter, the one r created
            ' in its constructor.
            r.eck = eck.Clone()
            r.tptr = tptr
            r.fbptr = fbptr
            r.iPtrNF = iPtrNF
            ' Boolean, Char and Short fields are copied by value, so no later change to this
            ' record reaches the clone.
            r.bGeteilt = bGeteilt
            r.bAusgabeITF = bAusgabeITF
            System.Array.Copy(iEckNr, r.iEckNr, iEckNr.Length)
            System.Array.Copy(yUebIdx, r.yUebIdx, yUebIdx.Length)
            System.Array.Copy(yEvIdx, r.yEvIdx, yEvIdx.Length)
            r.iUrIdx = iUrIdx
            r.iSchicht = iSchicht
            r.iPnr = iPnr
            r.iTeilNr = iTeilNr
            r.iLieferArt = iLieferArt
            r.iFeldNr = iFeldNr
            r.iPtrZP = iPtrZP
            r.iPtrEA = iPtrEA
            r.iPtrDV = iPtrDV
            r.iAnzEABG = iAnzEABG
            r.iPtrEABG = iPtrEABG
            r.iAnzDVBG = iAnzDVBG
            r.iPtrDVBG = iPtrDVBG
            r.iVstWas = iVstWas
            r.iVstIdx = iVstIdx
            System.Array.Copy(iPtrZugabe, r.iPtrZugabe, iPtrZugabe.Length)
            ' With this line all 36 fields have been copied; any field added to the class must
            ' also be copied here, or clones will carry that field's default value.
            System.Array.Copy(eZugabe, r.eZugabe, eZugabe.Length)
            Return r
        End Function
    End Class

End Namespace
