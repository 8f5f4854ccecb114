' Keeps a 22-byte buffer that can be serialized to and rebuilt from a byte array through
' ArchiveStream and the Utility helpers. Because the y getter returns the live array and the
' setter, Deserialize and Clone all copy into it rather than replace it, the array reference is
' stable for the life of the object. The byte-array constructor relies on the field initializer
' having allocated the buffer before Deserialize runs.
Imports Telbetra.Framework.IO

Namespace Types
  Public NotInheritable Class Byte11
    Implements ISimpleCloneable(Of Byte11)
    Implements ITransformable

#Region "Fields"
    ''' <summary>
    ''' Upper bound 21 yields 22 elements.
    ''' </summary>
    Private m_y(21) As Byte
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
        ' Only an array of exactly 22 bytes passes; the copy then overwrites every element.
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

    Public Function Clone() As Byte11 Implements ISimpleCloneable(Of Byte11).Clone
      Dim result As Byte11

      result = New Byte11
      Array.Copy(y, result.y, y.Length)

      Return (result)
    End Function

    Public Function SizeOf() As Integer Implements ITransformable.SizeOf
      Dim result As Integer

      result = 0
      ' The size is whatever Utility.SizeOf reports for the 22-byte array; Serialize uses it as
      ' the stream's initial capacity.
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
