Namespace Types

    ''' <summary>
    ''' Holds the counts for the node, edge, profile, joint, machining and split records. Each
    ''' counter is a Short, so the maximum is 32767. VB checks integer overflow by default, so for
    ''' example iKanten += 1 at 32767 throws OverflowException. The per-corner counters iAktKanten
    ''' and iAktProf are kept apart from the totals iKanten and iProf.
    ''' </summary>
    Public NotInheritable Class TKKzaehler
        Implements ISimpleCloneable(Of TKKzaehler)

        ''' <summary>Zähler für die Knotendatenstruktur <see cref="Telbetra.Construction.Types.TKKknoten">TKKknoten</see> .</summary>
        Private m_iKnoten As Short

        ''' <summary>Zähler für die Kantendatenstruktur der aktuellen Ecke <see cref="Telbetra.Construction.Types.TKKkante">TKKkante</see> .</summary>
        Private m_iAktKanten As Short

        ''' <summary>Zähler für die Profildatenstruktur der aktuellen Ecke <see cref="Telbetra.Construction.Types.TKKprofil">TKKprofil</see> .</summary>
        Private m_iAktProf As Short

        ''' <summary>Zähler für die Kantendatenstruktur <see cref="Telbetra.Construction.Types.TKKkante">TKKkante</see> .</summary>
        Private m_iKanten As Short

        ''' <summary>Zähler für die Profildatenstruktur <see cref="Telbetra.Construction.Types.TKKprofil">TKKprofil</see> .</summary>
        Private m_iProf As Short

        ''' <summary>Zähler für die Ecken im Feld tKeckverb. Zähler für Datenstruktur <see cref="Telbetra.Construction.Types.TKKeckverbindung">TKKeckverbindung</see> </summary>
        Private m_iVerb As Short

        ''' <summary>Zähler für die Kantenbearbeitungen der aktuellen Kante im Feld tKBear. Anzahl Kantenbearbeitungen <see cref="Telbetra.Construction.Types.TKKbearbeitung">TKKbearbeitung</see> .</summary>
        Private m_iBearb As Short

        ''' <summary>Zähler für die Datenstruktur der Profilteilung <see cref="Telbetra.Construction.Types.TKKprofilteilung">TKKprofilteilung</see> .</summary>
        Private m_iTeilung As Short

        ''' <summary>
        ''' Zähler für die Knotendatenstruktur.
        ''' </summary>
        Public Property iKnoten() As Short
            Get
                Return Me.m_iKnoten
            End Get
            Set(ByVal Value As Short)
                ' No range check: negative values and values above the actual number of entries
                ' are stored as given.
                Me.m_iKnoten = Value
            End Set
        End Property

        ''' <summary>
        ''' Zähler für die Kantendatenstruktur der aktuellen Ecke.
        ''' </summary>
        Public Property iAktKanten() As Short
            Get
                Return Me.m_iAktKanten
            End Get
            Set(ByVal Value As Short)
                Me.m_iAktKanten = Value
            End Set
        End Property

        ''' <summary>
        ''' Zähler für die Profildatenstruktur der aktuellen Ecke.
        ''' </summary>
        Public Property iAktProf() As Short
            Get
                Return Me.m_iAktProf
            End Get
            Set(ByVal Value As Short)
                Me.m_iAktProf = Value
            End Set
        End Property

        ''' <summary>
        ''' Zähler für die Kantendatenstruktur.
        ''' </summary>
        Public Property iKanten() As Short
            Get
                Return Me.m_iKanten
            End Get
            Set(ByVal Value As Short)
                Me.m_iKanten = Value
            End Set
        End Property

        ''' <summary>
        ''' Zähler für die Profildatenstruktur.
        ''' </summary>
        Public Property iProf() As Short
            Get
                Return Me.m_iProf
            End Get
            Set(ByVal Value As Short)
                Me.m_iProf = Value
            End Set
        End Property

        ''' <summary>Zähler für die Ecken im Feld tKeckverb. </summary>
        Public Property iVerb() As Short
            Get
                Return Me.m_iVerb
            End Get
            Set(ByVal Value As Short)
                Me.m_iVerb = Value
            End Set
        End Property

        ''' <summary>Zähler für die Kantenbearbeitungen der aktuellen Kante im Feld tKBear. </summary>
        Public Property iBearb() As Short
            Get
                Return Me.m_iBearb
            End Get
            Set(ByVal Value As Short)
                Me.m_iBearb = Value
            End Set
        End Property

        ''' <summary>Zähler für die Datenstruktur der Profilteilung. </summary>
        Public Property iTeilung() As Short
            Get
                Return m_iTeilung
            End Get
            Set(ByVal Value As Short)
                Me.m_iTeilung = Value
            End Set
        End Property

        ''' <summary>
        ''' Copies all eight counters. The clone is a snapshot and does not follow later changes of
        ''' the original.
        ''' </summary>
        Public Function Clone() As TKKzaehler Implements ISimpleCloneable(Of TKKzaehler).Clone
            Return New TKKzaehler() With {
                .iKnoten = Me.iKnoten,
                .iAktKanten = Me.iAktKanten,
                .iAktProf = Me.iAktProf,
                .iKanten = Me.iKanten,
                .iProf = Me.iProf,
                .iVerb = Me.iVerb,
                .iBearb = Me.iBearb,
                .iTeilung = Me.iTeilung
            }
        End Function

    End Class

End Namespace
