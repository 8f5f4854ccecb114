' Stores a node number and the number of the divided edge. Clone copies both into a new instance,
' and neither value is range-checked.
Namespace Types
   ''' <summary>
   ''' Basic Object ImportAufdTeilen ( 155 )
   ''' </summary>
   Public NotInheritable Class ImportAufdTeilen
      Implements ISimpleCloneable(Of ImportAufdTeilen)

      Private m_iKnoten As Short
      Private m_iKante As Short

      ''' <summary>
      ''' Knotennummer
      ''' </summary>
      Public Property iKnoten() As Short
         Get
            Return m_iKnoten
         End Get
         Set(ByVal value As Short)
            m_iKnoten = value
         End Set
      End Property

      ''' <summary>
      ''' geteilte Kante
      ''' </summary>
      Public Property iKante() As Short
         Get
            Return m_iKante
         End Get
         Set(ByVal value As Short)
            m_iKante = value
         End Set
      End Property

      Public Function Clone() As ImportAufdTeilen Implements ISimpleCloneable(Of ImportAufdTeilen).Clone
         ' Only value types are copied, so source and copy share nothing.
         Return New ImportAufdTeilen() With {.iKnoten = iKnoten, .iKante = iKante}
      End Function

   End Class
End Namespace
