' Wraps an eleven-byte buffer with conversion to and from a byte array via ArchiveStream and
' Utility. Construction either runs Initialize on the freshly allocated buffer or, given a byte
' array, deserializes into it; afterwards the buffer is only ever changed in place. Clone builds a
' default instance and copies the bytes across, so the copy shares no storage with the original.
Imports Telbetra.Framework.IO

Namespace Types
  Public NotInheritable Class Byte11X
    Implements ISimpleCloneable(Of Byte11X)
    Implements ITransformable

#Region "Fields"
    ''' <summary>
    ''' Upper bound 10, so eleven elements.
    ''' </summary>
    Private m_y(10) As Byte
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
      ' Initialize is not called on this path; the buffer's contents come from Deserialize.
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
        stream.Flush()
        ' Close runs in Finally, so a failed read does not leave the stream open.
        stream.Close()
      End Try
    End Sub

    Public Function Clone() As Byte11X Implements ISimpleCloneable(Of Byte11X).Clone
      Dim result As Byte11X

      result = New Byte11X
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
