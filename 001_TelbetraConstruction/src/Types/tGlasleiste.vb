Imports Telbetra.Construction.Text

Namespace Types
''' <summary>
''' A structure of type tGlasleiste which represents a glazing bead.
''' </summary>
Public NotInheritable Class tGlasleiste
    Implements ISimpleCloneable(Of tGlasleiste)
#Region "Members"
    ' Profile No.
    Private m_sProfNr As New FixedString(11)
    ' Profile Name.
    Private m_sBez As New FixedString(30)
    ' Finished Glazing Bead Width.
    Private m_eBreiteFertig As Single
    ' Hobelmaß.
    Private m_eBreiteHobel As Single
    ' Zuschnittmaß.
    Private m_eBreiteZuschnitt As Single
    ' Zugabe Waag.
    Private m_eZugabewaag As Single
    ' Zugabe Senk.
    Private m_eZugabesenk As Single
    ' Abrundungslänge Waag.
    Private m_sLaengewaag As New FixedString(2)
    ' Abrundungsschnittwinkel Waag.
    Private m_sSchnittwaag As New FixedString(4)
    ' Abrundungslänge Senk.
    Private m_sLaengesenk As New FixedString(2)
    ' Abrundungsschnittwinkel Senk.
    Private m_sSchnittsenk As New FixedString(4)
    ' Zugabe Zuschnitt.
    Private m_eZugabezuschnitt As Single
    ' Ablängemaß.
    Private m_eAblaenge As Single
    ' Skizze.
    Private m_sSkizze As New FixedString(8)
    ' FDicke x TAW.
    Private m_eFDickeTaw As Single
    ' HDicke x MAW.
    Private m_eHDickeMaw As Single
    ' ZDicke x KglfM.
    Private m_eZDickeKglfm As Single
    ' Austrennbreite 1 - 4.
    Private m_eAustrennBreite() As Single = New Single(3) {}
#End Region

#Region "Constructors"
    ''' <summary>
    ''' Creates a new instance of the class.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        ' Works on the four-slot array made by the field initializer. The eAustrennBreite setter
        ' never replaces that array, so it stays four long for the life of the record.
        Utility.Initialize(eAustrennBreite, 0)
    End Sub
#End Region

#Region "Properties"
    ''' <summary>
    ''' Gets or sets the Profile No.
    ''' </summary>
    Public Property sProfNr() As FixedString
        Get
            Return m_sProfNr
        End Get
        Set(value As FixedString)
            If (value Is Nothing) Then Throw New ArgumentNullException("value")
            ' The new FixedString takes this field's own length, not value's, so sProfNr keeps its
            ' declared width of 11 whatever width value has. value itself is never stored. The
            ' other FixedString setters follow the same rule.
            m_sProfNr = New FixedString(m_sProfNr.Length, value)
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the Profile Name.
    ''' </summary>
    Public Property sBez() As FixedString
        Get
            Return m_sBez
        End Get
        Set(value As FixedString)
            If (value Is Nothing) Then Throw New ArgumentNullException("value")
            ' Keeps the declared width of 30.
            m_sBez = New FixedString(m_sBez.Length, value)
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the Finished Glass Bead Width.
    ''' </summary>
    Public Property eBreiteFertig() As Single
        Get
            Return m_eBreiteFertig
        End Get
        Set(value As Single)
            m_eBreiteFertig = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the Hobelmass.
    ''' </summary>
    Public Property eBreiteHobel() As Single
        Get
            Return m_eBreiteHobel
        End Get
        Set(value As Single)
            m_eBreiteHobel = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the Zuschnittmaß.
    ''' </summary>
    Public Property eBreiteZuschnitt() As Single
        Get
            Return m_eBreiteZuschnitt
        End Get
        Set(value As Single)
            m_eBreiteZuschnitt = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the Zugabe Waag.
    ''' </summary>
    Public Property eZugabewaag() As Single
        Get
            Return m_eZugabewaag
        End Get
        Set(value As Single)
            m_eZugabewaag = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the Zugabe Senk.
    ''' </summary>
    Public Property eZugabesenk() As Single
        Get
            Return m_eZugabesenk
        End Get
        Set(value As Single)
            m_eZugabesenk = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the Abrundungslänge Waag.
    ''' </summary>
    Public Property sLaengewaag() As FixedString
        Get
            Return m_sLaengewaag
        End Get
        Set(value As FixedString)
            If (value Is Nothing) Then Throw New ArgumentNullException("value")
            ' Keeps the declared width of 2.
            m_sLaengewaag = New FixedString(m_sLaengewaag.Length, value)
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the Abrundungsschnittwinkel Waag.
    ''' </summary>
    Public Property sSchnittwaag() As FixedString
        Get
            Return m_sSchnittwaag
        End Get
        Set(value As FixedString)
            If (value Is Nothing) Then Throw New ArgumentNullException("value")
            ' Keeps the declared width of 4.
            m_sSchnittwaag = New FixedString(m_sSchnittwaag.Length, value)
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the Abrundungslänge Senk.
    ''' </summary>
    Public Property sLaengesenk() As FixedString
        Get
            Return m_sLaengesenk
        End Get
        Set(value As FixedString)
            If (value Is Nothing) Then Throw New ArgumentNullException("value")
            ' Keeps the declared width of 2.
            m_sLaengesenk = New FixedString(m_sLaengesenk.Length, value)
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the Abrundungsschnittwinkel Senk.
    ''' </summary>
    Public Property sSchnittsenk() As FixedString
        Get
            Return m_sSchnittsenk
        End Get
        Set(value As FixedString)
            If (value Is Nothing) Then Throw New ArgumentNullException("value")
            ' Keeps the declared width of 4.
            m_sSchnittsenk = New FixedString(m_sSchnittsenk.Length, value)
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the Zugabe Zuschnitt.
    ''' </summary>
    Public Property eZugabezuschnitt() As Single
        Get
            Return m_eZugabezuschnitt
        End Get
        Set(value As Single)
            m_eZugabezuschnitt = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the Ablängemaß.
    ''' </summary>
    Public Property eAblaenge() As Single
        Get
            Return m_eAblaenge
        End Get
        Set(value As Single)
            m_eAblaenge = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the Skizze.
    ''' </summary>
    Public Property sSkizze() As FixedString
        Get
            Return m_sSkizze
        End Get
        Set(value As FixedString)
            If (value Is Nothing) Then Throw New ArgumentNullException("value")
            ' Keeps the declared width of 8.
            m_sSkizze = New FixedString(m_sSkizze.Length, value)
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the FDicke x TAW.
    ''' </summary>
    Public Property eFDickeTaw() As Single
        Get
            Return m_eFDickeTaw
        End Get
        Set(value As Single)
            m_eFDickeTaw = value
        End Set
    End Property

    ''' <summary>
    ''' Gets ot sets the HDicke x MAW.
    ''' </summary>
    Public Property eHDickeMaw() As Single
        Get
            Return m_eHDickeMaw
        End Get
        Set(value As Single)
            m_eHDickeMaw = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the ZDicke x KglfM.
    ''' </summary>
    Public Property eZDickeKglfm() As Single
        Get
            Return m_eZDickeKglfm
        End Get
        Set(value As Single)
            m_eZDickeKglfm = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the Austrennbreite 1 - 4.
    ''' </summary>
    Public Property eAustrennBreite() As Single()
        Get
            ' Returns the internal array, not a copy, so writing an element through this getter
            ' changes the record directly.
            Return m_eAustrennBreite
        End Get
        Set(value As Single())
            If (value Is Nothing) Then Throw New ArgumentNullException("value")
            ' value must have exactly four elements. A shorter or longer array throws before
            ' anything is copied, which leaves the current widths unchanged.
            If (m_eAustrennBreite.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
            ' Elements are copied into the existing array instead of storing value, so the
            ' caller's array and the record stay independent.
            Array.Copy(value, m_eAustrennBreite, value.Length)
        End Set
    End Property
#End Region

#Region "Methods (Public)"
    ''' <summary>
    ''' Creates a deep copy of the instance.
    ''' </summary>
    ''' <returns>Deep copy of the instance.</returns>
    Public Function Clone() As tGlasleiste Implements ISimpleCloneable(Of tGlasleiste).Clone
        Dim ret As New tGlasleiste
        ' ----------------------------------------------------------------
        ' Code.
        ' ----------------------------------------------------------------
        ret.sProfNr = sProfNr.Clone()
        ret.sBez = sBez.Clone()
        ret.eBreiteFertig = eBreiteFertig
        ret.eBreiteHobel = eBreiteHobel
        ret.eBreiteZuschnitt = eBreiteZuschnitt
        ret.eZugabewaag = eZugabewaag
        ret.eZugabesenk = eZugabesenk
        ret.sLaengewaag = sLaengewaag.Clone()
        ret.sSchnittwaag = sSchnittwaag.Clone()
        ret.sLaengesenk = sLaengesenk.Clone()
        ret.sSchnittsenk = sSchnittsenk.Clone()
        ret.eZugabezuschnitt = eZugabezuschnitt
        ret.eAblaenge = eAblaenge
        ret.sSkizze = sSkizze.Clone()
        ret.eFDickeTaw = eFDickeTaw
        ret.eHDickeMaw = eHDickeMaw
        ret.eZDickeKglfm = eZDickeKglfm
        ' Copied straight into the new record's own four-slot array, which already has the
        ' matching length.
        Array.Copy(eAustrennBreite, ret.eAustrennBreite, eAustrennBreite.Length)

        Return ret
    End Function
#End Region
End Class

End Namespace
