' Holds a ten-byte buffer with byte-array serialization through ArchiveStream and Utility.
' Serialize creates a stream with the capacity reported by SizeOf, writes the output of
' Utility.Serialize for the buffer and returns the stream's contents; Deserialize runs the reverse
' path on a stream built over the input. The buffer is never reallocated, only copied into.
Imports Telbetra.Framework.IO

Namespace Types
  Public NotInheritable Class Byte10X
    Implements ISimpleCloneable(Of Byte10X)
    Implements ITransformable

#Region "Fields"
    ''' <summary>
    ''' Upper bound 9, so exactly ten elements, the length the y setter insists on.
    ''' </summary>
    Private m_y(9) As Byte
#End Region

#Region "Constants"
    Private Const s_Version As Integer = 1
#End Region

#Region "Constructor/Destructor"
    Public Sub New()
      MyBase.New
      Initialize(y, Nothing)
    End Sub
    Public Sub New(ByVal transformation() As Byte)
      MyBase.New
      Deserialize(transformation)
    End Sub
#End Region

#Region "Implements ITransformable"
    Public Property y() As Byte()
      Get
        Return m_y
      End Get
      Set(ByVal value() As Byte)
        If (value Is Nothing) Then Throw New ArgumentNullException("value")
        ' A value of any length other than ten throws ArgumentOutOfRangeException, keeping the
        ' buffer size fixed.
        If (m_y.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
        Array.Copy(value, m_y, value.Length)
      End Set
    End Property

    Public ReadOnly Property Version() As Integer Implements ITransformable.Version
      Get
        Return s_Version
      End Get
    End Property

    Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
      Dim stream As New ArchiveStream(transformation)
      Try
        Utility.Deserialize(stream, y)
      Finally
        stream.Flush()
        stream.Close()
      End Try
    End Sub

    Public Function Clone() As Byte10X Implements ISimpleCloneable(Of Byte10X).Clone
      Dim result As Byte10X

      result = New Byte10X
      Array.Copy(y, result.y, y.Length)

      Return (result)
    End Function

    Public Function SizeOf() As Integer Implements ITransformable.SizeOf
      Dim result As Integer

      result = 0
      result += Utility.SizeOf(y)

      Return (result)
    End Function

    Public Function Serialize() As Byte() Implements ITransformable.Serialize
      Dim stream As New ArchiveStream(SizeOf)
      Dim result() As Byte = Nothing

      Try
        stream.WriteBytes(Utility.Serialize(y))
        ' If WriteBytes throws, result is never assigned and the Finally block still flushes and
        ' closes the stream before the exception propagates.
        result = stream.ToArray
      Finally
        stream.Flush()
        stream.Close()
      End Try

      Return (result)
    End Function
#End Region

  End Class

End Namespace
