' Holds two Int16 and two Byte values as a mutable record without validation, and copies them in
' Clone. No constructor is declared, so all four fields start at zero.
Namespace Types

  Public NotInheritable Class TKSverstaerkungsaufbauprofil
    Implements ISimpleCloneable(Of TKSverstaerkungsaufbauprofil)

#Region "Member"

    Private m_iPtrAufbau As Int16
    ''' <summary>
    ''' Byte properties take 0 to 255 and Int16 ones take -32768 to 32767, each stored exactly as
    ''' given.
    ''' </summary>
    Private m_yLage As Byte
    Private m_yLageKammer As Byte
    Private m_iPtrV As Int16

#End Region

#Region "Properties"

    Property iPtrAufbau As Int16
      Get
        Return m_iPtrAufbau
      End Get
      Set(value As Int16)
        m_iPtrAufbau = value
      End Set
    End Property

    Property yLage As Byte
      Get
        Return m_yLage
      End Get
      Set(value As Byte)
        m_yLage = value
      End Set
    End Property

    Property yLageKammer As Byte
      Get
        Return m_yLageKammer
      End Get
      Set(value As Byte)
        m_yLageKammer = value
      End Set
    End Property

    Property iPtrV As Int16
      Get
        Return m_iPtrV
      End Get
      Set(value As Int16)
        m_iPtrV = value
      End Set
    End Property

#End Region

#Region "ISimpleCloneable"

    Public Function Clone() As TKSverstaerkungsaufbauprofil _
      Implements ISimpleCloneable(Of TKSverstaerkungsaufbauprofil).Clone
      ' All four members are value types, so one assignment each makes the copy fully independent
      ' of the source.
      Return New TKSverstaerkungsaufbauprofil() With
      {
        .iPtrAufbau = iPtrAufbau,
        .yLage = yLage,
        .yLageKammer = yLageKammer,
        .iPtrV = iPtrV
      }
    End Function

#End Region

  End Class

End Namespace
