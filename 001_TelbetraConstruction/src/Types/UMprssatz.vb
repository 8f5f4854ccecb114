Option Strict On
Option Explicit On
Option Infer Off

Imports Telbetra.Framework.DataTypes
Imports Telbetra.Framework.IO

Namespace Types

    ''' <summary>
    ''' Defines a construction section, necessary for price list reproduction.
    ''' </summary>
    Public NotInheritable Class UMprssatz
        Implements ISimpleCloneable(Of UMprssatz), ITransformable

        ''' <summary>
        ''' The fields are listed in record order. Deserialize, SizeOf and Serialize all walk them
        ''' in this sequence, so a field added, removed or moved here has to change in all three at
        ''' once.
        ''' </summary>
        Private m_kode As New Byte2
        Private m_ax As New Byte2
        Private m_ay As New Byte2
        Private m_ex As New Byte2
        Private m_ey As New Byte2
        Private m_nr1 As New Byte2
        Private m_nr2 As New Byte2
        ''' <summary>
        ''' New Byte(1) {} allocates two slots, indices 0 and 1, and the array setters below keep
        ''' this length fixed.
        ''' </summary>
        Private m_koppl As Byte() = New Byte(1) {}
        Private m_ident As Byte
        ''' <summary>
        ''' kpsys and sSysErw also hold two elements each, matching the remarks on their properties.
        ''' </summary>
        Private m_kpsys As Byte11() = New Byte11(1) {}
        Private m_sSysErw As Byte9() = New Byte9(1) {}

        ''' <summary>
        ''' The version is not written into the bytes; only the Version property reports it.
        ''' </summary>
        Private Const s_Version As Integer = 1

        ''' <summary>
        '''   Constructor that creates an empty section.
        ''' </summary>
        Public Sub New()
            ' Only the parameterless constructor runs Initialize. Clone relies on this because it
            ' copies into the arrays of a freshly built section.
            Utility.Initialize(koppl, CByte(0))
            Utility.Initialize(kpsys)
            Utility.Initialize(sSysErw)
        End Sub

        ''' <summary>
        '''   Constructor that creates a section from the data provided.
        ''' </summary>
        ''' <param name="transformation">
        '''   The byte data
        ''' </param>
        Public Sub New(ByVal transformation As Byte())
            ' Initialize is not called here; Deserialize fills the two-slot arrays created by the
            ' field initializers.
            Deserialize(transformation)
        End Sub

        ''' <summary>
        '''   Gets or sets the 'kode'.
        ''' </summary>
        Public Property kode() As Byte2
            Get
                Return m_kode
            End Get
            Set(ByVal value As Byte2)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' The caller's instance is stored, not a copy, so later changes to it show up in
                ' this section. For that reason Clone clones each value.
                m_kode = value
            End Set
        End Property

        ''' <summary>
        '''   Gets or sets the coordinated 'Ax'.
        ''' </summary>
        Public Property ax() As Byte2
            Get
                Return m_ax
            End Get
            Set(ByVal value As Byte2)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_ax = value
            End Set
        End Property

        ''' <summary>
        '''   Gets or sets the coordinated 'Ay'
        ''' </summary>
        Public Property ay() As Byte2
            Get
                Return m_ay
            End Get
            Set(ByVal value As Byte2)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_ay = value
            End Set
        End Property

        ''' <summary>
        '''   Gets or sets the coordinated 'Ex'.
        ''' </summary>
        Public Property ex() As Byte2
            Get
                Return m_ex
            End Get
            Set(ByVal value As Byte2)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_ex = value
            End Set
        End Property

        ''' <summary>
        '''   Gets or sets the coordinated 'Ey'
        ''' </summary>
        Public Property ey() As Byte2
            Get
                Return m_ey
            End Get
            Set(ByVal value As Byte2)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_ey = value
            End Set
        End Property

        ''' <summary>
        '''   Gets or sets the number of the first article element.
        ''' </summary>
        Public Property nr1() As Byte2
            Get
                Return m_nr1
            End Get
            Set(ByVal value As Byte2)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_nr1 = value
            End Set
        End Property

        ''' <summary>
        '''   Gets or sets the number of the second article element.
        ''' </summary>
        Public Property nr2() As Byte2
            Get
                Return m_nr2
            End Get
            Set(ByVal value As Byte2)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_nr2 = value
            End Set
        End Property

        ''' <summary>
        '''   Gets or sets the array that has to be displayed first the coupling elements.
        ''' </summary>
        ''' <exception cref="IndexOutOfRangeException">
        '''   If the index is invalid.
        ''' </exception>
        Public Property koppl() As Byte()
            Get
                ' The getter hands out the internal array, so writing an element through it
                ' changes the section directly.
                Return m_koppl
            End Get
            Set(ByVal value As Byte())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' A value of any length other than two throws ArgumentOutOfRangeException and
                ' leaves the array unchanged.
                If m_koppl.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                ' The elements are copied into the existing array instead of keeping the caller's.
                ' The field therefore never takes another length, and later changes to value do
                ' not reach the section.
                Array.Copy(value, m_koppl, value.Length)
            End Set
        End Property

        ''' <summary>
        '''   Gets or sets the subfile ident.
        ''' </summary>
        Public Property ident() As Byte
            Get
                Return m_ident
            End Get
            Set(ByVal value As Byte)
                m_ident = value
            End Set
        End Property

        ''' <summary>
        '''   Gets or sets the array that contains the subsystem specific data array.
        ''' </summary>
        ''' <remarks>Note: even though this is an array of length 2, it
        ''' is (incorrectly) written in PASCAL-code as an array of length 1.
        ''' </remarks>
        ''' <exception cref="IndexOutOfRangeException">If the index is invalid</exception>
        Public Property kpsys() As Byte11()
            Get
                Return m_kpsys
            End Get
            Set(ByVal value As Byte11())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If m_kpsys.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_kpsys, value.Length)
            End Set
        End Property

        ''' <summary>
        '''   Gets or sets a private array for extensions of the subsystem data types.
        ''' </summary>
        ''' <remarks>Note: even though this is an array of length 2, it
        ''' is (incorrectly) written in PASCAL-code as an array of length 1.
        ''' </remarks>
        ''' <exception cref="IndexOutOfRangeException">
        '''   An invalid index was used.
        ''' </exception>
        Public Property sSysErw() As Byte9()
            Get
                Return m_sSysErw
            End Get
            Set(ByVal value As Byte9())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If m_sSysErw.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_sSysErw, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Gets the Version of the current type implementation.
        ''' </summary>
        Public ReadOnly Property Version() As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

#Region "Serializable implementation"

        ''' <summary>
        ''' A Nothing array fails on its Length before any stream is opened.
        ''' </summary>
        Public Sub Deserialize(transformation As Byte()) Implements ITransformable.Deserialize
            Deserialize(transformation, 0, transformation.Length)
        End Sub

        ''' <summary>
        ''' Reads length bytes starting at index, so a section can be taken out of a larger buffer.
        ''' </summary>
        Public Sub Deserialize(transformation As Byte(), index As Integer, length As Integer)
            Dim data As New ArchiveStream(transformation, index, length)
            Try
                ' Fields are read in the order Serialize writes them, and this order is the byte
                ' layout.
                Utility.Deserialize(data, kode)
                Utility.Deserialize(data, ax)
                Utility.Deserialize(data, ay)
                Utility.Deserialize(data, ex)
                Utility.Deserialize(data, ey)
                Utility.Deserialize(data, nr1)
                Utility.Deserialize(data, nr2)
                Utility.Deserialize(data, koppl)
                Utility.Deserialize(data, ident)
                Utility.Deserialize(data, kpsys)
                Utility.Deserialize(data, sSysErw)
            Finally
                ' The stream is closed even when a read throws.
                data.Flush()
                data.Close()
            End Try
        End Sub

        Public Function Clone() As UMprssatz Implements ISimpleCloneable(Of UMprssatz).Clone
            ' Built through the parameterless constructor so the arrays exist and are initialized
            ' before elements are copied into them.
            Dim copy As New UMprssatz()

            copy.kode = kode.Clone()
            copy.ax = ax.Clone()
            copy.ay = ay.Clone()
            copy.ex = ex.Clone()
            copy.ey = ey.Clone()
            copy.nr1 = nr1.Clone()
            copy.nr2 = nr2.Clone()
            ' koppl holds plain bytes, so Array.Copy gives an independent copy.
            Array.Copy(Me.koppl, copy.koppl, Me.koppl.Length)
            copy.ident = Me.ident
            Utility.Clone(Me.kpsys, copy.kpsys)
            Utility.Clone(Me.sSysErw, copy.sSysErw)

            Return copy
        End Function

        ''' <summary>
        ''' The total must match the number of bytes Serialize writes, because it sizes the stream
        ''' there. If each ByteN counts N bytes, a section takes 7 × 2 + 2 + 1 + 2 × 11 + 2 × 9 = 57
        ''' bytes.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Dim size As Integer

            size = 0
            size += Utility.SizeOf(kode)
            size += Utility.SizeOf(ax)
            size += Utility.SizeOf(ay)
            size += Utility.SizeOf(ex)
            size += Utility.SizeOf(ey)
            size += Utility.SizeOf(nr1)
            size += Utility.SizeOf(nr2)
            size += Utility.SizeOf(koppl)
            size += Utility.SizeOf(ident)
            size += Utility.SizeOf(kpsys)
            size += Utility.SizeOf(sSysErw)

            Return size
        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim stream As New ArchiveStream(SizeOf())
            Dim data As Byte() = Nothing

            Try
                stream.WriteBytes(Utility.Serialize(kode))
                stream.WriteBytes(Utility.Serialize(ax))
                stream.WriteBytes(Utility.Serialize(ay))
                stream.WriteBytes(Utility.Serialize(ex))
                stream.WriteBytes(Utility.Serialize(ey))
                stream.WriteBytes(Utility.Serialize(nr1))
                stream.WriteBytes(Utility.Serialize(nr2))
                stream.WriteBytes(Utility.Serialize(koppl))
                stream.WriteBytes(Utility.Serialize(ident))
                stream.WriteBytes(Utility.Serialize(kpsys))
                stream.WriteBytes(Utility.Serialize(sSysErw))

                ' The array is taken before Finally closes the stream. If a write throws, nothing
                ' is returned and the exception passes to the caller.
                data = stream.ToArray()
            Finally
                stream.Flush()
                stream.Close()
            End Try

            Return data
        End Function

#End Region

    End Class

End Namespace
