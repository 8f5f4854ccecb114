' Defines a mutable holder of eleven Integer values with no checks in any setter and no behavior
' beyond storage and cloning. Callers are responsible for any consistency among the values.
Namespace Types
    ''' <summary>
    ''' Unlike the ITransformable classes in the same namespace, this class implements only
    ''' ISimpleCloneable, so it has no byte form of its own.
    ''' </summary>
    Public NotInheritable Class RollCacheZaehler
        Implements ISimpleCloneable(Of RollCacheZaehler)

        ''' <summary>
        ''' Every field starts at zero on New, because Integer defaults to 0 and no constructor sets
        ''' them.
        ''' </summary>
        Private m_iKey As Integer
        Private m_iWelle As Integer
        Private m_iArtikelBed As Integer
        Private m_iAusf As Integer
        Private m_iAusfText As Integer
        Private m_iFarbText As Integer
        Private m_iProfKasten As Integer
        Private m_iProfPanzer As Integer
        Private m_iProfZusatz As Integer
        Private m_iZeiten As Integer
        Private m_iZusZumProf As Integer

        Public Property iKey() As Integer
            Get
                Return m_iKey
            End Get
            Set(ByVal Value As Integer)
                m_iKey = Value
            End Set
        End Property
        Public Property iWelle() As Integer
            Get
                Return m_iWelle
            End Get
            Set(ByVal Value As Integer)
                m_iWelle = Value
            End Set
        End Property
        Public Property iArtikelBed() As Integer
            Get
                Return m_iArtikelBed
            End Get
            Set(ByVal Value As Integer)
                m_iArtikelBed = Value
            End Set
        End Property
        Public Property iAusf() As Integer
            Get
                Return m_iAusf
            End Get
            Set(ByVal Value As Integer)
                m_iAusf = Value
            End Set
        End Property
        Public Property iAusfText() As Integer
            Get
                Return m_iAusfText
            End Get
            Set(ByVal Value As Integer)
                m_iAusfText = Value
            End Set
        End Property
        Public Property iFarbText() As Integer
            Get
                Return m_iFarbText
            End Get
            Set(ByVal Value As Integer)
                m_iFarbText = Value
            End Set
        End Property
        ' Artikelstamm -> MQ.MengeneinheitFarbe
        Public Property iProfKasten() As Integer
            Get
                Return m_iProfKasten
            End Get
            Set(ByVal Value As Integer)
                m_iProfKasten = Value
            End Set
        End Property
        ' Artikelstamm -> MQ.MengeneinheitFarbe (eigentlich aus Unterartikel, aber existiert damit auch)
        Public Property iProfPanzer() As Integer
            Get
                Return m_iProfPanzer
            End Get
            Set(ByVal Value As Integer)
                m_iProfPanzer = Value
            End Set
        End Property
        ' Unterartikelstamm -> MZ.MengeneinheitZusatz
        Public Property iProfZusatz() As Integer
            Get
                Return m_iProfZusatz
            End Get
            Set(ByVal Value As Integer)
                m_iProfZusatz = Value
            End Set
        End Property
        Public Property iZeiten() As Integer
            Get
                Return m_iZeiten
            End Get
            Set(ByVal Value As Integer)
                m_iZeiten = Value
            End Set
        End Property
        Public Property iZusZumProf() As Integer
            Get
                Return m_iZusZumProf
            End Get
            Set(ByVal Value As Integer)
                m_iZusZumProf = Value
            End Set
        End Property

        '---
        '--- ISimpleCloneable members
        '---
        Public Function Clone() As RollCacheZaehler Implements ISimpleCloneable(Of RollCacheZaehler).Clone
            ' Copies all eleven fields by value, so the copy and the original change
            ' independently. A field added to the class must be listed here too, or its clone gets
            ' zero.
            Return New RollCacheZaehler With {.iKey = Me.iKey, .iWelle = Me.iWelle, _
                .iArtikelBed = Me.iArtikelBed, _
                .iAusf = Me.iAusf, .iAusfText = Me.iAusfText, .iFarbText = Me.iFarbText, _
                .iProfKasten = Me.iProfKasten, .iProfPanzer = Me.iProfPanzer, _
                .iProfZusatz = Me.iProfZusatz, .iZeiten = Me.iZeiten, .iZusZumProf = Me.iZusZumProf}
        End Function

    End Class
End Namespace
