Imports Telbetra.Framework.IO
''' <summary>
''' Definition of "UMSPROSSE_WIENER_SAVE".
''' </summary>
Namespace Types

  ''' <summary>
  ''' Stored colour settings of a decorative bar. The order iChanged, iRGB, sBem, sFarbeBez, sRal,
  ''' then the three system keys, is the byte layout shared by Deserialize, SizeOf and Serialize.
  ''' </summary>
  Public NotInheritable Class UMsprosseWienerSave
    Implements ISimpleCloneable(Of UMsprosseWienerSave)
    Implements ITransformable

    ''' <summary>
    ''' Creates a new instance of this class.
    ''' </summary>
    Public Sub New()
      ' Both arrays are declared with Nothing elements, and these calls run before any other
      ' member reads them.
      Utility.Initialize(Of Byte2)(iRGB)
      Utility.Initialize(Of Byte20)(sRal)
    End Sub

    ''' <summary>
    ''' Creates a new instance of this class getting the transformation from a byte array.
    ''' </summary>
    Public Sub New(ByVal transformation As Byte())
      Me.New()
      ' Through New(), this path initializes both arrays before Deserialize.
      Deserialize(transformation)
    End Sub

    Private m_iChanged As New Byte2
    Public Property iChanged() As Byte2
      Get
        Return m_iChanged
      End Get
      Set(ByVal value As Byte2)
        If (value Is Nothing) Then Throw New ArgumentNullException("value")
        m_iChanged = value
      End Set
    End Property

    ''' <summary>
    ''' Bounds (1, 2) give a 2 by 3 array, six elements in total.
    ''' </summary>
    Private m_iRGB(1, 2) As Byte2
    Public Property iRGB() As Byte2(,)
      Get
        ' Returns the internal array itself, so a caller can change its elements in place.
        Return m_iRGB
      End Get
      Set(ByVal value As Byte2(,))
        If (value Is Nothing) Then Throw New ArgumentNullException("value")
        ' Length compares total element counts, so a 3 by 2 array also passes (6 = 6). It is then
        ' copied in row-major order into the 2 by 3 layout.
        If (Me.m_iRGB.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
        ' This copies references to the Byte2 elements, so the caller's array and this record then
        ' share them.
        Array.Copy(value, Me.m_iRGB, value.Length)
      End Set
    End Property

    Private m_sBem As New Byte100
    Public Property sBem() As Byte100
      Get
        Return m_sBem
      End Get
      Set(ByVal value As Byte100)
        If (value Is Nothing) Then Throw New ArgumentNullException("value")
        m_sBem = value
      End Set
    End Property

    Private m_sFarbeBez As New Byte100
    Public Property sFarbeBez() As Byte100
      Get
        Return m_sFarbeBez
      End Get
      Set(ByVal value As Byte100)
        If (value Is Nothing) Then Throw New ArgumentNullException("value")
        m_sFarbeBez = value
      End Set
    End Property

    ''' <summary>
    ''' Upper bound 1 gives two elements.
    ''' </summary>
    Private m_sRal(1) As Byte20
    Public Property sRal() As Byte20()
      Get
        Return m_sRal
      End Get
      Set(ByVal value As Byte20())
        If (value Is Nothing) Then Throw New ArgumentNullException("value")
        ' Only a two-element array is accepted.
        If (Me.m_sRal.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
        Array.Copy(value, Me.m_sRal, value.Length)
      End Set
    End Property

    Private m_sSystemKey As New Byte20
    Public Property sSystemKey() As Byte20
      Get
        Return m_sSystemKey
      End Get
      Set(ByVal value As Byte20)
        If (value Is Nothing) Then Throw New ArgumentNullException("value")
        m_sSystemKey = value
      End Set
    End Property

    Private m_sSystemFarbeKey As New Byte20
    Public Property sSystemFarbeKey() As Byte20
      Get
        Return m_sSystemFarbeKey
      End Get
      Set(ByVal value As Byte20)
        If (value Is Nothing) Then Throw New ArgumentNullException("value")
        m_sSystemFarbeKey = value
      End Set
    End Property

    Private m_sSystemLageKey As New Byte20
    Public Property sSystemLageKey() As Byte20
      Get
        Return m_sSystemLageKey
      End Get
      Set(ByVal value As Byte20)
        If (value Is Nothing) Then Throw New ArgumentNullException("value")
        m_sSystemLageKey = value
      End Set
    End Property

    Private Const s_Version As Integer = 1
    ''' <summary>
    ''' Returns the protocol version number.
    ''' </summary>
    Public ReadOnly Property Version() As Integer Implements ITransformable.Version
      Get
        Return s_Version
      End Get
    End Property

    ''' <summary>
    ''' Initializes the attributes of this object using a byte array.
    ''' </summary>
    ''' <param name="transformation">Binary transformation of an object</param>
    Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
      ' get a stream to the data
      Dim alStream As New ArchiveStream(transformation)
      Try
        ' and use the stream representation of the object to initialize the object
        Utility.Deserialize(alStream, iChanged)
        Utility.Deserialize(alStream, iRGB)
        Utility.Deserialize(alStream, sBem)
        Utility.Deserialize(alStream, sFarbeBez)
        Utility.Deserialize(alStream, sRal)
        Utility.Deserialize(alStream, sSystemKey)
        Utility.Deserialize(alStream, sSystemFarbeKey)
        Utility.Deserialize(alStream, sSystemLageKey)
      Finally
        ' and close the stream again
        alStream.Flush()
        ' Finally closes the stream even when a read throws, and the exception still reaches the
        ' caller.
        alStream.Close()
      End Try
    End Sub

    ''' <summary>
    ''' Returns a new clone of this object
    ''' </summary>
    ''' <returns>New clone of this object</returns>
    Public Function Clone() As UMsprosseWienerSave Implements ISimpleCloneable(Of UMsprosseWienerSave).Clone
      Dim obj As New UMsprosseWienerSave()
      obj.iChanged = Me.iChanged.Clone
      ' Utility.Clone fills obj's own arrays, already initialized by New(), instead of replacing
      ' them. The setter would only copy references.
      Utility.Clone(Me.iRGB, obj.iRGB)
      obj.sBem = Me.sBem.Clone
      obj.sFarbeBez = Me.sFarbeBez.Clone
      Utility.Clone(Me.sRal, obj.sRal)
      obj.sSystemKey = Me.sSystemKey.Clone
      obj.sSystemFarbeKey = Me.sSystemFarbeKey.Clone
      obj.sSystemLageKey = Me.sSystemLageKey.Clone
      Return obj
    End Function

    ''' <summary>
    ''' Returns the number of bytes containing this object.
    ''' </summary>
    ''' <returns>Number of bytes</returns>
    Public Function SizeOf() As Integer Implements ITransformable.SizeOf
      ' This must cover the same fields as Serialize, because Serialize sizes its stream from this
      ' sum.
      Return 0 + _
        Utility.SizeOf(iChanged) + _
        Utility.SizeOf(iRGB) + _
        Utility.SizeOf(sBem) + _
        Utility.SizeOf(sFarbeBez) + _
        Utility.SizeOf(sRal) + _
        Utility.SizeOf(sSystemKey) + _
        Utility.SizeOf(sSystemFarbeKey) + _
        Utility.SizeOf(sSystemLageKey)
    End Function

    ''' <summary>
    ''' Returns a byte array containing a binary transformation of this object.
    ''' </summary>
    ''' <returns>Binary image of this object</returns>
    Public Function Serialize() As Byte() Implements ITransformable.Serialize
      ' create a stream that may be used to transform this object
      Dim alStream As New ArchiveStream(SizeOf())
      Dim arrData() As Byte = Nothing
      Try
        ' and use the stream representation in order to write binary representation
        alStream.WriteBytes(Utility.Serialize(iChanged))
        alStream.WriteBytes(Utility.Serialize(iRGB))
        alStream.WriteBytes(Utility.Serialize(sBem))
        alStream.WriteBytes(Utility.Serialize(sFarbeBez))
        alStream.WriteBytes(Utility.Serialize(sRal))
        alStream.WriteBytes(Utility.Serialize(sSystemKey))
        alStream.WriteBytes(Utility.Serialize(sSystemFarbeKey))
        alStream.WriteBytes(Utility.Serialize(sSystemLageKey))
        ' transform binary representation into object's representation
        arrData = alStream.ToArray()
      Finally
        ' now we are finished and close the stream
        alStream.Flush()
        alStream.Close()
      End Try
      Return arrData
    End Function
  End Class

End Namespace
