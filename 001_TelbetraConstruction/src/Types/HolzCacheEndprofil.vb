' Caches one end-profile record: two integer codes, a two-slot Boolean array, a three-slot string
' array and two strings. The constructor fills the arrays with False and String.Empty through
' Utility.Initialize. The array setters copy element values into the existing fixed-size arrays
' and never swap in the caller's array, so the array lengths stay 2 and 3 for the object's
' lifetime. Clone builds a fresh instance and fills each member from this one.
Namespace Types
   ''' <summary>
   ''' Basic Object HolzCacheEndprofil ( 3 )
   ''' </summary>
   Public NotInheritable Class HolzCacheEndprofil
      Implements ISimpleCloneable(Of HolzCacheEndprofil)

      Private m_iWas As Short
      Private m_iKenn As Short
      ''' <summary>
      ''' New Boolean(1) creates indices 0 and 1, so the array has two elements.
      ''' </summary>
      Private m_bWschiene() As Boolean = New Boolean(1) {}
      Private m_sEckVb As String = String.Empty
      ''' <summary>
      ''' New String(2) creates three elements, indices 0 to 2. The elements start as Nothing until
      ''' the constructor initializes them.
      ''' </summary>
      Private m_sParam() As String = New String(2) {}
      Private m_sEndProfil As String = String.Empty

      ''' <summary>
      ''' Was
      ''' </summary>
      Public Property iWas() As Short
         Get
            Return m_iWas
         End Get
         Set(ByVal value As Short)
            m_iWas = value
         End Set
      End Property

      ''' <summary>
      ''' Endprofil-Art
      ''' </summary>
      Public Property iKenn() As Short
         Get
            Return m_iKenn
         End Get
         Set(ByVal value As Short)
            m_iKenn = value
         End Set
      End Property

      ''' <summary>
      ''' geschlossene Wareneinlaufschiene
      ''' </summary>
      Public Property bWschiene() As Boolean()
         Get
            ' The getter returns the internal array itself, so a caller that writes an element
            ' changes this record directly without passing through the setter.
            Return m_bWschiene
         End Get
         Set(ByVal value As Boolean())
            If value Is Nothing Then Throw New ArgumentNullException("value")
            ' Only an array of exactly the same length is accepted. Assigning a three-element
            ' Boolean array here throws ArgumentOutOfRangeException; a two-element one is copied
            ' element by element.
            If m_bWschiene.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(value, m_bWschiene, value.Length)
         End Set
      End Property

      ''' <summary>
      ''' Profil-Endung
      ''' </summary>
      Public Property sParam() As String()
         Get
            Return m_sParam
         End Get
         Set(ByVal value As String())
            If value Is Nothing Then Throw New ArgumentNullException("value")
            If m_sParam.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(value, m_sParam, value.Length)
         End Set
      End Property

      ''' <summary>
      ''' Eckverbinder
      ''' </summary>
      Public Property sEckVb() As String
         Get
            Return m_sEckVb
         End Get
         Set(ByVal value As String)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sEckVb = value
         End Set
      End Property

      ''' <summary>
      ''' Endprofiltyp
      ''' </summary>
      Public Property sEndProfil() As String
         Get
            Return m_sEndProfil
         End Get
         Set(ByVal value As String)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sEndProfil = value
         End Set
      End Property

      ''' <summary>
      ''' The arrays are initialized through the properties right after the field initializers have
      ''' allocated them, so every slot has a defined value before any caller can read it.
      ''' </summary>
      Public Sub New()
         'initialize
         Utility.Initialize(bWschiene, False)
         Utility.Initialize(sParam, String.Empty)
      End Sub

      Public Function Clone() As HolzCacheEndprofil Implements ISimpleCloneable(Of HolzCacheEndprofil).Clone
         Dim cache As New HolzCacheEndprofil
         cache.iWas = Me.iWas
         cache.iKenn = Me.iKenn
         ' This copies into the clone's own array, created by its constructor, so later edits to
         ' either record's flags do not affect the other.
         Array.Copy(Me.m_bWschiene, cache.m_bWschiene, Me.m_bWschiene.Length)
         Utility.Clone(Me.m_sParam, cache.sParam)
         cache.sEckVb = Me.sEckVb
         cache.sEndProfil = Me.sEndProfil
         Return cache
      End Function

   End Class
End Namespace
