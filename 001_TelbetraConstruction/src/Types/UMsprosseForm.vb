' Groups the settings of one purlin layout: counts and flags as Byte2 values, dimensions in
' fixed-length Byte5 and Byte4 arrays, a nested UMsprosseneinzellage, two UMsprosseEinzelPosition
' entries and two plain bytes. Array fields are allocated once and never replaced; their setters
' check the length and then copy elements into the existing arrays. Serialize sizes an
' ArchiveStream with SizeOf and writes each member in declaration order, and Deserialize reads
' them back in that order. Clone copies scalars and nested objects through their own Clone, while
' arrays are cloned element by element into the copy's prepared arrays.
Namespace Types

''' <summary>
''' Represents a purlin setup
''' </summary>
Public NotInheritable Class UMsprosseForm
  Implements ISimpleCloneable(Of UMsprosseForm)
  Implements ITransformable

#Region "Felder"

  ''' <summary>
  ''' Non-array reference fields start as fresh instances, so their getters never return Nothing,
  ''' and the setters reject Nothing to keep it so.
  ''' </summary>
  Private m_typeingabe As New Byte2
  Private m_anzahl As New Byte2
  Private m_bHinreichend As New Byte2

  Private m_mitfeld As New Byte5
  ''' <summary>
  ''' Upper bound 2 gives three slots, indices 0 to 2; the arrays declared with upper bound 1 below
  ''' have two. Allocation alone leaves every slot Nothing.
  ''' </summary>
  Private m_mass() As Byte5 = New Byte5(2) {}

  Private m_sMassUmsetz() As Byte5 = New Byte5(2) {}

  Private m_segmanz As New Byte2S
  Private m_segmbreite As New Byte5

  Private m_ezlage As New UMsprosseneinzellage
  Private m_tPos() As UMsprosseEinzelPosition = New UMsprosseEinzelPosition(1) {}
  Private m_iSitz() As Byte2 = New Byte2(1) {}

  ''' <summary>
  ''' These are plain Byte values, not wrapper objects, so they need no null check and Clone copies
  ''' them by assignment.
  ''' </summary>
  Private m_kz As Byte
  Private m_jz As Byte

  Private m_eAnkerPos() As Byte4 = New Byte4(1) {}

  Private m_eLzAktPosX() As Byte4 = New Byte4(2) {}

  Private m_eLzAktPosY() As Byte4 = New Byte4(2) {}

#End Region

#Region "Konstruktoren"

  ''' <summary>
  ''' Default Constructor
  ''' </summary>
  Public Sub New()
    ' Allocating an array only creates empty slots, so each array is passed to Utility.Initialize
    ' here. The deserializing constructor makes no such calls and passes the arrays to Deserialize
    ' as they stand.
    Utility.Initialize(mass)
    Utility.Initialize(sMassUmsetz)

    Utility.Initialize(tPos)

    Utility.Initialize(iSitz)

    Utility.Initialize(eAnkerPos)

    Utility.Initialize(eLzAktPosX)

    Utility.Initialize(eLzAktPosY)
  End Sub

  ''' <summary>
  ''' For Deserialization
  ''' </summary>
  Public Sub New(ByVal transformation As Byte())
    ' Field initializers have run by now, so the arrays exist with their fixed lengths when
    ' Deserialize receives them.
    Deserialize(transformation)
  End Sub

#End Region

#Region "Properties"

  Public Property typeingabe() As Byte2
    Get
      Return Me.m_typeingabe
    End Get
    Set(ByVal value As Byte2)
      If value Is Nothing Then
        Throw New ArgumentNullException("value")
      End If
      Me.m_typeingabe = value
    End Set
  End Property

  Public Property anzahl() As Byte2
    Get
      Return Me.m_anzahl
    End Get
    Set(ByVal value As Byte2)
      If value Is Nothing Then
        Throw New ArgumentNullException("value")
      End If
      Me.m_anzahl = value
    End Set
  End Property

  Public Property bHinreichend() As Byte2
    Get
      Return Me.m_bHinreichend
    End Get
    Set(ByVal value As Byte2)
      If value Is Nothing Then
        Throw New ArgumentNullException("value")
      End If
      Me.m_bHinreichend = value
    End Set
  End Property

  Public Property mitfeld() As Byte5
    Get
      Return Me.m_mitfeld
    End Get
    Set(ByVal value As Byte5)
      If value Is Nothing Then
        Throw New ArgumentNullException("value")
      End If
      Me.m_mitfeld = value
    End Set
  End Property

  Public Property mass() As Byte5()
    Get
      ' The getter returns the internal array itself, so callers can change its elements in place.
      Return Me.m_mass
    End Get
    Set(ByVal value As Byte5())
      If value Is Nothing Then
        Throw New ArgumentNullException("value")
      End If
      ' The array is never replaced, so a value of the wrong length throws. For example, a
      ' two-element array for mass, whose length is three, is rejected, while a three-element
      ' array is copied into slots 0 to 2 of the existing array.
      If mass.Length <> value.Length Then
        Throw New ArgumentOutOfRangeException("value")
      End If
      ' Array.Copy copies element references, so afterwards the stored array and the caller's
      ' array point to the same Byte5 objects. The caller's array object itself is not kept.
      System.Array.Copy(value, m_mass, value.Length)
    End Set
  End Property

  Public Property sMassUmsetz() As Byte5()
    Get
      Return Me.m_sMassUmsetz
    End Get
    Set(ByVal value As Byte5())
      If value Is Nothing Then
        Throw New ArgumentNullException("value")
      End If
      If sMassUmsetz.Length <> value.Length Then
        Throw New ArgumentOutOfRangeException("value")
      End If
      System.Array.Copy(value, m_sMassUmsetz, value.Length)
    End Set
  End Property

  Public Property segmanz() As Byte2S
    Get
      Return Me.m_segmanz
    End Get
    Set(ByVal value As Byte2S)
      If value Is Nothing Then
        Throw New ArgumentNullException("value")
      End If
      Me.m_segmanz = value
    End Set
  End Property

  Public Property segmbreite() As Byte5
    Get
      Return Me.m_segmbreite
    End Get
    Set(ByVal value As Byte5)
      If value Is Nothing Then
        Throw New ArgumentNullException("value")
      End If
      Me.m_segmbreite = value
    End Set
  End Property

  Public Property ezlage() As UMsprosseneinzellage
    Get
      Return Me.m_ezlage
    End Get
    Set(ByVal value As UMsprosseneinzellage)
      If value Is Nothing Then
        Throw New ArgumentNullException("value")
      End If
      Me.m_ezlage = value
    End Set
  End Property

  Public Property tPos() As UMsprosseEinzelPosition()
    Get
      Return Me.m_tPos
    End Get
    Set(ByVal value As UMsprosseEinzelPosition())
      If value Is Nothing Then
        Throw New ArgumentNullException("value")
      End If
      If tPos.Length <> value.Length Then
        Throw New ArgumentOutOfRangeException("value")
      End If
      ' Same fixed-length copy as the other array setters; here the length is two, matching New
      ' UMsprosseEinzelPosition(1).
      System.Array.Copy(value, m_tPos, value.Length)
    End Set
  End Property

  Public Property iSitz() As Byte2()
    Get
      Return Me.m_iSitz
    End Get
    Set(ByVal value As Byte2())
      If value Is Nothing Then
        Throw New ArgumentNullException("value")
      End If
      If iSitz.Length <> value.Length Then
        Throw New ArgumentOutOfRangeException("value")
      End If
      System.Array.Copy(value, m_iSitz, value.Length)
    End Set
  End Property

  Public Property kz() As Byte
    Get
      Return Me.m_kz
    End Get
    Set(ByVal value As Byte)
      Me.m_kz = value
    End Set
  End Property

  Public Property jz() As Byte
    Get
      Return Me.m_jz
    End Get
    Set(ByVal value As Byte)
      Me.m_jz = value
    End Set
  End Property

  Public Property eAnkerPos() As Byte4()
    Get
      Return Me.m_eAnkerPos
    End Get
    Set(ByVal value As Byte4())
      If value Is Nothing Then
        Throw New ArgumentNullException("value")
      End If
      If eAnkerPos.Length <> value.Length Then
        Throw New ArgumentOutOfRangeException("value")
      End If
      System.Array.Copy(value, m_eAnkerPos, value.Length)
    End Set
  End Property

  Public Property eLzAktPosX() As Byte4()
    Get
      Return Me.m_eLzAktPosX
    End Get
    Set(ByVal value As Byte4())
      If value Is Nothing Then
        Throw New ArgumentNullException("value")
      End If
      If eLzAktPosX.Length <> value.Length Then
        Throw New ArgumentOutOfRangeException("value")
      End If
      System.Array.Copy(value, m_eLzAktPosX, value.Length)
    End Set
  End Property

  Public Property eLzAktPosY() As Byte4()
    Get
      Return Me.m_eLzAktPosY
    End Get
    Set(ByVal value As Byte4())
      If value Is Nothing Then
        Throw New ArgumentNullException("value")
      End If
      If eLzAktPosY.Length <> value.Length Then
        Throw New ArgumentOutOfRangeException("value")
      End If
      System.Array.Copy(value, m_eLzAktPosY, value.Length)
    End Set
  End Property

#End Region

#Region "ITransformable Members"

  Private Const s_Version As Integer = 1

  Public ReadOnly Property Version As Integer Implements ITransformable.Version
    Get
      Return s_Version
    End Get
  End Property

  Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
    Dim archive As New Framework.IO.ArchiveStream(transformation)
    Try
      ' Members are read one after another in the order Serialize writes them and SizeOf counts
      ' them. The layout has no tags, so reordering one of the three methods without the others
      ' misaligns every following member.
      Utility.Deserialize(archive, typeingabe)
      Utility.Deserialize(archive, anzahl)
      Utility.Deserialize(archive, bHinreichend)

      Utility.Deserialize(archive, mitfeld)
      Utility.Deserialize(archive, mass)

      Utility.Deserialize(archive, sMassUmsetz)

      Utility.Deserialize(archive, segmanz)
      Utility.Deserialize(archive, segmbreite)

      Utility.Deserialize(archive, ezlage)
      Utility.Deserialize(archive, tPos)

      Utility.Deserialize(archive, iSitz)

      Utility.Deserialize(archive, kz)

      Utility.Deserialize(archive, jz)

      Utility.Deserialize(archive, eAnkerPos)

      Utility.Deserialize(archive, eLzAktPosX)

      Utility.Deserialize(archive, eLzAktPosY)

    Finally
      ' Closes the stream whether or not a read fails. A failing read still throws to the caller,
      ' and members read before it may already have been overwritten.
      archive.Flush()
      archive.Close()
    End Try
  End Sub

  ''' <summary>
  ''' Creates an independent copy.
  ''' </summary>
  ''' <returns>A newly created object.</returns>
  ''' <remarks>Every property and field will be cloned.</remarks>
  Public Function Clone() As UMsprosseForm Implements ISimpleCloneable(Of UMsprosseForm).Clone
    ' The new object comes from the default constructor, so its arrays already exist with matching
    ' lengths and the Utility.Clone calls below fill them.
    Dim other As New UMsprosseForm
    other.typeingabe = Me.typeingabe.Clone
    other.anzahl = Me.anzahl.Clone
    other.bHinreichend = Me.bHinreichend.Clone

    other.mitfeld = Me.mitfeld.Clone
    ' Arrays are not assigned. Utility.Clone fills the copy's own array from this one, which keeps
    ' the fixed-array rule that the setters enforce.
    Utility.Clone(Me.mass, other.mass)

    Utility.Clone(Me.sMassUmsetz, other.sMassUmsetz)

    other.segmanz = Me.segmanz.Clone
    other.segmbreite = Me.segmbreite.Clone

    other.ezlage = Me.ezlage.Clone
    Utility.Clone(Me.tPos, other.tPos)

    Utility.Clone(Me.iSitz, other.iSitz)

    ' kz and jz are Byte values, so plain assignment already gives the copy an independent value.
    other.kz = Me.kz

    other.jz = Me.jz

    Utility.Clone(Me.eAnkerPos, other.eAnkerPos)

    Utility.Clone(Me.eLzAktPosX, other.eLzAktPosX)

    Utility.Clone(Me.eLzAktPosY, other.eLzAktPosY)

    Return other
  End Function

  Public Function SizeOf() As Integer Implements ITransformable.SizeOf
    ' Adds each member's Utility.SizeOf result in serialization order, arrays and the nested
    ' objects included.
    Dim length As Integer = 0
    length += Utility.SizeOf(typeingabe)
    length += Utility.SizeOf(anzahl)
    length += Utility.SizeOf(bHinreichend)

    length += Utility.SizeOf(mitfeld)
    length += Utility.SizeOf(mass)

    length += Utility.SizeOf(sMassUmsetz)

    length += Utility.SizeOf(segmanz)
    length += Utility.SizeOf(segmbreite)

    length += Utility.SizeOf(ezlage)
    length += Utility.SizeOf(tPos)

    length += Utility.SizeOf(iSitz)

    length += Utility.SizeOf(kz)

    length += Utility.SizeOf(jz)

    length += Utility.SizeOf(eAnkerPos)

    length += Utility.SizeOf(eLzAktPosX)

    length += Utility.SizeOf(eLzAktPosY)

    Return length
  End Function

  Public Function Serialize() As Byte() Implements ITransformable.Serialize
    ' The stream is created with the SizeOf result, so every member written below must also be
    ' counted there.
    Dim archive As New Framework.IO.ArchiveStream(SizeOf)
    Dim bReturn() As Byte = Nothing
    Try
      archive.WriteBytes(Utility.Serialize(typeingabe))
      archive.WriteBytes(Utility.Serialize(anzahl))
      archive.WriteBytes(Utility.Serialize(bHinreichend))

      archive.WriteBytes(Utility.Serialize(mitfeld))
      archive.WriteBytes(Utility.Serialize(mass))

      archive.WriteBytes(Utility.Serialize(sMassUmsetz))

      archive.WriteBytes(Utility.Serialize(segmanz))
      archive.WriteBytes(Utility.Serialize(segmbreite))

      archive.WriteBytes(Utility.Serialize(ezlage))
      archive.WriteBytes(Utility.Serialize(tPos))

      archive.WriteBytes(Utility.Serialize(iSitz))

      archive.WriteBytes(Utility.Serialize(kz))

      archive.WriteBytes(Utility.Serialize(jz))

      archive.WriteBytes(Utility.Serialize(eAnkerPos))

      archive.WriteBytes(Utility.Serialize(eLzAktPosX))

      archive.WriteBytes(Utility.Serialize(eLzAktPosY))

      ' Taken before the Finally block closes the stream. If a write throws, the exception
      ' propagates and no partial array is returned.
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
