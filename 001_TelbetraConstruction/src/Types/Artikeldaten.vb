Namespace Types

    ''' <summary>
    ''' Artikeldaten dieser Klasse sind für die Zeichnung und die Berechnung von Bedeutung.
    ''' Bei den Berechnungsmodulen ist kind und Transferdatei davon betroffen. Gernell ist die Struktur 
    ''' nur in windata.h relevant.
    ''' </summary>
    Public NotInheritable Class Artikeldaten
        Implements ISimpleCloneable(Of Artikeldaten)

        ''' <summary>
        ''' Every string starts as String.Empty and every setter refuses Nothing, so none of the
        ''' string properties ever returns Nothing. Code reading them may rely on that.
        ''' </summary>
        Private m_sBez As String = String.Empty
        Private m_sArtNr As String = String.Empty
        Private m_sEinheit As String = String.Empty
        Private m_sWarenGrp As String = String.Empty
        Private m_sBestellkode As String = String.Empty
        Private m_sArtNrIntern As String = String.Empty
        Private m_sLangtext As String = String.Empty

        ''' <summary>
        ''' Enspricht der Struktur aus der WINDATA.H
        ''' </summary>
        ''' <remarks>ACHTUNG: Nicht änderbar</remarks>
        Public Property dPreis As Double

        ''' <summary>
        ''' Enspricht der Struktur aus der WINDATA.H
        ''' </summary>
        ''' <remarks>ACHTUNG: Nicht änderbar</remarks>
        Public Property eVerschn As Single

        ''' <summary>
        ''' Enspricht der Struktur aus der WINDATA.H
        ''' </summary>
        ''' <remarks>ACHTUNG: Nicht änderbar</remarks>
        Public Property eGewicht As Single

        ''' <summary>
        ''' Enspricht der Struktur aus der WINDATA.H
        ''' </summary>
        ''' <remarks>ACHTUNG: Nicht änderbar</remarks>
        Public Property eStangenLg As Single

        ''' <summary>
        ''' Enspricht der Struktur aus der WINDATA.H
        ''' </summary>
        ''' <remarks>ACHTUNG: Nicht änderbar</remarks>
        Public Property iTptr As Short

        ''' <summary>
        ''' Enspricht der Struktur aus der WINDATA.H
        ''' </summary>
        ''' <remarks>ACHTUNG: Nicht änderbar</remarks>
        Public Property iTanz As Short

        ''' <summary>
        ''' Enspricht der Struktur aus der WINDATA.H
        ''' </summary>
        ''' <remarks>ACHTUNG: Nicht änderbar</remarks>
        Public Property iFehler As Short

        ''' <summary>
        ''' Enspricht der Struktur aus der WINDATA.H
        ''' </summary>
        ''' <remarks>ACHTUNG: Nicht änderbar</remarks>
        Public Property sBez As String
            Get
                Return m_sBez
            End Get
            Set(value As String)
                ' Only Nothing is refused; an empty string is accepted and no length is checked
                ' here.
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' The string is kept as given; strings are immutable, so sharing it with the
                ' caller cannot change this object.
                m_sBez = value
            End Set
        End Property

        ''' <summary>
        ''' Enspricht der Struktur aus der WINDATA.H
        ''' </summary>
        ''' <remarks>ACHTUNG: Nicht änderbar</remarks>
        Public Property sArtNr As String
            Get
                Return m_sArtNr
            End Get
            Set(value As String)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_sArtNr = value
            End Set
        End Property

        ''' <summary>
        ''' Enspricht der Struktur aus der WINDATA.H
        ''' </summary>
        ''' <remarks>ACHTUNG: Nicht änderbar</remarks>
        Public Property sEinheit As String
            Get
                Return m_sEinheit
            End Get
            Set(value As String)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_sEinheit = value
            End Set
        End Property

        ''' <summary>
        ''' Enspricht der Struktur aus der WINDATA.H
        ''' </summary>
        ''' <remarks>ACHTUNG: Nicht änderbar</remarks>
        Public Property sWarenGrp As String
            Get
                Return m_sWarenGrp
            End Get
            Set(value As String)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_sWarenGrp = value
            End Set
        End Property

        ''' <summary>
        ''' Enspricht der Struktur aus der WINDATA.H
        ''' </summary>
        ''' <remarks>ACHTUNG: Nicht änderbar</remarks>
        Public Property sBestellkode As String
            Get
                Return m_sBestellkode
            End Get
            Set(value As String)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_sBestellkode = value
            End Set
        End Property

        ''' <summary>
        ''' Enspricht der Struktur aus der WINDATA.H
        ''' </summary>
        ''' <remarks>ACHTUNG: Nicht änderbar</remarks>
        Public Property sArtNrIntern As String
            Get
                Return m_sArtNrIntern
            End Get
            Set(value As String)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_sArtNrIntern = value
            End Set
        End Property

        ''' <summary>
        ''' Enspricht der Struktur aus der WINDATA.H
        ''' </summary>
        ''' <remarks>ACHTUNG: Nicht änderbar</remarks>
        Public Property sLangtext As String
            Get
                Return m_sLangtext
            End Get
            Set(value As String)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_sLangtext = value
            End Set
        End Property

        ''' <summary>
        ''' Enspricht der Struktur aus der WINDATA.H
        ''' </summary>
        ''' <remarks>ACHTUNG: Nicht änderbar</remarks>
        Public Property sSortKenn As Char = ChrW(0)

#Region "ISimpleCloneable(Of Artikeldaten) Member"
        ''' <summary>
        ''' Strings are copied by reference, which is enough because they are immutable. All other
        ''' members are value types, so the clone shares no mutable state with the original.
        ''' </summary>
        Public Function Clone() As Artikeldaten Implements ISimpleCloneable(Of Artikeldaten).Clone
            ' The string values pass through the setters again. The source can never hold Nothing,
            ' so these setters never throw here. A member added to the class must be listed here
            ' too, or the clone keeps the default, such as ChrW(0) for sSortKenn.
            Return New Artikeldaten() With {
                .dPreis = dPreis,
                .eVerschn = eVerschn,
                .eGewicht = eGewicht,
                .eStangenLg = eStangenLg,
                .iTptr = iTptr,
                .iTanz = iTanz,
                .iFehler = iFehler,
                .sBez = sBez,
                .sArtNr = sArtNr,
                .sEinheit = sEinheit,
                .sWarenGrp = sWarenGrp,
                .sBestellkode = sBestellkode,
                .sArtNrIntern = sArtNrIntern,
                .sLangtext = sLangtext,
                .sSortKenn = sSortKenn
            }
        End Function
#End Region

    End Class
End Namespace
