' Stores one Int16, one Boolean and five strings as a mutable record with a memberwise Clone.
' Every string property starts as String.Empty and its setter throws ArgumentNullException on
' Nothing, so an instance never holds a null string. The Int16 and Boolean fields start at their
' defaults, zero and False. Values are accepted as given, with no range or content checks.
Namespace Types

  Public NotInheritable Class TKSverstBeschlagFlg
    Implements ISimpleCloneable(Of TKSverstBeschlagFlg)

#Region "Member"

    Private m_iFlgArt As Int16
    Private m_sSystem As String = String.Empty
    Private m_sHersteller As String = String.Empty
    Private m_sBeschlagsArt As String = String.Empty
    ''' <summary>
    ''' Defaults to False until set; Clone carries the current value over unchanged.
    ''' </summary>
    Private m_bVerstBesMitFlgGrDia As Boolean
    Private m_sTabName As String = String.Empty
    Private m_sVstVar As String = String.Empty

#End Region

#Region "Properties"

    Property iFlgArt As Int16
      Get
        Return m_iFlgArt
      End Get
      Set(value As Int16)
        m_iFlgArt = value
      End Set
    End Property

    Property sSystem As String
      Get
        Return m_sSystem
      End Get
      Set(value As String)
        ' Rejecting Nothing here keeps the non-null rule that the String.Empty initializer sets
        ' up; the same check guards every string setter in this class, while an empty string is
        ' still accepted.
        If value Is Nothing Then Throw New ArgumentNullException("value")
        m_sSystem = value
      End Set
    End Property

    Property sHersteller As String
      Get
        Return m_sHersteller
      End Get
      Set(value As String)
        If value Is Nothing Then Throw New ArgumentNullException("value")
        m_sHersteller = value
      End Set
    End Property

    Property sBeschlagsArt As String
      Get
        Return m_sBeschlagsArt
      End Get
      Set(value As String)
        If value Is Nothing Then Throw New ArgumentNullException("value")
        m_sBeschlagsArt = value
      End Set
    End Property

    Property bVerstBesMitFlgGrDia As Boolean
      Get
        Return m_bVerstBesMitFlgGrDia
      End Get
      Set(value As Boolean)
        m_bVerstBesMitFlgGrDia = value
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
    ''' Copies all seven properties into a fresh instance through its setters; because the source
    ''' strings are never Nothing, none of those setters can throw during the copy.
    ''' </summary>
    Public Function Clone() As TKSverstBeschlagFlg Implements ISimpleCloneable(Of TKSverstBeschlagFlg).Clone
      Return New TKSverstBeschlagFlg() With
      {
        .iFlgArt = iFlgArt,
        .sSystem = sSystem,
        .sHersteller = sHersteller,
        .sBeschlagsArt = sBeschlagsArt,
        .bVerstBesMitFlgGrDia = bVerstBesMitFlgGrDia,
        .sTabName = sTabName,
        .sVstVar = sVstVar
      }
    End Function

#End Region

  End Class

End Namespace
