' Holds four Single values (ax, ay, ex and ey) and converts them to and from a byte array. SizeOf,
' Serialize and Deserialize all walk the fields in that order, which is the byte layout. The
' byte-array constructor only calls Deserialize, and Clone copies the four values.
Imports Telbetra.Framework.IO

Namespace Types

    Public NotInheritable Class echtkoord
        Implements ISimpleCloneable(Of echtkoord)
        Implements ITransformable

        Private Const s_Version As Integer = 1

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Reads a buffer written by Serialize. Swapping the order in either method would move
        ''' values between fields without any check catching it.
        ''' </summary>
        Public Sub New(ByVal transformation As Byte())
            Deserialize(transformation)
        End Sub

        Public Property ax As Single

        Public Property ay As Single

        Public Property ex As Single

        Public Property ey As Single

        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        ''' <summary>
        ''' Reads ax, ay, ex and ey in that order. The stream is flushed and closed in Finally even
        ''' if a read throws.
        ''' </summary>
        Public Sub Deserialize(ByVal transformation As Byte()) Implements ITransformable.Deserialize
            Dim strm As New ArchiveStream(transformation)
            Try
                Utility.Deserialize(strm, ax)
                Utility.Deserialize(strm, ay)
                Utility.Deserialize(strm, ex)
                Utility.Deserialize(strm, ey)
            Finally
                strm.Flush()
                strm.Close()
            End Try
        End Sub

        Public Function Clone() As echtkoord Implements ISimpleCloneable(Of echtkoord).Clone
            Return New echtkoord() With {
                .ax = ax,
                .ay = ay,
                .ex = ex,
                .ey = ey
            }
        End Function

        ''' <summary>
        ''' Covers the same four fields as Serialize. Its total presizes the stream Serialize writes
        ''' into.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Return 0 +
                   Utility.SizeOf(ax) +
                   Utility.SizeOf(ay) +
                   Utility.SizeOf(ex) +
                   Utility.SizeOf(ey)
        End Function

        ''' <summary>
        ''' If a write fails, Finally still closes the stream and the exception propagates past
        ''' Return.
        ''' </summary>
        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim strm As New ArchiveStream(SizeOf())
            Dim result As Byte() = Nothing
            Try
                strm.WriteBytes(Utility.Serialize(ax))
                strm.WriteBytes(Utility.Serialize(ay))
                strm.WriteBytes(Utility.Serialize(ex))
                strm.WriteBytes(Utility.Serialize(ey))
                result = strm.ToArray()
            Finally
                strm.Flush()
                strm.Close()
            End Try
            Return result
        End Function

    End Class

End Namespace
