' Holds a total width, a Short, and three two-element arrays (Single widths, Boolean flags and
' String labels) whose lengths the constructor fixes. The array setters copy elements into the
' existing arrays after a length check. Clone builds a new instance and fills its arrays from this
' one. eGesamtbreite is stored on its own and is not computed from eBreite.
Imports Telbetra.Framework

Namespace Types

   '-------------------------------------------------------------------------------------------------------------
   ' Description
   ' Alle fuer UF- und EG-Wert-Ermittlung benoetigten Daemmzonendaten
   '-------------------------------------------------------------------------------------------------------------
   '  Declarations
   Public NotInheritable Class UfWertDaemmzonendaten
      Implements ISimpleCloneable(Of UfWertDaemmzonendaten)

      Private m_eGesamtbreite As Single
      Private m_eBreite As Single()
      Private m_bNichtOk As Boolean()
      Private m_iVglKennung As Short
      Private m_sKbez As String()

      Public Sub New()
         ' A ReDim bound of 1 gives each array two elements. The String array's elements start as
         ' Nothing, so Utility.Initialize is run with String.Empty over it.
         ReDim m_eBreite(1)
         ReDim m_bNichtOk(1)
         ReDim m_sKbez(1)

         Utility.Initialize(Of Single)(Me.eBreite, 0)
         Utility.Initialize(Of Boolean)(Me.bNichtOk, False)
         Utility.Initialize(Of String)(Me.sKbez, String.Empty)
      End Sub

      Public Property eGesamtbreite() As Single
         Get
            Return m_eGesamtbreite
         End Get
         Set(ByVal Value As Single)
            m_eGesamtbreite = Value
         End Set
      End Property

      Public Property eBreite() As Single()
         Get
            Return m_eBreite
         End Get
         Set(ByVal Value As Single())
            If Value Is Nothing Then Throw New System.ArgumentNullException("value")
            ' Only a two-element array is accepted; any other length throws
            ' ArgumentOutOfRangeException and leaves the stored widths unchanged.
            If Me.m_eBreite.Length <> Value.Length Then Throw New System.ArgumentOutOfRangeException("value")
            System.Array.Copy(Value, Me.m_eBreite, Value.Length)
         End Set
      End Property

      Public Property bNichtOk() As Boolean()
         Get
            Return m_bNichtOk
         End Get
         Set(ByVal Value As Boolean())
            If Value Is Nothing Then Throw New System.ArgumentNullException("value")
            If Me.m_bNichtOk.Length <> Value.Length Then Throw New System.ArgumentOutOfRangeException("value")
            System.Array.Copy(Value, Me.m_bNichtOk, Value.Length)
         End Set
      End Property

      Public Property iVglKennung() As Short
         Get
            Return m_iVglKennung
         End Get
         Set(ByVal Value As Short)
            m_iVglKennung = Value
         End Set
      End Property

      Public Property sKbez() As String()
         Get
            Return m_sKbez
         End Get
         Set(ByVal Value As String())
            If Value Is Nothing Then Throw New System.ArgumentNullException("value")
            If Me.m_sKbez.Length <> Value.Length Then Throw New System.ArgumentOutOfRangeException("value")
            ' Copies the string references; because strings are immutable, the two arrays can
            ' share them without linking the objects.
            System.Array.Copy(Value, Me.m_sKbez, Value.Length)
         End Set
      End Property

      ' Interface 'ISimpleCloneable(Of UfWertDaemmzonendaten)'
      Public Function Clone() As UfWertDaemmzonendaten Implements ISimpleCloneable(Of UfWertDaemmzonendaten).Clone
         Dim result As New UfWertDaemmzonendaten()

         result.eGesamtbreite = Me.eGesamtbreite
         System.Array.Copy(Me.eBreite, result.eBreite, Me.eBreite.Length)
         System.Array.Copy(Me.bNichtOk, result.bNichtOk, Me.bNichtOk.Length)
         result.iVglKennung = Me.iVglKennung
         ' Utility.Clone fills the result's own two-element label array, which the parameterless
         ' constructor has already created.
         Utility.Clone(Me.sKbez, result.sKbez)

         Return result
      End Function
   End Class

End Namespace
