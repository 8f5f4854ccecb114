' Holds the data of one profile entry: Char codes, Short counters, Single measures, a flag, two
' plain strings and four fixed-length texts. Unlike the record types beside it, it supports only
' cloning and has no byte serialization. Clone builds a new instance through an object
' initializer, so the property setters run on the copy, with their Nothing checks and fixed-length
' rewrapping. The one exception is sProfNr, which is assigned through its field.
Imports Telbetra.Framework.IO

Namespace Types

    ''' <summary>
    ''' There is no explicit constructor, so every Char, Short, Single and Boolean field starts at
    ''' its type default (ChrW(0), 0, 0.0F, False) until a caller assigns it.
    ''' </summary>
    Public NotInheritable Class Kastenprofile
        Implements ISimpleCloneable(Of Kastenprofile)

#Region "Varaiblen & Properties"

        Private m_sProfArt As Char
        Property sProfArt() As Char
            Get
                Return Me.m_sProfArt
            End Get
            Set(ByVal value As Char)
                Me.m_sProfArt = value
            End Set
        End Property

        ''' <summary>
        ''' This field has no initializer, so it holds Nothing until it is first assigned. Because
        ''' the setter refuses Nothing, it can never return to Nothing once a string has been set.
        ''' </summary>
        Private m_sProfNr As String
        Property sProfNr() As String
            Get
                Return Me.m_sProfNr
            End Get
            Set(ByVal value As String)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                Me.m_sProfNr = value
            End Set
        End Property

        Private m_iStdPtr As Short
        Property iStdPtr() As Short
            Get
                Return Me.m_iStdPtr
            End Get
            Set(ByVal value As Short)
                Me.m_iStdPtr = value
            End Set
        End Property

        Private m_iStck As Short
        Property iStck() As Short
            Get
                Return Me.m_iStck
            End Get
            Set(ByVal value As Short)
                Me.m_iStck = value
            End Set
        End Property

        Private m_iMenge As Short
        Property iMenge() As Short
            Get
                Return Me.m_iMenge
            End Get
            Set(ByVal value As Short)
                Me.m_iMenge = value
            End Set
        End Property

        Private m_eLgKorr As Single
        Property eLgKorr() As Single
            Get
                Return Me.m_eLgKorr
            End Get
            Set(ByVal value As Single)
                Me.m_eLgKorr = value
            End Set
        End Property

        Private m_sPruefKz As Char
        Property sPruefKz() As Char
            Get
                Return Me.m_sPruefKz
            End Get
            Set(ByVal value As Char)
                Me.m_sPruefKz = value
            End Set
        End Property

        Private m_sBedienKz As Char
        Property sBedienKz() As Char
            Get
                Return Me.m_sBedienKz
            End Get
            Set(ByVal value As Char)
                Me.m_sBedienKz = value
            End Set
        End Property

        Private m_sBedienSeite As Char
        Property sBedienSeite() As Char
            Get
                Return Me.m_sBedienSeite
            End Get
            Set(ByVal value As Char)
                Me.m_sBedienSeite = value
            End Set
        End Property

        Private m_sBedienEnde As Char
        Property sBedienEnde() As Char
            Get
                Return Me.m_sBedienEnde
            End Get
            Set(ByVal value As Char)
                Me.m_sBedienEnde = value
            End Set
        End Property

        Private m_iStatus As Short
        Property iStatus() As Short
            Get
                Return Me.m_iStatus
            End Get
            Set(ByVal value As Short)
                Me.m_iStatus = value
            End Set
        End Property

        ''' <summary>
        ''' Starts as an empty string, and the setter refuses Nothing, so unlike sProfNr this
        ''' property is never Nothing.
        ''' </summary>
        Private m_sBez As String = String.Empty
        Property sBez() As String
            Get
                Return Me.m_sBez
            End Get
            Set(ByVal value As String)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                Me.m_sBez = value
            End Set
        End Property

        ''' <summary>
        ''' These declarations fix the lengths of the four texts: 2 here, 8 for sSkizze, 20 for
        ''' sEinheit and 2 for sKzEinheit. Each setter rebuilds any assigned value at the declared
        ''' length.
        ''' </summary>
        Private m_sSkizzeBereich As New Construction.Text.FixedString(2)
        Property sSkizzeBereich() As Construction.Text.FixedString
            Get
                Return Me.m_sSkizzeBereich
            End Get
            Set(ByVal value As Construction.Text.FixedString)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' Builds a new FixedString at this field's length instead of storing the argument,
                ' so this object and the caller never share an instance.
                Me.m_sSkizzeBereich = New Construction.Text.FixedString(Me.m_sSkizzeBereich.Length, value)
            End Set
        End Property

        Private m_sSkizze As New Construction.Text.FixedString(8)
        Property sSkizze() As Construction.Text.FixedString
            Get
                Return Me.m_sSkizze
            End Get
            Set(ByVal value As Construction.Text.FixedString)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                Me.m_sSkizze = New Construction.Text.FixedString(Me.m_sSkizze.Length, value)
            End Set
        End Property

        Private m_sEinheit As New Construction.Text.FixedString(20)
        Property sEinheit() As Construction.Text.FixedString
            Get
                Return Me.m_sEinheit
            End Get
            Set(ByVal value As Construction.Text.FixedString)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                Me.m_sEinheit = New Construction.Text.FixedString(Me.m_sEinheit.Length, value)
            End Set
        End Property

        Private m_sKzEinheit As New Construction.Text.FixedString(2)
        Property sKzEinheit() As Construction.Text.FixedString
            Get
                Return Me.m_sKzEinheit
            End Get
            Set(ByVal value As Construction.Text.FixedString)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                Me.m_sKzEinheit = New Construction.Text.FixedString(Me.m_sKzEinheit.Length, value)
            End Set
        End Property

        Private m_bFarbneutral As Boolean
        Property bFarbneutral() As Boolean
            Get
                Return Me.m_bFarbneutral
            End Get
            Set(ByVal value As Boolean)
                Me.m_bFarbneutral = value
            End Set
        End Property

        Private m_eBreite As Single
        Property eBreite() As Single
            Get
                Return Me.m_eBreite
            End Get
            Set(ByVal value As Single)
                Me.m_eBreite = value
            End Set
        End Property

        Private m_eDicke As Single
        Property eDicke() As Single
            Get
                Return Me.m_eDicke
            End Get
            Set(ByVal value As Single)
                Me.m_eDicke = value
            End Set
        End Property

        Private m_eMechAbw As Single
        Property eMechAbw() As Single
            Get
                Return Me.m_eMechAbw
            End Get
            Set(ByVal value As Single)
                Me.m_eMechAbw = value
            End Set
        End Property

        Private m_eTechAbw As Single
        Property eTechAbw() As Single
            Get
                Return Me.m_eTechAbw
            End Get
            Set(ByVal value As Single)
                Me.m_eTechAbw = value
            End Set
        End Property

        Private m_eKgLfm As Single
        Property eKgLfm() As Single
            Get
                Return Me.m_eKgLfm
            End Get
            Set(ByVal value As Single)
                Me.m_eKgLfm = value
            End Set
        End Property

#End Region

#Region "ICloneable"

        ''' <summary>
        ''' sProfNr is copied through its field, so a fresh instance that still holds Nothing there
        ''' is cloned as it is.
        ''' </summary>
        Public Function Clone() As Kastenprofile Implements ISimpleCloneable(Of Kastenprofile).Clone
            ' The FixedString values are cloned before assignment and then rebuilt again by their
            ' setters, so the copy holds none of the original's FixedString instances. The two
            ' strings are shared by reference, which is harmless because .NET strings are
            ' immutable. All 22 fields are listed here, so any field added to the class must also
            ' be added here, or the copy keeps its default.
            Return New Kastenprofile() With {
                .sProfArt = Me.sProfArt,
                .m_sProfNr = Me.m_sProfNr,
                .iStdPtr = Me.iStdPtr,
                .iStck = Me.iStck,
                .iMenge = Me.iMenge,
                .eLgKorr = Me.eLgKorr,
                .sPruefKz = Me.sPruefKz,
                .sBedienKz = Me.sBedienKz,
                .sBedienSeite = Me.sBedienSeite,
                .sBedienEnde = Me.sBedienEnde,
                .iStatus = Me.iStatus,
                .sBez = Me.sBez,
                .sSkizzeBereich = Me.sSkizzeBereich.Clone,
                .sSkizze = Me.sSkizze.Clone,
                .sEinheit = Me.sEinheit.Clone,
                .sKzEinheit = Me.sKzEinheit.Clone,
                .bFarbneutral = Me.bFarbneutral,
                .eBreite = Me.eBreite,
                .eDicke = Me.eDicke,
                .eMechAbw = Me.eMechAbw,
                .eTechAbw = Me.eTechAbw,
                .eKgLfm = Me.eKgLfm
                }
        End Function

#End Region

    End Class
End Namespace
