' Converts a lsrrecord to a flat byte image and back, and makes deep copies of it. Serialize asks
' SizeOf for the total length, creates an ArchiveStream with it, and appends each member's bytes
' from Utility.Serialize. Deserialize walks a byte array with its own ArchiveStream and lets
' Utility.Deserialize fill the same members in the same sequence. The member sequences in SizeOf,
' Serialize and Deserialize are the record layout and must stay identical, because reading is
' purely positional. The parameterless constructor prepares the array members, and Clone relies on
' it to give the copy its own arrays before copying values into them.
Imports Telbetra.Framework.IO
Imports Telbetra.Construction.Text

Namespace Types
    Partial Public NotInheritable Class lsrrecord

        ''' <summary>
        ''' Layout version reported through ITransformable.Version. Neither Serialize nor
        ''' Deserialize writes or checks it, so the byte image itself carries no version. Any
        ''' comparison of layouts has to be done by a caller that reads this property.
        ''' </summary>
        Private Const s_Version As Integer = 1

#Region "constructor"
        ''' <summary>
        ''' Passes each of the sixteen array members to Utility.Initialize with 0. These are exactly
        ''' the sixteen arrays that Clone copies with Array.Copy. Scalar and FixedString members are
        ''' not touched here; they keep the values from their field declarations. A new array member
        ''' added to the record needs a line here as well as in Clone.
        ''' </summary>
        Public Sub New()
            Utility.Initialize(eKastenKorrLg, 0)
            Utility.Initialize(eEinstFuehrKasten, 0)
            Utility.Initialize(lPtrLSP, 0)
            Utility.Initialize(lPtrFuehrLSP, 0)
            Utility.Initialize(eOben, 0)
            Utility.Initialize(eUnten, 0)
            Utility.Initialize(eLinks, 0)
            Utility.Initialize(eRechts, 0)
            Utility.Initialize(eMontage, 0)
            Utility.Initialize(eGurthoehe, 0)
            Utility.Initialize(eNippelRahmen, 0)
            Utility.Initialize(eLichteRahmen, 0)
            Utility.Initialize(eNuttiefe, 0)
            Utility.Initialize(eSichtfuehr, 0)
            Utility.Initialize(eEinstandFremd, 0)
            Utility.Initialize(eAbzugFremd, 0)
        End Sub

        ''' <summary>
        ''' Builds a record straight from a byte image written by Serialize. The field initializers
        ''' still run first, so the FixedString members and the arrays exist before Deserialize
        ''' reads into them. The Utility.Initialize calls of the parameterless constructor are not
        ''' made here. Every member in the layout is then read from the bytes in order.
        ''' </summary>
        Public Sub New(ByVal transformation As Byte())
            Me.Deserialize(transformation)
        End Sub
#End Region

#Region "interface"
        ''' <summary>
        ''' Returns the shared constant s_Version. It is the same for every instance and does not
        ''' depend on the data a record holds.
        ''' </summary>
        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        ''' <summary>
        ''' Reads members strictly by position: each Utility.Deserialize call takes the next bytes
        ''' from the archive, so this sequence must match Serialize and SizeOf line for line. A byte
        ''' array written with a different member order fills members with shifted data. If a read
        ''' throws part way, members read before it already hold their new values while later ones
        ''' keep their old ones, leaving a mixed record.
        ''' </summary>
        Public Sub Deserialize(ByVal transformation As Byte()) Implements ITransformable.Deserialize
            Dim archive As New ArchiveStream(transformation)
            ' The Finally block flushes and closes the archive whether or not every read succeeds.
            ' Any exception from a read still propagates to the caller after the archive is
            ' closed.
            Try
                ' First member of the layout. A member added to the record has to go in at the
                ' same relative position here, in SizeOf and in Serialize, or every later member
                ' is read from the wrong bytes.
                Utility.Deserialize(archive, Me.iSatzken)
                Utility.Deserialize(archive, Me.sAtnr)
                Utility.Deserialize(archive, Me.iAtnrInd)
                Utility.Deserialize(archive, Me.sPos)
                Utility.Deserialize(archive, Me.sPosken)
                Utility.Deserialize(archive, Me.iPosind)
                Utility.Deserialize(archive, Me.lLfnr)
                Utility.Deserialize(archive, Me.iLauf)
                Utility.Deserialize(archive, Me.eStck)
                Utility.Deserialize(archive, Me.iPosart)
                Utility.Deserialize(archive, Me.iStckart)
                Utility.Deserialize(archive, Me.iAnzBereich)
                Utility.Deserialize(archive, Me.sHersteller)
                Utility.Deserialize(archive, Me.sSystem)
                Utility.Deserialize(archive, Me.sBezSystem)
                Utility.Deserialize(archive, Me.sAnsOben)
                Utility.Deserialize(archive, Me.eMassFuehrOben)
                Utility.Deserialize(archive, Me.sAnsUnten)
                Utility.Deserialize(archive, Me.eMassFuehrUnten)
                Utility.Deserialize(archive, Me.eSchnittwinkel)
                Utility.Deserialize(archive, Me.iKastenNr)
                Utility.Deserialize(archive, Me.sSysKasten)
                Utility.Deserialize(archive, Me.sBezSysKasten)
                Utility.Deserialize(archive, Me.sKasten)
                Utility.Deserialize(archive, Me.sBezKasten)
                Utility.Deserialize(archive, Me.eKastenLaenge)
                Utility.Deserialize(archive, Me.eKastenBereichHoehe)
                Utility.Deserialize(archive, Me.eKastenHoehe)
                Utility.Deserialize(archive, Me.eKastenTiefe)
                ' Array members are passed whole. Their element count comes from the field
                ' declaration (upper bound 1, so two Singles for eKastenKorrLg), and the position
                ' of every later member in the stream depends on that count.
                Utility.Deserialize(archive, Me.eKastenKorrLg)
                Utility.Deserialize(archive, Me.eEinstFuehrKasten)
                Utility.Deserialize(archive, Me.lPtrLSPkasten)
                Utility.Deserialize(archive, Me.lPtrLSPnrGMK)
                Utility.Deserialize(archive, Me.iBedienNr)
                Utility.Deserialize(archive, Me.sSysBedienung)
                Utility.Deserialize(archive, Me.sBezSysBedienung)
                Utility.Deserialize(archive, Me.sBedienung)
                Utility.Deserialize(archive, Me.sBezBedienung)
                Utility.Deserialize(archive, Me.sBedienSeite)
                Utility.Deserialize(archive, Me.eBedienGurthoehe)
                Utility.Deserialize(archive, Me.iBereich)
                Utility.Deserialize(archive, Me.sSysPanzer)
                Utility.Deserialize(archive, Me.sBezSysPanzer)
                Utility.Deserialize(archive, Me.sPanzer)
                Utility.Deserialize(archive, Me.sBezPanzer)
                Utility.Deserialize(archive, Me.lPtrLSPpanzer)
                Utility.Deserialize(archive, Me.lPtrLSP)
                Utility.Deserialize(archive, Me.lPtrFuehrLSP)
                Utility.Deserialize(archive, Me.lPtrAbrollLSP)
                Utility.Deserialize(archive, Me.lPtrLSS)
                ' eOben and eUnten are declared with upper bound 2, so they hold three elements,
                ' one more than the two-element arrays read just after them.
                Utility.Deserialize(archive, Me.eOben)
                Utility.Deserialize(archive, Me.eUnten)
                Utility.Deserialize(archive, Me.eLinks)
                Utility.Deserialize(archive, Me.eRechts)
                Utility.Deserialize(archive, Me.ePanzerBreite)
                Utility.Deserialize(archive, Me.ePanzerHoehe)
                Utility.Deserialize(archive, Me.eNutmass)
                Utility.Deserialize(archive, Me.eNippelAufMass)
                Utility.Deserialize(archive, Me.eMauerlicht)
                Utility.Deserialize(archive, Me.eFuehrlicht)
                Utility.Deserialize(archive, Me.eMontage)
                Utility.Deserialize(archive, Me.eGurthoehe)
                Utility.Deserialize(archive, Me.eNippelRahmen)
                Utility.Deserialize(archive, Me.eLichteRahmen)
                Utility.Deserialize(archive, Me.eNuttiefe)
                Utility.Deserialize(archive, Me.eSichtfuehr)
                ' bMassketteAusgeben is an Int16 field, not a Boolean, so it is read like the
                ' other Int16 members.
                Utility.Deserialize(archive, Me.bMassketteAusgeben)
                Utility.Deserialize(archive, Me.iFeldNr)
                Utility.Deserialize(archive, Me.iGlasNr)
                Utility.Deserialize(archive, Me.sSystemJF)
                Utility.Deserialize(archive, Me.sSystemBezJF)
                Utility.Deserialize(archive, Me.sSystemAusfJF)
                Utility.Deserialize(archive, Me.sSystemAusfBezJF)
                Utility.Deserialize(archive, Me.sBedienArtJF)
                Utility.Deserialize(archive, Me.sBedienArtBezJF)
                Utility.Deserialize(archive, Me.iBedienSeiteJF)
                Utility.Deserialize(archive, Me.sLamGewFarbeJF)
                Utility.Deserialize(archive, Me.sLamGewFarbeBezJF)
                Utility.Deserialize(archive, Me.sSchienenFarbeJF)
                Utility.Deserialize(archive, Me.sSchienenFarbeBezJF)
                Utility.Deserialize(archive, Me.iLieferArtKasten)
                Utility.Deserialize(archive, Me.iLieferArtPanzer)
                Utility.Deserialize(archive, Me.iLieferArtJF)
                Utility.Deserialize(archive, Me.iPrfAendModus)
                Utility.Deserialize(archive, Me.eEinstandFremd)
                Utility.Deserialize(archive, Me.eAbzugFremd)
                Utility.Deserialize(archive, Me.eEinstandKasten)
                ' frei is the last member of the layout in all three sequences; new members placed
                ' after it must also follow it in SizeOf and Serialize.
                Utility.Deserialize(archive, Me.frei)
            Finally
                archive.Flush()
                archive.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Makes a deep copy. Value-type members are assigned directly. Array members are copied
        ''' element by element into the arrays the new record already owns, so the copy holds no
        ''' reference to this record's arrays. Each FixedString member is replaced by the result of
        ''' its own Clone instead of the same reference. The members handled here are the same ones
        ''' that make up the serialized layout.
        ''' </summary>
        Public Function Clone() As lsrrecord Implements ISimpleCloneable(Of lsrrecord).Clone

            ' The parameterless constructor gives the copy its own arrays of the declared lengths.
            ' The Array.Copy calls below need them as targets and write into them instead of
            ' replacing them.
            Dim copy As New lsrrecord

            ' primitive field types
            copy.iSatzken = Me.iSatzken
            copy.iAtnrInd = Me.iAtnrInd
            ' sPosken, like sBedienSeite further down, is a Char value and not a FixedString, so
            ' plain assignment copies it fully despite the s prefix.
            copy.sPosken = Me.sPosken
            copy.iPosind = Me.iPosind
            copy.lLfnr = Me.lLfnr
            copy.iLauf = Me.iLauf
            copy.eStck = Me.eStck
            copy.iPosart = Me.iPosart
            copy.iStckart = Me.iStckart
            copy.iAnzBereich = Me.iAnzBereich
            copy.eMassFuehrOben = Me.eMassFuehrOben
            copy.eMassFuehrUnten = Me.eMassFuehrUnten
            copy.eSchnittwinkel = Me.eSchnittwinkel
            copy.iKastenNr = Me.iKastenNr
            copy.eKastenLaenge = Me.eKastenLaenge
            copy.eKastenBereichHoehe = Me.eKastenBereichHoehe
            copy.eKastenHoehe = Me.eKastenHoehe
            copy.eKastenTiefe = Me.eKastenTiefe
            ' Array.Copy uses the source length as the count. This works because both records
            ' declare the same sizes, for example two Singles for eKastenKorrLg and three for
            ' eOben. Assigning the array reference instead would make both records share, and
            ' mutate, one array.
            Array.Copy(Me.eKastenKorrLg, copy.eKastenKorrLg, Me.eKastenKorrLg.Length)
            Array.Copy(Me.eEinstFuehrKasten, copy.eEinstFuehrKasten, Me.eEinstFuehrKasten.Length)
            copy.lPtrLSPkasten = Me.lPtrLSPkasten
            copy.lPtrLSPnrGMK = Me.lPtrLSPnrGMK
            copy.iBedienNr = Me.iBedienNr
            copy.sBedienSeite = Me.sBedienSeite
            copy.eBedienGurthoehe = Me.eBedienGurthoehe
            copy.iBereich = Me.iBereich
            copy.lPtrLSPpanzer = Me.lPtrLSPpanzer
            Array.Copy(Me.lPtrLSP, copy.lPtrLSP, Me.lPtrLSP.Length)
            Array.Copy(Me.lPtrFuehrLSP, copy.lPtrFuehrLSP, Me.lPtrFuehrLSP.Length)
            copy.lPtrAbrollLSP = Me.lPtrAbrollLSP
            copy.lPtrLSS = Me.lPtrLSS
            ' eOben and eUnten copy three elements each; the other arrays copy two.
            Array.Copy(Me.eOben, copy.eOben, Me.eOben.Length)
            Array.Copy(Me.eUnten, copy.eUnten, Me.eUnten.Length)
            Array.Copy(Me.eLinks, copy.eLinks, Me.eLinks.Length)
            Array.Copy(Me.eRechts, copy.eRechts, Me.eRechts.Length)
            copy.ePanzerBreite = Me.ePanzerBreite
            copy.ePanzerHoehe = Me.ePanzerHoehe
            copy.eNutmass = Me.eNutmass
            copy.eNippelAufMass = Me.eNippelAufMass
            copy.eMauerlicht = Me.eMauerlicht
            copy.eFuehrlicht = Me.eFuehrlicht
            Array.Copy(Me.eMontage, copy.eMontage, Me.eMontage.Length)
            Array.Copy(Me.eGurthoehe, copy.eGurthoehe, Me.eGurthoehe.Length)
            Array.Copy(Me.eNippelRahmen, copy.eNippelRahmen, Me.eNippelRahmen.Length)
            Array.Copy(Me.eLichteRahmen, copy.eLichteRahmen, Me.eLichteRahmen.Length)
            Array.Copy(Me.eNuttiefe, copy.eNuttiefe, Me.eNuttiefe.Length)
            Array.Copy(Me.eSichtfuehr, copy.eSichtfuehr, Me.eSichtfuehr.Length)
            copy.bMassketteAusgeben = Me.bMassketteAusgeben
            copy.iFeldNr = Me.iFeldNr
            copy.iGlasNr = Me.iGlasNr
            copy.iBedienSeiteJF = Me.iBedienSeiteJF
            copy.iLieferArtKasten = Me.iLieferArtKasten
            copy.iLieferArtPanzer = Me.iLieferArtPanzer
            copy.iLieferArtJF = Me.iLieferArtJF
            copy.iPrfAendModus = Me.iPrfAendModus
            Array.Copy(Me.eEinstandFremd, copy.eEinstandFremd, Me.eEinstandFremd.Length)
            Array.Copy(Me.eAbzugFremd, copy.eAbzugFremd, Me.eAbzugFremd.Length)
            copy.eEinstandKasten = Me.eEinstandKasten

            ' complex field types
            copy.sAtnr = Me.sAtnr.Clone()
            ' Each FixedString gets the result of its own Clone, so the copy does not keep this
            ' record's FixedString instances. The instances created by the copy's field
            ' initializers are discarded by these assignments.
            copy.sPos = Me.sPos.Clone()
            copy.sHersteller = Me.sHersteller.Clone()
            copy.sSystem = Me.sSystem.Clone()
            copy.sBezSystem = Me.sBezSystem.Clone()
            copy.sAnsOben = Me.sAnsOben.Clone()
            copy.sAnsUnten = Me.sAnsUnten.Clone()
            copy.sSysKasten = Me.sSysKasten.Clone()
            copy.sBezSysKasten = Me.sBezSysKasten.Clone()
            copy.sKasten = Me.sKasten.Clone()
            copy.sBezKasten = Me.sBezKasten.Clone()
            copy.sSysBedienung = Me.sSysBedienung.Clone()
            copy.sBezSysBedienung = Me.sBezSysBedienung.Clone()
            copy.sBedienung = Me.sBedienung.Clone()
            copy.sBezBedienung = Me.sBezBedienung.Clone()
            copy.sSysPanzer = Me.sSysPanzer.Clone()
            copy.sBezSysPanzer = Me.sBezSysPanzer.Clone()
            copy.sPanzer = Me.sPanzer.Clone()
            copy.sBezPanzer = Me.sBezPanzer.Clone()
            copy.sSystemJF = Me.sSystemJF.Clone()
            copy.sSystemBezJF = Me.sSystemBezJF.Clone()
            copy.sSystemAusfJF = Me.sSystemAusfJF.Clone()
            copy.sSystemAusfBezJF = Me.sSystemAusfBezJF.Clone()
            copy.sBedienArtJF = Me.sBedienArtJF.Clone()
            copy.sBedienArtBezJF = Me.sBedienArtBezJF.Clone()
            copy.sLamGewFarbeJF = Me.sLamGewFarbeJF.Clone()
            copy.sLamGewFarbeBezJF = Me.sLamGewFarbeBezJF.Clone()
            copy.sSchienenFarbeJF = Me.sSchienenFarbeJF.Clone()
            copy.sSchienenFarbeBezJF = Me.sSchienenFarbeBezJF.Clone()
            ' frei is cloned like the other FixedString members. Together with the assignments and
            ' array copies above, every member of the serialized layout reaches the copy.
            copy.frei = Me.frei.Clone()

            Return copy

        End Function

        ''' <summary>
        ''' Adds Utility.SizeOf for every member in layout order to get the length of the byte
        ''' image. Serialize calls this first to create its archive. A member listed in Serialize
        ''' but missing here makes the computed size disagree with the bytes actually written.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf

            Dim size As Int32

            ' Starts from zero and accumulates. The order does not change the total, but it is
            ' kept identical to Serialize and Deserialize so the three lists can be compared line
            ' by line.
            size = 0
            size += Utility.SizeOf(Me.iSatzken)
            size += Utility.SizeOf(Me.sAtnr)
            size += Utility.SizeOf(Me.iAtnrInd)
            size += Utility.SizeOf(Me.sPos)
            size += Utility.SizeOf(Me.sPosken)
            size += Utility.SizeOf(Me.iPosind)
            size += Utility.SizeOf(Me.lLfnr)
            size += Utility.SizeOf(Me.iLauf)
            size += Utility.SizeOf(Me.eStck)
            size += Utility.SizeOf(Me.iPosart)
            size += Utility.SizeOf(Me.iStckart)
            size += Utility.SizeOf(Me.iAnzBereich)
            size += Utility.SizeOf(Me.sHersteller)
            size += Utility.SizeOf(Me.sSystem)
            size += Utility.SizeOf(Me.sBezSystem)
            size += Utility.SizeOf(Me.sAnsOben)
            size += Utility.SizeOf(Me.eMassFuehrOben)
            size += Utility.SizeOf(Me.sAnsUnten)
            size += Utility.SizeOf(Me.eMassFuehrUnten)
            size += Utility.SizeOf(Me.eSchnittwinkel)
            size += Utility.SizeOf(Me.iKastenNr)
            size += Utility.SizeOf(Me.sSysKasten)
            size += Utility.SizeOf(Me.sBezSysKasten)
            size += Utility.SizeOf(Me.sKasten)
            size += Utility.SizeOf(Me.sBezKasten)
            size += Utility.SizeOf(Me.eKastenLaenge)
            size += Utility.SizeOf(Me.eKastenBereichHoehe)
            size += Utility.SizeOf(Me.eKastenHoehe)
            size += Utility.SizeOf(Me.eKastenTiefe)
            ' Array members are sized as a whole. Their element counts are fixed by the field
            ' declarations, two elements here and three for eOben and eUnten.
            size += Utility.SizeOf(Me.eKastenKorrLg)
            size += Utility.SizeOf(Me.eEinstFuehrKasten)
            size += Utility.SizeOf(Me.lPtrLSPkasten)
            size += Utility.SizeOf(Me.lPtrLSPnrGMK)
            size += Utility.SizeOf(Me.iBedienNr)
            size += Utility.SizeOf(Me.sSysBedienung)
            size += Utility.SizeOf(Me.sBezSysBedienung)
            size += Utility.SizeOf(Me.sBedienung)
            size += Utility.SizeOf(Me.sBezBedienung)
            size += Utility.SizeOf(Me.sBedienSeite)
            size += Utility.SizeOf(Me.eBedienGurthoehe)
            size += Utility.SizeOf(Me.iBereich)
            size += Utility.SizeOf(Me.sSysPanzer)
            size += Utility.SizeOf(Me.sBezSysPanzer)
            size += Utility.SizeOf(Me.sPanzer)
            size += Utility.SizeOf(Me.sBezPanzer)
            size += Utility.SizeOf(Me.lPtrLSPpanzer)
            size += Utility.SizeOf(Me.lPtrLSP)
            size += Utility.SizeOf(Me.lPtrFuehrLSP)
            size += Utility.SizeOf(Me.lPtrAbrollLSP)
            size += Utility.SizeOf(Me.lPtrLSS)
            size += Utility.SizeOf(Me.eOben)
            size += Utility.SizeOf(Me.eUnten)
            size += Utility.SizeOf(Me.eLinks)
            size += Utility.SizeOf(Me.eRechts)
            size += Utility.SizeOf(Me.ePanzerBreite)
            size += Utility.SizeOf(Me.ePanzerHoehe)
            size += Utility.SizeOf(Me.eNutmass)
            size += Utility.SizeOf(Me.eNippelAufMass)
            size += Utility.SizeOf(Me.eMauerlicht)
            size += Utility.SizeOf(Me.eFuehrlicht)
            size += Utility.SizeOf(Me.eMontage)
            size += Utility.SizeOf(Me.eGurthoehe)
            size += Utility.SizeOf(Me.eNippelRahmen)
            size += Utility.SizeOf(Me.eLichteRahmen)
            size += Utility.SizeOf(Me.eNuttiefe)
            size += Utility.SizeOf(Me.eSichtfuehr)
            size += Utility.SizeOf(Me.bMassketteAusgeben)
            size += Utility.SizeOf(Me.iFeldNr)
            size += Utility.SizeOf(Me.iGlasNr)
            size += Utility.SizeOf(Me.sSystemJF)
            size += Utility.SizeOf(Me.sSystemBezJF)
            size += Utility.SizeOf(Me.sSystemAusfJF)
            size += Utility.SizeOf(Me.sSystemAusfBezJF)
            size += Utility.SizeOf(Me.sBedienArtJF)
            size += Utility.SizeOf(Me.sBedienArtBezJF)
            size += Utility.SizeOf(Me.iBedienSeiteJF)
            size += Utility.SizeOf(Me.sLamGewFarbeJF)
            size += Utility.SizeOf(Me.sLamGewFarbeBezJF)
            size += Utility.SizeOf(Me.sSchienenFarbeJF)
            size += Utility.SizeOf(Me.sSchienenFarbeBezJF)
            size += Utility.SizeOf(Me.iLieferArtKasten)
            size += Utility.SizeOf(Me.iLieferArtPanzer)
            size += Utility.SizeOf(Me.iLieferArtJF)
            size += Utility.SizeOf(Me.iPrfAendModus)
            size += Utility.SizeOf(Me.eEinstandFremd)
            size += Utility.SizeOf(Me.eAbzugFremd)
            size += Utility.SizeOf(Me.eEinstandKasten)
            ' Last term of the sum, matching frei as the last member written by Serialize.
            size += Utility.SizeOf(Me.frei)

            Return size

        End Function

        ''' <summary>
        ''' Builds the byte image. It creates an ArchiveStream with SizeOf() as its argument. Each
        ''' member is then turned into bytes by Utility.Serialize and appended with WriteBytes, in
        ''' the order Deserialize reads them back. The Version value is not part of the written
        ''' bytes.
        ''' </summary>
        Public Function Serialize() As Byte() Implements ITransformable.Serialize

            ' SizeOf is evaluated once, from the current contents, before any member is written.
            Dim archive As New ArchiveStream(SizeOf())
            Try
                ' First member written. The sequence from here to frei must match Deserialize
                ' exactly, because the reader finds each member only by its position after the
                ' previous one.
                archive.WriteBytes(Utility.Serialize(Me.iSatzken))
                archive.WriteBytes(Utility.Serialize(Me.sAtnr))
                archive.WriteBytes(Utility.Serialize(Me.iAtnrInd))
                archive.WriteBytes(Utility.Serialize(Me.sPos))
                archive.WriteBytes(Utility.Serialize(Me.sPosken))
                archive.WriteBytes(Utility.Serialize(Me.iPosind))
                archive.WriteBytes(Utility.Serialize(Me.lLfnr))
                archive.WriteBytes(Utility.Serialize(Me.iLauf))
                archive.WriteBytes(Utility.Serialize(Me.eStck))
                archive.WriteBytes(Utility.Serialize(Me.iPosart))
                archive.WriteBytes(Utility.Serialize(Me.iStckart))
                archive.WriteBytes(Utility.Serialize(Me.iAnzBereich))
                archive.WriteBytes(Utility.Serialize(Me.sHersteller))
                archive.WriteBytes(Utility.Serialize(Me.sSystem))
                archive.WriteBytes(Utility.Serialize(Me.sBezSystem))
                archive.WriteBytes(Utility.Serialize(Me.sAnsOben))
                archive.WriteBytes(Utility.Serialize(Me.eMassFuehrOben))
                archive.WriteBytes(Utility.Serialize(Me.sAnsUnten))
                archive.WriteBytes(Utility.Serialize(Me.eMassFuehrUnten))
                archive.WriteBytes(Utility.Serialize(Me.eSchnittwinkel))
                archive.WriteBytes(Utility.Serialize(Me.iKastenNr))
                archive.WriteBytes(Utility.Serialize(Me.sSysKasten))
                archive.WriteBytes(Utility.Serialize(Me.sBezSysKasten))
                archive.WriteBytes(Utility.Serialize(Me.sKasten))
                archive.WriteBytes(Utility.Serialize(Me.sBezKasten))
                archive.WriteBytes(Utility.Serialize(Me.eKastenLaenge))
                archive.WriteBytes(Utility.Serialize(Me.eKastenBereichHoehe))
                archive.WriteBytes(Utility.Serialize(Me.eKastenHoehe))
                archive.WriteBytes(Utility.Serialize(Me.eKastenTiefe))
                archive.WriteBytes(Utility.Serialize(Me.eKastenKorrLg))
                archive.WriteBytes(Utility.Serialize(Me.eEinstFuehrKasten))
                archive.WriteBytes(Utility.Serialize(Me.lPtrLSPkasten))
                archive.WriteBytes(Utility.Serialize(Me.lPtrLSPnrGMK))
                archive.WriteBytes(Utility.Serialize(Me.iBedienNr))
                archive.WriteBytes(Utility.Serialize(Me.sSysBedienung))
                archive.WriteBytes(Utility.Serialize(Me.sBezSysBedienung))
                archive.WriteBytes(Utility.Serialize(Me.sBedienung))
                archive.WriteBytes(Utility.Serialize(Me.sBezBedienung))
                archive.WriteBytes(Utility.Serialize(Me.sBedienSeite))
                archive.WriteBytes(Utility.Serialize(Me.eBedienGurthoehe))
                archive.WriteBytes(Utility.Serialize(Me.iBereich))
                archive.WriteBytes(Utility.Serialize(Me.sSysPanzer))
                archive.WriteBytes(Utility.Serialize(Me.sBezSysPanzer))
                archive.WriteBytes(Utility.Serialize(Me.sPanzer))
                archive.WriteBytes(Utility.Serialize(Me.sBezPanzer))
                archive.WriteBytes(Utility.Serialize(Me.lPtrLSPpanzer))
                ' lPtrLSP and lPtrFuehrLSP are two-element Int32 arrays written as a whole, just
                ' as Deserialize reads them.
                archive.WriteBytes(Utility.Serialize(Me.lPtrLSP))
                archive.WriteBytes(Utility.Serialize(Me.lPtrFuehrLSP))
                archive.WriteBytes(Utility.Serialize(Me.lPtrAbrollLSP))
                archive.WriteBytes(Utility.Serialize(Me.lPtrLSS))
                archive.WriteBytes(Utility.Serialize(Me.eOben))
                archive.WriteBytes(Utility.Serialize(Me.eUnten))
                archive.WriteBytes(Utility.Serialize(Me.eLinks))
                archive.WriteBytes(Utility.Serialize(Me.eRechts))
                archive.WriteBytes(Utility.Serialize(Me.ePanzerBreite))
                archive.WriteBytes(Utility.Serialize(Me.ePanzerHoehe))
                archive.WriteBytes(Utility.Serialize(Me.eNutmass))
                archive.WriteBytes(Utility.Serialize(Me.eNippelAufMass))
                archive.WriteBytes(Utility.Serialize(Me.eMauerlicht))
                archive.WriteBytes(Utility.Serialize(Me.eFuehrlicht))
                archive.WriteBytes(Utility.Serialize(Me.eMontage))
                archive.WriteBytes(Utility.Serialize(Me.eGurthoehe))
                archive.WriteBytes(Utility.Serialize(Me.eNippelRahmen))
                archive.WriteBytes(Utility.Serialize(Me.eLichteRahmen))
                archive.WriteBytes(Utility.Serialize(Me.eNuttiefe))
                archive.WriteBytes(Utility.Serialize(Me.eSichtfuehr))
                archive.WriteBytes(Utility.Serialize(Me.bMassketteAusgeben))
                archive.WriteBytes(Utility.Serialize(Me.iFeldNr))
                archive.WriteBytes(Utility.Serialize(Me.iGlasNr))
                archive.WriteBytes(Utility.Serialize(Me.sSystemJF))
                archive.WriteBytes(Utility.Serialize(Me.sSystemBezJF))
                archive.WriteBytes(Utility.Serialize(Me.sSystemAusfJF))
                archive.WriteBytes(Utility.Serialize(Me.sSystemAusfBezJF))
                archive.WriteBytes(Utility.Serialize(Me.sBedienArtJF))
                archive.WriteBytes(Utility.Serialize(Me.sBedienArtBezJF))
                archive.WriteBytes(Utility.Serialize(Me.iBedienSeiteJF))
                archive.WriteBytes(Utility.Serialize(Me.sLamGewFarbeJF))
                archive.WriteBytes(Utility.Serialize(Me.sLamGewFarbeBezJF))
                archive.WriteBytes(Utility.Serialize(Me.sSchienenFarbeJF))
                archive.WriteBytes(Utility.Serialize(Me.sSchienenFarbeBezJF))
                archive.WriteBytes(Utility.Serialize(Me.iLieferArtKasten))
                archive.WriteBytes(Utility.Serialize(Me.iLieferArtPanzer))
                archive.WriteBytes(Utility.Serialize(Me.iLieferArtJF))
                archive.WriteBytes(Utility.Serialize(Me.iPrfAendModus))
                archive.WriteBytes(Utility.Serialize(Me.eEinstandFremd))
                archive.WriteBytes(Utility.Serialize(Me.eAbzugFremd))
                archive.WriteBytes(Utility.Serialize(Me.eEinstandKasten))
                archive.WriteBytes(Utility.Serialize(Me.frei))
                ' ToArray is evaluated before the Finally block runs, so the returned array is
                ' taken while the archive is still open. Flush and Close then run on the way out,
                ' and they also run when a write throws.
                Return archive.ToArray()
            Finally
                archive.Flush()
                archive.Close()
            End Try

        End Function
#End Region

    End Class
End Namespace
