' Stores three Short values and copies them into a new instance on Clone. With no reference-type
' fields, the clone shares nothing with the source.
Option Explicit On
Option Infer On
Option Strict On

Imports Telbetra.Framework.Util
Namespace Types

   ''' <summary>
   ''' ohneAV
   ''' </summary>
   Public NotInheritable Class TohneAV
      Implements ISimpleCloneable(Of TohneAV)

      Private m_iArt As Short
      Private m_iId As Short
      Private m_iWas As Short

      Public Property iArt As Short
         Get
            Return m_iArt
         End Get

         Set(value As Short)
            m_iArt = value
         End Set
      End Property

      Public Property iId As Short
         Get
            Return m_iId
         End Get

         Set(value As Short)
            m_iId = value
         End Set
      End Property

      Public Property iWas As Short
         Get
            Return m_iWas
         End Get

         Set(value As Short)
            m_iWas = value
         End Set
      End Property

      Public Function Clone() As TohneAV Implements ISimpleCloneable(Of TohneAV).Clone
         ' Each Short is copied as given, with no range check, so any value including a negative
         ' one carries over.
         Dim ret As New TohneAV
         With ret
            .iArt = iArt
            .iId = iId
            .iWas = iWas
         End With

         Return ret
      End Function
   End Class
End Namespace
