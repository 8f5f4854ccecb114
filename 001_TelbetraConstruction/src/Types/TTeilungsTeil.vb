Imports Telbetra.Framework.IO
Namespace Types
''' <summary>
''' PROFIL für Teilungsteile(sKz=N)
''' </summary>
Public NotInheritable Class TTeilungsTeil
  Implements ISimpleCloneable(Of TTeilungsTeil)
  Implements ITransformable

#Region "Felder"
  ''' <summary>
  ''' K=KD Schnitt mit Kaempferlinie, K24=2/4 PL Schnitt mit Kaempferlinie, L= Lueftungszuschnitt
  ''' </summary>
  Private m_sKz As Char

  ''' <summary>
  ''' Blocknummer des KD Teilstueckes
  ''' </summary>
  Private m_iBlockNr As Short

  ''' <summary>
  ''' 'Schnitt mit Kaempferlinie : OFFSET UND WINKEL
  ''' </summary>
  Private m_tVtab As New prsutlg

  ''' <summary>
  ''' Abzug a und b
  ''' </summary>
  Private m_eAbzug(1) As Single

  ''' <summary>
  ''' PTR-W
  ''' </summary>
  Private m_iPtrW As Short

  ''' <summary>
  ''' PTR-Z
  ''' </summary>
  Private m_iPtrZ As Short

  ''' <summary>
  ''' Not written by Serialize, so the stored bytes carry no version of their own.
  ''' </summary>
  Private Const s_Version As Integer = 1
#End Region

#Region "Konstruktor"
  ''' <summary>
  ''' Konstruktor des Typs
  ''' </summary>
  Public Sub New()
    ' eAbzug is declared with upper bound 1 and holds two values, a and b; tVtab needs no setup
    ' here because it is created at declaration.
    Utility.Initialize(Me.eAbzug)
  End Sub

  Public Sub New( _
  ByVal transformation As Byte())
    Me.Deserialize(transformation)
  End Sub
#End Region

#Region "Eigenschaften"
  ''' <summary>
  ''' K=KD Schnitt mit Kaempferlinie, K24=2/4 PL Schnitt mit Kaempferlinie, L= Lueftungszuschnitt
  ''' </summary>
  Public Property sKz() As Char

    Get
      Return m_sKz
    End Get
    Set(ByVal Value As Char)
      m_sKz = Value
    End Set
  End Property

  ''' <summary>
  ''' Blocknummer des KD Teilstueckes
  ''' </summary>
  Public Property iBlockNr() As Short

    Get
      Return m_iBlockNr
    End Get
    Set(ByVal Value As Short)
      m_iBlockNr = Value
    End Set
  End Property

  ''' <summary>
  ''' 'Schnitt mit Kaempferlinie : OFFSET UND WINKEL
  ''' </summary>
  Public Property tVtab() As prsutlg

    Get
      Return Me.m_tVtab
    End Get
    Set(ByVal Value As prsutlg)
      ' Nothing throws; a given object is kept by reference, so the caller and this object share
      ' it.
      If value Is Nothing Then Throw New ArgumentNullException("value")
      Me.m_tVtab = Value
    End Set
  End Property

  ''' <summary>
  ''' Abzug a und b
  ''' </summary>
  Public Property eAbzug() As Single()

    Get
      Return Me.m_eAbzug
    End Get
    Set(ByVal value As Single())
      ' Length must stay two; the values are copied into the existing array, not the array
      ' reference.
      If value Is Nothing Then Throw New ArgumentNullException("value")
      If Me.m_eAbzug.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
      Array.Copy(value, Me.m_eAbzug, value.Length)
    End Set
  End Property

  ''' <summary>
  ''' PTR-W
  ''' </summary>
  Public Property iPtrW() As Short

    Get
      Return m_iPtrW
    End Get
    Set(ByVal Value As Short)
      m_iPtrW = Value
    End Set
  End Property

  ''' <summary>
  ''' PTR-Z
  ''' </summary>
  Public Property iPtrZ() As Short

    Get
      Return m_iPtrZ
    End Get
    Set(ByVal Value As Short)
      m_iPtrZ = Value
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

    Dim ar As New ArchiveStream(transformation)

    Try
      Utility.Deserialize(ar, Me.sKz)
      Utility.Deserialize(ar, Me.iBlockNr)
      ' This order is the stored format and must match Serialize and SizeOf field for field.
      Utility.Deserialize(ar, Me.tVtab)
      Utility.Deserialize(ar, Me.eAbzug)
      Utility.Deserialize(ar, Me.iPtrW)
      Utility.Deserialize(ar, Me.iPtrZ)

    Finally
      ar.Flush()
      ar.Close()
    End Try

  End Sub

  ''' <summary>
  ''' Kopie des Objektes erstellen.
  ''' </summary>
  ''' <returns>Kopie</returns>
  Public Function Clone() As TTeilungsTeil Implements ISimpleCloneable(Of TTeilungsTeil).Clone

    Dim result As New TTeilungsTeil

    result.sKz = Me.sKz
    result.iBlockNr = Me.iBlockNr
    ' Uses Clone instead of assigning the reference, so the copy gets its own prsutlg.
    result.tVtab = Me.tVtab.Clone
    ' Copies into the clone's own preallocated array, so both objects keep separate a and b
    ' values.
    Array.Copy(Me.eAbzug, result.eAbzug, Me.eAbzug.Length)
    result.iPtrW = Me.iPtrW
    result.iPtrZ = Me.iPtrZ

    Return result
  End Function

  ''' <summary>
  ''' Groesse in Byte liefern.
  ''' </summary>
  ''' <returns>Groesse in Byte</returns>
  Public Function SizeOf() As Integer Implements ITransformable.SizeOf
    Dim result As Integer = 0
    result += Utility.SizeOf(Me.sKz)
    result += Utility.SizeOf(Me.iBlockNr)
    result += Utility.SizeOf(Me.tVtab)
    result += Utility.SizeOf(Me.eAbzug)
    result += Utility.SizeOf(Me.iPtrW)
    result += Utility.SizeOf(Me.iPtrZ)

    Return result
  End Function

  ''' <summary>
  ''' Serialisiert das Objekt in ein Byte-Array.
  ''' </summary>
  ''' <returns>Byte-Array mit Informationen</returns>
  Public Function Serialize() As Byte() Implements ITransformable.Serialize
    ' Capacity comes from SizeOf, which must list the same six fields in the same way.
    Dim ar As New ArchiveStream(Me.SizeOf)
    Dim result() As Byte = Nothing

    Try
      ar.WriteBytes(Utility.Serialize(Me.sKz))
      ar.WriteBytes(Utility.Serialize(Me.iBlockNr))
      ar.WriteBytes(Utility.Serialize(Me.tVtab))
      ar.WriteBytes(Utility.Serialize(Me.eAbzug))
      ar.WriteBytes(Utility.Serialize(Me.iPtrW))
      ar.WriteBytes(Utility.Serialize(Me.iPtrZ))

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
