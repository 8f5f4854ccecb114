' Stores a field number and a sequence number, and Clone copies both into a new instance. There
' are no checks; any Short is accepted.
Namespace Types
   ''' <summary>
   ''' Basic Object ImportAufdEinlHinzu ( 157 )
   ''' </summary>
   Public NotInheritable Class ImportAufdEinlHinzu
      Implements ISimpleCloneable(Of ImportAufdEinlHinzu)

      Private m_iIdxf As Short
      Private m_iFolge As Short

      ''' <summary>
      ''' Feldnummer
      ''' </summary>
      Public Property iIdxf() As Short
         Get
            Return m_iIdxf
         End Get
         Set(ByVal value As Short)
            m_iIdxf = value
         End Set
      End Property

      ''' <summary>
      ''' Folgenummer
      ''' </summary>
      Public Property iFolge() As Short
         Get
            Return m_iFolge
         End Get
         Set(ByVal value As Short)
            m_iFolge = value
         End Set
      End Property

      Public Function Clone() As ImportAufdEinlHinzu Implements ISimpleCloneable(Of ImportAufdEinlHinzu).Clone
         ' Both members are Short values, so the copy is fully independent of the source.
         Return New ImportAufdEinlHinzu() With {.iIdxf = iIdxf, .iFolge = iFolge}
      End Function

   End Class
End Namespace
