' Describes one imported coupling between elements. It holds an echtkoord coordinate object, its
' own element and the left-top and right-bottom element numbers, from and to node numbers, a
' direction string and a system name. The coordinate setter stores the reference it is given, and
' Clone replaces it with echtkoord's Clone result. The two string setters refuse Nothing, and the
' numeric members are stored unchecked.
Namespace Types
   ''' <summary>
   ''' Basic Object ImportKopplung ( 153 )
   ''' </summary>
   Public NotInheritable Class ImportKopplung
      Implements ISimpleCloneable(Of ImportKopplung)

      ''' <summary>
      ''' Each coupling gets its own new echtkoord at construction, so default-constructed couplings
      ''' do not share coordinates.
      ''' </summary>
      Private m_tKoord As New echtkoord
      Private m_iElem As Short
      ''' <summary>
      ''' The two neighbour element numbers are plain Short values. Nothing here checks that they
      ''' differ from each other or from iElem.
      ''' </summary>
      Private m_iElemLO As Short
      Private m_iElemRU As Short
      Private m_iVon As Short
      Private m_iBis As Short
      Private m_sKurs As String = String.Empty
      Private m_sSystem As String = String.Empty

      ''' <summary>
      ''' Knotenkoordinaten
      ''' </summary>
      Public Property tKoord() As echtkoord
         Get
            Return m_tKoord
         End Get
         Set(ByVal value As echtkoord)
            ' The caller's instance is kept, not copied, so later changes to it show up in this
            ' coupling.
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_tKoord = value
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
      ''' Element links - oben
      ''' </summary>
      Public Property iElemLO() As Short
         Get
            Return m_iElemLO
         End Get
         Set(ByVal value As Short)
            m_iElemLO = value
         End Set
      End Property

      ''' <summary>
      ''' Element rechts - unten
      ''' </summary>
      Public Property iElemRU() As Short
         Get
            Return m_iElemRU
         End Get
         Set(ByVal value As Short)
            m_iElemRU = value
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
      ''' Kopplungsrichtung ![+oder-]![R(echts) oder L(inks)]![U(nten) oder O(ben)]
      ''' </summary>
      Public Property sKurs() As String
         Get
            Return m_sKurs
         End Get
         Set(ByVal value As String)
            ' The summary describes a sign, left or right, and bottom or top pattern for the
            ' direction, but only Nothing is rejected. Text in any other format is stored
            ' unchanged.
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sKurs = value
         End Set
      End Property

      ''' <summary>
      ''' AlSystem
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

      Public Function Clone() As ImportKopplung Implements ISimpleCloneable(Of ImportKopplung).Clone
         ' Uses tKoord.Clone for the coordinates and plain values for everything else, so the new
         ' coupling does not share this one's coordinate object.
         Return New ImportKopplung() With {.tKoord = tKoord.Clone, .iElem = iElem, .iElemLO = iElemLO, .iElemRU = iElemRU, .iVon = iVon, .iBis = iBis, .sKurs = sKurs, .sSystem = sSystem}
      End Function

   End Class
End Namespace
