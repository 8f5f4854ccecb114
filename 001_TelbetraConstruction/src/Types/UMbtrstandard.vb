' Maps one fixed-layout record to and from a byte array, and makes deep copies of it. Each field
' is a Byte1, Byte2, Byte3, Byte4, Byte6 or Byte30 value, or a fixed-length array of one of those.
' The constructor creates every array once, and the array setters only copy into those arrays, so
' each array keeps its declared length for the object's lifetime. Deserialize, SizeOf and
' Serialize each visit the same fields in the same order, and Clone follows that order too. A
' field added, removed or moved must change in all four places together, or the byte layout stops
' matching between them.
Imports Telbetra.Framework.IO

Namespace Types
''' <summary>
''' Every scalar field starts as a new instance and every array is initialised in the constructor.
''' Clone, SizeOf and Serialize call into fields without checking for Nothing, except sKennung in
''' Clone.
''' </summary>
Public NotInheritable Class UMbtrstandard
    Implements ISimpleCloneable(Of UMbtrstandard), ITransformable

    ''' <summary>
    ''' Reported through ITransformable.Version. Nothing in this class reads it back or checks it
    ''' against incoming bytes.
    ''' </summary>
    Const s_Version As Integer = 1

    ''' <summary>
    ''' sKennung, sFuellkz, sSortkz and sKombi are the only scalar properties whose setters accept
    ''' Nothing. Every other scalar setter throws ArgumentNullException.
    ''' </summary>
    Dim m_sKennung As New Byte1
    Dim m_iLaufNr As New Byte2
    Dim m_sKurzBez As New Byte6
    Dim m_sBez As New Byte30
    Dim m_iRabstufe As New Byte2
    Dim m_sFolgeGlas As New Byte6
    Dim m_iSkzNr As New Byte2
    Dim m_sFuellkz As New Byte1
    Dim m_sSortkz As New Byte1
    ''' <summary>
    ''' In VB the bound is the last index, so (13) gives 14 elements. The array setter demands
    ''' exactly 14 and copies into this same array instead of replacing it.
    ''' </summary>
    Dim m_sFiller(13) As Byte1
    ''' <summary>
    ''' Bound 4 gives 5 thickness slots. The setter rejects any array that is not exactly 5 long.
    ''' </summary>
    Dim m_iDicke(4) As Byte2
    Dim m_iGesDicke As New Byte2
    Dim m_iRaster As New Byte2
    ''' <summary>
    ''' Bound 1 gives 2 elements. m_iZulHoeh and m_iZulBrei below also have 2 elements, and m_iSverh
    ''' has 4.
    ''' </summary>
    Dim m_sArithm(1) As Byte6
    Dim m_iZulHoeh(1) As Byte2
    Dim m_iZulBrei(1) As Byte2
    Dim m_iSverh(3) As Byte2
    Dim m_iKante As New Byte2
    Dim m_eOberfl As New Byte4
    Dim m_iGewicht As New Byte2
    Dim m_eMehrPrLzr1 As New Byte4
    Dim m_iVglmmLzr1 As New Byte2
    Dim m_eMehrPrLzr2 As New Byte4
    Dim m_iVglmmLzr2 As New Byte2
    Dim m_eMehrPr3f As New Byte4
    Dim m_eMehrPrUV As New Byte4
    Dim m_iPrBerArt As New Byte2
    Dim m_ePrFuel As New Byte4
    Dim m_eMindMass As New Byte4
    Dim m_sBermodjn As New Byte3
    Dim m_sKombi As New Byte1
    Dim m_iMinZulBreite As New Byte2
    Dim m_eMinKalkQm As New Byte4
    Dim m_eUgWert As New Byte4
    Dim m_ePsiWert As New Byte4
    ''' <summary>
    ''' Bound 142 gives 143 elements. It is the last field in every serialization order, so it is
    ''' the final block of bytes in the record.
    ''' </summary>
    Dim m_sFrei(142) As Byte1

    Public Sub New()
        ' Initialize is reached through the property getters, which return the field arrays
        ' themselves. It therefore works directly on the arrays this object keeps. Clone and the
        ' array setters rely on these arrays already existing at their declared lengths.
        Utility.Initialize(Of Byte1)(sFiller)
        Utility.Initialize(Of Byte2)(iDicke)
        Utility.Initialize(Of Byte6)(sArithm)
        Utility.Initialize(Of Byte2)(iZulHoeh)
        Utility.Initialize(Of Byte2)(iZulBrei)
        Utility.Initialize(Of Byte2)(iSverh)
        Utility.Initialize(Of Byte1)(sFrei)
    End Sub

    ''' <summary>
    ''' Runs the parameterless constructor to Initialize the arrays. Their element values are left
    ''' entirely to Deserialize.
    ''' </summary>
    Public Sub New(ByVal transformation As Byte())
        ' Me.New must be the first statement and runs Initialize first, so the fixed-length arrays
        ' exist before Deserialize reads into them.
        Me.New()
        Deserialize(transformation)
    End Sub

    ''' <summary>
    ''' No Nothing check here, unlike most scalar setters. Clone guards this field for that reason,
    ''' but SizeOf and Serialize pass it to Utility unchecked.
    ''' </summary>
    Public Property sKennung As Byte1
        Get
            Return m_sKennung
        End Get
        Set(ByVal value As Byte1)
            m_sKennung = value
        End Set
    End Property
    Public Property iLaufNr As Byte2
        Get
            Return m_iLaufNr
        End Get
        Set(ByVal value As Byte2)
            ' Rejecting Nothing, together with the New initialiser on the field, keeps this field
            ' set. Clone depends on that, because it calls iLaufNr.Clone() without a guard. The
            ' same pattern repeats for every scalar property below that throws.
            If IsNothing(value) Then Throw New ArgumentNullException("value")
            m_iLaufNr = value
        End Set
    End Property
    Public Property sKurzBez As Byte6
        Get
            Return m_sKurzBez
        End Get
        Set(ByVal value As Byte6)
            If IsNothing(value) Then Throw New ArgumentNullException("value")
            m_sKurzBez = value
        End Set
    End Property
    Public Property sBez As Byte30
        Get
            Return m_sBez
        End Get
        Set(ByVal value As Byte30)
            If IsNothing(value) Then Throw New ArgumentNullException("value")
            m_sBez = value
        End Set
    End Property
    Public Property iRabstufe As Byte2
        Get
            Return m_iRabstufe
        End Get
        Set(ByVal value As Byte2)
            If IsNothing(value) Then Throw New ArgumentNullException("value")
            m_iRabstufe = value
        End Set
    End Property
    Public Property sFolgeGlas As Byte6
        Get
            Return m_sFolgeGlas
        End Get
        Set(ByVal value As Byte6)
            If IsNothing(value) Then Throw New ArgumentNullException("value")
            m_sFolgeGlas = value
        End Set
    End Property
    Public Property iSkzNr As Byte2
        Get
            Return m_iSkzNr
        End Get
        Set(ByVal value As Byte2)
            If IsNothing(value) Then Throw New ArgumentNullException("value")
            m_iSkzNr = value
        End Set
    End Property
    ''' <summary>
    ''' Like sKennung, this accepts Nothing. Clone copies it by plain assignment rather than through
    ''' Clone.
    ''' </summary>
    Public Property sFuellkz As Byte1
        Get
            Return m_sFuellkz
        End Get
        Set(ByVal value As Byte1)
            m_sFuellkz = value
        End Set
    End Property
    Public Property sSortkz As Byte1
        Get
            Return m_sSortkz
        End Get
        Set(ByVal value As Byte1)
            m_sSortkz = value
        End Set
    End Property
    ''' <summary>
    ''' The getter hands out the internal array, so a caller who changes an element changes this
    ''' record directly. The setter copies element by element into the existing array. For example,
    ''' passing a 13-element array fails the length check against 14 and throws
    ''' ArgumentOutOfRangeException before anything is copied.
    ''' </summary>
    Public Property sFiller As Byte1()
        Get
            Return m_sFiller
        End Get
        Set(ByVal value As Byte1())
            If IsNothing(value) Then Throw New ArgumentNullException("value")
            If m_sFiller.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(value, m_sFiller, value.Length)
        End Set
    End Property
    ''' <summary>
    ''' Same contract as sFiller: the getter returns the live 5-element array, and the setter copies
    ''' only an array of exactly 5 elements.
    ''' </summary>
    Public Property iDicke As Byte2()
        Get
            Return m_iDicke
        End Get
        Set(ByVal value As Byte2())
            If IsNothing(value) Then Throw New ArgumentNullException("value")
            If m_iDicke.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(value, m_iDicke, value.Length)
        End Set
    End Property
    Public Property iGesDicke As Byte2
        Get
            Return m_iGesDicke
        End Get
        Set(ByVal value As Byte2)
            If IsNothing(value) Then Throw New ArgumentNullException("value")
            m_iGesDicke = value
        End Set
    End Property
    Public Property iRaster As Byte2
        Get
            Return m_iRaster
        End Get
        Set(ByVal value As Byte2)
            If IsNothing(value) Then Throw New ArgumentNullException("value")
            m_iRaster = value
        End Set
    End Property
    ''' <summary>
    ''' The setter accepts only a 2-element array. That same rule holds for iZulHoeh and iZulBrei,
    ''' while iSverh needs 4.
    ''' </summary>
    Public Property sArithm As Byte6()
        Get
            Return m_sArithm
        End Get
        Set(ByVal value As Byte6())
            If IsNothing(value) Then Throw New ArgumentNullException("value")
            If m_sArithm.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(value, m_sArithm, value.Length)
        End Set
    End Property
    Public Property iZulHoeh As Byte2()
        Get
            Return m_iZulHoeh
        End Get
        Set(ByVal value As Byte2())
            If IsNothing(value) Then Throw New ArgumentNullException("value")
            If m_iZulHoeh.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(value, m_iZulHoeh, value.Length)
        End Set
    End Property
    Public Property iZulBrei As Byte2()
        Get
            Return m_iZulBrei
        End Get
        Set(ByVal value As Byte2())
            If IsNothing(value) Then Throw New ArgumentNullException("value")
            If m_iZulBrei.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(value, m_iZulBrei, value.Length)
        End Set
    End Property
    Public Property iSverh As Byte2()
        Get
            Return m_iSverh
        End Get
        Set(ByVal value As Byte2())
            If IsNothing(value) Then Throw New ArgumentNullException("value")
            If m_iSverh.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(value, m_iSverh, value.Length)
        End Set
    End Property
    Public Property iKante As Byte2
        Get
            Return m_iKante
        End Get
        Set(ByVal value As Byte2)
            If IsNothing(value) Then Throw New ArgumentNullException("value")
            m_iKante = value
        End Set
    End Property
    Public Property eOberfl As Byte4
        Get
            Return m_eOberfl
        End Get
        Set(ByVal value As Byte4)
            If IsNothing(value) Then Throw New ArgumentNullException("value")
            m_eOberfl = value
        End Set
    End Property
    Public Property iGewicht As Byte2
        Get
            Return m_iGewicht
        End Get
        Set(ByVal value As Byte2)
            If IsNothing(value) Then Throw New ArgumentNullException("value")
            m_iGewicht = value
        End Set
    End Property
    Public Property eMehrPrLzr1 As Byte4
        Get
            Return m_eMehrPrLzr1
        End Get
        Set(ByVal value As Byte4)
            If IsNothing(value) Then Throw New ArgumentNullException("value")
            m_eMehrPrLzr1 = value
        End Set
    End Property
    Public Property iVglmmLzr1 As Byte2
        Get
            Return m_iVglmmLzr1
        End Get
        Set(ByVal value As Byte2)
            If IsNothing(value) Then Throw New ArgumentNullException("value")
            m_iVglmmLzr1 = value
        End Set
    End Property
    Public Property eMehrPrLzr2 As Byte4
        Get
            Return m_eMehrPrLzr2
        End Get
        Set(ByVal value As Byte4)
            If IsNothing(value) Then Throw New ArgumentNullException("value")
            m_eMehrPrLzr2 = value
        End Set
    End Property
    Public Property iVglmmLzr2 As Byte2
        Get
            Return m_iVglmmLzr2
        End Get
        Set(ByVal value As Byte2)
            If IsNothing(value) Then Throw New ArgumentNullException("value")
            m_iVglmmLzr2 = value
        End Set
    End Property
    Public Property eMehrPr3f As Byte4
        Get
            Return m_eMehrPr3f
        End Get
        Set(ByVal value As Byte4)
            If IsNothing(value) Then Throw New ArgumentNullException("value")
            m_eMehrPr3f = value
        End Set
    End Property
    Public Property eMehrPrUV As Byte4
        Get
            Return m_eMehrPrUV
        End Get
        Set(ByVal value As Byte4)
            If IsNothing(value) Then Throw New ArgumentNullException("value")
            m_eMehrPrUV = value
        End Set
    End Property
    Public Property iPrBerArt As Byte2
        Get
            Return m_iPrBerArt
        End Get
        Set(ByVal value As Byte2)
            If IsNothing(value) Then Throw New ArgumentNullException("value")
            m_iPrBerArt = value
        End Set
    End Property
    Public Property ePrFuel As Byte4
        Get
            Return m_ePrFuel
        End Get
        Set(ByVal value As Byte4)
            If IsNothing(value) Then Throw New ArgumentNullException("value")
            m_ePrFuel = value
        End Set
    End Property
    Public Property eMindMass As Byte4
        Get
            Return m_eMindMass
        End Get
        Set(ByVal value As Byte4)
            If IsNothing(value) Then Throw New ArgumentNullException("value")
            m_eMindMass = value
        End Set
    End Property
    Public Property sBermodjn As Byte3
        Get
            Return m_sBermodjn
        End Get
        Set(ByVal value As Byte3)
            If IsNothing(value) Then Throw New ArgumentNullException("value")
            m_sBermodjn = value
        End Set
    End Property
    ''' <summary>
    ''' Accepts Nothing, like the other Byte1 scalars. Clone assigns it without calling Clone.
    ''' </summary>
    Public Property sKombi As Byte1
        Get
            Return m_sKombi
        End Get
        Set(ByVal value As Byte1)
            m_sKombi = value
        End Set
    End Property
    Public Property iMinZulBreite As Byte2
        Get
            Return m_iMinZulBreite
        End Get
        Set(ByVal value As Byte2)
            If IsNothing(value) Then Throw New ArgumentNullException("value")
            m_iMinZulBreite = value
        End Set
    End Property
    Public Property eMinKalkQm As Byte4
        Get
            Return m_eMinKalkQm
        End Get
        Set(ByVal value As Byte4)
            If IsNothing(value) Then Throw New ArgumentNullException("value")
            m_eMinKalkQm = value
        End Set
    End Property
    Public Property eUgWert As Byte4
        Get
            Return m_eUgWert
        End Get
        Set(ByVal value As Byte4)
            If IsNothing(value) Then Throw New ArgumentNullException("value")
            m_eUgWert = value
        End Set
    End Property
    Public Property ePsiWert As Byte4
        Get
            Return m_ePsiWert
        End Get
        Set(ByVal value As Byte4)
            If IsNothing(value) Then Throw New ArgumentNullException("value")
            m_ePsiWert = value
        End Set
    End Property
    ''' <summary>
    ''' The setter needs exactly 143 elements. A shorter or longer array throws
    ''' ArgumentOutOfRangeException and leaves the current contents unchanged.
    ''' </summary>
    Public Property sFrei As Byte1()
        Get
            Return m_sFrei
        End Get
        Set(ByVal value As Byte1())
            If IsNothing(value) Then Throw New ArgumentNullException("value")
            If m_sFrei.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(value, m_sFrei, value.Length)
        End Set
    End Property


    ''' <summary>
    ''' Always returns the constant s_Version, 1, whatever bytes were last deserialized.
    ''' </summary>
    Public ReadOnly Property Version As Integer Implements ITransformable.Version
        Get
            Return s_Version
        End Get
    End Property

    ''' <summary>
    ''' Reads the fields back in exactly the order Serialize writes them. Each call takes the next
    ''' portion of the stream, so moving any one line shifts the reading of every later field. Array
    ''' fields go through the getters, which return the arrays this object keeps.
    ''' </summary>
    Public Sub Deserialize(ByVal transformation As Byte()) Implements ITransformable.Deserialize
        Dim tis As New ArchiveStream(transformation)
        Try
            Utility.Deserialize(tis, sKennung)
            Utility.Deserialize(tis, iLaufNr)
            Utility.Deserialize(tis, sKurzBez)
            Utility.Deserialize(tis, sBez)
            Utility.Deserialize(tis, iRabstufe)
            Utility.Deserialize(tis, sFolgeGlas)
            Utility.Deserialize(tis, iSkzNr)
            Utility.Deserialize(tis, sFuellkz)
            Utility.Deserialize(tis, sSortkz)
            Utility.Deserialize(tis, sFiller)
            Utility.Deserialize(tis, iDicke)
            Utility.Deserialize(tis, iGesDicke)
            Utility.Deserialize(tis, iRaster)
            Utility.Deserialize(tis, sArithm)
            Utility.Deserialize(tis, iZulHoeh)
            Utility.Deserialize(tis, iZulBrei)
            Utility.Deserialize(tis, iSverh)
            Utility.Deserialize(tis, iKante)
            Utility.Deserialize(tis, eOberfl)
            Utility.Deserialize(tis, iGewicht)
            Utility.Deserialize(tis, eMehrPrLzr1)
            Utility.Deserialize(tis, iVglmmLzr1)
            Utility.Deserialize(tis, eMehrPrLzr2)
            Utility.Deserialize(tis, iVglmmLzr2)
            Utility.Deserialize(tis, eMehrPr3f)
            Utility.Deserialize(tis, eMehrPrUV)
            Utility.Deserialize(tis, iPrBerArt)
            Utility.Deserialize(tis, ePrFuel)
            Utility.Deserialize(tis, eMindMass)
            Utility.Deserialize(tis, sBermodjn)
            Utility.Deserialize(tis, sKombi)
            Utility.Deserialize(tis, iMinZulBreite)
            Utility.Deserialize(tis, eMinKalkQm)
            Utility.Deserialize(tis, eUgWert)
            Utility.Deserialize(tis, ePsiWert)
            Utility.Deserialize(tis, sFrei)
        Finally
            ' Runs on success and on failure, so the stream is closed even when a read throws part
            ' way through the record.
            tis.Flush() : tis.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Builds a separate record field by field. Multi-byte scalars go through their own Clone,
    ''' while sFuellkz and sSortkz are assigned directly.
    ''' </summary>
    Public Function Clone() As UMbtrstandard Implements ISimpleCloneable(Of UMbtrstandard).Clone
        ' The copy is built on a fresh instance rather than on a copy of this object's arrays, so
        ' it shares no array with this record.
        Dim l_clone As UMbtrstandard

        ' Starting from the parameterless constructor gives the copy initialised arrays of the
        ' right lengths. Both Array.Copy and Utility.Clone write into those arrays.
        l_clone = New UMbtrstandard
        ' The only guarded field, because sKennung's setter accepts Nothing. A source with
        ' sKennung set to Nothing gives a clone whose sKennung is also Nothing.
        l_clone.sKennung = If(sKennung Is Nothing, Nothing, sKennung.Clone())
        ' No Nothing check is needed here. The setter and field initialiser keep iLaufNr set, and
        ' the same holds for every other unguarded .Clone() call below.
        l_clone.iLaufNr = iLaufNr.Clone()
        l_clone.sKurzBez = sKurzBez.Clone()
        l_clone.sBez = sBez.Clone()
        l_clone.iRabstufe = iRabstufe.Clone()
        l_clone.sFolgeGlas = sFolgeGlas.Clone()
        l_clone.iSkzNr = iSkzNr.Clone()
        l_clone.sFuellkz = sFuellkz
        l_clone.sSortkz = sSortkz
        ' sFiller and sFrei are copied with Array.Copy, which copies the elements as they are. The
        ' other arrays go through Utility.Clone.
        Array.Copy(sFiller, l_clone.sFiller, sFiller.Length)
        ' Writes element clones into the copy's own initialised 5-element array, reached through
        ' its getter. Both arrays have the same fixed length, so they line up index for index.
        Utility.Clone(Of Byte2)(iDicke, l_clone.iDicke)
        l_clone.iGesDicke = iGesDicke.Clone()
        l_clone.iRaster = iRaster.Clone()
        Utility.Clone(Of Byte6)(sArithm, l_clone.sArithm)
        Utility.Clone(Of Byte2)(iZulHoeh, l_clone.iZulHoeh)
        Utility.Clone(Of Byte2)(iZulBrei, l_clone.iZulBrei)
        Utility.Clone(Of Byte2)(iSverh, l_clone.iSverh)
        l_clone.iKante = iKante.Clone()
        l_clone.eOberfl = eOberfl.Clone()
        l_clone.iGewicht = iGewicht.Clone()
        l_clone.eMehrPrLzr1 = eMehrPrLzr1.Clone()
        l_clone.iVglmmLzr1 = iVglmmLzr1.Clone()
        l_clone.eMehrPrLzr2 = eMehrPrLzr2.Clone()
        l_clone.iVglmmLzr2 = iVglmmLzr2.Clone()
        l_clone.eMehrPr3f = eMehrPr3f.Clone()
        l_clone.eMehrPrUV = eMehrPrUV.Clone()
        l_clone.iPrBerArt = iPrBerArt.Clone()
        l_clone.ePrFuel = ePrFuel.Clone()
        l_clone.eMindMass = eMindMass.Clone()
        l_clone.sBermodjn = sBermodjn.Clone()
        ' Assigned without Clone, in the same way as sFuellkz and sSortkz.
        l_clone.sKombi = sKombi
        l_clone.iMinZulBreite = iMinZulBreite.Clone()
        l_clone.eMinKalkQm = eMinKalkQm.Clone()
        l_clone.eUgWert = eUgWert.Clone()
        l_clone.ePsiWert = ePsiWert.Clone()
        ' The type argument is left out here. VB infers Byte1 from the two arrays passed in.
        Utility.Clone(sFrei, l_clone.sFrei)

        Return l_clone
    End Function

    ''' <summary>
    ''' The total is the sum of Utility.SizeOf over every field, in serialization order. The leading
    ''' 0 lets each term sit on its own line starting with a plus sign. Serialize sizes its stream
    ''' from this value, so a field written there but left out here would be missed in the size.
    ''' </summary>
    Public Function SizeOf() As Integer Implements ITransformable.SizeOf
        Return 0 _
            + Utility.SizeOf(sKennung) _
            + Utility.SizeOf(iLaufNr) _
            + Utility.SizeOf(sKurzBez) _
            + Utility.SizeOf(sBez) _
            + Utility.SizeOf(iRabstufe) _
            + Utility.SizeOf(sFolgeGlas) _
            + Utility.SizeOf(iSkzNr) _
            + Utility.SizeOf(sFuellkz) _
            + Utility.SizeOf(sSortkz) _
            + Utility.SizeOf(sFiller) _
            + Utility.SizeOf(iDicke) _
            + Utility.SizeOf(iGesDicke) _
            + Utility.SizeOf(iRaster) _
            + Utility.SizeOf(sArithm) _
            + Utility.SizeOf(iZulHoeh) _
            + Utility.SizeOf(iZulBrei) _
            + Utility.SizeOf(iSverh) _
            + Utility.SizeOf(iKante) _
            + Utility.SizeOf(eOberfl) _
            + Utility.SizeOf(iGewicht) _
            + Utility.SizeOf(eMehrPrLzr1) _
            + Utility.SizeOf(iVglmmLzr1) _
            + Utility.SizeOf(eMehrPrLzr2) _
            + Utility.SizeOf(iVglmmLzr2) _
            + Utility.SizeOf(eMehrPr3f) _
            + Utility.SizeOf(eMehrPrUV) _
            + Utility.SizeOf(iPrBerArt) _
            + Utility.SizeOf(ePrFuel) _
            + Utility.SizeOf(eMindMass) _
            + Utility.SizeOf(sBermodjn) _
            + Utility.SizeOf(sKombi) _
            + Utility.SizeOf(iMinZulBreite) _
            + Utility.SizeOf(eMinKalkQm) _
            + Utility.SizeOf(eUgWert) _
            + Utility.SizeOf(ePsiWert) _
            + Utility.SizeOf(sFrei)
    End Function

    Public Function Serialize() As Byte() Implements ITransformable.Serialize
        ' The stream is created with SizeOf() as its size before any field is written. This is why
        ' SizeOf must count the same fields that are written below.
        Dim tos As New ArchiveStream(SizeOf())
        Dim result As Byte() = Nothing
        Try
            ' Write order must match the read order in Deserialize field for field. A swap here
            ' silently puts values into the wrong fields when the bytes are read back.
            tos.WriteBytes(Utility.Serialize(sKennung))
            tos.WriteBytes(Utility.Serialize(iLaufNr))
            tos.WriteBytes(Utility.Serialize(sKurzBez))
            tos.WriteBytes(Utility.Serialize(sBez))
            tos.WriteBytes(Utility.Serialize(iRabstufe))
            tos.WriteBytes(Utility.Serialize(sFolgeGlas))
            tos.WriteBytes(Utility.Serialize(iSkzNr))
            tos.WriteBytes(Utility.Serialize(sFuellkz))
            tos.WriteBytes(Utility.Serialize(sSortkz))
            tos.WriteBytes(Utility.Serialize(sFiller))
            tos.WriteBytes(Utility.Serialize(iDicke))
            tos.WriteBytes(Utility.Serialize(iGesDicke))
            tos.WriteBytes(Utility.Serialize(iRaster))
            tos.WriteBytes(Utility.Serialize(sArithm))
            tos.WriteBytes(Utility.Serialize(iZulHoeh))
            tos.WriteBytes(Utility.Serialize(iZulBrei))
            tos.WriteBytes(Utility.Serialize(iSverh))
            tos.WriteBytes(Utility.Serialize(iKante))
            tos.WriteBytes(Utility.Serialize(eOberfl))
            tos.WriteBytes(Utility.Serialize(iGewicht))
            tos.WriteBytes(Utility.Serialize(eMehrPrLzr1))
            tos.WriteBytes(Utility.Serialize(iVglmmLzr1))
            tos.WriteBytes(Utility.Serialize(eMehrPrLzr2))
            tos.WriteBytes(Utility.Serialize(iVglmmLzr2))
            tos.WriteBytes(Utility.Serialize(eMehrPr3f))
            tos.WriteBytes(Utility.Serialize(eMehrPrUV))
            tos.WriteBytes(Utility.Serialize(iPrBerArt))
            tos.WriteBytes(Utility.Serialize(ePrFuel))
            tos.WriteBytes(Utility.Serialize(eMindMass))
            tos.WriteBytes(Utility.Serialize(sBermodjn))
            tos.WriteBytes(Utility.Serialize(sKombi))
            tos.WriteBytes(Utility.Serialize(iMinZulBreite))
            tos.WriteBytes(Utility.Serialize(eMinKalkQm))
            tos.WriteBytes(Utility.Serialize(eUgWert))
            tos.WriteBytes(Utility.Serialize(ePsiWert))
            tos.WriteBytes(Utility.Serialize(sFrei))
            ' The bytes are taken before the Finally block closes the stream. If any write throws,
            ' the exception leaves the method after the stream is closed, and no array is
            ' returned.
            result = tos.ToArray()
        Finally
            tos.Flush() : tos.Close()
        End Try
        Return result
    End Function
End Class
End Namespace
