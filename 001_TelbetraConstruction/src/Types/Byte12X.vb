' Keeps a twelve-byte buffer and round-trips it through a byte array with ArchiveStream and the
' Utility helpers. The y getter returns the internal array, so code holding it sees later changes
' made by the setter or Deserialize, both of which work on that array instead of replacing it.
' Clone produces a separate instance by copying the bytes into a fresh object.
Imports Telbetra.Framework.IO

Namespace Types
  Public NotInheritable Class Byte12X
    Implements ISimpleCloneable(Of Byte12X)
    Implements ITransformable

#Region "Fields"
    ''' <summary>
    ''' Upper bound 11, so twelve elements.
    ''' </summary>
    Private m_y(11) As Byte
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
        ' Any length other than twelve throws, which keeps the buffer size constant.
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

    Public Function Clone() As Byte12X Implements ISimpleCloneable(Of Byte12X).Clone
      Dim result As Byte12X

      result = New Byte12X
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
        ' result is only set once WriteBytes succeeds; either way the Finally block flushes and
        ' closes the stream.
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
