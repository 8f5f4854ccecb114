' Holds one record of mixed fields, Short and Single numbers, single characters, fixed-length
' strings, a fixed string collection and several fixed-size arrays, and offers a copy through
' Clone. Every fixed-size member is allocated by its field declaration, and the setters are
' written to keep those sizes: FixedString setters rebuild the value at the field's existing
' Length, and array setters copy into the existing array after an exact length check. Clone builds
' a default instance and pushes each value through these setters or copies arrays into the new
' instance's own arrays.
Imports Telbetra.Construction.Text
Imports Telbetra.Framework.IO

Namespace Types
  Public NotInheritable Class btrstandard
    Implements ISimpleCloneable(Of btrstandard)

#Region "Fields"
    Private m_sKennung As Char
    Private m_iLaufNr As Short
    ''' <summary>
    ''' The FixedString setters rebuild any assigned value at the field's Length, so the size set in
    ''' these declarations persists for the object's lifetime.
    ''' </summary>
    Private m_sKurzBez As New FixedString(6)
    Private m_sBez As New FixedString(30)
    Private m_iRabstufe As Short
    Private m_sFolgeGlas As New FixedString(6)
    Private m_iSkzNr As Short
    Private m_sFuellkz As Char
    Private m_sSortkz As Char
    ''' <summary>
    ''' Upper bound 5, so six elements; iDicke accepts only a six-element array.
    ''' </summary>
    Private m_iDicke(5) As Short
    Private m_iGesDicke As Short
    Private m_iRaster As Short
    ''' <summary>
    ''' Unlike the FixedString fields, this collection is replaced by reference in its setter, so an
    ''' assigned collection is shared with the caller.
    ''' </summary>
    Private m_sArithm As New FixedStringCollection(2, 6)
    ''' <summary>
    ''' Upper bounds 2, 2 and 4 give three, three and five elements for iZulHoeh, iZulBrei and
    ''' iSverh.
    ''' </summary>
    Private m_iZulHoeh(2) As Short
    Private m_iZulBrei(2) As Short
    Private m_iSverh(4) As Short
    Private m_iKante As Short
    Private m_eOberfl As Single
    Private m_iGewicht As Short
    Private m_eMehrPrLzr1 As Single
    Private m_iVglmmLzr1 As Short
    Private m_eMehrPrLzr2 As Single
    Private m_iVglmmLzr2 As Short
    Private m_eMehrPr3f As Single
    Private m_eMehrPrUV As Single
    Private m_iPrBerArt As Short
    Private m_ePrFuel As Single
    Private m_eMindMass As Single
    Private m_sBermodjn As New FixedString(3)
    Private m_sKombi As Char
    Private m_iMinZulBreite As Short
    Private m_eMinKalkQm As Single
    Private m_eUgWert As Single
    Private m_ePsiWert As Single
    ''' <summary>
    ''' Upper bound 1, so two strings; the constructor passes them to Initialize with String.Empty
    ''' rather than Nothing.
    ''' </summary>
    Private m_sDruckText(1) As String
#End Region

#Region "Constructor/Destructor"
    Public Sub New()

      MyBase.New
      ' Only the array fields are passed to Initialize; scalar fields keep their Visual Basic
      ' defaults, zero for numbers and Char code 0 for characters, and the FixedString fields come
      ' from their initializers.
      Initialize(iDicke, Nothing)
      Initialize(iZulHoeh, Nothing)
      Initialize(iZulBrei, Nothing)
      Initialize(iSverh, Nothing)
      Initialize(sDruckText, String.Empty)

    End Sub
#End Region

#Region "Implements ISimpleCloneable(Of Type)"
    ''' <summary>
    ''' Scalar properties such as this one store and return the value directly, with no range
    ''' checks.
    ''' </summary>
    Public Property sKennung() As Char
      Get
        Return (m_sKennung)
      End Get
      Set(ByVal value As Char)
        m_sKennung = value
      End Set
    End Property

    Public Property iLaufNr() As Short
      Get
        Return (m_iLaufNr)
      End Get
      Set(ByVal value As Short)
        m_iLaufNr = value
      End Set
    End Property

    Public Property sKurzBez() As FixedString
      Get
        Return (m_sKurzBez)
      End Get
      Set(ByVal value As FixedString)
        If (value Is Nothing) Then Throw New ArgumentNullException("value")
        ' Replaces the field with a new object sized by the current Length rather than storing
        ' value, so the declared size survives any assignment.
        m_sKurzBez = New FixedString(m_sKurzBez.Length, value)
      End Set
    End Property

    Public Property sBez() As FixedString
      Get
        Return (m_sBez)
      End Get
      Set(ByVal value As FixedString)
        If (value Is Nothing) Then Throw New ArgumentNullException("value")
        ' Same pattern as sKurzBez: the field keeps the size it was declared with whatever the
        ' length of value.
        m_sBez = New FixedString(m_sBez.Length, value)
      End Set
    End Property

    Public Property iRabstufe() As Short
      Get
        Return (m_iRabstufe)
      End Get
      Set(ByVal value As Short)
        m_iRabstufe = value
      End Set
    End Property

    Public Property sFolgeGlas() As FixedString
      Get
        Return (m_sFolgeGlas)
      End Get
      Set(ByVal value As FixedString)
        If (value Is Nothing) Then Throw New ArgumentNullException("value")
        ' Sized from the existing field, as with the other FixedString setters.
        m_sFolgeGlas = New FixedString(m_sFolgeGlas.Length, value)
      End Set
    End Property

    Public Property iSkzNr() As Short
      Get
        Return (m_iSkzNr)
      End Get
      Set(ByVal value As Short)
        m_iSkzNr = value
      End Set
    End Property

    Public Property sFuellkz() As Char
      Get
        Return (m_sFuellkz)
      End Get
      Set(ByVal value As Char)
        m_sFuellkz = value
      End Set
    End Property

    Public Property sSortkz() As Char
      Get
        Return (m_sSortkz)
      End Get
      Set(ByVal value As Char)
        m_sSortkz = value
      End Set
    End Property

    Public Property iDicke() As Short()
      Get
        Return (m_iDicke)
      End Get
      Set(ByVal value() As Short)
        If (value Is Nothing) Then Throw New ArgumentNullException("value")
        ' An array of any length other than six throws; a valid one is copied element by element
        ' into the existing array, so references obtained from the getter remain valid.
        If (m_iDicke.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
        Array.Copy(value, m_iDicke, value.Length)
      End Set
    End Property

    Public Property iGesDicke() As Short
      Get
        Return (m_iGesDicke)
      End Get
      Set(ByVal value As Short)
        m_iGesDicke = value
      End Set
    End Property

    Public Property iRaster() As Short
      Get
        Return (m_iRaster)
      End Get
      Set(ByVal value As Short)
        m_iRaster = value
      End Set
    End Property

    Public Property sArithm() As FixedStringCollection
      Get
        Return (m_sArithm)
      End Get
      Set(ByVal value As FixedStringCollection)
        If (value Is Nothing) Then Throw New ArgumentNullException("value")
        ' Stores the caller's object itself; later changes made through either reference affect
        ' this record.
        m_sArithm = value
      End Set
    End Property

    Public Property iZulHoeh() As Short()
      Get
        Return (m_iZulHoeh)
      End Get
      Set(ByVal value() As Short)
        If (value Is Nothing) Then Throw New ArgumentNullException("value")
        ' Requires exactly three elements.
        If (m_iZulHoeh.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
        Array.Copy(value, m_iZulHoeh, value.Length)
      End Set
    End Property

    Public Property iZulBrei() As Short()
      Get
        Return (m_iZulBrei)
      End Get
      Set(ByVal value() As Short)
        If (value Is Nothing) Then Throw New ArgumentNullException("value")
        ' Requires exactly three elements.
        If (m_iZulBrei.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
        Array.Copy(value, m_iZulBrei, value.Length)
      End Set
    End Property

    Public Property iSverh() As Short()
      Get
        Return (m_iSverh)
      End Get
      Set(ByVal value() As Short)
        If (value Is Nothing) Then Throw New ArgumentNullException("value")
        ' Requires exactly five elements.
        If (m_iSverh.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
        Array.Copy(value, m_iSverh, value.Length)
      End Set
    End Property

    Public Property iKante() As Short
      Get
        Return (m_iKante)
      End Get
      Set(ByVal value As Short)
        m_iKante = value
      End Set
    End Property

    Public Property eOberfl() As Single
      Get
        Return (m_eOberfl)
      End Get
      Set(ByVal value As Single)
        m_eOberfl = value
      End Set
    End Property

    Public Property iGewicht() As Short
      Get
        Return (m_iGewicht)
      End Get
      Set(ByVal value As Short)
        m_iGewicht = value
      End Set
    End Property

    Public Property eMehrPrLzr1() As Single
      Get
        Return (m_eMehrPrLzr1)
      End Get
      Set(ByVal value As Single)
        m_eMehrPrLzr1 = value
      End Set
    End Property

    Public Property iVglmmLzr1() As Short
      Get
        Return (m_iVglmmLzr1)
      End Get
      Set(ByVal value As Short)
        m_iVglmmLzr1 = value
      End Set
    End Property

    Public Property eMehrPrLzr2() As Single
      Get
        Return (m_eMehrPrLzr2)
      End Get
      Set(ByVal value As Single)
        m_eMehrPrLzr2 = value
      End Set
    End Property

    Public Property iVglmmLzr2() As Short
      Get
        Return (m_iVglmmLzr2)
      End Get
      Set(ByVal value As Short)
        m_iVglmmLzr2 = value
      End Set
    End Property

    Public Property eMehrPr3f() As Single
      Get
        Return (m_eMehrPr3f)
      End Get
      Set(ByVal value As Single)
        m_eMehrPr3f = value
      End Set
    End Property

    Public Property eMehrPrUV() As Single
      Get
        Return (m_eMehrPrUV)
      End Get
      Set(ByVal value As Single)
        m_eMehrPrUV = value
      End Set
    End Property

    Public Property iPrBerArt() As Short
      Get
        Return (m_iPrBerArt)
      End Get
      Set(ByVal value As Short)
        m_iPrBerArt = value
      End Set
    End Property

    Public Property ePrFuel() As Single
      Get
        Return (m_ePrFuel)
      End Get
      Set(ByVal value As Single)
        m_ePrFuel = value
      End Set
    End Property

    Public Property eMindMass() As Single
      Get
        Return (m_eMindMass)
      End Get
      Set(ByVal value As Single)
        m_eMindMass = value
      End Set
    End Property

    Public Property sBermodjn() As FixedString
      Get
        Return (m_sBermodjn)
      End Get
      Set(ByVal value As FixedString)
        If (value Is Nothing) Then Throw New ArgumentNullException("value")
        ' Keeps the size set by this field's declaration.
        m_sBermodjn = New FixedString(m_sBermodjn.Length, value)
      End Set
    End Property

    Public Property sKombi() As Char
      Get
        Return (m_sKombi)
      End Get
      Set(ByVal value As Char)
        m_sKombi = value
      End Set
    End Property

    Public Property iMinZulBreite() As Short
      Get
        Return (m_iMinZulBreite)
      End Get
      Set(ByVal value As Short)
        m_iMinZulBreite = value
      End Set
    End Property

    Public Property eMinKalkQm() As Single
      Get
        Return (m_eMinKalkQm)
      End Get
      Set(ByVal value As Single)
        m_eMinKalkQm = value
      End Set
    End Property

    Public Property eUgWert() As Single
      Get
        Return (m_eUgWert)
      End Get
      Set(ByVal value As Single)
        m_eUgWert = value
      End Set
    End Property

    Public Property ePsiWert() As Single
      Get
        Return (m_ePsiWert)
      End Get
      Set(ByVal value As Single)
        m_ePsiWert = value
      End Set
    End Property

    Public Property sDruckText() As String()
      Get
        Return (m_sDruckText)
      End Get
      Set(ByVal value() As String)
        If (value Is Nothing) Then Throw New ArgumentNullException("value")
        ' Requires exactly two strings; the existing array is overwritten in place.
        If (m_sDruckText.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
        Array.Copy(value, m_sDruckText, value.Length)
      End Set
    End Property

    Public Function Clone() As btrstandard Implements ISimpleCloneable(Of btrstandard).Clone
      Dim result As btrstandard

      ' The new instance already has its own arrays and FixedString fields from its initializers,
      ' which the steps below fill.
      result = New btrstandard
      result.sKennung = sKennung
      result.iLaufNr = iLaufNr
      ' The cloned value passes through the setter, which rebuilds it at result's own field
      ' Length.
      result.sKurzBez = sKurzBez.Clone
      result.sBez = sBez.Clone
      result.iRabstufe = iRabstufe
      result.sFolgeGlas = sFolgeGlas.Clone
      result.iSkzNr = iSkzNr
      result.sFuellkz = sFuellkz
      result.sSortkz = sSortkz
      ' Copies into the array that result.iDicke returns, which is result's own six-element array,
      ' so element changes in either record stay local.
      Array.Copy(iDicke, result.iDicke, iDicke.Length)
      result.iGesDicke = iGesDicke
      result.iRaster = iRaster
      ' The sArithm setter keeps the reference it receives, so the Clone result is what ends up in
      ' the copy.
      result.sArithm = sArithm.Clone
      Array.Copy(iZulHoeh, result.iZulHoeh, iZulHoeh.Length)
      Array.Copy(iZulBrei, result.iZulBrei, iZulBrei.Length)
      Array.Copy(iSverh, result.iSverh, iSverh.Length)
      result.iKante = iKante
      result.eOberfl = eOberfl
      result.iGewicht = iGewicht
      result.eMehrPrLzr1 = eMehrPrLzr1
      result.iVglmmLzr1 = iVglmmLzr1
      result.eMehrPrLzr2 = eMehrPrLzr2
      result.iVglmmLzr2 = iVglmmLzr2
      result.eMehrPr3f = eMehrPr3f
      result.eMehrPrUV = eMehrPrUV
      result.iPrBerArt = iPrBerArt
      result.ePrFuel = ePrFuel
      result.eMindMass = eMindMass
      result.sBermodjn = sBermodjn.Clone
      result.sKombi = sKombi
      result.iMinZulBreite = iMinZulBreite
      result.eMinKalkQm = eMinKalkQm
      result.eUgWert = eUgWert
      result.ePsiWert = ePsiWert
      ' The string array goes through Utility.Clone with result's two-element array as the target,
      ' unlike the Short arrays copied with Array.Copy.
      Utility.Clone(sDruckText, result.sDruckText)

      Return (result)
    End Function
#End Region

  End Class

End Namespace
