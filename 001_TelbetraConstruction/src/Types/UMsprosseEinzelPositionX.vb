' Holds seven numeric values for one position, six of type Byte2 and one of type Byte4, and
' converts them to and from a flat byte array through ITransformable. Serialize creates an
' ArchiveStream sized by SizeOf and writes the fields in declaration order. Deserialize reads them
' back from a stream over the given array in that same order. No field names are stored, so
' SizeOf, Serialize and Deserialize must list the fields identically. Clone builds a copy whose
' field objects are separate instances.
Namespace Types

''' <summary>
''' Represents a single Position
''' </summary>
Public NotInheritable Class UMsprosseEinzelPositionX
  Implements ISimpleCloneable(Of UMsprosseEinzelPositionX)
  Implements ITransformable

#Region "Felder"

  ''' <summary>
  ''' Every field is created together with the object, so the getters never return Nothing, and the
  ''' setters keep that true by rejecting Nothing.
  ''' </summary>
  Private m_iWas As New Byte2
  Private m_iWasNr As New Byte2
  Private m_iWasBer As New Byte2
  Private m_iWasBerNr As New Byte2
  Private m_iSnr As New Byte2
  Private m_iSnrNr As New Byte2
  Private m_eRelAbst As New Byte4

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
    ' Field initializers have already run before this call, so Deserialize starts from an object
    ' whose fields hold fresh instances.
    Deserialize(transformation)

  End Sub

#End Region

#Region "Properties"

  Public Property iWas() As Byte2
    Get
      Return Me.m_iWas
    End Get
    Set(ByVal value As Byte2)
      ' Clone, SizeOf and Serialize call members on every field without checking it, so Nothing is
      ' rejected here.
      If value Is Nothing Then
        Throw New ArgumentNullException("value")
      End If
      Me.m_iWas = value
    End Set
  End Property

  Public Property iWasNr() As Byte2
    Get
      Return Me.m_iWasNr
    End Get
    Set(ByVal value As Byte2)
      If value Is Nothing Then
        Throw New ArgumentNullException("value")
      End If
      Me.m_iWasNr = value
    End Set
  End Property

  Public Property iWasBer() As Byte2
    Get
      Return Me.m_iWasBer
    End Get
    Set(ByVal value As Byte2)
      If value Is Nothing Then
        Throw New ArgumentNullException("value")
      End If
      Me.m_iWasBer = value
    End Set
  End Property

  Public Property iWasBerNr() As Byte2
    Get
      Return Me.m_iWasBerNr
    End Get
    Set(ByVal value As Byte2)
      If value Is Nothing Then
        Throw New ArgumentNullException("value")
      End If
      Me.m_iWasBerNr = value
    End Set
  End Property

  Public Property iSnr() As Byte2
    Get
      Return Me.m_iSnr
    End Get
    Set(ByVal value As Byte2)
      If value Is Nothing Then
        Throw New ArgumentNullException("value")
      End If
      Me.m_iSnr = value
    End Set
  End Property

  Public Property iSnrNr() As Byte2
    Get
      Return Me.m_iSnrNr
    End Get
    Set(ByVal value As Byte2)
      If value Is Nothing Then
        Throw New ArgumentNullException("value")
      End If
      Me.m_iSnrNr = value
    End Set
  End Property

  Public Property eRelAbst() As Byte4
    Get
      Return Me.m_eRelAbst
    End Get
    Set(ByVal value As Byte4)
      If value Is Nothing Then
        Throw New ArgumentNullException("value")
      End If
      Me.m_eRelAbst = value
    End Set
  End Property

#End Region

#Region "ITransformable Members"

  ''' <summary>
  ''' Returned through Version; Serialize and Deserialize here neither write nor compare it.
  ''' </summary>
  Private Const s_Version As Integer = 1

  Public ReadOnly Property Version As Integer Implements ITransformable.Version
    Get
      Return s_Version
    End Get
  End Property

  Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
    ' Reads the fields one after another in exactly the order Serialize writes them. Swapping two
    ' lines here without swapping them there would give each field the other's bytes.
    Dim archive As New Framework.IO.ArchiveStream(transformation)
    Try
      Utility.Deserialize(archive, iWas)
      Utility.Deserialize(archive, iWasNr)
      Utility.Deserialize(archive, iWasBer)
      Utility.Deserialize(archive, iWasBerNr)
      Utility.Deserialize(archive, iSnr)
      Utility.Deserialize(archive, iSnrNr)
      Utility.Deserialize(archive, eRelAbst)
    Finally
      ' Runs whether or not a read fails, so the stream is closed in both cases and any exception
      ' still reaches the caller.
      archive.Flush()
      archive.Close()
    End Try
  End Sub

  ''' <summary>
  ''' Creates an independent copy.
  ''' </summary>
  ''' <returns>A newly created object.</returns>
  ''' <remarks>Every property and field will be cloned.</remarks>
  Public Function Clone() As UMsprosseEinzelPositionX Implements ISimpleCloneable(Of UMsprosseEinzelPositionX).Clone
    Dim other As New UMsprosseEinzelPositionX
    ' Each field gets the result of its own Clone instead of the same instance, so the two objects
    ' never hold a field object in common.
    other.iWas = iWas.Clone
    other.iWasNr = iWasNr.Clone
    other.iWasBer = iWasBer.Clone
    other.iWasBerNr = iWasBerNr.Clone
    other.iSnr = iSnr.Clone
    other.iSnrNr = iSnrNr.Clone
    other.eRelAbst = eRelAbst.Clone
    Return other
  End Function

  Public Function SizeOf() As Integer Implements ITransformable.SizeOf
    Dim length As Integer = 0
    ' Sums the per-field sizes from Utility.SizeOf in the same order as Serialize, so a new field
    ' must be added here as well.
    length += Utility.SizeOf(iWas)
    length += Utility.SizeOf(iWasNr)
    length += Utility.SizeOf(iWasBer)
    length += Utility.SizeOf(iWasBerNr)
    length += Utility.SizeOf(iSnr)
    length += Utility.SizeOf(iSnrNr)
    length += Utility.SizeOf(eRelAbst)
    Return length
  End Function

  Public Function Serialize() As Byte() Implements ITransformable.Serialize
    ' The stream is created with SizeOf as its size, so SizeOf has to cover every field written
    ' below.
    Dim archive As New Framework.IO.ArchiveStream(SizeOf)
    Dim bReturn() As Byte = Nothing
    Try
      archive.WriteBytes(Utility.Serialize(iWas))
      archive.WriteBytes(Utility.Serialize(iWasNr))
      archive.WriteBytes(Utility.Serialize(iWasBer))
      archive.WriteBytes(Utility.Serialize(iWasBerNr))
      archive.WriteBytes(Utility.Serialize(iSnr))
      archive.WriteBytes(Utility.Serialize(iSnrNr))
      archive.WriteBytes(Utility.Serialize(eRelAbst))

      ' The array is taken before the Finally block closes the stream. If a write throws, the
      ' exception propagates and nothing is returned.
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
