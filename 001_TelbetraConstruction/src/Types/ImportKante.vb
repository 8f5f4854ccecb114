' Describes one imported edge. It holds an echtkoord coordinate object, lock flags, a two-slot
' array of connecting edges, its element, from and to node numbers, a profile number, arc radius
' and rise, and strings for the edge kind, direction and profile split. The constructor zeroes the
' array, and its setter copies values in only after a length check. Clone builds a new edge, takes
' a cloned coordinate object, copies the array into the new edge's own array, and passes all other
' members through the setters.
Namespace Types
   ''' <summary>
   ''' Basic Object ImportKante ( 152 )
   ''' </summary>
   Public NotInheritable Class ImportKante
      Implements ISimpleCloneable(Of ImportKante)

      ''' <summary>
      ''' A fresh echtkoord is created for each edge, so edges built with the default constructor do
      ''' not share a coordinate object.
      ''' </summary>
      Private m_tKoord As New echtkoord
      Private m_bGesperrt As Boolean
      Private m_bGesperrtAufd As Boolean
      Private m_iGesperrtDurch As Short
      ''' <summary>
      ''' New Short(1) gives two slots, indices 0 and 1. The setter keeps this length fixed.
      ''' </summary>
      Private m_iAnsKante() As Short = New Short(1) {}
      Private m_iElem As Short
      Private m_iVon As Short
      Private m_iBis As Short
      Private m_iPfNr As Short
      ''' <summary>
      ''' Radius and rise are stored independently. Nothing here keeps them consistent with each
      ''' other or with a straight edge, and 0 is the default for both.
      ''' </summary>
      Private m_eRadius As Single
      Private m_eStich As Single
      Private m_sArt As String = String.Empty
      Private m_sKurs As String = String.Empty
      Private m_sProfile As String = String.Empty

      ''' <summary>
      ''' Knotenkoordinaten
      ''' </summary>
      Public Property tKoord() As echtkoord
         Get
            Return m_tKoord
         End Get
         Set(ByVal value As echtkoord)
            ' Stores the reference passed in, so the caller's echtkoord and this edge stay linked.
            ' Later changes made through either one are seen by both.
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_tKoord = value
         End Set
      End Property

      ''' <summary>
      ''' Winkel ist exakt
      ''' </summary>
      Public Property bGesperrt() As Boolean
         Get
            Return m_bGesperrt
         End Get
         Set(ByVal value As Boolean)
            m_bGesperrt = value
         End Set
      End Property

      ''' <summary>
      ''' Länge durch Aufdickung entstanden
      ''' </summary>
      Public Property bGesperrtAufd() As Boolean
         Get
            Return m_bGesperrtAufd
         End Get
         Set(ByVal value As Boolean)
            m_bGesperrtAufd = value
         End Set
      End Property

      ''' <summary>
      ''' Kante durch welche gesperrt
      ''' </summary>
      Public Property iGesperrtDurch() As Short
         Get
            Return m_iGesperrtDurch
         End Get
         Set(ByVal value As Short)
            m_iGesperrtDurch = value
         End Set
      End Property

      ''' <summary>
      ''' Anschlusskante
      ''' </summary>
      Public Property iAnsKante() As Short()
         Get
            ' Returns the internal array, so writing iAnsKante(0) changes this edge directly
            ' without the setter's length check.
            Return m_iAnsKante
         End Get
         Set(ByVal value As Short())
            If value Is Nothing Then Throw New ArgumentNullException("value")
            ' Only a two-element array is accepted. For example, a one-element array throws
            ' ArgumentOutOfRangeException, and a two-element one overwrites slots 0 and 1.
            If m_iAnsKante.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(value, m_iAnsKante, value.Length)
         End Set
      End Property

      ''' <summary>
      ''' Elementzugehörigkeit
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
      ''' VonKnoten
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
      ''' BisKnoten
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
      ''' Profilnummer
      ''' </summary>
      Public Property iPfNr() As Short
         Get
            Return m_iPfNr
         End Get
         Set(ByVal value As Short)
            m_iPfNr = value
         End Set
      End Property

      ''' <summary>
      ''' Radius des Kreisbogens
      ''' </summary>
      Public Property eRadius() As Single
         Get
            Return m_eRadius
         End Get
         Set(ByVal value As Single)
            m_eRadius = value
         End Set
      End Property

      ''' <summary>
      ''' Stand (Hohe) des Kreissegments
      ''' </summary>
      Public Property eStich() As Single
         Get
            Return m_eStich
         End Get
         Set(ByVal value As Single)
            m_eStich = value
         End Set
      End Property

      ''' <summary>
      ''' Art der Kante
      ''' </summary>
      Public Property sArt() As String
         Get
            Return m_sArt
         End Get
         Set(ByVal value As String)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sArt = value
         End Set
      End Property

      ''' <summary>
      ''' Wegpfeil
      ''' </summary>
      Public Property sKurs() As String
         Get
            Return m_sKurs
         End Get
         Set(ByVal value As String)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sKurs = value
         End Set
      End Property

      ''' <summary>
      ''' Profil-Aufteilung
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

      ''' <summary>
      ''' Sets both connecting-edge slots to 0 through Utility.Initialize, using CShort so the fill
      ''' value matches the array type.
      ''' </summary>
      Public Sub New()
         'initialize
         Utility.Initialize(iAnsKante, CShort(0))
      End Sub

      Public Function Clone() As ImportKante Implements ISimpleCloneable(Of ImportKante).Clone
         Dim record As New ImportKante
         ' Assigns the result of echtkoord.Clone instead of this edge's own instance, so the two
         ' edges do not hold the same coordinate object.
         record.tKoord = Me.tKoord.Clone
         record.bGesperrt = Me.bGesperrt
         record.bGesperrtAufd = Me.bGesperrtAufd
         record.iGesperrtDurch = Me.iGesperrtDurch
         ' Copies the values into the array the new edge's constructor created. Short is a value
         ' type, so the two arrays are fully separate.
         Array.Copy(Me.iAnsKante, record.iAnsKante, Me.iAnsKante.Length)
         record.iElem = Me.iElem
         record.iVon = Me.iVon
         record.iBis = Me.iBis
         record.iPfNr = Me.iPfNr
         record.eRadius = Me.eRadius
         record.eStich = Me.eStich
         record.sArt = Me.sArt
         record.sKurs = Me.sKurs
         record.sProfile = Me.sProfile
         Return record
      End Function

   End Class
End Namespace
