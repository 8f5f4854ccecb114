Namespace Types

    ''' <summary>
    ''' Kantendatenstruktur .
    ''' </summary>
    Public NotInheritable Class TKKkante
        Implements ISimpleCloneable(Of TKKkante)

        ''' <summary>Koordinate des Mitte-Mittepunktes der Falz- bzw. Durchschlagsrichtung der Ecke oder der Kantenbearbeitung. Werden von der Stückliste erzeugt.</summary>      
        Private m_tKoord As New echtkoord

        ''' <summary>Koordinate des Mitte-Mittepunktes der Falz- bzw. Durchschlagsrichtung der Ecke oder der Kantenbearbeitung auf dem Hauptprofil.</summary>        
        Private m_tKoordHauptprofil As New echtkoord

        ''' <summary>Koordinate des Mitte-Mittepunktes der Falz- bzw. Durchschlagsrichtung des ersten Knoten ohne Hauptprofilverschiebung.</summary>       
        Private m_tKoordHauptprofilAchse As New echtkoord

        ''' <summary>Breite des Einzelenteiles bezogen auf den Mitte-Mittepunkt.</summary>
        Private m_eMpx As Single

        ''' <summary>Höhe des Einzelenteiles bezogen auf den Mitte-Mittepunkt.</summary>
        Private m_eMpy As Single

        ''' <summary>Radius inkl. Materialzugabe in x-, y- Richtung an der Ecke bzw. Radius an Einzelteil.</summary>
        Private m_eRadius As Single

        ''' <summary>
        '''   Ist=true, wenn für die Koordinate des Mitte-Mittepunktes der Falz- bzw. Durchschlagsrichtung der Kante (tKoord) werte vorliegen.
        '''   Wird von allen Routinen, die werte für die Koordinate des Mitte-Mittepunktes von der Stückliste holen, auf False gesetzt, und für die Routine nach Berechnung der Mitte-Mittepunkte vorausgesetzt.
        ''' </summary>
        Private m_bKoordOk As Boolean

        ''' <summary>Ist=true, wenn für die Koordinate des Mitte-Mittepunktes der Falz- bzw. Durchschlagsrichtung der Kante am Hauptprofil (tKoordHauptprofil) werte vorliegen. Wird immer auf False gesetzt.</summary>
        Private m_bKoordHauptprofilOk As Boolean = False

        ''' <summary>Ist true wenn die Kante Teil einer Kopplung ist.</summary>
        Private m_bKopplung As Boolean = False

        ''' <summary>Laufende Kantenbearbeitungs-Nr. als Start-Kante .</summary>
        Private m_iStart As Short

        ''' <summary>Laufende Kantenbearbeitungs-Nr. als End-Kante.</summary>
        Private m_iEnde As Short

        ''' <summary>Fix (1), elastisch (2) (bzw. semi-elastisch (3)) .</summary>
        Private m_iFixeLage As Short

        ''' <summary>Knotenbearbeitungs-Nr. am Knoten am Kantenanfang  (bzgl. Bearbeitungsdatei).</summary>
        Private m_iKnotenStart As Short = 0

        ''' <summary>Knotenbearbeitungs-Nr. am Knoten am Kantenende  (bzgl. Bearbeitungsdatei).</summary>
        Private m_iKnotenEnde As Short = 0

        ''' <summary>Lage des Bockpfosten.</summary>
        Private m_iBockPfostenLage As Short

        ''' <summary>Zweiter Teil der Kantenbezeichnung - Kantennummer.</summary>
        Private m_sId As String = String.Empty

        ''' <summary>Gibt an, ob die Kantenbearbeitungskoordinaten um 180° gedreht sind, weil sie so von der KLK Stückliste geliefert werden. Diese Kanten sind Kopplungsfeldersätze.</summary>
        ''' <remarks>Nur in TCAD verwendet</remarks>
        Private m_bKoordRichtungGedreht As Boolean = False

        ''' <summary>
        ''' All three echtkoord fields are created by their initialisers, and the setters reject
        ''' Nothing, so none of the coordinate getters ever returns Nothing.
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>  Koordinate des Mitte-Mittepunktes der Falz- bzw. Durchschlagsrichtung der Ecke oder der Kantenbearbeitung. Werden von der Stückliste erzeugt.</summary>
        Public Property tKoord() As echtkoord
            Get
                Return Me.m_tKoord
            End Get
            Set(ByVal Value As echtkoord)
                ' Stores the given reference; the caller and this edge then share the same
                ' echtkoord, and later changes through either are visible to both.
                If Value Is Nothing Then
                    Throw New ArgumentNullException("value")
                Else
                    Me.m_tKoord = Value
                End If
            End Set
        End Property

        ''' <summary>  Koordinate des Mitte-Mittepunktes der Falz- bzw. Durchschlagsrichtung der Ecke oder der Kantenbearbeitung auf dem Hauptprofil.</summary>
        Public Property tKoordHauptprofil() As echtkoord
            Get
                Return Me.m_tKoordHauptprofil
            End Get
            Set(ByVal Value As echtkoord)
                If Value Is Nothing Then
                    Throw New ArgumentNullException("value")
                Else
                    Me.m_tKoordHauptprofil = Value
                End If
            End Set
        End Property

        ''' <summary>  Koordinate des Mitte-Mittepunktes der Falz- bzw. Durchschlagsrichtung des ersten Knoten ohne Hauptprofilverschiebung.</summary>
        Public Property tKoordHauptprofilAchse() As echtkoord
            Get
                Return Me.m_tKoordHauptprofilAchse
            End Get
            Set(ByVal Value As echtkoord)
                If Value Is Nothing Then
                    Throw New ArgumentNullException("value")
                Else
                    Me.m_tKoordHauptprofilAchse = Value
                End If
            End Set
        End Property

        ''' <summary>Breite des Einzelenteiles bezogen auf den Mitte-Mittepunkt.</summary>
        Public Property eMpX() As Single
            Get
                Return Me.m_eMpx
            End Get
            Set(ByVal Value As Single)
                Me.m_eMpx = Value
            End Set
        End Property

        ''' <summary>Höhe des Einzelenteiles bezogen auf den Mitte-Mittepunkt.</summary>
        Public Property eMpY() As Single
            Get
                Return Me.m_eMpy
            End Get
            Set(ByVal Value As Single)
                Me.m_eMpy = Value
            End Set
        End Property

        ''' <summary>  Radius inkl. Materialzugabe in x-, y- Richtung an der Ecke bzw. Radius an Einzelteil.</summary>
        Public Property eRadius() As Single
            Get
                Return Me.m_eRadius
            End Get
            Set(ByVal Value As Single)
                Me.m_eRadius = Value
            End Set
        End Property

        ''' <summary>   Ist=true, wenn für die Koordinate des Mitte-Mittepunktes der Falz- bzw. Durchschlagsrichtung der Kante (tKoord) werte vorliegen.
        ''' Wird von allen Routinen, die werte für die Koordinate des Mitte-Mittepunktes von der Stückliste holen, auf False gesetzt, und für die Routine nach Berechnung der Mitte-Mittepunkte vorausgesetzt.</summary>
        Public Property bKoordOk() As Boolean
            Get
                ' bKoordOk is a plain flag; setting tKoord does not change it, so callers have to
                ' keep the two in step.
                Return Me.m_bKoordOk
            End Get
            Set(ByVal Value As Boolean)
                Me.m_bKoordOk = Value
            End Set
        End Property

        ''' <summary>  Ist=true, wenn für die Koordinate des Mitte-Mittepunktes der Falz- bzw. Durchschlagsrichtung der Kante am Hauptprofil (tKoordHauptprofil) werte vorliegen.
        ''' Wird immer auf False gesetzt. </summary>
        Public Property bKoordHauptprofilOk() As Boolean
            Get
                Return Me.m_bKoordHauptprofilOk
            End Get
            Set(ByVal Value As Boolean)
                Me.m_bKoordHauptprofilOk = Value
            End Set
        End Property

        ''' <summary>  Ist true wenn die Kante Teil einer Kopplung ist.</summary>
        Public Property bKopplung() As Boolean
            Get
                Return Me.m_bKopplung
            End Get
            Set(ByVal Value As Boolean)
                Me.m_bKopplung = Value
            End Set
        End Property

        ''' <summary>
        ''' Gibt an, ob die Kantenbearbeitungskoordinaten um 180° gedreht sind, weil sie so von der KLK Stückliste geliefert werden.
        ''' Diese Kanten sind Kopplungsfeldersätze.
        ''' </summary>
        ''' <remarks>Nur in TCAD verwendet</remarks>
        Public Property bKoordRichtungGedreht() As Boolean
            Get
                Return Me.m_bKoordRichtungGedreht
            End Get
            Set(ByVal Value As Boolean)
                Me.m_bKoordRichtungGedreht = Value
            End Set
        End Property


        ''' <summary>  Laufende Kantenbearbeitungs-Nr. als Start-Kante .</summary>
        Public Property iStart() As Short
            Get
                Return Me.m_iStart
            End Get
            Set(ByVal Value As Short)
                Me.m_iStart = Value
            End Set
        End Property

        ''' <summary>Laufende Kantenbearbeitungs-Nr. als End-Kante. </summary>
        Public Property iEnde() As Short
            Get
                Return Me.m_iEnde
            End Get
            Set(ByVal Value As Short)
                Me.m_iEnde = Value
            End Set
        End Property

        ''' <summary>Fix (1), elastisch (2) (bzw. semi-elastisch (3). </summary>
        Public Property iFixeLage() As Short
            Get
                Return Me.m_iFixeLage
            End Get
            Set(ByVal Value As Short)
                Me.m_iFixeLage = Value
            End Set
        End Property

        ''' <summary>Knotenbearbeitungs-Nr. am Knoten am Kantenanfang  (bzgl. Bearbeitungsdatei).</summary>
        Public Property iKnotenStart() As Short
            Get
                Return Me.m_iKnotenStart
            End Get
            Set(ByVal Value As Short)
                ' Write-once: a value is taken only while the field is still 0. Setting 5 and then
                ' 7 leaves 5, without any error. Setting 0 leaves the field open for a later
                ' value, and a nonzero value can never be reset to 0 through this property.
                If Me.m_iKnotenStart = 0 Then Me.m_iKnotenStart = Value
            End Set
        End Property

        ''' <summary>Knotenbearbeitungs-Nr. am Knoten am Kantenende  (bzgl. Bearbeitungsdatei). </summary>
        Public Property iKnotenEnde() As Short
            Get
                Return Me.m_iKnotenEnde
            End Get
            Set(ByVal Value As Short)
                ' Same write-once rule as iKnotenStart: only the first nonzero value sticks, and
                ' later assignments are ignored silently.
                If Me.m_iKnotenEnde = 0 Then Me.m_iKnotenEnde = Value
            End Set
        End Property


        ''' <summary>
        ''' Lage des Bockpfosten
        ''' 0: bedeutet, die Lage muß noch neu bestimmt werden.
        ''' 1: Bockpfosen ist auf diesem Teil des Profils positioniert. 
        ''' -1: Bockpfosen ist nicht auf diesem Teil des Profils positioniert.
        ''' </summary>
        Public Property iBockPfostenLage() As Short
            Get
                Return Me.m_iBockPfostenLage
            End Get
            Set(ByVal Value As Short)
                ' Only the undetermined state 0 accepts a new value. Once 1 or -1 is stored, it
                ' stays, and the property cannot be set back to 0 to request a new determination.
                If Me.m_iBockPfostenLage = 0 Then Me.m_iBockPfostenLage = Value
            End Set
        End Property

        ''' <summary>Zweiter Teil der Kantenbezeichnung - Kantennummer.</summary>
        ''' <exception cref="System.ArgumentNullException">Value is Nothing</exception>
        Public Property sId() As String
            Get
                Return Me.m_sId
            End Get
            Set(ByVal Value As String)
                ' Only Nothing is rejected; an empty string is accepted as a valid edge number.
                If Value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                Me.m_sId = Value
            End Set
        End Property

        Public Function Clone() As TKKkante Implements ISimpleCloneable(Of TKKkante).Clone
            ' The object initialiser assigns through the setters of a new instance. The three
            ' write-once properties still hold 0 there, so they take the source values. The
            ' coordinates are cloned because the setters keep references, and assigning Me.tKoord
            ' would share it between original and copy.
            Return New TKKkante() With {
                .tKoord = Me.tKoord.Clone(),
                .tKoordHauptprofil = Me.tKoordHauptprofil.Clone(),
                .tKoordHauptprofilAchse = Me.tKoordHauptprofilAchse.Clone(),
                .eMpX = Me.eMpX,
                .eMpY = Me.eMpY,
                .eRadius = Me.eRadius,
                .bKoordOk = Me.bKoordOk,
                .bKoordHauptprofilOk = Me.bKoordHauptprofilOk,
                .bKopplung = Me.bKopplung,
                .iStart = Me.iStart,
                .iEnde = Me.iEnde,
                .iFixeLage = Me.iFixeLage,
                .iKnotenStart = Me.iKnotenStart,
                .iKnotenEnde = Me.iKnotenEnde,
                .iBockPfostenLage = Me.iBockPfostenLage,
                .sId = Me.sId,
                .bKoordRichtungGedreht = Me.bKoordRichtungGedreht
            }
        End Function

    End Class

End Namespace
