Option Strict On
Option Explicit On

Namespace Types

    ''' <summary>
    ''' Enthält Informationen zu aktuell bearbeiten Kanten und Ecken während
    ''' der intelligenten Verbindungsverarbeitung.
    ''' </summary>
    Public NotInheritable Class TKKaktuell
        Implements ISimpleCloneable(Of TKKaktuell)

        ''' <summary>
        ''' Ids der Profile
        ''' </summary>
        Private m_iId(2) As Short

        ''' <summary>
        ''' Index im mixin Gelände
        ''' </summary>
        Private m_iDurchlauf As Short

        ''' <summary>
        ''' Profilnummer (1,2, Dichtung,PWA,Bauteil,Griff,decken, usw.)
        ''' </summary>
        Private m_iPtrProfil As Short

        ''' <summary>
        ''' Anzahl in tKKantenTeilstueckeM aufgezeichneter Teilstücke
        ''' </summary>
        Private m_iAnzProfilMit As Short

        ''' <summary>
        ''' Erlaubnis zum Ansetzen der Nachbarkante (TRUE != VERBOTEN)
        ''' </summary>
        Private m_bAMsetzen(1) As Boolean

        ''' <summary>
        ''' Senkrechter Baukasten (bYVerb bei Bearbeitung "links" immer TRUE, bei Bearbeitung "rechts" immer FALSE)
        ''' </summary>
        Private m_bYverb(1) As Boolean

        ''' <summary>
        ''' Stiernseiten tauschen?
        ''' </summary>
        Private m_bStirnseitenTauschen(1) As Boolean

        ''' <summary>
        ''' Koordinaten der Verbindungsecke
        ''' </summary>
        Private m_tKoord As New echtkoord()

        ''' <summary>
        ''' Verbindung mit bereits abgearbeiteten Profilen. Koordinaten bezogen auf DB 0x97.
        ''' </summary>
        Private m_tEckVb(1) As TKKeckverbindung

        ''' <summary>
        ''' Liste aller mit diesem zu verbindenden Teilstücken.
        ''' </summary>
        ''' <remarks>Aktuell nicht benutzt...</remarks>
        Private m_sProfileMit As String = String.Empty

        ''' <summary>
        ''' The three Boolean pairs start as False, because CType(0, Boolean) is False. iId (three
        ''' elements, upper bound 2) is left at its default zeros. tEckVb has two slots.
        ''' </summary>
        Public Sub New()
            Initialize(bAMsetzen, CType(0, Boolean))
            Initialize(bYverb, CType(0, Boolean))
            Initialize(bStirnseitenTauschen, CType(0, Boolean))
            Initialize(tEckVb)
        End Sub


        ''' <summary>
        ''' Ids der Profile
        ''' </summary>
        <CLSCompliant(False)>
        Public Property iId() As Short()
            Get
                ' Returns the live array, so writing an element changes this state directly.
                Return m_iId
            End Get
            Set(ByVal value As Short())
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                If (m_iId.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
                ' Copied into the existing three-element array; null or any other length throws.
                Array.Copy(value, m_iId, value.Length)
            End Set
        End Property


        ''' <summary>
        ''' Index im mixin Gelände
        ''' </summary>
        Public Property iDurchlauf() As Short
            Get
                Return m_iDurchlauf
            End Get
            Set(ByVal value As Short)
                m_iDurchlauf = value
            End Set
        End Property


        ''' <summary>
        ''' Profilnummer (1,2, Dichtung,PWA,Bauteil,Griff,decken, usw.)
        ''' </summary>
        Public Property iPtrProfil() As Short
            Get
                Return m_iPtrProfil
            End Get
            Set(ByVal value As Short)
                m_iPtrProfil = value
            End Set
        End Property


        ''' <summary>
        ''' Anzahl in tKKantenTeilstueckeM aufgezeichneter Teilstücke
        ''' </summary>
        Public Property iAnzProfilMit() As Short
            Get
                Return m_iAnzProfilMit
            End Get
            Set(ByVal value As Short)
                m_iAnzProfilMit = value
            End Set
        End Property


        ''' <summary>
        ''' Erlaubnis zum Ansetzen der Nachbarkante (True != VERBOTEN)
        ''' </summary>
        <CLSCompliant(False)>
        Public Property bAMsetzen() As Boolean()
            Get
                Return m_bAMsetzen
            End Get
            Set(ByVal value As Boolean())
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                If (m_bAMsetzen.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
                ' Copied into the two-element array; null or any other length throws. The same
                ' rule applies to bYverb and bStirnseitenTauschen.
                Array.Copy(value, m_bAMsetzen, value.Length)
            End Set
        End Property


        ''' <summary>
        ''' Senkrechter Baukasten (bYVerb bei Bearbeitung "links" immer True, bei Bearbeitung "rechts" immer False)
        ''' </summary>
        <CLSCompliant(False)>
        Public Property bYverb() As Boolean()
            Get
                Return m_bYverb
            End Get
            Set(ByVal value As Boolean())
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                If (m_bYverb.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_bYverb, value.Length)
            End Set
        End Property


        ''' <summary>
        ''' Stiernseiten tauschen?
        ''' </summary>
        <CLSCompliant(False)>
        Public Property bStirnseitenTauschen() As Boolean()
            Get
                Return m_bStirnseitenTauschen
            End Get
            Set(ByVal value As Boolean())
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                If (m_bStirnseitenTauschen.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_bStirnseitenTauschen, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Koordinaten der Verbindungsecke
        ''' </summary>
        Public Property tKoord() As echtkoord
            Get
                Return m_tKoord
            End Get
            Set(ByVal value As echtkoord)
                ' Unlike the array properties, this keeps the caller's instance. The caller and
                ' this object then share one echtkoord, and later edits made through either one
                ' show in both.
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                m_tKoord = value
            End Set
        End Property


        ''' <summary>
        ''' Verbindung mit bereits abgearbeiteten Profilen. Koordinaten bezogen auf DB 0x97.
        ''' </summary>
        <CLSCompliant(False)>
        Public Property tEckVb() As TKKeckverbindung()
            Get
                Return m_tEckVb
            End Get
            Set(ByVal value As TKKeckverbindung())
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                If (m_tEckVb.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
                ' Array.Copy copies element references, so the two TKKeckverbindung objects are
                ' shared with the caller's array. Only the two-slot array itself belongs to this
                ' object.
                Array.Copy(value, m_tEckVb, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Liste aller mit diesem zu verbindenden Teilstücken.
        ''' </summary>
        ''' <remarks>Aktuell nicht benutzt...</remarks>
        Public Property sProfileMit() As String
            Get
                Return m_sProfileMit
            End Get
            Set(ByVal value As String)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                m_sProfileMit = value
            End Set
        End Property

        ''' <summary>
        ''' Value fields and Boolean pairs go into the copy's own arrays. tKoord is cloned, so the
        ''' two states never share a coordinate object.
        ''' </summary>
        Public Function Clone() As TKKaktuell Implements ISimpleCloneable(Of TKKaktuell).Clone
            Dim other As New TKKaktuell()
            Array.Copy(Me.iId, other.iId, Me.iId.Length)
            other.iDurchlauf = Me.iDurchlauf
            other.iPtrProfil = Me.iPtrProfil
            other.iAnzProfilMit = Me.iAnzProfilMit
            Array.Copy(Me.bAMsetzen, other.bAMsetzen, Me.bAMsetzen.Length)
            Array.Copy(Me.bYverb, other.bYverb, Me.bYverb.Length)
            Array.Copy(Me.bStirnseitenTauschen, other.bStirnseitenTauschen, Me.bStirnseitenTauschen.Length)
            ' Cloning is needed here because assigning Me.tKoord alone would make both states edit
            ' the same coordinates.
            other.tKoord = Me.tKoord.Clone()
            Utility.Clone(Me.tEckVb, other.tEckVb)
            other.sProfileMit = Me.sProfileMit
            Return other
        End Function

    End Class

End Namespace
