' Holds one fixed-layout binary record of eleven fields and converts it to and from a byte array
' with ArchiveStream and the Utility helpers. Deserialize, Serialize and SizeOf each walk the
' fields in declaration order, starting with the same three scalars and two-element x and vs
' arrays as the other record types and ending with an eight-element frei array. Clone copies the
' same fields into a new instance, so any change to the layout must be made in all four methods.
' Each of the three array setters copies into the existing array, which keeps the lengths at two,
' two and eight.
Imports Telbetra.Framework.IO

Namespace Types
    Public NotInheritable Class UMTMKbeschlag
        Implements ISimpleCloneable(Of UMTMKbeschlag)
        Implements ITransformable

        ' Felder

        Private Const s_Version As Integer = 1

        ''' <summary>
        ''' Every scalar field gets its object from an initializer, which runs before either
        ''' constructor body.
        ''' </summary>
        Private m_satzart As Byte2 = New Byte2
        Private m_lgtype As Byte2 = New Byte2
        Private m_kz As Byte1 = New Byte1
        ''' <summary>
        ''' An upper bound of 1 gives two elements, indices 0 and 1, and m_vs below has the same
        ''' two.
        ''' </summary>
        Private m_x(1) As Byte4
        Private m_vs(1) As Byte4
        Private m_feldnr As Byte2 = New Byte2
        Private m_kbez As Byte5 = New Byte5
        Private m_breite As Byte4 = New Byte4
        Private m_hoehe As Byte4 = New Byte4
        Private m_lPtrLSM As Byte4 = New Byte4
        ''' <summary>
        ''' An upper bound of 7 gives eight elements, indices 0 to 7. This is the last field in the
        ''' byte layout.
        ''' </summary>
        Private m_frei(7) As Byte1

        ' Konstruktoren

        Public Sub New()
            ' Only the parameterless constructor passes x, vs and frei to Utility.Initialize.
            ' Until then their slots hold the element type's default.
            Utility.Initialize(x)
            Utility.Initialize(vs)
            Utility.Initialize(frei)
        End Sub

        Public Sub New(ByVal transformation As Byte())
            ' Fills all eleven fields from the bytes in layout order, without the
            ' Utility.Initialize step of the other constructor.
            Me.Deserialize(transformation)
        End Sub

        ' Eigenschaften

        Public Property satzart As Byte2
            Get
                Return Me.m_satzart
            End Get
            Set(ByVal value As Byte2)
                ' Refusing Nothing keeps Clone, SizeOf and Serialize from receiving a missing
                ' field. The other reference-checked setters below follow the same rule.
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
                ' The returned array is the internal one, so element edits made by a caller take
                ' effect without going through the setter.
                Return Me.m_x
            End Get
            Set(ByVal value As Byte4())
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                ' For instance, a three-element array is refused because m_x has two. A matching
                ' array is copied into m_x element by element, leaving the same array object in
                ' place.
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
        Public Property feldnr As Byte2
            Get
                Return Me.m_feldnr
            End Get
            Set(ByVal value As Byte2)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                Me.m_feldnr = value
            End Set
        End Property
        Public Property kbez As Byte5
            Get
                Return Me.m_kbez
            End Get
            Set(ByVal value As Byte5)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                Me.m_kbez = value
            End Set
        End Property
        Public Property breite As Byte4
            Get
                Return Me.m_breite
            End Get
            Set(ByVal value As Byte4)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                Me.m_breite = value
            End Set
        End Property
        Public Property hoehe As Byte4
            Get
                Return Me.m_hoehe
            End Get
            Set(ByVal value As Byte4)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                Me.m_hoehe = value
            End Set
        End Property
        Public Property lPtrLSM As Byte4
            Get
                Return Me.m_lPtrLSM
            End Get
            Set(ByVal value As Byte4)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                Me.m_lPtrLSM = value
            End Set
        End Property
        Public Property frei As Byte1()
            Get
                Return Me.m_frei
            End Get
            Set(ByVal value As Byte1())
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                ' Keeps frei at eight elements. A seven- or nine-element array throws, and an
                ' eight-element one is copied into the existing m_frei.
                If (Me.m_frei.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, Me.m_frei, value.Length)
            End Set
        End Property

        ' Methoden

        ''' <summary>
        ''' Transformation auspacken.
        ''' </summary>
        Public Sub Deserialize(ByVal transformation As Byte()) Implements ITransformable.Deserialize
            ' Performs one read per field, in exactly the order Serialize writes them, with frei
            ' read last.
            Dim strm As New ArchiveStream(transformation)
            Try
                Utility.Deserialize(strm, satzart)
                Utility.Deserialize(strm, lgtype)
                Utility.Deserialize(strm, kz)
                Utility.Deserialize(strm, x)
                Utility.Deserialize(strm, vs)
                Utility.Deserialize(strm, feldnr)
                Utility.Deserialize(strm, kbez)
                Utility.Deserialize(strm, breite)
                Utility.Deserialize(strm, hoehe)
                Utility.Deserialize(strm, lPtrLSM)
                Utility.Deserialize(strm, frei)
            Finally
                ' Runs after the last read or after a failed one, so the stream is closed in both
                ' cases before the method exits.
                strm.Flush()
                strm.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Effiziente Kopie erstellen.
        ''' </summary>
        Public Function Clone() As UMTMKbeschlag Implements ISimpleCloneable(Of UMTMKbeschlag).Clone
            ' The new instance arrives with its own two-element x and vs arrays and its own
            ' eight-element frei array, which the steps below fill.
            Dim udtData As New UMTMKbeschlag
            udtData.satzart = Me.satzart.Clone
            udtData.lgtype = Me.lgtype.Clone
            udtData.kz = Me.kz
            Utility.Clone(Me.x, udtData.x)
            Utility.Clone(Me.vs, udtData.vs)
            udtData.feldnr = Me.feldnr.Clone
            udtData.kbez = Me.kbez.Clone
            udtData.breite = Me.breite.Clone
            udtData.hoehe = Me.hoehe.Clone
            udtData.lPtrLSM = Me.lPtrLSM.Clone
            ' frei is filled with Array.Copy, which copies its eight elements as they are. By
            ' contrast, x and vs go through Utility.Clone, and the scalars go through their own
            ' Clone.
            Array.Copy(Me.frei, udtData.frei, Me.frei.Length)
            Return udtData
        End Function

        ''' <summary>
        ''' Gibt die Versionsnummer zurück.
        ''' </summary>
        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get
                ' Shared by all instances and not written by Serialize.
                Return s_Version
            End Get
        End Property

        ''' <summary>
        ''' Gibt die Größe der Datenstruktur in Bytes zurück.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            ' Sums the size Utility reports for each field in layout order. frei's eight elements
            ' contribute through a single call.
            Dim ret As Integer = 0
            ret += Utility.SizeOf(satzart)
            ret += Utility.SizeOf(lgtype)
            ret += Utility.SizeOf(kz)
            ret += Utility.SizeOf(x)
            ret += Utility.SizeOf(vs)
            ret += Utility.SizeOf(feldnr)
            ret += Utility.SizeOf(kbez)
            ret += Utility.SizeOf(breite)
            ret += Utility.SizeOf(hoehe)
            ret += Utility.SizeOf(lPtrLSM)
            ret += Utility.SizeOf(frei)
            Return ret
        End Function

        ''' <summary>
        ''' Transformation einpacken.
        ''' </summary>
        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            ' The stream is created with the size just computed from the current fields.
            Dim ms As New ArchiveStream(Me.SizeOf)
            Dim ret As Byte() = Nothing
            Try
                ms.WriteBytes(Utility.Serialize(satzart))
                ms.WriteBytes(Utility.Serialize(lgtype))
                ms.WriteBytes(Utility.Serialize(kz))
                ms.WriteBytes(Utility.Serialize(x))
                ms.WriteBytes(Utility.Serialize(vs))
                ms.WriteBytes(Utility.Serialize(feldnr))
                ms.WriteBytes(Utility.Serialize(kbez))
                ms.WriteBytes(Utility.Serialize(breite))
                ms.WriteBytes(Utility.Serialize(hoehe))
                ms.WriteBytes(Utility.Serialize(lPtrLSM))
                ms.WriteBytes(Utility.Serialize(frei))
                ' Captured while the stream is still open, after which Finally closes it. A failed
                ' write propagates instead of returning.
                ret = ms.ToArray
            Finally
                ms.Flush()
                ms.Close()
            End Try
            Return ret
        End Function

    End Class
End Namespace
