' Stores a 200-byte block and moves it in and out of a byte array with ArchiveStream and the
' Utility serializers. The getter of y hands out the internal array itself, so element writes
' through it change this instance directly, while the setter copies element by element and never
' swaps the array. The default constructor runs Initialize on the buffer; the byte-array
' constructor instead fills it through Deserialize.
Imports Telbetra.Framework.IO

Namespace Types
  Public NotInheritable Class Byte100
    Implements ISimpleCloneable(Of Byte100)
    Implements ITransformable

#Region "Fields"
    ''' <summary>
    ''' Declared with upper bound 199, giving 200 elements.
    ''' </summary>
    Private m_y(199) As Byte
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
        stream.Flush()
        stream.Close()
      End Try
    End Sub

    Public Function Clone() As Byte100 Implements ISimpleCloneable(Of Byte100).Clone
      Dim result As Byte100

      result = New Byte100
      ' The new instance already owns its own 200-byte array, so copying into it leaves the clone
      ' independent of this object.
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
