' Holds a 16-bit number and three singles, snr, x, y and entf, and converts them to and from a
' byte array through ITransformable. SizeOf, Serialize and Deserialize all follow that same order,
' and Serialize creates its stream from the SizeOf total. The byte-array constructor fills a fresh
' instance through Deserialize. All four members are value types, so a member-by-member copy is
' already independent of the original.
Imports Telbetra.Framework.IO

Namespace Types

    Public NotInheritable Class hilfnr25C
        Implements ISimpleCloneable(Of hilfnr25C)
        Implements ITransformable

        Public Sub New()
        End Sub

        Public Sub New(ByVal transformation() As Byte)
            Deserialize(transformation)
        End Sub

        Public Property snr() As Int16
            Get
                Return m_snr
            End Get
            Set(ByVal value As Int16)
                m_snr = value
            End Set
        End Property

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

        Public Property entf() As Single
            Get
                Return m_entf
            End Get
            Set(ByVal value As Single)
                m_entf = value
            End Set
        End Property

        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        ''' <summary>
        ''' Reads in the order Serialize writes. A failing read still closes the stream in Finally
        ''' and then propagates, and values read before it may already have replaced the old ones.
        ''' </summary>
        Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
            Dim ms As New ArchiveStream(transformation)
            Try
                Utility.Deserialize(ms, snr)
                Utility.Deserialize(ms, x)
                Utility.Deserialize(ms, y)
                Utility.Deserialize(ms, entf)
            Finally
                ms.Flush()
                ms.Close()
            End Try
        End Sub

        ''' <summary>
        ''' A member added above must also be copied here, or clones will hold its default value.
        ''' </summary>
        Public Function Clone() As hilfnr25C Implements ISimpleCloneable(Of hilfnr25C).Clone
            Dim tCloned As hilfnr25C

            tCloned = New hilfnr25C()
            tCloned.snr = snr
            tCloned.x = x
            tCloned.y = y
            tCloned.entf = entf
            Return tCloned

        End Function

        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Dim size As Integer
            size = 0
            size += Utility.SizeOf(snr)
            size += Utility.SizeOf(x)
            size += Utility.SizeOf(y)
            size += Utility.SizeOf(entf)
            Return size

        End Function

        ''' <summary>
        ''' The array is captured inside the Try, before Finally flushes and closes the stream.
        ''' Because the stream is created with SizeOf(), the byte count computed there and the bytes
        ''' written here must describe the same four members.
        ''' </summary>
        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim ms As New ArchiveStream(SizeOf())
            Dim ar() As Byte = Nothing
            Try
                ms.WriteBytes(Utility.Serialize(snr))
                ms.WriteBytes(Utility.Serialize(x))
                ms.WriteBytes(Utility.Serialize(y))
                ms.WriteBytes(Utility.Serialize(entf))
                ar = ms.ToArray()
            Finally
                ms.Flush()
                ms.Close()
            End Try
            Return ar

        End Function

        ''' <summary>
        ''' Exposed only through Version; Serialize does not embed it in the bytes.
        ''' </summary>
        Private Const s_Version As Integer = 1

        Private m_snr As Int16
        Private m_x As Single
        Private m_y As Single
        Private m_entf As Single

    End Class

End Namespace
