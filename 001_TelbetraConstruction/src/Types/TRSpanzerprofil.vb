' Holds one record of plain strings, fixed-width FixedString values, a Byte, six Single values,
' two Int16 values and a two-element sDruckText array, and builds copies of it through Clone. The
' string and FixedString setters reject Nothing. Each FixedString setter rebuilds the value at the
' width set by that field's initializer, and the sDruckText setter copies into the existing array,
' so these shapes hold for the object's whole life. Clone creates the copy with the constructor
' and fills it through the same setters, so a copy keeps the same rules.
Imports Telbetra.Construction.Text

Namespace Types

    Public NotInheritable Class TRSpanzerprofil
        Implements ISimpleCloneable(Of TRSpanzerprofil)

        ''' <summary>
        ''' Field initializers run before this body, so sDruckText already holds its two-element
        ''' array when Utility.Initialize receives it; each copy made by Clone passes through here
        ''' too.
        ''' </summary>
        Public Sub New()
            Utility.Initialize(sDruckText, String.Empty)
        End Sub

        ''' <summary>
        ''' sKbez and sBez start as String.Empty and their setters refuse Nothing, so neither ever
        ''' reads back as Nothing.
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
        ''' The width 2 is chosen only here. The setter reads m_sSkizzeBereich.Length before
        ''' replacing the field and passes it to the new FixedString, so each later value is rebuilt
        ''' at that width and the field never holds the caller's instance.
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
        ''' Width 8, carried into each replacement the same way.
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

        ''' <summary>
        ''' Width 20, kept by the setter in the same way.
        ''' </summary>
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
        ''' eBreite and the other Single members accept any value, including zero, negatives, NaN
        ''' and infinity; none of their setters checks it.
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

        Private m_eDeckbreite As Single
        Public Property eDeckbreite As Single
            Get
                Return m_eDeckbreite
            End Get
            Set(value As Single)
                m_eDeckbreite = value
            End Set
        End Property

        Private m_eMechAbw As Single
        Public Property eMechAbw As Single
            Get
                Return m_eMechAbw
            End Get
            Set(value As Single)
                m_eMechAbw = value
            End Set
        End Property

        Private m_eTechAbw As Single
        Public Property eTechAbw As Single
            Get
                Return m_eTechAbw
            End Get
            Set(value As Single)
                m_eTechAbw = value
            End Set
        End Property

        Private m_eKgLfm As Single
        Public Property eKgLfm As Single
            Get
                Return m_eKgLfm
            End Get
            Set(value As Single)
                m_eKgLfm = value
            End Set
        End Property

        ''' <summary>
        ''' iZptr and iZanz are separate Int16 values from -32768 to 32767, stored without checks.
        ''' </summary>
        Private m_iZptr As Int16
        Public Property iZptr As Int16
            Get
                Return m_iZptr
            End Get
            Set(value As Int16)
                m_iZptr = value
            End Set
        End Property

        Private m_iZanz As Int16
        Public Property iZanz As Int16
            Get
                Return m_iZanz
            End Get
            Set(value As Int16)
                m_iZanz = value
            End Set
        End Property

        ''' <summary>
        ''' New String(1) {} makes two elements, indexes 0 and 1, both Nothing until the constructor
        ''' runs.
        ''' </summary>
        Private m_sDruckText As String() = New String(1) {}
        Public Property sDruckText As String()
            Get
                ' Returns the live array, so writing an element through this getter changes this
                ' instance.
                Return m_sDruckText
            End Get
            Set(value As String())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' Length must match exactly: a two-element array is accepted, while a one- or
                ' three-element array throws ArgumentOutOfRangeException.
                If (m_sDruckText.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
                ' Copies into the field's own array rather than storing value, so later edits to
                ' the caller's array do not show here.
                Array.Copy(value, m_sDruckText, value.Length)
            End Set
        End Property

        Public Function Clone() As TRSpanzerprofil Implements ISimpleCloneable(Of TRSpanzerprofil).Clone
            Dim oCloned = New TRSpanzerprofil

            oCloned.sKbez = sKbez
            oCloned.sBez = sBez
            oCloned.sSkizzeBereich = sSkizzeBereich.Clone
            oCloned.sSkizze = sSkizze.Clone
            oCloned.sEinheit = sEinheit.Clone
            oCloned.sKzEinheit = sKzEinheit.Clone
            oCloned.yFarbKz = yFarbKz
            oCloned.eBreite = eBreite
            oCloned.eDicke = eDicke
            oCloned.eDeckbreite = eDeckbreite
            oCloned.eMechAbw = eMechAbw
            oCloned.eTechAbw = eTechAbw
            oCloned.eKgLfm = eKgLfm
            oCloned.iZptr = iZptr
            oCloned.iZanz = iZanz
            ' The copy's array, made by its constructor, is handed with this one to Utility.Clone
            ' instead of being replaced through the setter.
            Utility.Clone(sDruckText, oCloned.sDruckText)

            Return oCloned
        End Function

    End Class

End Namespace
