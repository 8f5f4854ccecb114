' Stores one price group: two Double prices, a Single value, a Short unit code and a short name
' that cannot be null. Clone copies each field into a new instance. All fields are value types or
' an immutable string, so the copy is fully independent of the source.
Option Explicit On
Option Infer On
Option Strict On

Imports Telbetra.Framework.Util
Namespace Types

   ''' <summary>
   ''' PR4
   ''' </summary>
   Public NotInheritable Class TMPpreisgruppe
      Implements ISimpleCloneable(Of TMPpreisgruppe)

      Private m_dPreis As Double
      ''' <summary>
      ''' dMinPreis is stored independently of dPreis, and nothing in this class compares the two.
      ''' </summary>
      Private m_dMinPreis As Double

      Private m_eLfm As Single

      Private m_iEinheit As Short

      Private m_sKbez As String = String.Empty

      Public Property dPreis As Double
         Get
            Return m_dPreis
         End Get

         Set(value As Double)
            m_dPreis = value
         End Set
      End Property

      Public Property dMinPreis As Double
         Get
            Return m_dMinPreis
         End Get

         Set(value As Double)
            m_dMinPreis = value
         End Set
      End Property

      Public Property eLfm As Single
         Get
            Return m_eLfm
         End Get

         Set(value As Single)
            m_eLfm = value
         End Set
      End Property

      Public Property iEinheit As Short
         Get
            Return m_iEinheit
         End Get

         Set(value As Short)
            m_iEinheit = value
         End Set
      End Property

      ''' <exception cref="System.ArgumentNullException">value</exception>
      Public Property sKbez As String
         Get
            Return m_sKbez
         End Get
         Set(value As String)
            ' Only Nothing is refused, so the short name is never null, though it may be empty.
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sKbez = value
         End Set
      End Property

      Public Function Clone() As TMPpreisgruppe Implements ISimpleCloneable(Of TMPpreisgruppe).Clone
         Dim ret As New TMPpreisgruppe
         ' The With block assigns through ret's setters, so the null check on sKbez also runs
         ' during cloning.
         With ret
            .dPreis = dPreis
            .dMinPreis = dMinPreis
            .eLfm = eLfm
            .iEinheit = iEinheit
            .sKbez = sKbez
         End With

         Return ret
      End Function
   End Class
End Namespace
