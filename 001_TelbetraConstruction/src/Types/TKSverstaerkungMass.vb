' Holds one Int32, two Int16 and two Byte values as a mutable record with no validation, plus a
' Clone that copies each property. No constructor is declared, so every field starts at zero.
Namespace Types

  Public NotInheritable Class TKSverstaerkungMass
    Implements ISimpleCloneable(Of TKSverstaerkungMass)

#Region "Member"

    ''' <summary>
    ''' Int32 rather than Int16, so this value may exceed 32767.
    ''' </summary>
    Private m_lMass As Int32
    Private m_iAufbauNr As Int16
    Private m_iPtrProf As Int16
    Private m_yLage As Byte
    Private m_yLageKammer As Byte

#End Region

#Region "Properties"

    Property lMass As Int32
      Get
        Return m_lMass
      End Get
      Set(value As Int32)
        m_lMass = value
      End Set
    End Property

    Property iAufbauNr As Int16
      Get
        Return m_iAufbauNr
      End Get
      Set(value As Int16)
        m_iAufbauNr = value
      End Set
    End Property

    Property iPtrProf As Int16
      Get
        Return m_iPtrProf
      End Get
      Set(value As Int16)
        m_iPtrProf = value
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

#End Region

#Region "ISimpleCloneable"

    ''' <summary>
    ''' Every member is a value type, so the memberwise copy shares nothing with the source.
    ''' </summary>
    Public Function Clone() As TKSverstaerkungMass _
      Implements ISimpleCloneable(Of TKSverstaerkungMass).Clone
      Return New TKSverstaerkungMass With
      {
        .lMass = lMass,
        .iAufbauNr = iAufbauNr,
        .iPtrProf = iPtrProf,
        .yLage = yLage,
        .yLageKammer = yLageKammer
      }
    End Function

#End Region

  End Class

End Namespace
