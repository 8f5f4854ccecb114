' Carries the same ten placement values as UMsprosseneinzellage, five plain bytes and five Byte2
' instances, with the same types and the same serialization order. SizeOf adds up the per-field
' sizes, and Serialize uses that total to create an ArchiveStream and append each field's bytes.
' Deserialize reads them back in identical sequence from a stream over the supplied array. Clone
' assigns the bytes and clones each Byte2, so the copy has its own Byte2 instances.
Namespace Types

''' <summary>
''' Represents a single purlin
''' </summary>
Public NotInheritable Class UMsprosseneinzellageX
  Implements ISimpleCloneable(Of UMsprosseneinzellageX)
  Implements ITransformable

#Region "Felder"

  ''' <summary>
  ''' The Byte fields hold their value directly and start at zero; the Byte2 fields are created with
  ''' the object and stay non-null because their setters refuse Nothing.
  ''' </summary>
  Private m_bezug As Byte
  Private m_schnittbogen As Byte
  Private m_ecke1 As New Byte2
  Private m_ecke2 As New Byte2
  Private m_seite1 As New Byte2
  Private m_seite2 As New Byte2
  Private m_vonseite As New Byte2
  Private m_lage1 As Byte
  Private m_lage2 As Byte
  Private m_stich As Byte

#End Region

#Region "Konstruktoren"

  ''' <summary>
  ''' Default Constructor
  ''' </summary>
  Public Sub New()
  End Sub

  ''' <summary>
  ''' For Deserialization
  ''' </summary>
  Public Sub New(ByVal transformation As Byte())
    ' The declarations above have already created the Byte2 instances by the time Deserialize runs
    ' here.
    Deserialize(transformation)

  End Sub

#End Region

#Region "Properties"

  Public Property bezug() As Byte
    Get
      Return Me.m_bezug
    End Get
    Set(ByVal value As Byte)
      ' Byte setters take any value from 0 to 255 as given; only the Byte2 setters validate, and
      ' only against Nothing.
      Me.m_bezug = value
    End Set
  End Property

  Public Property schnittbogen() As Byte
    Get
      Return Me.m_schnittbogen
    End Get
    Set(ByVal value As Byte)
      Me.m_schnittbogen = value
    End Set
  End Property

  Public Property ecke1() As Byte2
    Get
      Return Me.m_ecke1
    End Get
    Set(ByVal value As Byte2)
      ' Clone, SizeOf and Serialize call into each Byte2 field unconditionally, so a null value
      ' would fail there; the check stops it at assignment.
      If value Is Nothing Then
        Throw New ArgumentNullException("value")
      End If
      Me.m_ecke1 = value
    End Set
  End Property

  Public Property ecke2() As Byte2
    Get
      Return Me.m_ecke2
    End Get
    Set(ByVal value As Byte2)
      If value Is Nothing Then
        Throw New ArgumentNullException("value")
      End If
      Me.m_ecke2 = value
    End Set
  End Property

  Public Property seite1() As Byte2
    Get
      Return Me.m_seite1
    End Get
    Set(ByVal value As Byte2)
      If value Is Nothing Then
        Throw New ArgumentNullException("value")
      End If
      Me.m_seite1 = value
    End Set
  End Property

  Public Property seite2() As Byte2
    Get
      Return Me.m_seite2
    End Get
    Set(ByVal value As Byte2)
      If value Is Nothing Then
        Throw New ArgumentNullException("value")
      End If
      Me.m_seite2 = value
    End Set
  End Property

  Public Property vonseite() As Byte2
    Get
      Return Me.m_vonseite
    End Get
    Set(ByVal value As Byte2)
      If value Is Nothing Then
        Throw New ArgumentNullException("value")
      End If
      Me.m_vonseite = value
    End Set
  End Property

  Public Property lage1() As Byte
    Get
      Return Me.m_lage1
    End Get
    Set(ByVal value As Byte)
      Me.m_lage1 = value
    End Set
  End Property

  Public Property lage2() As Byte
    Get
      Return Me.m_lage2
    End Get
    Set(ByVal value As Byte)
      Me.m_lage2 = value
    End Set
  End Property

  Public Property stich() As Byte
    Get
      Return Me.m_stich
    End Get
    Set(ByVal value As Byte)
      Me.m_stich = value
    End Set
  End Property

#End Region

#Region "ITransformable Members"

  ''' <summary>
  ''' Exposed through Version; nothing in Serialize or Deserialize here writes or tests it.
  ''' </summary>
  Private Const s_Version As Integer = 1

  Public ReadOnly Property Version As Integer Implements ITransformable.Version
    Get
      Return s_Version
    End Get
  End Property

  Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
    Dim archive As New Framework.IO.ArchiveStream(transformation)
    ' Fields are consumed strictly in the order Serialize emits them, from bezug to stich.
    ' Changing this list without changing Serialize and SizeOf the same way shifts every later
    ' value.
    Try
      Utility.Deserialize(archive, bezug)
      Utility.Deserialize(archive, schnittbogen)
      Utility.Deserialize(archive, ecke1)
      Utility.Deserialize(archive, ecke2)
      Utility.Deserialize(archive, seite1)
      Utility.Deserialize(archive, seite2)
      Utility.Deserialize(archive, vonseite)
      Utility.Deserialize(archive, lage1)
      Utility.Deserialize(archive, lage2)
      Utility.Deserialize(archive, stich)
    Finally
      ' The stream is flushed and closed on success and on failure alike; an exception from a read
      ' is not swallowed.
      archive.Flush()
      archive.Close()
    End Try
  End Sub

  ''' <summary>
  ''' Creates an independent copy.
  ''' </summary>
  ''' <returns>A newly created object.</returns>
  ''' <remarks>Every property and field will be cloned.</remarks>
  Public Function Clone() As UMsprosseneinzellageX Implements ISimpleCloneable(Of UMsprosseneinzellageX).Clone
    Dim other As New UMsprosseneinzellageX
    ' Bytes are value types, so assignment suffices. The Byte2 fields below are replaced by
    ' clones, so the copy owns separate objects.
    other.bezug = Me.bezug
    other.schnittbogen = Me.schnittbogen
    other.ecke1 = Me.ecke1.Clone
    other.ecke2 = Me.ecke2.Clone
    other.seite1 = Me.seite1.Clone
    other.seite2 = Me.seite2.Clone
    other.vonseite = Me.vonseite.Clone
    other.lage1 = Me.lage1
    other.lage2 = Me.lage2
    other.stich = Me.stich
    Return other
  End Function

  Public Function SizeOf() As Integer Implements ITransformable.SizeOf
    Dim length As Integer = 0
    ' The total is the sum over all ten fields in serialization order. Serialize relies on it to
    ' size its stream, so each written field must appear here.
    length += Utility.SizeOf(bezug)
    length += Utility.SizeOf(schnittbogen)
    length += Utility.SizeOf(ecke1)
    length += Utility.SizeOf(ecke2)
    length += Utility.SizeOf(seite1)
    length += Utility.SizeOf(seite2)
    length += Utility.SizeOf(vonseite)
    length += Utility.SizeOf(lage1)
    length += Utility.SizeOf(lage2)
    length += Utility.SizeOf(stich)
    Return length
  End Function

  Public Function Serialize() As Byte() Implements ITransformable.Serialize
    Dim archive As New Framework.IO.ArchiveStream(SizeOf)
    Dim bReturn() As Byte = Nothing
    Try
      archive.WriteBytes(Utility.Serialize(bezug))
      archive.WriteBytes(Utility.Serialize(schnittbogen))
      archive.WriteBytes(Utility.Serialize(ecke1))
      archive.WriteBytes(Utility.Serialize(ecke2))
      archive.WriteBytes(Utility.Serialize(seite1))
      archive.WriteBytes(Utility.Serialize(seite2))
      archive.WriteBytes(Utility.Serialize(vonseite))
      archive.WriteBytes(Utility.Serialize(lage1))
      archive.WriteBytes(Utility.Serialize(lage2))
      archive.WriteBytes(Utility.Serialize(stich))

      ' The byte array is captured before the stream is closed in Finally. If a write fails, the
      ' exception propagates instead of a value being returned.
      bReturn = archive.ToArray
    Finally
      archive.Flush()
      archive.Close()
    End Try
    Return bReturn
  End Function

#End Region
End Class
End Namespace
