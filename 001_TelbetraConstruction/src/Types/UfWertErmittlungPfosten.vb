' Holds a left and a right Short index and copies both in Clone. No check ties the two together,
' so any pair, including iIdxL greater than iIdxR, is stored as given.
Namespace Types

   '----------------------------------------------------------------------------------------------------
   ' Description
   '    Speicherbereich für Pfosten
   '----------------------------------------------------------------------------------------------------
   '  Declarations
   Public NotInheritable Class UfWertErmittlungPfosten
      Implements ISimpleCloneable(Of UfWertErmittlungPfosten)

      Private m_iIdxL As Short
      Private m_iIdxR As Short

      Public Property iIdxL() As Short
         Get
            Return m_iIdxL
         End Get
         Set(ByVal value As Short)
            m_iIdxL = value
         End Set
      End Property


      Public Property iIdxR() As Short
         Get
            Return m_iIdxR
         End Get
         Set(ByVal value As Short)
            m_iIdxR = value
         End Set
      End Property

      ' Interface 'ISimpleCloneable(Of UfWertErmittlungPfosten)'
      Public Function Clone() As UfWertErmittlungPfosten Implements ISimpleCloneable(Of UfWertErmittlungPfosten).Clone
         ' Both values are Shorts, so the copy is independent of this instance.
         Return New UfWertErmittlungPfosten() With {.iIdxL = Me.iIdxL, _
                                                                  .iIdxR = Me.iIdxR}
      End Function
   End Class
End Namespace
