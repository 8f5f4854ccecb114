' Caches one mullion strip (Stulpleiste) record: four scalar measurements, two three-element
' Single arrays for width and thickness, and three strings. The constructor sets every array slot
' to 0. The array setters only copy values into those fixed arrays after checking the length, so
' both arrays keep three elements. Clone creates a new record, copies the scalars and strings
' through the properties and copies the arrays element by element into the new record's own
' arrays. As a result, source and copy share no mutable state.
Namespace Types
   ''' <summary>
   ''' Basic Object HolzCacheStulpLeiste ( 4 )
   ''' </summary>
   Public NotInheritable Class HolzCacheStulpLeiste
      Implements ISimpleCloneable(Of HolzCacheStulpLeiste)

      Private m_eZapfenOR As Single
      Private m_eZapfenUL As Single
      Private m_eLageST As Single
      Private m_eZuschnittZugabe As Single
      ''' <summary>
      ''' New Single(2) gives three slots, indices 0 to 2; eDicke below has the same size. The
      ''' setters rely on this length staying fixed.
      ''' </summary>
      Private m_eBreite() As Single = New Single(2) {}
      Private m_eDicke() As Single = New Single(2) {}
      Private m_sProfNr As String = String.Empty
      Private m_sBez As String = String.Empty
      Private m_sSkzNr As String = String.Empty

      ''' <summary>
      ''' Zapfen oberer Riegel
      ''' </summary>
      Public Property eZapfenOR() As Single
         Get
            Return m_eZapfenOR
         End Get
         Set(ByVal value As Single)
            m_eZapfenOR = value
         End Set
      End Property

      ''' <summary>
      ''' Zapfen unterer Riegel
      ''' </summary>
      Public Property eZapfenUL() As Single
         Get
            Return m_eZapfenUL
         End Get
         Set(ByVal value As Single)
            m_eZapfenUL = value
         End Set
      End Property

      ''' <summary>
      ''' Lage Stulpleiste zur Profilmitte
      ''' </summary>
      Public Property eLageST() As Single
         Get
            Return m_eLageST
         End Get
         Set(ByVal value As Single)
            m_eLageST = value
         End Set
      End Property

      ''' <summary>
      ''' Zuschnittzugabe
      ''' </summary>
      Public Property eZuschnittZugabe() As Single
         Get
            Return m_eZuschnittZugabe
         End Get
         Set(ByVal value As Single)
            m_eZuschnittZugabe = value
         End Set
      End Property

      ''' <summary>
      ''' Breite (Längsseite)
      ''' </summary>
      Public Property eBreite() As Single()
         Get
            ' The internal array is returned, not a copy, so writing eBreite(1) = 20 changes this
            ' record immediately and bypasses the setter's checks.
            Return m_eBreite
         End Get
         Set(ByVal value As Single())
            If value Is Nothing Then Throw New ArgumentNullException("value")
            ' The length must match the internal array exactly. For example, a two-element array
            ' throws ArgumentOutOfRangeException, and a three-element array overwrites slots 0 to
            ' 2.
            If m_eBreite.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(value, m_eBreite, value.Length)
         End Set
      End Property

      ''' <summary>
      ''' Dicke (Querseite)
      ''' </summary>
      Public Property eDicke() As Single()
         Get
            Return m_eDicke
         End Get
         Set(ByVal value As Single())
            If value Is Nothing Then Throw New ArgumentNullException("value")
            If m_eDicke.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(value, m_eDicke, value.Length)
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
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sProfNr = value
         End Set
      End Property

      ''' <summary>
      ''' Bezeichung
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
      Public Property sSkzNr() As String
         Get
            Return m_sSkzNr
         End Get
         Set(ByVal value As String)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sSkzNr = value
         End Set
      End Property

      ''' <summary>
      ''' Fills both arrays with zero through Utility.Initialize, using CSng so the fill value has
      ''' the same Single type as the elements.
      ''' </summary>
      Public Sub New()
         'initialize
         Utility.Initialize(eBreite, CSng(0))
         Utility.Initialize(eDicke, CSng(0))
      End Sub

      ''' <summary>
      ''' Every field is copied. The scalars and strings go through the property setters, and the
      ''' arrays are copied into the fresh record's own arrays.
      ''' </summary>
      Public Function Clone() As HolzCacheStulpLeiste Implements ISimpleCloneable(Of HolzCacheStulpLeiste).Clone
         Dim cache As New HolzCacheStulpLeiste
         cache.eZapfenOR = Me.eZapfenOR
         cache.eZapfenUL = Me.eZapfenUL
         cache.eLageST = Me.eLageST
         cache.eZuschnittZugabe = Me.eZuschnittZugabe
         ' Array.Copy into the clone's existing arrays, rather than assigning this record's array,
         ' keeps the two records independent. Single is a value type, so copying the elements
         ' fully separates them.
         Array.Copy(Me.eBreite, cache.eBreite, Me.eBreite.Length)
         Array.Copy(Me.eDicke, cache.eDicke, Me.eDicke.Length)
         cache.sProfNr = Me.sProfNr
         cache.sBez = Me.sBez
         cache.sSkzNr = Me.sSkzNr
         Return cache
      End Function

   End Class
End Namespace
