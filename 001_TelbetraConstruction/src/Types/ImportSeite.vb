' Describes one imported side. It holds an echtkoord coordinate object, its own number, element,
' field and glazing field numbers, from and to node numbers, a direction string and a profile
' identifier. The coordinate setter keeps the given reference, and the string setters refuse
' Nothing. Clone builds a new side, takes the coordinate object's Clone result, and copies the
' other members through the setters.
Namespace Types
   ''' <summary>
   ''' Basic Object ImportSeite ( 3000 )
   ''' </summary>
   Public NotInheritable Class ImportSeite
      Implements ISimpleCloneable(Of ImportSeite)

      ''' <summary>
      ''' Each side starts with its own new echtkoord, so default-constructed sides share no
      ''' coordinate object.
      ''' </summary>
      Private m_tKoord As New echtkoord
      Private m_iNr As Short
      Private m_iElem As Short
      Private m_iFeld As Short
      Private m_iGlas As Short
      Private m_iVon As Short
      Private m_iBis As Short
      Private m_sKurs As String = String.Empty
      Private m_sProfile As String = String.Empty

      ''' <summary>
      ''' letzte SeitenKoordinaten der Seite
      ''' </summary>
      Public Property tKoord() As echtkoord
         Get
            Return m_tKoord
         End Get
         Set(ByVal value As echtkoord)
            ' Stores the caller's reference, so the side and the caller keep pointing to the same
            ' coordinate object.
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_tKoord = value
         End Set
      End Property

      ''' <summary>
      ''' Seitennummer
      ''' </summary>
      Public Property iNr() As Short
         Get
            Return m_iNr
         End Get
         Set(ByVal value As Short)
            m_iNr = value
         End Set
      End Property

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
      ''' Feldnummer
      ''' </summary>
      Public Property iFeld() As Short
         Get
            Return m_iFeld
         End Get
         Set(ByVal value As Short)
            m_iFeld = value
         End Set
      End Property

      ''' <summary>
      ''' Feldnummer der Scheibe
      ''' </summary>
      Public Property iGlas() As Short
         Get
            Return m_iGlas
         End Get
         Set(ByVal value As Short)
            m_iGlas = value
         End Set
      End Property

      ''' <summary>
      ''' Von Knoten
      ''' </summary>
      Public Property iVon() As Short
         Get
            Return m_iVon
         End Get
         Set(ByVal value As Short)
            m_iVon = value
         End Set
      End Property

      ''' <summary>
      ''' Bis Knoten
      ''' </summary>
      Public Property iBis() As Short
         Get
            Return m_iBis
         End Get
         Set(ByVal value As Short)
            m_iBis = value
         End Set
      End Property

      ''' <summary>
      ''' Seitenverlauf ![+oder-]![R(echts) oder L(inks)]![U(nten) oder O(ben)]
      ''' </summary>
      Public Property sKurs() As String
         Get
            Return m_sKurs
         End Get
         Set(ByVal value As String)
            ' The documented direction pattern of sign, left or right, and bottom or top is not
            ' checked; any non-Nothing string is stored.
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sKurs = value
         End Set
      End Property

      ''' <summary>
      ''' Profilkennung
      ''' </summary>
      Public Property sProfile() As String
         Get
            Return m_sProfile
         End Get
         Set(ByVal value As String)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sProfile = value
         End Set
      End Property

      Public Function Clone() As ImportSeite Implements ISimpleCloneable(Of ImportSeite).Clone
         ' Fills a freshly constructed side member by member through its setters.
         Dim record As New ImportSeite
         ' The coordinates come from echtkoord.Clone, so the new side does not hold this side's
         ' coordinate object. All other members are value types or immutable strings.
         record.tKoord = Me.tKoord.Clone
         record.iNr = Me.iNr
         record.iElem = Me.iElem
         record.iFeld = Me.iFeld
         record.iGlas = Me.iGlas
         record.iVon = Me.iVon
         record.iBis = Me.iBis
         record.iFeld = Me.iFeld
         record.sKurs = Me.sKurs
         record.sProfile = Me.sProfile
         Return record
      End Function

   End Class
End Namespace
