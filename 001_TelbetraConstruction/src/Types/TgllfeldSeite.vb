Namespace Types
''' <summary>
''' A structure of type Tgllfeldseite.
''' </summary>
Public NotInheritable Class Tgllfeldseite
    Implements ISimpleCloneable(Of Tgllfeldseite)
#Region "Members"
    ''' <summary>
    ''' The two Char fields start as Chr(0) on a new record and stay so until set; Clone copies them
    ''' by value.
    ''' </summary>
    Private m_sTyp As Char
    Private m_sKurs As Char
    ''' <summary>
    ''' Single field with no range check, so zero, negative or NaN thicknesses are stored as given.
    ''' </summary>
    Private m_eGlasdicke As Single
    Private m_iGlasNr As Short
    ''' <summary>
    ''' The only reference-type member. It is created here and guarded by its setter, so Clone can
    ''' call tKoord.Clone() without a check.
    ''' </summary>
    Private m_tKoord As New echtkoord
    ''' <summary>
    ''' Seven Short fields follow, each a plain value with default 0 and no validation in its
    ''' setter; Clone copies all seven one by one.
    ''' </summary>
    Private m_iWptr As Short
    Private m_iZptr As Short
    Private m_iUrSeite As Short
    Private m_iKennNr As Short
    Private m_iKennNrLSE As Short
    Private m_iPtrProfil As Short
    Private m_iPtr As Short
#End Region

#Region "Properties"
    ''' <summary>
    ''' Like every accessor here except tKoord's setter, this property passes the value straight
    ''' through, so any Char is accepted.
    ''' </summary>
    Public Property sTyp() As Char
        Get
            Return m_sTyp
        End Get
        Set(value As Char)
            m_sTyp = value
        End Set
    End Property

    Public Property sKurs() As Char
        Get
            Return m_sKurs
        End Get
        Set(value As Char)
            m_sKurs = value
        End Set
    End Property

    Public Property eGlasdicke() As Single
        Get
            Return m_eGlasdicke
        End Get
        Set(value As Single)
            m_eGlasdicke = value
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

    Public Property tKoord() As echtkoord
        Get
            ' The getter returns the live instance, so changes made to the returned object show up
            ' in this record; a separate copy needs Clone.
            Return m_tKoord
        End Get
        Set(value As echtkoord)
            ' Stored by reference, so the caller keeps sharing this object with the record.
            If (value Is Nothing) Then Throw New ArgumentNullException("value")
            m_tKoord = value
        End Set
    End Property

    Public Property iWptr() As Short
        Get
            Return m_iWptr
        End Get
        Set(value As Short)
            m_iWptr = value
        End Set
    End Property

    Public Property iZptr() As Short
        Get
            Return m_iZptr
        End Get
        Set(value As Short)
            m_iZptr = value
        End Set
    End Property

    Public Property iUrSeite() As Short
        Get
            Return m_iUrSeite
        End Get
        Set(value As Short)
            m_iUrSeite = value
        End Set
    End Property

    Public Property iKennNr() As Short
        Get
            Return m_iKennNr
        End Get
        Set(value As Short)
            m_iKennNr = value
        End Set
    End Property

    Public Property iKennNrLSE() As Short
        Get
            Return m_iKennNrLSE
        End Get
        Set(value As Short)
            m_iKennNrLSE = value
        End Set
    End Property

    Public Property iPtrProfil() As Short
        Get
            Return m_iPtrProfil
        End Get
        Set(value As Short)
            m_iPtrProfil = value
        End Set
    End Property

    Public Property iPtr() As Short
        Get
            Return m_iPtr
        End Get
        Set(value As Short)
            m_iPtr = value
        End Set
    End Property
#End Region

#Region "Methods (Public)"
    ''' <summary>
    ''' New Tgllfeldseite already creates its own echtkoord, which the assignment below replaces
    ''' with the clone of this record's coordinates.
    ''' </summary>
    Public Function Clone() As Tgllfeldseite Implements ISimpleCloneable(Of Tgllfeldseite).Clone
        ' Value-type members are copied directly, and tKoord is cloned so the copy's coordinates
        ' are independent. A member left out here comes back at its default in the copy.
        Dim ret As New Tgllfeldseite
        ' ----------------------------------------------------------------
        ' Code.
        ' ----------------------------------------------------------------
        ret.sTyp = sTyp
        ret.sKurs = sKurs
        ret.eGlasdicke = eGlasdicke
        ret.iGlasNr = iGlasNr
        ' If echtkoord.Clone returned Nothing, the copy's setter would throw ArgumentNullException
        ' and Clone would fail before any later field is copied.
        ret.tKoord = tKoord.Clone()
        ' The Short copies below cannot fail, because their setters accept any value.
        ret.iWptr = iWptr
        ret.iZptr = iZptr
        ret.iUrSeite = iUrSeite
        ret.iKennNr = iKennNr
        ret.iKennNrLSE = iKennNrLSE
        ret.iPtrProfil = iPtrProfil
        ret.iPtr = iPtr

        ' The original record is only read through its getters, so Clone leaves it unchanged.
        Return ret
    End Function
#End Region
End Class
End Namespace
