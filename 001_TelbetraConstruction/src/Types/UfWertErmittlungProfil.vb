' Holds six plain values describing one profile entry, five Shorts and a Boolean. There is no
' validation, and Clone copies all six through the public setters. Because every field is a value
' type, a clone never shares state with its source.
Namespace Types

   '----------------------------------------------------------------------------------------------------
   ' Description
   '    für Speicherung von Profilen
   ' Notes
   '     soll statisch verwendet werden für PFADB-Wert-Ermittlung.
   '----------------------------------------------------------------------------------------------------
   '  Declarations
   Public NotInheritable Class UfWertErmittlungProfil
      Implements ISimpleCloneable(Of UfWertErmittlungProfil)

      Private m_iWas As Short
      Private m_iIdx As Short
      Private m_iStdPtr As Short
      Private m_iLage As Short
      Private m_iAufbauNr As Short
      ''' <summary>
      ''' Defaults to False in a new instance and changes only through its setter.
      ''' </summary>
      Private m_bGesperrt As Boolean

      Public Property iWas() As Short
         Get
            Return m_iWas
         End Get
         Set(ByVal value As Short)
            m_iWas = value
         End Set
      End Property

      Public Property iIdx() As Short
         Get
            Return m_iIdx
         End Get
         Set(ByVal value As Short)
            m_iIdx = value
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

      Public Property iLage() As Short
         Get
            Return m_iLage
         End Get
         Set(ByVal value As Short)
            m_iLage = value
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

      '   Verstärkung gesperrt ?
      Public Property bGesperrt() As Boolean
         Get
            Return m_bGesperrt
         End Get
         Set(ByVal value As Boolean)
            m_bGesperrt = value
         End Set
      End Property

      ' Interface 'ISimpleCloneable(Of UfWertErmittlungProfil)'
      Public Function Clone() As UfWertErmittlungProfil Implements ISimpleCloneable(Of UfWertErmittlungProfil).Clone
         ' Copies all six fields; a field added to the class must be added here as well, or clones
         ' will carry that field's default value.
         Return New UfWertErmittlungProfil() With {.iWas = Me.iWas, _
                                                                  .iIdx = Me.iIdx, _
                                                                  .iStdPtr = Me.iStdPtr, _
                                                                  .iLage = Me.iLage, _
                                                                  .iAufbauNr = Me.iAufbauNr, _
                                                                  .bGesperrt = Me.bGesperrt}
      End Function
   End Class

End Namespace
