' Describes one imported element by its number, system name and three lists of nodes, edges and
' fields. The lists are held as plain strings, not collections. Every string setter rejects
' Nothing, and Clone copies all five members through the setters into a new instance.
Namespace Types
   ''' <summary>
   ''' Basic Object ImportElement ( 150 )
   ''' </summary>
   Public NotInheritable Class ImportElement
      Implements ISimpleCloneable(Of ImportElement)

      Private m_iNr As Short
      Private m_sSystem As String = String.Empty
      ''' <summary>
      ''' The node, edge and field lists start as String.Empty. Their format is not checked or
      ''' parsed here, so any text, including an empty list, is accepted.
      ''' </summary>
      Private m_sKnoten As String = String.Empty
      Private m_sKanten As String = String.Empty
      Private m_sFelder As String = String.Empty

      ''' <summary>
      ''' Elementnummer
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
      ''' Systemname
      ''' </summary>
      Public Property sSystem() As String
         Get
            Return m_sSystem
         End Get
         Set(ByVal value As String)
            ' Nothing is rejected with ArgumentNullException, so an element with no system has to
            ' be given String.Empty.
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sSystem = value
         End Set
      End Property

      ''' <summary>
      ''' Knotenliste
      ''' </summary>
      Public Property sKnoten() As String
         Get
            Return m_sKnoten
         End Get
         Set(ByVal value As String)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sKnoten = value
         End Set
      End Property

      ''' <summary>
      ''' Kantenliste
      ''' </summary>
      Public Property sKanten() As String
         Get
            Return m_sKanten
         End Get
         Set(ByVal value As String)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sKanten = value
         End Set
      End Property

      ''' <summary>
      ''' Liste zugehöriger Felder
      ''' </summary>
      Public Property sFelder() As String
         Get
            Return m_sFelder
         End Get
         Set(ByVal value As String)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sFelder = value
         End Set
      End Property

      Public Function Clone() As ImportElement Implements ISimpleCloneable(Of ImportElement).Clone
         ' The setters are called in the initializer, so the null checks run. They cannot fail,
         ' because the source's strings are never Nothing.
         Return New ImportElement() With {.iNr = iNr, .sSystem = sSystem, .sKnoten = sKnoten, .sKanten = sKanten, .sFelder = sFelder}
      End Function

   End Class
End Namespace
