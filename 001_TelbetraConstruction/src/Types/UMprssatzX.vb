Option Strict On
Option Explicit On
Option Infer Off

Imports Telbetra.Framework.DataTypes
Imports Telbetra.Framework.IO

Namespace Types

    ''' <summary>
    ''' Defines a construction section, necessary for price list reproduction.
    ''' </summary>
    Public NotInheritable Class UMprssatzX
        Implements ISimpleCloneable(Of UMprssatzX), ITransformable

        ''' <summary>
        ''' The layout is the same as UMprssatz up to ident. After that, kpsys uses Byte11X and
        ''' there is no sSysErw, so from kpsys onward this record follows its own layout.
        ''' </summary>
        Private m_kode As New Byte2
        Private m_ax As New Byte2
        Private m_ay As New Byte2
        Private m_ex As New Byte2
        Private m_ey As New Byte2
        Private m_nr1 As New Byte2
        Private m_nr2 As New Byte2
        ''' <summary>
        ''' Two slots, indices 0 and 1; the setters keep that length.
        ''' </summary>
        Private m_koppl As Byte() = New Byte(1) {}
        Private m_ident As Byte
        Private m_kpsys As Byte11X() = New Byte11X(1) {}

        ''' <summary>
        ''' The version is kept outside the bytes; only the Version property reports it.
        ''' </summary>
        Private Const s_Version As Integer = 1

        ''' <summary>
        '''   Constructor that creates an empty section.
        ''' </summary>
        Public Sub New()
            ' Clone depends on this, since it copies into the arrays of a section built here.
            Utility.Initialize(koppl, CByte(0))
            Utility.Initialize(kpsys)
        End Sub

        ''' <summary>
        '''   Constructor that creates a section from the data provided.
        ''' </summary>
        ''' <param name="transformation">
        '''   The byte data
        ''' </param>
        Public Sub New(ByVal transformation As Byte())
            ' No Initialize here; Deserialize fills the arrays allocated by the field
            ' initializers.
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
                ' The caller's instance is stored, not a copy, so Clone clones each ByteN.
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
                ' The getter returns the internal array, so element writes through it change the
                ' section.
                Return m_koppl
            End Get
            Set(ByVal value As Byte())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' Any length other than two throws before anything is copied.
                If m_koppl.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                ' The elements are copied into the existing array, which keeps its length and does
                ' not share the caller's array.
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
        Public Property kpsys() As Byte11X()
            Get
                Return m_kpsys
            End Get
            Set(ByVal value As Byte11X())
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
        ''' Gets the Version of the current type implementation.
        ''' </summary>
        Public ReadOnly Property Version() As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

#Region "Serializable implementation"

        ''' <summary>
        ''' Reads from the start of the whole array, since this class has no index and length
        ''' overload.
        ''' </summary>
        Public Sub Deserialize(transformation As Byte()) Implements ITransformable.Deserialize
            Dim data As New ArchiveStream(transformation)
            Try
                ' Read order is the byte layout and must mirror Serialize.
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
            Finally
                ' This runs even when a read throws.
                data.Flush()
                data.Close()
            End Try
        End Sub

        Public Function Clone() As UMprssatzX Implements ISimpleCloneable(Of UMprssatzX).Clone
            Dim copy As New UMprssatzX()

            copy.kode = kode.Clone()
            copy.ax = ax.Clone()
            copy.ay = ay.Clone()
            copy.ex = ex.Clone()
            copy.ey = ey.Clone()
            copy.nr1 = nr1.Clone()
            copy.nr2 = nr2.Clone()
            ' koppl holds plain bytes, so this copy is independent of the original.
            Array.Copy(Me.koppl, copy.koppl, Me.koppl.Length)
            copy.ident = Me.ident
            ' kpsys goes through Utility.Clone into the two slots created by the constructor.
            Utility.Clone(Me.kpsys, copy.kpsys)

            Return copy
        End Function

        ''' <summary>
        ''' This sizes the stream in Serialize, so it must list exactly the fields written there.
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

                ' The array is taken before Finally closes the stream. On a failed write, the
                ' exception reaches the caller and nothing is returned.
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
