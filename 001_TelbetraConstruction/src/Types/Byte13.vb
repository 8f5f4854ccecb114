' Holds a 26-byte buffer that is written to and read from a byte array through ArchiveStream and
' Utility. Serialize builds a stream with SizeOf as its capacity, writes the serialized buffer and
' returns the stream's array; Deserialize wraps the input in a stream and hands the existing
' buffer to Utility.Deserialize. Instances keep one array for their whole life, and Clone copies
' into a new instance's own array.
Imports Telbetra.Framework.IO

Namespace Types
  Public NotInheritable Class Byte13
    Implements ISimpleCloneable(Of Byte13)
    Implements ITransformable

#Region "Fields"
    ''' <summary>
    ''' Upper bound 25 yields 26 elements, the length the y setter requires.
    ''' </summary>
    Private m_y(25) As Byte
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
        ' The instance's own array is passed; no new buffer is allocated on this path.
        Utility.Deserialize(stream, y)
      Finally
        stream.Flush()
        stream.Close()
      End Try
    End Sub

    Public Function Clone() As Byte13 Implements ISimpleCloneable(Of Byte13).Clone
      Dim result As Byte13

      result = New Byte13
      Array.Copy(y, result.y, y.Length)

      Return (result)
    End Function

    Public Function SizeOf() As Integer Implements ITransformable.SizeOf
      Dim result As Integer

      result = 0
      ' Delegates entirely to Utility.SizeOf for the 26-byte array.
      result += Utility.SizeOf(y)

      Return (result)
    End Function

    Public Function Serialize() As Byte() Implements ITransformable.Serialize
      Dim stream As New ArchiveStream(SizeOf)
      Dim result() As Byte = Nothing

      Try
        stream.WriteBytes(Utility.Serialize(y))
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
