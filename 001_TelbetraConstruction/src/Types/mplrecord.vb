' Holds one fixed-layout record of numeric and fixed-width text fields and turns it into bytes and
' back. Serialize writes every field to an ArchiveStream sized by SizeOf, and Deserialize reads
' them back in the same sequence, so the byte layout is set purely by the order of those calls.
' The fixed widths are set once by the field initializers, and the FixedString setters carry them
' over to each new value. Clone builds an independent copy through the same setters. Any new field
' has to be added in the same position to Deserialize, SizeOf, Serialize and Clone.
Imports Telbetra.Construction.Text

Namespace Types
''' <summary>
''' Implements ISimpleCloneable for copying and ITransformable for the byte form (Version, SizeOf,
''' Serialize, Deserialize); NotInheritable, so the member list below is the whole layout.
''' </summary>
Public NotInheritable Class mplrecord
    Implements ISimpleCloneable(Of mplrecord)
    Implements ITransformable

#Region "Konstruktor/Destruktor"

    ''' <summary>
    ''' Leaves every field at its initializer value: numbers and the Char at their defaults, and
    ''' text fields as FixedStrings of the widths declared in the member region.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Field initializers run before this body, so every FixedString already has its declared width
    ''' when Deserialize fills it. If reading fails, the exception leaves the constructor and no
    ''' record is returned.
    ''' </summary>
    Public Sub New(ByVal transformation As Byte())
        Deserialize(transformation)
    End Sub

#End Region

#Region "Metmatprof Properties"

    Public Property iSatzken() As Short
        Get
            Return m_iSatzken
        End Get
        Set(ByVal value As Short)
            m_iSatzken = value
        End Set
    End Property

    ''' <summary>
    ''' The setter keeps the field's declared width and takes only the content from the argument.
    ''' For example, assigning a 50-wide FixedString here still yields one built with length 8,
    ''' because m_sAtnr.Length is passed in.
    ''' </summary>
    Public Property sAtnr() As FixedString
        Set(ByVal value As FixedString)
            ' Null is rejected before m_sAtnr is touched, so a failed assignment leaves the old
            ' value in place.
            If (value Is Nothing) Then Throw New ArgumentNullException("value")

            ' A new FixedString is created instead of storing the argument, so the caller's object
            ' and this record never share text.
            m_sAtnr = New FixedString(m_sAtnr.Length, value)
        End Set
        Get
            Return m_sAtnr
        End Get
    End Property

    Public Property iAtnrInd() As Short
        Get
            Return m_iAtnrInd
        End Get
        Set(ByVal value As Short)
            m_iAtnrInd = value
        End Set
    End Property

    ''' <summary>
    ''' This is the only single Char field in the record. It is serialized in its own slot between
    ''' sAtnr/iAtnrInd and sPos.
    ''' </summary>
    Private m_sPosken As Char
    Public Property sPosken() As Char
        Get
            Return m_sPosken
        End Get
        Set(ByVal value As Char)
            m_sPosken = value
        End Set
    End Property


    ''' <summary>
    ''' Same width-keeping pattern as sAtnr, with a width of 8 from m_sPos.
    ''' </summary>
    Public Property sPos() As FixedString
        Set(ByVal value As FixedString)
            If (value Is Nothing) Then Throw New ArgumentNullException("value")

            m_sPos = New FixedString(m_sPos.Length, value)
        End Set
        Get
            Return m_sPos
        End Get
    End Property

    Public Property iPosInd() As Short
        Get
            Return m_iPosInd
        End Get
        Set(ByVal value As Short)
            m_iPosInd = value
        End Set
    End Property

    Public Property lLfnr() As Integer
        Get
            Return m_lLfnr
        End Get
        Set(ByVal value As Integer)
            m_lLfnr = value
        End Set
    End Property

    Public Property iLauf() As Short
        Get
            Return m_iLauf
        End Get
        Set(ByVal value As Short)
            m_iLauf = value
        End Set
    End Property

    Public Property iPosart() As Short
        Get
            Return m_iPosart
        End Get
        Set(ByVal value As Short)
            m_iPosart = value
        End Set
    End Property

    Public Property eStck() As Single
        Get
            Return m_eStck
        End Get
        Set(ByVal value As Single)
            m_eStck = value
        End Set
    End Property

    ''' <summary>
    ''' Same width-keeping pattern, with a width of 50 from m_sKbez.
    ''' </summary>
    Public Property sKbez() As FixedString
        Set(ByVal value As FixedString)
            If (value Is Nothing) Then Throw New ArgumentNullException("value")

            m_sKbez = New FixedString(m_sKbez.Length, value)
        End Set
        Get
            Return m_sKbez
        End Get
    End Property

    ''' <summary>
    ''' Same width-keeping pattern, with a width of 100 from m_sBez.
    ''' </summary>
    Public Property sBez() As FixedString
        Set(ByVal value As FixedString)
            If (value Is Nothing) Then Throw New ArgumentNullException("value")

            m_sBez = New FixedString(m_sBez.Length, value)
        End Set
        Get
            Return m_sBez
        End Get
    End Property

    Public Property iSprTyp() As Short
        Get
            Return m_iSprTyp
        End Get
        Set(ByVal value As Short)
            m_iSprTyp = value
        End Set
    End Property

    Public Property iAnstrichArt() As Short
        Get
            Return m_iAnstrichArt
        End Get
        Set(ByVal value As Short)
            m_iAnstrichArt = value
        End Set
    End Property

    Public Property iDetailBereich() As Short
        Get
            Return m_iDetailBereich
        End Get
        Set(ByVal value As Short)
            m_iDetailBereich = value
        End Set
    End Property

    Public Property iDetailLage() As Short
        Get
            Return m_iDetailLage
        End Get
        Set(ByVal value As Short)
            m_iDetailLage = value
        End Set
    End Property

    Public Property iEinheit() As Short
        Get
            Return m_iEinheit
        End Get
        Set(ByVal value As Short)
            m_iEinheit = value
        End Set
    End Property

    Public Property ePreis() As Single
        Get
            Return m_ePreis
        End Get
        Set(ByVal value As Single)
            m_ePreis = value
        End Set
    End Property

    Public Property eEinzelPreis() As Single
        Get
            Return m_eEinzelPreis
        End Get
        Set(ByVal value As Single)
            m_eEinzelPreis = value
        End Set
    End Property

    Public Property eStckPrf() As Single
        Get
            Return m_eStckPrf
        End Get
        Set(ByVal value As Single)
            m_eStckPrf = value
        End Set
    End Property

    Public Property eLfm() As Single
        Get
            Return m_eLfm
        End Get
        Set(ByVal value As Single)
            m_eLfm = value
        End Set
    End Property

    Public Property eQm() As Single
        Get
            Return m_eQm
        End Get
        Set(ByVal value As Single)
            m_eQm = value
        End Set
    End Property

    Public Property eCbmKantel() As Single
        Get
            Return m_eCbmKantel
        End Get
        Set(ByVal value As Single)
            m_eCbmKantel = value
        End Set
    End Property

    Public Property eCbm() As Single
        Get
            Return m_eCbm
        End Get
        Set(ByVal value As Single)
            m_eCbm = value
        End Set
    End Property

    Public Property iAuswahlStd() As Short
        Get
            Return m_iAuswahlStd
        End Get
        Set(ByVal value As Short)
            m_iAuswahlStd = value
        End Set
    End Property

    Public Property iArtStd() As Short
        Get
            Return m_iArtStd
        End Get
        Set(ByVal value As Short)
            m_iArtStd = value
        End Set
    End Property

    Public Property iGlasNr() As Short
        Get
            Return m_iGlasNr
        End Get
        Set(ByVal value As Short)
            m_iGlasNr = value
        End Set
    End Property

    Public Property eMinMass() As Single
        Get
            Return m_eMinMass
        End Get
        Set(ByVal value As Single)
            m_eMinMass = value
        End Set
    End Property

    Public Property eGlasBr() As Single
        Get
            Return m_eGlasBr
        End Get
        Set(ByVal value As Single)
            m_eGlasBr = value
        End Set
    End Property

    Public Property eGlasHoe() As Single
        Get
            Return m_eGlasHoe
        End Get
        Set(ByVal value As Single)
            m_eGlasHoe = value
        End Set
    End Property

    Public Property eMinPreis() As Single
        Get
            Return m_eMinPreis
        End Get
        Set(ByVal value As Single)
            m_eMinPreis = value
        End Set
    End Property

    Public Property iMawiHand() As Short
        Get
            Return m_iMawiHand
        End Get
        Set(ByVal value As Short)
            m_iMawiHand = value
        End Set
    End Property

    ''' <summary>
    ''' Unlike the FixedString properties, this setter stores the caller's collection object itself.
    ''' Later changes the caller makes to it show up in this record, and no declared size is
    ''' reapplied. Clone is the path that produces a separate collection.
    ''' </summary>
    Public Property sRaltonIA() As FixedStringCollection
        Set(ByVal value As FixedStringCollection)
            If value Is Nothing Then Throw New ArgumentNullException("value")

            m_sRaltonIA = value
        End Set
        Get
            Return m_sRaltonIA
        End Get
    End Property

    ''' <summary>
    ''' Same width-keeping pattern, with a width of 20. The three following text properties also use
    ''' width 20.
    ''' </summary>
    Public Property sOberflaeche() As FixedString
        Set(ByVal value As FixedString)
            If (value Is Nothing) Then Throw New ArgumentNullException("value")

            m_sOberflaeche = New FixedString(m_sOberflaeche.Length, value)
        End Set
        Get
            Return m_sOberflaeche
        End Get
    End Property

    Public Property sPaletteI() As FixedString
        Set(ByVal value As FixedString)
            If (value Is Nothing) Then Throw New ArgumentNullException("value")

            m_sPaletteI = New FixedString(m_sPaletteI.Length, value)
        End Set
        Get
            Return m_sPaletteI
        End Get
    End Property

    Public Property sPaletteA() As FixedString
        Set(ByVal value As FixedString)
            If (value Is Nothing) Then Throw New ArgumentNullException("value")

            m_sPaletteA = New FixedString(m_sPaletteA.Length, value)
        End Set
        Get
            Return m_sPaletteA
        End Get
    End Property

    Public Property iAnstrichGrp() As Short
        Get
            Return m_iAnstrichGrp
        End Get
        Set(ByVal value As Short)
            m_iAnstrichGrp = value
        End Set
    End Property


    ''' <summary>
    ''' Same width-keeping pattern, with a width of 20 from m_sPreisGrp.
    ''' </summary>
    Public Property sPreisGrp() As FixedString
        Set(ByVal value As FixedString)
            If (value Is Nothing) Then Throw New ArgumentNullException("value")

            m_sPreisGrp = New FixedString(m_sPreisGrp.Length, value)
        End Set
        Get
            Return m_sPreisGrp
        End Get
    End Property


    Public Property eQmOberfl() As Single
        Get
            Return m_eQmOberfl
        End Get
        Set(ByVal value As Single)
            m_eQmOberfl = value
        End Set
    End Property

    Public Property eQmOberflA() As Single
        Get
            Return m_eQmOberflA
        End Get
        Set(ByVal value As Single)
            m_eQmOberflA = value
        End Set
    End Property

    Public Property eQmOberflI() As Single
        Get
            Return m_eQmOberflI
        End Get
        Set(ByVal value As Single)
            m_eQmOberflI = value
        End Set
    End Property

    Public Property eKgFarbeA() As Single
        Get
            Return m_eKgFarbeA
        End Get
        Set(ByVal value As Single)
            m_eKgFarbeA = value
        End Set
    End Property

    Public Property eKgFarbeI() As Single
        Get
            Return m_eKgFarbeI
        End Get
        Set(ByVal value As Single)
            m_eKgFarbeI = value
        End Set
    End Property

    ''' <summary>
    ''' Same width-keeping pattern, with the shortest text width in the record, 4.
    ''' </summary>
    Public Property sGrdMatHolz() As FixedString
        Set(ByVal value As FixedString)
            If (value Is Nothing) Then Throw New ArgumentNullException("value")

            m_sGrdMatHolz = New FixedString(m_sGrdMatHolz.Length, value)
        End Set
        Get
            Return m_sGrdMatHolz
        End Get
    End Property


    ''' <summary>
    ''' The last field in every read and write sequence. It keeps a width of 100 like the other
    ''' FixedString setters.
    ''' </summary>
    Public Property sFrei() As FixedString
        Set(ByVal value As FixedString)
            If (value Is Nothing) Then Throw New ArgumentNullException("value")

            m_sFrei = New FixedString(m_sFrei.Length, value)
        End Set
        Get
            Return m_sFrei
        End Get
    End Property


#End Region

#Region "Metmatprof Member Variables"

    ''' <summary>
    ''' The declared order here matches the serialization order. The FixedString widths given here
    ''' are the only place those widths are set, because the setters copy them from these instances.
    ''' </summary>
    Private m_iSatzken As Short
    Private m_sAtnr As New FixedString(8)
    Private m_iAtnrInd As Short
    Private m_sPos As New FixedString(8)
    Private m_iPosInd As Short
    Private m_lLfnr As Integer
    Private m_iLauf As Short
    Private m_iPosart As Short
    Private m_eStck As Single
    Private m_sKbez As New FixedString(50)
    Private m_sBez As New FixedString(100)
    Private m_iSprTyp As Short
    Private m_iAnstrichArt As Short
    Private m_iDetailBereich As Short
    Private m_iDetailLage As Short
    Private m_iEinheit As Short
    Private m_ePreis As Single
    Private m_eEinzelPreis As Single
    Private m_eStckPrf As Single
    Private m_eLfm As Single
    Private m_eQm As Single
    Private m_eCbmKantel As Single
    Private m_eCbm As Single
    Private m_iAuswahlStd As Short
    Private m_iArtStd As Short
    Private m_iGlasNr As Short
    Private m_eMinMass As Single
    Private m_eGlasBr As Single
    Private m_eGlasHoe As Single
    Private m_eMinPreis As Single
    Private m_iMawiHand As Short
    ''' <summary>
    ''' Created with the arguments 1 and 15. Because its setter replaces the object outright, these
    ''' arguments only hold until something is assigned.
    ''' </summary>
    Private m_sRaltonIA As New FixedStringCollection(1, 15)
    Private m_sOberflaeche As New FixedString(20)
    Private m_sPaletteI As New FixedString(20)
    Private m_sPaletteA As New FixedString(20)
    Private m_iAnstrichGrp As Short
    Private m_sPreisGrp As New FixedString(20)
    Private m_eQmOberfl As Single
    Private m_eQmOberflA As Single
    Private m_eQmOberflI As Single
    Private m_eKgFarbeA As Single
    Private m_eKgFarbeI As Single
    Private m_sGrdMatHolz As New FixedString(4)
    Private m_sFrei As New FixedString(100)

#End Region

#Region "Aktuelle Version"

    ''' <summary>
    ''' The layout version reported through ITransformable.Version. Neither Serialize nor
    ''' Deserialize writes or checks it, so callers must compare it themselves if they need to.
    ''' </summary>
    Private Const s_Version As Integer = 1

#End Region

#Region "Version"

    Public ReadOnly Property Version() As Integer Implements ITransformable.Version
        Get
            Return s_Version
        End Get
    End Property

#End Region

#Region "Methoden"

    ''' <summary>
    ''' Fills the properties from bytes produced by Serialize, reading in exactly the order
    ''' Serialize writes. Swapping two lines here, or in Serialize, shifts every later field. When
    ''' called on an existing record, values pass through the same setters as any other assignment.
    ''' </summary>
    Public Sub Deserialize(ByVal transformation As Byte()) Implements ITransformable.Deserialize

        ' The stream is wrapped around the caller's array and is consumed from the start.
        Dim stream As New Framework.IO.ArchiveStream(transformation)
        Try
            ' Each call reads the next field in turn. There is no tag or length prefix per field,
            ' so position alone decides which bytes belong to which property.
            Utility.Deserialize(stream, iSatzken)
            Utility.Deserialize(stream, sAtnr)
            Utility.Deserialize(stream, iAtnrInd)
            Utility.Deserialize(stream, sPosken)
            Utility.Deserialize(stream, sPos)
            Utility.Deserialize(stream, iPosInd)
            Utility.Deserialize(stream, lLfnr)
            Utility.Deserialize(stream, iLauf)
            Utility.Deserialize(stream, iPosart)
            Utility.Deserialize(stream, eStck)
            Utility.Deserialize(stream, sKbez)
            Utility.Deserialize(stream, sBez)
            Utility.Deserialize(stream, iSprTyp)
            Utility.Deserialize(stream, iAnstrichArt)
            Utility.Deserialize(stream, iDetailBereich)
            Utility.Deserialize(stream, iDetailLage)
            Utility.Deserialize(stream, iEinheit)
            Utility.Deserialize(stream, ePreis)
            Utility.Deserialize(stream, eEinzelPreis)
            Utility.Deserialize(stream, eStckPrf)
            Utility.Deserialize(stream, eLfm)
            Utility.Deserialize(stream, eQm)
            Utility.Deserialize(stream, eCbmKantel)
            Utility.Deserialize(stream, eCbm)
            Utility.Deserialize(stream, iAuswahlStd)
            Utility.Deserialize(stream, iArtStd)
            Utility.Deserialize(stream, iGlasNr)
            Utility.Deserialize(stream, eMinMass)
            Utility.Deserialize(stream, eGlasBr)
            Utility.Deserialize(stream, eGlasHoe)
            Utility.Deserialize(stream, eMinPreis)
            Utility.Deserialize(stream, iMawiHand)
            ' The collection is read in the same place Serialize writes it, between iMawiHand and
            ' sOberflaeche.
            Utility.Deserialize(stream, sRaltonIA)
            Utility.Deserialize(stream, sOberflaeche)
            Utility.Deserialize(stream, sPaletteI)
            Utility.Deserialize(stream, sPaletteA)
            Utility.Deserialize(stream, iAnstrichGrp)
            Utility.Deserialize(stream, sPreisGrp)
            Utility.Deserialize(stream, eQmOberfl)
            Utility.Deserialize(stream, eQmOberflA)
            Utility.Deserialize(stream, eQmOberflI)
            Utility.Deserialize(stream, eKgFarbeA)
            Utility.Deserialize(stream, eKgFarbeI)
            Utility.Deserialize(stream, sGrdMatHolz)
            Utility.Deserialize(stream, sFrei)
        Finally
            ' The stream is flushed and closed even when a read throws. In that case the
            ' properties read before the failure keep their new values, and the exception still
            ' reaches the caller.
            stream.Flush()
            stream.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Makes a copy that shares no mutable objects with this record. Value fields are copied
    ''' directly, and each FixedString and the collection are cloned.
    ''' </summary>
    Public Function Clone() As mplrecord Implements ISimpleCloneable(Of mplrecord).Clone
        ' The object initializer assigns through the public setters. Each cloned FixedString is
        ' therefore rebuilt once more at the new record's declared width, and the cloned
        ' collection is stored as is.
        Return New mplrecord With {
            .iSatzken = iSatzken,
            .sAtnr = sAtnr.Clone,
            .iAtnrInd = iAtnrInd,
            .sPosken = sPosken,
            .sPos = sPos.Clone,
            .iPosInd = iPosInd,
            .lLfnr = lLfnr,
            .iLauf = iLauf,
            .iPosart = iPosart,
            .eStck = eStck,
            .sKbez = sKbez.Clone,
            .sBez = sBez.Clone,
            .iSprTyp = iSprTyp,
            .iAnstrichArt = iAnstrichArt,
            .iDetailBereich = iDetailBereich,
            .iDetailLage = iDetailLage,
            .iEinheit = iEinheit,
            .ePreis = ePreis,
            .eEinzelPreis = eEinzelPreis,
            .eStckPrf = eStckPrf,
            .eLfm = eLfm,
            .eQm = eQm,
            .eCbmKantel = eCbmKantel,
            .eCbm = eCbm,
            .iAuswahlStd = iAuswahlStd,
            .iArtStd = iArtStd,
            .iGlasNr = iGlasNr,
            .eMinMass = eMinMass,
            .eGlasBr = eGlasBr,
            .eGlasHoe = eGlasHoe,
            .eMinPreis = eMinPreis,
            .iMawiHand = iMawiHand,
            .sRaltonIA = sRaltonIA.Clone,
            .sOberflaeche = sOberflaeche.Clone,
            .sPaletteI = sPaletteI.Clone,
            .sPaletteA = sPaletteA.Clone,
            .iAnstrichGrp = iAnstrichGrp,
            .sPreisGrp = sPreisGrp.Clone,
            .eQmOberfl = eQmOberfl,
            .eQmOberflA = eQmOberflA,
            .eQmOberflI = eQmOberflI,
            .eKgFarbeA = eKgFarbeA,
            .eKgFarbeI = eKgFarbeI,
            .sGrdMatHolz = sGrdMatHolz.Clone,
            .sFrei = sFrei.Clone
        }
    End Function

    ''' <summary>
    ''' Adds up the serialized size of every field so Serialize can size its stream in advance. It
    ''' must list exactly the same fields that Serialize writes.
    ''' </summary>
    Public Function SizeOf() As Integer Implements ITransformable.SizeOf
        Dim size As Integer = 0
        ' eMinMass appears before iGlasNr here, which is the reverse of the read and write order.
        ' That is harmless because only the total matters.
        size += Utility.SizeOf(iSatzken) + Utility.SizeOf(sAtnr) + Utility.SizeOf(iAtnrInd) + Utility.SizeOf(sPosken) + Utility.SizeOf(sPos) + Utility.SizeOf(iPosInd) + Utility.SizeOf(lLfnr) + Utility.SizeOf(iLauf) + Utility.SizeOf(iPosart) + Utility.SizeOf(eStck) + Utility.SizeOf(sKbez) + Utility.SizeOf(sBez) + Utility.SizeOf(iSprTyp) + Utility.SizeOf(iAnstrichArt) + Utility.SizeOf(iDetailBereich) + Utility.SizeOf(iDetailLage) + Utility.SizeOf(iEinheit) + Utility.SizeOf(ePreis) + Utility.SizeOf(eEinzelPreis) + Utility.SizeOf(eStckPrf) + Utility.SizeOf(eLfm) + Utility.SizeOf(eQm) + Utility.SizeOf(eCbmKantel) + Utility.SizeOf(eCbm) + Utility.SizeOf(iAuswahlStd) + Utility.SizeOf(iArtStd) + Utility.SizeOf(eMinMass) + Utility.SizeOf(iGlasNr) + Utility.SizeOf(eGlasBr) + Utility.SizeOf(eGlasHoe) + Utility.SizeOf(eMinPreis) + Utility.SizeOf(iMawiHand) + Utility.SizeOf(sRaltonIA) + Utility.SizeOf(sOberflaeche) + Utility.SizeOf(sPaletteI) + Utility.SizeOf(sPaletteA) + Utility.SizeOf(iAnstrichGrp) + Utility.SizeOf(sPreisGrp) + Utility.SizeOf(eQmOberfl) + Utility.SizeOf(eQmOberflA) + Utility.SizeOf(eQmOberflI) + Utility.SizeOf(eKgFarbeA) + Utility.SizeOf(eKgFarbeI) + Utility.SizeOf(sGrdMatHolz) + Utility.SizeOf(sFrei)
        Return size
    End Function


    ''' <summary>
    ''' Writes each field's bytes in turn into a stream created from SizeOf, then copies out the
    ''' result. The sequence must stay identical to Deserialize for a round trip to give back the
    ''' same values.
    ''' </summary>
    Public Function Serialize() As Byte() Implements ITransformable.Serialize
        Dim stream As New Framework.IO.ArchiveStream(SizeOf)
        ' This starts as Nothing. If any write throws, the Finally block still runs and the
        ' exception propagates, so Nothing is never actually returned.
        Dim transformation As Byte() = Nothing
        Try
            ' The first field written is iSatzken, matching the first read in Deserialize. Every
            ' following line must keep that pairing.
            stream.WriteBytes(Utility.Serialize(iSatzken))
            stream.WriteBytes(Utility.Serialize(sAtnr))
            stream.WriteBytes(Utility.Serialize(iAtnrInd))
            stream.WriteBytes(Utility.Serialize(sPosken))
            stream.WriteBytes(Utility.Serialize(sPos))
            stream.WriteBytes(Utility.Serialize(iPosInd))
            stream.WriteBytes(Utility.Serialize(lLfnr))
            stream.WriteBytes(Utility.Serialize(iLauf))
            stream.WriteBytes(Utility.Serialize(iPosart))
            stream.WriteBytes(Utility.Serialize(eStck))
            stream.WriteBytes(Utility.Serialize(sKbez))
            stream.WriteBytes(Utility.Serialize(sBez))
            stream.WriteBytes(Utility.Serialize(iSprTyp))
            stream.WriteBytes(Utility.Serialize(iAnstrichArt))
            stream.WriteBytes(Utility.Serialize(iDetailBereich))
            stream.WriteBytes(Utility.Serialize(iDetailLage))
            stream.WriteBytes(Utility.Serialize(iEinheit))
            stream.WriteBytes(Utility.Serialize(ePreis))
            stream.WriteBytes(Utility.Serialize(eEinzelPreis))
            stream.WriteBytes(Utility.Serialize(eStckPrf))
            stream.WriteBytes(Utility.Serialize(eLfm))
            stream.WriteBytes(Utility.Serialize(eQm))
            stream.WriteBytes(Utility.Serialize(eCbmKantel))
            stream.WriteBytes(Utility.Serialize(eCbm))
            stream.WriteBytes(Utility.Serialize(iAuswahlStd))
            stream.WriteBytes(Utility.Serialize(iArtStd))
            stream.WriteBytes(Utility.Serialize(iGlasNr))
            stream.WriteBytes(Utility.Serialize(eMinMass))
            stream.WriteBytes(Utility.Serialize(eGlasBr))
            stream.WriteBytes(Utility.Serialize(eGlasHoe))
            stream.WriteBytes(Utility.Serialize(eMinPreis))
            stream.WriteBytes(Utility.Serialize(iMawiHand))
            stream.WriteBytes(Utility.Serialize(sRaltonIA))
            stream.WriteBytes(Utility.Serialize(sOberflaeche))
            stream.WriteBytes(Utility.Serialize(sPaletteI))
            stream.WriteBytes(Utility.Serialize(sPaletteA))
            stream.WriteBytes(Utility.Serialize(iAnstrichGrp))
            stream.WriteBytes(Utility.Serialize(sPreisGrp))
            stream.WriteBytes(Utility.Serialize(eQmOberfl))
            stream.WriteBytes(Utility.Serialize(eQmOberflA))
            stream.WriteBytes(Utility.Serialize(eQmOberflI))
            stream.WriteBytes(Utility.Serialize(eKgFarbeA))
            stream.WriteBytes(Utility.Serialize(eKgFarbeI))
            stream.WriteBytes(Utility.Serialize(sGrdMatHolz))
            stream.WriteBytes(Utility.Serialize(sFrei))
            ' The array is taken before the Finally block closes the stream, so the bytes are
            ' captured while the stream is still open.
            transformation = stream.ToArray
        Finally
            stream.Flush()
            stream.Close()
        End Try
        ' Returns the array filled from the stream. It is null only if control skipped ToArray,
        ' and an exception would have left the method first.
        Return transformation
    End Function


#End Region

End Class
End Namespace
