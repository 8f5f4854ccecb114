' Holds five parallel two-element arrays, two of Boolean and three of Short, whose lengths are
' fixed when an instance is built. The getters return the arrays themselves, while the setters
' only copy elements into them after a length check, so each array keeps its identity and its size
' for the object's whole life. Clone creates a new instance and copies each array element by
' element into that instance's own arrays.
Imports Telbetra.Framework

Namespace Types

   '----------------------------------------------------------------------------------------------------
   ' Description
   '    Speicherbereich für R/R-Bocks
   '----------------------------------------------------------------------------------------------------
   '  Declarations
   Public NotInheritable Class UfWertErmittlung2PktBock
      Implements ISimpleCloneable(Of UfWertErmittlung2PktBock)

      Private m_bAuswerten As Boolean()
      Private m_bAktiv As Boolean()
      Private m_iFeldNr As Short()
      Private m_iLageSchnitt As Short()
      Private m_iZwNr As Short()

      Public Sub New()
         ' A ReDim bound of 1 gives every array two elements, indexes 0 and 1.
         ReDim m_bAuswerten(1)
         ReDim m_bAktiv(1)
         ReDim m_iFeldNr(1)
         ReDim m_iLageSchnitt(1)
         ReDim m_iZwNr(1)

         ' Utility.Initialize is called with False and 0 through the getters, which return these
         ' same arrays, so the new instance starts with known values in all five arrays.
         Utility.Initialize(Of Boolean)(Me.bAuswerten, False)
         Utility.Initialize(Of Boolean)(Me.bAktiv, False)
         Utility.Initialize(Of Short)(Me.iFeldNr, 0)
         Utility.Initialize(Of Short)(Me.iLageSchnitt, 0)
         Utility.Initialize(Of Short)(Me.iZwNr, 0)
      End Sub

      Public Property bAuswerten() As Boolean()
         Get
            Return m_bAuswerten
         End Get
         Set(ByVal value As Boolean())
            If value Is Nothing Then Throw New System.ArgumentNullException("value")
            ' A length other than two throws ArgumentOutOfRangeException and leaves the stored
            ' array untouched; a three-element array, for example, is refused.
            If Me.m_bAuswerten.Length <> value.Length Then Throw New System.ArgumentOutOfRangeException("value")
            ' Copying instead of assigning keeps the caller's array separate from this object's
            ' array.
            System.Array.Copy(value, Me.m_bAuswerten, value.Length)
         End Set
      End Property

      Public Property bAktiv() As Boolean()
         Get
            Return m_bAktiv
         End Get
         Set(ByVal value As Boolean())
            If value Is Nothing Then Throw New System.ArgumentNullException("value")
            If Me.m_bAktiv.Length <> value.Length Then Throw New System.ArgumentOutOfRangeException("value")
            System.Array.Copy(value, Me.m_bAktiv, value.Length)
         End Set
      End Property

      Public Property iFeldNr() As Short()
         Get
            Return m_iFeldNr
         End Get
         Set(ByVal value As Short())
            If value Is Nothing Then Throw New System.ArgumentNullException("value")
            If Me.m_iFeldNr.Length <> value.Length Then Throw New System.ArgumentOutOfRangeException("value")
            System.Array.Copy(value, Me.m_iFeldNr, value.Length)
         End Set
      End Property


      Public Property iLageSchnitt() As Short()
         Get
            Return m_iLageSchnitt
         End Get
         Set(ByVal value As Short())
            If value Is Nothing Then Throw New System.ArgumentNullException("value")
            If Me.m_iLageSchnitt.Length <> value.Length Then Throw New System.ArgumentOutOfRangeException("value")
            System.Array.Copy(value, Me.m_iLageSchnitt, value.Length)
         End Set
      End Property

      Public Property iZwNr() As Short()
         Get
            Return m_iZwNr
         End Get
         Set(ByVal value As Short())
            If value Is Nothing Then Throw New System.ArgumentNullException("value")
            If Me.m_iZwNr.Length <> value.Length Then Throw New System.ArgumentOutOfRangeException("value")
            System.Array.Copy(value, Me.m_iZwNr, value.Length)
         End Set
      End Property

      ' Interface 'ISimpleCloneable(Of UfWertErmittlung2PktBock)'
      Public Function Clone() As UfWertErmittlung2PktBock Implements ISimpleCloneable(Of UfWertErmittlung2PktBock).Clone
         Dim result As New UfWertErmittlung2PktBock()

         ' Boolean and Short are value types, so these element copies give the clone arrays that
         ' are fully independent of this instance.
         System.Array.Copy(Me.bAuswerten, result.bAuswerten, Me.bAuswerten.Length)
         System.Array.Copy(Me.bAktiv, result.bAktiv, Me.bAktiv.Length)
         System.Array.Copy(Me.iFeldNr, result.iFeldNr, Me.iFeldNr.Length)
         System.Array.Copy(Me.iLageSchnitt, result.iLageSchnitt, Me.iLageSchnitt.Length)
         System.Array.Copy(Me.iZwNr, result.iZwNr, Me.iZwNr.Length)

         Return result
      End Function
   End Class
End Namespace
