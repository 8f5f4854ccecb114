Namespace Types
    ''' <summary>
    ''' Additional profile record. It has no byte form, no Version and no Equals override, so it is
    ''' only cloned and is compared by reference.
    ''' </summary>
    Public NotInheritable Class Zusatzprofile
        Implements ISimpleCloneable(Of Zusatzprofile)

#Region "Public-Properties"
#End Region

#Region "Public-Interface"
        ''' <summary>
        ''' Numbers, chars and bytes stay at zero, and the four strings start empty because of their
        ''' field initializers.
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>
        ''' Any Char is accepted with no check, and the default is the zero character. sProfArt
        ''' behaves the same way.
        ''' </summary>
        Public Property sKz() As Char
            Get
                Return m_sKz
            End Get
            Set(ByVal value As Char)
                m_sKz = value
            End Set
        End Property

        ''' <summary>
        ''' iStdPtr, iOperator and iLieferArt store any Int16 from -32768 to 32767 with no
        ''' validation.
        ''' </summary>
        Public Property iStdPtr() As Int16
            Get
                Return m_iStdPtr
            End Get
            Set(ByVal value As Int16)
                m_iStdPtr = value
            End Set
        End Property

        Public Property iOperator() As Int16
            Get
                Return m_iOperator
            End Get
            Set(ByVal value As Int16)
                m_iOperator = value
            End Set
        End Property

        Public Property iLieferArt() As Int16
            Get
                Return m_iLieferArt
            End Get
            Set(ByVal value As Int16)
                m_iLieferArt = value
            End Set
        End Property

        Public Property sProfArt() As Char
            Get
                Return m_sProfArt
            End Get
            Set(ByVal value As Char)
                m_sProfArt = value
            End Set
        End Property

        ''' <summary>
        ''' Stored as a Byte, so only values from 0 to 255 fit. The same holds for yLage.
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

        ''' <summary>
        ''' An empty string is accepted and only Nothing is refused. When the setter throws, the
        ''' field keeps its previous value. There is no length limit, unlike the fixed-width text in
        ''' the serialized records.
        ''' </summary>
        Public Property sOnline() As String
            Get
                Return m_sOnline
            End Get
            Set(ByVal value As String)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sOnline = value
            End Set
        End Property

        ''' <summary>
        ''' This follows the same rule as sOnline, and so do sEigenKey and sEigenWert.
        ''' </summary>
        Public Property sFormel() As String
            Get
                Return m_sFormel
            End Get
            Set(ByVal value As String)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sFormel = value
            End Set
        End Property

        Public Property sEigenKey() As String
            Get
                Return m_sEigenKey
            End Get
            Set(ByVal value As String)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sEigenKey = value
            End Set
        End Property

        Public Property sEigenWert() As String
            Get
                Return m_sEigenWert
            End Get
            Set(ByVal value As String)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sEigenWert = value
            End Set
        End Property

        ''' <summary>
        ''' Every value passes through its setter. The string setters never throw here, because the
        ''' original's string fields can never be Nothing.
        ''' </summary>
        Public Function Clone() As Zusatzprofile Implements ISimpleCloneable(Of Zusatzprofile).Clone
            ' The four strings are shared with the original, which is harmless because .NET
            ' strings are immutable.
            Return New Zusatzprofile With {
                .sKz = Me.sKz, .iStdPtr = Me.iStdPtr, .iOperator = Me.iOperator,
                .iLieferArt = Me.iLieferArt, .sProfArt = Me.sProfArt,
                .yWinkel = Me.yWinkel, .yLage = Me.yLage, .sOnline = Me.sOnline, .sFormel = Me.sFormel,
                .sEigenKey = Me.sEigenKey, .sEigenWert = Me.sEigenWert}
        End Function
#End Region

#Region "Non-Public Interface"
        Private m_sKz As Char
        Private m_iStdPtr As Int16
        Private m_iOperator As Int16
        Private m_iLieferArt As Int16
        Private m_sProfArt As Char
        ''' <summary>
        ''' yWinkel and yLage are Byte, so callers must convert wider numbers first. In VB,
        ''' CByte(300) throws OverflowException rather than wrapping around.
        ''' </summary>
        Private m_yWinkel As Byte
        Private m_yLage As Byte
        ''' <summary>
        ''' All four strings start empty and their setters throw on Nothing, so readers never meet
        ''' Nothing.
        ''' </summary>
        Private m_sOnline As String = String.Empty
        Private m_sFormel As String = String.Empty
        Private m_sEigenKey As String = String.Empty
        Private m_sEigenWert As String = String.Empty
#End Region
    End Class

End Namespace
