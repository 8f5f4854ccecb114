Option Strict On
Option Explicit On

Namespace Types

    ''' <summary>
    ''' Datenstruktur für Kantenbearbeitungen .
    ''' </summary>
    Public NotInheritable Class TKKbearbeitung
        Implements ISimpleCloneable(Of TKKbearbeitung)

        ''' <summary>Liste aller Bearbeitungsmerkmale von Profillängen und Kanteneinzellängen.</summary>
        Private m_iId(2) As Short

        ''' <summary>Dreh- oder Stanzpunkt der Bearbeitung.</summary>
        Private m_tKoord As New echtkoord

        ''' <summary>Gewünschte horizontale Lage der Mittelpunktkoordinate, die sich jedoch in Abhängigkeit vom jeweiligen Profilpasszeichen relativ verhalten. Durch Änderung der gewünschten Lage wird TKoord von KLK aus automatisch neu berechnet.</summary>
        Private m_eMpx As Single

        ''' <summary>Gewünschte vertikale Lage der Mittelpunktkoordinate, die sich jedoch in Abhängigkeit vom jeweiligen Profilpasszeichen relativ verhalten. Durch Änderung der gewünschten Lage wird TKoord von KLK aus automatisch neu berechnet.</summary>
        Private m_eMpy As Single

        ''' <summary>
        ''' Radius einer Bogenbearbeitung bzw. Durchmesser einer Bohrung.
        ''' </summary>
        Private m_eRadius As Single

        ''' <summary>
        ''' Liste aller Bearbeitungsmerkmale von Profillängen und Kanteneinzellängen .
        ''' </summary>
        Public Property iId() As Short()
            Get
                ' Returns the live array, so callers can change single elements in place; only
                ' assigning a whole array goes through the checks in the setter.
                Return m_iId
            End Get
            Set(ByVal value As Short())
                ' The setter copies into the existing array rather than replacing it, so the
                ' length stays fixed and references handed out earlier still see the new values.
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                ElseIf m_iId.Length <> value.Length Then
                    ' iId is declared with (2), i.e. indices 0 to 2, so value must hold exactly
                    ' three elements; shorter or longer arrays are rejected, not truncated or
                    ' padded.
                    Throw New ArgumentOutOfRangeException("value")
                Else
                    Array.Copy(value, m_iId, value.Length)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Dreh- oder Stanzpunkt der Bearbeitung.
        ''' </summary>
        Public Property tKoord() As echtkoord
            Get
                Return m_tKoord
            End Get
            Set(ByVal value As echtkoord)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                Else
                    ' Stores the reference as given, so the caller and this machining share one
                    ' echtkoord afterwards.
                    m_tKoord = value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Gewünschte horizontale Lage der Mittelpunktkoordinate bezogen auf den Eckenmittespunkt, die sich jedoch in Abhängigkeit vom jeweiligen Profilpasszeichen relativ verhalten. Durch Änderung der gewünschten Lage wird TKoord von KLK aus automatisch neu berechnet.
        ''' </summary>
        Public Property eMpx() As Single
            Get
                Return m_eMpx
            End Get
            Set(ByVal value As Single)
                m_eMpx = value
            End Set
        End Property

        ''' <summary>
        ''' Gewünschte vertikale Lage der Mittelpunktkoordinate bezogen auf den Eckenmittespunkt, die sich jedoch in Abhängigkeit vom jeweiligen Profilpasszeichen relativ verhalten. Durch Änderung der gewünschten Lage wird TKoord von KLK aus automatisch neu berechnet.
        ''' </summary>
        Public Property eMpy() As Single
            Get
                Return m_eMpy
            End Get
            Set(ByVal value As Single)
                m_eMpy = value
            End Set
        End Property

        ''' <summary>
        ''' Radius einer Bogenbearbeitung bzw. Durchmesser einer Bohrung.
        ''' </summary>
        Public Property eRadius() As Single
            Get
                Return m_eRadius
            End Get
            Set(ByVal value As Single)
                m_eRadius = value
            End Set
        End Property

        ''' <summary>
        ''' Erstellt eine Kopie der aktuellen Instanz.
        ''' </summary>
        ''' <returns>
        ''' Neue Instanz, Kopie der aktuellen Instanz.
        ''' </returns>
        Public Function Clone() As TKKbearbeitung Implements ISimpleCloneable(Of TKKbearbeitung).Clone
            Dim res As New TKKbearbeitung
            ' Copies into the array the new instance already owns, bypassing the setter, so the
            ' copy shares no array with this one.
            Array.Copy(iId, res.iId, iId.Length)
            ' tKoord is cloned because the setter keeps whatever reference it receives; assigning
            ' Me.tKoord would share it.
            res.tKoord = tKoord.Clone
            res.eMpx = eMpx
            res.eMpy = eMpy
            res.eRadius = eRadius

            Return res
        End Function

        Public Sub New()
            Utility.Initialize(iId, 0S)
        End Sub

    End Class

End Namespace
