' Holds one plastic strip record: a character code, two labels, four fixed-width text fields, a
' byte code, ten Single measurements, two Short values and two print texts. Labels and fixed-width
' fields reject Nothing. The fixed-width setters construct replacements using the existing field's
' Length and never store the caller's instance. The print text setter copies into a two-element
' array that keeps its identity. Clone constructs a fresh instance, clones the fixed-width values
' into Result's setters and copies everything else by value, with the print texts going through
' Utility.Clone.
Namespace Types
    Public NotInheritable Class TRSleisteKunst
        Implements ISimpleCloneable(Of TRSleisteKunst)
        '------------------------------------------------------------------------------------------------------------------------
        Private m_sKz As Char                         ' Kennzeichen
        ''' <summary>
        ''' Starts as String.Empty and its setter rejects Nothing, so reading it never returns
        ''' Nothing.
        ''' </summary>
        Private m_sKbez As String = String.Empty    ' Kurzbezeichnung
        Private m_sBez As String = String.Empty    ' Bezeichnung
        ''' <summary>
        ''' Created with size argument 2. Each assignment through sSkizzeBereich rebuilds it using
        ''' this Length, so the field is never Nothing and is never the caller's object.
        ''' </summary>
        Private m_sSkizzeBereich As New Text.FixedString(2)      ' Skizze: A-Zi (k.Skizze)
        Private m_sSkizze As New Text.FixedString(8)     ' Bitmaps   (max. 4  )
        ''' <summary>
        ''' Created with size argument 20, the largest of the four fixed-width fields, which is the
        ''' Length each replacement is built with.
        ''' </summary>
        Private m_sEinheit As New Text.FixedString(20)     ' RA-Einheiten (20 )
        Private m_sKzEinheit As New Text.FixedString(2)    ' Kurzzeichen RA-Einheit
        ''' <summary>
        ''' The Byte type alone limits this code to 0 through 255; it is 0 until set.
        ''' </summary>
        Private m_yFarbKz As Byte                       ' Farbkennzahl
        ''' <summary>
        ''' The ten Single fields from here through m_eEinstZusatz default to 0 and are stored
        ''' without any range check.
        ''' </summary>
        Private m_eBreite As Single                      ' Breite
        Private m_eDicke As Single                      ' Dicke
        Private m_eDeckbreite As Single                      ' Deckbreite
        Private m_eMechAbw As Single                      ' Mech. Abweichung
        Private m_eTechAbw As Single                      ' Techn.Abweichung
        Private m_eKgLfm As Single                      ' Gewicht kg/lfm
        ''' <summary>
        ''' The groove and nipple measures are independent Singles; this class does not relate them
        ''' to the width or thickness.
        ''' </summary>
        Private m_eNutbreite As Single                      ' Metall-Schiene: Nutbreite
        Private m_eNuttiefe As Single                      ' Metall-Schiene: Nuttiefe
        Private m_eNippel As Single                      ' Metall-Schiene: Nippel
        Private m_eEinstZusatz As Single                      ' Einstand (Zusatz)
        ''' <summary>
        ''' The Short pair iZptr and iZanz defaults to 0, and this class neither links the two nor
        ''' bounds them.
        ''' </summary>
        Private m_iZptr As Short                     ' Ptr. Zubehörartikel
        Private m_iZanz As Short                     ' Anzahl Zubehörartikel
        ''' <summary>
        ''' Upper bound 1 gives two elements; the setter keeps that length.
        ''' </summary>
        Private m_sDruckText(1) As String                 ' Druck-Text
        '------------------------------------------------------------------------------------------------------------------------
        Public Sub New()
            ' The getter returns the field array itself, so Utility.Initialize operates on the
            ' live array with String.Empty.
            Utility.Initialize(Me.sDruckText, String.Empty)
        End Sub
        '------------------------------------------------------------------------------------------------------------------------
        Public Property sKz As Char
            Get
                Return Me.m_sKz
            End Get
            Set(value As Char)
                Me.m_sKz = value
            End Set
        End Property
        '------------------------------------------------------------------------------------------------------------------------
        Public Property sKbez As String
            Get
                Return Me.m_sKbez
            End Get
            Set(value As String)
                ' Nothing throws ArgumentNullException and leaves the old label; an empty string
                ' is allowed.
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
                ' Refusing Nothing first means the next line reads Length only from the existing
                ' field, which is always present.
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' Uses this field's Length rather than value's. Assigning an instance built with
                ' size 6, for example, still produces a replacement constructed with Length 2.
                Me.m_sSkizzeBereich = New Text.FixedString(Me.m_sSkizzeBereich.Length, value)
            End Set
        End Property
        '------------------------------------------------------------------------------------------------------------------------
        Public Property sSkizze As Text.FixedString
            Get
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
                ' Here the existing Length is 20, so that is the size argument whatever value's
                ' own width is.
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
        Public Property eDeckbreite As Single
            Get
                Return Me.m_eDeckbreite
            End Get
            Set(value As Single)
                Me.m_eDeckbreite = value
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
        Public Property eNutbreite As Single
            Get
                Return Me.m_eNutbreite
            End Get
            Set(value As Single)
                Me.m_eNutbreite = value
            End Set
        End Property
        '------------------------------------------------------------------------------------------------------------------------
        Public Property eNuttiefe As Single
            Get
                Return Me.m_eNuttiefe
            End Get
            Set(value As Single)
                Me.m_eNuttiefe = value
            End Set
        End Property
        '------------------------------------------------------------------------------------------------------------------------
        Public Property eNippel As Single
            Get
                Return Me.m_eNippel
            End Get
            Set(value As Single)
                Me.m_eNippel = value
            End Set
        End Property
        '------------------------------------------------------------------------------------------------------------------------
        Public Property eEinstZusatz As Single
            Get
                Return Me.m_eEinstZusatz
            End Get
            Set(value As Single)
                Me.m_eEinstZusatz = value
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
        Public Property sDruckText As String()
            Get
                ' Returns the stored array itself; element writes through it skip the setter's
                ' checks.
                Return Me.m_sDruckText
            End Get
            Set(value As String())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' Only a two-element array is accepted; any other length throws
                ' ArgumentOutOfRangeException and nothing changes.
                If Me.m_sDruckText.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                ' Copies into the existing array, so references obtained earlier through the
                ' getter stay in step with this object.
                Array.Copy(value, Me.m_sDruckText, value.Length)
            End Set
        End Property
        '------------------------------------------------------------------------------------------------------------------------
        Public Function Clone() As TRSleisteKunst Implements ISimpleCloneable(Of TRSleisteKunst).Clone
            ' Result's constructor sets up its fixed-width fields and print text array before any
            ' copying starts.
            Dim Result As New TRSleisteKunst
            Result.sKz = Me.sKz
            Result.sKbez = Me.sKbez
            Result.sBez = Me.sBez
            ' Each fixed-width value is cloned and then rebuilt by Result's setter, so the two
            ' records share none of these objects.
            Result.sSkizzeBereich = Me.sSkizzeBereich.Clone
            Result.sSkizze = Me.sSkizze.Clone
            Result.sEinheit = Me.sEinheit.Clone
            Result.sKzEinheit = Me.sKzEinheit.Clone
            ' The byte, Single and Short values are copied directly, so later changes on one
            ' record do not affect the other.
            Result.yFarbKz = Me.yFarbKz
            Result.eBreite = Me.eBreite
            Result.eDicke = Me.eDicke
            Result.eDeckbreite = Me.eDeckbreite
            Result.eMechAbw = Me.eMechAbw
            Result.eTechAbw = Me.eTechAbw
            Result.eKgLfm = Me.eKgLfm
            Result.eNutbreite = Me.eNutbreite
            Result.eNuttiefe = Me.eNuttiefe
            Result.eNippel = Me.eNippel
            Result.eEinstZusatz = Me.eEinstZusatz
            Result.iZptr = Me.iZptr
            Result.iZanz = Me.iZanz
            ' This object's print texts are the source and Result's own array is the target.
            Utility.Clone(Me.sDruckText, Result.sDruckText)
            Return Result
        End Function
    End Class

End Namespace
