' Holds one fixed-layout binary record of six fields and converts it to and from a byte array with
' ArchiveStream and the Utility helpers. Unlike the other record types alongside it, this one has
' no kz field, and its x and vs arrays hold two elements each. Serialize, Deserialize and SizeOf
' handle the fields in the same order, and Clone copies each field into a new instance, so these
' four methods must change together. The array setters copy into the existing arrays, so both
' lengths stay at two.
Imports Telbetra.Framework.IO

Namespace Types
    Public NotInheritable Class UMTMKfalz
        Implements ISimpleCloneable(Of UMTMKfalz)
        Implements ITransformable

        ' Felder

        Private Const s_Version As Integer = 1

        ''' <summary>
        ''' Initializers give each scalar field its own object before either constructor body runs.
        ''' </summary>
        Private m_satzart As Byte2 = New Byte2
        Private m_lgtype As Byte2 = New Byte2
        ''' <summary>
        ''' An upper bound of 1 gives two elements, indices 0 and 1, and m_vs matches it.
        ''' </summary>
        Private m_x(1) As Byte4
        Private m_vs(1) As Byte4
        Private m_kbez As Byte11 = New Byte11
        Private m_skizze As Byte8S = New Byte8S

        ' Konstruktoren

        Public Sub New()
            ' Only this constructor passes the arrays to Utility.Initialize. Until then, both
            ' slots of each declared array hold Nothing.
            Utility.Initialize(x)
            Utility.Initialize(vs)
        End Sub

        Public Sub New(ByVal transformation As Byte())
            ' Every field is read from the bytes in layout order, and this path does not call
            ' Utility.Initialize.
            Me.Deserialize(transformation)
        End Sub

        ' Eigenschaften

        Public Property satzart As Byte2
            Get
                Return Me.m_satzart
            End Get
            Set(ByVal value As Byte2)
                ' Nothing is refused because Clone, SizeOf and Serialize use this value without a
                ' check.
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
        Public Property x As Byte4()
            Get
                ' Hands out the internal array, so callers can change its elements in place.
                Return Me.m_x
            End Get
            Set(ByVal value As Byte4())
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                ' A one- or three-element array is refused against the two-element m_x. A matching
                ' array is copied into the existing array instead of replacing it.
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
        Public Property kbez As Byte11
            Get
                Return Me.m_kbez
            End Get
            Set(ByVal value As Byte11)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                Me.m_kbez = value
            End Set
        End Property
        Public Property skizze As Byte8S
            Get
                Return Me.m_skizze
            End Get
            Set(ByVal value As Byte8S)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                Me.m_skizze = value
            End Set
        End Property

        ' Methoden

        ''' <summary>
        ''' Transformation auspacken.
        ''' </summary>
        Public Sub Deserialize(ByVal transformation As Byte()) Implements ITransformable.Deserialize
            ' Reads the six fields in exactly the order Serialize writes them, ending with kbez
            ' and then skizze.
            Dim strm As New ArchiveStream(transformation)
            Try
                Utility.Deserialize(strm, satzart)
                Utility.Deserialize(strm, lgtype)
                Utility.Deserialize(strm, x)
                Utility.Deserialize(strm, vs)
                Utility.Deserialize(strm, kbez)
                Utility.Deserialize(strm, skizze)
            Finally
                ' The stream is closed in Finally whether every read succeeds or one throws.
                strm.Flush()
                strm.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Effiziente Kopie erstellen.
        ''' </summary>
        Public Function Clone() As UMTMKfalz Implements ISimpleCloneable(Of UMTMKfalz).Clone
            ' The new instance supplies its own two-element arrays as targets for Utility.Clone,
            ' so the copy does not share the source's arrays.
            Dim udtData As New UMTMKfalz
            udtData.satzart = Me.satzart.Clone
            udtData.lgtype = Me.lgtype.Clone
            Utility.Clone(Me.x, udtData.x)
            Utility.Clone(Me.vs, udtData.vs)
            udtData.kbez = Me.kbez.Clone
            udtData.skizze = Me.skizze.Clone
            Return udtData
        End Function

        ''' <summary>
        ''' Gibt die Versionsnummer zurück.
        ''' </summary>
        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get
                ' Same for every instance, and Serialize does not write it.
                Return s_Version
            End Get
        End Property

        ''' <summary>
        ''' Gibt die Größe der Datenstruktur in Bytes zurück.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            ' Sums Utility's size for each field in layout order. Serialize passes the total to
            ' ArchiveStream.
            Dim ret As Integer = 0
            ret += Utility.SizeOf(satzart)
            ret += Utility.SizeOf(lgtype)
            ret += Utility.SizeOf(x)
            ret += Utility.SizeOf(vs)
            ret += Utility.SizeOf(kbez)
            ret += Utility.SizeOf(skizze)
            Return ret
        End Function

        ''' <summary>
        ''' Transformation einpacken.
        ''' </summary>
        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            ' Computes the size from the current field values before the first write.
            Dim ms As New ArchiveStream(Me.SizeOf)
            Dim ret As Byte() = Nothing
            Try
                ms.WriteBytes(Utility.Serialize(satzart))
                ms.WriteBytes(Utility.Serialize(lgtype))
                ms.WriteBytes(Utility.Serialize(x))
                ms.WriteBytes(Utility.Serialize(vs))
                ms.WriteBytes(Utility.Serialize(kbez))
                ms.WriteBytes(Utility.Serialize(skizze))
                ' Taken before Finally closes the stream. A failed write throws out of the method,
                ' and no array is returned.
                ret = ms.ToArray
            Finally
                ms.Flush()
                ms.Close()
            End Try
            Return ret
        End Function

    End Class
End Namespace
