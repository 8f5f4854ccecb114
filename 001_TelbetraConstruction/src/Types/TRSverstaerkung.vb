' Holds one record of two plain strings, four FixedString values, a Byte, two Single values and a
' two-element sDruckText array, with a Clone that rebuilds them in a new instance. Setters for
' strings and FixedString values reject Nothing. The FixedString setters keep the width from each
' field's declaration, and the sDruckText setter writes into the existing array, so the copy made
' by Clone through these setters follows the same rules.
Imports Telbetra.Construction.Text

Namespace Types

    Public NotInheritable Class TRSverstaerkung
        Implements ISimpleCloneable(Of TRSverstaerkung)

        ''' <summary>
        ''' The sDruckText field initializer has already run here, so Utility.Initialize gets the
        ''' two-element array, and each clone starts from this same state.
        ''' </summary>
        Public Sub New()
            Utility.Initialize(sDruckText, String.Empty)
        End Sub

        ''' <summary>
        ''' The String.Empty default plus the Nothing check in the setter mean that sKbez, and sBez
        ''' below, never read as Nothing.
        ''' </summary>
        Private m_sKbez As String = String.Empty
        Public Property sKbez As String
            Get
                Return m_sKbez
            End Get
            Set(value As String)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sKbez = value
            End Set
        End Property

        Private m_sBez As String = String.Empty
        Public Property sBez As String
            Get
                Return m_sBez
            End Get
            Set(value As String)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sBez = value
            End Set
        End Property

        ''' <summary>
        ''' Declared width 2; the setter passes m_sSkizzeBereich.Length into a new FixedString, so
        ''' assigned values are rebuilt at 2 and the caller's instance is never stored.
        ''' </summary>
        Private m_sSkizzeBereich As New FixedString(2)
        Public Property sSkizzeBereich As FixedString
            Get
                Return m_sSkizzeBereich
            End Get
            Set(value As FixedString)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sSkizzeBereich = New FixedString(m_sSkizzeBereich.Length, value)
            End Set
        End Property

        ''' <summary>
        ''' Width 8, kept by the same setter pattern.
        ''' </summary>
        Private m_sSkizze As New FixedString(8)
        Public Property sSkizze As FixedString
            Get
                Return m_sSkizze
            End Get
            Set(value As FixedString)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sSkizze = New FixedString(m_sSkizze.Length, value)
            End Set
        End Property

        Private m_sEinheit As New FixedString(20)
        Public Property sEinheit As FixedString
            Get
                Return m_sEinheit
            End Get
            Set(value As FixedString)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sEinheit = New FixedString(m_sEinheit.Length, value)
            End Set
        End Property

        Private m_sKzEinheit As New FixedString(2)
        Public Property sKzEinheit As FixedString
            Get
                Return m_sKzEinheit
            End Get
            Set(value As FixedString)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sKzEinheit = New FixedString(m_sKzEinheit.Length, value)
            End Set
        End Property

        Private m_yFarbKz As Byte
        Public Property yFarbKz As Byte
            Get
                Return m_yFarbKz
            End Get
            Set(value As Byte)
                m_yFarbKz = value
            End Set
        End Property

        ''' <summary>
        ''' eBreite and eDicke take any Single, including negative, zero and NaN, unchecked.
        ''' </summary>
        Private m_eBreite As Single
        Public Property eBreite As Single
            Get
                Return m_eBreite
            End Get
            Set(value As Single)
                m_eBreite = value
            End Set
        End Property

        Private m_eDicke As Single
        Public Property eDicke As Single
            Get
                Return m_eDicke
            End Get
            Set(value As Single)
                m_eDicke = value
            End Set
        End Property

        ''' <summary>
        ''' New String(1) {} gives indexes 0 and 1; this array object stays the same for the
        ''' instance's life because the setter only copies into it.
        ''' </summary>
        Private m_sDruckText As String() = New String(1) {}
        Public Property sDruckText As String()
            Get
                ' The getter hands out the live array, so element writes by a caller change this
                ' record.
                Return m_sDruckText
            End Get
            Set(value As String())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' A value of any length other than 2, such as a three-element array, throws
                ' ArgumentOutOfRangeException, and nothing is copied in that case.
                If (m_sDruckText.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_sDruckText, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' FixedString clones go through the setters and are rebuilt once more at this instance's
        ''' widths; sDruckText instead goes to Utility.Clone together with the copy's own array.
        ''' </summary>
        Public Function Clone() As TRSverstaerkung Implements ISimpleCloneable(Of TRSverstaerkung).Clone
            Dim oCloned = New TRSverstaerkung

            oCloned.sKbez = sKbez
            oCloned.sBez = sBez
            oCloned.sSkizzeBereich = sSkizzeBereich.Clone
            oCloned.sSkizze = sSkizze.Clone
            oCloned.sEinheit = sEinheit.Clone
            oCloned.sKzEinheit = sKzEinheit.Clone
            oCloned.yFarbKz = yFarbKz
            oCloned.eBreite = eBreite
            oCloned.eDicke = eDicke
            Utility.Clone(sDruckText, oCloned.sDruckText)

            Return oCloned
        End Function

    End Class

End Namespace
