Imports Telbetra.Framework

Namespace Types

    ''' <summary>
    ''' Klasse fuer anliegende Felder
    ''' Specializing ISimpleCloneable
    ''' </summary>
    Public NotInheritable Class AnliegendeFelderErf
        Implements ISimpleCloneable(Of AnliegendeFelderErf)

        ''' <summary>
        ''' Both backing fields start non-Nothing and the setters refuse Nothing, so tKoord and
        ''' sFalz can be read without a null check.
        ''' </summary>
        Private m_tKoord As echtkoord = New echtkoord()
        Private m_sFalz As String = String.Empty

        ''' <summary>
        ''' Feldnummer des anliegenden Fensters
        ''' </summary>
        Public Property iFeldNr As Short

        ''' <summary>
        ''' Feldseite des anliegenden Fensters
        ''' </summary>
        Public Property iFeldSeite As Short

        ''' <summary>
        ''' Koordinaten des anliegenden Fensters
        ''' </summary>
        Public Property tKoord As echtkoord
            Get
                Return m_tKoord
            End Get
            Set(value As echtkoord)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' The caller's instance itself is stored, so changes made later through that
                ' reference also change this object.
                m_tKoord = value
            End Set
        End Property

        ''' <summary>
        ''' Falzhöhe zum Zubringer
        ''' </summary>
        Public Property eFalz As Single

        ''' <summary>
        ''' Falzbezeichnung der Raumhöhe für das Fenster zum Anliegenden Feld
        ''' </summary>
        Public Property sFalz As String
            Get
                Return m_sFalz
            End Get
            Set(value As String)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_sFalz = value
            End Set
        End Property

#Region "ISimpleCloneable(Of AnliegendeFelderErf) Member"
        Public Function Clone() As AnliegendeFelderErf Implements ISimpleCloneable(Of AnliegendeFelderErf).Clone
            ' tKoord is cloned so the copy does not share the coordinate object. sFalz can be
            ' shared because strings are immutable.
            Return New AnliegendeFelderErf With {
                .iFeldNr = iFeldNr,
                .iFeldSeite = iFeldSeite,
                .tKoord = tKoord.Clone(),
                .eFalz = eFalz,
                .sFalz = sFalz
            }
        End Function
#End Region

    End Class
End Namespace
