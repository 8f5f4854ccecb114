' Holds one output connector record: a Short, a fixed nine-element Short array, two strings, two
' bytes and a Single, all reached through properties and duplicated by Clone. The scalar setters
' store any value unchecked. The string and array setters reject Nothing, and the array setter
' also rejects any length other than nine. Clone builds a fresh instance through the default
' constructor and copies every field, so the copy shares no array with the original.
Namespace Types
    Public NotInheritable Class TAusgabeVerbinder : Implements ISimpleCloneable(Of TAusgabeVerbinder)
        Private m_iWas As Short '           5 Ausgerichtet; Was ausgeben?
        ''' <summary>
        ''' New Short(8) {} allocates indices 0 through 8, so the array has nine elements, and the
        ''' setter keeps that length by copying into this array instead of replacing it.
        ''' </summary>
        Private m_iId() As Short = New Short( 8  ) {}  '   19 Identifikation der zu verbindeneden Objekte
        Private m_sVbKz As String = String.Empty  '        3 Verbindungskennzeichen, welches objektübergreifend ist
        Private m_sVbVarProf As String = String.Empty '   10 fest vorgebene Verbindungskürzel, z.B. E oder G
        Private m_yArt As Byte '                           1 Verbindungsart, z.B. Linie (Verbinden) oder Rahmen (Einschließen)
        Private m_yLage As Byte '                          1 Verbindungslage, z.B. Schlagleiste (Punkte müssen auf dem Verbinder liegen)
        Private m_eLg As Single '                          4 Lage des Verbinders, z.B. Schlagleistenversatzmaß, welches als Lageinformation der Punkte dienen kann
        '                                                ---- Summe: 48 bytes oder 6 Quadruples

        Public Sub New()
            ' Field initializers have already run, so iId holds its nine elements when it is
            ' passed here with a zero Short.
            Utility.Initialize(iId, 0S)
        End Sub


        Public Property iWas As Short
            Get
                Return m_iWas
            End Get
            Set(ByVal value As Short)
                m_iWas = value
            End Set
        End Property
        Public Property iId As Short()
            Get
                ' Returns the live array, not a copy: writing iId(3) = 5 on the result changes
                ' this object directly.
                Return m_iId
            End Get
            Set(ByVal value As Short())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' An input of eight or ten elements is rejected before anything is copied, so the
                ' stored array is left unchanged.
                If m_iId.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_iId, value.Length)
            End Set
        End Property
        Public Property sVbKz As String
            Get
                Return m_sVbKz
            End Get
            Set(ByVal value As String)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sVbKz = value
            End Set
        End Property
        Public Property sVbVarProf As String
            Get
                Return m_sVbVarProf
            End Get
            Set(ByVal value As String)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sVbVarProf = value
            End Set
        End Property
        Public Property yArt As Byte
            Get
                Return m_yArt
            End Get
            Set(ByVal value As Byte)
                m_yArt = value
            End Set
        End Property
        Public Property yLage As Byte
            Get
                Return m_yLage
            End Get
            Set(ByVal value As Byte)
                m_yLage = value
            End Set
        End Property
        Public Property eLg As Single
            Get
                Return m_eLg
            End Get
            Set(ByVal value As Single)
                m_eLg = value
            End Set
        End Property

        Public Function Clone() As TAusgabeVerbinder Implements ISimpleCloneable(Of TAusgabeVerbinder).Clone
            Dim other As New TAusgabeVerbinder
            other.iWas = iWas
            ' Copies the element values into the clone's own array, so a later change to either
            ' iId leaves the other untouched.
            Array.Copy(iId, other.iId, iId.Length)
            other.sVbKz = sVbKz
            other.sVbVarProf = sVbVarProf
            other.yArt = yArt
            other.yLage = yLage
            other.eLg = eLg
            Return other
        End Function
    End Class
End Namespace
