' Holds a mutable record of three Int16 values, a Boolean, three Single values and a string, with
' a memberwise Clone. Only sBez is validated: its setter throws ArgumentNullException on Nothing,
' and it starts as String.Empty. The numeric fields start at zero and bAktiv starts at False.
Namespace Types

  Public NotInheritable Class TKSverstaerkungsaufbau
    Implements ISimpleCloneable(Of TKSverstaerkungsaufbau)

#Region "Member"

    Private m_iNr As Int16
    ''' <summary>
    ''' Starts False; Clone carries the current value to the copy.
    ''' </summary>
    Private m_bAktiv As Boolean
    Private m_eIx As Single
    Private m_eIy As Single
    Private m_eGewicht As Single
    Private m_iPptr As Int16
    Private m_iPanz As Int16
    Private m_sBez As String = String.Empty

#End Region

#Region "Properties"

    Property iNr As Int16
      Get
        Return m_iNr
      End Get
      Set(value As Int16)
        m_iNr = value
      End Set
    End Property

    Property bAktiv As Boolean
      Get
        Return m_bAktiv
      End Get
      Set(value As Boolean)
        m_bAktiv = value
      End Set
    End Property

    Property eIx As Single
      Get
        Return m_eIx
      End Get
      Set(value As Single)
        m_eIx = value
      End Set
    End Property

    Property eIy As Single
      Get
        Return m_eIy
      End Get
      Set(value As Single)
        m_eIy = value
      End Set
    End Property

    Property eGewicht As Single
      Get
        Return m_eGewicht
      End Get
      Set(value As Single)
        m_eGewicht = value
      End Set
    End Property

    Property iPptr As Int16
      Get
        Return m_iPptr
      End Get
      Set(value As Int16)
        m_iPptr = value
      End Set
    End Property

    Property iPanz As Int16
      Get
        Return m_iPanz
      End Get
      Set(value As Int16)
        m_iPanz = value
      End Set
    End Property

    Property sBez As String
      Get
        Return m_sBez
      End Get
      Set(value As String)
        If value Is Nothing Then Throw New ArgumentNullException("value")
        m_sBez = value
      End Set
    End Property

#End Region

#Region "ISimpleCloneable"

    Public Function Clone() As TKSverstaerkungsaufbau _
      Implements ISimpleCloneable(Of TKSverstaerkungsaufbau).Clone
      ' Assigns each of the eight properties to a fresh instance. All but sBez are value types,
      ' and sBez is shared as an immutable string, so later changes to either instance do not
      ' reach the other.
      Return New TKSverstaerkungsaufbau() With
      {
        .iNr = iNr,
        .bAktiv = bAktiv,
        .eIx = eIx,
        .eIy = eIy,
        .eGewicht = eGewicht,
        .iPptr = iPptr,
        .iPanz = iPanz,
        .sBez = sBez
      }
    End Function

#End Region

  End Class

End Namespace
