' Holds a short name and a description, both strings that cannot be null. Clone copies them into a
' new instance, and since strings are immutable, the copy is independent.
Option Explicit On
Option Infer On
Option Strict On

Imports Telbetra.Framework.Util

Namespace Types

   ''' <summary>
   ''' Preisfindung
   ''' </summary>
   Public NotInheritable Class Tpreisfindungscontainer
      Implements ISimpleCloneable(Of Tpreisfindungscontainer)

      Private m_sKbez As String = String.Empty
      Private m_sBez As String = String.Empty

      ''' <exception cref="System.ArgumentNullException">value</exception>
      Public Property sKbez As String
         Get
            Return m_sKbez
         End Get
         Set(value As String)
            ' Setting Nothing throws ArgumentNullException, so both strings start empty and never
            ' become null.
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sKbez = value
         End Set
      End Property

      ''' <exception cref="System.ArgumentNullException">value</exception>
      Public Property sBez As String
         Get
            Return m_sBez
         End Get
         Set(value As String)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sBez = value
         End Set
      End Property

      Public Function Clone() As Tpreisfindungscontainer Implements ISimpleCloneable(Of Tpreisfindungscontainer).Clone
         Dim ret As New Tpreisfindungscontainer
         ' The copy uses ret's setters, so the clone obeys the same null rule as the original.
         With ret
            .sKbez = sKbez
            .sBez = sBez
         End With

         Return ret
      End Function
   End Class
End Namespace
