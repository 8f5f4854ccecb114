' Holds one article record: four text fields kept as FixedString, a piece count, a price and a
' single side character. New gives each text field the width from its constant below. Every text
' setter passes that field's current Length back in when it wraps the assigned value in a new
' FixedString, so each field is rebuilt at the width it already has. Clone copies the number,
' price and character directly and sends each text field's Clone through those same setters.
Imports Telbetra.Construction.Text

Namespace Types
    ''' <summary>
    ''' bedienartikelrecord
    ''' </summary>
    <Serializable()>
    Public NotInheritable Class BedienArtikel : Implements ISimpleCloneable(Of BedienArtikel)

        ''' <summary>
        ''' The four fields must exist before any setter runs, because each setter reads the current
        ''' field's Length. An object initializer, such as the one in Clone, runs only after this
        ''' constructor.
        ''' </summary>
        Public Sub New()

            ' Set initial value
            Me.m_sArtNr = New FixedString(m_sArtNrLength)
            Me.m_sBez = New FixedString(m_sBezLength)
            Me.m_sEinheit = New FixedString(m_sEinheitLength)
            Me.m_sKzEinheit = New FixedString(m_sKzEinheitLength)

        End Sub

#Region "Declarations: Field length"

        Private Const m_sArtNrLength As Integer = 20
        Private Const m_sBezLength As Integer = 30
        Private Const m_sEinheitLength As Integer = 20
        Private Const m_sKzEinheitLength As Integer = 2

#End Region

        Private m_sArtNr As FixedString
        Private m_sBez As FixedString
        Private m_iStck As Short
        Private m_sEinheit As FixedString
        Private m_sKzEinheit As FixedString
        Private m_ePreis As Single
        Private m_sBedienSeite As Char

        Public Property sArtNr As FixedString
            Get
                Return Me.m_sArtNr
            End Get
            Set(value As FixedString)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' Stores a new FixedString built at the existing width (20 for sArtNr) from the
                ' value, instead of keeping the caller's instance. Nothing is rejected before
                ' that.
                Me.m_sArtNr = New FixedString(Me.m_sArtNr.Length, value)
            End Set
        End Property
        Public Property sBez As FixedString
            Get
                Return Me.m_sBez
            End Get
            Set(value As FixedString)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                Me.m_sBez = New FixedString(Me.m_sBez.Length, value)
            End Set
        End Property
        Public Property iStck As Short
            Get
                Return Me.m_iStck
            End Get
            Set(value As Short)
                Me.m_iStck = value
            End Set
        End Property
        Public Property sEinheit As FixedString
            Get
                Return Me.m_sEinheit
            End Get
            Set(value As FixedString)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                Me.m_sEinheit = New FixedString(Me.m_sEinheit.Length, value)
            End Set
        End Property

        Public Property sKzEinheit As FixedString
            Get
                Return Me.m_sKzEinheit
            End Get
            Set(value As FixedString)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                Me.m_sKzEinheit = New FixedString(Me.m_sKzEinheit.Length, value)
            End Set
        End Property

        Public Property ePreis As Single
            Get
                Return Me.m_ePreis
            End Get
            Set(value As Single)
                Me.m_ePreis = value
            End Set
        End Property
        Public Property sBedienSeite As Char
            Get
                Return Me.m_sBedienSeite
            End Get
            Set(value As Char)
                Me.m_sBedienSeite = value
            End Set
        End Property
        ''' <summary>
        ''' sArtNr, sBez, sEinheit and sKzEinheit each pass their Clone through the setter, which
        ''' wraps it again at this record's width. iStck, ePreis and sBedienSeite are value types
        ''' and copy as they are.
        ''' </summary>
        Public Shadows Function Clone() As BedienArtikel Implements ISimpleCloneable(Of BedienArtikel).Clone
            Return New BedienArtikel With {
                .sArtNr = Me.sArtNr.Clone,
                .sBez = Me.sBez.Clone,
                .iStck = Me.iStck,
                .sEinheit = Me.sEinheit.Clone,
                .sKzEinheit = Me.sKzEinheit.Clone,
                .ePreis = Me.ePreis,
                .sBedienSeite = Me.sBedienSeite
            }
        End Function
    End Class
End Namespace
