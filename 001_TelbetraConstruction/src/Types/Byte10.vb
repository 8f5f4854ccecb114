' Keeps a 20-byte buffer and converts it to and from a serialized byte array via ArchiveStream and
' Utility. The array is created once with the object and only ever overwritten in place, by the y
' setter, by Deserialize and by Clone's copy into the new instance, so callers holding the array
' returned by y see every later change. SizeOf feeds the capacity of the stream built in
' Serialize.
Imports Telbetra.Framework.IO

Namespace Types
  Public NotInheritable Class Byte10
    Implements ISimpleCloneable(Of Byte10)
    Implements ITransformable

#Region "Fields"
    ''' <summary>
    ''' Upper bound 19 yields 20 bytes, the only length the y setter accepts.
    ''' </summary>
    Private m_y(19) As Byte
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
        Utility.Deserialize(stream, y)
      Finally
        ' Runs even if Utility.Deserialize throws, so the stream is closed either way; the
        ' exception still reaches the caller.
        stream.Flush()
        stream.Close()
      End Try
    End Sub

    Public Function Clone() As Byte10 Implements ISimpleCloneable(Of Byte10).Clone
      Dim result As Byte10

      result = New Byte10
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
