' Describes one surface finish: two Short values, five Boolean detail flags and two strings that
' must not be null. The flag array is created once and keeps its length. Its getter exposes that
' array, and its setter copies values into it. Clone creates a fresh instance and copies every
' value, so the original and the copy share no mutable state.
Option Explicit On
Option Infer On
Option Strict On

Imports Telbetra.Framework.Util
Namespace Types

   ''' <summary>
   ''' Definiert eine Oberfächenausstattung (Zuordnung zu einer Holzart)
   ''' </summary>
   Public NotInheritable Class TMPoberflaeche
      Implements ISimpleCloneable(Of TMPoberflaeche)

      Private m_iTptr As Short

      Private m_iTanz As Short

      ''' <summary>
      ''' New Boolean(4) holds five flags, indices 0 to 4, and the bDetail setter requires exactly
      ''' five.
      ''' </summary>
      Private m_bDetail As Boolean() = New Boolean(4) {}

      Private m_sKbez As String = String.Empty
      Private m_sBez As String = String.Empty

      Public Sub New()
         Utility.Initialize(bDetail, False)
      End Sub

      Public Property iTptr As Short
         Get
            Return m_iTptr
         End Get

         Set(value As Short)
            m_iTptr = value
         End Set
      End Property

      Public Property iTanz As Short
         Get
            Return m_iTanz
         End Get

         Set(value As Short)
            m_iTanz = value
         End Set
      End Property


      ''' <exception cref="System.ArgumentNullException">value</exception>
      ''' <exception cref="System.ArgumentOutOfRangeException">value</exception>
      Public Property bDetail As Boolean()
         Get
            ' The returned array is the internal one, so setting bDetail(2) = True on it changes
            ' this object directly.
            Return m_bDetail
         End Get
         Set(value As Boolean())
            ' A null or wrong-length array throws before any copying, so the flags stay as they
            ' were.
            If value Is Nothing Then Throw New ArgumentNullException("value")
            If m_bDetail.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(value, m_bDetail, value.Length)
         End Set
      End Property

      ''' <exception cref="System.ArgumentNullException">value</exception>
      Public Property sKbez As String
         Get
            Return m_sKbez
         End Get
         Set(value As String)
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

      Public Function Clone() As TMPoberflaeche Implements ISimpleCloneable(Of TMPoberflaeche).Clone
         Dim ret As New TMPoberflaeche
         ret.iTptr = iTptr
         ret.iTanz = iTanz
         ' ret's flag array comes from its own field initializer, so this copy separates the
         ' clone's flags from the source's.
         Array.Copy(bDetail, ret.bDetail, bDetail.Length)
         ret.sKbez = sKbez
         ret.sBez = sBez

         Return ret
      End Function
   End Class
End Namespace
