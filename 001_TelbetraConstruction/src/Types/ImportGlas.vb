' Describes one imported glazing entry by field number, product, supplier and a list of panes held
' as a string. Clone copies all four members into a new instance, and every string setter refuses
' Nothing.
Namespace Types
   ''' <summary>
   ''' Basic Object ImportGlas ( 158 )
   ''' </summary>
   Public NotInheritable Class ImportGlas
      Implements ISimpleCloneable(Of ImportGlas)

      Private m_iFeld As Short
      Private m_sProdukt As String = String.Empty
      Private m_sLieferant As String = String.Empty
      ''' <summary>
      ''' The summary describes this as a list of panes, but the name matches the side list in
      ''' ImportFeld. The value is stored unparsed either way.
      ''' </summary>
      Private m_sSeiten As String = String.Empty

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
      ''' Produktangabe
      ''' </summary>
      Public Property sProdukt() As String
         Get
            Return m_sProdukt
         End Get
         Set(ByVal value As String)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sProdukt = value
         End Set
      End Property

      ''' <summary>
      ''' Lieferant
      ''' </summary>
      Public Property sLieferant() As String
         Get
            Return m_sLieferant
         End Get
         Set(ByVal value As String)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sLieferant = value
         End Set
      End Property

      ''' <summary>
      ''' Liste der Scheiben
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

      Public Function Clone() As ImportGlas Implements ISimpleCloneable(Of ImportGlas).Clone
         ' Strings are immutable and iFeld is a Short, so the copy shares no mutable state with
         ' the source.
         Return New ImportGlas() With {.iFeld = iFeld, .sLieferant = sLieferant, .sProdukt = sProdukt, .sSeiten = sSeiten}
      End Function

   End Class
End Namespace
