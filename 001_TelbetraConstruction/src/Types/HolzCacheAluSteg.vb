' Holds one cached record of price, dimension and article-number data for an aluminium bar profile
' and can copy itself. Each value sits in a private field behind a property. The numeric
' properties store whatever they are given. The string properties reject Nothing, so together with
' their String.Empty defaults they can never return Nothing. Clone rebuilds a new instance by
' passing every property through its own setter, so the copy holds the same values as the source.
' Nothing in the class derives or links one field from another; any rule relating the values must
' be kept by the code that fills them.
Namespace Types
   ''' <summary>
   ''' Basic Object HolzCacheAluSteg ( 1 )
   ''' </summary>
   Public NotInheritable Class HolzCacheAluSteg
      Implements ISimpleCloneable(Of HolzCacheAluSteg)

      ''' <summary>
      ''' Every Single field starts at 0 until set, so an unfilled record prices and sizes
      ''' everything as zero rather than failing.
      ''' </summary>
      Private m_ePreis As Single
      ''' <summary>
      ''' The R and S suffixes pair up across price, length correction, waste and article number,
      ''' following the summaries' "rechts" and "statt Sprossenverbindung". A change to one side
      ''' usually needs the matching change on the other.
      ''' </summary>
      Private m_ePreisSprHalter As Single
      Private m_ePreisKreuzVerbR As Single
      Private m_ePreisKreuzVerbS As Single
      Private m_eBreite As Single
      Private m_eKorrLgR As Single
      Private m_eKorrLgS As Single
      Private m_eVerschnKreuzVerbR As Single
      Private m_eVerschnKreuzVerbS As Single
      ''' <summary>
      ''' Short, so the count per running metre is limited to -32768..32767; the setter does not
      ''' reject zero or negative counts.
      ''' </summary>
      Private m_iStckLfmSprHalter As Short
      ''' <summary>
      ''' The string fields start as String.Empty rather than Nothing, so reading a property on a
      ''' fresh record gives an empty string and string methods can be called on it without a null
      ''' check.
      ''' </summary>
      Private m_sProfNr As String = String.Empty
      Private m_sBez As String = String.Empty
      Private m_sArtNr As String = String.Empty
      Private m_sGegenlauf As String = String.Empty
      Private m_sKreuzVerb As String = String.Empty
      Private m_sArtNrSprHalter As String = String.Empty
      Private m_sArtNrKreuzVerbR As String = String.Empty
      Private m_sArtNrKreuzVerbS As String = String.Empty

      ''' <summary>
      ''' Preis/lfm
      ''' </summary>
      Public Property ePreis() As Single
         Get
            Return m_ePreis
         End Get
         Set(ByVal value As Single)
            m_ePreis = value
         End Set
      End Property

      ''' <summary>
      ''' Preis Sprossenhalter
      ''' </summary>
      Public Property ePreisSprHalter() As Single
         Get
            Return m_ePreisSprHalter
         End Get
         Set(ByVal value As Single)
            m_ePreisSprHalter = value
         End Set
      End Property

      ''' <summary>
      ''' Preis Kreuzverbinder rechts
      ''' </summary>
      Public Property ePreisKreuzVerbR() As Single
         Get
            Return m_ePreisKreuzVerbR
         End Get
         Set(ByVal value As Single)
            m_ePreisKreuzVerbR = value
         End Set
      End Property

      ''' <summary>
      ''' Preis Kreuzverbinder statt Sprossenverbindung
      ''' </summary>
      Public Property ePreisKreuzVerbS() As Single
         Get
            Return m_ePreisKreuzVerbS
         End Get
         Set(ByVal value As Single)
            m_ePreisKreuzVerbS = value
         End Set
      End Property

      ''' <summary>
      ''' lichte Sprossenbreite ( = Dichtungsbreite)
      ''' </summary>
      Public Property eBreite() As Single
         Get
            Return m_eBreite
         End Get
         Set(ByVal value As Single)
            m_eBreite = value
         End Set
      End Property

      ''' <summary>
      ''' Länge rechte Kante ( + x oder - x )
      ''' </summary>
      Public Property eKorrLgR() As Single
         Get
            ' The summary allows a positive or negative correction, and the setter stores any
            ' Single unchanged. For example, -2.5 is kept as -2.5, and no sign or range check is
            ' made.
            Return m_eKorrLgR
         End Get
         Set(ByVal value As Single)
            m_eKorrLgR = value
         End Set
      End Property

      ''' <summary>
      ''' Länge statt Sprossenverbindung ( + x oder - x )
      ''' </summary>
      Public Property eKorrLgS() As Single
         Get
            Return m_eKorrLgS
         End Get
         Set(ByVal value As Single)
            m_eKorrLgS = value
         End Set
      End Property

      ''' <summary>
      ''' Verschnitt bei abgesetzter Sprossenverbindung rechts
      ''' </summary>
      Public Property eVerschnKreuzVerbR() As Single
         Get
            Return m_eVerschnKreuzVerbR
         End Get
         Set(ByVal value As Single)
            m_eVerschnKreuzVerbR = value
         End Set
      End Property

      ''' <summary>
      ''' Verschnitt bei abgesetzter Sprossenverbindung statt Sprossenverbindung
      ''' </summary>
      Public Property eVerschnKreuzVerbS() As Single
         Get
            Return m_eVerschnKreuzVerbS
         End Get
         Set(ByVal value As Single)
            m_eVerschnKreuzVerbS = value
         End Set
      End Property

      ''' <summary>
      ''' Stückzahl je lfm Sprossenhalter
      ''' </summary>
      Public Property iStckLfmSprHalter() As Short
         Get
            Return m_iStckLfmSprHalter
         End Get
         Set(ByVal value As Short)
            m_iStckLfmSprHalter = value
         End Set
      End Property

      ''' <summary>
      ''' Profilnummer
      ''' </summary>
      Public Property sProfNr() As String
         Get
            Return m_sProfNr
         End Get
         Set(ByVal value As String)
            ' Nothing is refused with ArgumentNullException, but an empty string is accepted.
            ' Empty therefore stands for "not set" in this record; Nothing cannot occur.
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sProfNr = value
         End Set
      End Property

      ''' <summary>
      ''' Bezeichnung
      ''' </summary>
      Public Property sBez() As String
         Get
            Return m_sBez
         End Get
         Set(ByVal value As String)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sBez = value
         End Set
      End Property

      ''' <summary>
      ''' Artikelnummer lfm
      ''' </summary>
      Public Property sArtNr() As String
         Get
            Return m_sArtNr
         End Get
         Set(ByVal value As String)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sArtNr = value
         End Set
      End Property

      ''' <summary>
      ''' Gegenlauf der Stäbe rechts
      ''' </summary>
      Public Property sGegenlauf() As String
         Get
            Return m_sGegenlauf
         End Get
         Set(ByVal value As String)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sGegenlauf = value
         End Set
      End Property

      ''' <summary>
      ''' Kreuzverbinder
      ''' </summary>
      Public Property sKreuzVerb() As String
         Get
            Return m_sKreuzVerb
         End Get
         Set(ByVal value As String)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sKreuzVerb = value
         End Set
      End Property

      ''' <summary>
      ''' Artikelnummer Sprossenhalter
      ''' </summary>
      Public Property sArtNrSprHalter() As String
         Get
            Return m_sArtNrSprHalter
         End Get
         Set(ByVal value As String)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sArtNrSprHalter = value
         End Set
      End Property

      ''' <summary>
      ''' Artikelnummer Kreuzverbinder rechts
      ''' </summary>
      Public Property sArtNrKreuzVerbR() As String
         Get
            Return m_sArtNrKreuzVerbR
         End Get
         Set(ByVal value As String)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sArtNrKreuzVerbR = value
         End Set
      End Property

      ''' <summary>
      ''' Artikelnummer Kreuzverbinder statt Sprossenverbindung
      ''' </summary>
      Public Property sArtNrKreuzVerbS() As String
         Get
            Return m_sArtNrKreuzVerbS
         End Get
         Set(ByVal value As String)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sArtNrKreuzVerbS = value
         End Set
      End Property

      Public Function Clone() As HolzCacheAluSteg Implements ISimpleCloneable(Of HolzCacheAluSteg).Clone
         ' The object initializer runs each public setter, so the string null checks apply here
         ' too. They cannot fail, because the source strings are never Nothing. Strings are
         ' immutable in .NET, so sharing their references between source and copy is harmless, and
         ' all other members are value types copied by value.
         Return New HolzCacheAluSteg() With {.ePreis = ePreis, .ePreisSprHalter = ePreisSprHalter, .ePreisKreuzVerbR = ePreisKreuzVerbR, .ePreisKreuzVerbS = ePreisKreuzVerbS, .eBreite = eBreite, .eKorrLgR = eKorrLgR, .eKorrLgS = eKorrLgS, .eVerschnKreuzVerbR = eVerschnKreuzVerbR, .eVerschnKreuzVerbS = eVerschnKreuzVerbS, .iStckLfmSprHalter = iStckLfmSprHalter, .sProfNr = sProfNr, .sBez = sBez, .sArtNr = sArtNr, .sGegenlauf = sGegenlauf, .sKreuzVerb = sKreuzVerb, .sArtNrSprHalter = sArtNrSprHalter, .sArtNrKreuzVerbR = sArtNrKreuzVerbR, .sArtNrKreuzVerbS = sArtNrKreuzVerbS}
      End Function

   End Class
End Namespace
