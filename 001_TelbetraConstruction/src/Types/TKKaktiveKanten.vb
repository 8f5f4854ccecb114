Option Strict On
Option Explicit On

Namespace Types

    ''' <summary>
    ''' Aktuell bearbeitete Kante.
    ''' </summary>
    Public NotInheritable Class TKKaktiveKanten
        Implements ISimpleCloneable(Of TKKaktiveKanten)

        ''' <summary>
        ''' Gespiegelter Winkel[-360..360]
        ''' </summary>
        Private m_eWinkel As Single

        ''' <summary>
        ''' Kantennummer (1,2 Seite 1 = links oder oben; 3,4 Seite 2 = rechts oder unten)
        ''' </summary>
        Private m_iNr As Short

        ''' <summary>
        ''' Nummer zugehörige Kante
        ''' </summary>
        Private m_iPtrKT As Short

        ''' <summary>
        ''' Becken
        ''' </summary>
        Private m_iLage As Short

        ''' <summary>
        ''' Nummer zugehöriger Winkel (-1 für Rücksprung)
        ''' </summary>
        Private m_iWptr As Short

        ''' <summary>
        ''' Nummer zugehörige Zi.element (-1 für Rücksprung)
        ''' </summary>
        Private m_iZptr As Short

        ''' <summary>
        ''' z.Item(TKKante...) in anderem Durchlauf abgearbeitet?
        ''' </summary>
        Private m_bGedreht As Boolean

        ''' <summary>
        ''' Gespiegelter Winkel[-360..360]
        ''' </summary>
        Public Property eWinkel() As Single
            Get
                ' Stored as given; the stated range of -360 to 360 is only documented here.
                Return m_eWinkel
            End Get
            Set(ByVal value As Single)
                m_eWinkel = value
            End Set
        End Property


        ''' <summary>
        ''' Kantennummer (1,2 Seite 1 = links oder oben; 3,4 Seite 2 = rechts oder unten)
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
        ''' Nummer zugehörige Kante
        ''' </summary>
        Public Property iPtrKT() As Short
            Get
                Return m_iPtrKT
            End Get
            Set(ByVal value As Short)
                m_iPtrKT = value
            End Set
        End Property

        Public Property iLage() As Short
            Get
                Return m_iLage
            End Get
            Set(ByVal value As Short)
                m_iLage = value
            End Set
        End Property


        ''' <summary>
        ''' Nummer zugehöriger Winkel (-1 für Rücksprung)
        ''' </summary>
        Public Property iWptr() As Short
            Get
                Return m_iWptr
            End Get
            Set(ByVal value As Short)
                m_iWptr = value
            End Set
        End Property

        ''' <summary>
        ''' Nummer zugehörige Zi.element (-1 für Rücksprung)
        ''' </summary>
        Public Property iZptr() As Short
            Get
                Return m_iZptr
            End Get
            Set(ByVal value As Short)
                m_iZptr = value
            End Set
        End Property


        ''' <summary>
        ''' z.Item(TKKante...) in anderem Durchlauf abgearbeitet?
        ''' </summary>
        Public Property bGedreht() As Boolean
            Get
                Return m_bGedreht
            End Get
            Set(ByVal value As Boolean)
                m_bGedreht = value
            End Set
        End Property

        ''' <summary>
        ''' Every member copied here is a value type, so the copy shares no state with the original.
        ''' </summary>
        Public Function Clone() As TKKaktiveKanten Implements ISimpleCloneable(Of TKKaktiveKanten).Clone
            Return New TKKaktiveKanten() With { _
                .eWinkel = Me.eWinkel, _
                .iNr = Me.iNr, _
                .iPtrKT = Me.iPtrKT, _
                .iLage = Me.iLage, _
                .iWptr = Me.iWptr, _
                .iZptr = Me.iZptr, _
                .bGedreht = Me.bGedreht _
            }
        End Function

    End Class

End Namespace
