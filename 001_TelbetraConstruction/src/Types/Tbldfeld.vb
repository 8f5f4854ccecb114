' Holds the data of one field: three three-element Short arrays, a single Short field number and a
' three-element array of echtkoord click coordinates, with Clone and byte serialization. Serialize
' writes iElement, iFeldNr, iAnz, iPtrSeite and tKlick in that order into an ArchiveStream sized
' by SizeOf. Deserialize, which the byte-array constructor also uses, reads them back in the same
' order. Every array setter rejects Nothing or a length other than three and copies into the
' arrays the field initializers created.
Namespace Types
    Public NotInheritable Class Tbldfeld : Implements ISimpleCloneable(Of Tbldfeld)
        Implements ITransformable

        ''' <summary>
        ''' New Short(2) {} gives three elements, indices 0 to 2; iAnz and iPtrSeite are sized the
        ''' same way.
        ''' </summary>
        Private m_iElement() As Short = New Short( 2  ) {}           '2,3,3 GF  8  bei einer RTE die Element in U,O,M
        ''' <summary>
        ''' New Short is the Short default, zero.
        ''' </summary>
        Private m_iFeldNr As Short = New Short                            '2  9  Feldnr. bei EL/TA (nur 0/1/2)
        Private m_iAnz() As Short = New Short( 2  ) {}               '2,3,3 GF  8  Anzahl Elementauf U,O,M bei RTE
        Private m_iPtrSeite() As Short = New Short( 2  ) {}          '2,3,3 GF  8  Ptr auf aktuelle Aufkantflaeche

        '     Diese itype muessen je nach der Lage des Feld angeglichen
        '           werden:
        '           1.Gruppe    :
        '           2.Gruppe    : GF: 0 ( nur )
        '           3.Gruppe    : GF: 0-2
        '        Fuer Klick-Koordinaten, falls die Anzahl Klick-Koordinaten
        '      nicht fuer alle Felder reicht
        Private m_tKlick() As echtkoord = New echtkoord( 2  ) {}     '1,3,3 GF 44  Klick-Koordinaten Bel. Einheit
        '                                                63 bytes = 7 7/8 Quadruples

        Private Const s_Version As Integer = 1
        Public Sub New()
            Utility.Initialize(iElement, 0S)
            Utility.Initialize(iAnz, 0S)
            Utility.Initialize(iPtrSeite, 0S)
            ' The three slots of tKlick are Nothing from its initializer when they are passed
            ' here; the byte-array constructor does not make this call.
            Utility.Initialize(tKlick)
        End Sub
        ''' <summary>
        ''' Field initializers run first, so the fixed-length arrays exist before Deserialize fills
        ''' the fields; Utility.Initialize is not called on this path.
        ''' </summary>
        Public Sub New(ByVal transformation() As Byte)
            Deserialize(transformation)
        End Sub

        Public Property iElement As Short()
            Get
                Return m_iElement
            End Get
            Set(ByVal value As Short())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If m_iElement.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_iElement, value.Length)
            End Set
        End Property
        Public Property iFeldNr As Short
            Get
                Return m_iFeldNr
            End Get
            Set(ByVal value As Short)
                m_iFeldNr = value
            End Set
        End Property
        Public Property iAnz As Short()
            Get
                Return m_iAnz
            End Get
            Set(ByVal value As Short())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If m_iAnz.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_iAnz, value.Length)
            End Set
        End Property
        Public Property iPtrSeite As Short()
            Get
                Return m_iPtrSeite
            End Get
            Set(ByVal value As Short())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If m_iPtrSeite.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_iPtrSeite, value.Length)
            End Set
        End Property
        Public Property tKlick As echtkoord()
            Get
                Return m_tKlick
            End Get
            Set(ByVal value As echtkoord())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If m_tKlick.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                ' Array.Copy copies the echtkoord references, so after this setter the instance
                ' and the caller's array point to the same coordinate objects; Clone uses
                ' Utility.Clone for this array instead.
                Array.Copy(value, m_tKlick, value.Length)
            End Set
        End Property

        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
            Dim stream As New Telbetra.Framework.IO.ArchiveStream(transformation)
            Try
                ' The order here must match Serialize and SizeOf exactly; reading iAnz before
                ' iElement, for example, would put the stored element values into the counts.
                Utility.Deserialize(stream, iElement)
                Utility.Deserialize(stream, iFeldNr)
                Utility.Deserialize(stream, iAnz)
                Utility.Deserialize(stream, iPtrSeite)
                Utility.Deserialize(stream, tKlick)
            Finally
                stream.Flush()
                stream.Close()
            End Try
        End Sub

        Public Function Clone() As Tbldfeld Implements ISimpleCloneable(Of Tbldfeld).Clone
            Dim other As New Tbldfeld
            Array.Copy(iElement, other.iElement, iElement.Length)
            other.iFeldNr = iFeldNr
            Array.Copy(iAnz, other.iAnz, iAnz.Length)
            Array.Copy(iPtrSeite, other.iPtrSeite, iPtrSeite.Length)
            ' tKlick goes through Utility.Clone rather than Array.Copy, because a plain copy would
            ' leave both instances sharing echtkoord objects.
            Utility.Clone(tKlick, other.tKlick)
            Return other
        End Function

        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Dim size As Integer = 0
            ' Per-field sizes are summed in serialization order, so the stream can be allocated to
            ' its full length before writing.
            size += Utility.SizeOf(iElement)
            size += Utility.SizeOf(iFeldNr)
            size += Utility.SizeOf(iAnz)
            size += Utility.SizeOf(iPtrSeite)
            size += Utility.SizeOf(tKlick)
            Return size
        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim stream As New Telbetra.Framework.IO.ArchiveStream(SizeOf)
            Dim result() As Byte = Nothing
            Try
                stream.WriteBytes(Utility.Serialize(iElement))
                stream.WriteBytes(Utility.Serialize(iFeldNr))
                stream.WriteBytes(Utility.Serialize(iAnz))
                stream.WriteBytes(Utility.Serialize(iPtrSeite))
                stream.WriteBytes(Utility.Serialize(tKlick))
                ' Taken before Finally closes the stream; if a write throws, Finally still runs
                ' and the exception reaches the caller.
                result = stream.ToArray
            Finally
                stream.Flush()
                stream.Close()
            End Try
            Return result
        End Function
    End Class
End Namespace
