' Holds one record of scalar values, four fixed-width strings, a three-element Int16 array and two
' print-text strings, and gives an independent copy through Clone. The FixedString setters rebuild
' the value at the field's declared width. The array setters copy element by element into the
' existing arrays, so the arrays keep their identity and length. The constructor fills iSverh with
' zeros and sDruckText with empty strings. Clone uses a fresh instance's arrays as copy targets.
Imports Telbetra.Construction.Text
Imports Telbetra.Framework

Namespace Types
    Public NotInheritable Class btrsonder
        Implements ISimpleCloneable(Of btrsonder)

        ' Felder
        Private m_sKennung As Char
        Private m_iLaufNr As Int16
        ''' <summary>
        ''' The widths are 6 for sKurzBez, 30 for sBez, 4 for sPreisGrp and 6 for sFolgeGlas. Each
        ''' setter passes the current width to the replacement FixedString.
        ''' </summary>
        Private m_sKurzBez As New FixedString(6)
        Private m_sBez As New FixedString(30)
        Private m_iDicke As Int16
        Private m_sPreisGrp As New FixedString(4)
        Private m_sProzDM As Char
        ''' <summary>
        ''' An upper bound of 2 gives three elements, indices 0 to 2. The iSverh setter accepts only
        ''' three-element arrays.
        ''' </summary>
        Private m_iSverh(2) As Int16
        Private m_iMaxSzr As Int16
        Private m_iZulBreite As Int16
        Private m_iZulHoehe As Int16
        Private m_sStrukSch As Char
        Private m_sStrukS As Char
        Private m_eProzI As Single
        Private m_sStrukV As Char
        Private m_eOberfl As Single
        Private m_sSortkz As Char
        Private m_sFolgeGlas As New FixedString(6)
        Private m_eAufPreis As Single
        Private m_eMinKalkQm As Single
        ''' <summary>
        ''' Two elements, indices 0 and 1. They are Nothing until the constructor fills them with
        ''' String.Empty.
        ''' </summary>
        Private m_sDruckText(1) As String

        ' Eigenschaften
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
                ' The new FixedString takes the field's current Length (6) and value, so the
                ' declared width carries over and the caller's instance is not kept.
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


        Public Property iDicke As Int16
            Get
                Return m_iDicke
            End Get
            Set(ByVal value As Int16)
                m_iDicke = value
            End Set
        End Property


        Public Property sPreisGrp As FixedString
            Get
                Return m_sPreisGrp
            End Get
            Set(ByVal value As FixedString)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                ' The same rebuild applies with width 4. sPreisGrp keeps four positions whatever
                ' value is assigned.
                m_sPreisGrp = New FixedString(m_sPreisGrp.Length, value)
            End Set
        End Property


        Public Property sProzDM As Char
            Get
                Return m_sProzDM
            End Get
            Set(ByVal value As Char)
                m_sProzDM = value
            End Set
        End Property


        Public Property iSverh As Int16()
            Get
                ' Returns the live array. Writing an element through it changes this record
                ' immediately.
                Return m_iSverh
            End Get
            Set(ByVal value As Int16())
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                ' Two or four elements throw ArgumentOutOfRangeException. Three elements are
                ' copied into the existing array in place.
                If (m_iSverh.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_iSverh, value.Length)
            End Set
        End Property


        Public Property iMaxSzr As Int16
            Get
                Return m_iMaxSzr
            End Get
            Set(ByVal value As Int16)
                m_iMaxSzr = value
            End Set
        End Property


        Public Property iZulBreite As Int16
            Get
                Return m_iZulBreite
            End Get
            Set(ByVal value As Int16)
                m_iZulBreite = value
            End Set
        End Property


        Public Property iZulHoehe As Int16
            Get
                Return m_iZulHoehe
            End Get
            Set(ByVal value As Int16)
                m_iZulHoehe = value
            End Set
        End Property


        Public Property sStrukSch As Char
            Get
                Return m_sStrukSch
            End Get
            Set(ByVal value As Char)
                m_sStrukSch = value
            End Set
        End Property


        Public Property sStrukS As Char
            Get
                Return m_sStrukS
            End Get
            Set(ByVal value As Char)
                m_sStrukS = value
            End Set
        End Property


        Public Property eProzI As Single
            Get
                Return m_eProzI
            End Get
            Set(ByVal value As Single)
                m_eProzI = value
            End Set
        End Property


        Public Property sStrukV As Char
            Get
                Return m_sStrukV
            End Get
            Set(ByVal value As Char)
                m_sStrukV = value
            End Set
        End Property


        Public Property eOberfl As Single
            Get
                Return m_eOberfl
            End Get
            Set(ByVal value As Single)
                m_eOberfl = value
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


        Public Property sFolgeGlas As FixedString
            Get
                Return m_sFolgeGlas
            End Get
            Set(ByVal value As FixedString)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                m_sFolgeGlas = New FixedString(m_sFolgeGlas.Length, value)
            End Set
        End Property


        Public Property eAufPreis As Single
            Get
                Return m_eAufPreis
            End Get
            Set(ByVal value As Single)
                m_eAufPreis = value
            End Set
        End Property


        Public Property eMinKalkQm As Single
            Get
                Return m_eMinKalkQm
            End Get
            Set(ByVal value As Single)
                m_eMinKalkQm = value
            End Set
        End Property


        Public Property sDruckText As String()
            Get
                ' Returns the live array. Its two lines can be replaced one by one without calling
                ' the setter.
                Return m_sDruckText
            End Get
            Set(ByVal value As String())
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                If (m_sDruckText.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
                ' Copies the two string references into the existing two-element array, so the
                ' array object itself stays the same.
                Array.Copy(value, m_sDruckText, value.Length)
            End Set
        End Property


        ' Konstruktor
        Public Sub New()
            ' Only the two arrays are filled. Scalar fields keep their language defaults: zero for
            ' numbers and Char value 0 for the Char fields.
            Utility.Initialize(Me.iSverh, CType(0, Int16))
            Utility.Initialize(Me.sDruckText, String.Empty)
        End Sub


        ' Klonfunktion
        Public Function Clone() As btrsonder Implements ISimpleCloneable(Of btrsonder).Clone
            ' Clone copies scalars and Char fields directly and clones each FixedString. It writes
            ' iSverh and sDruckText into the arrays that the new instance's constructor allocated.
            Clone = New btrsonder()

            ' Felder
            Clone.sKennung = Me.sKennung
            Clone.iLaufNr = Me.iLaufNr
            Clone.sKurzBez = Me.sKurzBez.Clone()
            Clone.sBez = Me.sBez.Clone()
            Clone.iDicke = Me.iDicke
            Clone.sPreisGrp = Me.sPreisGrp.Clone()
            Clone.sProzDM = Me.sProzDM
            ' Both arrays have three elements, so Array.Copy fills the clone's whole array without
            ' needing the length check in the setter.
            Array.Copy(Me.iSverh, Clone.iSverh, Me.iSverh.Length)
            Clone.iMaxSzr = Me.iMaxSzr
            Clone.iZulBreite = Me.iZulBreite
            Clone.iZulHoehe = Me.iZulHoehe
            Clone.sStrukSch = Me.sStrukSch
            Clone.sStrukS = Me.sStrukS
            Clone.eProzI = Me.eProzI
            Clone.sStrukV = Me.sStrukV
            Clone.eOberfl = Me.eOberfl
            Clone.sSortkz = Me.sSortkz
            Clone.sFolgeGlas = Me.sFolgeGlas.Clone()
            Clone.eAufPreis = Me.eAufPreis
            Clone.eMinKalkQm = Me.eMinKalkQm
            ' Utility.Clone fills the clone's own sDruckText array. Changing a line in the copy
            ' afterwards does not touch this instance's array.
            Utility.Clone(Me.sDruckText, Clone.sDruckText)
        End Function

    End Class
End Namespace
