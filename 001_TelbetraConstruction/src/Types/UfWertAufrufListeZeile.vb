' Holds three Short values for one list entry and copies them in Clone. There is no validation, so
' any Short value, including 0 and negative numbers, is stored as given.
Namespace Types

   '----------------------------------------------------------------------------------------------------
   ' Description
   '    UFWERTCK.DAT, enthält Pfosten
   '----------------------------------------------------------------------------------------------------
   '  Declarations
   Public NotInheritable Class UfWertAufrufListeZeile
      Implements ISimpleCloneable(Of UfWertAufrufListeZeile)

      Private m_iWas As Short
      Private m_iStdPtr As Short
      Private m_iAufbauNr As Short

      Public Property iWas() As Short
         Get
            Return m_iWas
         End Get
         Set(ByVal value As Short)
            m_iWas = value
         End Set
      End Property

      Public Property iStdPtr() As Short
         Get
            Return m_iStdPtr
         End Get
         Set(ByVal value As Short)
            m_iStdPtr = value
         End Set
      End Property

      Public Property iAufbauNr() As Short
         Get
            Return m_iAufbauNr
         End Get
         Set(ByVal value As Short)
            m_iAufbauNr = value
         End Set
      End Property

      ' Interface 'ISimpleCloneable(Of UfWertAufrufListeZeile)'
      Public Function Clone() As UfWertAufrufListeZeile Implements ISimpleCloneable(Of UfWertAufrufListeZeile).Clone
         ' All three fields are Shorts, so the copy is independent of this instance.
         Return New UfWertAufrufListeZeile() With {.iWas = Me.iWas, _
                                                                  .iStdPtr = Me.iStdPtr, _
                                                                  .iAufbauNr = Me.iAufbauNr}
      End Function
   End Class
End Namespace
