' Describes one imported profile: its width, a fixed-width flag, a sequence number, a kind and an
' identifier string. Clone copies all five into a new instance, and the two string setters refuse
' Nothing.
Namespace Types
   ''' <summary>
   ''' Basic Object ImportProfil ( 156 )
   ''' </summary>
   Public NotInheritable Class ImportProfil
      Implements ISimpleCloneable(Of ImportProfil)

      Private m_eBreite As Single
      ''' <summary>
      ''' Defaults to False, so a new profile's width counts as not fixed until it is set. The flag
      ''' does not stop eBreite from being changed; the setter ignores it.
      ''' </summary>
      Private m_bGesperrt As Boolean
      Private m_iFolgeNr As Short
      Private m_sArt As String = String.Empty
      Private m_sKbez As String = String.Empty

      ''' <summary>
      ''' Profilbreite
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
      ''' Breite ist fix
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
      ''' Profil-Folgenummer
      ''' </summary>
      Public Property iFolgeNr() As Short
         Get
            Return m_iFolgeNr
         End Get
         Set(ByVal value As Short)
            m_iFolgeNr = value
         End Set
      End Property

      ''' <summary>
      ''' Art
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
      ''' Profil-Kennung
      ''' </summary>
      Public Property sKbez() As String
         Get
            Return m_sKbez
         End Get
         Set(ByVal value As String)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sKbez = value
         End Set
      End Property

      Public Function Clone() As ImportProfil Implements ISimpleCloneable(Of ImportProfil).Clone
         ' The member order differs from the declarations, which is harmless because each setter
         ' only writes its own field.
         Return New ImportProfil() With {.eBreite = eBreite, .bGesperrt = bGesperrt, .iFolgeNr = iFolgeNr, .sKbez = sKbez, .sArt = sArt}
      End Function

   End Class
End Namespace
