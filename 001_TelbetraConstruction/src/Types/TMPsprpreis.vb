' Stores one record of a Double price, two Short codes and a description that must not be null.
' Clone copies the four fields into a fresh instance, and since none of them is a mutable
' reference, the copy shares nothing with the source.
Option Explicit On
Option Infer On
Option Strict On

Imports Telbetra.Framework.Util
Namespace Types

   ''' <summary>
   ''' PSK
   ''' </summary>
   Public NotInheritable Class TMPsprpreis
      Implements ISimpleCloneable(Of TMPsprpreis)

      Private m_dPreis As Double
      Private m_iPreisBasis As Short
      Private m_iArt As Short

      Private m_sBez As String = String.Empty

      Public Property dPreis As Double
         Get
            Return m_dPreis
         End Get

         Set(value As Double)
            m_dPreis = value
         End Set
      End Property

      Public Property iPreisBasis As Short
         Get
            Return m_iPreisBasis
         End Get

         Set(value As Short)
            m_iPreisBasis = value
         End Set
      End Property

      Public Property iArt As Short
         Get
            Return m_iArt
         End Get

         Set(value As Short)
            m_iArt = value
         End Set
      End Property

      ''' <exception cref="System.ArgumentNullException">value</exception>
      Public Property sBez As String
         Get
            Return m_sBez
         End Get
         Set(value As String)
            ' Nothing is refused with ArgumentNullException, so the description is never null,
            ' though it may be empty.
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sBez = value
         End Set
      End Property

      Public Function Clone() As TMPsprpreis Implements ISimpleCloneable(Of TMPsprpreis).Clone
         Dim ret As New TMPsprpreis
         ' Assignments go through ret's setters, so the clone obeys the same null rule as the
         ' original.
         With ret
            .dPreis = dPreis
            .iPreisBasis = iPreisBasis
            .iArt = iArt
            .sBez = sBez
         End With

         Return ret
      End Function
   End Class
End Namespace
