' Holds a fixed block of 5 bytes and converts it to and from a byte array through ArchiveStream
' and Utility. The array comes from the field initializer and is only ever overwritten in place.
' Serialize writes exactly what SizeOf counts, and Deserialize hands that same array to
' Utility.Deserialize.
Imports System.IO
Imports Telbetra.Framework.IO

Namespace Types
    Public NotInheritable Class Byte5X
        Implements ISimpleCloneable(Of Byte5X)
        Implements ITransformable

        Private Const s_Version As Integer = 1

        ''' <summary>
        ''' Upper bound 5 - 1 gives 5 elements, indices 0 to 4, all zero when the array is created.
        ''' </summary>
        Private m_y(5 - 1) As Byte

        Public Sub New()
            Utility.Initialize(Of Byte)(y, 0)
        End Sub

        Public Sub New(transformation As Byte())
            Deserialize(transformation)
        End Sub

        Public Property y As Byte()
            Get
                Return Me.m_y
            End Get
            Set(value As Byte())
                If value Is Nothing Then
                    Throw New ArgumentNullException(NameOf(value))
                End If
                If Me.m_y.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException(NameOf(value))
                End If
                ' Copies into the existing array instead of replacing it, so the length stays 5
                ' and references already taken from the getter stay live; a 4-byte value throws at
                ' the length check.
                Array.Copy(value, Me.m_y, value.Length)
            End Set
        End Property

        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get
                Return Byte5X.s_Version
            End Get
        End Property

        Public Sub Deserialize(transformation As Byte()) Implements ITransformable.Deserialize
            Dim stream As New ArchiveStream(transformation)
            Try
                Utility.Deserialize(Of Byte)(stream, Me.y)

            Finally
                ' Runs even when Utility.Deserialize throws, and the exception still reaches the
                ' caller.
                stream.Flush()
                stream.Close()

            End Try
        End Sub

        Public Function Clone() As Byte5X Implements ISimpleCloneable(Of Byte5X).Clone
            Dim result As New Byte5X()

            ' The element copy gives the clone its own array, so edits to one instance never show
            ' in the other.
            Array.Copy(Me.y, result.y, Me.y.Length)

            Return result
        End Function

        ''' <summary>
        ''' Counts only y, matching Serialize, which writes no Version; both must change together
        ''' when a field is added.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Dim result As Integer

            'Version.

            'y
            result += Utility.SizeOf(Of Byte)(Me.y)

            Return result
        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim stream As New ArchiveStream(Me.SizeOf)
            Dim result As Byte() = Nothing
            Try
                'Version.

                'y
                stream.WriteBytes(Utility.Serialize(Of Byte)(Me.y))

                ' Read inside the Try so the bytes are captured before the Finally closes the
                ' stream.
                result = stream.ToArray

            Finally
                stream.Flush()
                stream.Close()

            End Try

            Return result
        End Function

    End Class

End Namespace
