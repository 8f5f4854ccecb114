Imports Telbetra.Framework.IO
Namespace Types
''' <summary>
''' Teiltwechselprofil (Austausch vom Teilstuecksprofil)
''' </summary>
Public NotInheritable Class Tteiltwechselprofil
  Implements ISimpleCloneable(Of Tteiltwechselprofil)
  Implements ITransformable
#Region "Felder"
  ''' <summary>
  ''' Key (intern vergeben)
  ''' </summary>
  Private m_sTeiltVerst As Char

  ''' <summary>
  ''' Eckennummer des Bauteiles: 1=links-unten, 2= links-oben, 3=rechts-oben, 4=rechts-unten
  ''' </summary>
  Private m_iEckNr As Short

  ''' <summary>
  ''' Nummer der Getouchseiten des Teiles (1 oder 2)
  ''' </summary>
  Private m_iGetSeite As Short

  ''' <summary>
  ''' Knotennummern an des GesamtbauteilS
  ''' </summary>
  Private m_iTeil(2) As Short

  ''' <summary>
  ''' Teilseitennummern für Teiil 1 + 2
  ''' </summary>
  Private m_iTeilSeite(2) As Short

  ''' <summary>
  ''' Lage L1L2W1W2 (Ausgangspunkt) des Gesamtbauteiles
  ''' </summary>
  Private m_iLage(2) As Short

  ''' <summary>
  ''' Echtkoordinaten des Schnittpunktes (2 pkt-bock oder Fehler-location)
  ''' </summary>
  Private m_tSchnitt As New echtkoord

  ''' <summary>
  ''' Urzustand 1 oder 2
  ''' </summary>
  Private m_iUrSeite As Short

  ''' <summary>
  ''' Not written by Serialize, so the byte array carries no version mark and a change to the field
  ''' list changes the stored format without any marker in the bytes.
  ''' </summary>
  Private Const s_Version As Integer = 1
#End Region

#Region "Konstruktor"
  ''' <summary>
  ''' Konstruktor des Typs
  ''' </summary>
  Public Sub New()
    ' The three arrays are allocated at declaration with three elements each (upper bound 2), and
    ' their setters accept only arrays of that same length.
    Utility.Initialize(Me.iTeil)
    Utility.Initialize(Me.iTeilSeite)
    Utility.Initialize(Me.iLage)
  End Sub

  ''' <summary>
  ''' Fills the instance from bytes through Deserialize; the Initialize calls of the parameterless
  ''' constructor are not made on this path.
  ''' </summary>
  Public Sub New( _
  ByVal transformation As Byte())
    Me.Deserialize(transformation)
  End Sub
#End Region

#Region "Eigenschaften"

  ''' <summary>
  ''' Teilungsteil Key
  ''' </summary>
  Public Property sTeiltVerst() As Char

    Get
      Return m_sTeiltVerst
    End Get
    Set(ByVal Value As Char)
      m_sTeiltVerst = Value
    End Set
  End Property

  ''' <summary>
  ''' If sTypTeilung = "N" = Eckennummer des Bauteiles: 1=links-unten, 2= links-oben, 3=rechts-oben, 4=rechts-unten
  ''' </summary>
  Public Property iEckNr() As Short

    Get
      Return m_iEckNr
    End Get
    Set(ByVal Value As Short)
      m_iEckNr = Value
    End Set
  End Property

  ''' <summary>
  ''' Nummer der Getouchseiten des Teiles (1 oder 2)
  ''' </summary>
  Public Property iGetSeite() As Short

    Get
      Return m_iGetSeite
    End Get
    Set(ByVal Value As Short)
      m_iGetSeite = Value
    End Set
  End Property

  ''' <summary>
  ''' Knotennummern an des GesamtbauteilS
  ''' </summary>
  Public Property iTeil() As Short()

    Get
      ' Returns the live array, not a copy, so writing into its elements changes this object
      ' directly.
      Return Me.m_iTeil
    End Get
    Set(ByVal value As Short())
      ' Nothing throws ArgumentNullException and any length other than three throws
      ' ArgumentOutOfRangeException; the values are copied into the existing array, so the caller
      ' keeps no link to it.
      If value Is Nothing Then Throw New ArgumentNullException("value")
      If Me.m_iTeil.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
      Array.Copy(value, Me.m_iTeil, value.Length)
    End Set
  End Property

  ''' <summary>
  ''' Teilseitennummern fuer Teil 1 + 2
  ''' </summary>
  Public Property iTeilSeite() As Short()

    Get
      Return Me.m_iTeilSeite
    End Get
    Set(ByVal value As Short())
      If value Is Nothing Then Throw New ArgumentNullException("value")
      If Me.m_iTeilSeite.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
      Array.Copy(value, Me.m_iTeilSeite, value.Length)
    End Set
  End Property

  ''' <summary>
  ''' Lage L1L2W1W2 (Ausgangspunkt) des GesamtbauteilS
  ''' </summary>
  Public Property iLage() As Short()

    Get
      Return Me.m_iLage
    End Get
    Set(ByVal value As Short())
      If value Is Nothing Then Throw New ArgumentNullException("value")
      If Me.m_iLage.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
      Array.Copy(value, Me.m_iLage, value.Length)
    End Set
  End Property

  ''' <summary>
  ''' Echtkoordinaten des Schnittpunktes (2 pkt-bock oder Fehler-location)
  ''' </summary>
  Public Property tSchnitt() As echtkoord

    Get
      Return Me.m_tSchnitt
    End Get
    Set(ByVal value As echtkoord)
      ' Nothing is rejected, but a given object is stored by reference, so the caller and this
      ' object share the same echtkoord until Clone is used.
      If value Is Nothing Then Throw New ArgumentNullException("value")
      Me.m_tSchnitt = value
    End Set
  End Property

  ''' <summary>
  ''' Urzustand 1 oder 2
  ''' </summary>
  Public Property iUrSeite() As Short

    Get
      Return m_iUrSeite
    End Get
    Set(ByVal Value As Short)
      m_iUrSeite = Value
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

    ' Read order must match the write order in Serialize exactly; there are no field tags, so
    ' swapping two lines misreads every later field.
    Dim ar As New ArchiveStream(transformation)

    Try
      Utility.Deserialize(ar, Me.sTeiltVerst)
      Utility.Deserialize(ar, Me.iEckNr)
      Utility.Deserialize(ar, Me.iGetSeite)
      Utility.Deserialize(ar, Me.iTeil)
      Utility.Deserialize(ar, Me.iTeilSeite)
      Utility.Deserialize(ar, Me.iLage)
      Utility.Deserialize(ar, Me.tSchnitt)
      Utility.Deserialize(ar, Me.iUrSeite)

    Finally
      ' Runs even when a read fails, so the stream is always closed, but fields read before the
      ' failure stay overwritten.
      ar.Flush()
      ar.Close()
    End Try

  End Sub

  ''' <summary>
  ''' Kopie des Objektes erstellen.
  ''' </summary>
  ''' <returns>Kopie</returns>
  Public Function Clone() As Tteiltwechselprofil Implements ISimpleCloneable(Of Tteiltwechselprofil).Clone

    Dim result As New Tteiltwechselprofil

    result.sTeiltVerst = Me.sTeiltVerst
    result.iEckNr = Me.iEckNr
    result.iGetSeite = Me.iGetSeite
    ' Copies into the arrays the new instance already allocated, so the clone never shares array
    ' storage with this object.
    Array.Copy(Me.iTeil, result.iTeil, Me.iTeil.Length)
    Array.Copy(Me.iTeilSeite, result.iTeilSeite, Me.iTeilSeite.Length)
    Array.Copy(Me.iLage, result.iLage, Me.iLage.Length)
    ' Uses Clone instead of assigning the reference, so the copy gets its own coordinate object.
    result.tSchnitt = Me.tSchnitt.Clone
    result.iUrSeite = Me.iUrSeite

    Return result
  End Function

  ''' <summary>
  ''' Groesse in Byte liefern.
  ''' </summary>
  ''' <returns>Groesse in Byte</returns>
  Public Function SizeOf() As Integer Implements ITransformable.SizeOf
    ' Must sum exactly the fields Serialize writes, because Serialize presizes its stream from
    ' this value.
    Dim result As Integer = 0

    result += Utility.SizeOf(Me.sTeiltVerst)
    result += Utility.SizeOf(Me.iEckNr)
    result += Utility.SizeOf(Me.iGetSeite)
    result += Utility.SizeOf(Me.iTeil)
    result += Utility.SizeOf(Me.iTeilSeite)
    result += Utility.SizeOf(Me.iLage)
    result += Utility.SizeOf(Me.tSchnitt)
    result += Utility.SizeOf(Me.iUrSeite)

    Return result
  End Function

  ''' <summary>
  ''' Serialisiert das Objekt in ein Byte-Array.
  ''' </summary>
  ''' <returns>Byte-Array mit Informationen</returns>
  Public Function Serialize() As Byte() Implements ITransformable.Serialize
    ' The stream is presized from SizeOf; a field added to Serialize but not to SizeOf makes the
    ' two disagree.
    Dim ar As New ArchiveStream(Me.SizeOf)
    Dim result() As Byte = Nothing

    Try
      ar.WriteBytes(Utility.Serialize(Me.sTeiltVerst))
      ar.WriteBytes(Utility.Serialize(Me.iEckNr))
      ar.WriteBytes(Utility.Serialize(Me.iGetSeite))
      ar.WriteBytes(Utility.Serialize(Me.iTeil))
      ar.WriteBytes(Utility.Serialize(Me.iTeilSeite))
      ar.WriteBytes(Utility.Serialize(Me.iLage))
      ar.WriteBytes(Utility.Serialize(Me.tSchnitt))
      ar.WriteBytes(Utility.Serialize(Me.iUrSeite))

      ' Reached only when every write succeeded; on failure the exception leaves after the Finally
      ' block and no array is returned.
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
