' Holds one record of a flag, Short and Byte codes, two Single measures and four strings, and can
' copy itself through Clone. The four string fields start as String.Empty and their setters reject
' Nothing, so each string property returns a non-null value from construction on. The remaining
' members are plain pass-through properties that default to False or zero.
Imports Telbetra.Framework

Namespace Types
  Public NotInheritable Class TZusatzZumProfil
    Implements ISimpleCloneable(Of TZusatzZumProfil)

    Private m_bBelegt As Boolean
    Private m_iStdPtr As Short
    Private m_iLieferArt As Short
    Private m_iOperator As Short
    Private m_yWinkel As Byte
    Private m_yLage As Byte
    Private m_eBreite As Single
    Private m_eStaerke As Single
    Private m_sFormel As String
    Private m_sOnline As String
    Private m_sEigenKey As String
    Private m_sEigenWert As String

    ''' <summary>
    ''' Without these assignments the string fields would start as Nothing, which is the only value
    ''' the setters otherwise keep out.
    ''' </summary>
    Public Sub New()
      m_sFormel = String.Empty
      m_sOnline = String.Empty
      m_sEigenKey = String.Empty
      m_sEigenWert = String.Empty
    End Sub

    Public Property bBelegt() As Boolean
      Get
        Return m_bBelegt
      End Get
      Set(ByVal value As Boolean)
        m_bBelegt = value
      End Set
    End Property

    Public Property iStdPtr() As Short
      Get
        Return m_iStdPtr
      End Get
      Set(ByVal value As Short)
        m_iStdPtr = value
      End Set
    End Property

    Public Property iLieferArt() As Short
      Get
        Return m_iLieferArt
      End Get
      Set(ByVal value As Short)
        m_iLieferArt = value
      End Set
    End Property

    Public Property iOperator() As Short
      Get
        Return m_iOperator
      End Get
      Set(ByVal value As Short)
        m_iOperator = value
      End Set
    End Property

    ''' <summary>
    ''' Stored as Byte, so only values from 0 to 255 can be held here, and the same range applies to
    ''' yLage.
    ''' </summary>
    Public Property yWinkel() As Byte
      Get
        Return m_yWinkel
      End Get
      Set(ByVal value As Byte)
        m_yWinkel = value
      End Set
    End Property

    Public Property yLage() As Byte
      Get
        Return m_yLage
      End Get
      Set(ByVal value As Byte)
        m_yLage = value
      End Set
    End Property

    Public Property eBreite() As Single
      Get
        Return m_eBreite
      End Get
      Set(ByVal value As Single)
        m_eBreite = value
      End Set
    End Property

    Public Property eStaerke() As Single
      Get
        Return m_eStaerke
      End Get
      Set(ByVal value As Single)
        m_eStaerke = value
      End Set
    End Property

    Public Property sFormel() As String
      Get
        Return m_sFormel
      End Get
      Set(ByVal value As String)
        ' Throws ArgumentNullException for Nothing but accepts an empty string. The other three
        ' string setters follow the same rule.
        If (value Is Nothing) Then Throw New ArgumentNullException("value")
        m_sFormel = value
      End Set
    End Property

    Public Property sOnline() As String
      Get
        Return m_sOnline
      End Get
      Set(ByVal value As String)
        If (value Is Nothing) Then Throw New ArgumentNullException("value")
        m_sOnline = value
      End Set
    End Property

    Public Property sEigenKey() As String
      Get
        Return m_sEigenKey
      End Get
      Set(ByVal value As String)
        If (value Is Nothing) Then Throw New ArgumentNullException("value")
        m_sEigenKey = value
      End Set
    End Property

    Public Property sEigenWert() As String
      Get
        Return m_sEigenWert
      End Get
      Set(ByVal value As String)
        If (value Is Nothing) Then Throw New ArgumentNullException("value")
        m_sEigenWert = value
      End Set
    End Property

    Public Function Clone() As TZusatzZumProfil Implements ISimpleCloneable(Of TZusatzZumProfil).Clone
      ' The object initializer goes through the public setters, so the null checks run again. They
      ' pass because the source strings are never Nothing. Strings are immutable in .NET, so the
      ' copy and the original can share the same string instances without one seeing changes made
      ' to the other.
      Return New TZusatzZumProfil() With {.bBelegt = bBelegt, _
                                          .iStdPtr = iStdPtr, _
                                          .iLieferArt = iLieferArt, _
                                          .iOperator = iOperator, _
                                          .yWinkel = yWinkel, _
                                          .yLage = yLage, _
                                          .eBreite = eBreite, _
                                          .eStaerke = eStaerke, _
                                          .sFormel = sFormel, _
                                          .sOnline = sOnline, _
                                          .sEigenKey = sEigenKey, _
                                          .sEigenWert = sEigenWert}
    End Function

  End Class
End Namespace
