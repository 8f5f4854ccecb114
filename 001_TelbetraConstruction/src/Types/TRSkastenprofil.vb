' Holds one profile record: two labels, four fixed-width text fields, a byte code, five Single
' measurements, four Short values and two print texts. The labels and fixed-width fields reject
' Nothing. The fixed-width setters never store the caller's instance; each builds a replacement
' using the Length of the field it replaces, the fields having been declared with sizes 2, 8, 20
' and 2. Clone creates a fresh instance, clones each fixed-width value and passes it through those
' setters, copies the plain values, and hands the print texts to Utility.Clone.
Namespace Types
    Public NotInheritable Class TRSkastenprofil
        Implements ISimpleCloneable(Of TRSkastenprofil)
        '------------------------------------------------------------------------------------------------------------------------
        Private m_sKbez As String = String.Empty        ' Kurzbezeichnung
        ''' <summary>
        ''' Like m_sKbez, this starts as String.Empty and its setter refuses Nothing, so reading it
        ''' never gives Nothing.
        ''' </summary>
        Private m_sBez As String = String.Empty        ' Bezeichnung
        ''' <summary>
        ''' Created with size argument 2. Every later assignment through sSkizzeBereich is rebuilt
        ''' using this field's current Length. The field is never Nothing, because it is created in
        ''' its declaration and only ever replaced by a new instance.
        ''' </summary>
        Private m_sSkizzeBereich As New Text.FixedString(2)         ' Skizze: A-Zi (k.Skizze)
        Private m_sSkizze As New Text.FixedString(8)      ' Bitmaps   (max. 4  )
        Private m_sEinheit As New Text.FixedString(20)     ' RA-Einheiten (20 )
        Private m_sKzEinheit As New Text.FixedString(2)       ' Kurzzeichen RA-Einheit
        ''' <summary>
        ''' As a Byte, the code is limited to 0 through 255 by its type alone; it is 0 until set.
        ''' </summary>
        Private m_yFarbKz As Byte                       ' Farbkennzahl
        ''' <summary>
        ''' The five Single measurements default to 0 and are stored unchecked.
        ''' </summary>
        Private m_eBreite As Single                      ' Breite
        Private m_eDicke As Single                      ' Dicke
        Private m_eMechAbw As Single                      ' Mechan. Abweichung
        Private m_eTechAbw As Single                      ' Technische Abweichung
        Private m_eKgLfm As Single                      ' Gewicht kg/lfm
        ''' <summary>
        ''' The Short values come in two pairs, iZptr with iZanz and iVptr with iVanz, yet this
        ''' class neither links nor validates them; all four default to 0.
        ''' </summary>
        Private m_iZptr As Short                     ' Ptr. Zubehörartikel
        Private m_iZanz As Short                     ' Anzahl Zubehörartikel
        Private m_iVptr As Short                     ' Ptr. Vorstufe
        Private m_iVanz As Short                     ' Anzahl Vorstufe
        ''' <summary>
        ''' Upper bound 1 gives a two-element array. The setter only copies into it and never
        ''' replaces it.
        ''' </summary>
        Private m_sDruckText(1) As String                 ' Druck-Text
        '------------------------------------------------------------------------------------------------------------------------
        Public Sub New()
            ' The getter yields the live array, so Utility.Initialize is given the field's own two
            ' elements together with String.Empty.
            Utility.Initialize(Me.sDruckText, String.Empty)
        End Sub
        '------------------------------------------------------------------------------------------------------------------------
        Public Property sKbez As String
            Get
                Return Me.m_sKbez
            End Get
            Set(value As String)
                ' Refuses Nothing before assigning, so a failed assignment leaves the previous
                ' label in place; an empty string is allowed.
                If value Is Nothing Then Throw New ArgumentNullException("value")
                Me.m_sKbez = value
            End Set
        End Property
        '------------------------------------------------------------------------------------------------------------------------
        Public Property sBez As String
            Get
                Return Me.m_sBez
            End Get
            Set(value As String)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                Me.m_sBez = value
            End Set
        End Property
        '------------------------------------------------------------------------------------------------------------------------
        Public Property sSkizzeBereich As Text.FixedString
            Get
                Return Me.m_sSkizzeBereich
            End Get
            Set(value As Text.FixedString)
                ' Refusing Nothing first keeps the next line from reading a property of a missing
                ' value. Its own field is always present, so reading Length there is safe to
                ' evaluate.
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' The replacement is constructed from the existing field's Length and value, not
                ' from value's own width. Assigning an instance made with size 5, for example,
                ' still calls the constructor with this field's Length of 2.
                Me.m_sSkizzeBereich = New Text.FixedString(Me.m_sSkizzeBereich.Length, value)
            End Set
        End Property
        '------------------------------------------------------------------------------------------------------------------------
        Public Property sSkizze As Text.FixedString
            Get
                ' Returns the stored instance itself, not a copy.
                Return Me.m_sSkizze
            End Get
            Set(value As Text.FixedString)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                Me.m_sSkizze = New Text.FixedString(Me.m_sSkizze.Length, value)
            End Set
        End Property
        '------------------------------------------------------------------------------------------------------------------------
        Public Property sEinheit As Text.FixedString
            Get
                Return Me.m_sEinheit
            End Get
            Set(value As Text.FixedString)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                Me.m_sEinheit = New Text.FixedString(Me.m_sEinheit.Length, value)
            End Set
        End Property
        '------------------------------------------------------------------------------------------------------------------------
        Public Property sKzEinheit As Text.FixedString
            Get
                Return Me.m_sKzEinheit
            End Get
            Set(value As Text.FixedString)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                Me.m_sKzEinheit = New Text.FixedString(Me.m_sKzEinheit.Length, value)
            End Set
        End Property
        '------------------------------------------------------------------------------------------------------------------------
        Public Property yFarbKz As Byte
            Get
                Return Me.m_yFarbKz
            End Get
            Set(value As Byte)
                Me.m_yFarbKz = value
            End Set
        End Property
        '------------------------------------------------------------------------------------------------------------------------
        Public Property eBreite As Single
            Get
                Return Me.m_eBreite
            End Get
            Set(value As Single)
                Me.m_eBreite = value
            End Set
        End Property
        '------------------------------------------------------------------------------------------------------------------------
        Public Property eDicke As Single
            Get
                Return Me.m_eDicke
            End Get
            Set(value As Single)
                Me.m_eDicke = value
            End Set
        End Property
        '------------------------------------------------------------------------------------------------------------------------
        Public Property eMechAbw As Single
            Get
                Return Me.m_eMechAbw
            End Get
            Set(value As Single)
                Me.m_eMechAbw = value
            End Set
        End Property
        '------------------------------------------------------------------------------------------------------------------------
        Public Property eTechAbw As Single
            Get
                Return Me.m_eTechAbw
            End Get
            Set(value As Single)
                Me.m_eTechAbw = value
            End Set
        End Property
        '------------------------------------------------------------------------------------------------------------------------
        Public Property eKgLfm As Single
            Get
                Return Me.m_eKgLfm
            End Get
            Set(value As Single)
                Me.m_eKgLfm = value
            End Set
        End Property
        '------------------------------------------------------------------------------------------------------------------------
        Public Property iZptr As Short
            Get
                Return Me.m_iZptr
            End Get
            Set(value As Short)
                Me.m_iZptr = value
            End Set
        End Property
        '------------------------------------------------------------------------------------------------------------------------
        Public Property iZanz As Short
            Get
                Return Me.m_iZanz
            End Get
            Set(value As Short)
                Me.m_iZanz = value
            End Set
        End Property
        '------------------------------------------------------------------------------------------------------------------------
        Public Property iVptr As Short
            Get
                Return Me.m_iVptr
            End Get
            Set(value As Short)
                Me.m_iVptr = value
            End Set
        End Property
        '------------------------------------------------------------------------------------------------------------------------
        Public Property iVanz As Short
            Get
                Return Me.m_iVanz
            End Get
            Set(value As Short)
                Me.m_iVanz = value
            End Set
        End Property
        '------------------------------------------------------------------------------------------------------------------------
        Public Property sDruckText As String()
            Get
                ' Returns the live print text array, so element writes through it reach this
                ' object without going through the setter.
                Return Me.m_sDruckText
            End Get
            Set(value As String())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' Only a two-element array passes. Any other length throws
                ' ArgumentOutOfRangeException before anything is copied, so the texts stay as they
                ' were.
                If Me.m_sDruckText.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                ' Elements are copied into the existing array, which keeps earlier getter
                ' references valid and leaves the caller's array independent.
                Array.Copy(value, Me.m_sDruckText, value.Length)
            End Set
        End Property
        '------------------------------------------------------------------------------------------------------------------------
        Public Function Clone() As TRSkastenprofil Implements ISimpleCloneable(Of TRSkastenprofil).Clone
            ' The constructor gives Result fresh fixed-width fields and its own print text array
            ' before anything is copied.
            Dim Result As New TRSkastenprofil
            Result.sKbez = Me.sKbez
            Result.sBez = Me.sBez
            ' Each fixed-width value is cloned and then passed through Result's setter, which
            ' constructs yet another instance using Result's own field Length.
            Result.sSkizzeBereich = Me.sSkizzeBereich.Clone
            Result.sSkizze = Me.sSkizze.Clone
            Result.sEinheit = Me.sEinheit.Clone
            Result.sKzEinheit = Me.sKzEinheit.Clone
            ' Value-type fields (Byte, Single, Short) are copied directly, so the clone holds
            ' independent values.
            Result.yFarbKz = Me.yFarbKz
            Result.eBreite = Me.eBreite
            Result.eDicke = Me.eDicke
            Result.eMechAbw = Me.eMechAbw
            Result.eTechAbw = Me.eTechAbw
            Result.eKgLfm = Me.eKgLfm
            Result.iZptr = Me.iZptr
            Result.iZanz = Me.iZanz
            Result.iVptr = Me.iVptr
            Result.iVanz = Me.iVanz
            ' This object's array is the source and Result's constructor-made array is the target.
            Utility.Clone(Me.sDruckText, Result.sDruckText)
            Return Result
        End Function
    End Class

End Namespace
