' Holds a variant of the btrsandwich record with room for eleven entries per array and two
' print-text strings, and gives an independent copy through Clone. It has no sKennung, iLaufNr or
' sFolgeGlas. FixedString setters rebuild the value at the declared width, array setters copy into
' the existing arrays, and collection setters keep the given reference. The constructor fills
' every array, including sDruckText, with zero or String.Empty. Clone relies on those arrays
' existing in the new instance and copies into them.
Imports Telbetra.Construction.Text
Imports Telbetra.Framework

Namespace Types
    Public NotInheritable Class btrsandwichCache
        Implements ISimpleCloneable(Of btrsandwichCache)

        ' Felder
        Private m_eUgWert As Single
        Private m_ePsiWert As Single
        ''' <summary>
        ''' The widths 6 and 30 are set here and passed on by the setters. They match btrsandwich,
        ''' so short and long names fit the same space in both records.
        ''' </summary>
        Private m_sKurzBez As New FixedString(6)
        Private m_sBez As New FixedString(30)
        Private m_iRabstufe As Int16
        Private m_iSkzNr As Int16
        Private m_sFuellkz As Char
        Private m_sSortkz As Char
        ''' <summary>
        ''' These collections are built with 10 where btrsandwich uses 5. Their setters store any
        ''' non-null collection without checking its size.
        ''' </summary>
        Private m_sArtikelNr As New FixedStringCollection(10, 20)
        ''' <summary>
        ''' An upper bound of 10 gives eleven elements, indices 0 to 10. The same holds for
        ''' iDeckBreite, ePreis and iStueck.
        ''' </summary>
        Private m_iDicke(10) As Int16
        Private m_sKorrekturh As New FixedStringCollection(10, 5)
        Private m_sKorrekturb As New FixedStringCollection(10, 5)
        Private m_iDeckBreite(10) As Int16
        Private m_sVerlauf As New FixedStringCollection(10, 1)
        Private m_ePreis(10) As Single
        Private m_iStueck(10) As Int16
        ''' <summary>
        ''' sDruckText has upper bound 1, so it holds two strings. Until the constructor runs, both
        ''' elements are Nothing, because that is the default for a String array.
        ''' </summary>
        Private m_sDruckText(1) As String

        ' Eigenschaften
        Public Property eUgWert As Single
            Get
                Return m_eUgWert
            End Get
            Set(ByVal value As Single)
                m_eUgWert = value
            End Set
        End Property


        Public Property ePsiWert As Single
            Get
                Return m_ePsiWert
            End Get
            Set(ByVal value As Single)
                m_ePsiWert = value
            End Set
        End Property


        Public Property sKurzBez As FixedString
            Get
                Return m_sKurzBez
            End Get
            Set(ByVal value As FixedString)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                ' A new FixedString is built with the existing Length, 6 here, so the width set at
                ' declaration carries into every assigned value.
                m_sKurzBez = New FixedString(m_sKurzBez.Length, value)
            End Set
        End Property


        Public Property sBez As FixedString
            Get
                Return m_sBez
            End Get
            Set(ByVal value As FixedString)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                m_sBez = New FixedString(m_sBez.Length, value)
            End Set
        End Property


        Public Property iRabstufe As Int16
            Get
                Return m_iRabstufe
            End Get
            Set(ByVal value As Int16)
                m_iRabstufe = value
            End Set
        End Property


        Public Property iSkzNr As Int16
            Get
                Return m_iSkzNr
            End Get
            Set(ByVal value As Int16)
                m_iSkzNr = value
            End Set
        End Property


        Public Property sFuellkz As Char
            Get
                Return m_sFuellkz
            End Get
            Set(ByVal value As Char)
                m_sFuellkz = value
            End Set
        End Property


        Public Property sSortkz As Char
            Get
                Return m_sSortkz
            End Get
            Set(ByVal value As Char)
                m_sSortkz = value
            End Set
        End Property


        Public Property sArtikelNr As FixedStringCollection
            Get
                Return m_sArtikelNr
            End Get
            Set(ByVal value As FixedStringCollection)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                ' The given collection is stored by reference. After this call, the caller and
                ' this record share it.
                m_sArtikelNr = value
            End Set
        End Property


        Public Property iDicke As Int16()
            Get
                ' Returns the live array, so changes made through the returned reference skip the
                ' length check in the setter.
                Return m_iDicke
            End Get
            Set(ByVal value As Int16())
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                ' Only an eleven-element array passes. For example, a six-element array taken from
                ' btrsandwich.iDicke throws ArgumentOutOfRangeException instead of being partly
                ' copied.
                If (m_iDicke.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_iDicke, value.Length)
            End Set
        End Property


        Public Property sKorrekturh As FixedStringCollection
            Get
                Return m_sKorrekturh
            End Get
            Set(ByVal value As FixedStringCollection)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                m_sKorrekturh = value
            End Set
        End Property


        Public Property sKorrekturb As FixedStringCollection
            Get
                Return m_sKorrekturb
            End Get
            Set(ByVal value As FixedStringCollection)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                m_sKorrekturb = value
            End Set
        End Property


        Public Property iDeckBreite As Int16()
            Get
                Return m_iDeckBreite
            End Get
            Set(ByVal value As Int16())
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                If (m_iDeckBreite.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_iDeckBreite, value.Length)
            End Set
        End Property


        Public Property sVerlauf As FixedStringCollection
            Get
                Return m_sVerlauf
            End Get
            Set(ByVal value As FixedStringCollection)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                m_sVerlauf = value
            End Set
        End Property


        Public Property ePreis As Single()
            Get
                Return m_ePreis
            End Get
            Set(ByVal value As Single())
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                If (m_ePreis.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_ePreis, value.Length)
            End Set
        End Property


        Public Property iStueck As Int16()
            Get
                Return m_iStueck
            End Get
            Set(ByVal value As Int16())
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                If (m_iStueck.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_iStueck, value.Length)
            End Set
        End Property


        Public Property sDruckText As String()
            Get
                ' Returns the live two-element array, so callers can change single lines in place.
                Return m_sDruckText
            End Get
            Set(ByVal value As String())
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                If (m_sDruckText.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
                ' The array itself is kept. Only the two string references are copied into it from
                ' value.
                Array.Copy(value, m_sDruckText, value.Length)
            End Set
        End Property


        ' Konstruktor
        Public Sub New()
            Utility.Initialize(Me.iDicke, CType(0, Int16))
            Utility.Initialize(Me.iDeckBreite, CType(0, Int16))
            Utility.Initialize(Me.ePreis, 0.0F)
            Utility.Initialize(Me.iStueck, CType(0, Int16))
            ' The text slots start as String.Empty, not Nothing, so a new record has two empty
            ' lines. The numeric arrays are filled with typed zeros.
            Utility.Initialize(Me.sDruckText, String.Empty)
        End Sub


        ' Klonfunktion
        Public Function Clone() As btrsandwichCache Implements ISimpleCloneable(Of btrsandwichCache).Clone
            ' Clone copies scalars directly and clones strings and collections. For the arrays, it
            ' copies into the instance the constructor just built, which already has
            ' eleven-element and two-element arrays.
            Clone = New btrsandwichCache()

            ' Felder
            Clone.eUgWert = Me.eUgWert
            Clone.ePsiWert = Me.ePsiWert
            Clone.sKurzBez = Me.sKurzBez.Clone()
            Clone.sBez = Me.sBez.Clone()
            Clone.iRabstufe = Me.iRabstufe
            Clone.iSkzNr = Me.iSkzNr
            Clone.sFuellkz = Me.sFuellkz
            Clone.sSortkz = Me.sSortkz
            Clone.sArtikelNr = Me.sArtikelNr.Clone()
            Array.Copy(Me.iDicke, Clone.iDicke, Me.iDicke.Length)
            Clone.sKorrekturh = Me.sKorrekturh.Clone()
            Clone.sKorrekturb = Me.sKorrekturb.Clone()
            Array.Copy(Me.iDeckBreite, Clone.iDeckBreite, Me.iDeckBreite.Length)
            Clone.sVerlauf = Me.sVerlauf.Clone()
            Array.Copy(Me.ePreis, Clone.ePreis, Me.ePreis.Length)
            Array.Copy(Me.iStueck, Clone.iStueck, Me.iStueck.Length)
            ' The target is the clone's own sDruckText array, not a reference to this one.
            ' Replacing a line in the copy does not change this record.
            Utility.Clone(Me.sDruckText, Clone.sDruckText)
        End Function

    End Class
End Namespace
