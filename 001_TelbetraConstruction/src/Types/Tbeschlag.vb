' Holds the descriptive data of one fitting: a Short, four Boolean flags, a FixedString code,
' seven strings and three Char values, with Clone producing independent copies. The string setters
' reject Nothing and every string field starts as String.Empty, so these getters never return
' Nothing. The kbez setter never stores the object it is given. It builds a new FixedString from
' the value, using the Length of the current field, so the width set by the initializer is carried
' into every replacement.
Imports Telbetra.Construction.Text

Namespace Types
    Public NotInheritable Class Tbeschlag : Implements ISimpleCloneable(Of Tbeschlag)
        Private m_iPivot As Short            ' 2  Pivot
        Private m_bFehlerBild As Boolean         ' 2  Fehlerbild immer zeigen
        Private m_bStulpfolgeProSeite As Boolean ' 2  Stulpfolge pro Seite
        Private m_bNeu As Boolean                ' 2  neu
        Private m_bDoorLeaf As Boolean           ' 2  Türblatt handlich oder nicht
        ''' <summary>
        ''' Built with 5 as its length argument. Each later assignment through kbez passes the
        ''' current Length into the replacement, not the length of the assigned object.
        ''' </summary>
        Private m_kbez As FixedString = New FixedString(5) '   6 Beschlagbezeichnung
        Private m_sBez As String = String.Empty '   49 Beschlagbezeichnung
        Private m_sBildKbez As String = String.Empty '    6 Bildname des Beschlags
        ''' <summary>
        ''' A Char field such as this one starts as ChrW(0) until a value is set.
        ''' </summary>
        Private m_sBildStil As Char              '    1 Bildstil des Beschlags
        Private m_sBildKbezG As String = String.Empty '    8 Bildname der GriffAnsicht des Beschlags
        Private m_sBildStilG As Char             '    1 Bildstil der GriffAnsicht des Beschlags
        Private m_sGriffLage As Char             '    1 Griffposition
        Private m_sBesTyp As String = String.Empty  '    3 Typrepräsentanz
        Private m_sOpType As String = String.Empty  '   16 Öffnen Richtung
        Private m_sOpDir As String = String.Empty   '   20 Öffnungsrichtung
        Private m_sOpStop As String = String.Empty  '   20 Angehalten

        Public Property iPivot As Short
            Get
                Return m_iPivot
            End Get
            Set(ByVal value As Short)
                m_iPivot = value
            End Set
        End Property
        Public Property bFehlerBild As Boolean
            Get
                Return m_bFehlerBild
            End Get
            Set(ByVal value As Boolean)
                m_bFehlerBild = value
            End Set
        End Property
        Public Property bStulpfolgeProSeite As Boolean
            Get
                Return m_bStulpfolgeProSeite
            End Get
            Set(ByVal value As Boolean)
                m_bStulpfolgeProSeite = value
            End Set
        End Property
        Public Property bNeu As Boolean
            Get
                Return m_bNeu
            End Get
            Set(ByVal value As Boolean)
                m_bNeu = value
            End Set
        End Property
        Public Property bDoorLeaf As Boolean
            Get
                Return m_bDoorLeaf
            End Get
            Set(ByVal value As Boolean)
                m_bDoorLeaf = value
            End Set
        End Property
        Public Property kbez As FixedString
            Get
                ' Returns the stored FixedString instance itself, not a copy.
                Return m_kbez
            End Get
            Set(ByVal value As FixedString)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' Passes m_kbez.Length rather than the length of value into the new FixedString,
                ' and the caller's object is not kept as the field.
                m_kbez = New FixedString(m_kbez.Length, value)
            End Set
        End Property
        Public Property sBez As String
            Get
                Return m_sBez
            End Get
            Set(ByVal value As String)
                ' String.Empty is accepted; only Nothing is rejected, which keeps every string
                ' property non-null.
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sBez = value
            End Set
        End Property
        Public Property sBildKbez As String
            Get
                Return m_sBildKbez
            End Get
            Set(ByVal value As String)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sBildKbez = value
            End Set
        End Property
        Public Property sBildStil As Char
            Get
                Return m_sBildStil
            End Get
            Set(ByVal value As Char)
                m_sBildStil = value
            End Set
        End Property
        Public Property sBildKbezG As String
            Get
                Return m_sBildKbezG
            End Get
            Set(ByVal value As String)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sBildKbezG = value
            End Set
        End Property
        Public Property sBildStilG As Char
            Get
                Return m_sBildStilG
            End Get
            Set(ByVal value As Char)
                m_sBildStilG = value
            End Set
        End Property
        Public Property sGriffLage As Char
            Get
                Return m_sGriffLage
            End Get
            Set(ByVal value As Char)
                m_sGriffLage = value
            End Set
        End Property
        Public Property sBesTyp As String
            Get
                Return m_sBesTyp
            End Get
            Set(ByVal value As String)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sBesTyp = value
            End Set
        End Property
        Public Property sOpType As String
            Get
                Return m_sOpType
            End Get
            Set(ByVal value As String)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sOpType = value
            End Set
        End Property
        Public Property sOpDir As String
            Get
                Return m_sOpDir
            End Get
            Set(ByVal value As String)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sOpDir = value
            End Set
        End Property
        Public Property sOpStop As String
            Get
                Return m_sOpStop
            End Get
            Set(ByVal value As String)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sOpStop = value
            End Set
        End Property

        Public Function Clone() As Tbeschlag Implements ISimpleCloneable(Of Tbeschlag).Clone
            ' The new instance starts with its own FixedString and empty strings, which the
            ' following assignments replace.
            Dim other As New Tbeschlag
            other.iPivot = iPivot
            other.bFehlerBild = bFehlerBild
            other.bStulpfolgeProSeite = bStulpfolgeProSeite
            other.bNeu = bNeu
            other.bDoorLeaf = bDoorLeaf
            ' kbez.Clone goes through the setter, which wraps it again in a new FixedString of the
            ' same length, so the copy never holds the original's kbez object.
            other.kbez = kbez.Clone
            ' Strings are immutable, so assigning the same reference is enough, and these setters
            ' cannot throw because the source values are never Nothing.
            other.sBez = sBez
            other.sBildKbez = sBildKbez
            other.sBildStil = sBildStil
            other.sBildKbezG = sBildKbezG
            other.sBildStilG = sBildStilG
            other.sGriffLage = sGriffLage
            other.sBesTyp = sBesTyp
            other.sOpType = sOpType
            other.sOpDir = sOpDir
            other.sOpStop = sOpStop
            Return other
        End Function
    End Class
End Namespace
