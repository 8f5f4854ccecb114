' Holds the data for one item: three Char codes, a fixed-width text field, several 16-bit
' pointers, a width, three-element flag and link arrays, a coordinate object and another flag. Its
' only behaviour is a deep Clone. The fixed-size members keep their shape for the object's
' lifetime, because setters copy into the existing arrays and rebuild the FixedString at its
' existing length instead of adopting the caller's object. Array getters hand out the internal
' arrays, so writing into a returned array changes this object directly.
Imports Telbetra.Construction.Text

Namespace Types

    Public NotInheritable Class HEinzelSprosse
        Implements ISimpleCloneable(Of HEinzelSprosse)

        ''' <summary>
        ''' The field initializers have already created the arrays before this body runs. Each array
        ''' is then passed to Utility.Initialize with its starting value: False for the two flag
        ''' arrays and 0S for verbindung.
        ''' </summary>
        Public Sub New()
            Utility.Initialize(bAnkerPunkt, False)
            Utility.Initialize(bSeite3InAnkerpunkt, False)
            Utility.Initialize(verbindung, 0S)
        End Sub

        Public Property kz() As Char
            Get
                Return m_kz
            End Get
            Set(ByVal value As Char)
                m_kz = value
            End Set
        End Property

        Public Property typ() As Char
            Get
                Return m_typ
            End Get
            Set(ByVal value As Char)
                m_typ = value
            End Set
        End Property

        Public Property kurs() As Char
            Get
                Return m_kurs
            End Get
            Set(ByVal value As Char)
                m_kurs = value
            End Set
        End Property

        Public Property feldnr() As FixedString
            Get
                Return m_feldnr
            End Get
            Set(ByVal value As FixedString)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' m_feldnr.Length is the length fixed at construction (5). Every assignment
                ' therefore builds a new FixedString of length 5 from value, rather than storing
                ' the caller's instance.
                m_feldnr = New FixedString(m_feldnr.Length, value)
            End Set
        End Property

        Public Property ptrben() As Int16
            Get
                Return m_ptrben
            End Get
            Set(ByVal value As Int16)
                m_ptrben = value
            End Set
        End Property

        ''' <summary>
        ''' Zeigt auf Z-Element für Element-Längenberechnung.
        ''' </summary>
        Public Property iPtrBenLz() As Int16
            Get
                Return m_iPtrBenLz
            End Get
            Set(ByVal value As Int16)
                m_iPtrBenLz = value
            End Set
        End Property

        ''' <summary>
        ''' Zeigt auf aktuelles Element für Bezugskanten-Ankopplung (Speicherung in ptrben erfolgt nur am Ende der Berechnung von (qptr,tptr))
        ''' </summary>
        Public Property iPtrBenAkt() As Int16
            Get
                Return m_iPtrBenAkt
            End Get
            Set(ByVal value As Int16)
                m_iPtrBenAkt = value
            End Set
        End Property

        Public Property breite() As Single
            Get
                Return m_breite
            End Get
            Set(ByVal value As Single)
                m_breite = value
            End Set
        End Property

        Public Property bAnkerPunkt() As Boolean()
            Get
                Return m_bAnkerPunkt
            End Get
            Set(ByVal value As Boolean())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' The array always keeps exactly three elements, declared with upper bound 2, so a
                ' shorter or longer array is refused. A matching array is copied element by
                ' element, so later changes to the caller's array do not reach this object.
                If m_bAnkerPunkt.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_bAnkerPunkt, value.Length)
            End Set
        End Property

        Public Property bSeite3InAnkerpunkt() As Boolean()
            Get
                Return m_bSeite3InAnkerpunkt
            End Get
            Set(ByVal value As Boolean())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If m_bSeite3InAnkerpunkt.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_bSeite3InAnkerpunkt, value.Length)
            End Set
        End Property

        Public Property seite() As echtkoord
            Get
                Return m_seite
            End Get
            Set(ByVal value As echtkoord)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' Unlike the array and FixedString setters, this stores the given instance itself,
                ' so the caller and this object share it afterwards.
                m_seite = value
            End Set
        End Property

        Public Property verbindung() As Int16()
            Get
                Return m_verbindung
            End Get
            Set(ByVal value As Int16())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If m_verbindung.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_verbindung, value.Length)
            End Set
        End Property

        Public Property ptrbogen() As Int16
            Get
                Return m_ptrbogen
            End Get
            Set(ByVal value As Int16)
                m_ptrbogen = value
            End Set
        End Property

        Public Property bDreifachKlinkschnitt() As Boolean
            Get
                Return m_bDreifachKlinkschnitt
            End Get
            Set(ByVal value As Boolean)
                m_bDreifachKlinkschnitt = value
            End Set
        End Property

        ''' <summary>
        ''' Produces a copy that shares no mutable state. feldnr and seite are cloned, and the three
        ''' arrays are copied into the new instance's own arrays, which its field initializers
        ''' created. The remaining members are values.
        ''' </summary>
        Public Function Clone() As HEinzelSprosse Implements ISimpleCloneable(Of HEinzelSprosse).Clone
            Dim tCloned As HEinzelSprosse

            tCloned = New HEinzelSprosse()

            tCloned.kz = kz
            tCloned.typ = typ
            tCloned.kurs = kurs
            tCloned.feldnr = feldnr.Clone()
            tCloned.ptrben = ptrben
            tCloned.iPtrBenLz = iPtrBenLz
            tCloned.iPtrBenAkt = iPtrBenAkt
            tCloned.breite = breite

            ' Copying straight into tCloned's arrays bypasses the setters' length checks. Those
            ' checks would pass anyway, since both sides have three elements.
            Array.Copy(bAnkerPunkt, tCloned.bAnkerPunkt, bAnkerPunkt.Length)
            Array.Copy(bSeite3InAnkerpunkt, tCloned.bSeite3InAnkerpunkt, bSeite3InAnkerpunkt.Length)

            tCloned.seite = seite.Clone()

            Array.Copy(verbindung, tCloned.verbindung, verbindung.Length)

            tCloned.ptrbogen = ptrbogen
            tCloned.bDreifachKlinkschnitt = bDreifachKlinkschnitt
            Return tCloned

        End Function

        Private m_kz As Char
        Private m_typ As Char
        Private m_kurs As Char
        ''' <summary>
        ''' Length 5 is the length the feldnr setter passes each time it rebuilds the value.
        ''' </summary>
        Private m_feldnr As New FixedString(5)
        Private m_ptrben As Int16
        Private m_iPtrBenLz As Int16
        Private m_iPtrBenAkt As Int16
        Private m_breite As Single
        ''' <summary>
        ''' Upper bound 2 gives three elements. All three array fields share this size, and the
        ''' setters and Clone rely on it.
        ''' </summary>
        Private m_bAnkerPunkt(2) As Boolean
        Private m_bSeite3InAnkerpunkt(2) As Boolean
        Private m_seite As New echtkoord()
        Private m_verbindung(2) As Int16
        Private m_ptrbogen As Int16
        Private m_bDreifachKlinkschnitt As Boolean

    End Class

End Namespace
