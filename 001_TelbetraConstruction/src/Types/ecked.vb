' Holds a fixed eight-element Short array and two Char values, and converts them to and from a
' byte array. The array is written first through the generic Short overloads of the Utility
' helpers, followed by zwischen and sitz, and Deserialize reads in the same order. The ecknr
' setter copies into the array the object owns, so its length stays eight and Clone gets an array
' of its own.
Imports Telbetra.Framework.IO

Namespace Types

    Public NotInheritable Class ecked
        Implements ISimpleCloneable(Of ecked)
        Implements ITransformable

        Private Const s_Version As Integer = 1

        Public Sub New()
            ' Only the default constructor calls Initialize. The byte-array constructor leaves the
            ' array to the field initializer and Deserialize.
            Initialize(ecknr, CShort(0))
        End Sub

        Public Sub New(ByVal transformation As Byte())
            Deserialize(transformation)
        End Sub

        ''' <summary>
        ''' New Short(7) gives eight elements, indexes 0 to 7, and the setter refuses any other
        ''' length.
        ''' </summary>
        Private m_ecknr As Short() = New Short(7) {}
        Public Property ecknr As Short()
            Get
                Return m_ecknr
            End Get
            Set(ByVal value As Short())
                If value Is Nothing Then
                    Throw New ArgumentNullException(NameOf(value))
                End If
                ' For example, a seven- or nine-element array throws, while an eight-element one
                ' is copied in place, so a reference taken earlier from the getter sees the new
                ' values.
                If m_ecknr.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException(NameOf(value))
                End If
                Array.Copy(value, m_ecknr, value.Length)
            End Set
        End Property

        Public Property zwischen As Char

        Public Property sitz As Char

        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        Public Sub Deserialize(ByVal transformation As Byte()) Implements ITransformable.Deserialize
            Dim strm As New ArchiveStream(transformation)
            Try
                ' The explicit Of Short selects the array overload for ecknr. The array is read
                ' before the two Char values, matching Serialize.
                Utility.Deserialize(Of Short)(strm, ecknr)
                Utility.Deserialize(strm, zwischen)
                Utility.Deserialize(strm, sitz)
            Finally
                strm.Flush()
                strm.Close()
            End Try
        End Sub

        Public Function Clone() As ecked Implements ISimpleCloneable(Of ecked).Clone
            Dim result As New ecked()
            ' Copies into the clone's own eight-element array, so the two objects never share it.
            Array.Copy(ecknr, result.ecknr, ecknr.Length)
            result.zwischen = zwischen
            result.sitz = sitz
            Return result
        End Function ' Clone

        ''' <summary>
        ''' Covers the same three members as Serialize, in the same order. The total presizes the
        ''' stream.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Return 0 +
                   Utility.SizeOf(Of Short)(ecknr) +
                   Utility.SizeOf(zwischen) +
                   Utility.SizeOf(sitz)
        End Function ' SizeOf

        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim strm As New ArchiveStream(SizeOf())
            Dim result As Byte() = Nothing
            Try
                strm.WriteBytes(Utility.Serialize(Of Short)(ecknr))
                strm.WriteBytes(Utility.Serialize(zwischen))
                strm.WriteBytes(Utility.Serialize(sitz))
                result = strm.ToArray()
            Finally
                strm.Flush()
                strm.Close()
            End Try
            Return result
        End Function ' Serialize

    End Class

End Namespace
