' Converts between the primitive numbers Short, Integer, Long, Single and Double and their raw
' bytes by block-copying each value's memory, so bytes follow the running process's native byte
' order. The public overloads fix the byte width for each type and pass it to three private
' generic helpers. CopyTo writes into a caller's array at an offset, ConvertFrom returns a new
' array, and ConvertTo reads a value back. The write and read helpers check for a null array, a
' negative start and too little remaining space before copying. When the copy itself fails,
' ConvertTo appends the error to App.log and returns the type's default value instead of throwing.
Imports System.Globalization
Imports System.IO

Public NotInheritable Class ByteBuffer

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Overloads without a startIndex write at offset 0. The width passed on (2, 4 or 8) must equal
    ''' the type's size, because BlockCopy copies exactly that many bytes.
    ''' </summary>
    Public Shared Sub CopyTo(ByVal target() As Byte, ByVal value As Short)
        CopyTo(target, value, 0)
    End Sub

    Public Shared Sub CopyTo(ByVal target() As Byte, ByVal value As Short, ByVal startIndex As Integer)
        CopyTo(Of Short)(target, value, startIndex, 2)
    End Sub

    Public Shared Sub CopyTo(ByVal target() As Byte, ByVal value As Integer)
        CopyTo(target, value, 0)
    End Sub

    Public Shared Sub CopyTo(ByVal target() As Byte, ByVal value As Integer, ByVal startIndex As Integer)
        CopyTo(Of Integer)(target, value, startIndex, 4)
    End Sub

    Public Shared Sub CopyTo(ByVal target() As Byte, ByVal value As Long)
        CopyTo(target, value, 0)
    End Sub

    Public Shared Sub CopyTo(ByVal target() As Byte, ByVal value As Long, ByVal startIndex As Integer)
        CopyTo(Of Long)(target, value, startIndex, 8)
    End Sub

    Public Shared Sub CopyTo(ByVal target() As Byte, ByVal value As Single)
        CopyTo(target, value, 0)
    End Sub

    Public Shared Sub CopyTo(ByVal target() As Byte, ByVal value As Single, ByVal startIndex As Integer)
        CopyTo(Of Single)(target, value, startIndex, 4)
    End Sub

    Public Shared Sub CopyTo(ByVal target() As Byte, ByVal value As Double)
        CopyTo(target, value, 0)
    End Sub

    Public Shared Sub CopyTo(ByVal target() As Byte, ByVal value As Double, ByVal startIndex As Integer)
        CopyTo(Of Double)(target, value, startIndex, 8)
    End Sub

    Private Shared Sub CopyTo(Of T As Structure)(ByVal target() As Byte, ByVal value As T, ByVal startIndex As Integer, ByVal length As Integer)
        If target Is Nothing Then Throw New ArgumentNullException("target")
        If startIndex < 0 Then Throw New ArgumentOutOfRangeException("startIndex")

        ' A target of 6 bytes with startIndex 4 leaves 2 bytes, so writing an Integer (4 bytes)
        ' throws with Length '4' and Buffer size '2'. A startIndex past the end makes available
        ' negative, which is rejected the same way.
        Dim available As Integer = target.Length - startIndex
        If available < length Then
            Throw New ArgumentException(String.Format(CultureInfo.InvariantCulture, "The given length exceeds the buffer length. Length: '{0}' Buffer size: '{1}'", length, available))
        End If

        ' BlockCopy accepts only arrays of primitives, so the value is wrapped in a one-element
        ' array of T and its first length bytes are copied.
        System.Buffer.BlockCopy(New T() {value}, 0, target, startIndex, length)
    End Sub

    Public Shared Function FromInt16(ByVal value As Short) As Byte()
        Return ConvertFrom(Of Short)(value, 2)
    End Function

    Public Shared Function FromInt32(ByVal value As Integer) As Byte()
        Return ConvertFrom(Of Integer)(value, 4)
    End Function

    Public Shared Function FromInt64(ByVal value As Long) As Byte()
        Return ConvertFrom(Of Long)(value, 8)
    End Function

    Public Shared Function FromSingle(ByVal value As Single) As Byte()
        Return ConvertFrom(Of Single)(value, 4)
    End Function

    Public Shared Function FromDouble(ByVal value As Double) As Byte()
        Return ConvertFrom(Of Double)(value, 8)
    End Function

    Private Shared Function ConvertFrom(Of T As Structure)(ByVal value As T, ByVal length As Integer) As Byte()
        ' VB array bounds give the upper index, so length 4 creates indices 0 to 3.
        Dim result(length - 1) As Byte
        ' On a little-endian machine, FromInt32(1) yields {1, 0, 0, 0}.
        System.Buffer.BlockCopy(New T() {value}, 0, result, 0, length)
        Return result
    End Function

    Public Shared Function ToInt16(ByVal buffer() As Byte) As Short
        Return ToInt16(buffer, 0)
    End Function

    Public Shared Function ToInt16(ByVal buffer() As Byte, ByVal startIndex As Integer) As Short
        Return ConvertTo(Of Short)(buffer, startIndex, 2)
    End Function

    Public Shared Function ToInt32(ByVal buffer() As Byte) As Integer
        Return ToInt32(buffer, 0)
    End Function

    Public Shared Function ToInt32(ByVal buffer() As Byte, ByVal startIndex As Integer) As Integer
        Return ConvertTo(Of Integer)(buffer, startIndex, 4)
    End Function

    Public Shared Function ToInt64(ByVal buffer() As Byte) As Long
        Return ToInt64(buffer, 0)
    End Function

    Public Shared Function ToInt64(ByVal buffer() As Byte, ByVal startIndex As Integer) As Long
        Return ConvertTo(Of Long)(buffer, startIndex, 8)
    End Function

    Public Shared Function ToSingle(ByVal buffer() As Byte) As Single
        Return ToSingle(buffer, 0)
    End Function

    Public Shared Function ToSingle(ByVal buffer() As Byte, ByVal startIndex As Integer) As Single
        Return ConvertTo(Of Single)(buffer, startIndex, 4)
    End Function

    Public Shared Function ToDouble(ByVal buffer() As Byte) As Double
        Return ToDouble(buffer, 0)
    End Function

    Public Shared Function ToDouble(ByVal buffer() As Byte, ByVal startIndex As Integer) As Double
        Return ConvertTo(Of Double)(buffer, startIndex, 8)
    End Function

    ''' <summary>
    ''' Mirrors CopyTo's checks and then copies length bytes from startIndex into a T-typed array.
    ''' </summary>
    Private Shared Function ConvertTo(Of T As Structure)(ByVal buffer() As Byte, ByVal startIndex As Integer, ByVal length As Integer) As T
        If buffer Is Nothing Then Throw New ArgumentNullException("buffer")
        If startIndex < 0 Then Throw New ArgumentOutOfRangeException("startIndex")

        Dim available As Integer = buffer.Length - startIndex
        If available < length Then
            Throw New ArgumentException(String.Format(CultureInfo.InvariantCulture, "The given length exceeds the buffer length. Length: '{0}' Buffer size: '{1}'", length, available))
        End If

        ' Only element 0 is returned. When length equals the size of T, the copied bytes fill
        ' exactly that element.
        Dim result(1) As T
        ' On failure, the exception text and Public50.csFehlerzeile are appended to App.log in the
        ' current directory, using Defaults.Encoding. result(0) then keeps its default of 0.
        Try
            System.Buffer.BlockCopy(buffer, startIndex, result, 0, length)
        Catch ex As Exception
            Dim writer As New StreamWriter("App.log", True, Defaults.Encoding)
            writer.WriteLine("Exception in ConvertTo() : " & ex.ToString())
            writer.WriteLine("Fehlerzeile: " & CStr(Public50.csFehlerzeile))
            writer.Close()
        End Try
        Return result(0)
    End Function
End Class
