' Holds one fill-strip record (fixed-width text fields, two single characters, two four-element
' Single arrays and three Single values) and produces independent copies of it through Clone. The
' text and array properties keep the storage created at construction. The FixedString setters
' build a new object with the field's own length, and the array setters copy elements into the
' existing arrays, so the shapes stay fixed for the life of the instance. Clone relies on this: it
' starts from a fresh instance, whose constructor has already sized the arrays, and fills it
' through the same setters.
Imports Telbetra.Construction.Text

Namespace Types
    ''' <summary>
    ''' Struktur-Definition eines Füll.-leisten-Indexes
    ''' </summary>
    Public NotInheritable Class TFuellLeiste
        Implements ISimpleCloneable(Of TFuellLeiste)

        ''' <summary>
        ''' The number passed here becomes the text field's width for the whole lifetime of the
        ''' object, because each setter below reuses the field's current Length rather than the
        ''' length of the incoming value.
        ''' </summary>
        Private m_sProfNr As FixedString = New FixedString(11)
        Private m_sBez As FixedString = New FixedString(30)
        Private m_sSkizze As FixedString = New FixedString(8)
        Private m_sLaengewaag As FixedString = New FixedString(2)
        ''' <summary>
        ''' Char fields start as ChrW(0) until a caller sets them, and their setters accept any
        ''' character.
        ''' </summary>
        Private m_sSchnittwaag As Char
        Private m_sLaengesenk As FixedString = New FixedString(2)
        Private m_sSchnittsenk As Char
        'Breite
        Private m_eBreite() As Single = New Single(3) {}
        'Dicke
        Private m_eDicke() As Single = New Single(3) {}
        Private m_eZuschnitt As Single
        Private m_eZugabewaag As Single
        Private m_eZugabesenk As Single

        ''' <summary>
        ''' Both arrays already exist from their declarations with four elements each, because VB
        ''' gives the upper bound and Single(3) means indices 0 to 3. The constructor only hands
        ''' them to Utility.Initialize with 0.0F.
        ''' </summary>
        Public Sub New()
            MyBase.New()

            Utility.Initialize(Of Single)(eBreite, 0.0F)
            Utility.Initialize(Of Single)(eDicke, 0.0F)
        End Sub

#Region "sProfNr"
        Public Property sProfNr() As FixedString
            Get
                Return m_sProfNr
            End Get
            Set(ByVal value As FixedString)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' A Nothing value is rejected first with ArgumentNullException. Otherwise the new
                ' object is created with length 11, whatever the length of the FixedString passed
                ' in, and the other FixedString setters follow the same pattern with their own
                ' widths.
                m_sProfNr = New FixedString(m_sProfNr.Length, value)
            End Set
        End Property
#End Region

#Region "sBez"
        Public Property sBez() As FixedString
            Get
                Return m_sBez
            End Get
            Set(ByVal value As FixedString)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sBez = New FixedString(m_sBez.Length, value)
            End Set
        End Property
#End Region

#Region "sSkizze"
        Public Property sSkizze() As FixedString
            Get
                Return m_sSkizze
            End Get
            Set(ByVal value As FixedString)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sSkizze = New FixedString(m_sSkizze.Length, value)
            End Set
        End Property
#End Region

#Region "sLaengewaag"
        Public Property sLaengewaag() As FixedString
            Get
                Return m_sLaengewaag
            End Get
            Set(ByVal value As FixedString)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sLaengewaag = New FixedString(m_sLaengewaag.Length, value)
            End Set
        End Property
#End Region

#Region "sSchnittwaag"
        Public Property sSchnittwaag() As Char
            Get
                Return m_sSchnittwaag
            End Get
            Set(ByVal value As Char)
                m_sSchnittwaag = value
            End Set
        End Property
#End Region

#Region "sLaengesenk"
        Public Property sLaengesenk() As FixedString
            Get
                Return m_sLaengesenk
            End Get
            Set(ByVal value As FixedString)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sLaengesenk = New FixedString(m_sLaengesenk.Length, value)
            End Set
        End Property
#End Region

#Region "sSchnittsenk"
        Public Property sSchnittsenk() As Char
            Get
                Return m_sSchnittsenk
            End Get
            Set(ByVal value As Char)
                m_sSchnittsenk = value
            End Set
        End Property
#End Region

#Region "eBreite"
        Public Property eBreite() As Single()
            Get
                ' Returns the internal array itself, so callers can change a single entry in
                ' place. The setter instead copies element by element, so this same array instance
                ' is kept and references taken earlier stay valid.
                Return m_eBreite
            End Get
            Set(ByVal value As Single())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' Only a four-element array is accepted. A three- or five-element array throws
                ' ArgumentOutOfRangeException before anything is copied, so a partial update
                ' cannot happen. eDicke below applies the same rule.
                If m_eBreite.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_eBreite, value.Length)
            End Set
        End Property
#End Region

#Region "eDicke"
        Public Property eDicke() As Single()
            Get
                Return m_eDicke
            End Get
            Set(ByVal value As Single())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If m_eDicke.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_eDicke, value.Length)
            End Set
        End Property
#End Region


#Region "eZuschnitt"
        Public Property eZuschnitt() As Single
            Get
                Return m_eZuschnitt
            End Get
            Set(ByVal value As Single)
                m_eZuschnitt = value
            End Set
        End Property
#End Region

#Region "eZugabewaag"
        Public Property eZugabewaag() As Single
            Get
                Return m_eZugabewaag
            End Get
            Set(ByVal value As Single)
                m_eZugabewaag = value
            End Set
        End Property
#End Region

#Region "eZugabesenk"
        Public Property eZugabesenk() As Single
            Get
                Return m_eZugabesenk
            End Get
            Set(ByVal value As Single)
                m_eZugabesenk = value
            End Set
        End Property
#End Region

        Public Overloads Function Clone() As TFuellLeiste Implements ISimpleCloneable(Of TFuellLeiste).Clone
            ' The new instance's constructor has already allocated both four-element arrays, which
            ' is what lets the Array.Copy calls below write into them directly with the source
            ' length.
            Dim ergebnis As New TFuellLeiste

            ' Each FixedString is cloned and then passed through the setter, so the copy's field
            ' ends up as a newly created FixedString at the target's width, not this instance's
            ' object.
            ergebnis.sProfNr = Me.sProfNr.Clone
            ergebnis.sBez = Me.sBez.Clone
            ergebnis.sSkizze = Me.sSkizze.Clone
            ergebnis.sLaengewaag = Me.sLaengewaag.Clone
            ' Char and Single members are value types, so assigning them copies the value
            ' outright.
            ergebnis.sSchnittwaag = Me.sSchnittwaag
            ergebnis.sLaengesenk = Me.sLaengesenk.Clone
            ergebnis.sSchnittsenk = Me.sSchnittsenk
            Array.Copy(Me.eBreite, ergebnis.eBreite, Me.eBreite.Length)
            Array.Copy(Me.eDicke, ergebnis.eDicke, Me.eDicke.Length)
            ergebnis.eZuschnitt = Me.eZuschnitt
            ergebnis.eZugabewaag = Me.eZugabewaag
            ergebnis.eZugabesenk = Me.eZugabesenk

            Return ergebnis
        End Function

    End Class
End Namespace
