' Holds one record of Single, Boolean, Int16, Byte, String and FixedString values, plus a 2-by-3
' Single table and a two-entry text array. The constructor passes both arrays to Initialize, with
' 0 for the table and String.Empty for the texts. Every reference-typed setter rejects Nothing.
' The array setters copy into the existing arrays instead of replacing them, which keeps their
' sizes fixed and keeps array references already handed out by the getters current. Clone copies
' scalars directly, arrays element by element and sKennung through its own Clone, so the copy owns
' its arrays.
Option Explicit On
Option Strict On


Imports Telbetra.Construction.Text


Namespace Types

    Public NotInheritable Class TKSzusatzprofil
        Implements ISimpleCloneable(Of TKSzusatzprofil)

        Private m_eBreite As Single
        Private m_eBrI As Single
        Private m_eDicke As Single
        Private m_eTechAbw As Single
        Private m_eMechAbw As Single
        ''' <summary>
        ''' The upper bounds are 1 and 2, so the table holds 2 rows by 3 columns, 6 Singles in all.
        ''' </summary>
        Private m_eTechMechAbw(1, 2) As Single
        Private m_eKgLfm As Single
        Private m_bZusatzArtikel As Boolean
        Private m_iOptiKalk As Int16
        Private m_iPtrGewKl As Int16
        Private m_iPtrAusf As Int16
        Private m_iTptr As Int16
        Private m_iTanz As Int16
        Private m_iTypNr As Int16
        Private m_yVerw As Byte
        Private m_yFarbKz As Byte
        Private m_yEinheit As Byte
        ''' <summary>
        ''' Created with length 3. The sKennung setter passes that same length to every replacement.
        ''' </summary>
        Private m_sKennung As New FixedString(3)
        Private m_sKbez As String = String.Empty
        Private m_sBez As String = String.Empty
        Private m_sOnline As String = String.Empty
        Private m_sSkizze As String = String.Empty
        Private m_sBestellkode As String = String.Empty
        Private m_sEankode As String = String.Empty
        ''' <summary>
        ''' Upper bound 1 gives two entries. The constructor sets both before use.
        ''' </summary>
        Private m_sDruckText(1) As String


        Public Sub New()
            ' Both arrays already exist from the field initializers. These calls only set their
            ' starting contents.
            Initialize(Of Single)(eTechMechAbw, 0)
            Initialize(Of String)(sDruckText, String.Empty)
        End Sub


        Public Property eBreite() As Single
            Get
                Return m_eBreite
            End Get
            Set(ByVal value As Single)
                m_eBreite = value
            End Set
        End Property

        Public Property eBrI() As Single
            Get
                Return m_eBrI
            End Get
            Set(ByVal value As Single)
                m_eBrI = value
            End Set
        End Property

        Public Property eDicke() As Single
            Get
                Return m_eDicke
            End Get
            Set(ByVal value As Single)
                m_eDicke = value
            End Set
        End Property

        Public Property eTechAbw() As Single
            Get
                Return m_eTechAbw
            End Get
            Set(ByVal value As Single)
                m_eTechAbw = value
            End Set
        End Property

        Public Property eMechAbw() As Single
            Get
                Return m_eMechAbw
            End Get
            Set(ByVal value As Single)
                m_eMechAbw = value
            End Set
        End Property

        Public Property eTechMechAbw() As Single(,)
            Get
                ' Returns the stored table itself, so callers can change single cells in place
                ' without going through the setter.
                Return m_eTechMechAbw
            End Get
            Set(ByVal value As Single(,))
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                ' Length counts every element of a rank-2 array. A 2-by-3 array passes this check,
                ' and a 2-by-2 array (4 elements) throws. A 3-by-2 array (also 6 elements) passes
                ' too and is copied in row-major order.
                If (m_eTechMechAbw.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
                ' Array kopieren
                Array.Copy(value, m_eTechMechAbw, value.Length)
            End Set
        End Property

        Public Property eKgLfm() As Single
            Get
                Return m_eKgLfm
            End Get
            Set(ByVal value As Single)
                m_eKgLfm = value
            End Set
        End Property

        Public Property bZusatzArtikel() As Boolean
            Get
                Return m_bZusatzArtikel
            End Get
            Set(ByVal value As Boolean)
                m_bZusatzArtikel = value
            End Set
        End Property

        Public Property iOptiKalk() As Int16
            Get
                Return m_iOptiKalk
            End Get
            Set(ByVal value As Int16)
                m_iOptiKalk = value
            End Set
        End Property

        Public Property iPtrGewKl() As Int16
            Get
                Return m_iPtrGewKl
            End Get
            Set(ByVal value As Int16)
                m_iPtrGewKl = value
            End Set
        End Property

        Public Property iPtrAusf() As Int16
            Get
                Return m_iPtrAusf
            End Get
            Set(ByVal value As Int16)
                m_iPtrAusf = value
            End Set
        End Property

        Public Property iTptr() As Int16
            Get
                Return m_iTptr
            End Get
            Set(ByVal value As Int16)
                m_iTptr = value
            End Set
        End Property

        Public Property iTanz() As Int16
            Get
                Return m_iTanz
            End Get
            Set(ByVal value As Int16)
                m_iTanz = value
            End Set
        End Property

        Public Property iTypNr() As Int16
            Get
                Return m_iTypNr
            End Get
            Set(ByVal value As Int16)
                m_iTypNr = value
            End Set
        End Property

        Public Property yVerw() As Byte
            Get
                Return m_yVerw
            End Get
            Set(ByVal value As Byte)
                m_yVerw = value
            End Set
        End Property

        Public Property yFarbKz() As Byte
            Get
                Return m_yFarbKz
            End Get
            Set(ByVal value As Byte)
                m_yFarbKz = value
            End Set
        End Property

        Public Property yEinheit() As Byte
            Get
                Return m_yEinheit
            End Get
            Set(ByVal value As Byte)
                m_yEinheit = value
            End Set
        End Property

        Public Property sKennung() As FixedString
            Get
                Return m_sKennung
            End Get
            Set(ByVal value As FixedString)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                ' Stores a new FixedString built from the given value, not the caller's object.
                ' The current length (3 from the initializer) is passed, so every replacement is
                ' created with that same length.
                m_sKennung = New FixedString(m_sKennung.Length, value)
            End Set
        End Property

        Public Property sKbez() As String
            Get
                Return m_sKbez
            End Get
            Set(ByVal value As String)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                m_sKbez = value
            End Set
        End Property

        Public Property sBez() As String
            Get
                Return m_sBez
            End Get
            Set(ByVal value As String)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                m_sBez = value
            End Set
        End Property

        Public Property sOnline() As String
            Get
                Return m_sOnline
            End Get
            Set(ByVal value As String)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                m_sOnline = value
            End Set
        End Property

        Public Property sSkizze() As String
            Get
                Return m_sSkizze
            End Get
            Set(ByVal value As String)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                m_sSkizze = value
            End Set
        End Property

        Public Property sBestellkode() As String
            Get
                Return m_sBestellkode
            End Get
            Set(ByVal value As String)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                m_sBestellkode = value
            End Set
        End Property

        Public Property sEankode() As String
            Get
                Return m_sEankode
            End Get
            Set(ByVal value As String)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                m_sEankode = value
            End Set
        End Property

        Public Property sDruckText() As String()
            Get
                ' Returns the stored two-entry array, so a change to one entry goes straight into
                ' this object.
                Return m_sDruckText
            End Get
            Set(ByVal value As String())
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                ' Same rule as eTechMechAbw: exactly two entries are accepted, and they are copied
                ' into the existing array, so references to it that callers already hold stay
                ' current.
                If (m_sDruckText.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
                ' Array kopieren
                Array.Copy(value, m_sDruckText, value.Length)
            End Set
        End Property


        ''' <summary>
        ''' Erstellt eine Duplikat des aktuellen Objekts.
        ''' </summary>
        Public Function Clone() As TKSzusatzprofil Implements ISimpleCloneable(Of TKSzusatzprofil).Clone
            Dim returnValue As New TKSzusatzprofil

            With returnValue
                .eBreite = eBreite
                .eBrI = eBrI
                .eDicke = eDicke
                .eTechAbw = eTechAbw
                .eMechAbw = eMechAbw
                ' Copies all 6 cells into the table the new instance already owns, so the two
                ' objects never share it.
                Array.Copy(eTechMechAbw, .eTechMechAbw, eTechMechAbw.Length)
                .eKgLfm = eKgLfm
                .bZusatzArtikel = bZusatzArtikel
                .iOptiKalk = iOptiKalk
                .iPtrGewKl = iPtrGewKl
                .iPtrAusf = iPtrAusf
                .iTptr = iTptr
                .iTanz = iTanz
                .iTypNr = iTypNr
                .yVerw = yVerw
                .yFarbKz = yFarbKz
                .yEinheit = yEinheit
                ' The setter wraps the cloned FixedString in another new FixedString of length 3,
                ' so the copy holds its own instance.
                .sKennung = sKennung.Clone()
                .sKbez = sKbez
                .sBez = sBez
                .sOnline = sOnline
                .sSkizze = sSkizze
                .sBestellkode = sBestellkode
                .sEankode = sEankode
                ' Fills the copy's own two-entry array, which its constructor has already set to
                ' String.Empty, from this object's array.
                Utility.Clone(sDruckText, .sDruckText)
            End With 'returnValue

            Return (returnValue)
        End Function

    End Class

End Namespace
