Namespace Types
''' <summary>
''' FELDSPROFIL AB IN DER REIHENFOLGE L1L2UW2W2OW1W1
''' </summary>
Public NotInheritable Class Turfeldseite
  Implements ISimpleCloneable(Of Turfeldseite)

#Region "Felder"
  ''' <summary>
  ''' 'L1' = Oberes Linkes Blechteil, 'L2' =Unteres Linkes Blechteil, 'U' = Ueberschlagteil, 'W2' = Unteres Rechtes Blechteil, 'W1' = Oberes Rechtes Blechteil
  ''' </summary>
  Private m_kz As Char

  ''' <summary>
  ''' TUERBLATT FUER TEILENR, SONST ''
  ''' </summary>
  Private m_typ As Char

  ''' <summary>
  ''' 'F' = FULL H -FAELZUG BEIDE SEITEN, '2' = 2/4 FALZ FUER Z-OBEN, '4' = 2/4 FALZ FUER Z-UNTEN, '1' = 1/3 FALZ FUER Z-RECHTS, '3' = 1/3 FALZ FUER Z-LINKS
  ''' </summary>
  Private m_sTypER As Char

  ''' <summary>
  ''' Bauteil / maschinenkurs
  ''' </summary>
  Private m_kurs As Char

  ''' <summary>
  ''' echtkoordinaten des linken unteren eckpunktes (immer aussenkante)
  ''' </summary>
  Private m_aussen As New echtkoord

  ''' <summary>
  ''' 0 = kein Einlg, 1 = Einlg endet bei Anfang, 2 = Einlg beginnt mit 0
  ''' </summary>
  Private m_tEinlg(2) As echtkoord

  ''' <summary>
  ''' ANZAHL DER EINLAGEBLECHE LINKS UND RECHTS
  ''' </summary>
  Private m_iAnzEinl(1) As Short

  ''' <summary>
  ''' PTR IN DIE EINLAGEBLECHSTUKE(3) UNTEN
  ''' </summary>
  Private m_iPtrEinlg(2) As Short

  ''' <summary>
  ''' A=AUSSEN GEKANTET, I=INNEN GEKANTET, ''=NICHT GEKANTET
  ''' </summary>
  Private m_anfecke As Char

  ''' <summary>
  ''' A=AUSSEN GEKANTET, I=INNEN GEKANTET, ''=NICHT GEKANTET
  ''' </summary>
  Private m_endecke As Char

  ''' <summary>
  ''' MASCHINENBREITE MIT ANSCHLAGSSEITE -UEBERSCHLAGTEIL
  ''' </summary>
  Private m_breite As Single

  ''' <summary>
  ''' ANGENOMMADE BREITE DES ER-UMLAUFS
  ''' </summary>
  Private m_eBreiteER As Single

  ''' <summary>
  ''' BREITE DES EINLAGEBLECHES  AM ER-OBEN; ER-UNTE, ER-LINKS, ER-RECHTS
  ''' </summary>
  Private m_eEinlBr(1) As Single

  ''' <summary>
  ''' EINSTAND NACH OBEN
  ''' </summary>
  Private m_eVschU As Single

  ''' <summary>
  ''' EINSTAND NACH INNEN
  ''' </summary>
  Private m_eVschM As Single

  ''' <summary>
  ''' MASCHINENUEBERSCHLAGSSEITE
  ''' </summary>
  Private m_eFalz As Single

  ''' <summary>
  ''' PTR -WERKSTATTBESCHREIBUNG
  ''' </summary>
  Private m_wptr As Short

  ''' <summary>
  ''' PTR - ZUSCHNITT ZUR WERKSTATTBESCHREIBUNG
  ''' </summary>
  Private m_zptr As Short

  ''' <summary>
  ''' EIGENE WERKSTATTS UND SNR
  ''' </summary>
  Private m_snr As Short

  ''' <summary>
  ''' MERKER FUER CALC DER SNR
  ''' </summary>
  Private m_iMerkSnr As Short

  ''' <summary>
  ''' IMMER '0' , '1' = LIEFERANT HAT KEIN BEARBEITUNSGZENTRUM
  ''' </summary>
  Private m_iNotSnr As Short

  ''' <summary>
  ''' '0' = NICHT DEFINIERT, '1' = 2PKT-BOCK OHNE EINLAGEBLECH, '2' = 2PKT-BOCK MIT EINLAGEBLECH, '3' = KEIN 2PKT-BOCK
  ''' </summary>
  Private m_i2PktBock As Short

  ''' <summary>
  ''' PTR-RAHMEN-TABELLE
  ''' </summary>
  Private m_ptr As Short

  ''' <summary>
  ''' PTR MATTAUSSCHNITT ETC. UNTEN
  ''' </summary>
  Private m_iPtrER As Short

#End Region

#Region "Konstruktor"
  ''' <summary>
  ''' Konstruktor des Typs
  ''' </summary>
  Public Sub New()
    ' This type implements only cloning, not ITransformable, so it has no byte form of its own.
    ' The arrays get their sizes from the upper bounds: tEinlg three echtkoord slots, iAnzEinl
    ' two, iPtrEinlg three and eEinlBr two.
    Utility.Initialize(Me.tEinlg)
    Utility.Initialize(Me.iAnzEinl)
    Utility.Initialize(Me.iPtrEinlg)
    Utility.Initialize(Me.eEinlBr)
  End Sub

#End Region

#Region "Eigenschaften"

  ''' <summary>
  ''' 'L1' = Oberes Linkes Blechteil, 'L2' =Unteres Linkes Blechteil, 'U' = Ueberschlagteil, 'W2' = Unteres Rechtes Blechteil, 'W1' = Oberes Rechtes Blechteil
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
  ''' TUERBLATT FUER TEILENR, SONST ''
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
  ''' Holds one of the fold codes listed on m_sTypER ('F', '2', '4', '1', '3'); the setter does not
  ''' check the value.
  ''' </summary>
  Public Property sTypER() As Char

    Get
      Return m_sTypER
    End Get
    Set(ByVal Value As Char)
      m_sTypER = Value
    End Set
  End Property

  ''' <summary>
  ''' Bauteil / maschinenkurs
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
  ''' echtkoordinaten des linken unteren eckpunktes (immer aussenkante)
  ''' </summary>
  Public Property aussen() As echtkoord

    Get
      Return Me.m_aussen
    End Get
    Set(ByVal Value As echtkoord)
      ' Nothing is rejected; a given object is stored by reference, not copied.
      If value Is Nothing Then Throw New ArgumentNullException("value")
      Me.m_aussen = Value
    End Set
  End Property

  ''' <summary>
  ''' 0 = kein Einlg, 1 = Einlg endet bei Anfang, 2 = Einlg beginnt mit 0
  ''' </summary>
  Public Property tEinlg() As echtkoord()

    Get
      ' Returns the live array, so element writes change this object and the echtkoord elements
      ' are shared with the caller.
      Return Me.m_tEinlg
    End Get
    Set(ByVal value As echtkoord())
      ' Length must remain three. Array.Copy on this array of reference-type elements copies only
      ' the references, so the stored elements are the caller's own echtkoord objects.
      If value Is Nothing Then Throw New ArgumentNullException("value")
      If Me.m_tEinlg.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
      Array.Copy(value, Me.m_tEinlg, value.Length)
    End Set
  End Property

  ''' <summary>
  ''' ANZAHL DER EINLAGEBLECHE LINKS UND RECHTS
  ''' </summary>
  Public Property iAnzEinl() As Short()

    Get
      Return Me.m_iAnzEinl
    End Get
    Set(ByVal value As Short())
      ' Length must remain two, one count for the left side and one for the right; the values are
      ' copied.
      If value Is Nothing Then Throw New ArgumentNullException("value")
      If Me.m_iAnzEinl.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
      Array.Copy(value, Me.m_iAnzEinl, value.Length)
    End Set
  End Property

  ''' <summary>
  ''' PTR IN DIE EINLAGEBLECHSTUKE(3) UNTEN
  ''' </summary>
  Public Property iPtrEinlg() As Short()

    Get
      Return Me.m_iPtrEinlg
    End Get
    Set(ByVal value As Short())
      ' Length must remain three; the values are copied into the existing array.
      If value Is Nothing Then Throw New ArgumentNullException("value")
      If Me.m_iPtrEinlg.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
      Array.Copy(value, Me.m_iPtrEinlg, value.Length)
    End Set
  End Property

  ''' <summary>
  ''' A=AUSSEN GEKANTET, I=INNEN GEKANTET, ''=NICHT GEKANTET
  ''' </summary>
  Public Property anfecke() As Char

    Get
      Return m_anfecke
    End Get
    Set(ByVal Value As Char)
      m_anfecke = Value
    End Set
  End Property

  ''' <summary>
  ''' A=AUSSEN GEKANTET, I=INNEN GEKANTET, ''=NICHT GEKANTET
  ''' </summary>
  Public Property endecke() As Char

    Get
      Return m_endecke
    End Get
    Set(ByVal Value As Char)
      m_endecke = Value
    End Set
  End Property

  ''' <summary>
  ''' MASCHINENBREITE MIT ANSCHLAGSSEITE -UEBERSCHLAGTEIL
  ''' </summary>
  Public Property breite() As Single

    Get
      Return m_breite
    End Get
    Set(ByVal Value As Single)
      m_breite = Value
    End Set
  End Property

  ''' <summary>
  ''' ANGENOMMADE BREITE DES ER-UMLAUFS
  ''' </summary>
  Public Property eBreiteER() As Single

    Get
      Return m_eBreiteER
    End Get
    Set(ByVal Value As Single)
      m_eBreiteER = Value
    End Set
  End Property

  ''' <summary>
  ''' BREITE DES EINLAGEBLECHES  AM ER-OBEN; ER-UNTE, ER-LINKS, ER-RECHTS
  ''' </summary>
  Public Property eEinlBr() As Single()

    Get
      Return Me.m_eEinlBr
    End Get
    Set(ByVal value As Single())
      ' Length must remain two; the values are copied into the existing array.
      If value Is Nothing Then Throw New ArgumentNullException("value")
      If Me.m_eEinlBr.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
      Array.Copy(value, Me.m_eEinlBr, value.Length)
    End Set
  End Property

  ''' <summary>
  ''' EINSTAND NACH OBEN
  ''' </summary>
  Public Property eVschU() As Single

    Get
      Return m_eVschU
    End Get
    Set(ByVal Value As Single)
      m_eVschU = Value
    End Set
  End Property

  ''' <summary>
  ''' EINSTAND NACH INNEN
  ''' </summary>
  Public Property eVschM() As Single

    Get
      Return m_eVschM
    End Get
    Set(ByVal Value As Single)
      m_eVschM = Value
    End Set
  End Property

  ''' <summary>
  ''' MASCHINENUEBERSCHLAGSSEITE
  ''' </summary>
  Public Property eFalz() As Single

    Get
      Return m_eFalz
    End Get
    Set(ByVal Value As Single)
      m_eFalz = Value
    End Set
  End Property

  ''' <summary>
  ''' PTR -WERKSTATTBESCHREIBUNG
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
  ''' PTR - ZUSCHNITT ZUR WERKSTATTBESCHREIBUNG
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
  ''' EIGENE WERKSTATTS UND SNR
  ''' </summary>
  Public Property snr() As Short

    Get
      Return m_snr
    End Get
    Set(ByVal Value As Short)
      m_snr = Value
    End Set
  End Property

  ''' <summary>
  ''' MERKER FUER CALC DER SNR
  ''' </summary>
  Public Property iMerkSnr() As Short

    Get
      Return m_iMerkSnr
    End Get
    Set(ByVal Value As Short)
      m_iMerkSnr = Value
    End Set
  End Property

  ''' <summary>
  ''' IMMER '0' , '1' = LIEFERANT HAT KEIN BEARBEITUNSGZENTRUM
  ''' </summary>
  Public Property iNotSnr() As Short

    Get
      Return m_iNotSnr
    End Get
    Set(ByVal Value As Short)
      ' Not limited to the documented 0 and 1; any Short is stored.
      m_iNotSnr = Value
    End Set
  End Property

  ''' <summary>
  ''' '0' = NICHT DEFINIERT, '1' = 2PKT-BOCK OHNE EINLAGEBLECH, '2' = 2PKT-BOCK MIT EINLAGEBLECH, '3' = KEIN 2PKT-BOCK
  ''' </summary>
  Public Property i2PktBock() As Short

    Get
      Return m_i2PktBock
    End Get
    Set(ByVal Value As Short)
      ' Not checked against the documented codes 0 to 3; any Short is stored.
      m_i2PktBock = Value
    End Set
  End Property

  ''' <summary>
  ''' PTR-RAHMEN-TABELLE
  ''' </summary>
  Public Property ptr() As Short

    Get
      Return m_ptr
    End Get
    Set(ByVal Value As Short)
      m_ptr = Value
    End Set
  End Property

  ''' <summary>
  ''' PTR MATTAUSSCHNITT ETC. UNTEN
  ''' </summary>
  Public Property iPtrER() As Short

    Get
      Return m_iPtrER
    End Get
    Set(ByVal Value As Short)
      m_iPtrER = Value
    End Set
  End Property

#End Region

#Region "ICloneable"
  ''' <summary>
  ''' Kopie der Informationen anlegen.
  ''' </summary>
  ''' <returns>Kopie de Informationen</returns>
  Public Function Clone() As Turfeldseite Implements ISimpleCloneable(Of Turfeldseite).Clone
    ' Every field must be copied here by hand; a field left out keeps its default value in the
    ' copy.
    Dim result As New Turfeldseite

    result.kz = Me.kz
    result.typ = Me.typ
    result.sTypER = Me.sTypER
    result.kurs = Me.kurs
    ' Uses Clone instead of assigning the reference, so the copy gets its own corner coordinate.
    result.aussen = Me.aussen.Clone
    ' Uses Utility.Clone instead of Array.Copy, which on this array of references would leave the
    ' copy sharing the echtkoord elements.
    Utility.Clone(Me.tEinlg, result.tEinlg)
    ' Value-type arrays, so Array.Copy into the clone's own arrays gives fully separate values.
    Array.Copy(Me.iAnzEinl, result.iAnzEinl, Me.iAnzEinl.Length)
    Array.Copy(Me.iPtrEinlg, result.iPtrEinlg, Me.iPtrEinlg.Length)
    result.anfecke = Me.anfecke
    result.endecke = Me.endecke
    result.breite = Me.breite
    result.eBreiteER = Me.eBreiteER
    Array.Copy(Me.eEinlBr, result.eEinlBr, Me.eEinlBr.Length)
    result.eVschU = Me.eVschU
    result.eVschM = Me.eVschM
    result.eFalz = Me.eFalz
    result.wptr = Me.wptr
    result.zptr = Me.zptr
    result.snr = Me.snr
    result.iMerkSnr = Me.iMerkSnr
    result.iNotSnr = Me.iNotSnr
    result.i2PktBock = Me.i2PktBock
    result.ptr = Me.ptr
    result.iPtrER = Me.iPtrER

    Return result
  End Function
#End Region

End Class
End Namespace
