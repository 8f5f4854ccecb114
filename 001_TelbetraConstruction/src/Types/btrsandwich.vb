' Holds one record in memory, made of scalar values, fixed-width strings, fixed-width string
' collections and four numeric arrays, and can make an independent copy of itself. The FixedString
' setters rebuild the value at the field's own width. The array setters copy element by element
' into the existing arrays. The FixedStringCollection setters keep the reference they are given.
' The constructor zero-fills the four arrays. Clone depends on that allocation: it creates a new
' instance and copies array contents straight into that instance's own arrays.
Imports Telbetra.Construction.Text
Imports Telbetra.Framework

Namespace Types
    Public NotInheritable Class btrsandwich
        Implements ISimpleCloneable(Of btrsandwich)

        ' Felder
        Private m_eUgWert As Single
        Private m_ePsiWert As Single
        Private m_sKennung As Char
        Private m_iLaufNr As Int16
        ''' <summary>
        ''' The widths 6, 30 and 6 are fixed here. The setters pass each field's current Length on
        ''' to its replacement, so these widths carry over.
        ''' </summary>
        Private m_sKurzBez As New FixedString(6)
        Private m_sBez As New FixedString(30)
        Private m_iRabstufe As Int16
        Private m_sFolgeGlas As New FixedString(6)
        Private m_iSkzNr As Int16
        Private m_sFuellkz As Char
        Private m_sSortkz As Char
        ''' <summary>
        ''' The collection setters store any non-null collection as given. Nothing checks its
        ''' dimensions against the ones used here.
        ''' </summary>
        Private m_sArtikelNr As New FixedStringCollection(5, 20)
        ''' <summary>
        ''' VB array sizes are upper bounds. m_iDicke(5) and the other three arrays therefore have
        ''' six elements, indices 0 to 5, and their setters accept only six-element arrays.
        ''' </summary>
        Private m_iDicke(5) As Int16
        Private m_sKorrekturh As New FixedStringCollection(5, 5)
        Private m_sKorrekturb As New FixedStringCollection(5, 5)
        Private m_iDeckBreite(5) As Int16
        Private m_sVerlauf As New FixedStringCollection(5, 1)
        Private m_ePreis(5) As Single
        Private m_iStueck(5) As Int16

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


        Public Property sKennung As Char
            Get
                Return m_sKennung
            End Get
            Set(ByVal value As Char)
                m_sKennung = value
            End Set
        End Property


        Public Property iLaufNr As Int16
            Get
                Return m_iLaufNr
            End Get
            Set(ByVal value As Int16)
                m_iLaufNr = value
            End Set
        End Property


        Public Property sKurzBez As FixedString
            Get
                Return m_sKurzBez
            End Get
            Set(ByVal value As FixedString)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                ' Passes the current Length (6) and value to a new FixedString instead of storing
                ' value itself. The field keeps its declared width and does not share the caller's
                ' object.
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


        Public Property sFolgeGlas As FixedString
            Get
                Return m_sFolgeGlas
            End Get
            Set(ByVal value As FixedString)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                m_sFolgeGlas = New FixedString(m_sFolgeGlas.Length, value)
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
                m_sArtikelNr = value
            End Set
        End Property


        Public Property iDicke As Int16()
            Get
                ' Returns the live array. Element writes through the returned reference change
                ' this record directly, without going through the setter.
                Return m_iDicke
            End Get
            Set(ByVal value As Int16())
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                ' The length must match exactly. A five-element array throws
                ' ArgumentOutOfRangeException. A six-element array is copied over the existing
                ' elements, and the array object stays the same.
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


        ' Konstruktor
        Public Sub New()
            ' Each literal is typed to the element type: Int16 for the counts and widths, Single
            ' for ePreis. The property getters return the live arrays, so the fill lands in the
            ' fields.
            Utility.Initialize(Me.iDicke, CType(0, Int16))
            Utility.Initialize(Me.iDeckBreite, CType(0, Int16))
            Utility.Initialize(Me.ePreis, 0.0F)
            Utility.Initialize(Me.iStueck, CType(0, Int16))
        End Sub


        ' Klonfunktion
        Public Function Clone() As btrsandwich Implements ISimpleCloneable(Of btrsandwich).Clone
            ' Value fields and Char fields are assigned directly. FixedString and
            ' FixedStringCollection values are cloned before they are assigned.
            Clone = New btrsandwich()

            ' Felder
            Clone.eUgWert = Me.eUgWert
            Clone.ePsiWert = Me.ePsiWert
            Clone.sKennung = Me.sKennung
            Clone.iLaufNr = Me.iLaufNr
            Clone.sKurzBez = Me.sKurzBez.Clone()
            Clone.sBez = Me.sBez.Clone()
            Clone.iRabstufe = Me.iRabstufe
            Clone.sFolgeGlas = Me.sFolgeGlas.Clone()
            Clone.iSkzNr = Me.iSkzNr
            Clone.sFuellkz = Me.sFuellkz
            Clone.sSortkz = Me.sSortkz
            Clone.sArtikelNr = Me.sArtikelNr.Clone()
            ' Copies into the clone's own six-element array, which its constructor created. The
            ' lengths always match because both instances come from the same field declarations.
            Array.Copy(Me.iDicke, Clone.iDicke, Me.iDicke.Length)
            Clone.sKorrekturh = Me.sKorrekturh.Clone()
            Clone.sKorrekturb = Me.sKorrekturb.Clone()
            Array.Copy(Me.iDeckBreite, Clone.iDeckBreite, Me.iDeckBreite.Length)
            Clone.sVerlauf = Me.sVerlauf.Clone()
            Array.Copy(Me.ePreis, Clone.ePreis, Me.ePreis.Length)
            Array.Copy(Me.iStueck, Clone.iStueck, Me.iStueck.Length)
        End Function

    End Class
End Namespace
