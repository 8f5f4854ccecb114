' Holds a Single eBreite and a Byte yWoher and converts them to and from bytes through
' ITransformable. Serialize sizes an ArchiveStream with SizeOf and writes eBreite, then yWoher.
' Deserialize, which the byte-array constructor also runs, reads them in that same order, and both
' methods close the stream in a Finally. Version returns 1 but is not part of the bytes.
Imports Telbetra.Framework.IO

Namespace Types
  Public NotInheritable Class F1KunstEvTeil : Implements ISimpleCloneable(Of F1KunstEvTeil), ITransformable

#Region " Fields "
    Private m_eBreite As Single
    Private m_yWoher As Byte

    Private Const s_Version As Integer = 1
#End Region

#Region " Ctor "
    Public Sub New()
    End Sub
    Public Sub New(ByVal transformation As Byte())
      Me.Deserialize(transformation)
    End Sub
#End Region

#Region " Properties "
    Public Property eBreite() As Single
      Get
        Return m_eBreite
      End Get
      Set(ByVal value As Single)
        m_eBreite = value
      End Set
    End Property
    Public Property yWoher() As Byte
      Get
        Return m_yWoher
      End Get
      Set(ByVal value As Byte)
        m_yWoher = value
      End Set
    End Property
    Public ReadOnly Property Version() As Integer Implements ITransformable.Version
      Get
        Return s_Version
      End Get
    End Property
#End Region

#Region " Methods "
    Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
      Dim stream As New ArchiveStream(transformation)
      Try
        ' The read order must mirror Serialize: eBreite first, then yWoher. Otherwise the bytes
        ' land in the wrong property.
        Utility.Deserialize(stream, Me.eBreite)
        Utility.Deserialize(stream, Me.yWoher)
      Finally
        stream.Flush()
        stream.Close()
      End Try
    End Sub
    Public Function Clone() As F1KunstEvTeil Implements ISimpleCloneable(Of F1KunstEvTeil).Clone
      Dim retValue As New F1KunstEvTeil
      retValue.eBreite = Me.eBreite
      retValue.yWoher = Me.yWoher
      Return retValue
    End Function
    Public Function SizeOf() As Integer Implements ITransformable.SizeOf
      ' This has to cover exactly the fields Serialize writes, since Serialize uses it to size the
      ' stream.
      Return 0 + Utility.SizeOf(Me.eBreite) + Utility.SizeOf(Me.yWoher)
    End Function
    Public Function Serialize() As Byte() Implements ITransformable.Serialize
      Dim stream As New ArchiveStream(Me.SizeOf)
      Dim buffer() As Byte = Nothing
      Try
        stream.WriteBytes(Utility.Serialize(Me.eBreite))
        stream.WriteBytes(Utility.Serialize(Me.yWoher))
        buffer = stream.ToArray
      Finally
        stream.Flush()
        stream.Close()
      End Try
      Return buffer
    End Function
#End Region

  End Class
End Namespace
