' Holds a 128-byte buffer with serialization to and from a byte array through ArchiveStream and
' Utility. The buffer is allocated with the object and only ever overwritten in place by the y
' setter, Deserialize and Clone. Serialize sizes its stream with SizeOf.
Imports Telbetra.Framework.IO

Namespace Types
  Public NotInheritable Class Byte128
    Implements ISimpleCloneable(Of Byte128)
    Implements ITransformable

#Region "Fields"
    ''' <summary>
    ''' Upper bound 127, so 128 elements.
    ''' </summary>
    Private m_y(127) As Byte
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
        ' With no length check here, a shorter value overwrites only the leading bytes and leaves
        ' the rest unchanged, while a value longer than 128 makes Array.Copy throw
        ' ArgumentException.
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

    Public Function Clone() As Byte128 Implements ISimpleCloneable(Of Byte128).Clone
      Dim result As Byte128

      result = New Byte128
      ' The clone's own 128-byte array receives the copy, so the two instances share no storage.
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
