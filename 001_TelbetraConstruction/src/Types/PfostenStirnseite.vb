' Holds a coordinate object, Int16, Char and Single scalars and an 11-length fixed string, and can
' make an independent copy of itself.
Imports Telbetra.Construction.Text

Namespace Types

Public NotInheritable Class PfostenStirnseite
  Implements ISimpleCloneable(Of PfostenStirnseite)

  ''' <summary>
  ''' The setter stores the passed echtkoord by reference, so Clone hands it a cloned coordinate to
  ''' keep the two instances apart.
  ''' </summary>
  Private m_tKoord As New echtkoord()
  Property tKoord() As echtkoord
    Get
      Return m_tKoord
    End Get
    Set(ByVal Value As echtkoord)
      If Value Is Nothing Then Throw New ArgumentNullException("value") : Exit Property

      m_tKoord = Value
    End Set
  End Property

  Property iBogPtr() As Int16

  Property iVbBld() As Int16

  Property sTyp() As [Char]

  Property eBreite() As Single

  Property eFalz() As Single

  Property eFalzFormel() As Single

  Property eZakurz() As Single

  Property eZE() As Single

  Private m_sAfalz As New FixedString(11)
  Property sAfalz() As FixedString
    Get
      Return m_sAfalz
    End Get
    Set(ByVal Value As FixedString)
      If Value Is Nothing Then Throw New ArgumentNullException("value") : Exit Property

      ' Builds a new FixedString from the value with the field's current Length, 11 from the
      ' initializer, so the field never references the caller's object.
      m_sAfalz = New FixedString(m_sAfalz.Length, Value)
    End Set
  End Property

#Region "Methods (1)"

  Public Overloads Function Clone() As PfostenStirnseite Implements ISimpleCloneable(Of PfostenStirnseite).Clone
    ' sAfalz is cloned and then rebuilt once more by its setter, while the scalars copy by value.
    Return New PfostenStirnseite() With {.tKoord = Me.tKoord.Clone(), .iBogPtr = Me.iBogPtr, .iVbBld = Me.iVbBld, .sTyp = Me.sTyp, .eBreite = Me.eBreite, .eFalz = Me.eFalz, .eFalzFormel = Me.eFalzFormel, .eZakurz = Me.eZakurz, .eZE = Me.eZE, .sAfalz = Me.sAfalz.Clone()}
  End Function

#End Region

End Class

End Namespace
