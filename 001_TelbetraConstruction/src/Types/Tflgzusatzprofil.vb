' Describes one additional sash profile: a width, level and rank characters, a pointer, delivery
' type, operator, position, angle, two code characters and four strings. Clone copies it. Every
' string field starts as String.Empty and its setter rejects Nothing, so no string member can ever
' become Nothing. Clone relies on this by building the copy with an object initializer that runs
' through the same setters.
Namespace Types
    ''' <summary>
    ''' There is no explicit constructor, so numeric members start at 0 and Char members at ChrW(0)
    ''' until they are set.
    ''' </summary>
    Public NotInheritable Class Tflgzusatzprofil
        Implements ISimpleCloneable(Of Tflgzusatzprofil)

#Region "Private Data"
        'Einbaubreite
        Private m_eBreite As Single
        'Verwende unterhalb der Ebene
        Private m_ebene As Char
        'Verwende oberhalb Rangigkeit
        Private m_rang As Char
        'Pointer auf Zusatzprofildaten in Profilstamm
        Private m_iStdPtr As Short
        'als Stange, Meterware oder Stück geliefert
        Private m_iLieferArt As Short
        'Operatortyp Potenz oder Vielfaches
        Private m_iOperator As Short
        'Lage unten oder oben
        Private m_yLage As Byte
        'Winkel
        Private m_yWinkel As Byte
        'Kennzeichen, wo verwendet
        Private m_sKz As Char
        'Profilart Kunde/Rahmen/Flügel/Zargen
        Private m_sProfArt As Char
        Private m_sOnline As String = String.Empty
        Private m_sFormel As String = String.Empty
        Private m_sEigenKey As String = String.Empty
        Private m_sEigenWert As String = String.Empty
#End Region

#Region "Public Properties"

#Region "eBreite"
        Public Property eBreite() As Single
            Get
                Return m_eBreite
            End Get
            Set(ByVal value As Single)
                m_eBreite = value
            End Set
        End Property
#End Region

#Region "ebene"
        Public Property ebene() As Char
            Get
                Return m_ebene
            End Get
            Set(ByVal value As Char)
                m_ebene = value
            End Set
        End Property
#End Region

#Region "rang"
        Public Property rang() As Char
            Get
                Return m_rang
            End Get
            Set(ByVal value As Char)
                m_rang = value
            End Set
        End Property
#End Region

#Region "iStdPtr"
        ''' <summary>
        ''' iStdPtr is a Short stored as given, and nothing here checks it against the profile data
        ''' it is described as pointing to.
        ''' </summary>
        Public Property iStdPtr() As Short
            Get
                Return m_iStdPtr
            End Get
            Set(ByVal value As Short)
                m_iStdPtr = value
            End Set
        End Property
#End Region

#Region "iLieferArt"
        ''' <summary>
        ''' iLieferArt and iOperator are plain Short codes, and this class does not define which
        ''' number stands for which variant.
        ''' </summary>
        Public Property iLieferArt() As Short
            Get
                Return m_iLieferArt
            End Get
            Set(ByVal value As Short)
                m_iLieferArt = value
            End Set
        End Property
#End Region

#Region "iOperator"
        Public Property iOperator() As Short
            Get
                Return m_iOperator
            End Get
            Set(ByVal value As Short)
                m_iOperator = value
            End Set
        End Property
#End Region

#Region "yLage"
        ''' <summary>
        ''' yLage and yWinkel are Bytes, so they hold 0 to 255. An angle above 255 cannot be stored
        ''' in yWinkel, and the class applies no further limit.
        ''' </summary>
        Public Property yLage() As Byte
            Get
                Return m_yLage
            End Get
            Set(ByVal value As Byte)
                m_yLage = value
            End Set
        End Property
#End Region

#Region "yWinkel"
        Public Property yWinkel() As Byte
            Get
                Return m_yWinkel
            End Get
            Set(ByVal value As Byte)
                m_yWinkel = value
            End Set
        End Property
#End Region

#Region "sKz"
        Public Property sKz() As Char
            Get
                Return m_sKz
            End Get
            Set(ByVal value As Char)
                m_sKz = value
            End Set
        End Property
#End Region

#Region "sProfArt"
        Public Property sProfArt() As Char
            Get
                Return m_sProfArt
            End Get
            Set(ByVal value As Char)
                m_sProfArt = value
            End Set
        End Property
#End Region

#Region "sOnline"
        Public Property sOnline() As String
            Get
                Return m_sOnline
            End Get
            Set(ByVal value As String)
                ' Nothing is rejected with ArgumentNullException, while String.Empty, the initial
                ' value, is accepted. The same holds for sFormel, sEigenKey and sEigenWert.
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sOnline = value
            End Set
        End Property
#End Region

#Region "sFormel"
        Public Property sFormel() As String
            Get
                Return m_sFormel
            End Get
            Set(ByVal value As String)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' sFormel is stored as plain text, and this class neither parses nor checks it.
                m_sFormel = value
            End Set
        End Property
#End Region

#Region "sEigenKey"
        Public Property sEigenKey() As String
            Get
                Return m_sEigenKey
            End Get
            Set(ByVal value As String)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sEigenKey = value
            End Set
        End Property
#End Region

#Region "sEigenWert"
        Public Property sEigenWert() As String
            Get
                Return m_sEigenWert
            End Get
            Set(ByVal value As String)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sEigenWert = value
            End Set
        End Property
#End Region

#End Region

#Region "Class Methods"
        ''' <summary>
        ''' Builds the copy in one expression. New creates a default instance, and the With block
        ''' then assigns each of the fourteen properties in order through its setter. A field not
        ''' listed in the block would stay at its default in the copy.
        ''' </summary>
        Public Overloads Function Clone() As Tflgzusatzprofil Implements ISimpleCloneable(Of Tflgzusatzprofil).Clone
            ' Source strings are never Nothing, so the setters' null checks cannot throw here.
            ' Strings are shared by reference, but .NET strings are immutable, so the copy stays
            ' independent, and all other members are value types copied outright.
            Return New Tflgzusatzprofil _
            With _
            { _
                .eBreite = Me.eBreite, _
                .ebene = Me.ebene, _
                .rang = Me.rang, _
                .iStdPtr = Me.iStdPtr, _
                .iLieferArt = Me.iLieferArt, _
                .iOperator = Me.iOperator, _
                .yLage = Me.yLage, _
                .yWinkel = Me.yWinkel, _
                .sKz = Me.sKz, _
                .sProfArt = Me.sProfArt, _
                .sOnline = Me.sOnline, _
                .sFormel = Me.sFormel, _
                .sEigenKey = Me.sEigenKey, _
                .sEigenWert = Me.sEigenWert _
            }
        End Function
#End Region

    End Class
End Namespace
