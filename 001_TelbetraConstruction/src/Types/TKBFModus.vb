Option Strict On
Option Explicit On

Namespace Types

    ''' <summary>
    ''' Enthält Informationen zu einem konfiguratorfunktion Modus.
    ''' </summary>
    Public NotInheritable Class TKBFModus
        Implements ISimpleCloneable(Of TKBFModus)

        ''' <summary>
        ''' Breiten- oder Höhenkorrektur
        ''' </summary>
        Private m_eWert As Single

        ''' <summary>
        ''' Breiten- und Höhenkorrekturen im mixin Gelände
        ''' </summary>
        Private m_eKorrBrHo(1) As Single

        ''' <summary>
        ''' Modusnummer (alle Unter-item dürfen nur eine Nummer tragen)
        ''' </summary>
        Private m_iNr As Short

        ''' <summary>
        ''' Modusart (0=Rahmen, 1=Flügel, usw.) (VALES?)
        ''' </summary>
        Private m_iBezugsArt As Short

        ''' <summary>
        ''' Nummer zugehörige Einheit
        ''' </summary>
        Private m_iEinheitNr As Short

        ''' <summary>
        ''' Default-Wert[-1], Offset-Wert (Prozente=x / 1000)
        ''' </summary>
        Private m_iDefault As Short

        ''' <summary>
        ''' Grenzwert: Werte 0, 20) (B1)
        ''' </summary>
        Private m_iAuswahl As Short

        ''' <summary>
        ''' Zugehörige Maßlinie (Legendenposition:0=links,1=rechts,2=oben,unten)
        ''' </summary>
        Private m_iMassLinie As Short

        ''' <summary>
        ''' aktiver Modus. Mit Standardwerten
        ''' </summary>
        Private m_bDefault As Boolean

        Private m_iStartI As Short
        Private m_iEndeI As Short
        Private m_bFIausgabe As Boolean

        ''' <summary>
        ''' Kurzbezeichnung für die Bearbeitung im Konfigurator
        ''' </summary>
        Private m_sKbez As String = String.Empty

        ''' <summary>
        ''' Langbezeichnungen für jeweilige Normen (Even=EN, Odd=BRD)
        ''' </summary>
        Private m_sBez(1) As String

        ''' <summary>
        ''' eKorrBrHo holds two values and sBez holds two labels. The labels are set to empty here,
        ''' because string array elements would otherwise start as Nothing.
        ''' </summary>
        Public Sub New()
            Initialize(eKorrBrHo, CType(0, Single))
            Initialize(sBez, String.Empty)
        End Sub


#Region "Public properties"

        ''' <summary>
        ''' Breiten- oder Höhenkorrektur
        ''' </summary>
        Public Property eWert() As Single
            Get
                Return m_eWert
            End Get
            Set(ByVal value As Single)
                m_eWert = value
            End Set
        End Property

        ''' <summary>
        ''' Breiten- und Höhenkorrekturen im mixin Gelände
        ''' </summary>
        <CLSCompliant(False)>
        Public Property eKorrBrHo() As Single()
            Get
                ' Returns the live array, so element writes change this mode directly.
                Return m_eKorrBrHo
            End Get
            Set(ByVal value As Single())
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                If (m_eKorrBrHo.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
                ' Copied into the two-element array; null or any other length throws.
                Array.Copy(value, m_eKorrBrHo, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Modusnummer (alle Unter-item dürfen nur eine Nummer tragen)
        ''' </summary>
        Public Property iNr() As Short
            Get
                Return m_iNr
            End Get
            Set(ByVal value As Short)
                m_iNr = value
            End Set
        End Property

        ''' <summary>
        ''' Modusart (0=Rahmen, 1=Flügel, usw.) (VALES?)
        ''' </summary>
        Public Property iBezugsArt() As Short
            Get
                Return m_iBezugsArt
            End Get
            Set(ByVal value As Short)
                m_iBezugsArt = value
            End Set
        End Property

        ''' <summary>
        ''' Nummer zugehörige Einheit
        ''' </summary>
        Public Property iEinheitNr() As Short
            Get
                Return m_iEinheitNr
            End Get
            Set(ByVal value As Short)
                m_iEinheitNr = value
            End Set
        End Property

        ''' <summary>
        ''' Default-Wert[-1], Offset-Wert (Prozente=x / 1000)
        ''' </summary>
        Public Property iDefault() As Short
            Get
                Return m_iDefault
            End Get
            Set(ByVal value As Short)
                m_iDefault = value
            End Set
        End Property

        ''' <summary>
        ''' Grenzwert: Werte 0, 20) (B1)
        ''' </summary>
        Public Property iAuswahl() As Short
            Get
                Return m_iAuswahl
            End Get
            Set(ByVal value As Short)
                m_iAuswahl = value
            End Set
        End Property

        ''' <summary>
        ''' Zugehörige Maßlinie (Legendenposition:0=links,1=rechts,2=oben,unten)
        ''' </summary>
        Public Property iMassLinie() As Short
            Get
                Return m_iMassLinie
            End Get
            Set(ByVal value As Short)
                m_iMassLinie = value
            End Set
        End Property

        ''' <summary>
        ''' aktiver Modus. Mit Standardwerten
        ''' </summary>
        Public Property bDefault() As Boolean
            Get
                Return m_bDefault
            End Get
            Set(ByVal value As Boolean)
                m_bDefault = value
            End Set
        End Property

        ''' <summary>
        ''' iStartI, iEndeI and bFIausgabe carry no description here. Clone copies all three.
        ''' </summary>
        Public Property iStartI() As Short
            Get
                Return m_iStartI
            End Get
            Set(ByVal value As Short)
                m_iStartI = value
            End Set
        End Property

        Public Property iEndeI() As Short
            Get
                Return m_iEndeI
            End Get
            Set(ByVal value As Short)
                m_iEndeI = value
            End Set
        End Property

        Public Property bFIausgabe() As Boolean
            Get
                Return m_bFIausgabe
            End Get
            Set(ByVal value As Boolean)
                m_bFIausgabe = value
            End Set
        End Property

        ''' <summary>
        ''' Kurzbezeichnung für die Bearbeitung im Konfigurator
        ''' </summary>
        Public Property sKbez() As String
            Get
                Return m_sKbez
            End Get
            Set(ByVal value As String)
                ' Null is rejected; an empty string is accepted.
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                m_sKbez = value
            End Set
        End Property

        ''' <summary>
        ''' Langbezeichnungen für jeweilige Normen (Even=EN, Odd=BRD)
        ''' </summary>
        <CLSCompliant(False)>
        Public Property sBez() As String()
            Get
                Return m_sBez
            End Get
            Set(ByVal value As String())
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                If (m_sBez.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
                ' Array.Copy copies the string references, which is enough because strings cannot
                ' change.
                Array.Copy(value, m_sBez, value.Length)
            End Set
        End Property

#End Region

        ''' <summary>
        ''' This class has no binary form, so Clone is its only copy path. Every field is copied,
        ''' and eKorrBrHo and sBez go into the copy's own arrays.
        ''' </summary>
        Public Function Clone() As TKBFModus Implements ISimpleCloneable(Of TKBFModus).Clone
            Dim other As New TKBFModus()
            other.eWert = Me.eWert
            ' Copying into other.eKorrBrHo works because both arrays always have two elements.
            Array.Copy(Me.eKorrBrHo, other.eKorrBrHo, Me.eKorrBrHo.Length)
            other.iNr = Me.iNr
            other.iBezugsArt = Me.iBezugsArt
            other.iEinheitNr = Me.iEinheitNr
            other.iDefault = Me.iDefault
            other.iAuswahl = Me.iAuswahl
            other.iMassLinie = Me.iMassLinie
            other.bDefault = Me.bDefault
            other.iStartI = Me.iStartI
            other.iEndeI = Me.iEndeI
            other.bFIausgabe = Me.bFIausgabe
            other.sKbez = Me.sKbez
            Utility.Clone(Me.sBez, other.sBez)
            Return other
        End Function

    End Class

End Namespace
