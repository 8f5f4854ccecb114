Imports Telbetra.Construction.Interop

Namespace Types
''' <summary>
''' A structure of type Tglasseite.
''' </summary>
Public NotInheritable Class Tglasseite
    Implements ISimpleCloneable(Of Tglasseite)
#Region "Members"
    ' Code.
    Private m_kz As Char
    ' Mark whether the Glass Edge is turned in parallel to the outer border.
    Private m_typ As Char
    ' Sort.
    Private m_sKurs As Char
    Private m_urseite As Short

    Private m_tKoord As New echtkoord
    ' Frame Internal Size.
    Private m_tLicht As New echtkoord
    ' Frame External Size.
    Private m_tAbstHaA As New echtkoord
    ' Frame Internal Size minus Kitting Width.
    Private m_tAbstHaI As New echtkoord
    ' Glass Deduction.
    Private m_abzglas As Single
    ' Product Line No.
    Private m_wptr As Short
    ' Glass Edge No.
    Private m_bptr As Short
    ' Outer Border No.
    Private m_iBptrA As Short
    ' Inner Border No.
    Private m_iBptrI As Short
    ' History - Annex Rebate.
    Private m_sAnlFalz As String = String.Empty
#End Region

#Region "Properties"
    ''' <summary>
    ''' Gets or sets the code.
    ''' </summary>
    Public Property kz() As Char
        Get
            Return m_kz
        End Get
        Set(value As Char)
            m_kz = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the type.
    ''' </summary>
    Public Property typ() As Char
        Get
            Return m_typ
        End Get
        Set(value As Char)
            m_typ = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the sort.
    ''' </summary>
    Public Property sKurs() As Char
        Get
            Return m_sKurs
        End Get
        Set(value As Char)
            m_sKurs = value
        End Set
    End Property

    Public Property urseite() As Short
        Get
            Return m_urseite
        End Get
        Set(value As Short)
            m_urseite = value
        End Set
    End Property

    Public Property tKoord() As echtkoord
        Get
            Return m_tKoord
        End Get
        Set(value As echtkoord)
            ' Rejecting Nothing keeps all four coordinate members set, and Clone relies on that
            ' when it calls Clone on each without a check. The object is stored as given, so the
            ' caller shares it with the record.
            If (value Is Nothing) Then Throw New ArgumentNullException("value")
            m_tKoord = value
        End Set
    End Property

    Public Property tLicht() As echtkoord
        Get
            Return m_tLicht
        End Get
        Set(value As echtkoord)
            If (value Is Nothing) Then Throw New ArgumentNullException("value")
            m_tLicht = value
        End Set
    End Property

    Public Property tAbstHaA() As echtkoord
        Get
            Return m_tAbstHaA
        End Get
        Set(value As echtkoord)
            If (value Is Nothing) Then Throw New ArgumentNullException("value")
            m_tAbstHaA = value
        End Set
    End Property

    Public Property tAbstHaI() As echtkoord
        Get
            Return m_tAbstHaI
        End Get
        Set(value As echtkoord)
            If (value Is Nothing) Then Throw New ArgumentNullException("value")
            m_tAbstHaI = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the glass deduction.
    ''' </summary>
    Public Property abzglas() As Single
        Get
            Return m_abzglas
        End Get
        Set(value As Single)
            m_abzglas = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the Product Line No.
    ''' </summary>
    Public Property wptr() As Short
        Get
            Return m_wptr
        End Get
        Set(value As Short)
            m_wptr = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets number of glass edge for a definite glass section.
    ''' </summary>
    Public Property bptr() As Short
        Get
            Return m_bptr
        End Get
        Set(value As Short)
            m_bptr = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the Outer Border value.
    ''' </summary>
    Public Property iBptrA() As Short
        Get
            Return m_iBptrA
        End Get
        Set(value As Short)
            m_iBptrA = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the Inner Border value.
    ''' </summary>
    Public Property iBptrI() As Short
        Get
            Return m_iBptrI
        End Get
        Set(value As Short)
            m_iBptrI = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the History - Annex Rebate.
    ''' </summary>
    Public Property sAnlFalz() As String
        Get
            Return m_sAnlFalz
        End Get
        Set(value As String)
            ' sAnlFalz starts as String.Empty and cannot be set to Nothing, so readers never see
            ' Nothing here.
            If (value Is Nothing) Then Throw New ArgumentNullException("value")
            m_sAnlFalz = value
        End Set
    End Property
#End Region

#Region "Methods (Public)"
    ''' <summary>
    ''' Creates a deep copy of the instance.
    ''' </summary>
    ''' <returns>Deep copy of the instance.</returns>
    Public Function Clone() As Tglasseite Implements ISimpleCloneable(Of Tglasseite).Clone
        ' Members of value type are copied by value. Only the four echtkoord members need their
        ' own Clone.
        Dim ret As New Tglasseite
        ' ----------------------------------------------------------------
        ' Code.
        ' ----------------------------------------------------------------
        ret.kz = kz
        ret.typ = typ
        ret.sKurs = sKurs
        ret.urseite = urseite
        ' The coordinate members are cloned so the copy's geometry can change without affecting
        ' this record.
        ret.tKoord = tKoord.Clone()
        ret.tLicht = tLicht.Clone()
        ret.tAbstHaA = tAbstHaA.Clone()
        ret.tAbstHaI = tAbstHaI.Clone()
        ret.abzglas = abzglas
        ret.wptr = wptr
        ret.bptr = bptr
        ret.iBptrA = iBptrA
        ret.iBptrI = iBptrI
        ' Strings are immutable, so sharing the reference is enough for a deep copy.
        ret.sAnlFalz = sAnlFalz

        Return ret
    End Function
#End Region
End Class
End Namespace
