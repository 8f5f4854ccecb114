' Four record classes each hold a fixed set of Byte1, Byte2, Byte4 and Byte11 values, some single
' and some in fixed-shape arrays, and turn them into a flat byte array and back. Every class uses
' the same pattern. The parameterless constructor prepares its arrays with Utility.Initialize, and
' the byte-array constructor runs Deserialize. Serialize presizes an ArchiveStream with SizeOf and
' writes each field's Utility.Serialize bytes, and Deserialize reads them back in the same order.
' The layout is only the fields one after another, with no tags or lengths of its own, so SizeOf,
' Serialize and Deserialize must list the same fields in the same order. Clone builds a new
' instance and copies every field into it.
Option Strict On
Option Explicit On
Option Infer Off

Imports Telbetra.Construction.Types

Namespace Types

    ''' <summary>
    ''' Holds twenty-one fields, the largest of the four records, and ten of them are fixed-shape
    ''' arrays. Any field added here must be added at the same position in Deserialize, SizeOf and
    ''' Serialize, and also in Clone; otherwise every later field is read from the wrong offset.
    ''' </summary>
    Public NotInheritable Class UMTMKindex
        Implements ISimpleCloneable(Of UMTMKindex), ITransformable

        ''' <summary>
        ''' Scalar fields start as fresh objects, so a new instance never exposes Nothing through
        ''' its getters before a setter runs.
        ''' </summary>
        Private m_satzart As New Byte2
        Private m_lgtype As New Byte2
        Private m_auflage As New Byte2
        Private m_kz As New Byte1
        Private m_gedreht As New Byte1
        Private m_bogen As New Byte1
        ''' <summary>
        ''' VB array bounds are upper indices, so (1, 1) gives a 2 x 2 array of 4 elements. Its
        ''' elements start as Nothing until the parameterless constructor passes the array to
        ''' Utility.Initialize.
        ''' </summary>
        Private m_origx As Byte4(,) = New Byte4(1, 1) {}
        Private m_origy As Byte4(,) = New Byte4(1, 1) {}
        ''' <summary>
        ''' Upper bound 2 gives 3 elements, indices 0 to 2.
        ''' </summary>
        Private m_x As Byte4() = New Byte4(2) {}
        Private m_vs As Byte4() = New Byte4(2) {}
        Private m_eRadius As New Byte4
        Private m_breite As New Byte4
        Private m_ptr As New Byte2
        Private m_typ As New Byte1
        ''' <summary>
        ''' Two elements, indices 0 and 1.
        ''' </summary>
        Private m_vb As Byte1() = New Byte1(1) {}
        Private m_iAnzBefuellt As Byte2() = New Byte2(1) {}
        ''' <summary>
        ''' (1, 2) gives 2 rows of 3, so 6 elements; zasm below has the same shape.
        ''' </summary>
        Private m_zamz As Byte4(,) = New Byte4(1, 2) {}
        Private m_zasm As Byte4(,) = New Byte4(1, 2) {}
        Private m_hobel As Byte4() = New Byte4(1) {}
        Private m_zuschnitt As New Byte4
        Private m_falz As Byte4(,) = New Byte4(1, 1) {}

        ''' <summary>
        ''' Only the array fields need a call here, because the field initializers have already
        ''' created every scalar object. Each array keeps the shape from its declaration, and
        ''' Utility.Initialize works on it in place.
        ''' </summary>
        Public Sub New()
            Utility.Initialize(Me.origx)
            Utility.Initialize(Me.origy)
            Utility.Initialize(Me.x)
            Utility.Initialize(Me.vs)
            Utility.Initialize(Me.vb)
            Utility.Initialize(Me.iAnzBefuellt)
            Utility.Initialize(Me.zamz)
            Utility.Initialize(Me.zasm)
            Utility.Initialize(Me.hobel)
            Utility.Initialize(Me.falz)
        End Sub

        ''' <summary>
        ''' VB runs the field initializers before this body, so every array already has its declared
        ''' shape when Deserialize fills it. The Utility.Initialize calls of the other constructor
        ''' are not run here, so the array contents depend only on what Utility.Deserialize does
        ''' with each array.
        ''' </summary>
        Public Sub New(transformation As Byte())
            Deserialize(transformation)
        End Sub

        ''' <summary>
        ''' The getter returns the live field object, so a caller who changes it in place changes
        ''' this record. The setter stores the given object itself, not a copy, which is why Clone
        ''' passes satzart.Clone rather than the source object.
        ''' </summary>
        Public Property satzart As Byte2
            Get
                Return m_satzart
            End Get
            Set(value As Byte2)
                ' Rejects Nothing so that SizeOf, Serialize and Clone can dereference the field
                ' without checks.
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_satzart = value
            End Set
        End Property

        Public Property lgtype As Byte2
            Get
                Return m_lgtype
            End Get
            Set(value As Byte2)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_lgtype = value
            End Set
        End Property

        Public Property auflage As Byte2
            Get
                Return m_auflage
            End Get
            Set(value As Byte2)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_auflage = value
            End Set
        End Property

        ''' <summary>
        ''' Unlike the Byte2 and Byte4 setters, this Byte1 setter stores the value without a Nothing
        ''' check; Clone also assigns Byte1 fields directly, without calling Clone.
        ''' </summary>
        Public Property kz As Byte1
            Get
                Return m_kz
            End Get
            Set(value As Byte1)
                m_kz = value
            End Set
        End Property

        Public Property gedreht As Byte1
            Get
                Return m_gedreht
            End Get
            Set(value As Byte1)
                m_gedreht = value
            End Set
        End Property

        Public Property bogen As Byte1
            Get
                Return m_bogen
            End Get
            Set(value As Byte1)
                m_bogen = value
            End Set
        End Property

        ''' <summary>
        ''' The getter hands out the internal array itself, so writing origx(i, j) changes this
        ''' record directly. The setter copies into the existing array instead of replacing it, so
        ''' references that callers got earlier stay valid, and the field keeps its 2 x 2 shape.
        ''' </summary>
        Public Property origx As Byte4(,)
            Get
                Return m_origx
            End Get
            Set(value As Byte4(,))
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' Only the total element count is compared, not each dimension. A Byte4(0, 3) (1 x
                ' 4) also has 4 elements and passes; Array.Copy then fills the 2 x 2 array row by
                ' row, placing value(0, 2) at origx(1, 0).
                If m_origx.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                ' Array.Copy copies element references, because Byte4 is a reference type (it is
                ' compared with Nothing). The stored array therefore shares its element objects
                ' with the caller's array afterwards.
                Array.Copy(value, m_origx, value.Length)
            End Set
        End Property

        Public Property origy As Byte4(,)
            Get
                Return m_origy
            End Get
            Set(value As Byte4(,))
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If m_origy.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_origy, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Same copy-in setter as origx. A value must have exactly 3 elements, or
        ''' ArgumentOutOfRangeException is thrown and m_x is left unchanged.
        ''' </summary>
        Public Property x As Byte4()
            Get
                Return m_x
            End Get
            Set(value As Byte4())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If m_x.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_x, value.Length)
            End Set
        End Property

        Public Property vs As Byte4()
            Get
                Return m_vs
            End Get
            Set(value As Byte4())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If m_vs.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_vs, value.Length)
            End Set
        End Property

        Public Property eRadius As Byte4
            Get
                Return m_eRadius
            End Get
            Set(value As Byte4)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_eRadius = value
            End Set
        End Property

        Public Property breite As Byte4
            Get
                Return m_breite
            End Get
            Set(value As Byte4)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_breite = value
            End Set
        End Property

        Public Property ptr As Byte2
            Get
                Return m_ptr
            End Get
            Set(value As Byte2)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_ptr = value
            End Set
        End Property

        Public Property typ As Byte1
            Get
                Return m_typ
            End Get
            Set(value As Byte1)
                m_typ = value
            End Set
        End Property

        ''' <summary>
        ''' Length must be 2. As with the other array setters, the elements are copied into the
        ''' existing array and the array itself is never replaced.
        ''' </summary>
        Public Property vb As Byte1()
            Get
                Return m_vb
            End Get
            Set(value As Byte1())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If m_vb.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_vb, value.Length)
            End Set
        End Property

        Public Property iAnzBefuellt As Byte2()
            Get
                Return m_iAnzBefuellt
            End Get
            Set(value As Byte2())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If m_iAnzBefuellt.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_iAnzBefuellt, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Needs 6 elements in total. Because only Length is checked, a 3 x 2 array is also
        ''' accepted and copied row by row into the 2 x 3 array.
        ''' </summary>
        Public Property zamz As Byte4(,)
            Get
                Return m_zamz
            End Get
            Set(value As Byte4(,))
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If m_zamz.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_zamz, value.Length)
            End Set
        End Property

        Public Property zasm As Byte4(,)
            Get
                Return m_zasm
            End Get
            Set(value As Byte4(,))
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If m_zasm.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_zasm, value.Length)
            End Set
        End Property

        Public Property hobel As Byte4()
            Get
                Return m_hobel
            End Get
            Set(value As Byte4())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If m_hobel.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_hobel, value.Length)
            End Set
        End Property

        Public Property zuschnitt As Byte4
            Get
                Return m_zuschnitt
            End Get
            Set(value As Byte4)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_zuschnitt = value
            End Set
        End Property

        ''' <summary>
        ''' The 2 x 2 falz array is the last field in the layout, so any bytes appended after it
        ''' belong to a field added after falz in all four methods.
        ''' </summary>
        Public Property falz As Byte4(,)
            Get
                Return m_falz
            End Get
            Set(value As Byte4(,))
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If m_falz.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_falz, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Returned through ITransformable.Version. None of the methods shown read it, so changing
        ''' the layout does not update it by itself.
        ''' </summary>
        Private Const s_Version As Integer = 1
        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        ''' <summary>
        ''' Reads the fields in exactly the order Serialize writes them. Each array property returns
        ''' the live array, so Utility.Deserialize receives this record's own arrays. A short or
        ''' wrong-layout input surfaces as whatever exception the stream or Utility raises, after
        ''' the fields read so far have already been overwritten.
        ''' </summary>
        Public Sub Deserialize(transformation As Byte()) Implements ITransformable.Deserialize
            ' The stream wraps the given bytes; reading starts at its beginning, and the first
            ' field read must be the first field written.
            Dim stream As New Telbetra.Framework.IO.ArchiveStream(transformation)
            Try
                Utility.Deserialize(stream, satzart)
                Utility.Deserialize(stream, lgtype)
                Utility.Deserialize(stream, auflage)
                Utility.Deserialize(stream, kz)
                Utility.Deserialize(stream, gedreht)
                Utility.Deserialize(stream, bogen)
                Utility.Deserialize(stream, origx)
                Utility.Deserialize(stream, origy)
                Utility.Deserialize(stream, x)
                Utility.Deserialize(stream, vs)
                Utility.Deserialize(stream, eRadius)
                Utility.Deserialize(stream, breite)
                Utility.Deserialize(stream, ptr)
                Utility.Deserialize(stream, typ)
                Utility.Deserialize(stream, vb)
                Utility.Deserialize(stream, iAnzBefuellt)
                Utility.Deserialize(stream, zamz)
                Utility.Deserialize(stream, zasm)
                Utility.Deserialize(stream, hobel)
                Utility.Deserialize(stream, zuschnitt)
                Utility.Deserialize(stream, falz)
            Finally
                stream.Flush()
                stream.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Creates temp with the parameterless constructor first, so its arrays already exist with
        ''' the right shapes and have been through Utility.Initialize. Utility.Clone then copies
        ''' into those arrays, and each scalar gets its own Clone so that temp never shares the
        ''' source's Byte2 or Byte4 objects.
        ''' </summary>
        Public Function Clone() As UMTMKindex Implements ISimpleCloneable(Of UMTMKindex).Clone
            Dim temp As New UMTMKindex
            temp.satzart = Me.satzart.Clone
            temp.lgtype = Me.lgtype.Clone
            temp.auflage = Me.auflage.Clone
            ' Byte1 values are assigned directly, without Clone, the same way for gedreht, bogen
            ' and typ.
            temp.kz = Me.kz
            temp.gedreht = Me.gedreht
            temp.bogen = Me.bogen
            ' Utility.Clone copies from the source array into temp's existing array; the setter is
            ' bypassed, so the length check is not applied here.
            Utility.Clone(Me.origx, temp.origx)
            Utility.Clone(Me.origy, temp.origy)
            Utility.Clone(Me.x, temp.x)
            Utility.Clone(Me.vs, temp.vs)
            temp.eRadius = Me.eRadius.Clone
            temp.breite = Me.breite.Clone
            temp.ptr = Me.ptr.Clone
            temp.typ = Me.typ
            ' vb is copied with Array.Copy into temp's own 2-element array, so the two records
            ' hold separate arrays even though the elements are assigned as they stand.
            Array.Copy(Me.vb, temp.vb, Me.vb.Length)
            Utility.Clone(Me.iAnzBefuellt, temp.iAnzBefuellt)
            Utility.Clone(Me.zamz, temp.zamz)
            Utility.Clone(Me.zasm, temp.zasm)
            Utility.Clone(Me.hobel, temp.hobel)
            temp.zuschnitt = Me.zuschnitt.Clone
            Utility.Clone(Me.falz, temp.falz)
            Return temp
        End Function

        ''' <summary>
        ''' Adds up the Utility.SizeOf result of each field, in the same order as the layout.
        ''' Serialize uses the total as the starting size of its stream. The arrays contribute 4 + 4
        ''' + 3 + 3 + 2 + 2 + 6 + 6 + 2 + 4 = 36 elements in all, plus eleven single fields.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Dim size As Integer = 0
            size += Utility.SizeOf(satzart)
            size += Utility.SizeOf(lgtype)
            size += Utility.SizeOf(auflage)
            size += Utility.SizeOf(kz)
            size += Utility.SizeOf(gedreht)
            size += Utility.SizeOf(bogen)
            size += Utility.SizeOf(origx)
            size += Utility.SizeOf(origy)
            size += Utility.SizeOf(x)
            size += Utility.SizeOf(vs)
            size += Utility.SizeOf(eRadius)
            size += Utility.SizeOf(breite)
            size += Utility.SizeOf(ptr)
            size += Utility.SizeOf(typ)
            size += Utility.SizeOf(vb)
            size += Utility.SizeOf(iAnzBefuellt)
            size += Utility.SizeOf(zamz)
            size += Utility.SizeOf(zasm)
            size += Utility.SizeOf(hobel)
            size += Utility.SizeOf(zuschnitt)
            size += Utility.SizeOf(falz)
            Return size
        End Function

        ''' <summary>
        ''' Writes each field's bytes one after another in declaration order; Deserialize must read
        ''' them back in the same sequence.
        ''' </summary>
        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            ' Presized with SizeOf so the stream is created at the length of the finished record.
            Dim stream As New Telbetra.Framework.IO.ArchiveStream(SizeOf())
            Dim result As Byte() = Nothing
            Try
                stream.WriteBytes(Utility.Serialize(satzart))
                stream.WriteBytes(Utility.Serialize(lgtype))
                stream.WriteBytes(Utility.Serialize(auflage))
                stream.WriteBytes(Utility.Serialize(kz))
                stream.WriteBytes(Utility.Serialize(gedreht))
                stream.WriteBytes(Utility.Serialize(bogen))
                stream.WriteBytes(Utility.Serialize(origx))
                stream.WriteBytes(Utility.Serialize(origy))
                stream.WriteBytes(Utility.Serialize(x))
                stream.WriteBytes(Utility.Serialize(vs))
                stream.WriteBytes(Utility.Serialize(eRadius))
                stream.WriteBytes(Utility.Serialize(breite))
                stream.WriteBytes(Utility.Serialize(ptr))
                stream.WriteBytes(Utility.Serialize(typ))
                stream.WriteBytes(Utility.Serialize(vb))
                stream.WriteBytes(Utility.Serialize(iAnzBefuellt))
                stream.WriteBytes(Utility.Serialize(zamz))
                stream.WriteBytes(Utility.Serialize(zasm))
                stream.WriteBytes(Utility.Serialize(hobel))
                stream.WriteBytes(Utility.Serialize(zuschnitt))
                stream.WriteBytes(Utility.Serialize(falz))
                ' The bytes are taken before the Finally block closes the stream, because ToArray
                ' is called while the stream is still open.
                result = stream.ToArray
            Finally
                stream.Flush()
                stream.Close()
            End Try
            ' If any write throws, the Finally block still closes the stream and the exception
            ' propagates, so this line is reached only after every field has been written.
            Return result
        End Function

    End Class

    ''' <summary>
    ''' A six-field record with the same read, write, size and clone pattern as UMTMKindex; only
    ''' satzart, lgtype, x, vs, eRadius and kz appear, and kz is last in its layout here, not
    ''' fourth.
    ''' </summary>
    Public NotInheritable Class UMTMKkorrektur
        Implements ISimpleCloneable(Of UMTMKkorrektur), ITransformable

        ''' <summary>
        ''' satzart and lgtype come first in the layout, just as in UMTMKindex, but the field order
        ''' after them differs.
        ''' </summary>
        Private m_satzart As New Byte2
        Private m_lgtype As New Byte2
        Private m_x As Byte4() = New Byte4(2) {}
        Private m_vs As Byte4() = New Byte4(2) {}
        Private m_eRadius As New Byte4
        Private m_kz As New Byte1

        ''' <summary>
        ''' Only x and vs are arrays here, each with 3 elements, so they are the only fields passed
        ''' to Utility.Initialize.
        ''' </summary>
        Public Sub New()
            Utility.Initialize(Me.x)
            Utility.Initialize(Me.vs)
        End Sub

        ''' <summary>
        ''' Field initializers run first, so x and vs already have 3 elements each when Deserialize
        ''' fills them.
        ''' </summary>
        Public Sub New(transformation As Byte())
            Deserialize(transformation)
        End Sub

        Public Property satzart As Byte2
            Get
                Return m_satzart
            End Get
            Set(value As Byte2)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_satzart = value
            End Set
        End Property

        Public Property lgtype As Byte2
            Get
                Return m_lgtype
            End Get
            Set(value As Byte2)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_lgtype = value
            End Set
        End Property

        ''' <summary>
        ''' Accepts only a 3-element array and copies its element references into the existing
        ''' array.
        ''' </summary>
        Public Property x As Byte4()
            Get
                Return m_x
            End Get
            Set(value As Byte4())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If m_x.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_x, value.Length)
            End Set
        End Property

        Public Property vs As Byte4()
            Get
                Return m_vs
            End Get
            Set(value As Byte4())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If m_vs.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_vs, value.Length)
            End Set
        End Property

        Public Property eRadius As Byte4
            Get
                Return m_eRadius
            End Get
            Set(value As Byte4)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_eRadius = value
            End Set
        End Property

        ''' <summary>
        ''' Stored without a Nothing check and copied in Clone by plain assignment, like the Byte1
        ''' fields of UMTMKindex.
        ''' </summary>
        Public Property kz As Byte1
            Get
                Return m_kz
            End Get
            Set(value As Byte1)
                m_kz = value
            End Set
        End Property

        ''' <summary>
        ''' Version stays 1 in all four classes; each class keeps its own constant.
        ''' </summary>
        Private Const s_Version As Integer = 1
        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        ''' <summary>
        ''' Read order is satzart, lgtype, x, vs, eRadius, kz; it must match Serialize and SizeOf
        ''' exactly.
        ''' </summary>
        Public Sub Deserialize(transformation As Byte()) Implements ITransformable.Deserialize
            Dim stream As New Telbetra.Framework.IO.ArchiveStream(transformation)
            Try
                Utility.Deserialize(stream, satzart)
                Utility.Deserialize(stream, lgtype)
                Utility.Deserialize(stream, x)
                Utility.Deserialize(stream, vs)
                Utility.Deserialize(stream, eRadius)
                Utility.Deserialize(stream, kz)
            Finally
                stream.Flush()
                stream.Close()
            End Try
        End Sub

        ''' <summary>
        ''' The new instance's constructor has already set up x and vs, so Utility.Clone copies into
        ''' arrays of the right length; the Byte2 and Byte4 fields are cloned, and kz is assigned.
        ''' </summary>
        Public Function Clone() As UMTMKkorrektur Implements ISimpleCloneable(Of UMTMKkorrektur).Clone
            Dim temp As New UMTMKkorrektur
            temp.satzart = Me.satzart.Clone
            temp.lgtype = Me.lgtype.Clone
            Utility.Clone(Me.x, temp.x)
            Utility.Clone(Me.vs, temp.vs)
            temp.eRadius = Me.eRadius.Clone
            temp.kz = Me.kz
            Return temp
        End Function

        ''' <summary>
        ''' Sums the six fields in layout order; the two arrays add 3 + 3 = 6 elements to the two
        ''' Byte2 fields, the single Byte4 and the Byte1.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Dim size As Integer = 0
            size += Utility.SizeOf(satzart)
            size += Utility.SizeOf(lgtype)
            size += Utility.SizeOf(x)
            size += Utility.SizeOf(vs)
            size += Utility.SizeOf(eRadius)
            size += Utility.SizeOf(kz)
            Return size
        End Function

        ''' <summary>
        ''' Same write pattern as UMTMKindex.Serialize: presize with SizeOf, write fields in order,
        ''' take the bytes before Close, and release the stream in Finally.
        ''' </summary>
        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim stream As New Telbetra.Framework.IO.ArchiveStream(SizeOf())
            Dim result As Byte() = Nothing
            Try
                stream.WriteBytes(Utility.Serialize(satzart))
                stream.WriteBytes(Utility.Serialize(lgtype))
                stream.WriteBytes(Utility.Serialize(x))
                stream.WriteBytes(Utility.Serialize(vs))
                stream.WriteBytes(Utility.Serialize(eRadius))
                stream.WriteBytes(Utility.Serialize(kz))
                result = stream.ToArray
            Finally
                stream.Flush()
                stream.Close()
            End Try
            Return result
        End Function

    End Class

    ''' <summary>
    ''' A six-field record with one array, iPtr, and otherwise single Byte2 and Byte4 values, kept
    ''' in the same fixed layout order by all four conversion methods.
    ''' </summary>
    Public NotInheritable Class UMTMKlaengsglasleiste
        Implements ISimpleCloneable(Of UMTMKlaengsglasleiste), ITransformable

        Private m_iSatzart As New Byte2
        Private m_iLgtype As New Byte2
        Private m_iAnz As New Byte2
        ''' <summary>
        ''' Upper bound 1 gives 2 elements; this is the only field that needs Utility.Initialize.
        ''' </summary>
        Private m_iPtr As Byte2() = New Byte2(1) {}
        Private m_iKorr As New Byte2
        Private m_lLSPnr As New Byte4

        ''' <summary>
        ''' The other five fields are created by their initializers, so only the two elements of
        ''' iPtr need preparing.
        ''' </summary>
        Public Sub New()
            Utility.Initialize(Me.iPtr)
        End Sub

        ''' <summary>
        ''' The iPtr array already exists with its 2 slots when Deserialize runs, because VB runs
        ''' field initializers before this body.
        ''' </summary>
        Public Sub New(transformation As Byte())
            Deserialize(transformation)
        End Sub

        Public Property iSatzart As Byte2
            Get
                Return m_iSatzart
            End Get
            Set(value As Byte2)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_iSatzart = value
            End Set
        End Property

        Public Property iLgtype As Byte2
            Get
                Return m_iLgtype
            End Get
            Set(value As Byte2)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_iLgtype = value
            End Set
        End Property

        Public Property iAnz As Byte2
            Get
                Return m_iAnz
            End Get
            Set(value As Byte2)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_iAnz = value
            End Set
        End Property

        ''' <summary>
        ''' Copies exactly 2 element references into the existing array; any other length throws
        ''' ArgumentOutOfRangeException and leaves iPtr unchanged.
        ''' </summary>
        Public Property iPtr As Byte2()
            Get
                Return m_iPtr
            End Get
            Set(value As Byte2())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If m_iPtr.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_iPtr, value.Length)
            End Set
        End Property

        Public Property iKorr As Byte2
            Get
                Return m_iKorr
            End Get
            Set(value As Byte2)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_iKorr = value
            End Set
        End Property

        ''' <summary>
        ''' The only Byte4 field in this record, placed last in the layout after iKorr.
        ''' </summary>
        Public Property lLSPnr As Byte4
            Get
                Return m_lLSPnr
            End Get
            Set(value As Byte4)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_lLSPnr = value
            End Set
        End Property

        ''' <summary>
        ''' Returned through ITransformable.Version; the conversion methods here do not read it.
        ''' </summary>
        Private Const s_Version As Integer = 1
        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        ''' <summary>
        ''' Reads iSatzart, iLgtype, iAnz, iPtr, iKorr and lLSPnr in that order, the same sequence
        ''' Serialize writes.
        ''' </summary>
        Public Sub Deserialize(transformation As Byte()) Implements ITransformable.Deserialize
            Dim stream As New Telbetra.Framework.IO.ArchiveStream(transformation)
            Try
                Utility.Deserialize(stream, iSatzart)
                Utility.Deserialize(stream, iLgtype)
                Utility.Deserialize(stream, iAnz)
                Utility.Deserialize(stream, iPtr)
                Utility.Deserialize(stream, iKorr)
                Utility.Deserialize(stream, lLSPnr)
            Finally
                stream.Flush()
                stream.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Each Byte2 and Byte4 field gets its own Clone, and iPtr is copied into the 2-element
        ''' array the new instance's constructor prepared.
        ''' </summary>
        Public Function Clone() As UMTMKlaengsglasleiste Implements ISimpleCloneable(Of UMTMKlaengsglasleiste).Clone
            Dim temp As New UMTMKlaengsglasleiste
            temp.iSatzart = Me.iSatzart.Clone
            temp.iLgtype = Me.iLgtype.Clone
            temp.iAnz = Me.iAnz.Clone
            Utility.Clone(Me.iPtr, temp.iPtr)
            temp.iKorr = Me.iKorr.Clone
            temp.lLSPnr = Me.lLSPnr.Clone
            Return temp
        End Function

        ''' <summary>
        ''' The total covers four Byte2 fields, the 2-element Byte2 array and one Byte4, in layout
        ''' order.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Dim size As Integer = 0
            size += Utility.SizeOf(iSatzart)
            size += Utility.SizeOf(iLgtype)
            size += Utility.SizeOf(iAnz)
            size += Utility.SizeOf(iPtr)
            size += Utility.SizeOf(iKorr)
            size += Utility.SizeOf(lLSPnr)
            Return size
        End Function

        ''' <summary>
        ''' The stream starts at SizeOf bytes; if a write throws, Finally still closes it and
        ''' nothing is returned.
        ''' </summary>
        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim stream As New Telbetra.Framework.IO.ArchiveStream(SizeOf())
            Dim result As Byte() = Nothing
            Try
                stream.WriteBytes(Utility.Serialize(iSatzart))
                stream.WriteBytes(Utility.Serialize(iLgtype))
                stream.WriteBytes(Utility.Serialize(iAnz))
                stream.WriteBytes(Utility.Serialize(iPtr))
                stream.WriteBytes(Utility.Serialize(iKorr))
                stream.WriteBytes(Utility.Serialize(lLSPnr))
                result = stream.ToArray
            Finally
                stream.Flush()
                stream.Close()
            End Try
            Return result
        End Function

    End Class

    ''' <summary>
    ''' A ten-field record that adds three more Byte4 values, two Byte2 values and a Byte11 after
    ''' the usual x, vs and radius data. Its eX and eVs arrays use the same copy-in setters as the
    ''' other classes.
    ''' </summary>
    Public NotInheritable Class UMTMKlaengsKontur
        Implements ISimpleCloneable(Of UMTMKlaengsKontur), ITransformable

        Private m_iSatzart As New Byte2
        Private m_iLgType As New Byte2
        Private m_eX As Byte4() = New Byte4(2) {}
        Private m_eVs As Byte4() = New Byte4(2) {}
        Private m_eRadius As New Byte4
        Private m_eMpx As New Byte4
        Private m_eMpy As New Byte4
        Private m_iDrehRichtung As New Byte2
        Private m_iArtSeite As New Byte2
        ''' <summary>
        ''' The only Byte11 field in the file; it is last in the layout, so its bytes end every
        ''' serialized record of this class.
        ''' </summary>
        Private m_sEndprofil As New Byte11

        ''' <summary>
        ''' eX and eVs are the only arrays, 3 elements each; every other field is created by its
        ''' initializer.
        ''' </summary>
        Public Sub New()
            Utility.Initialize(Me.eX)
            Utility.Initialize(Me.eVs)
        End Sub

        ''' <summary>
        ''' Field initializers give eX and eVs their 3 slots before Deserialize reads into them.
        ''' </summary>
        Public Sub New(transformation As Byte())
            Deserialize(transformation)
        End Sub

        Public Property iSatzart As Byte2
            Get
                Return m_iSatzart
            End Get
            Set(value As Byte2)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_iSatzart = value
            End Set
        End Property

        Public Property iLgType As Byte2
            Get
                Return m_iLgType
            End Get
            Set(value As Byte2)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_iLgType = value
            End Set
        End Property

        ''' <summary>
        ''' The getter returns the live 3-element array; the setter copies into it and rejects any
        ''' array whose Length is not 3.
        ''' </summary>
        Public Property eX As Byte4()
            Get
                Return m_eX
            End Get
            Set(value As Byte4())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If m_eX.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_eX, value.Length)
            End Set
        End Property

        Public Property eVs As Byte4()
            Get
                Return m_eVs
            End Get
            Set(value As Byte4())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If m_eVs.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_eVs, value.Length)
            End Set
        End Property

        Public Property eRadius As Byte4
            Get
                Return m_eRadius
            End Get
            Set(value As Byte4)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_eRadius = value
            End Set
        End Property

        Public Property eMpx As Byte4
            Get
                Return m_eMpx
            End Get
            Set(value As Byte4)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_eMpx = value
            End Set
        End Property

        Public Property eMpy As Byte4
            Get
                Return m_eMpy
            End Get
            Set(value As Byte4)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_eMpy = value
            End Set
        End Property

        Public Property iDrehRichtung As Byte2
            Get
                Return m_iDrehRichtung
            End Get
            Set(value As Byte2)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_iDrehRichtung = value
            End Set
        End Property

        Public Property iArtSeite As Byte2
            Get
                Return m_iArtSeite
            End Get
            Set(value As Byte2)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_iArtSeite = value
            End Set
        End Property

        ''' <summary>
        ''' Stores the given object itself, so Clone uses sEndprofil.Clone to keep the copy separate
        ''' from the source.
        ''' </summary>
        Public Property sEndprofil As Byte11
            Get
                Return m_sEndprofil
            End Get
            Set(value As Byte11)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_sEndprofil = value
            End Set
        End Property

        ''' <summary>
        ''' Each class has its own Version constant, so one record layout can change without
        ''' touching the others.
        ''' </summary>
        Private Const s_Version As Integer = 1
        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        ''' <summary>
        ''' Reads the ten fields in the same order Serialize writes them, ending with sEndprofil; an
        ''' error partway through leaves the fields read so far already replaced.
        ''' </summary>
        Public Sub Deserialize(transformation As Byte()) Implements ITransformable.Deserialize
            Dim stream As New Telbetra.Framework.IO.ArchiveStream(transformation)
            Try
                Utility.Deserialize(stream, iSatzart)
                Utility.Deserialize(stream, iLgType)
                Utility.Deserialize(stream, eX)
                Utility.Deserialize(stream, eVs)
                Utility.Deserialize(stream, eRadius)
                Utility.Deserialize(stream, eMpx)
                Utility.Deserialize(stream, eMpy)
                Utility.Deserialize(stream, iDrehRichtung)
                Utility.Deserialize(stream, iArtSeite)
                Utility.Deserialize(stream, sEndprofil)
            Finally
                stream.Flush()
                stream.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Every single field is cloned here, since this class has no Byte1 fields, and the two
        ''' arrays are copied into the new instance's prepared arrays.
        ''' </summary>
        Public Function Clone() As UMTMKlaengsKontur Implements ISimpleCloneable(Of UMTMKlaengsKontur).Clone
            Dim temp As New UMTMKlaengsKontur
            temp.iSatzart = Me.iSatzart.Clone
            temp.iLgType = Me.iLgType.Clone
            Utility.Clone(Me.eX, temp.eX)
            Utility.Clone(Me.eVs, temp.eVs)
            temp.eRadius = Me.eRadius.Clone
            temp.eMpx = Me.eMpx.Clone
            temp.eMpy = Me.eMpy.Clone
            temp.iDrehRichtung = Me.iDrehRichtung.Clone
            temp.iArtSeite = Me.iArtSeite.Clone
            temp.sEndprofil = Me.sEndprofil.Clone
            Return temp
        End Function

        ''' <summary>
        ''' The sum covers three Byte2 fields before and two after the arrays, five Byte4 values in
        ''' all (three single plus the 3 + 3 array elements), and the Byte11 at the end.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Dim size As Integer = 0
            size += Utility.SizeOf(iSatzart)
            size += Utility.SizeOf(iLgType)
            size += Utility.SizeOf(eX)
            size += Utility.SizeOf(eVs)
            size += Utility.SizeOf(eRadius)
            size += Utility.SizeOf(eMpx)
            size += Utility.SizeOf(eMpy)
            size += Utility.SizeOf(iDrehRichtung)
            size += Utility.SizeOf(iArtSeite)
            size += Utility.SizeOf(sEndprofil)
            Return size
        End Function

        ''' <summary>
        ''' The write order must stay in step with Deserialize and SizeOf, because no field carries
        ''' its own marker in the output.
        ''' </summary>
        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim stream As New Telbetra.Framework.IO.ArchiveStream(SizeOf())
            Dim result As Byte() = Nothing
            Try
                stream.WriteBytes(Utility.Serialize(iSatzart))
                stream.WriteBytes(Utility.Serialize(iLgType))
                stream.WriteBytes(Utility.Serialize(eX))
                stream.WriteBytes(Utility.Serialize(eVs))
                stream.WriteBytes(Utility.Serialize(eRadius))
                stream.WriteBytes(Utility.Serialize(eMpx))
                stream.WriteBytes(Utility.Serialize(eMpy))
                stream.WriteBytes(Utility.Serialize(iDrehRichtung))
                stream.WriteBytes(Utility.Serialize(iArtSeite))
                stream.WriteBytes(Utility.Serialize(sEndprofil))
                ' The bytes are captured while the stream is still open; the Finally block closes
                ' it right after.
                result = stream.ToArray
            Finally
                stream.Flush()
                stream.Close()
            End Try
            Return result
        End Function

    End Class

End Namespace
