' Caches one row of four strings describing an additional profile: an element kind, an addition
' kind, a profile and a formula. Each setter rejects Nothing, and the fields start empty. Clone
' copies all four values into a new instance through those setters.
Namespace Types
   ''' <summary>
   ''' cache of table ( 7 )
   ''' </summary>
   Public NotInheritable Class HolzCacheZusProfil
      Implements ISimpleCloneable(Of HolzCacheZusProfil)

      ''' <summary>
      ''' All four fields start as String.Empty. Because the setters reject Nothing, the properties
      ''' can only return empty or set strings.
      ''' </summary>
      Private m_sKz As String = String.Empty
      Private m_sZusArt As String = String.Empty
      Private m_sZusProfil As String = String.Empty
      Private m_sFormel As String = String.Empty

      ''' <summary>
      ''' Element Art
      ''' </summary>
      Public Property sKz() As String
         Get
            Return m_sKz
         End Get
         Set(ByVal value As String)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sKz = value
         End Set
      End Property

      ''' <summary>
      ''' Zusatz Art
      ''' </summary>
      Public Property sZusArt() As String
         Get
            Return m_sZusArt
         End Get
         Set(ByVal value As String)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sZusArt = value
         End Set
      End Property

      ''' <summary>
      ''' Zusatz Profil
      ''' </summary>
      Public Property sZusProfil() As String
         Get
            Return m_sZusProfil
         End Get
         Set(ByVal value As String)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sZusProfil = value
         End Set
      End Property

      ''' <summary>
      ''' Formel
      ''' </summary>
      Public Property sFormel() As String
         Get
            Return m_sFormel
         End Get
         Set(ByVal value As String)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            ' The formula text is stored as given. Nothing here parses or checks it, so an invalid
            ' formula is accepted until some consumer evaluates it.
            m_sFormel = value
         End Set
      End Property

      Public Function Clone() As HolzCacheZusProfil Implements ISimpleCloneable(Of HolzCacheZusProfil).Clone
         ' Strings are immutable, so sharing the same references with the copy is enough to make
         ' the records independent.
         Return New HolzCacheZusProfil() With {.sKz = sKz, .sZusArt = sZusArt, .sZusProfil = sZusProfil, .sFormel = sFormel}
      End Function

   End Class
End Namespace
