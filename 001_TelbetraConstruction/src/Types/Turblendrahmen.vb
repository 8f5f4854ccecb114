Imports Telbetra.Framework.IO
Namespace Types
''' <summary>
''' RAHMEN DES UENTERE ABHABEN TEIL AB
''' </summary>
Public NotInheritable Class Turblendrahmen
  Implements ISimpleCloneable(Of Turblendrahmen)
  Implements ITransformable

#Region "Felder"
  ''' <summary>
  '''  B-AUSSEN, U-AUSSEN, B-INNEN, U-INNEN
  ''' </summary>
  Private m_kz As Char

  ''' <summary>
  ''' O= Oberteil, U=Unterteil
  ''' </summary>
  Private m_typ As Char

  ''' <summary>
  ''' L=LINKS, R=RECHTS
  ''' </summary>
  Private m_kurs As Char

  ''' <summary>
  ''' Angabe Aussen / Innen Kanten fuer Bauteil abhaebung
  ''' </summary>
  Private m_aussen As New echtkoord

  ''' <summary>
  ''' PTR - W
  ''' </summary>
  Private m_wptr As Short

  ''' <summary>
  ''' Zptr
  ''' </summary>
  Private m_zptr As Short

  ''' <summary>
  ''' Luftraum Breite
  ''' </summary>
  Private m_luft As Single

  ''' <summary>
  ''' Einstand aluminium
  ''' </summary>
  Private m_ealu As Single

  ''' <summary>
  ''' 3 Einzelne Breiten der Rahmenteile
  ''' </summary>
  Private m_breite(2) As Single

  ''' <summary>
  ''' Einzelner Midtstand mit der Kaempferlinie
  ''' </summary>
  Private m_aufdplg(2) As Single

  ''' <summary>
  ''' EINSTAND ER INFO KANTE
  ''' </summary>
  Private m_eKasten As Single

  ''' <summary>
  ''' PTR - TEILUNGSTEIL JE ZULAESSIG
  ''' </summary>
  Private m_ptr As Short

  ''' <summary>
  ''' Not written by Serialize, so the byte array has no version mark and a layout change cannot be
  ''' recognised from the bytes.
  ''' </summary>
  Private Const s_Version As Integer = 1
#End Region

#Region "Konstruktor"
  ''' <summary>
  ''' Konstruktor des Typs
  ''' </summary>
  Public Sub New()
    ' breite and aufdplg hold three values each (upper bound 2); aussen needs no setup because it
    ' is created at declaration.
    Utility.Initialize(Me.breite)
    Utility.Initialize(Me.aufdplg)
  End Sub

  ''' <summary>
  ''' Builds the object from bytes through Deserialize; the Initialize calls of the parameterless
  ''' constructor are not made on this path.
  ''' </summary>
  Public Sub New( _
  ByVal transformation As Byte())
    Me.Deserialize(transformation)
  End Sub
#End Region

#Region "Eigenschaften"
  ''' <summary>
  ''' B-AUSSEN, U-AUSSEN, B-INNEN, U-INNEN
  ''' </summary>
  Public Property kz() As Char

    Get
      Return m_kz
    End Get
    Set(ByVal Value As Char)
      m_kz = Value
    End Set
  End Property

  ''' <summary>
  ''' O= Oberteil, U=Unterteil
  ''' </summary>
  Public Property typ() As Char

    Get
      Return m_typ
    End Get
    Set(ByVal Value As Char)
      m_typ = Value
    End Set
  End Property

  ''' <summary>
  ''' L=LINKS, R=RECHTS
  ''' </summary>
  Public Property kurs() As Char

    Get
      Return m_kurs
    End Get
    Set(ByVal Value As Char)
      m_kurs = Value
    End Set
  End Property

  ''' <summary>
  ''' Angabe Aussen / Innen Kanten fuer Bauteil abhaebung
  ''' </summary>
  Public Property aussen() As echtkoord

    Get
      Return Me.m_aussen
    End Get
    Set(ByVal Value As echtkoord)
      ' Nothing is rejected, but a given object is stored by reference, so the caller's echtkoord
      ' and this one are the same object.
      If value Is Nothing Then Throw New ArgumentNullException("value")
      Me.m_aussen = Value
    End Set
  End Property

  ''' <summary>
  ''' PTR - W
  ''' </summary>
  Public Property wptr() As Short

    Get
      Return m_wptr
    End Get
    Set(ByVal Value As Short)
      m_wptr = Value
    End Set
  End Property

  ''' <summary>
  ''' Zptr
  ''' </summary>
  Public Property zptr() As Short

    Get
      Return m_zptr
    End Get
    Set(ByVal Value As Short)
      m_zptr = Value
    End Set
  End Property

  ''' <summary>
  ''' Luftraum Breite
  ''' </summary>
  Public Property luft() As Single

    Get
      Return m_luft
    End Get
    Set(ByVal Value As Single)
      m_luft = Value
    End Set
  End Property

  ''' <summary>
  ''' Einstand aluminium
  ''' </summary>
  Public Property ealu() As Single

    Get
      Return m_ealu
    End Get
    Set(ByVal Value As Single)
      m_ealu = Value
    End Set
  End Property

  ''' <summary>
  ''' 3 Einzelne Breiten der Rahmenteile
  ''' </summary>
  Public Property breite() As Single()

    Get
      ' Returns the live array; element writes change this object directly.
      Return Me.m_breite
    End Get
    Set(ByVal value As Single())
      ' Length must remain three; the values are copied into the existing array, so later changes
      ' to the caller's array do not reach this object.
      If value Is Nothing Then Throw New ArgumentNullException("value")
      If Me.m_breite.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
      Array.Copy(value, Me.m_breite, value.Length)
    End Set
  End Property

  ''' <summary>
  ''' Einzelner Midtstand mit der Kaempferlinie
  ''' </summary>
  Public Property aufdplg() As Single()

    Get
      Return Me.m_aufdplg
    End Get
    Set(ByVal value As Single())
      If value Is Nothing Then Throw New ArgumentNullException("value")
      If Me.m_aufdplg.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
      Array.Copy(value, Me.m_aufdplg, value.Length)
    End Set
  End Property

  ''' <summary>
  ''' EINSTAND ER INFO KANTE
  ''' </summary>
  Public Property eKasten() As Single

    Get
      Return m_eKasten
    End Get
    Set(ByVal Value As Single)
      m_eKasten = Value
    End Set
  End Property

  ''' <summary>
  ''' PTR - TEILUNGSTEIL JE ZULAESSIG
  ''' </summary>
  Public Property ptr() As Short

    Get
      Return m_ptr
    End Get
    Set(ByVal Value As Short)
      m_ptr = Value
    End Set
  End Property
#End Region

#Region "ITransformable"
  ''' <summary>
  ''' Version des Formats (zur Kompatibilitaet)
  ''' </summary>
  Public ReadOnly Property Version() As Integer Implements ITransformable.Version
    Get
      Return s_Version
    End Get
  End Property

  ''' <summary>
  ''' Deserialisiert das Objekt aus dem uebergebenen Byte-Array
  ''' </summary>
  ''' <param name="transformation">Byte-Array mit Informationen.</param>
  Public Sub Deserialize( _
  ByVal transformation() As Byte) Implements ITransformable.Deserialize

    ' Twelve fields are read in a fixed order with no tags; the order must match Serialize and
    ' SizeOf, or every field after a mismatch is misread.
    Dim ar As New ArchiveStream(transformation)

    Try
      Utility.Deserialize(ar, Me.kz)
      Utility.Deserialize(ar, Me.typ)
      Utility.Deserialize(ar, Me.kurs)
      Utility.Deserialize(ar, Me.aussen)
      Utility.Deserialize(ar, Me.wptr)
      Utility.Deserialize(ar, Me.zptr)
      Utility.Deserialize(ar, Me.luft)
      Utility.Deserialize(ar, Me.ealu)
      Utility.Deserialize(ar, Me.breite)
      Utility.Deserialize(ar, Me.aufdplg)
      Utility.Deserialize(ar, Me.eKasten)
      Utility.Deserialize(ar, Me.ptr)

    Finally
      ' Closes the stream even when a read fails; fields read before the failure stay overwritten.
      ar.Flush()
      ar.Close()
    End Try

  End Sub

  ''' <summary>
  ''' Kopie des Objektes erstellen.
  ''' </summary>
  ''' <returns>Kopie</returns>
  Public Function Clone() As Turblendrahmen Implements ISimpleCloneable(Of Turblendrahmen).Clone

    Dim result As New Turblendrahmen

    result.kz = Me.kz
    result.typ = Me.typ
    result.kurs = Me.kurs
    ' Uses Clone instead of assigning the reference, so the copy does not share its edge
    ' coordinates.
    result.aussen = Me.aussen.Clone
    result.wptr = Me.wptr
    result.zptr = Me.zptr
    result.luft = Me.luft
    result.ealu = Me.ealu
    ' Both arrays are copied into the clone's own preallocated arrays, so later writes to one
    ' object's widths do not appear in the other.
    Array.Copy(Me.breite, result.breite, Me.breite.Length)
    Array.Copy(Me.aufdplg, result.aufdplg, Me.aufdplg.Length)
    result.eKasten = Me.eKasten
    result.ptr = Me.ptr

    Return result
  End Function

  ''' <summary>
  ''' Groesse in Byte liefern.
  ''' </summary>
  ''' <returns>Groesse in Byte</returns>
  Public Function SizeOf() As Integer Implements ITransformable.SizeOf
    ' Must add up the same twelve fields that Serialize writes, because Serialize presizes its
    ' stream with this value.
    Dim result As Integer = 0
    result += Utility.SizeOf(Me.kz)
    result += Utility.SizeOf(Me.typ)
    result += Utility.SizeOf(Me.kurs)
    result += Utility.SizeOf(Me.aussen)
    result += Utility.SizeOf(Me.wptr)
    result += Utility.SizeOf(Me.zptr)
    result += Utility.SizeOf(Me.luft)
    result += Utility.SizeOf(Me.ealu)
    result += Utility.SizeOf(Me.breite)
    result += Utility.SizeOf(Me.aufdplg)
    result += Utility.SizeOf(Me.eKasten)
    result += Utility.SizeOf(Me.ptr)

    Return result
  End Function

  ''' <summary>
  ''' Serialisiert das Objekt in ein Byte-Array.
  ''' </summary>
  ''' <returns>Byte-Array mit Informationen</returns>
  Public Function Serialize() As Byte() Implements ITransformable.Serialize
    ' Capacity is taken from SizeOf; adding a field here without adding it there makes the two
    ' disagree.
    Dim ar As New ArchiveStream(Me.SizeOf)
    Dim result() As Byte = Nothing

    Try
      ar.WriteBytes(Utility.Serialize(Me.kz))
      ar.WriteBytes(Utility.Serialize(Me.typ))
      ar.WriteBytes(Utility.Serialize(Me.kurs))
      ar.WriteBytes(Utility.Serialize(Me.aussen))
      ar.WriteBytes(Utility.Serialize(Me.wptr))
      ar.WriteBytes(Utility.Serialize(Me.zptr))
      ar.WriteBytes(Utility.Serialize(Me.luft))
      ar.WriteBytes(Utility.Serialize(Me.ealu))
      ar.WriteBytes(Utility.Serialize(Me.breite))
      ar.WriteBytes(Utility.Serialize(Me.aufdplg))
      ar.WriteBytes(Utility.Serialize(Me.eKasten))
      ar.WriteBytes(Utility.Serialize(Me.ptr))

      ' Reached only if every write succeeded; a failure propagates after Finally and returns no
      ' array.
      result = ar.ToArray
    Finally
      ar.Flush()
      ar.Close()
    End Try

    Return result
  End Function
#End Region

End Class
End Namespace
