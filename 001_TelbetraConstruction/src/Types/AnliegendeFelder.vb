Imports Telbetra.Framework

Namespace Types

    ''' <summary>
    ''' Stellt die Anliegenden Felder eines Fensters bereit
    ''' </summary>
    Public NotInheritable Class AnliegendeFelder
        Implements ISimpleCloneable(Of AnliegendeFelder)

        ''' <summary>
        ''' These lengths (11, 8, 3 and 3) are the only place the sizes are set. Each setter
        ''' rebuilds its FixedString with the field's current Length, so assignments never change
        ''' the size.
        ''' </summary>
        Private m_sKbezFalz As Text.FixedString = New Text.FixedString(11)
        Private m_sSkizze As Text.FixedString = New Text.FixedString(8)
        Private m_sPrgrNr As Text.FixedString = New Text.FixedString(3)
        Private m_sKantForm As Text.FixedString = New Text.FixedString(3)

        ''' <summary>
        ''' Zeiger auf das Standardprofil
        ''' </summary>
        Public Property iStdPtr As Short

        ''' <summary>
        ''' Kennung der Kombination (RD=Rund, nix = Quadrat, EL=elliptisch, BO=Bogen
        ''' </summary>
        Public Property iKenn As Short

        ''' <summary>
        ''' Feldnummer der Kombination
        ''' </summary>
        Public Property iFeldNr As Short

        ''' <summary>
        ''' Angefügte Seite an die anliegende Kombination
        ''' </summary>
        Public Property iFeldSeite As Short

        ''' <summary>
        ''' Koordinate in x-Richtung der anliegenden Kombination
        ''' </summary>
        Public Property eax As Single

        ''' <summary>
        ''' Koordinate in y-Richtung der anliegenden Kombination
        ''' </summary>
        Public Property eay As Single

        ''' <summary>
        ''' Koordinate in x-Richtung der anliegenden Kombination zur Sortierung
        ''' </summary>
        Public Property eSortAx As Single

        ''' <summary>
        ''' Koordinate in y-Richtung der anliegenden Kombination zur Sortierung
        ''' </summary>
        Public Property eSortAy As Single

        ''' <summary>
        ''' Anliegende Feldnummer zur Suche
        ''' </summary>
        Public Property iSuchFeldNr As Short

        ''' <summary>
        ''' Falzkennbezeichnung
        ''' </summary>
        Public Property sKbezFalz As Text.FixedString
            Get
                Return m_sKbezFalz
            End Get
            Set(value As Text.FixedString)
                ' Nothing is refused, so the backing field is never Nothing and the getter can be
                ' used without a check. Clone relies on this when it calls Clone on each
                ' FixedString.
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' Built with this field's existing Length, not the length of value, so the size
                ' stays fixed whatever value is assigned.
                m_sKbezFalz = New Text.FixedString(m_sKbezFalz.Length, value)
            End Set
        End Property

        ''' <summary>
        ''' Anliegende Skizze
        ''' </summary>
        Public Property sSkizze As Text.FixedString
            Get
                Return m_sSkizze
            End Get
            Set(value As Text.FixedString)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_sSkizze = New Text.FixedString(m_sSkizze.Length, value)
            End Set
        End Property

        ''' <summary>
        ''' Anliegende Gruppen
        ''' </summary>
        Public Property sPrgrNr As Text.FixedString
            Get
                Return m_sPrgrNr
            End Get
            Set(value As Text.FixedString)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_sPrgrNr = New Text.FixedString(m_sPrgrNr.Length, value)
            End Set
        End Property

        Public Property sKantForm As Text.FixedString
            Get
                Return m_sKantForm
            End Get
            Set(value As Text.FixedString)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_sKantForm = New Text.FixedString(m_sKantForm.Length, value)
            End Set
        End Property

        Public Property eFalz As Single

        Public Property eZubrHob As Single

        Public Property eFalzTiefe As Single

        Public Property eFlgDicke As Single

        Public Property sFib As Char

#Region "ISimpleCloneable(Of AnliegendeFelder) Member"
        ''' <summary>
        ''' The FixedString members are cloned and then pass through the setters, which keep the
        ''' lengths of the new object's own fields. All other members are value types copied
        ''' directly.
        ''' </summary>
        Public Function Clone() As AnliegendeFelder Implements ISimpleCloneable(Of AnliegendeFelder).Clone
            Return New AnliegendeFelder With {
                .iStdPtr = iStdPtr,
                .iKenn = iKenn,
                .iFeldNr = iFeldNr,
                .iFeldSeite = iFeldSeite,
                .eax = eax,
                .eay = eay,
                .eSortAx = eSortAx,
                .eSortAy = eSortAy,
                .iSuchFeldNr = iSuchFeldNr,
                .sKbezFalz = sKbezFalz.Clone(),
                .sSkizze = sSkizze.Clone(),
                .sPrgrNr = sPrgrNr.Clone(),
                .sKantForm = sKantForm.Clone(),
                .eFalz = eFalz,
                .eZubrHob = eZubrHob,
                .eFalzTiefe = eFalzTiefe,
                .eFlgDicke = eFlgDicke,
                .sFib = sFib
            }
        End Function
#End Region

    End Class
End Namespace
