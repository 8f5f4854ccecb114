' Holds one wooden strip record: a character code, two labels, a fixed-width sketch field, groove
' and nipple measures in two sets, four-slot arrays of widths and thicknesses, a Short reference,
' waste and price values, and two print texts. The array properties hand out their live arrays and
' accept new values only as same-length element copies, so each array keeps its identity and
' length. Clone constructs a new instance, copies the scalar values through the setters and copies
' the Single arrays element by element with Array.Copy.
Namespace Types
    Public NotInheritable Class TRSleisteHolz
        Implements ISimpleCloneable(Of TRSleisteHolz)
        '------------------------------------------------------------------------------------------------------------------------
        Private m_sKz As Char                         ' Kennzeichen
        ''' <summary>
        ''' Starts as String.Empty and accepts no Nothing, so reading it never yields Nothing.
        ''' </summary>
        Private m_sKbez As String = String.Empty    ' Kurzbezeichnung
        Private m_sBez As String = String.Empty    ' Bezeichnung
        ''' <summary>
        ''' Created with size argument 8; the setter replaces it only with a newly constructed
        ''' instance built using this Length.
        ''' </summary>
        Private m_sSkizze As New Text.FixedString(8)  ' Bitmaps   (max. 4  )
        ''' <summary>
        ''' There are two groove sets: these three values and the ...Alu pair further down. The
        ''' class stores them independently and enforces no relation between them.
        ''' </summary>
        Private m_eNutbreite As Single                       ' Metall-Schiene: Nutbreite
        Private m_eNuttiefe As Single                       ' Metall-Schiene: Nuttiefe
        Private m_eNippel As Single                       ' Metall-Schiene: Nippel
        ''' <summary>
        ''' Upper bound 3 gives four elements, indices 0 to 3, all 0 by default. The setter accepts
        ''' only four-element arrays.
        ''' </summary>
        Private m_eBreite(3) As Single                ' Breiten (max. 4    )
        ''' <summary>
        ''' Same shape as m_eBreite: four elements, with the length fixed by the setter's check.
        ''' </summary>
        Private m_eDicke(3) As Single                ' Dicken  (max. 4    )
        ''' <summary>
        ''' A Short that defaults to 0 and is stored unchecked.
        ''' </summary>
        Private m_iPtrZub As Short                          ' Zubehör-Artikel
        ''' <summary>
        ''' Waste and price are plain Singles defaulting to 0, with no sign or range check.
        ''' </summary>
        Private m_eVerschnitt As Single                       ' Verschnitt
        Private m_ePreis As Single                       ' Preis
        Private m_eNutbreiteAlu As Single                       ' Metall-Schiene: Nutbreite
        Private m_eNuttiefeAlu As Single                       ' Metall-Schiene: Nuttiefe
        Private m_eDiffAlu As Single                       ' Differenzbreite
        ''' <summary>
        ''' Two elements, indices 0 and 1.
        ''' </summary>
        Private m_sDruckText(1) As String                 ' Druck-Text
        '------------------------------------------------------------------------------------------------------------------------
        Public Sub New()
            ' Each getter returns its live array, so Utility.Initialize is handed the field arrays
            ' themselves: 0.0F for the two measurement arrays (already 0 by language default) and
            ' String.Empty for the print texts.
            Utility.Initialize(Me.eBreite, 0.0F)
            Utility.Initialize(Me.eDicke, 0.0F)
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
                ' Refuses Nothing with ArgumentNullException and leaves the previous label in
                ' place.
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
        Public Property sSkizze As Text.FixedString
            Get
                Return Me.m_sSkizze
            End Get
            Set(value As Text.FixedString)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' The existing field's Length, not value's, is passed to the constructor, and
                ' value itself is not stored.
                Me.m_sSkizze = New Text.FixedString(Me.m_sSkizze.Length, value)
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
        Public Property eBreite As Single()
            Get
                ' Returns the live four-element array, so element writes through it change this
                ' record directly.
                Return Me.m_eBreite
            End Get
            Set(value As Single())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' Passing New Single() {10, 20, 30}, for example, fails here with
                ' ArgumentOutOfRangeException because 3 is not 4, and nothing is copied.
                If Me.m_eBreite.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                ' Copies the four values into the existing array rather than storing value, so the
                ' caller's array stays independent and earlier references keep working.
                Array.Copy(value, Me.m_eBreite, value.Length)
            End Set
        End Property
        '------------------------------------------------------------------------------------------------------------------------
        Public Property eDicke As Single()
            Get
                Return Me.m_eDicke
            End Get
            Set(value As Single())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' As with eBreite, only a four-element array passes; any other length throws
                ' before copying.
                If Me.m_eDicke.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, Me.m_eDicke, value.Length)
            End Set
        End Property
        '------------------------------------------------------------------------------------------------------------------------
        Public Property iPtrZub As Short
            Get
                Return Me.m_iPtrZub
            End Get
            Set(value As Short)
                Me.m_iPtrZub = value
            End Set
        End Property
        '------------------------------------------------------------------------------------------------------------------------
        Public Property eVerschnitt As Single
            Get
                Return Me.m_eVerschnitt
            End Get
            Set(value As Single)
                Me.m_eVerschnitt = value
            End Set
        End Property
        '------------------------------------------------------------------------------------------------------------------------
        Public Property ePreis As Single
            Get
                Return Me.m_ePreis
            End Get
            Set(value As Single)
                Me.m_ePreis = value
            End Set
        End Property
        '------------------------------------------------------------------------------------------------------------------------
        Public Property eNutbreiteAlu As Single
            Get
                Return Me.m_eNutbreiteAlu
            End Get
            Set(value As Single)
                Me.m_eNutbreiteAlu = value
            End Set
        End Property
        '------------------------------------------------------------------------------------------------------------------------
        Public Property eNuttiefeAlu As Single
            Get
                Return Me.m_eNuttiefeAlu
            End Get
            Set(value As Single)
                Me.m_eNuttiefeAlu = value
            End Set
        End Property
        '------------------------------------------------------------------------------------------------------------------------
        Public Property eDiffAlu As Single
            Get
                Return Me.m_eDiffAlu
            End Get
            Set(value As Single)
                Me.m_eDiffAlu = value
            End Set
        End Property
        '------------------------------------------------------------------------------------------------------------------------
        Public Property sDruckText As String()
            Get
                Return Me.m_sDruckText
            End Get
            Set(value As String())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If Me.m_sDruckText.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                ' Copies the two texts into the existing array, keeping its identity.
                Array.Copy(value, Me.m_sDruckText, value.Length)
            End Set
        End Property
        '------------------------------------------------------------------------------------------------------------------------
        Public Function Clone() As TRSleisteHolz Implements ISimpleCloneable(Of TRSleisteHolz).Clone
            ' The constructor gives Result its own four-element measurement arrays and two-element
            ' print text array before anything is copied.
            Dim Result As New TRSleisteHolz
            Result.sKz = Me.sKz
            Result.sKbez = Me.sKbez
            Result.sBez = Me.sBez
            ' Cloned and then rebuilt again by Result's setter, so the clone does not share the
            ' sketch object.
            Result.sSkizze = Me.sSkizze.Clone
            Result.eNutbreite = Me.eNutbreite
            Result.eNuttiefe = Me.eNuttiefe
            Result.eNippel = Me.eNippel
            ' Writes straight into Result's constructor-made arrays without going through the
            ' setters. Using this object's length as the count works because both sides are
            ' declared with four elements and neither setter allows a different length.
            Array.Copy(Me.eBreite, Result.eBreite, Me.eBreite.Length)
            Array.Copy(Me.eDicke, Result.eDicke, Me.eDicke.Length)
            Result.iPtrZub = Me.iPtrZub
            Result.eVerschnitt = Me.eVerschnitt
            Result.ePreis = Me.ePreis
            Result.eNutbreiteAlu = Me.eNutbreiteAlu
            Result.eNuttiefeAlu = Me.eNuttiefeAlu
            Result.eDiffAlu = Me.eDiffAlu
            ' This object's texts are the source and Result's array is the target.
            Utility.Clone(Me.sDruckText, Result.sDruckText)
            Return Result
        End Function
    End Class
End Namespace
