Namespace Types
    ''' <summary>
    ''' Assignment point record: x and y as Single, placed between the two Int16 values tptr and
    ''' gptr. Equals is not overridden.
    ''' </summary>
    Public NotInheritable Class zuordnungspunkt
        Implements ISimpleCloneable(Of zuordnungspunkt)
        Implements ITransformable

        ''' <summary>
        ''' Version returns this constant. Deserialize reads tptr, x, y and gptr directly and checks
        ''' no version in the data.
        ''' </summary>
        Private Const s_Version As Integer = 1

#Region "Public-Properties"
#End Region

#Region "Public-Interface"
        Public Sub New()
        End Sub

        ''' <summary>
        ''' Deserialize overwrites all four zero defaults. An exception from it escapes the
        ''' constructor, so no object is returned.
        ''' </summary>
        Public Sub New(ByVal transformation() As Byte)
            Deserialize(transformation)
        End Sub

        Public Property tptr() As Int16
            Get
                Return m_tptr
            End Get
            Set(ByVal value As Int16)
                m_tptr = value
            End Set
        End Property

        ''' <summary>
        ''' The value is kept as a Single, so 0.1 is stored as the nearest Single, about
        ''' 0.100000001, and a Double passed in loses precision. y behaves the same way.
        ''' </summary>
        Public Property x() As Single
            Get
                Return m_x
            End Get
            Set(ByVal value As Single)
                m_x = value
            End Set
        End Property

        Public Property y() As Single
            Get
                Return m_y
            End Get
            Set(ByVal value As Single)
                m_y = value
            End Set
        End Property

        Public Property gptr() As Int16
            Get
                Return m_gptr
            End Get
            Set(ByVal value As Int16)
                m_gptr = value
            End Set
        End Property

        Public ReadOnly Property Version() As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        ''' <summary>
        ''' Reads tptr, x, y, gptr in the same order Serialize writes them. Any other order would
        ''' read Single bytes as Int16 and the reverse.
        ''' </summary>
        Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
            ' The reads take consecutive values starting at the front of the array. Any bytes
            ' after gptr are left unread.
            Dim stream As New Telbetra.Framework.IO.ArchiveStream(transformation)
            Try
                Utility.Deserialize(Of Int16)(stream, tptr)
                Utility.Deserialize(Of Single)(stream, x)
                Utility.Deserialize(Of Single)(stream, y)
                Utility.Deserialize(Of Int16)(stream, gptr)
            Finally
                ' The stream closes even if a read throws. Values already read by then are not
                ' restored.
                stream.Flush()
                stream.Close()
            End Try
        End Sub

        Public Function Clone() As zuordnungspunkt Implements ISimpleCloneable(Of zuordnungspunkt).Clone
            ' All four values are copied by value, so the clone and the original can be changed
            ' independently.
            Return New zuordnungspunkt With {
                .tptr = Me.tptr,
                .x = Me.x,
                .y = Me.y,
                .gptr = Me.gptr}
        End Function

        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            ' With two bytes per Int16 and four per Single, this gives 2 + 4 + 4 + 2 = 12 bytes.
            Return 0 + Utility.SizeOf(Of Int16)(Me.tptr) + Utility.SizeOf(Of Single)(Me.x) + _
                    Utility.SizeOf(Of Single)(Me.y) + Utility.SizeOf(Of Int16)(Me.gptr)
        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            ' The stream is sized from SizeOf before the four writes, which follow the same order
            ' as the reads in Deserialize.
            Dim stream As New Telbetra.Framework.IO.ArchiveStream(Me.SizeOf)
            ' This is returned only after ToArray has run. If a write throws, the exception
            ' propagates instead of returning Nothing.
            Dim transformation() As Byte = Nothing
            Try
                stream.WriteBytes(Utility.Serialize(Of Int16)(tptr))
                stream.WriteBytes(Utility.Serialize(Of Single)(x))
                stream.WriteBytes(Utility.Serialize(Of Single)(y))
                stream.WriteBytes(Utility.Serialize(Of Int16)(gptr))
                transformation = stream.ToArray
            Finally
                stream.Flush()
                stream.Close()
            End Try
            Return transformation
        End Function
#End Region

#Region "Non-Public Interface"
        ''' <summary>
        ''' All four start at zero, so a point built with New() serializes as zero values.
        ''' </summary>
        Private m_tptr As Int16
        Private m_x As Single
        Private m_y As Single
        Private m_gptr As Int16
#End Region
    End Class
End Namespace
