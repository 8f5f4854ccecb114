Namespace Types

    ''' <summary>
    ''' Datenstruktur für Knoten.
    ''' </summary>
    Public NotInheritable Class TKKknoten
        Implements ISimpleCloneable(Of TKKknoten)

        ''' <summary>X-Koordinate.</summary>
        Private m_eX As Single

        ''' <summary>Y-Koordinate.</summary>
        Private m_eY As Single

        ''' <summary>Eckenummer.</summary>
        Private m_iEckNr As Short

        ''' <summary>Pointer auf die erste Kantenbearbeitung <see cref="Telbetra.Construction.Types.TKKkante">TKKkante</see>  in dieses Knoten.</summary>
        Private m_iStartK As Short

        ''' <summary>Pointer auf die letzte Kantenbearbeitung <see cref="Telbetra.Construction.Types.TKKkante">TKKkante</see>  in dieses Knoten.</summary>
        Private m_iEndeK As Short

        ''' <summary>Pointer auf die erste Profilbearbeitung <see cref="Telbetra.Construction.Types.TKKprofil">TKKprofil</see>  in dieses Knoten. Pointer auf die erste Bearbeitung im Feld tKProfil.</summary>
        Private m_iStartP As Short

        ''' <summary>Pointer auf die letzte Profilbearbeitung <see cref="Telbetra.Construction.Types.TKKprofil">TKKprofil</see>  in dieses Knoten.</summary>
        Private m_iEndeP As Short

        ''' <summary>Flag, ob hier ein Profilende in Falzrichtung durch einen Bockpfosten 2-Pkt 06 verhindert wird.</summary>
        Private m_i2PktBockDurch As Short

        ''' <summary>Ist=true, wenn dieser Knoten als Pfostensonderfeld (Verstärkung) definiert ist.</summary>
        Private m_bPfostenSonder As Boolean

        ''' <summary>Ist true, wenn an dieser Zweipunktechte ein m_3Bockpfosten angesetzt wird.</summary>
        Private m_b2PktBockM As Boolean

        ''' <summary>
        ''' X-Koordinate.
        ''' </summary>
        Public Property eX() As Single
            Get
                Return Me.m_eX
            End Get
            Set(ByVal Value As Single)
                ' eX and eY are Single, with about seven significant decimal digits, so
                ' coordinates computed along different paths should be compared with a tolerance
                ' rather than with =.
                Me.m_eX = Value
            End Set
        End Property

        ''' <summary>
        ''' Y-Koordinate.
        ''' </summary>
        Public Property eY() As Single
            Get
                Return Me.m_eY
            End Get
            Set(ByVal Value As Single)
                Me.m_eY = Value
            End Set
        End Property

        ''' <summary>
        ''' Eckenummer
        ''' </summary>
        Public Property iEckNr() As Short
            Get
                Return Me.m_iEckNr
            End Get
            Set(ByVal Value As Short)
                Me.m_iEckNr = Value
            End Set
        End Property

        ''' <summary>
        ''' Pointer auf die erste Kantenbearbeitung in dieses Knoten.
        ''' </summary>
        Public Property iStartK() As Short
            Get
                Return Me.m_iStartK
            End Get
            Set(ByVal Value As Short)
                Me.m_iStartK = Value
            End Set
        End Property

        ''' <summary>
        ''' Pointer auf die letzte Kantenbearbeitung in dieses Knoten.
        ''' </summary>
        Public Property iEndeK() As Short
            Get
                Return Me.m_iEndeK
            End Get
            Set(ByVal Value As Short)
                Me.m_iEndeK = Value
            End Set
        End Property

        ''' <summary>
        ''' Pointer auf die erste Profilbearbeitung <see cref="Telbetra.Construction.Types.TKKprofil">TKKprofil</see>  in dieses Knoten. Pointer auf die erste Bearbeitung im Feld tKProfil.
        ''' </summary>
        Public Property iStartP() As Short
            Get
                Return Me.m_iStartP
            End Get
            Set(ByVal Value As Short)
                Me.m_iStartP = Value
            End Set
        End Property

        ''' <summary>
        ''' Pointer auf die letzte Profilbearbeitung <see cref="Telbetra.Construction.Types.TKKprofil">TKKprofil</see>  in dieses Knoten.
        ''' </summary>
        Public Property iEndeP() As Short
            Get
                Return Me.m_iEndeP
            End Get
            Set(ByVal Value As Short)
                Me.m_iEndeP = Value
            End Set
        End Property

        ''' <summary>
        ''' Flag, ob hier ein Profilende in Falzrichtung durch einen Bockpfosten (2-Pkt 06) verhindert wird.
        ''' </summary>
        Public Property i2PktBockDurch() As Short
            Get
                ' Stored as a Short and not as a Boolean; the setter accepts any Short value, not
                ' only 0 and 1.
                Return Me.m_i2PktBockDurch
            End Get
            Set(ByVal Value As Short)
                Me.m_i2PktBockDurch = Value
            End Set
        End Property

        ''' <summary>Ist=true, wenn dieser Knoten als Pfostensonderfeld (Verstärkung) definiert ist.</summary>
        Public Property bPfostenSonder() As Boolean
            Get
                Return Me.m_bPfostenSonder
            End Get
            Set(ByVal Value As Boolean)
                Me.m_bPfostenSonder = Value
            End Set
        End Property

        ''' <summary>Ist true, wenn an dieser Zweipunktechte ein m_3Bockpfosten angesetzt wird.</summary>
        Public Property b2PktBockM() As Boolean
            Get
                Return Me.m_b2PktBockM
            End Get
            Set(ByVal Value As Boolean)
                Me.m_b2PktBockM = Value
            End Set
        End Property

        ''' <summary>
        ''' Copies all ten fields as plain values. iStartK, iEndeK, iStartP and iEndeP are Short
        ''' indices, not object references, so the clone still points at the same edge and profile
        ''' entries as the original. Cloning a node copies none of those entries.
        ''' </summary>
        Public Function Clone() As TKKknoten Implements ISimpleCloneable(Of TKKknoten).Clone
            Return New TKKknoten() With {
                .eX = Me.eX,
                .eY = Me.eY,
                .iEckNr = Me.iEckNr,
                .iStartK = Me.iStartK,
                .iEndeK = Me.iEndeK,
                .iStartP = Me.iStartP,
                .iEndeP = Me.iEndeP,
                .i2PktBockDurch = Me.i2PktBockDurch,
                .bPfostenSonder = Me.bPfostenSonder,
                .b2PktBockM = Me.b2PktBockM
            }
        End Function
    End Class

End Namespace
