' Wraps a fixed buffer of two bytes that can be round-tripped through a byte array with
' ArchiveStream and the Utility helpers. The buffer is allocated by its field declaration and
' never replaced: the y setter, Deserialize and Clone all copy into it, so a reference taken from
' y stays tied to this instance. Serialize asks SizeOf for the stream capacity, and the byte-array
' constructor skips Initialize and goes straight to Deserialize.
Imports Telbetra.Framework.IO

Namespace Types
  Public NotInheritable Class Byte1
    Implements ISimpleCloneable(Of Byte1)
    Implements ITransformable

#Region "Fields"
    ''' <summary>
    ''' Upper bound 1, so two elements; the setter's length check compares against this array.
    ''' </summary>
    Private m_y(1) As Byte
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
        ' Exactly two bytes are accepted; a null or wrongly sized value throws before m_y is
        ' touched.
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

    Public Function Clone() As Byte1 Implements ISimpleCloneable(Of Byte1).Clone
      Dim result As Byte1

      result = New Byte1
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
