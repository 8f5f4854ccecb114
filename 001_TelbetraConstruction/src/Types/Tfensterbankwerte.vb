' Holds one set of window-sill values keyed by a single character: six Singles, a definition
' pointer and a count, and five TNutFalzDefinition entries. Clone produces a copy of the whole
' set. The arrays are sized once at declaration, and the setters only copy into them after a
' length check. This lets Clone fill the fresh instance's arrays directly.
Imports Telbetra.Construction.Text

Namespace Types
    Public NotInheritable Class Tfensterbankwerte
        Implements ISimpleCloneable(Of Tfensterbankwerte)

#Region "Private Data"
        'Wert zugehörig zu Kennzeichen
        Private m_kz As Char
        'Wert [Aussenüberstand,Ehebene,Einbaufuge,Nutbreite,Nutposition]
        Private m_werte() As Single = New Single(5) {}
        'Definitions-Ptr auf NF-Definition
        Private m_iPtrNF As Short
        'Anzahl Nut-Falz Definitionen
        Private m_iAnzNF As Short
        'Nut-Falz Einträge
        Private m_tNutFalz() As TNutFalzDefinition = New TNutFalzDefinition(4) {}
#End Region

#Region "Construction/Destruction"
        ''' <summary>
        ''' The upper bounds give six elements for werte (indices 0 to 5) and five for tNutFalz. The
        ''' constructor passes werte to Utility.Initialize with 0.0F and tNutFalz without a value.
        ''' </summary>
        Public Sub New()
            MyBase.New()

            Utility.Initialize(Of Single)(werte, 0.0F)
            Utility.Initialize(Of TNutFalzDefinition)(tNutFalz)

        End Sub
#End Region

#Region "Public Properties"

#Region "kz"
        Public Property kz() As Char
            Get
                Return m_kz
            End Get
            Set(ByVal value As Char)
                m_kz = value
            End Set
        End Property
#End Region

#Region "werte"
        Public Property werte() As Single()
            Get
                Return m_werte
            End Get
            Set(ByVal value As Single())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' Only a six-element array passes. A five-value array, for example, raises
                ' ArgumentOutOfRangeException and leaves the current values unchanged.
                If m_werte.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_werte, value.Length)
            End Set
        End Property
#End Region

#Region "iPtrNF"
        Public Property iPtrNF() As Short
            Get
                Return m_iPtrNF
            End Get
            Set(ByVal value As Short)
                m_iPtrNF = value
            End Set
        End Property
#End Region

#Region "iAnzNF"
        Public Property iAnzNF() As Short
            Get
                Return m_iAnzNF
            End Get
            Set(ByVal value As Short)
                m_iAnzNF = value
            End Set
        End Property
#End Region

#Region "tNutFalz"
        Public Property tNutFalz() As TNutFalzDefinition()
            Get
                Return m_tNutFalz
            End Get
            Set(ByVal value As TNutFalzDefinition())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' The same length rule applies here with five entries. Nothing checks that iAnzNF
                ' matches the number of entries actually in use.
                If m_tNutFalz.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_tNutFalz, value.Length)
            End Set
        End Property
#End Region

#End Region

#Region "Class Methods"
        Public Overloads Function Clone() As Tfensterbankwerte Implements ISimpleCloneable(Of Tfensterbankwerte).Clone
            Dim ergebnis As New Tfensterbankwerte

            ergebnis.kz = Me.kz
            Array.Copy(Me.werte, ergebnis.werte, Me.werte.Length)
            ergebnis.iPtrNF = Me.iPtrNF
            ergebnis.iAnzNF = Me.iAnzNF
            ' The Nut-Falz entries go through Utility.Clone, while the Single values use
            ' Array.Copy.
            Utility.Clone(Me.tNutFalz, ergebnis.tNutFalz)
            Return ergebnis
        End Function
#End Region

    End Class
End Namespace
