' Caches one system entry: a profile count, a table pointer and the system name. Clone copies the
' three values into a new instance.
Namespace Types
   ''' <summary>
   ''' cache of table ( 8 )
   ''' </summary>
   Public NotInheritable Class HolzCacheZusSystem
      Implements ISimpleCloneable(Of HolzCacheZusSystem)

      Private m_iAnz As Short
      ''' <summary>
      ''' The summary calls this a pointer to a table entry. It is stored as a plain Short with no
      ''' range check, so a value outside the table is accepted here.
      ''' </summary>
      Private m_iPtr As Short
      Private m_sSystem As String = String.Empty

      ''' <summary>
      ''' Anzahl Profile
      ''' </summary>
      Public Property iAnz() As Short
         Get
            Return m_iAnz
         End Get
         Set(ByVal value As Short)
            m_iAnz = value
         End Set
      End Property

      ''' <summary>
      ''' Zeiger auf Tabellen-Eintrag
      ''' </summary>
      Public Property iPtr() As Short
         Get
            Return m_iPtr
         End Get
         Set(ByVal value As Short)
            m_iPtr = value
         End Set
      End Property

      ''' <summary>
      ''' System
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

      Public Function Clone() As HolzCacheZusSystem Implements ISimpleCloneable(Of HolzCacheZusSystem).Clone
         ' All three members are immutable values or strings, so copying them gives a fully
         ' independent record.
         Return New HolzCacheZusSystem() With {.iAnz = iAnz, .iPtr = iPtr, .sSystem = sSystem}
      End Function

   End Class
End Namespace
