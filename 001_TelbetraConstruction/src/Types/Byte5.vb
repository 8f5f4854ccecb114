' Holds a fixed block of 10 bytes, converts it to and from a byte array through ArchiveStream and
' Utility, and compares instances by content. The array comes from the field initializer and is
' only ever overwritten in place. The two operators, both Equals overloads and GetHashCode all
' read those same bytes, so instances with equal bytes compare equal and hash alike.
Imports System.IO
Imports System.Runtime.CompilerServices
Imports Telbetra.Framework.IO

Namespace Types
    Public NotInheritable Class Byte5
        Implements ISimpleCloneable(Of Byte5)
        Implements ITransformable
        Implements IEquatable(Of Byte5)

        Private Const s_Version As Integer = 1

        ''' <summary>
        ''' Upper bound 10 - 1 gives 10 elements, indices 0 to 9, all zero when the array is
        ''' created.
        ''' </summary>
        Private m_y(10 - 1) As Byte

        Public Shared Operator =(left As Byte5, right As Byte5) As Boolean
            Dim result As Boolean

            ' A non-null left side delegates to Equals(Byte5); with a null left side the result is
            ' True only when right is null as well.
            If Not ReferenceEquals(left, Nothing) Then
                result = left.Equals(right)
            Else
                result = ReferenceEquals(right, Nothing)
            End If

            Return result
        End Operator

        Public Shared Operator <>(left As Byte5, right As Byte5) As Boolean
            Dim result As Boolean

            ' Mirrors the = operator case by case, so Nothing <> Nothing is False and Nothing <>
            ' an instance is True.
            If Not ReferenceEquals(left, Nothing) Then
                result = Not left.Equals(right)
            Else
                result = Not ReferenceEquals(right, Nothing)
            End If

            Return result
        End Operator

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
                ' Copies in place, so the length always stays 10; the loop in Equals relies on
                ' that when it indexes other.y with this instance's indices.
                Array.Copy(value, Me.m_y, value.Length)
            End Set
        End Property

        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get
                Return Byte5.s_Version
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

        Public Function Clone() As Byte5 Implements ISimpleCloneable(Of Byte5).Clone
            Dim result As New Byte5()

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

        Public Overrides Function Equals(obj As Object) As Boolean
            Dim result As Boolean

            ' Requires the exact same runtime type; as the class is NotInheritable that means obj
            ' is a Byte5, and null or any other type leaves result False.
            If Not ReferenceEquals(obj, Nothing) AndAlso Me.GetType.Equals(obj.GetType) Then
                result = Me.Equals(CType(obj, Byte5))
            End If

            Return result
        End Function

        Public Overrides Function GetHashCode() As Integer
            Dim result As Integer = 17

            For Each value As Byte In Me.m_y
                ' The mask keeps 24 bits, so result * 31 + 255 stays under 520,093,921 and cannot
                ' overflow Integer; e.g. a first byte of 2 gives 17 * 31 + 2 = 529. Because y
                ' exposes the live array, changing its bytes changes this hash.
                result = ((result * 31) + value) And &HFFFFFF
            Next

            Return result
        End Function

        Public Overloads Function Equals(other As Byte5) As Boolean Implements IEquatable(Of Byte5).Equals
            Dim result As Boolean

            ' A null other leaves result False; the same reference returns True without the loop,
            ' which otherwise stops at the first index where the bytes differ.
            If Not ReferenceEquals(other, Nothing) Then
                If ReferenceEquals(other, Me) Then
                    result = True
                Else
                    result = True
                    For index As Integer = 0 To Me.y.Length - 1
                        If Me.y(index) <> other.y(index) Then
                            result = False
                            Exit For
                        End If
                    Next
                End If
            End If

            Return result
        End Function

    End Class

End Namespace
