' Holds three Int16 values and two strings as a mutable record whose string properties refuse
' Nothing, and produces independent copies through Clone. Callers fill it through the property
' setters, since there is no constructor logic and no required order of assignment.
Namespace Types

  Public NotInheritable Class TKSverstBeschlag
    Implements ISimpleCloneable(Of TKSverstBeschlag)

#Region "Member"

    Private m_iPtr As Int16
    Private m_iAnz As Int16
    Private m_iAusfNr As Int16
    ''' <summary>
    ''' Both string fields start as String.Empty, so the getters return a non-null value even on a
    ''' freshly constructed instance.
    ''' </summary>
    Private m_sTabName As String = String.Empty
    Private m_sVstVar As String = String.Empty

#End Region

#Region "Properties"

    Property iPtr As Int16
      Get
        Return m_iPtr
      End Get
      Set(value As Int16)
        m_iPtr = value
      End Set
    End Property

    Property iAnz As Int16
      Get
        Return m_iAnz
      End Get
      Set(value As Int16)
        m_iAnz = value
      End Set
    End Property

    Property iAusfNr As Int16
      Get
        Return m_iAusfNr
      End Get
      Set(value As Int16)
        m_iAusfNr = value
      End Set
    End Property

    Property sTabName As String
      Get
        Return m_sTabName
      End Get
      Set(value As String)
        If value Is Nothing Then Throw New ArgumentNullException("value")
        m_sTabName = value
      End Set
    End Property

    Property sVstVar As String
      Get
        Return m_sVstVar
      End Get
      Set(value As String)
        If value Is Nothing Then Throw New ArgumentNullException("value")
        m_sVstVar = value
      End Set
    End Property

#End Region

#Region "ISimpleCloneable"

    ''' <summary>
    ''' Creates a new instance and copies every property. The strings are shared rather than
    ''' duplicated, and because .NET strings are immutable, neither instance can alter the other's
    ''' text.
    ''' </summary>
    Public Function Clone() As TKSverstBeschlag Implements ISimpleCloneable(Of TKSverstBeschlag).Clone
      Return New TKSverstBeschlag() With
      {
        .iPtr = iPtr,
        .iAnz = iAnz,
        .iAusfNr = iAusfNr,
        .sTabName = sTabName,
        .sVstVar = sVstVar
      }
    End Function

#End Region

  End Class

End Namespace
