Namespace Types

    ''' <summary>
    ''' Daten, die aus dem EX-Box "Systeme" auf den Personal Server übertragen und 
    ''' dort weiter verwendet werden.
    ''' </summary>
    Public NotInheritable Class TKSbldsystemAllg
        Implements ISimpleCloneable(Of TKSbldsystemAllg)

        ''' <summary>
        ''' None of the Single limits in this class are range-checked. Zero, negative or NaN values
        ''' are stored as given.
        ''' </summary>
        Private m_eUfWert As Single                      'MindestPfostenAbstand

        Private m_eMinBreite As Single                   'Mindestbreite eines Elementes im Element-Editor

        Private m_eMinHoehe As Single                    'Mindesthöhe eines Elementes im Element-Editor

        Private m_eGrzwinkelGehrung As Single            'Benötigt ein Systemprofil einen Lichtbefehl, so muss der Grenzwinkel in 
        'abhängigkeit von der Kantenlänge interpoliert werden, erst dann steht dieser
        'Grenzwinkel, der größer sein kann als 25°, zur Verfügung

        Private m_bSystemAussenOeffnend As Boolean       'Strulktur als SHORT, da ANSI-C war, und in SHORTs-Archiven eine Reserve vorgehalten wurde

        Private m_bZusatzProfJeElement As Boolean

        Private m_bGehrungUeberFalz As Boolean

        Private m_bMehrlaeufig As Boolean                'Systeme bei bestimmten Holzsystemen, Falzverlauf

        Private m_iAnzSpuren As Short                    'definiert die Spur* die jeweils der höchsten Systemlinie angehängt wird. Damit sind die Elemente, die an der höchsten Systemlinie
        'aufsitzen bei mehrläufigen Systemen links des Elementes angesiedelt

        Private m_yEzDichtFlgFib As Byte                 'Wenn ungleich 0 dann sollen immer die Einzeldichtungen angebaut werden

        ''' <summary>
        ''' Kept as a Byte, because per the field comments any nonzero value switches the behaviour
        ''' on. Mapping it to Boolean would lose the stored value. The same applies to
        ''' yEzDichtFlgFib.
        ''' </summary>
        Private m_yAxDichtFlgFib As Byte                 'Wenn ungleich 0 dann sollen immer die Achsendichtungen angebaut werden

        Private m_sKbez As String = String.Empty         'Systemkurzbezeichnung benötigt, um FM5 von KS ansteuern zu können

        Private m_sBez As String = String.Empty          'Systembezeichnung

        Private m_sOnline As String = String.Empty

        Public Property eUfWert As Single
            Get
                Return m_eUfWert
            End Get
            Set(ByVal Value As Single)
                m_eUfWert = Value
            End Set
        End Property

        Public Property eMinBreite As Single
            Get
                Return m_eMinBreite
            End Get
            Set(ByVal Value As Single)
                m_eMinBreite = Value
            End Set
        End Property

        Public Property eMinHoehe As Single
            Get
                Return m_eMinHoehe
            End Get
            Set(ByVal Value As Single)
                m_eMinHoehe = Value
            End Set
        End Property

        Public Property eGrzwinkelGehrung As Single
            Get
                Return m_eGrzwinkelGehrung
            End Get
            Set(ByVal Value As Single)
                m_eGrzwinkelGehrung = Value
            End Set
        End Property

        Public Property bSystemAussenOeffnend As Boolean
            Get
                Return m_bSystemAussenOeffnend
            End Get
            Set(ByVal Value As Boolean)
                m_bSystemAussenOeffnend = Value
            End Set
        End Property

        Public Property bZusatzProfJeElement As Boolean
            Get
                Return m_bZusatzProfJeElement
            End Get
            Set(ByVal Value As Boolean)
                m_bZusatzProfJeElement = Value
            End Set
        End Property

        Public Property bGehrungUeberFalz As Boolean
            Get
                Return m_bGehrungUeberFalz
            End Get
            Set(ByVal Value As Boolean)
                m_bGehrungUeberFalz = Value
            End Set
        End Property

        Public Property bMehrlaeufig As Boolean
            Get
                Return m_bMehrlaeufig
            End Get
            Set(ByVal Value As Boolean)
                m_bMehrlaeufig = Value
            End Set
        End Property

        ''' <summary>
        ''' No range check. Negative or zero track counts are stored unchanged.
        ''' </summary>
        Public Property iAnzSpuren As Short
            Get
                Return m_iAnzSpuren
            End Get
            Set(ByVal Value As Short)
                m_iAnzSpuren = Value
            End Set
        End Property

        Public Property yEzDichtFlgFib As Byte
            Get
                Return m_yEzDichtFlgFib
            End Get
            Set(ByVal Value As Byte)
                m_yEzDichtFlgFib = Value
            End Set
        End Property

        Public Property yAxDichtFlgFib As Byte
            Get
                Return m_yAxDichtFlgFib
            End Get
            Set(ByVal Value As Byte)
                m_yAxDichtFlgFib = Value
            End Set
        End Property

        Public Property sKbez As String
            Get
                Return m_sKbez
            End Get
            Set(ByVal Value As String)
                ' Nothing is refused, so sKbez, sBez and sOnline are never null. An empty string
                ' passes.
                If (Value Is Nothing) Then Throw New ArgumentNullException("value")
                m_sKbez = Value
            End Set
        End Property

        Public Property sBez As String
            Get
                Return m_sBez
            End Get
            Set(ByVal Value As String)
                If (Value Is Nothing) Then Throw New ArgumentNullException("value")
                m_sBez = Value
            End Set
        End Property

        Public Property sOnline As String
            Get
                Return m_sOnline
            End Get
            Set(ByVal Value As String)
                If (Value Is Nothing) Then Throw New ArgumentNullException("value")
                m_sOnline = Value
            End Set
        End Property

        ''' <summary>
        ''' Copies all fourteen fields through the setters. The class holds no arrays, so the copy
        ''' shares no changeable state with the source. A field added to the class must also be
        ''' added here, or clones carry its default.
        ''' </summary>
        Public Function Clone() As TKSbldsystemAllg Implements ISimpleCloneable(Of TKSbldsystemAllg).Clone
            Dim oClone As New TKSbldsystemAllg()

            oClone.eUfWert = Me.eUfWert

            oClone.eMinBreite = Me.eMinBreite

            oClone.eMinHoehe = Me.eMinHoehe

            oClone.eGrzwinkelGehrung = Me.eGrzwinkelGehrung

            oClone.bSystemAussenOeffnend = Me.bSystemAussenOeffnend

            oClone.bZusatzProfJeElement = Me.bZusatzProfJeElement

            oClone.bGehrungUeberFalz = Me.bGehrungUeberFalz

            oClone.bMehrlaeufig = Me.bMehrlaeufig

            oClone.iAnzSpuren = Me.iAnzSpuren

            oClone.yEzDichtFlgFib = Me.yEzDichtFlgFib

            oClone.yAxDichtFlgFib = Me.yAxDichtFlgFib

            oClone.sKbez = Me.sKbez

            oClone.sBez = Me.sBez

            oClone.sOnline = Me.sOnline

            Return oClone

        End Function


    End Class
End Namespace
