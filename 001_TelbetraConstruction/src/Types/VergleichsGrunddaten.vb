' Bundles the general settings of a comparison: eight master-data flags, whether record 101 was
' read, seventeen date/time strings and a set of named file and group strings. Every string
' property refuses Nothing and starts as String.Empty, so readers can use the values without a
' null check. The two arrays are fixed at construction. Their getters return the live array, and
' their setters check the length and then copy element by element. Clone produces an independent
' instance by copying scalars and strings and duplicating both arrays into the clone's own arrays.
Namespace Types

    ''' <summary>
    ''' Miscellaneous Daten
    ''' </summary>
    Public NotInheritable Class VergleichsGrunddaten
        Implements ISimpleCloneable(Of VergleichsGrunddaten)

        ''' <summary>
        ''' Zuordnung der Aufträge zu Altdatenbanken
        ''' </summary>
        Private m_bStammdatenInitialisieren(7) As Boolean

        ''' <summary>
        ''' Wurde der Satz 101 eingelesen --> Else Arbeitsplatzboson
        ''' </summary>
        Public Property bKantelGelesen As Boolean

        ''' <summary>
        ''' Datum und Zeit des Aufrufes für LASTK, LASTP, LASTT
        ''' </summary>
        Private m_sDatumZeit(16) As String

        ''' <summary>
        ''' Profilgruppe
        ''' </summary>
        Private m_sProfGruppeH As String = String.Empty

        ''' <summary>
        ''' GRUPPEF
        ''' </summary>
        Private m_sGlasDatei As String = String.Empty

        ''' <summary>
        ''' MPRLST
        ''' </summary>
        Private m_sMatPrListe As String = String.Empty

        ''' <summary>
        ''' BESCHL
        ''' </summary>
        Private m_sBeschlag As String = String.Empty

        ''' <summary>
        ''' MATERK
        ''' </summary>
        Private m_sMaterialK As String = String.Empty

        ''' <summary>
        ''' GRUPPEK                ' Profilgruppe  Kalkulation
        ''' </summary>
        Private m_sProfGruppeK As String = String.Empty

        ''' <summary>
        ''' Serie
        ''' </summary>
        Private m_sSerie As String = String.Empty

        ''' <summary>
        ''' Dichtungssystem
        ''' </summary>
        Private m_sDichtSystem As String = String.Empty

        ''' <summary>
        ''' Verglasungvariante  z.B
        ''' </summary>
        Private m_sVerglVariante As String = String.Empty

        ''' <summary>
        ''' Sprache
        ''' </summary>
        Private m_sSpracheGP As String = String.Empty

        ''' <summary>
        ''' Rollladenhersteller
        ''' </summary>
        Private m_sRollHersteller As String = String.Empty

        ''' <summary>
        ''' Both arrays are already allocated here because field initializers run before the
        ''' constructor body. The constructor only sets their starting contents through
        ''' Utility.Initialize: False for the eight flags and String.Empty for the seventeen
        ''' date/time slots.
        ''' </summary>
        Public Sub New()
            Utility.Initialize(bStammdatenInitialisieren, False)
            Utility.Initialize(sDatumZeit, String.Empty)
        End Sub

        ''' <summary>
        ''' Wurde die Stammdatenbank geöffnet
        ''' </summary>
        Public Property bStammdatenInitialisieren As Boolean()
            Get
                ' Returns the internal array itself, so writing bStammdatenInitialisieren(i) =
                ' True changes this instance directly without going through the setter.
                Return m_bStammdatenInitialisieren
            End Get
            Set(value As Boolean())
                ' A Nothing array is rejected outright rather than treated as all False.
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' The length check keeps the eight-slot layout that Dim (7) creates. Assigning a
                ' seven- or nine-element array throws ArgumentOutOfRangeException before anything
                ' is copied.
                If m_bStammdatenInitialisieren.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                ' Copies values into the existing array instead of storing the caller's array, so
                ' later changes to the caller's array do not reach this instance.
                Array.Copy(value, m_bStammdatenInitialisieren, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Datum und Zeit des Aufrufes für LASTK, LASTP, LASTT
        ''' </summary>
        Public Property sDatumZeit As String()
            Get
                ' Behaves like the flags array: indexing the returned array writes straight into
                ' this instance.
                Return m_sDatumZeit
            End Get
            Set(value As String())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' Dim (16) makes seventeen slots, so only a seventeen-element array passes. A
                ' sixteen-element array throws and leaves the stored strings untouched.
                If m_sDatumZeit.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                ' String references are copied. Because .NET strings are immutable, sharing them
                ' with the caller's array has no visible effect.
                Array.Copy(value, m_sDatumZeit, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Profilgruppe
        ''' </summary>
        Public Property sProfGruppeH As String
            Get
                Return m_sProfGruppeH
            End Get
            Set(value As String)
                ' Each string setter rejects Nothing with ArgumentNullException, which keeps the
                ' never-null rule begun by the String.Empty field initializers. An empty string is
                ' accepted.
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_sProfGruppeH = value
            End Set
        End Property

        ''' <summary>
        ''' GRUPPEF
        ''' </summary>
        Public Property sGlasDatei As String
            Get
                Return m_sGlasDatei
            End Get
            Set(value As String)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_sGlasDatei = value
            End Set
        End Property

        ''' <summary>
        ''' MPRLST
        ''' </summary>
        Public Property sMatPrListe As String
            Get
                Return m_sMatPrListe
            End Get
            Set(value As String)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_sMatPrListe = value
            End Set
        End Property

        ''' <summary>
        ''' BESCHL
        ''' </summary>
        Public Property sBeschlag As String
            Get
                Return m_sBeschlag
            End Get
            Set(value As String)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_sBeschlag = value
            End Set
        End Property

        ''' <summary>
        ''' MATERK
        ''' </summary>
        Public Property sMaterialK As String
            Get
                Return m_sMaterialK
            End Get
            Set(value As String)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_sMaterialK = value
            End Set
        End Property

        ''' <summary>
        ''' GRUPPEK                ' Profilgruppe  Kalkulation
        ''' </summary>
        Public Property sProfGruppeK As String
            Get
                Return m_sProfGruppeK
            End Get
            Set(value As String)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_sProfGruppeK = value
            End Set
        End Property

        ''' <summary>
        ''' Serie
        ''' </summary>
        Public Property sSerie As String
            Get
                Return m_sSerie
            End Get
            Set(value As String)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_sSerie = value
            End Set
        End Property

        ''' <summary>
        ''' Dichtungssystem
        ''' </summary>
        Public Property sDichtSystem As String
            Get
                Return m_sDichtSystem
            End Get
            Set(value As String)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_sDichtSystem = value
            End Set
        End Property

        ''' <summary>
        ''' Verglasungvariante  z.B
        ''' </summary>
        Public Property sVerglVariante As String
            Get
                Return m_sVerglVariante
            End Get
            Set(value As String)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_sVerglVariante = value
            End Set
        End Property

        ''' <summary>
        ''' Sprache
        ''' </summary>
        Public Property sSpracheGP As String
            Get
                Return m_sSpracheGP
            End Get
            Set(value As String)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_sSpracheGP = value
            End Set
        End Property

        ''' <summary>
        ''' Rollladenhersteller
        ''' </summary>
        Public Property sRollHersteller As String
            Get
                Return m_sRollHersteller
            End Get
            Set(value As String)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_sRollHersteller = value
            End Set
        End Property

        ''' <summary>
        ''' Builds a fresh instance, whose constructor has already set up both arrays, and then
        ''' overwrites its values with this instance's values.
        ''' </summary>
        Public Function Clone() As VergleichsGrunddaten Implements ISimpleCloneable(Of VergleichsGrunddaten).Clone
            Dim t As New VergleichsGrunddaten
            ' Private fields of another instance of the same class are reachable here, so the
            ' flags go straight into t's own array. The clone therefore does not share the array
            ' with this instance.
            Array.Copy(m_bStammdatenInitialisieren, t.m_bStammdatenInitialisieren, m_bStammdatenInitialisieren.Length)
            t.bKantelGelesen = bKantelGelesen
            ' Utility.Clone receives the clone's live date/time array as its target, so whatever
            ' it writes ends up in t rather than in this instance.
            Utility.Clone(m_sDatumZeit, t.sDatumZeit)
            ' The string copies go through the public setters, so the null check runs again. It
            ' cannot fire here, because this instance's strings are never Nothing.
            t.sProfGruppeH = sProfGruppeH
            t.sGlasDatei = sGlasDatei
            t.sMatPrListe = sMatPrListe
            t.sBeschlag = sBeschlag
            t.sMaterialK = sMaterialK
            t.sProfGruppeK = sProfGruppeK
            t.sSerie = sSerie
            t.sDichtSystem = sDichtSystem
            t.sVerglVariante = sVerglVariante
            t.sSpracheGP = sSpracheGP
            t.sRollHersteller = sRollHersteller
            Return t
        End Function
    End Class

End Namespace
