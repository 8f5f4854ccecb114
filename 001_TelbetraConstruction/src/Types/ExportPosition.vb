' Holds four Integer values and a change flag and converts them to a byte array and back through
' ITransformable. Serialize asks SizeOf for the buffer size, then writes the five values in a
' fixed order into an ArchiveStream. Deserialize, which the byte-array constructor also runs,
' reads them back in the same order. Version returns the constant 1, but Serialize does not write
' it into the bytes, so the format carries no version marker of its own.
Imports Telbetra.Framework.IO

Namespace Types
  Public NotInheritable Class ExportPosition : Implements ISimpleCloneable(Of ExportPosition), ITransformable

#Region " Fields "
    Private m_lOnbVon As Integer
    Private m_lOnbBis As Integer
    Private m_lOnaVon As Integer
    Private m_lOnaBis As Integer
    Private m_bChange As Boolean

    Private Const s_Version As Integer = 1
#End Region

#Region " Ctor "
    Public Sub New()
    End Sub
    ''' <summary>
    ''' Fills the new instance straight from bytes produced by Serialize; any exception from
    ''' Deserialize escapes the constructor.
    ''' </summary>
    Public Sub New(ByVal transformation As Byte())
      Me.Deserialize(transformation)
    End Sub
#End Region

#Region " Properties "
    Public Property lOnbVon() As Integer
      Get
        Return m_lOnbVon
      End Get
      Set(ByVal value As Integer)
        m_lOnbVon = value
      End Set
    End Property
    Public Property lOnbBis() As Integer
      Get
        Return m_lOnbBis
      End Get
      Set(ByVal value As Integer)
        m_lOnbBis = value
      End Set
    End Property
    Public Property lOnaVon() As Integer
      Get
        Return m_lOnaVon
      End Get
      Set(ByVal value As Integer)
        m_lOnaVon = value
      End Set
    End Property
    Public Property lOnaBis() As Integer
      Get
        Return m_lOnaBis
      End Get
      Set(ByVal value As Integer)
        m_lOnaBis = value
      End Set
    End Property
    Public Property bChange() As Boolean
      Get
        Return m_bChange
      End Get
      Set(ByVal value As Boolean)
        m_bChange = value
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
        ' These reads must keep the same order as the writes in Serialize; swapping two lines on
        ' either side would load each value into the wrong property.
        Utility.Deserialize(stream, Me.lOnbVon)
        Utility.Deserialize(stream, Me.lOnbBis)
        Utility.Deserialize(stream, Me.lOnaVon)
        Utility.Deserialize(stream, Me.lOnaBis)
        Utility.Deserialize(stream, Me.bChange)
      Finally
        stream.Flush()
        stream.Close()
      End Try
    End Sub
    Public Function Clone() As ExportPosition Implements ISimpleCloneable(Of ExportPosition).Clone
      Dim retValue As New ExportPosition
      retValue.lOnbVon = Me.lOnbVon
      retValue.lOnbBis = Me.lOnbBis
      retValue.lOnaVon = Me.lOnaVon
      retValue.lOnaBis = Me.lOnaBis
      retValue.bChange = Me.bChange
      Return retValue
    End Function
    Public Function SizeOf() As Integer Implements ITransformable.SizeOf
      ' Sums the serialized size of each field that Serialize writes; the leading 0 only starts
      ' the sum. A new field has to be added here, in Serialize and in Deserialize together.
      Return 0 + Utility.SizeOf(Me.lOnbVon) + Utility.SizeOf(Me.lOnbBis) + Utility.SizeOf(Me.lOnaVon) _
      + Utility.SizeOf(Me.lOnaBis) + Utility.SizeOf(Me.bChange)
    End Function
    Public Function Serialize() As Byte() Implements ITransformable.Serialize
      ' Sized by SizeOf before any write, so SizeOf must match the bytes written below.
      Dim stream As New ArchiveStream(Me.SizeOf)
      Dim buffer() As Byte = Nothing
      Try
        stream.WriteBytes(Utility.Serialize(Me.lOnbVon))
        stream.WriteBytes(Utility.Serialize(Me.lOnbBis))
        stream.WriteBytes(Utility.Serialize(Me.lOnaVon))
        stream.WriteBytes(Utility.Serialize(Me.lOnaBis))
        stream.WriteBytes(Utility.Serialize(Me.bChange))
        ' Taken inside the Try, so on failure the Finally still closes the stream and the
        ' exception propagates instead of Nothing being returned.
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
