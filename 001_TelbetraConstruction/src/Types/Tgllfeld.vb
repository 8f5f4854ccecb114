' Holds one glass field record of chars, shorts, two flags and an echtkoord click coordinate,
' exposed through plain properties. Clone builds a new instance and copies each field, calling
' echtkoord's own Clone for the coordinate instead of passing the reference on.
Namespace Types
''' <summary>
''' A structure of type Tgllfeld.
''' </summary>
Public NotInheritable Class Tgllfeld
    Implements ISimpleCloneable(Of Tgllfeld)
#Region "Members"
    ''' <summary>
    ''' The sort.
    ''' </summary>
    Private m_sKz As Char
    ''' <summary>
    ''' The glass number.
    ''' </summary>
    Private m_iGlasNr As Short
    ''' <summary>
    ''' The field number.
    ''' </summary>
    Private m_iFeldNr As Short
    Private m_bFib As Boolean
    Private m_bVerbund As Boolean
    Private m_iAnz As Short
    Private m_iPtrSeite As Short
    ''' <summary>
    ''' Starts as a new echtkoord so that tKlick returns an object even before any caller assigns
    ''' one.
    ''' </summary>
    Private m_tKlick As New echtkoord
#End Region

#Region "Properties"
    Public Property sKz() As Char
        Get
            Return m_sKz
        End Get
        Set(value As Char)
            m_sKz = value
        End Set
    End Property

    Public Property iGlasNr() As Short
        Get
            Return m_iGlasNr
        End Get
        Set(value As Short)
            m_iGlasNr = value
        End Set
    End Property

    Public Property iFeldNr() As Short
        Get
            Return m_iFeldNr
        End Get
        Set(value As Short)
            m_iFeldNr = value
        End Set
    End Property

    Public Property bFib() As Boolean
        Get
            Return m_bFib
        End Get
        Set(value As Boolean)
            m_bFib = value
        End Set
    End Property

    Public Property bVerbund() As Boolean
        Get
            Return m_bVerbund
        End Get
        Set(value As Boolean)
            m_bVerbund = value
        End Set
    End Property

    Public Property iAnz() As Short
        Get
            Return m_iAnz
        End Get
        Set(value As Short)
            m_iAnz = value
        End Set
    End Property

    Public Property iPtrSeite() As Short
        Get
            Return m_iPtrSeite
        End Get
        Set(value As Short)
            m_iPtrSeite = value
        End Set
    End Property

    Public Property tKlick() As echtkoord
        Get
            Return m_tKlick
        End Get
        Set(value As echtkoord)
            ' Refusing Nothing keeps m_tKlick non-null at all times, which Clone depends on when
            ' it calls tKlick.Clone() without a check.
            If (value Is Nothing) Then Throw New ArgumentNullException("value")
            m_tKlick = value
        End Set
    End Property
#End Region

#Region "Methods (Public)"
    Public Function Clone() As Tgllfeld Implements ISimpleCloneable(Of Tgllfeld).Clone
        Dim ret As New Tgllfeld
        ' ----------------------------------------------------------------
        ' Code.
        ' ----------------------------------------------------------------
        ret.sKz = sKz
        ' Chars, shorts and booleans are value types, so plain assignment already gives the copy
        ' its own values.
        ret.iGlasNr = iGlasNr
        ret.iFeldNr = iFeldNr
        ret.bFib = bFib
        ret.bVerbund = bVerbund
        ret.iAnz = iAnz
        ret.iPtrSeite = iPtrSeite
        ' Clones the coordinate rather than sharing the reference. The copy is stored through the
        ' property setter, so it throws if echtkoord.Clone returns Nothing.
        ret.tKlick = tKlick.Clone()

        Return ret
    End Function
#End Region
End Class
End Namespace
