Namespace Types

  ''' <summary>
  ''' Zusatzinformationen zum Bestellwesen.
  ''' </summary>
  Public NotInheritable Class TuerkonfiguratorDaten
    Implements ISimpleCloneable(Of TuerkonfiguratorDaten)

#Region "Felder"
    ''' <summary>
    ''' Lieferant des Angebotes.
    ''' </summary>
    Private m_sLieferant As String = String.Empty

    ''' <summary>
    ''' Angebotsbezeichnung.
    ''' </summary>
    Private m_sBez As String = String.Empty

    ''' <summary>
    ''' Sortierkennzeichen.
    ''' </summary>
    Private m_sSortKz As String = String.Empty

    ''' <summary>
    ''' Bestelltoken des Onlineshop.
    ''' </summary>
    Private m_sToken As String = String.Empty

    ''' <summary>
    ''' Laufwerk & Pfad fuer Datenexport in die Cloud des Partners.
    ''' </summary>
    Private m_sAusgabePfad As String = String.Empty

    ''' <summary>
    ''' Kennzeichnet, dass das Projekt im Ausbaumodus aktualisiert wurde.
    ''' </summary>
    Private m_bAktiv As Boolean

    ''' <summary>
    ''' Bestimmt ob die Stückgutliste brutto oder netto angezeigt wird.
    ''' </summary>
    Private m_bPreisBasisBrutto As Boolean

    ''' <summary>
    ''' Preise duerfen bearbeitet werden.
    ''' </summary>
    Private m_bPreiseBearbeiten As Boolean

    ''' <summary>
    ''' Konfiguration, in deren Bestellschein beim bestellen ein neuer Neben-/Zusatzeintrag angehangen oder bei Neuberechnung einer Stueckguliste ein existierender Eintraag data sortiert werden soll.
    ''' </summary>
    Private m_bBestellInfoSpeichern As Boolean

    ''' <summary>
    ''' Rabattfaktor des Partners.
    ''' </summary>
    Private m_dRabattFaktor As Double


    ''' <summary>
    ''' Zuschlag/Abschlag des Partners.
    ''' </summary>
    Private m_dZuAbschlagFaktor As Double
#End Region

#Region "Eigenschaften"
    ''' <summary>
    ''' Lieferant des Angebotes.
    ''' </summary>
    Public Property sLieferant As String
      Get
        ' Never returns Nothing: the field starts as String.Empty and the setter refuses Nothing,
        ' so callers can use the value without a null check.
        Return m_sLieferant
      End Get
      Set(value As String)
        ' Nothing throws ArgumentNullException; pass String.Empty to clear the value instead.
        If (value Is Nothing) Then Throw New ArgumentNullException(NameOf(value))
        m_sLieferant = value
      End Set
    End Property

    ''' <summary>
    ''' Angebotsbezeichnung.
    ''' </summary>
    Public Property sBez As String
      Get
        Return m_sBez
      End Get
      Set(value As String)
        If (value Is Nothing) Then Throw New ArgumentNullException(NameOf(value))
        m_sBez = value
      End Set
    End Property

    ''' <summary>
    ''' Sortierkennzeichen.
    ''' </summary>
    Public Property sSortKz As String
      Get
        Return m_sSortKz
      End Get
      Set(value As String)
        If (value Is Nothing) Then Throw New ArgumentNullException(NameOf(value))
        m_sSortKz = value
      End Set
    End Property

    ''' <summary>
    ''' Bestelltoken des Onlineshop.
    ''' </summary>
    Public Property sToken As String
      Get
        Return m_sToken
      End Get
      Set(value As String)
        If (value Is Nothing) Then Throw New ArgumentNullException(NameOf(value))
        m_sToken = value
      End Set
    End Property

    ''' <summary>
    ''' Laufwerk & Pfad fuer Datenexport in die Cloud des Partners.
    ''' </summary>
    Public Property sAusgabePfad As String
      Get
        Return m_sAusgabePfad
      End Get
      Set(value As String)
        If (value Is Nothing) Then Throw New ArgumentNullException(NameOf(value))
        m_sAusgabePfad = value
      End Set
    End Property

    ''' <summary>
    ''' Kennzeichnet, dass das Projekt im Ausbaumodus aktualisiert wurde.
    ''' </summary>
    Public Property bAktiv As Boolean
      Get
        ' Plain flag with no side effects; setting it changes nothing else in this object.
        Return m_bAktiv
      End Get
      Set(value As Boolean)
        m_bAktiv = value
      End Set
    End Property

    ''' <summary>
    ''' Bestimmt ob die Stückgutliste brutto oder netto angezeigt wird.
    ''' </summary>
    Public Property bPreisBasisBrutto As Boolean
      Get
        Return m_bPreisBasisBrutto
      End Get
      Set(value As Boolean)
        m_bPreisBasisBrutto = value
      End Set
    End Property

    ''' <summary>
    ''' Preise duerfen bearbeitet werden.
    ''' </summary>
    Public Property bPreiseBearbeiten As Boolean
      Get
        Return m_bPreiseBearbeiten
      End Get
      Set(value As Boolean)
        m_bPreiseBearbeiten = value
      End Set
    End Property

    ''' <summary>
    ''' Konfiguration, in deren Bestellschein beim bestellen ein neuer Neben-/Zusatzeintrag angehangen oder bei Neuberechnung einer Stueckguliste ein existierender Eintraag data sortiert werden soll.
    ''' </summary>
    Public Property bBestellInfoSpeichern As Boolean
      Get
        Return m_bBestellInfoSpeichern
      End Get
      Set(value As Boolean)
        m_bBestellInfoSpeichern = value
      End Set
    End Property

    ''' <summary>
    ''' Rabattfaktor des Partners.
    ''' </summary>
    Public Property dRabattFaktor As Double
      Get
        Return m_dRabattFaktor
      End Get
      Set(value As Double)
        ' No range check; zero, negative or any other Double is stored exactly as given.
        m_dRabattFaktor = value
      End Set
    End Property

    ''' <summary>
    ''' Zuschlag/Abschlag des Partners.
    ''' </summary>
    Public Property dZuAbschlagFaktor As Double
      Get
        Return m_dZuAbschlagFaktor
      End Get
      Set(value As Double)
        ' Stored unchecked like dRabattFaktor; any Double is accepted.
        m_dZuAbschlagFaktor = value
      End Set
    End Property
#End Region

#Region "ICloneable"
    ''' <summary>
    ''' Kopie der Informationen anlegen.
    ''' </summary>
    ''' <returns>Kopie de Informationen</returns>
    Public Function Clone() As TuerkonfiguratorDaten Implements ISimpleCloneable(Of TuerkonfiguratorDaten).Clone
      ' Goes through the property setters, so the null checks apply to the copy too. Strings are
      ' immutable, so sharing them cannot let one object change the other. This type has no byte
      ' form, and a field added to the class but not to this list keeps its default in the copy.
      Return New TuerkonfiguratorDaten() With {
        .sLieferant = sLieferant,
        .sBez = sBez,
        .sSortKz = sSortKz,
        .sToken = sToken,
        .sAusgabePfad = sAusgabePfad,
        .bAktiv = bAktiv,
        .bPreisBasisBrutto = bPreisBasisBrutto,
        .bPreiseBearbeiten = bPreiseBearbeiten,
        .bBestellInfoSpeichern = bBestellInfoSpeichern,
        .dRabattFaktor = dRabattFaktor,
        .dZuAbschlagFaktor = dZuAbschlagFaktor
        }
    End Function
#End Region

  End Class


End Namespace
