' A plain value holder for a character, two short integers, a flag and a text, copyable through
' Clone but without byte serialization.
Namespace Types
Public NotInheritable Class BerechneteMasse
    Implements ISimpleCloneable(Of BerechneteMasse)

#Region " private fields "
    Private m_sWas As Char
    Private m_iIdx As Short
    Private m_iBedingNr As Short
    Private m_bAusF3 As Boolean
    ''' <summary>
    ''' The field starts as String.Empty and the setter rejects Nothing, so sBerechnetAus is never
    ''' Nothing.
    ''' </summary>
    Private m_sBerechnetAus As String = String.Empty
#End Region

    Public Property sWas As Char
        Get
            Return m_sWas
        End Get
        Set(value As Char)
            m_sWas = value
        End Set
    End Property

    Public Property iIdx As Short
        Get
            Return m_iIdx
        End Get
        Set(value As Short)
            m_iIdx = value
        End Set
    End Property

    Public Property iBedingNr As Short
        Get
            Return m_iBedingNr
        End Get
        Set(value As Short)
            m_iBedingNr = value
        End Set
    End Property

    Public Property bAusF3 As Boolean
        Get
            Return m_bAusF3
        End Get
        Set(value As Boolean)
            m_bAusF3 = value
        End Set
    End Property

    Public Property sBerechnetAus As String
        Get
            Return m_sBerechnetAus
        End Get
        Set(value As String)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sBerechnetAus = value
        End Set
    End Property

#Region " Clone "
    Public Function Clone() As BerechneteMasse Implements ISimpleCloneable(Of BerechneteMasse).Clone
        ' A member-by-member copy. The string is shared by reference, which has no side effect
        ' because .NET strings are immutable.
        Return New BerechneteMasse() With {.sWas = Me.sWas, .iIdx = Me.iIdx, .iBedingNr = Me.iBedingNr, .bAusF3 = Me.bAusF3, .sBerechnetAus = Me.sBerechnetAus}
    End Function
#End Region
End Class
End Namespace
