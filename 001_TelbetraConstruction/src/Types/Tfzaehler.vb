Namespace Types
    ''' <summary>
    ''' Counters for sash data. All ten fields are Short and start at 0. There is no validation, so
    ''' negative values are stored as given.
    ''' </summary>
    Public NotInheritable Class Tfzaehler
        Implements ISimpleCloneable(Of Tfzaehler)

#Region "Private Data"
        'Anzahl Flügelprofile
        Private m_fzprof As Short
        'Anzahl Flügelaufsatz-Beschläge
        Private m_feldsupd As Short
        '20100329 Babel 9101: iBldfelds und iBldfeldsteil
        Private m_iBldfelds As Short
        ''' <summary>
        ''' Like every field here, this one is read and written only through its same-named property
        ''' and is copied by Clone.
        ''' </summary>
        Private m_iBldfeldsteil As Short
        'Anzahl Flügelseiten
        Private m_fseite As Short
        'Anzahl Einlagen
        Private m_einl As Short
        ''' <summary>
        ''' This field and the three after it have no note of their own; each is stored and copied
        ''' exactly like m_einl, as a plain Short that starts at 0.
        ''' </summary>
        Private m_einlf As Short
        Private m_einlgehr As Short
        Private m_iEinlZus As Short
        Private m_iSprmEinl As Short
#End Region

#Region "Public Properties"

#Region "fzprof"
        ''' <summary>
        ''' Each property below passes straight through to its backing field, with no clamping and
        ''' no events, so reading right after writing returns the value just written.
        ''' </summary>
        Public Property fzprof() As Short
            Get
                Return m_fzprof
            End Get
            Set(ByVal value As Short)
                ' The value is limited to the Short range of -32768 to 32767, so a caller that
                ' holds a count as an Integer has to narrow it before assigning it here.
                m_fzprof = value
            End Set
        End Property
#End Region

#Region "feldsupd"
        Public Property feldsupd() As Short
            Get
                Return m_feldsupd
            End Get
            Set(ByVal value As Short)
                m_feldsupd = value
            End Set
        End Property
#End Region

#Region "iBldfelds"
        Public Property iBldfelds() As Short
            Get
                Return m_iBldfelds
            End Get
            Set(ByVal value As Short)
                m_iBldfelds = value
            End Set
        End Property
#End Region

#Region "iBldfeldsteil"
        Public Property iBldfeldsteil() As Short
            Get
                Return m_iBldfeldsteil
            End Get
            Set(ByVal value As Short)
                m_iBldfeldsteil = value
            End Set
        End Property
#End Region

#Region "fseite"
        Public Property fseite() As Short
            Get
                Return m_fseite
            End Get
            Set(ByVal value As Short)
                m_fseite = value
            End Set
        End Property
#End Region

#Region "einl"
        ''' <summary>
        ''' einl and the four properties after it share no logic, so setting one never changes
        ''' another.
        ''' </summary>
        Public Property einl() As Short
            Get
                Return m_einl
            End Get
            Set(ByVal value As Short)
                m_einl = value
            End Set
        End Property
#End Region

#Region "einlf"
        Public Property einlf() As Short
            Get
                Return m_einlf
            End Get
            Set(ByVal value As Short)
                m_einlf = value
            End Set
        End Property
#End Region

#Region "einlgehr"
        Public Property einlgehr() As Short
            Get
                Return m_einlgehr
            End Get
            Set(ByVal value As Short)
                m_einlgehr = value
            End Set
        End Property
#End Region

#Region "iEinlZus"
        Public Property iEinlZus() As Short
            Get
                Return m_iEinlZus
            End Get
            Set(ByVal value As Short)
                m_iEinlZus = value
            End Set
        End Property
#End Region

#Region "iSprmEinl"
        ''' <summary>
        ''' Clone lists the counters in the same order as the fields, ending with this one, so a
        ''' missing entry can be found by comparing the two lists side by side.
        ''' </summary>
        Public Property iSprmEinl() As Short
            Get
                Return m_iSprmEinl
            End Get
            Set(ByVal value As Short)
                m_iSprmEinl = value
            End Set
        End Property
#End Region

#End Region

#Region "Class Methods"
        ''' <summary>
        ''' Every field is a Short, so the initializer yields a fully independent copy. A counter
        ''' added to the class must be added here too, otherwise the copy starts it at 0.
        ''' </summary>
        Public Overloads Function Clone() As Tfzaehler Implements ISimpleCloneable(Of Tfzaehler).Clone
            ' The initializer assigns through the public setters rather than the fields, so any
            ' check later put into a setter would also run while cloning. For example, cloning a
            ' counter with einl 2 and then setting the copy's einl to 5 leaves the original at 2.
            Return New Tfzaehler _
            With _
            { _
                .fzprof = Me.fzprof, _
                .feldsupd = Me.feldsupd, _
                .iBldfelds = Me.iBldfelds, _
                .iBldfeldsteil = Me.iBldfeldsteil, _
                .fseite = Me.fseite, _
                .einl = Me.einl, _
                .einlf = Me.einlf, _
                .einlgehr = Me.einlgehr, _
                .iEinlZus = Me.iEinlZus, _
                .iSprmEinl = Me.iSprmEinl _
            }
        End Function
#End Region

    End Class
End Namespace
