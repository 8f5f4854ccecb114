' Holds a time value, a Short slot number and a formula string. Clone copies all three into a new
' instance. Unlike the other records, its string setter turns Nothing into a single space instead
' of throwing.
Option Explicit On
Option Infer On
Option Strict On

Imports Telbetra.Framework.Util
Namespace Types

   ''' <summary>
   ''' beinhaltet Zeitenfunktionen, eine Formel
   ''' 
   ''' Kalulationsformeln
   ''' </summary>
   Public NotInheritable Class TMPzeiten
      Implements ISimpleCloneable(Of TMPzeiten)

      Private m_eZeit As Single
      Private m_iPlatz As Short
      Private m_sFormel As String = String.Empty

      Public Property eZeit As Single
         Get
            Return m_eZeit
         End Get

         Set(value As Single)
            m_eZeit = value
         End Set
      End Property

      Public Property iPlatz As Short
         Get
            Return m_iPlatz
         End Get

         Set(value As Short)
            m_iPlatz = value
         End Set
      End Property

      Public Property sFormel As String
         Get
            Return m_sFormel
         End Get
         Set(value As String)
            ' A null formula is stored as " " rather than rejected, so the getter never returns
            ' Nothing. A formula that was never set is still String.Empty, which differs from " ".
            If value Is Nothing Then value = " "
            m_sFormel = value
         End Set
      End Property

      Public Function Clone() As TMPzeiten Implements ISimpleCloneable(Of TMPzeiten).Clone
         Dim ret As New TMPzeiten
         With ret
            .eZeit = eZeit
            .iPlatz = iPlatz
            ' Cloning passes through the setter, but the source's formula is never Nothing, so it
            ' is copied unchanged.
            .sFormel = sFormel
         End With

         Return ret
      End Function
   End Class
End Namespace
