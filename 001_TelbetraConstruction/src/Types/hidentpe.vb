' Holds four 16-bit integers, snr, enr, x and y, and converts them to and from a byte array for
' ITransformable. SizeOf, Serialize and Deserialize all visit the four properties in that order,
' and Serialize creates its stream from the SizeOf result. The byte-array constructor fills a new
' instance by calling Deserialize. Clone copies the four values into a new instance, which shares
' nothing with the original because all four are value types.
Imports Telbetra.Framework.IO

Namespace Types

    Public NotInheritable Class hidentpe
        Implements ISimpleCloneable(Of hidentpe)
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

        Public Property enr() As Int16
            Get
                Return m_enr
            End Get
            Set(ByVal value As Int16)
                m_enr = value
            End Set
        End Property

        Public Property x() As Int16
            Get
                Return m_x
            End Get
            Set(ByVal value As Int16)
                m_x = value
            End Set
        End Property

        Public Property y() As Int16
            Get
                Return m_y
            End Get
            Set(ByVal value As Int16)
                m_y = value
            End Set
        End Property

        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        ''' <summary>
        ''' Reads the four values in the order Serialize writes them. The bytes carry no version or
        ''' type marker, so the array itself does not identify its layout, and the caller must know
        ''' it came from this class. A failing read still closes the stream in Finally.
        ''' </summary>
        Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
            Dim ms As New ArchiveStream(transformation)
            Try
                Utility.Deserialize(ms, snr)
                Utility.Deserialize(ms, enr)
                Utility.Deserialize(ms, x)
                Utility.Deserialize(ms, y)
            Finally
                ms.Flush()
                ms.Close()
            End Try
        End Sub

        Public Function Clone() As hidentpe Implements ISimpleCloneable(Of hidentpe).Clone
            Dim tCloned As hidentpe

            tCloned = New hidentpe()
            tCloned.snr = snr
            tCloned.enr = enr
            tCloned.x = x
            tCloned.y = y
            Return tCloned

        End Function

        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Dim size As Integer
            size = 0
            size += Utility.SizeOf(snr)
            size += Utility.SizeOf(enr)
            size += Utility.SizeOf(x)
            size += Utility.SizeOf(y)
            Return size

        End Function

        ''' <summary>
        ''' ar is assigned inside the Try, so the array exists before Finally flushes and closes the
        ''' stream. If a write throws, the stream is still closed and the exception propagates
        ''' instead of Nothing being returned.
        ''' </summary>
        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim ms As New ArchiveStream(SizeOf())
            Dim ar() As Byte = Nothing
            Try
                ms.WriteBytes(Utility.Serialize(snr))
                ms.WriteBytes(Utility.Serialize(enr))
                ms.WriteBytes(Utility.Serialize(x))
                ms.WriteBytes(Utility.Serialize(y))
                ar = ms.ToArray()
            Finally
                ms.Flush()
                ms.Close()
            End Try
            Return ar

        End Function

        ''' <summary>
        ''' Exposed only through Version and not embedded in the serialized bytes.
        ''' </summary>
        Private Const s_Version As Integer = 1

        Private m_snr As Int16
        Private m_enr As Int16
        Private m_x As Int16
        Private m_y As Int16

    End Class

End Namespace
