' Holds one fixed-layout binary record of eight fields and converts it to and from a byte array
' via ArchiveStream and Utility. It uses the same sequence as UMTMK3punkte but with five-element x
' and vs arrays. Serialize and Deserialize handle the fields in one shared order, SizeOf totals
' them in that order, and Clone copies them one by one into a new instance. Those four methods
' must be kept in step whenever a field changes. The array setters copy into the existing arrays,
' which keeps the five-element length set at construction.
Imports Telbetra.Framework.IO

Namespace Types
    Public NotInheritable Class UMTMK5punkte
        Implements ISimpleCloneable(Of UMTMK5punkte)
        Implements ITransformable

        ' Felder

        Private Const s_Version As Integer = 1

        Private m_satzart As Byte2 = New Byte2
        Private m_lgtype As Byte2 = New Byte2
        Private m_kz As Byte1 = New Byte1
        ''' <summary>
        ''' An upper bound of 4 yields five elements, indices 0 through 4, and m_vs below matches
        ''' it.
        ''' </summary>
        Private m_x(4) As Byte4
        Private m_vs(4) As Byte4
        Private m_awinkel As Byte4 = New Byte4
        Private m_lfdnr As Byte2 = New Byte2
        Private m_lspnr As Byte4 = New Byte4

        ' Konstruktoren

        Public Sub New()
            ' Declaring the arrays leaves their five slots at Nothing. This constructor, and only
            ' this one, passes them to Utility.Initialize.
            Utility.Initialize(x)
            Utility.Initialize(vs)
        End Sub

        Public Sub New(ByVal transformation As Byte())
            ' Every value comes from the bytes, read in layout order, and Utility.Initialize is
            ' not called on this path.
            Me.Deserialize(transformation)
        End Sub

        ' Eigenschaften

        Public Property satzart As Byte2
            Get
                Return Me.m_satzart
            End Get
            Set(ByVal value As Byte2)
                ' Without this check, Clone would call Clone on Nothing, and SizeOf and Serialize
                ' would receive Nothing.
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                Me.m_satzart = value
            End Set
        End Property
        Public Property lgtype As Byte2
            Get
                Return Me.m_lgtype
            End Get
            Set(ByVal value As Byte2)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                Me.m_lgtype = value
            End Set
        End Property
        Public Property kz As Byte1
            Get
                Return Me.m_kz
            End Get
            Set(ByVal value As Byte1)
                Me.m_kz = value
            End Set
        End Property
        Public Property x As Byte4()
            Get
                ' Returns the internal array, not a copy, so writes to its elements change this
                ' record directly.
                Return Me.m_x
            End Get
            Set(ByVal value As Byte4())
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                ' A four- or six-element array is refused against the five-element m_x. An
                ' accepted array has its elements copied into m_x, which stays the same array
                ' object.
                If (Me.m_x.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, Me.m_x, value.Length)
            End Set
        End Property
        Public Property vs As Byte4()
            Get
                Return Me.m_vs
            End Get
            Set(ByVal value As Byte4())
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                If (Me.m_vs.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, Me.m_vs, value.Length)
            End Set
        End Property
        Public Property awinkel As Byte4
            Get
                Return Me.m_awinkel
            End Get
            Set(ByVal value As Byte4)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                Me.m_awinkel = value
            End Set
        End Property
        Public Property lfdnr As Byte2
            Get
                Return Me.m_lfdnr
            End Get
            Set(ByVal value As Byte2)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                Me.m_lfdnr = value
            End Set
        End Property
        Public Property lspnr As Byte4
            Get
                Return Me.m_lspnr
            End Get
            Set(ByVal value As Byte4)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                Me.m_lspnr = value
            End Set
        End Property

        ' Methoden

        ''' <summary>
        ''' Transformation auspacken.
        ''' </summary>
        Public Sub Deserialize(ByVal transformation As Byte()) Implements ITransformable.Deserialize
            ' Opens a reader over the bytes and consumes one field per call, in the same order
            ' Serialize writes them.
            Dim strm As New ArchiveStream(transformation)
            Try
                Utility.Deserialize(strm, satzart)
                Utility.Deserialize(strm, lgtype)
                Utility.Deserialize(strm, kz)
                Utility.Deserialize(strm, x)
                Utility.Deserialize(strm, vs)
                Utility.Deserialize(strm, awinkel)
                Utility.Deserialize(strm, lfdnr)
                Utility.Deserialize(strm, lspnr)
            Finally
                ' Closing in Finally releases the stream whether the reads succeed or one of them
                ' throws.
                strm.Flush()
                strm.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Effiziente Kopie erstellen.
        ''' </summary>
        Public Function Clone() As UMTMK5punkte Implements ISimpleCloneable(Of UMTMK5punkte).Clone
            ' The new instance already owns five-element arrays from its constructor, and these
            ' serve as targets for Utility.Clone below.
            Dim udtData As New UMTMK5punkte
            udtData.satzart = Me.satzart.Clone
            udtData.lgtype = Me.lgtype.Clone
            udtData.kz = Me.kz
            Utility.Clone(Me.x, udtData.x)
            Utility.Clone(Me.vs, udtData.vs)
            udtData.awinkel = Me.awinkel.Clone
            udtData.lfdnr = Me.lfdnr.Clone
            udtData.lspnr = Me.lspnr.Clone
            Return udtData
        End Function

        ''' <summary>
        ''' Gibt die Versionsnummer zurück.
        ''' </summary>
        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get
                ' The constant is the same for every instance and is not included in Serialize's
                ' output.
                Return s_Version
            End Get
        End Property

        ''' <summary>
        ''' Gibt die Größe der Datenstruktur in Bytes zurück.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            ' Totals the field sizes Utility reports, in layout order. Serialize uses this total
            ' when it creates its stream.
            Dim ret As Integer = 0
            ret += Utility.SizeOf(satzart)
            ret += Utility.SizeOf(lgtype)
            ret += Utility.SizeOf(kz)
            ret += Utility.SizeOf(x)
            ret += Utility.SizeOf(vs)
            ret += Utility.SizeOf(awinkel)
            ret += Utility.SizeOf(lfdnr)
            ret += Utility.SizeOf(lspnr)
            Return ret
        End Function

        ''' <summary>
        ''' Transformation einpacken.
        ''' </summary>
        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            ' The size is computed from the current field values before any byte is written.
            Dim ms As New ArchiveStream(Me.SizeOf)
            Dim ret As Byte() = Nothing
            Try
                ms.WriteBytes(Utility.Serialize(satzart))
                ms.WriteBytes(Utility.Serialize(lgtype))
                ms.WriteBytes(Utility.Serialize(kz))
                ms.WriteBytes(Utility.Serialize(x))
                ms.WriteBytes(Utility.Serialize(vs))
                ms.WriteBytes(Utility.Serialize(awinkel))
                ms.WriteBytes(Utility.Serialize(lfdnr))
                ms.WriteBytes(Utility.Serialize(lspnr))
                ' Taken before the stream is closed in Finally. If a write throws, no array is
                ' returned and the exception passes to the caller.
                ret = ms.ToArray
            Finally
                ms.Flush()
                ms.Close()
            End Try
            Return ret
        End Function

    End Class
End Namespace
