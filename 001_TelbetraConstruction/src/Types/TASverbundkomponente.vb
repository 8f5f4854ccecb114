' One record holds Single measurements, a Byte, four strings and two fixed-length arrays, and
' Clone produces a copy that owns its own arrays. The arrays keep their declared lengths for the
' object's life because their setters copy element values into the existing arrays rather than
' storing the caller's array. The constructor passes each array to Utility.Initialize with a
' starting value. Clone builds its result through that same constructor before overwriting every
' field from the source.
Namespace Types

    Public NotInheritable Class TASverbundkomponente
        Implements ISimpleCloneable(Of TASverbundkomponente)

        Private m_eBreite As Single

        Public Property eBreite() As Single
            Get
                Return m_eBreite
            End Get
            Set(value As Single)
                m_eBreite = value
            End Set
        End Property

        Private m_eBrI As Single

        Public Property eBrI() As Single
            Get
                Return m_eBrI
            End Get
            Set(value As Single)
                m_eBrI = value
            End Set
        End Property

        Private m_eDicke As Single

        Public Property eDicke() As Single
            Get
                Return m_eDicke
            End Get
            Set(value As Single)
                m_eDicke = value
            End Set
        End Property

        Private m_eTechAbw As Single

        Public Property eTechAbw() As Single
            Get
                Return m_eTechAbw
            End Get
            Set(value As Single)
                m_eTechAbw = value
            End Set
        End Property

        Private m_eMechAbw As Single

        Public Property eMechAbw() As Single
            Get
                Return m_eMechAbw
            End Get
            Set(value As Single)
                m_eMechAbw = value
            End Set
        End Property

        ''' <summary>
        ''' The upper bound of 2 gives three Single entries, index 0 to 2, and a newly created
        ''' Single array already holds 0 in each slot.
        ''' </summary>
        Private m_eTechMechAbw As Single() = New Single(2) {}

        Public Property eTechMechAbw() As Single()
            Get
                Return m_eTechMechAbw
            End Get
            Set(value As Single())
                ' Accepts only a three-entry array; for example, {1.5, 2, 0} is copied element by
                ' element, while a two-entry array throws ArgumentOutOfRangeException before
                ' anything changes.
                If value Is Nothing Then Throw New System.ArgumentNullException("value")
                If m_eTechMechAbw.Length <> value.Length Then Throw New System.ArgumentOutOfRangeException("value")
                System.Array.Copy(value, m_eTechMechAbw, value.Length)
            End Set
        End Property

        Private m_eKgLfm As Single

        Public Property eKgLfm() As Single
            Get
                Return m_eKgLfm
            End Get
            Set(value As Single)
                m_eKgLfm = value
            End Set
        End Property

        ''' <summary>
        ''' The Byte type limits the stored value to the range 0 through 255.
        ''' </summary>
        Private m_yFarbKz As Byte

        Public Property yFarbKz() As Byte
            Get
                Return m_yFarbKz
            End Get
            Set(value As Byte)
                m_yFarbKz = value
            End Set
        End Property

        Private m_sKbez As String = String.Empty

        Public Property sKbez() As String
            Get
                Return m_sKbez
            End Get
            Set(value As String)
                If value Is Nothing Then Throw New System.ArgumentNullException("value")
                m_sKbez = value
            End Set
        End Property

        Private m_sBez As String = String.Empty

        Public Property sBez() As String
            Get
                Return m_sBez
            End Get
            Set(value As String)
                If value Is Nothing Then Throw New System.ArgumentNullException("value")
                m_sBez = value
            End Set
        End Property

        Private m_sBestellkode As String = String.Empty

        Public Property sBestellkode() As String
            Get
                Return m_sBestellkode
            End Get
            Set(value As String)
                If value Is Nothing Then Throw New System.ArgumentNullException("value")
                m_sBestellkode = value
            End Set
        End Property

        Private m_sEankode As String = String.Empty

        Public Property sEankode() As String
            Get
                Return m_sEankode
            End Get
            Set(value As String)
                If value Is Nothing Then Throw New System.ArgumentNullException("value")
                m_sEankode = value
            End Set
        End Property

        ''' <summary>
        ''' Holds two entries, index 0 and index 1, and the setter below enforces that length.
        ''' </summary>
        Private m_sDruckText As String() = New String(1) {}

        Public Property sDruckText() As String()
            Get
                ' Returns the owned array, so callers change the texts in place through its
                ' elements.
                Return m_sDruckText
            End Get
            Set(value As String())
                If value Is Nothing Then Throw New System.ArgumentNullException("value")
                If m_sDruckText.Length <> value.Length Then Throw New System.ArgumentOutOfRangeException("value")
                System.Array.Copy(value, m_sDruckText, value.Length)
            End Set
        End Property

        Public Sub New()
            ' This runs for every new instance, including the one Clone creates, so both arrays
            ' have gone through Utility.Initialize before the copy overwrites them.
            Utility.Initialize(Of Single)(eTechMechAbw, CSng((0)))
            Utility.Initialize(Of String)(sDruckText, String.Empty)
        End Sub

        Public Function Clone() As TASverbundkomponente Implements ISimpleCloneable(Of TASverbundkomponente).Clone
            Dim r As New TASverbundkomponente()
            r.eBreite = eBreite
            r.eBrI = eBrI
            r.eDicke = eDicke
            r.eTechAbw = eTechAbw
            r.eMechAbw = eMechAbw
            ' A plain element copy into r's own three-entry array is enough here because Single is
            ' a value type, so the clone shares no array with the original.
            System.Array.Copy(eTechMechAbw, r.eTechMechAbw, eTechMechAbw.Length)
            r.eKgLfm = eKgLfm
            r.yFarbKz = yFarbKz
            r.sKbez = sKbez
            r.sBez = sBez
            r.sBestellkode = sBestellkode
            r.sEankode = sEankode
            ' The string array goes through Utility.Clone with r's own array as the destination,
            ' so r keeps a separate two-entry array.
            Utility.Clone(sDruckText, r.sDruckText)
            Return r
        End Function
    End Class

End Namespace
