Option Strict On
Option Explicit On

Namespace Types

    ''' <summary>
    ''' Enthält Informationen zu einem konfiguratorfunktion Modus ein.
    ''' </summary>
    Public NotInheritable Class TKBFModusEin
        Implements ISimpleCloneable(Of TKBFModusEin)


        ''' <summary>
        ''' Modusnummer (alle Unter-item durfen nur eine Nummer tragen)
        ''' </summary>
        Private m_iNr As Short

        ''' <summary>
        ''' Modusart (0=Rahmen, 1=Flügel, usw.) (VALUES?)
        ''' </summary>
        Private m_iBezugsArt As Short

        ''' <summary>
        ''' Default-Wert[-1], Offset-Wert (Prozente=x / 1000)
        ''' </summary>
        Private m_iDefault As Short

        ''' <summary>
        ''' Grenzwert: Werte 0,20) (B1)
        ''' </summary>
        Private m_iAuswahl As Short

        ''' <summary>
        ''' Anzahl item pro Modus größer 0
        ''' </summary>
        Private m_iAnzI As Short

        ''' <summary>
        ''' erstes item auszuwertende erstes item
        ''' </summary>
        Private m_iStartI As Short


        ''' <summary>
        ''' Modusnummer (alle Unter-item durfen nur eine Nummer tragen)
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
        ''' Modusart (0=Rahmen, 1=Flügel, usw.) (VALUES?)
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
        ''' Grenzwert: Werte 0,20) (B1)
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
        ''' Anzahl item pro Modus größer 0
        ''' </summary>
        Public Property iAnzI() As Short
            Get
                Return m_iAnzI
            End Get
            Set(ByVal value As Short)
                m_iAnzI = value
            End Set
        End Property

        ''' <summary>
        ''' erstes item auszuwertende erstes item
        ''' </summary>
        Public Property iStartI() As Short
            Get
                Return m_iStartI
            End Get
            Set(ByVal value As Short)
                m_iStartI = value
            End Set
        End Property

        ''' <summary>
        ''' All six fields are value types, so copying them one by one gives a fully independent
        ''' mode.
        ''' </summary>
        Public Function Clone() As TKBFModusEin Implements ISimpleCloneable(Of TKBFModusEin).Clone
            Return New TKBFModusEin() With { _
                .iNr = Me.iNr, _
                .iBezugsArt = Me.iBezugsArt, _
                .iDefault = Me.iDefault, _
                .iAuswahl = Me.iAuswahl, _
                .iAnzI = Me.iAnzI, _
                .iStartI = Me.iStartI _
            }
        End Function

    End Class

End Namespace
