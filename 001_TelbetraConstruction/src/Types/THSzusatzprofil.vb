' Holds one record of two three-element Single arrays, further Single and Double values, two
' Shorts and five strings, and makes independent copies through Clone. The constructor gives both
' arrays their start values. After that, the setters keep every array at three elements and every
' string non-Nothing, since the strings start as String.Empty and the setters reject Nothing.
' Clone fills a fresh instance along the same paths, so its arrays belong to it alone and are
' never shared with the source.
Option Strict On
Option Explicit On
Option Infer Off 

Imports Telbetra.Framework.IO

Namespace Types

    ''' <summary>
    ''' Struktur zur Beschreibung eines Zusatzprofils.
    ''' </summary>
    Public NotInheritable Class THSzusatzprofil
        Implements ISimpleCloneable(Of THSzusatzprofil)

#Region "Memberdeklarationen"

        ''' <summary>
        ''' Upper bound 2 gives eBreite and eDicke three elements each; the setters compare against
        ''' this length, so resizing here changes what callers must pass.
        ''' </summary>
        Private m_eBreite(2) As Single
        Private m_eDicke(2) As Single
        Private m_eZuVerschnitt As Single
        Private m_eAbzugsmass As Single
        ''' <summary>
        ''' The two prices are Double while the measures are Single; Clone copies each into a
        ''' property of the same type, so no value is converted on the way.
        ''' </summary>
        Private m_dPreis As Double
        Private m_dPreisKappe As Double
        Private m_iLgBer As Short
        Private m_iAusfNr As Short
        Private m_sArt As String = System.String.Empty
        Private m_sKurzBez As String = System.String.Empty
        Private m_sLangBez As String = System.String.Empty
        Private m_sSkizzeArtNr As String = System.String.Empty
        Private m_sEndkappe As String = System.String.Empty

#End Region

#Region "Methoden"

        ''' <summary>
        ''' Hands both arrays to Utility.Initialize with 0 as the start value before any setter can
        ''' run.
        ''' </summary>
        Public Sub New()
            Utility.Initialize(Of Single)(eBreite, 0)
            Utility.Initialize(Of Single)(eDicke, 0)
        End Sub

#End Region

#Region "Eigenschaften"

        Public Property eBreite() As Single()
            Get
                ' Returns the internal array, so element writes through the getter change this
                ' instance directly; Clone uses this to fill the copy's arrays.
                Return m_eBreite
            End Get
            Set(ByVal Value As Single())
                If Value Is Nothing Then Throw New ArgumentNullException("value")
                ' For example, passing New Single(1) {} (two elements) throws
                ' ArgumentOutOfRangeException, while a three-element array is copied element by
                ' element into the existing array, which keeps its identity.
                If m_eBreite.Length <> Value.Length Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(Value, m_eBreite, Value.Length)
            End Set
        End Property

        Public Property eDicke() As Single()
            Get
                Return m_eDicke
            End Get
            Set(ByVal Value As Single())
                If Value Is Nothing Then Throw New ArgumentNullException("value")
                If m_eDicke.Length <> Value.Length Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(Value, m_eDicke, Value.Length)
            End Set
        End Property

        Public Property eZuVerschnitt() As Single
            Get
                Return m_eZuVerschnitt
            End Get
            Set(ByVal Value As Single)
                m_eZuVerschnitt = Value
            End Set
        End Property

        Public Property eAbzugsmass() As Single
            Get
                Return m_eAbzugsmass
            End Get
            Set(ByVal Value As Single)
                m_eAbzugsmass = Value
            End Set
        End Property

        Public Property dPreis() As Double
            Get
                Return m_dPreis
            End Get
            Set(ByVal Value As Double)
                m_dPreis = Value
            End Set
        End Property

        Public Property dPreisKappe() As Double
            Get
                Return m_dPreisKappe
            End Get
            Set(ByVal Value As Double)
                m_dPreisKappe = Value
            End Set
        End Property

        Public Property iLgBer() As Short
            Get
                Return m_iLgBer
            End Get
            Set(ByVal Value As Short)
                m_iLgBer = Value
            End Set
        End Property

        Public Property iAusfNr() As Short
            Get
                Return m_iAusfNr
            End Get
            Set(ByVal Value As Short)
                m_iAusfNr = Value
            End Set
        End Property

        Public Property sArt() As String
            Get
                Return m_sArt
            End Get
            Set(ByVal Value As String)
                ' Rejecting Nothing keeps the String.Empty start value as the floor, so code
                ' reading sArt or the other strings needs no Nothing check.
                If Value Is Nothing Then Throw New ArgumentNullException("value")
                m_sArt = Value
            End Set
        End Property

        Public Property sKurzBez() As String
            Get
                Return m_sKurzBez
            End Get
            Set(ByVal Value As String)
                If Value Is Nothing Then Throw New ArgumentNullException("value")
                m_sKurzBez = Value
            End Set
        End Property

        Public Property sLangBez() As String
            Get
                Return m_sLangBez
            End Get
            Set(ByVal Value As String)
                If Value Is Nothing Then Throw New ArgumentNullException("value")
                m_sLangBez = Value
            End Set
        End Property

        Public Property sSkizzeArtNr() As String
            Get
                Return m_sSkizzeArtNr
            End Get
            Set(ByVal Value As String)
                If Value Is Nothing Then Throw New ArgumentNullException("value")
                m_sSkizzeArtNr = Value
            End Set
        End Property

        Public Property sEndkappe() As String
            Get
                Return m_sEndkappe
            End Get
            Set(ByVal Value As String)
                If Value Is Nothing Then Throw New ArgumentNullException("value")
                m_sEndkappe = Value
            End Set
        End Property

#End Region

#Region "ISimpleCloneable(Of THSzusatzprofil) Member"

        ''' <summary>
        ''' The new instance's constructor supplies fresh arrays, and Array.Copy fills them instead
        ''' of assigning through the setter; strings are shared by reference, which suffices because
        ''' they are immutable.
        ''' </summary>
        Public Function Clone() As THSzusatzprofil Implements ISimpleCloneable(Of THSzusatzprofil).Clone
            Dim copy As New THSzusatzprofil
            Array.Copy(Me.eBreite, copy.eBreite, Me.eBreite.Length)
            Array.Copy(Me.eDicke, copy.eDicke, Me.eDicke.Length)
            copy.eZuVerschnitt = Me.eZuVerschnitt
            copy.eAbzugsmass = Me.eAbzugsmass
            copy.dPreis = Me.dPreis
            copy.dPreisKappe = Me.dPreisKappe
            copy.iLgBer = Me.iLgBer
            copy.iAusfNr = Me.iAusfNr
            copy.sArt = Me.sArt
            copy.sKurzBez = Me.sKurzBez
            copy.sLangBez = Me.sLangBez
            copy.sSkizzeArtNr = Me.sSkizzeArtNr
            copy.sEndkappe = Me.sEndkappe

            Return copy
        End Function

#End Region

    End Class

End Namespace
