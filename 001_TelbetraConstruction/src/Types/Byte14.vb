' Stores a 28-byte buffer and converts it to and from a serialized byte array through
' ArchiveStream and Utility. The y getter hands out the live buffer, and the setter and Clone's
' copy both overwrite that array in place rather than replacing it, as Deserialize works on it
' directly. SizeOf drives the capacity of the stream Serialize creates.
Imports Telbetra.Framework.IO

Namespace Types
  Public NotInheritable Class Byte14
    Implements ISimpleCloneable(Of Byte14)
    Implements ITransformable

#Region "Fields"
    ''' <summary>
    ''' Upper bound 27 gives 28 elements.
    ''' </summary>
    Private m_y(27) As Byte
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
        ' Only exactly 28 bytes are accepted, so the buffer never changes size.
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

    Public Function Clone() As Byte14 Implements ISimpleCloneable(Of Byte14).Clone
      Dim result As Byte14

      result = New Byte14
      ' The new Byte14 allocates its own array in its field initializer, so the clone is
      ' independent of this instance.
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
