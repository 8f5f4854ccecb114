Option Strict On
Option Explicit On

Namespace Types

    ''' <summary>
    ''' Datenstruktur für Profile.
    ''' </summary>
    Public NotInheritable Class TKKprofil
        Implements ISimpleCloneable(Of TKKprofil)

        ''' <summary>Koordinate des Profilmittelpunktes. Wird von der Struktur des Profiles im Profilkatalog übertragen.</summary>
        Private m_tKoord As New echtkoord

        ''' <summary>Laufende Profillagennummer LSp , falls dem Profil eine andere Lage als die seiner Bezeichnung zuzuordnen ist.</summary>
        Private m_lLspNr As Integer

        ''' <summary>Flag, ob der Profilkatalogdatei (PK) die Anweisung ONLY180, ONLY90, ONLY0 oder GEDREHT für dieses Profil vorliegt.</summary>
        Private m_bGedreht As Boolean

        ''' <summary>Flag, ob dieses Profil vom anderen Profil im Profilkatalog abgeleitet wurde und deshalb nicht geschnitten werden darf.</summary>
        Private m_bGeteiltesProfil As Boolean

        ''' <summary>
        ''' Id-Nummer, Stamm-Nr. der Technologie (Anzahl) Schnittverlauf Profil/Technologie1 (Anzahl) Schnittverlauf Profil/Technologie2 (Anzahl) Schnittverlauf Profil/Technologie3 1/2 WP 6): Werkzeug.
        ''' </summary>
        Private m_iId(2) As Short

        ''' <summary>Pointer auf erste Profil- bzw. Kantenverbindung <see cref="Telbetra.Construction.Types.TKKAnschluss">TKKAnschluss</see>  der vier Ecken (Träger P1: linke obere Ecke. P2: rechte obere Ecke P3: linke untere Ecke. P4: rechte untere Ecke).</summary>
        Private m_iPtrEckVb(2) As Short

        ''' <summary>Nummer des Profildurchlaufes, wobei nur der linke (groesserem Profil zugeordnete) Teil geradzahlig (2,4,6....)</summary>
        Private m_iDurchlauf As Short

        ''' <summary>
        ''' Profillage zum Profildurchlauf   0 = 0°   1 = 180
        ''' </summary>
        Private m_iLage As Short

        ''' <summary>Wandstärke des Profiles im Profilkatalog</summary>
        Private m_iWptr As Short

        ''' <summary>Zargenstärke des Profiles im Profilkatalog</summary>
        Private m_iZptr As Short

        ''' <summary>Pointer auf den Knoten <see cref="TKKknoten">Telbetra.Construction.Types.TKKknoten</see>  an dem sich bei den Stumpfstoß-Profilstirnflächen eine Aufdoppelung befindet</summary>
        Private m_iPtrKT As Short

        ''' <summary>
        ''' iId and iPtrEckVb are both declared with (2), i.e. three elements each, indices 0 to 2.
        ''' The setters below accept only arrays of that length.
        ''' </summary>
        Public Sub New()
            Utility.Initialize(iId, 0S)
            Utility.Initialize(iPtrEckVb, 0S)
        End Sub

        ''' <summary>Koordinate des Profilmittelpunktes. Wird von der Struktur des Profiles im Profilkatalog übertragen.</summary>
        ''' <exception cref="System.ArgumentNullException">Value is Nothing</exception>
        Public Property tKoord() As echtkoord
            Get
                ' Returns the stored reference; changes to the returned echtkoord change this
                ' profile.
                Return Me.m_tKoord
            End Get
            Set(ByVal Value As echtkoord)
                If Value Is Nothing Then
                    Throw New ArgumentNullException("value")
                Else
                    Me.m_tKoord = Value
                End If
            End Set
        End Property

        ''' <summary>Laufende Profillagennummer LSp , falls dem Profil eine andere Lage als die seiner Bezeichnung zuzuordnen ist.</summary>
        Public Property lLspNr() As Integer
            Get
                ' lLspNr is an Integer, while the other numbers here are Short. Values above 32767
                ' do not fit a Short, and CShort throws OverflowException for them.
                Return Me.m_lLspNr
            End Get
            Set(ByVal Value As Integer)
                Me.m_lLspNr = Value
            End Set
        End Property

        ''' <summary>Flag, ob der Profilkatalogdatei (PK) die Anweisung ONLY180, ONLY90, ONLY0 oder GEDREHT für dieses Profil vorliegt.</summary>
        Public Property bGedreht() As Boolean
            Get
                Return Me.m_bGedreht
            End Get
            Set(ByVal Value As Boolean)
                Me.m_bGedreht = Value
            End Set
        End Property

        ''' <summary>Flag, ob dieses Profil vom anderen Profil im Profilkatalog abgeleitet wurde und deshalb nicht geschnitten werden darf.</summary>
        Public Property bGeteiltesProfil() As Boolean
            Get
                Return Me.m_bGeteiltesProfil
            End Get
            Set(ByVal Value As Boolean)
                Me.m_bGeteiltesProfil = Value
            End Set
        End Property

        ''' <summary>
        ''' Id-Nummer, Stamm-Nr. der Technologie (Anzahl) Schnittverlauf Profil/Technologie1 (Anzahl) Schnittverlauf Profil/Technologie2 (Anzahl) Schnittverlauf Profil/Technologie3 1/2 WP 6): Werkzeug.
        ''' </summary>
        ''' <exception cref="System.ArgumentNullException">Value is Nothing</exception>
        ''' <exception cref="System.ArgumentOutOfRangeException">Value.Length and iId.Length not equal</exception>
        Public Property iId() As Short()
            Get
                ' Returns the live array; element writes bypass the length check.
                Return Me.m_iId
            End Get
            Set(ByVal Value As Short())
                If Value Is Nothing Then
                    Throw New ArgumentNullException("value")
                ElseIf Me.m_iId.Length <> Value.Length Then
                    ' Exactly three elements are accepted. The values are copied, so the caller's
                    ' array stays independent of this profile.
                    Throw New ArgumentOutOfRangeException("value")
                Else
                    Array.Copy(Value, Me.m_iId, Value.Length)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Pointer auf erste Profil- bzw. Kantenverbindung der vier Ecken (Träger Pfosten Riegel) P1: linke obere Ecke. P2: rechte obere Ecke P3: linke untere Ecke. P4: rechte untere Ecke).
        ''' </summary>
        ''' <exception cref="System.ArgumentNullException">Value is Nothing</exception>
        ''' <exception cref="System.ArgumentOutOfRangeException">Value.Length and iId.Length not equal</exception>
        Public Property iPtrEckVb() As Short()
            Get
                Return Me.m_iPtrEckVb
            End Get
            Set(ByVal Value As Short())
                If Value Is Nothing Then
                    Throw New ArgumentNullException("value")
                ElseIf Me.m_iPtrEckVb.Length <> Value.Length Then
                    ' Like iId, iPtrEckVb accepts exactly three elements, indices 0 to 2.
                    Throw New ArgumentOutOfRangeException("value")
                Else
                    Array.Copy(Value, Me.m_iPtrEckVb, Value.Length)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Nummer des Profildurchlaufes, wobei nur der linke (groesserem Profil zugeordnete) Teil geradzahlig (2,4,6....)
        ''' </summary>
        Public Property iDurchlauf() As Short
            Get
                Return Me.m_iDurchlauf
            End Get
            Set(ByVal Value As Short)
                Me.m_iDurchlauf = Value
            End Set
        End Property

        ''' <summary>Profillage zum Profildurchlauf 0 = 0°  1 = 180</summary>
        Public Property iLage() As Short
            Get
                Return Me.m_iLage
            End Get
            Set(ByVal Value As Short)
                ' The setter accepts any Short; values other than 0 and 1 are stored unchanged.
                Me.m_iLage = Value
            End Set
        End Property

        ''' <summary>Wandstärke des Profiles im Profilkatalog.</summary>
        Public Property iWptr() As Short
            Get
                Return Me.m_iWptr
            End Get
            Set(ByVal Value As Short)
                Me.m_iWptr = Value
            End Set
        End Property

        ''' <summary>Zargenstärke des Profiles im Profilkatalog.</summary>
        Public Property iZptr() As Short
            Get
                Return Me.m_iZptr
            End Get
            Set(ByVal Value As Short)
                Me.m_iZptr = Value
            End Set
        End Property


        ''' <summary>
        ''' Pointer auf den Knoten <see cref="Telbetra.Construction.Types.TKKknoten">TKKknoten</see>  an dem sich bei den Stumpfstoß-Profilstirnflächen eine Aufdoppelung befindet.
        ''' </summary>
        Public Property iPtrKT() As Short
            Get
                Return Me.m_iPtrKT
            End Get
            Set(ByVal Value As Short)
                Me.m_iPtrKT = Value
            End Set
        End Property

        ''' <summary>
        ''' Erstellt eine Kopie der aktuellen Instanz.
        ''' </summary>
        ''' <returns>
        ''' Neue Instanz, Kopie der aktuellen Instanz.
        ''' </returns>
        Public Function Clone() As TKKprofil Implements ISimpleCloneable(Of TKKprofil).Clone
            ' tKoord is cloned because the setter keeps references. The two arrays are copied into
            ' the arrays the new instance already owns.
            Dim res As New TKKprofil
            res.tKoord = Me.tKoord.Clone
            res.lLspNr = Me.lLspNr
            res.bGedreht = Me.bGedreht
            res.bGeteiltesProfil = Me.bGeteiltesProfil
            Array.Copy(Me.iId, res.iId, Me.iId.Length)
            Array.Copy(Me.iPtrEckVb, res.iPtrEckVb, Me.iPtrEckVb.Length)
            res.iDurchlauf = Me.iDurchlauf
            res.iLage = Me.iLage
            res.iWptr = Me.iWptr
            res.iZptr = Me.iZptr
            ' iPtrKT is copied as an index, so the clone refers to the same node entry as the
            ' original.
            res.iPtrKT = Me.iPtrKT

            Return res
        End Function

    End Class

End Namespace
