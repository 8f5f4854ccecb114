' Holds one fitting parameter entry: three Boolean flags, seven key and name strings, and two
' two-element String arrays for parameter names and values, with Clone producing a separate copy.
' The seven single strings start as String.Empty and their setters reject Nothing. The array
' elements start as Nothing and are never validated. The array setters reject Nothing and any
' length other than two, then copy the elements into the existing arrays, so each instance keeps
' its own two-slot storage.
Namespace Types
    Public NotInheritable Class TbeschlagParameter : Implements ISimpleCloneable(Of TbeschlagParameter)
        ''' <summary>
        ''' No setter in this class changes bChanged; it only holds what callers assign.
        ''' </summary>
        Private m_bChanged As Boolean              ' 2	wird auf true gesetzt, wenn Objekt verändert wurde (Screen, Prophandler, etc.)
        Private m_bAusgabeInPa As Boolean          ' 2 neue Eigenschaft: wird z.Z. von m_bStuAusgabeUns abgeleitet
        Private m_bAusgabeInAusw As Boolean        ' 2 Eigenschaft für Auswertungspoisitonen
        Private m_sHerstellerKey As String = String.Empty    ' 5 Key des Herstellers aus ODBC-Datenbank
        Private m_sParamKey As String = String.Empty         ' 8 Key des Parameter-Typs
        Private m_sParamKeyT As String = String.Empty      ' 4 Parameter Gruppierung innerhalb eines Parametersatzes
        Private m_sCatKey As String = String.Empty         ' 8 Key der Kategorie aus ODBC-DB
        Private m_sCatName As String = String.Empty        ' 11 Name der Kategorie aus ODBC-DB
        Private m_sParamWertKey As String = String.Empty      ' 8  Longkey des Parameterwerts aus ODBC-DB
        Private m_sParamWertKeyT As String = String.Empty   ' 4 Kurzkey des Parameterwerts aus ODBC-DB (jetzt noch in lparabz untergebracht)
        ''' <summary>
        ''' Declared with upper bound 1, which gives two elements that both start as Nothing, so
        ''' code reading them must allow for Nothing until values are assigned.
        ''' </summary>
        Private m_sParamName(1) As String                  ' 42 Liste der beiden Paramternamen, müssten aber eigentlich auch einen Key haben
        Private m_sParamWert(1) As String                 '26 Liste der beiden Parameterwerte, Key!?

        ''' <summary>
        ''' Does no work; all defaults come from the field initializers.
        ''' </summary>
        Public Sub New()
        End Sub

        Public Property bChanged As Boolean
            Get
                Return m_bChanged
            End Get
            Set(ByVal value As Boolean)
                m_bChanged = value
            End Set
        End Property
        Public Property bAusgabeInPa As Boolean
            Get
                Return m_bAusgabeInPa
            End Get
            Set(ByVal value As Boolean)
                m_bAusgabeInPa = value
            End Set
        End Property
        Public Property bAusgabeInAusw As Boolean
            Get
                Return m_bAusgabeInAusw
            End Get
            Set(ByVal value As Boolean)
                m_bAusgabeInAusw = value
            End Set
        End Property
        Public Property sHerstellerKey As String
            Get
                Return m_sHerstellerKey
            End Get
            Set(ByVal value As String)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sHerstellerKey = value
            End Set
        End Property
        Public Property sParamKey As String
            Get
                Return m_sParamKey
            End Get
            Set(ByVal value As String)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sParamKey = value
            End Set
        End Property
        Public Property sParamKeyT As String
            Get
                Return m_sParamKeyT
            End Get
            Set(ByVal value As String)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sParamKeyT = value
            End Set
        End Property
        Public Property sCatKey As String
            Get
                Return m_sCatKey
            End Get
            Set(ByVal value As String)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sCatKey = value
            End Set
        End Property
        Public Property sCatName As String
            Get
                Return m_sCatName
            End Get
            Set(ByVal value As String)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sCatName = value
            End Set
        End Property
        Public Property sParamWertKey As String
            Get
                Return m_sParamWertKey
            End Get
            Set(ByVal value As String)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sParamWertKey = value
            End Set
        End Property
        Public Property sParamWertKeyT As String
            Get
                Return m_sParamWertKeyT
            End Get
            Set(ByVal value As String)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sParamWertKeyT = value
            End Set
        End Property
        Public Property sParamName As String()
            Get
                ' The live array is returned, so writing sParamName(0) = "x" on the result changes
                ' this instance, and elements can be set to Nothing this way.
                Return m_sParamName
            End Get
            Set(ByVal value As String())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If m_sParamName.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                ' Array.Copy copies the string references into this instance's own array; since
                ' strings are immutable, the caller's array and this one cannot affect each other
                ' afterwards.
                Array.Copy(value, m_sParamName, value.Length)
            End Set
        End Property
        Public Property sParamWert As String()
            Get
                Return m_sParamWert
            End Get
            Set(ByVal value As String())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If m_sParamWert.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_sParamWert, value.Length)
            End Set
        End Property

        Public Function Clone() As TbeschlagParameter Implements ISimpleCloneable(Of TbeschlagParameter).Clone
            Dim other As New TbeschlagParameter
            ' bChanged is copied as it is, so a clone of a changed object is also marked changed.
            other.bChanged = bChanged
            other.bAusgabeInPa = bAusgabeInPa
            other.bAusgabeInAusw = bAusgabeInAusw
            ' These assignments cannot raise ArgumentNullException, because the source getters
            ' return fields that start as String.Empty and never accept Nothing.
            other.sHerstellerKey = sHerstellerKey
            other.sParamKey = sParamKey
            other.sParamKeyT = sParamKeyT
            other.sCatKey = sCatKey
            other.sCatName = sCatName
            other.sParamWertKey = sParamWertKey
            other.sParamWertKeyT = sParamWertKeyT
            ' The two arrays are passed to Utility.Clone together with the new instance's own
            ' arrays instead of going through the setters.
            Utility.Clone(sParamName, other.sParamName)
            Utility.Clone(sParamWert, other.sParamWert)
            Return other
        End Function
    End Class
End Namespace
