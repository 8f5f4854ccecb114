' Describes one imported field: its element number, two flags, and strings for the system, the
' hardware and its maker, and the lists of side, muntin and pane numbers. Numeric and Boolean
' values are stored unchecked. Every string setter refuses Nothing, so the properties return empty
' or set strings only. Clone copies all nine members into a new instance through those setters.
Namespace Types
   ''' <summary>
   ''' Basic Object ImportFeld ( 3011 )
   ''' </summary>
   Public NotInheritable Class ImportFeld
      Implements ISimpleCloneable(Of ImportFeld)

      Private m_iElem As Short
      ''' <summary>
      ''' Both Boolean flags default to False, so a freshly created field counts as neither a
      ''' filling element nor a composite-bar element until it is set.
      ''' </summary>
      Private m_bFib As Boolean
      Private m_bVerbund As Boolean
      Private m_sSystem As String = String.Empty
      Private m_sBeschlag As String = String.Empty
      Private m_sBeschlagHersteller As String = String.Empty
      ''' <summary>
      ''' The side, muntin and pane number lists are single strings. Nothing here splits or
      ''' validates them, so the separators and contents are whatever the producer wrote.
      ''' </summary>
      Private m_sSeiten As String = String.Empty
      Private m_sSprossen As String = String.Empty
      Private m_sScheiben As String = String.Empty

      ''' <summary>
      ''' Elementnummer
      ''' </summary>
      Public Property iElem() As Short
         Get
            Return m_iElem
         End Get
         Set(ByVal value As Short)
            m_iElem = value
         End Set
      End Property

      ''' <summary>
      ''' Füllelement
      ''' </summary>
      Public Property bFib() As Boolean
         Get
            Return m_bFib
         End Get
         Set(ByVal value As Boolean)
            m_bFib = value
         End Set
      End Property

      ''' <summary>
      ''' Element mit Verbundstab
      ''' </summary>
      Public Property bVerbund() As Boolean
         Get
            Return m_bVerbund
         End Get
         Set(ByVal value As Boolean)
            m_bVerbund = value
         End Set
      End Property

      ''' <summary>
      ''' Systemname
      ''' </summary>
      Public Property sSystem() As String
         Get
            Return m_sSystem
         End Get
         Set(ByVal value As String)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sSystem = value
         End Set
      End Property

      ''' <summary>
      ''' Beschlag
      ''' </summary>
      Public Property sBeschlag() As String
         Get
            Return m_sBeschlag
         End Get
         Set(ByVal value As String)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sBeschlag = value
         End Set
      End Property

      ''' <summary>
      ''' Beschlag-Hersteller
      ''' </summary>
      Public Property sBeschlagHersteller() As String
         Get
            Return m_sBeschlagHersteller
         End Get
         Set(ByVal value As String)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sBeschlagHersteller = value
         End Set
      End Property

      ''' <summary>
      ''' Seiten-Nummern
      ''' </summary>
      Public Property sSeiten() As String
         Get
            Return m_sSeiten
         End Get
         Set(ByVal value As String)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sSeiten = value
         End Set
      End Property

      ''' <summary>
      ''' Sprossenfelder-Nummern
      ''' </summary>
      Public Property sSprossen() As String
         Get
            Return m_sSprossen
         End Get
         Set(ByVal value As String)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sSprossen = value
         End Set
      End Property

      ''' <summary>
      ''' Scheiben-Nummern
      ''' </summary>
      Public Property sScheiben() As String
         Get
            Return m_sScheiben
         End Get
         Set(ByVal value As String)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sScheiben = value
         End Set
      End Property

      Public Function Clone() As ImportFeld Implements ISimpleCloneable(Of ImportFeld).Clone
         ' The initializer lists the members in a different order from their declarations. This
         ' has no effect, because each setter only assigns its own field.
         Return New ImportFeld() With {.iElem = iElem, .bFib = bFib, .bVerbund = bVerbund, .sSystem = sSystem, .sBeschlagHersteller = sBeschlagHersteller, .sBeschlag = sBeschlag, .sSeiten = sSeiten, .sSprossen = sSprossen, .sScheiben = sScheiben}
      End Function

   End Class
End Namespace
