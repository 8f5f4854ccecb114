' Holds one Single, one Int16, two Boolean flags, two bytes, a Char and two strings as a mutable
' record with a memberwise Clone. Only the two string setters validate input, throwing
' ArgumentNullException on Nothing; all other properties accept any value of their type. The
' string fields start as String.Empty, and the Char field starts as Chr(0) until assigned.
Namespace Types

  Public NotInheritable Class TKSverstaerkungFormel
    Implements ISimpleCloneable(Of TKSverstaerkungFormel)

#Region "Member"

    Private m_eWert As Single
    Private m_iPtrFormel As Int16
    Private m_bRasterAuswerten As Boolean
    Private m_bZuschnittAbrunden As Boolean
    Private m_yLageKammer As Byte
    Private m_yFormel As Byte
    ''' <summary>
    ''' A single Char rather than a string, defaulting to Chr(0); its setter has no null check
    ''' because Char is a value type.
    ''' </summary>
    Private m_sAnschnitt As Char
    Private m_sVerbKz As String = String.Empty
    Private m_sVstVar As String = String.Empty

#End Region

#Region "Properties"

    Property eWert As Single
      Get
        Return m_eWert
      End Get
      Set(value As Single)
        m_eWert = value
      End Set
    End Property

    Property iPtrFormel As Int16
      Get
        Return m_iPtrFormel
      End Get
      Set(value As Int16)
        m_iPtrFormel = value
      End Set
    End Property

    Property bRasterAuswerten As Boolean
      Get
        Return m_bRasterAuswerten
      End Get
      Set(value As Boolean)
        m_bRasterAuswerten = value
      End Set
    End Property

    Property bZuschnittAbrunden As Boolean
      Get
        Return m_bZuschnittAbrunden
      End Get
      Set(value As Boolean)
        m_bZuschnittAbrunden = value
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

    Property yFormel As Byte
      Get
        Return m_yFormel
      End Get
      Set(value As Byte)
        m_yFormel = value
      End Set
    End Property

    Property sAnschnitt As Char
      Get
        Return m_sAnschnitt
      End Get
      Set(value As Char)
        m_sAnschnitt = value
      End Set
    End Property

    Property sVerbKz As String
      Get
        Return m_sVerbKz
      End Get
      Set(value As String)
        If value Is Nothing Then Throw New ArgumentNullException("value")
        m_sVerbKz = value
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

    Public Function Clone() As TKSverstaerkungFormel _
      Implements ISimpleCloneable(Of TKSverstaerkungFormel).Clone
      ' Copies all nine properties into a new instance through the setters. The Char, Boolean and
      ' numeric values copy by value, and the strings are shared immutable references, so changes
      ' made later to either instance do not reach the other.
      Return New TKSverstaerkungFormel() With
      {
        .eWert = eWert,
        .iPtrFormel = iPtrFormel,
        .bRasterAuswerten = bRasterAuswerten,
        .bZuschnittAbrunden = bZuschnittAbrunden,
        .yLageKammer = yLageKammer,
        .yFormel = yFormel,
        .sAnschnitt = sAnschnitt,
        .sVerbKz = sVerbKz,
        .sVstVar = sVstVar
      }
    End Function

#End Region

  End Class

End Namespace
