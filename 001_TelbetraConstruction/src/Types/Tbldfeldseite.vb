' Holds the description of one side of a field: three Char codes, several Short indices and
' pointers, two Single measures and two echtkoord points, with Clone producing an independent
' copy. The scalar setters accept any value. The two echtkoord setters reject Nothing but
' otherwise store the given object itself. Clone therefore calls Clone on both points, so the copy
' does not share them with the original.
Namespace Types
    Public NotInheritable Class Tbldfeldseite : Implements ISimpleCloneable(Of Tbldfeldseite)
        ''' <summary>
        ''' Starts as ChrW(0) until assigned, like the other Char fields of this class.
        ''' </summary>
        Private m_sKz As Char             '1 Kennzeichnung Bauelem. R,T,A,S,G  u. s.w.
        '             itype:    1 = Fenster
        '                       2 = Tuer
        '                       5 = Schrank
        '                       6 = Schrankteil

        Private m_sTyp As Char '1 Typ der Seite
        Private m_sKurs As Char '1 Kursfestlegung f. d. Verbindungsflaechen

        Private m_iFeld As Short '2 vorheriges Feld
        Private m_iErfFeld As Short '2 entstehendes Feld
        Private m_iErfSeite As Short '2 entstehende Seite
        ' ursprunglich zu uebertragen aus tptfwbelem
        Private m_tEinlg As New echtkoord() '32 Einlage-Mittelpunkt der aktuellen Seite
        ' ursprunglich zu uebertragen aus tptfwbfk
        Private m_tInnen As New echtkoord() '24 x,y-tInnen der aktuellen Seite
        Private m_iWptr As Short '2 Ptr auf die Wert-Tabelle zu dieser Seite
        Private m_iZptr As Short '2 Ptr auf die Verbinder-Tabelle zu dieser Seite
        Private m_iAnzEinl As Short '2 Anzahl Einladungspunkten nach Flaeche gefordert=>Prophandler
        ''' <summary>
        ''' None of the Short fields here is range-checked; any value from -32768 to 32767 is kept.
        ''' </summary>
        Private m_iSchicht As Short '2 Durchschuebungstiefe in Zeichnung,VSA-Plan,Linienart
        ''' <summary>
        ''' Single values are stored as given, including negative, zero or NaN.
        ''' </summary>
        Private m_eEinlBr As Single '4 Einlagebreite (s. P_Dia 02.04.09)
        Private m_eVschU As Single '4 Vorschuebung oben (nur im ELDAT)
        Private m_iSnr As Short '2 Seitennumer innerhalb einer Feldnummer
        Private m_iPtr As Short '2 Pointer auf den Feldanfang (Spalte im Klartext)
        ''' <summary>
        ''' Does nothing itself; both echtkoord fields are created by their initializers, and since
        ''' the setters reject Nothing, tEinlg and tInnen are never Nothing.
        ''' </summary>
        Public Sub New()
        End Sub

        Public Property sKz As Char
            Get
                Return m_sKz
            End Get
            Set(ByVal value As Char)
                m_sKz = value
            End Set
        End Property
        Public Property sTyp As Char
            Get
                Return m_sTyp
            End Get
            Set(ByVal value As Char)
                m_sTyp = value
            End Set
        End Property
        Public Property sKurs As Char
            Get
                Return m_sKurs
            End Get
            Set(ByVal value As Char)
                m_sKurs = value
            End Set
        End Property
        Public Property iFeld As Short
            Get
                Return m_iFeld
            End Get
            Set(ByVal value As Short)
                m_iFeld = value
            End Set
        End Property
        Public Property iErfFeld As Short
            Get
                Return m_iErfFeld
            End Get
            Set(ByVal value As Short)
                m_iErfFeld = value
            End Set
        End Property
        Public Property iErfSeite As Short
            Get
                Return m_iErfSeite
            End Get
            Set(ByVal value As Short)
                m_iErfSeite = value
            End Set
        End Property
        Public Property tEinlg As echtkoord
            Get
                ' Returns the stored point itself, so changing its coordinates changes this side.
                Return m_tEinlg
            End Get
            Set(ByVal value As echtkoord)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' Stores the given reference without copying, so the caller and this instance
                ' share the point afterwards; passing value.Clone keeps them apart.
                m_tEinlg = value
            End Set
        End Property
        Public Property tInnen As echtkoord
            Get
                Return m_tInnen
            End Get
            Set(ByVal value As echtkoord)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' Same as tEinlg: the reference is kept, not copied.
                m_tInnen = value
            End Set
        End Property
        Public Property iWptr As Short
            Get
                Return m_iWptr
            End Get
            Set(ByVal value As Short)
                m_iWptr = value
            End Set
        End Property
        Public Property iZptr As Short
            Get
                Return m_iZptr
            End Get
            Set(ByVal value As Short)
                m_iZptr = value
            End Set
        End Property
        Public Property iAnzEinl As Short
            Get
                Return m_iAnzEinl
            End Get
            Set(ByVal value As Short)
                m_iAnzEinl = value
            End Set
        End Property
        Public Property iSchicht As Short
            Get
                Return m_iSchicht
            End Get
            Set(ByVal value As Short)
                m_iSchicht = value
            End Set
        End Property
        Public Property eEinlBr As Single
            Get
                Return m_eEinlBr
            End Get
            Set(ByVal value As Single)
                m_eEinlBr = value
            End Set
        End Property
        Public Property eVschU As Single
            Get
                Return m_eVschU
            End Get
            Set(ByVal value As Single)
                m_eVschU = value
            End Set
        End Property
        Public Property iSnr As Short
            Get
                Return m_iSnr
            End Get
            Set(ByVal value As Short)
                m_iSnr = value
            End Set
        End Property
        Public Property iPtr As Short
            Get
                Return m_iPtr
            End Get
            Set(ByVal value As Short)
                m_iPtr = value
            End Set
        End Property

        Public Function Clone() As Tbldfeldseite Implements ISimpleCloneable(Of Tbldfeldseite).Clone
            Dim other As New Tbldfeldseite
            other.sKz = sKz
            other.sTyp = sTyp
            other.sKurs = sKurs
            ' Short and Char values are copied as they are, so zero or negative pointers carry
            ' over unchanged.
            other.iFeld = iFeld
            other.iErfFeld = iErfFeld
            other.iErfSeite = iErfSeite
            ' Clone on each point gives the new side its own objects, replacing the ones its
            ' constructor created; sharing them would let edits on one side move the other's
            ' points.
            other.tEinlg = tEinlg.Clone
            other.tInnen = tInnen.Clone
            ' The remaining fields are value types, so plain assignment gives independent copies.
            other.iWptr = iWptr
            other.iZptr = iZptr
            other.iAnzEinl = iAnzEinl
            other.iSchicht = iSchicht
            other.eEinlBr = eEinlBr
            other.eVschU = eVschU
            other.iSnr = iSnr
            other.iPtr = iPtr
            Return other
        End Function
    End Class
End Namespace
