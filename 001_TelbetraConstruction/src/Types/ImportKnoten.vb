' Stores one imported node: its number, the element it belongs to, and its X and Y coordinates as
' Single. Clone copies all four values into a new instance, and nothing is range-checked.
Namespace Types
   ''' <summary>
   ''' Basic Object ImportKnoten ( 151 )
   ''' </summary>
   Public NotInheritable Class ImportKnoten
      Implements ISimpleCloneable(Of ImportKnoten)

      Private m_iNr As Short
      Private m_iElem As Short
      ''' <summary>
      ''' Single precision keeps about seven significant digits. For example, 12345.678 can be
      ''' stored as 12345.68, so coordinates compared for equality may differ slightly.
      ''' </summary>
      Private m_eX As Single
      Private m_eY As Single

      ''' <summary>
      ''' Knotennummer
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
      ''' X Koordinate
      ''' </summary>
      Public Property eX() As Single
         Get
            Return m_eX
         End Get
         Set(ByVal value As Single)
            m_eX = value
         End Set
      End Property

      ''' <summary>
      ''' Y Koordinate
      ''' </summary>
      Public Property eY() As Single
         Get
            Return m_eY
         End Get
         Set(ByVal value As Single)
            m_eY = value
         End Set
      End Property

      Public Function Clone() As ImportKnoten Implements ISimpleCloneable(Of ImportKnoten).Clone
         ' Only value types are copied, so source and copy share nothing.
         Return New ImportKnoten() With {.iNr = iNr, .iElem = iElem, .eX = eX, .eY = eY}
      End Function

   End Class
End Namespace
