Namespace Types
''' <summary>
''' Holds only Char, Short and Boolean members, so a new instance starts with each at its default:
''' character zero, 0 and False.
''' </summary>
Public NotInheritable Class Tglasupdate
    Implements ISimpleCloneable(Of Tglasupdate)
#Region "Members"
    ''' <summary>
    ''' The code of the glass.
    ''' </summary>
    Private m_jz As Char
    ''' <summary>
    ''' The sort of the glass.
    ''' </summary>
    Private m_kz As Char
    ''' <summary>
    ''' The level of the glass within the tree.
    ''' </summary>
    Private m_ebene As Char
    ''' <summary>
    ''' The rank of the glass.
    ''' </summary>
    Private m_rang As Char
    ''' <summary>
    ''' The number of the glass.
    ''' </summary>
    Private m_gnr As Short
    ''' <summary>
    ''' The prekeling PTR.
    ''' </summary>
    Private m_fuptr As Short
    ''' <summary>
    ''' The deliver type.
    ''' </summary>
    Private m_iLieferArt As Short
    ''' <summary>
    ''' The delivery type glass is part of.
    ''' </summary>
    Private m_iLieferArtGll As Short
    ''' <summary>
    ''' Specifies if the glass has a fill.
    ''' </summary>
    Private m_bHatTuerFuellung As Boolean
    ''' <summary>
    ''' The number of samples to cut.
    ''' </summary>
    Private m_iSkizzen As Short
#End Region

#Region "Constructors"
    Public Sub New()
        MyBase.New()
    End Sub
#End Region

#Region "Properties"
    Public Property jz() As Char
        Get
            Return m_jz
        End Get
        Set(value As Char)
            m_jz = value
        End Set
    End Property

    Public Property kz() As Char
        Get
            Return m_kz
        End Get
        Set(value As Char)
            m_kz = value
        End Set
    End Property

    Public Property ebene() As Char
        Get
            Return m_ebene
        End Get
        Set(value As Char)
            m_ebene = value
        End Set
    End Property

    Public Property rang() As Char
        Get
            Return m_rang
        End Get
        Set(value As Char)
            m_rang = value
        End Set
    End Property

    Public Property gnr() As Short
        Get
            Return m_gnr
        End Get
        Set(value As Short)
            m_gnr = value
        End Set
    End Property

    Public Property fuptr() As Short
        Get
            Return m_fuptr
        End Get
        Set(value As Short)
            m_fuptr = value
        End Set
    End Property

    Public Property iLieferArt() As Short
        Get
            Return m_iLieferArt
        End Get
        Set(value As Short)
            m_iLieferArt = value
        End Set
    End Property

    Public Property iLieferArtGll() As Short
        Get
            Return m_iLieferArtGll
        End Get
        Set(value As Short)
            m_iLieferArtGll = value
        End Set
    End Property

    Public Property bHatTuerFuellung() As Boolean
        Get
            Return m_bHatTuerFuellung
        End Get
        Set(value As Boolean)
            m_bHatTuerFuellung = value
        End Set
    End Property

    Public Property iSkizzen() As Short
        Get
            Return m_iSkizzen
        End Get
        Set(value As Short)
            m_iSkizzen = value
        End Set
    End Property
#End Region

#Region "Methods (Public)"
    Public Function Clone() As Tglasupdate Implements ISimpleCloneable(Of Tglasupdate).Clone
        ' Every member is a value type, so copying each one already gives a full deep copy. A
        ' member added to the class must also be added here, or the copy keeps its default.
        Dim ret As New Tglasupdate
        ' ----------------------------------------------------------------
        ' Code.
        ' ----------------------------------------------------------------
        ret.jz = jz
        ret.kz = kz
        ret.ebene = ebene
        ret.rang = rang
        ret.gnr = gnr
        ret.fuptr = fuptr
        ret.iLieferArt = iLieferArt
        ret.iLieferArtGll = iLieferArtGll
        ret.bHatTuerFuellung = bHatTuerFuellung
        ret.iSkizzen = iSkizzen

        Return ret
    End Function
#End Region
End Class
End Namespace
