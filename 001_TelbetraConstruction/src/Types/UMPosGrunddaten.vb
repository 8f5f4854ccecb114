' Holds one fixed-layout record of basic data for a position and turns it into a flat byte array
' and back again. Each field is a wrapper object such as Byte2, Byte20 or UMGrdProdukt, or a
' fixed-size array of them, and each is reached through a property; most properties reject
' Nothing, and the array properties also reject any length other than the declared one. Serialize
' writes the fields through Utility.Serialize in one fixed sequence into an ArchiveStream sized by
' SizeOf. Deserialize reads them back through Utility.Deserialize in that same sequence, so
' Deserialize, SizeOf, Serialize and Clone must list the members in step. The parameterless
' constructor prepares the array elements, and Clone builds on it to copy an instance field by
' field.
Namespace Types

    ''' <summary>
    ''' Because the class is NotInheritable, the byte layout is defined only by the members declared
    ''' here. The first region implements ISimpleCloneable and ITransformable over all fields, and
    ''' the numbered regions that follow only declare the data. Their order in the file matches the
    ''' order of the items in the stream.
    ''' </summary>
    Public NotInheritable Class UMPosGrunddaten
        Implements ISimpleCloneable(Of UMPosGrunddaten)
        Implements ITransformable


#Region " ITransformable implementation "

        ' hier keine Versionshistory
        Private Const s_Version As Integer = 1


        ''' <summary>
        ''' Returns the constant s_Version, which is 1. It does not look at the sVersion field,
        ''' which is separate data stored as the first item of the stream. Changing the layout does
        ''' not change this number unless s_Version is edited as well.
        ''' </summary>
        Public ReadOnly Property Version() As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property


        ''' <summary>
        ''' Overwrites this instance from a byte array in the layout Serialize produces. Each
        ''' Utility.Deserialize call consumes the next item, so the sequence below must match
        ''' Serialize and SizeOf exactly. Moving, adding or dropping one line here without the same
        ''' change there shifts every later field onto the wrong bytes. The stored sVersion is read
        ''' like any other field, and no branch depends on its value.
        ''' </summary>
        Public Sub Deserialize(ByVal transformation As Byte()) Implements ITransformable.Deserialize

            ' The ArchiveStream is built over the caller's array, and the reads below advance
            ' through it one item after another.
            Dim stream As New Telbetra.Framework.IO.ArchiveStream(transformation)

            ' If a read throws, Finally still flushes and closes the stream and the exception
            ' reaches the caller. Fields read before the failure keep their new values, and the
            ' later ones keep whatever they held before the call.
            Try

                ' sVersion comes first, matching the first write in Serialize and the first term
                ' of SizeOf.
                Utility.Deserialize(stream, Me.sVersion)
                ' Some items are passed as backing fields with the m_ prefix and others as
                ' properties. Both refer to the same storage, because each getter returns its
                ' field unchanged.
                Utility.Deserialize(stream, m_sGrdSchema)
                Utility.Deserialize(stream, m_sGrdVariante)
                Utility.Deserialize(stream, m_sGrdVarianteU)
                Utility.Deserialize(stream, m_sGrdVarianteRoll)
                Utility.Deserialize(stream, m_sGrdVarianteJ)
                Utility.Deserialize(stream, m_sGrdVarianteF)
                ' tProdukt passes this instance's own three-element array. The property setter
                ' accepts only an array of that length, so the element count stays at three.
                Utility.Deserialize(stream, Me.tProdukt)
                Utility.Deserialize(stream, Me.iVorgabeRandverbund)
                Utility.Deserialize(stream, m_sVorgabeAbstHalterKey)
                Utility.Deserialize(stream, m_sVorgabeAbstFarbeKey)
                Utility.Deserialize(stream, m_sVorgabeSekDichtKey)
                Utility.Deserialize(stream, m_sVorgabeDichtArtKey)
                Utility.Deserialize(stream, Me.bVorgabeDruckAusgleich)
                ' tSprosse has two elements. It sits between the Vorgabe block and the
                ' Glaspreisliste in the stream.
                Utility.Deserialize(stream, Me.tSprosse)
                Utility.Deserialize(stream, Me.sGlaspreisliste)
                Utility.Deserialize(stream, Me.sStandardglas)
                Utility.Deserialize(stream, Me.sSonderglas)
                Utility.Deserialize(stream, Me.iRandVbNr)
                Utility.Deserialize(stream, Me.iRandVbFarbNr)
                Utility.Deserialize(stream, Me.iBezugVermUmriss)
                ' eLichtzugabe holds four Byte4 elements, indices 0 to 3, read here as one item.
                Utility.Deserialize(stream, Me.eLichtzugabe)
                Utility.Deserialize(stream, Me.iBezugVermPfRie)
                Utility.Deserialize(stream, Me.iGlasbezughandel)
                Utility.Deserialize(stream, Me.iModusPreisfindung)
                Utility.Deserialize(stream, Me.sBeschlagsGruppe)
                Utility.Deserialize(stream, Me.sGlasMappingliste)
                ' sBeschlagFrei is a reserved block of 93 Byte1 elements (upper bound 92). It
                ' takes its full width in the stream even when unused, so its length is part of
                ' the layout.
                Utility.Deserialize(stream, Me.sBeschlagFrei)
                Utility.Deserialize(stream, Me.sDuebelsystem)
                Utility.Deserialize(stream, Me.sDuebelsystemText)
                Utility.Deserialize(stream, Me.sEntwsystem)
                Utility.Deserialize(stream, Me.sEntwsystemText)
                Utility.Deserialize(stream, Me.iFlgSystemAusTyp)
                Utility.Deserialize(stream, Me.iPreistabellenzugriff)
                ' The single Byte2 switches of the frame section follow one another directly, in
                ' the order their properties are declared in that region.
                Utility.Deserialize(stream, Me.iB10B13Lichtmass)
                Utility.Deserialize(stream, Me.iOliveInSkizze)
                Utility.Deserialize(stream, Me.iPrfZugriffMitAufd)
                Utility.Deserialize(stream, Me.iLieferArt)
                Utility.Deserialize(stream, Me.iUwWertAusEingabeMass)
                Utility.Deserialize(stream, Me.iExakteLaengeGlassprosse)
                Utility.Deserialize(stream, Me.iLuftVermassung)
                ' sAllgemeinFrei adds 74 Byte1 elements. Like the other Frei blocks, it keeps the
                ' fields after it at fixed positions.
                Utility.Deserialize(stream, Me.sAllgemeinFrei)
                Utility.Deserialize(stream, Me.sHolzProfGruppe)
                Utility.Deserialize(stream, Me.sHolzRahmensystem)
                Utility.Deserialize(stream, Me.sHolzFluegelsystem)
                Utility.Deserialize(stream, Me.sHolzFluegelsystemFib)
                Utility.Deserialize(stream, Me.sHolzVgTab)
                Utility.Deserialize(stream, Me.sHolzVgTabFib)
                Utility.Deserialize(stream, Me.sAussenprofil)
                Utility.Deserialize(stream, Me.sNutFalz)
                Utility.Deserialize(stream, Me.iNutFalzLage)
                Utility.Deserialize(stream, Me.iNutFalzArt)
                ' The three Falz-Nut measure arrays are two-dimensional 4 by 4, so each carries 16
                ' Byte4 elements. They are read in the order Mass1, Mass2, Mass3.
                Utility.Deserialize(stream, Me.eNutFalzMass1)
                Utility.Deserialize(stream, Me.eNutFalzMass2)
                Utility.Deserialize(stream, Me.eNutFalzMass3)
                Utility.Deserialize(stream, Me.sNutFalzBem)
                Utility.Deserialize(stream, Me.sHolzVariante)
                Utility.Deserialize(stream, Me.sHolzEvSystem)
                Utility.Deserialize(stream, Me.sMaterialpreisliste)
                Utility.Deserialize(stream, Me.sHolzart)
                Utility.Deserialize(stream, Me.sHolzartDetail)
                Utility.Deserialize(stream, Me.sKantelAufbauDetail)
                Utility.Deserialize(stream, Me.sAnstrich)
                Utility.Deserialize(stream, Me.sAnstrichText)
                Utility.Deserialize(stream, Me.sAnstrichTextI)
                Utility.Deserialize(stream, Me.sAnstrichTextA)
                Utility.Deserialize(stream, Me.sPaletteI)
                Utility.Deserialize(stream, Me.sPaletteA)
                ' These three wood colour arrays are passed through their m_ fields. Each has five
                ' elements (upper bound 4), the same count as sPaletteI and sPaletteA just before
                ' them.
                Utility.Deserialize(stream, m_sHolzRaltonI)
                Utility.Deserialize(stream, m_sHolzRaltonA)
                Utility.Deserialize(stream, m_iHolzMawiHand)
                Utility.Deserialize(stream, Me.sDetailAnstrich)
                Utility.Deserialize(stream, Me.sDetailPalette)
                ' iDetailBereich and the detail arrays around it are 5 by 8, so each holds 40
                ' elements.
                Utility.Deserialize(stream, Me.iDetailBereich)
                Utility.Deserialize(stream, Me.iDetailLage)
                Utility.Deserialize(stream, Me.sDetailRalton)
                Utility.Deserialize(stream, Me.iDetailMawiHand)
                ' sAusfAlu holds 14 Byte4S elements, followed by 14 Byte30 texts in sAusfAluText.
                Utility.Deserialize(stream, Me.sAusfAlu)
                Utility.Deserialize(stream, Me.sAusfAluText)
                Utility.Deserialize(stream, Me.sAusfDicht)
                Utility.Deserialize(stream, Me.sAusfDichtText)
                Utility.Deserialize(stream, Me.sVersieg)
                Utility.Deserialize(stream, Me.sVersiegText)
                ' The wood glazing bar block from here to iHolzWienerFarbNr consists of three
                ' two-element arrays.
                Utility.Deserialize(stream, Me.sHolzSprVar)
                Utility.Deserialize(stream, Me.iHolzWienerNr)
                Utility.Deserialize(stream, Me.iHolzWienerFarbNr)
                ' iHolzVermAufd is a single Byte2. It is followed by three 16-element arrays
                ' describing the frame doubling.
                Utility.Deserialize(stream, Me.iHolzVermAufd)
                Utility.Deserialize(stream, Me.iHolzAufdLage)
                Utility.Deserialize(stream, Me.sHolzAufdProf)
                Utility.Deserialize(stream, Me.eHolzAufdBr)
                Utility.Deserialize(stream, Me.sRegenschiene)
                Utility.Deserialize(stream, Me.sKlinkschiene)
                Utility.Deserialize(stream, Me.eKlinkMass)
                Utility.Deserialize(stream, Me.sAbdeckProf)
                Utility.Deserialize(stream, Me.iAbdeckFormel)
                Utility.Deserialize(stream, Me.iHolzFSsystem)
                Utility.Deserialize(stream, Me.iKantelKalk)
                Utility.Deserialize(stream, Me.iCbmKalk)
                Utility.Deserialize(stream, Me.iHolzSprKombi)
                Utility.Deserialize(stream, Me.eAbzAbdeck)
                Utility.Deserialize(stream, Me.sKantelAufbau)
                Utility.Deserialize(stream, Me.iAbdeckSpr45)
                Utility.Deserialize(stream, Me.iKopplungHolzaluWieHolz)
                Utility.Deserialize(stream, Me.iAbdeckKennung)
                ' sHolzFrei closes the wood section with 133 Byte1 elements; the plastic section
                ' starts with the next read.
                Utility.Deserialize(stream, Me.sHolzFrei)
                Utility.Deserialize(stream, Me.sKunstProfGruppe)
                Utility.Deserialize(stream, Me.sKunstSerie)
                Utility.Deserialize(stream, Me.sKunstRahmensystem)
                Utility.Deserialize(stream, Me.sKunstFluegelsystem)
                Utility.Deserialize(stream, Me.sKunstFluegelsystemFib)
                Utility.Deserialize(stream, Me.sKunstVerstVar)
                Utility.Deserialize(stream, Me.sKunstVglVar)
                Utility.Deserialize(stream, Me.sKunstVgTab)
                Utility.Deserialize(stream, Me.sKunstVgTabFib)
                Utility.Deserialize(stream, Me.sDichtSys)
                Utility.Deserialize(stream, Me.sKunstEvSystem)
                Utility.Deserialize(stream, Me.sAusf)
                Utility.Deserialize(stream, Me.sAusfText)
                Utility.Deserialize(stream, Me.sAusfTextI)
                Utility.Deserialize(stream, Me.sAusfTextA)
                Utility.Deserialize(stream, Me.sRaltonInnen)
                Utility.Deserialize(stream, Me.sRaltonAussen)
                ' The Gll colour arrays are 3 by 2 (6 elements) and the 1farbig arrays that follow
                ' are 3 by 3 (9 elements).
                Utility.Deserialize(stream, Me.sPalGll)
                Utility.Deserialize(stream, Me.sAttrGll)
                Utility.Deserialize(stream, Me.sRaltonGll)
                Utility.Deserialize(stream, Me.iMawiHandGll)
                Utility.Deserialize(stream, Me.sPal1farbig)
                Utility.Deserialize(stream, Me.sAttr1farbig)
                Utility.Deserialize(stream, Me.sRalton1farbig)
                Utility.Deserialize(stream, Me.iMawiHand1farbig)
                ' The three sVwAusf arrays differ in shape: 5 by 3 by 6 (90 elements), 3 by 10
                ' (30) and 2 by 3 by 5 (30).
                Utility.Deserialize(stream, Me.sVwAusfBld)
                Utility.Deserialize(stream, Me.sVwAusfFlg)
                Utility.Deserialize(stream, Me.sVwAusfSpr)
                Utility.Deserialize(stream, Me.sKunstSprVar)
                Utility.Deserialize(stream, Me.iKunstWienerNr)
                Utility.Deserialize(stream, Me.iKunstWienerFarbNr)
                Utility.Deserialize(stream, Me.iKunstVermAufd)
                Utility.Deserialize(stream, Me.iKunstAufdLage)
                Utility.Deserialize(stream, Me.sKunstAufdProf)
                Utility.Deserialize(stream, Me.eKunstAufdBr)
                Utility.Deserialize(stream, Me.sKunstAufdVerbLU)
                Utility.Deserialize(stream, Me.sKunstAufdVerbRO)
                Utility.Deserialize(stream, Me.iKunstFSsystem)
                Utility.Deserialize(stream, Me.iKgPreis)
                Utility.Deserialize(stream, Me.iKunstSprKombi)
                Utility.Deserialize(stream, Me.eKgPreis)
                Utility.Deserialize(stream, Me.iAusfMawiHand)
                Utility.Deserialize(stream, Me.iVerstKategorie)
                Utility.Deserialize(stream, Me.sKunstPaletteI)
                Utility.Deserialize(stream, Me.sKunstPaletteA)
                Utility.Deserialize(stream, Me.iKunstPaletteHandI)
                Utility.Deserialize(stream, Me.iKunstPaletteHandA)
                Utility.Deserialize(stream, Me.sWindlastKennung)
                ' tKunstRollFarben holds eight UMGrdKunstFarbe (upper bound 7).
                ' sRollKunstDetailFarben after it is a 2 by 3 array of Byte4S.
                Utility.Deserialize(stream, Me.tKunstRollFarben)
                Utility.Deserialize(stream, Me.sRollKunstDetailFarben)
                Utility.Deserialize(stream, Me.iIPSChip)
                ' sKunstFrei ends the plastic section with 29 Byte1 elements.
                Utility.Deserialize(stream, Me.sKunstFrei)
                Utility.Deserialize(stream, Me.sRolladenhersteller)
                Utility.Deserialize(stream, Me.sRolladensystem)
                Utility.Deserialize(stream, Me.sRolladenansoben)
                Utility.Deserialize(stream, Me.sRolladenansunten)
                Utility.Deserialize(stream, Me.eFuehrungseitlich)
                Utility.Deserialize(stream, Me.eRolladenmasse)
                Utility.Deserialize(stream, Me.iRolladenvermassung)
                Utility.Deserialize(stream, Me.iRolladenanNrOben)
                Utility.Deserialize(stream, Me.iRolladenanNrUnten)
                Utility.Deserialize(stream, Me.sRolladenVersion)
                Utility.Deserialize(stream, Me.sRollKastenSystem)
                Utility.Deserialize(stream, Me.sRollKastenVorgabe)
                Utility.Deserialize(stream, Me.sRollPanzerSystem)
                Utility.Deserialize(stream, Me.sRollBedienSystem)
                Utility.Deserialize(stream, Me.sRollBedienSeite)
                Utility.Deserialize(stream, Me.sRollFuehrungsMatart)
                Utility.Deserialize(stream, Me.sRollAusfuehrung)
                Utility.Deserialize(stream, Me.sRollAusfuehrText)
                Utility.Deserialize(stream, Me.iRolladenStulpAufAchse)
                Utility.Deserialize(stream, Me.sRolladenFrei1)
                ' The ten permission arrays run from iBerEntw to iBerBldAlu. Their lengths differ,
                ' from 8 elements in iBerBes to 20 in iBerBld.
                Utility.Deserialize(stream, Me.iBerEntw)
                Utility.Deserialize(stream, Me.iBerBem)
                Utility.Deserialize(stream, Me.iBerBes)
                Utility.Deserialize(stream, Me.iBerFlg)
                Utility.Deserialize(stream, Me.iBerBld)
                Utility.Deserialize(stream, Me.iBerSpr)
                Utility.Deserialize(stream, Me.iBerGlas)
                Utility.Deserialize(stream, Me.iBerRoll)
                Utility.Deserialize(stream, Me.iBerFlgAlu)
                Utility.Deserialize(stream, Me.iBerBldAlu)
                ' The Jalousie and Fliegengitter blocks mostly contain single Byte50 values, with
                ' one Byte2 for the operating side in each block.
                Utility.Deserialize(stream, Me.sSystemJ)
                Utility.Deserialize(stream, Me.sSystemAusfJ)
                Utility.Deserialize(stream, Me.sBedienArtJ)
                Utility.Deserialize(stream, Me.iBedienSeiteJ)
                Utility.Deserialize(stream, Me.sLamellenFarbe)
                Utility.Deserialize(stream, Me.sSystemF)
                Utility.Deserialize(stream, Me.sSystemAusfF)
                Utility.Deserialize(stream, Me.sBedienArtF)
                Utility.Deserialize(stream, Me.iBedienSeiteF)
                Utility.Deserialize(stream, Me.sSchienenFarbe)
                Utility.Deserialize(stream, Me.sGewebeFarbe)
                Utility.Deserialize(stream, Me.sRahmensystemVariante)
                Utility.Deserialize(stream, Me.sFluegelsystemVariante)
                Utility.Deserialize(stream, Me.sFibsystemVariante)
                ' The AluPlus block closes the record: 134 colours, 14 roller shutter colours,
                ' then counts and arrays.
                Utility.Deserialize(stream, Me.tAluPlusFarben)
                Utility.Deserialize(stream, Me.tAluPlusRollFarben)
                ' iAnzEigenschaften is read just before tAluPlusEigenschaften. The array length is
                ' still fixed at 30 by its declaration, so the stored count does not resize it.
                Utility.Deserialize(stream, Me.iAnzEigenschaften)
                Utility.Deserialize(stream, Me.tAluPlusEigenschaften)
                ' Likewise iAnzGewichte precedes tAluPlusGewichte. The array keeps its declared 30
                ' elements whatever count is read.
                Utility.Deserialize(stream, Me.iAnzGewichte)
                Utility.Deserialize(stream, Me.tAluPlusGewichte)
                ' sAluPlusBearbSysteme (15 Byte20) is the last item read. Any bytes after it in
                ' the input are left unread.
                Utility.Deserialize(stream, Me.sAluPlusBearbSysteme)

            Finally
                ' Flush and Close run on both the success path and the failure path.
                stream.Flush()
                stream.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Returns a new instance holding copies of this one's fields. The array fields of copy
        ''' already exist from their declarations and have gone through Utility.Initialize in the
        ''' constructor. Array members are written into those existing arrays, because their
        ''' properties never replace the array reference. The member sequence follows Deserialize,
        ''' which makes it easier to compare the lists when a field is added.
        ''' </summary>
        Public Function Clone() As UMPosGrunddaten Implements ISimpleCloneable(Of UMPosGrunddaten).Clone

            ' The parameterless constructor is used, so copy starts with its own initialized
            ' arrays before any value is taken over.
            Dim copy As New UMPosGrunddaten

            ' Scalar members are copied by calling Clone on the wrapper and assigning the result
            ' through the property. The setter only refuses Nothing.
            copy.sVersion = sVersion.Clone()
            copy.sGrdSchema = sGrdSchema.Clone()
            copy.sGrdVariante = sGrdVariante.Clone()
            copy.sGrdVarianteU = sGrdVarianteU.Clone()
            copy.sGrdVarianteRoll = sGrdVarianteRoll.Clone()
            copy.sGrdVarianteJ = sGrdVarianteJ.Clone()
            copy.sGrdVarianteF = sGrdVarianteF.Clone()
            ' Array members go through Utility.Clone with the element type given explicitly. The
            ' target is copy's own array, because the getter returns the backing field.
            Utility.Clone(Of UMGrdProdukt)(tProdukt, copy.tProdukt)
            copy.iVorgabeRandverbund = iVorgabeRandverbund.Clone()
            copy.sVorgabeAbstHalterKey = sVorgabeAbstHalterKey.Clone()
            copy.sVorgabeAbstFarbeKey = sVorgabeAbstFarbeKey.Clone()
            copy.sVorgabeSekDichtKey = sVorgabeSekDichtKey.Clone()
            copy.sVorgabeDichtArtKey = sVorgabeDichtArtKey.Clone()
            copy.bVorgabeDruckAusgleich = bVorgabeDruckAusgleich.Clone()
            Utility.Clone(Of UMGrdSprosse)(tSprosse, copy.tSprosse)
            copy.sGlaspreisliste = sGlaspreisliste.Clone()
            ' The glass arrays keep their declared lengths in the copy: three Byte6 for
            ' sStandardglas and two for sSonderglas.
            Utility.Clone(Of Byte6)(sStandardglas, copy.sStandardglas)
            Utility.Clone(Of Byte6)(sSonderglas, copy.sSonderglas)
            copy.iRandVbNr = iRandVbNr.Clone()
            copy.iRandVbFarbNr = iRandVbFarbNr.Clone()
            copy.iBezugVermUmriss = iBezugVermUmriss.Clone()
            Utility.Clone(Of Byte4)(eLichtzugabe, copy.eLichtzugabe)
            copy.iBezugVermPfRie = iBezugVermPfRie.Clone()
            copy.iGlasbezughandel = iGlasbezughandel.Clone()
            copy.iModusPreisfindung = iModusPreisfindung.Clone()
            copy.sBeschlagsGruppe = sBeschlagsGruppe.Clone()
            copy.sGlasMappingliste = sGlasMappingliste.Clone()
            ' The Byte1 Frei arrays are copied with Array.Copy instead. It moves the element
            ' references into copy's array of the same length, 93 here.
            Array.Copy(sBeschlagFrei, copy.sBeschlagFrei, sBeschlagFrei.Length)
            copy.sDuebelsystem = sDuebelsystem.Clone()
            copy.sDuebelsystemText = sDuebelsystemText.Clone()
            copy.sEntwsystem = sEntwsystem.Clone()
            copy.sEntwsystemText = sEntwsystemText.Clone()
            copy.iFlgSystemAusTyp = iFlgSystemAusTyp.Clone()
            copy.iPreistabellenzugriff = iPreistabellenzugriff.Clone()
            copy.iB10B13Lichtmass = iB10B13Lichtmass.Clone()
            copy.iOliveInSkizze = iOliveInSkizze.Clone()
            copy.iPrfZugriffMitAufd = iPrfZugriffMitAufd.Clone()
            Utility.Clone(Of Byte2)(iLieferArt, copy.iLieferArt)
            copy.iUwWertAusEingabeMass = iUwWertAusEingabeMass.Clone()
            copy.iExakteLaengeGlassprosse = iExakteLaengeGlassprosse.Clone()
            copy.iLuftVermassung = iLuftVermassung.Clone()
            ' Array.Copy over 74 elements; source and target have the same declared length, so the
            ' count from sAllgemeinFrei.Length fits.
            Array.Copy(sAllgemeinFrei, copy.sAllgemeinFrei, sAllgemeinFrei.Length)
            copy.sHolzProfGruppe = sHolzProfGruppe.Clone()
            copy.sHolzRahmensystem = sHolzRahmensystem.Clone()
            copy.sHolzFluegelsystem = sHolzFluegelsystem.Clone()
            copy.sHolzFluegelsystemFib = sHolzFluegelsystemFib.Clone()
            copy.sHolzVgTab = sHolzVgTab.Clone()
            copy.sHolzVgTabFib = sHolzVgTabFib.Clone()
            ' From here on the wood arrays are copied with Utility.Clone, each with the element
            ' type its declaration uses.
            Utility.Clone(Of Byte11)(sAussenprofil, copy.sAussenprofil)
            Utility.Clone(Of Byte11)(sNutFalz, copy.sNutFalz)
            Utility.Clone(Of Byte2)(iNutFalzLage, copy.iNutFalzLage)
            Utility.Clone(Of Byte2)(iNutFalzArt, copy.iNutFalzArt)
            Utility.Clone(Of Byte4)(eNutFalzMass1, copy.eNutFalzMass1)
            Utility.Clone(Of Byte4)(eNutFalzMass2, copy.eNutFalzMass2)
            Utility.Clone(Of Byte4)(eNutFalzMass3, copy.eNutFalzMass3)
            ' sNutFalzBem is a two-dimensional 4 by 4 array. Utility.Clone receives it together
            ' with copy's array of the same shape.
            Utility.Clone(Of Byte20)(sNutFalzBem, copy.sNutFalzBem)
            Utility.Clone(Of Byte11)(sHolzVariante, copy.sHolzVariante)
            Utility.Clone(Of Byte11)(sHolzEvSystem, copy.sHolzEvSystem)
            copy.sMaterialpreisliste = sMaterialpreisliste.Clone()
            copy.sHolzart = sHolzart.Clone()
            Utility.Clone(Of Byte3)(sHolzartDetail, copy.sHolzartDetail)
            Utility.Clone(Of Byte20)(sKantelAufbauDetail, copy.sKantelAufbauDetail)
            Utility.Clone(Of Byte20)(sAnstrich, copy.sAnstrich)
            Utility.Clone(Of Byte215)(sAnstrichText, copy.sAnstrichText)
            Utility.Clone(Of Byte100)(sAnstrichTextI, copy.sAnstrichTextI)
            Utility.Clone(Of Byte100)(sAnstrichTextA, copy.sAnstrichTextA)
            Utility.Clone(Of Byte20)(sPaletteI, copy.sPaletteI)
            Utility.Clone(Of Byte20)(sPaletteA, copy.sPaletteA)
            Utility.Clone(Of Byte15)(sHolzRaltonI, copy.sHolzRaltonI)
            Utility.Clone(Of Byte15)(sHolzRaltonA, copy.sHolzRaltonA)
            Utility.Clone(Of Byte2)(iHolzMawiHand, copy.iHolzMawiHand)
            Utility.Clone(Of Byte20)(sDetailAnstrich, copy.sDetailAnstrich)
            Utility.Clone(Of Byte20)(sDetailPalette, copy.sDetailPalette)
            Utility.Clone(Of Byte2)(iDetailBereich, copy.iDetailBereich)
            Utility.Clone(Of Byte2)(iDetailLage, copy.iDetailLage)
            Utility.Clone(Of Byte15)(sDetailRalton, copy.sDetailRalton)
            Utility.Clone(Of Byte2)(iDetailMawiHand, copy.iDetailMawiHand)
            Utility.Clone(Of Byte4S)(sAusfAlu, copy.sAusfAlu)
            Utility.Clone(Of Byte30)(sAusfAluText, copy.sAusfAluText)
            copy.sAusfDicht = sAusfDicht.Clone()
            copy.sAusfDichtText = sAusfDichtText.Clone()
            copy.sVersieg = sVersieg.Clone()
            Utility.Clone(Of Byte30)(sVersiegText, copy.sVersiegText)
            Utility.Clone(Of Byte3)(sHolzSprVar, copy.sHolzSprVar)
            Utility.Clone(Of Byte2)(iHolzWienerNr, copy.iHolzWienerNr)
            Utility.Clone(Of Byte2)(iHolzWienerFarbNr, copy.iHolzWienerFarbNr)
            copy.iHolzVermAufd = iHolzVermAufd.Clone()
            Utility.Clone(Of Byte2)(iHolzAufdLage, copy.iHolzAufdLage)
            Utility.Clone(Of Byte11)(sHolzAufdProf, copy.sHolzAufdProf)
            Utility.Clone(Of Byte4)(eHolzAufdBr, copy.eHolzAufdBr)
            Utility.Clone(Of Byte11)(sRegenschiene, copy.sRegenschiene)
            Utility.Clone(Of Byte11)(sKlinkschiene, copy.sKlinkschiene)
            Utility.Clone(Of Byte4)(eKlinkMass, copy.eKlinkMass)
            Utility.Clone(Of Byte11)(sAbdeckProf, copy.sAbdeckProf)
            Utility.Clone(Of Byte2)(iAbdeckFormel, copy.iAbdeckFormel)
            copy.iHolzFSsystem = iHolzFSsystem.Clone()
            copy.iKantelKalk = iKantelKalk.Clone()
            copy.iCbmKalk = iCbmKalk.Clone()
            copy.iHolzSprKombi = iHolzSprKombi.Clone()
            Utility.Clone(Of Byte4)(eAbzAbdeck, copy.eAbzAbdeck)
            copy.sKantelAufbau = sKantelAufbau.Clone()
            copy.iAbdeckSpr45 = iAbdeckSpr45.Clone()
            copy.iKopplungHolzaluWieHolz = iKopplungHolzaluWieHolz.Clone()
            Utility.Clone(Of Byte2)(iAbdeckKennung, copy.iAbdeckKennung)
            ' Array.Copy over the 133 Byte1 elements of sHolzFrei.
            Array.Copy(sHolzFrei, copy.sHolzFrei, sHolzFrei.Length)
            copy.sKunstProfGruppe = sKunstProfGruppe.Clone()
            copy.sKunstSerie = sKunstSerie.Clone()
            copy.sKunstRahmensystem = sKunstRahmensystem.Clone()
            copy.sKunstFluegelsystem = sKunstFluegelsystem.Clone()
            copy.sKunstFluegelsystemFib = sKunstFluegelsystemFib.Clone()
            copy.sKunstVerstVar = sKunstVerstVar.Clone()
            copy.sKunstVglVar = sKunstVglVar.Clone()
            copy.sKunstVgTab = sKunstVgTab.Clone()
            copy.sKunstVgTabFib = sKunstVgTabFib.Clone()
            copy.sDichtSys = sDichtSys.Clone()
            Utility.Clone(Of Byte20)(sKunstEvSystem, copy.sKunstEvSystem)
            Utility.Clone(Of Byte4S)(sAusf, copy.sAusf)
            Utility.Clone(Of Byte65)(sAusfText, copy.sAusfText)
            Utility.Clone(Of Byte25)(sAusfTextI, copy.sAusfTextI)
            Utility.Clone(Of Byte25)(sAusfTextA, copy.sAusfTextA)
            Utility.Clone(Of Byte15)(sRaltonInnen, copy.sRaltonInnen)
            Utility.Clone(Of Byte15)(sRaltonAussen, copy.sRaltonAussen)
            Utility.Clone(Of Byte25)(sPalGll, copy.sPalGll)
            Utility.Clone(Of Byte20)(sAttrGll, copy.sAttrGll)
            Utility.Clone(Of Byte15)(sRaltonGll, copy.sRaltonGll)
            Utility.Clone(Of Byte2)(iMawiHandGll, copy.iMawiHandGll)
            Utility.Clone(Of Byte25)(sPal1farbig, copy.sPal1farbig)
            Utility.Clone(Of Byte20)(sAttr1farbig, copy.sAttr1farbig)
            Utility.Clone(Of Byte15)(sRalton1farbig, copy.sRalton1farbig)
            Utility.Clone(Of Byte2)(iMawiHand1farbig, copy.iMawiHand1farbig)
            ' The three sVwAusf arrays are copied with their differing ranks: three, two and three
            ' dimensions.
            Utility.Clone(Of Byte4S)(sVwAusfBld, copy.sVwAusfBld)
            Utility.Clone(Of Byte4S)(sVwAusfFlg, copy.sVwAusfFlg)
            Utility.Clone(Of Byte4S)(sVwAusfSpr, copy.sVwAusfSpr)
            Utility.Clone(Of Byte3)(sKunstSprVar, copy.sKunstSprVar)
            Utility.Clone(Of Byte2)(iKunstWienerNr, copy.iKunstWienerNr)
            Utility.Clone(Of Byte2)(iKunstWienerFarbNr, copy.iKunstWienerFarbNr)
            copy.iKunstVermAufd = iKunstVermAufd.Clone()
            Utility.Clone(Of Byte2)(iKunstAufdLage, copy.iKunstAufdLage)
            Utility.Clone(Of Byte20)(sKunstAufdProf, copy.sKunstAufdProf)
            Utility.Clone(Of Byte4)(eKunstAufdBr, copy.eKunstAufdBr)
            Utility.Clone(Of Byte3)(sKunstAufdVerbLU, copy.sKunstAufdVerbLU)
            Utility.Clone(Of Byte3)(sKunstAufdVerbRO, copy.sKunstAufdVerbRO)
            copy.iKunstFSsystem = iKunstFSsystem.Clone()
            copy.iKgPreis = iKgPreis.Clone()
            copy.iKunstSprKombi = iKunstSprKombi.Clone()
            copy.eKgPreis = eKgPreis.Clone()
            Utility.Clone(Of Byte2)(iAusfMawiHand, copy.iAusfMawiHand)
            copy.iVerstKategorie = iVerstKategorie.Clone()
            Utility.Clone(Of Byte20)(sKunstPaletteI, copy.sKunstPaletteI)
            Utility.Clone(Of Byte20)(sKunstPaletteA, copy.sKunstPaletteA)
            Utility.Clone(Of Byte2)(iKunstPaletteHandI, copy.iKunstPaletteHandI)
            Utility.Clone(Of Byte2)(iKunstPaletteHandA, copy.iKunstPaletteHandA)
            copy.sWindlastKennung = sWindlastKennung.Clone()
            ' tKunstRollFarben copies eight UMGrdKunstFarbe into copy's array through
            ' Utility.Clone.
            Utility.Clone(Of UMGrdKunstFarbe)(tKunstRollFarben, copy.tKunstRollFarben)
            Utility.Clone(Of Byte4S)(sRollKunstDetailFarben, copy.sRollKunstDetailFarben)
            copy.iIPSChip = iIPSChip.Clone()
            ' Array.Copy over the 29 Byte1 elements of sKunstFrei.
            Array.Copy(sKunstFrei, copy.sKunstFrei, sKunstFrei.Length)
            copy.sRolladenhersteller = sRolladenhersteller.Clone()
            copy.sRolladensystem = sRolladensystem.Clone()
            copy.sRolladenansoben = sRolladenansoben.Clone()
            copy.sRolladenansunten = sRolladenansunten.Clone()
            copy.eFuehrungseitlich = eFuehrungseitlich.Clone()
            Utility.Clone(Of Byte4)(eRolladenmasse, copy.eRolladenmasse)
            copy.iRolladenvermassung = iRolladenvermassung.Clone()
            copy.iRolladenanNrOben = iRolladenanNrOben.Clone()
            copy.iRolladenanNrUnten = iRolladenanNrUnten.Clone()
            copy.sRolladenVersion = sRolladenVersion
            copy.sRollKastenSystem = sRollKastenSystem.Clone()
            copy.sRollKastenVorgabe = sRollKastenVorgabe.Clone()
            copy.sRollPanzerSystem = sRollPanzerSystem.Clone()
            copy.sRollBedienSystem = sRollBedienSystem.Clone()
            copy.sRollBedienSeite = sRollBedienSeite
            copy.sRollFuehrungsMatart = sRollFuehrungsMatart
            Utility.Clone(Of Byte4S)(sRollAusfuehrung, copy.sRollAusfuehrung)
            Utility.Clone(Of Byte25)(sRollAusfuehrText, copy.sRollAusfuehrText)
            copy.iRolladenStulpAufAchse = iRolladenStulpAufAchse.Clone()
            ' Array.Copy over the 58 Byte1 elements of sRolladenFrei1.
            Array.Copy(sRolladenFrei1, copy.sRolladenFrei1, sRolladenFrei1.Length)
            Utility.Clone(Of Byte2)(iBerEntw, copy.iBerEntw)
            Utility.Clone(Of Byte2)(iBerBem, copy.iBerBem)
            Utility.Clone(Of Byte2)(iBerBes, copy.iBerBes)
            Utility.Clone(Of Byte2)(iBerFlg, copy.iBerFlg)
            Utility.Clone(Of Byte2)(iBerBld, copy.iBerBld)
            Utility.Clone(Of Byte2)(iBerSpr, copy.iBerSpr)
            Utility.Clone(Of Byte2)(iBerGlas, copy.iBerGlas)
            Utility.Clone(Of Byte2)(iBerRoll, copy.iBerRoll)
            Utility.Clone(Of Byte2)(iBerFlgAlu, copy.iBerFlgAlu)
            Utility.Clone(Of Byte2)(iBerBldAlu, copy.iBerBldAlu)
            copy.sSystemJ = sSystemJ.Clone()
            copy.sSystemAusfJ = sSystemAusfJ.Clone()
            copy.sBedienArtJ = sBedienArtJ.Clone()
            copy.iBedienSeiteJ = iBedienSeiteJ.Clone()
            copy.sLamellenFarbe = sLamellenFarbe.Clone()
            copy.sSystemF = sSystemF.Clone()
            copy.sSystemAusfF = sSystemAusfF.Clone()
            copy.sBedienArtF = sBedienArtF.Clone()
            copy.iBedienSeiteF = iBedienSeiteF.Clone()
            copy.sSchienenFarbe = sSchienenFarbe.Clone()
            copy.sGewebeFarbe = sGewebeFarbe.Clone()
            copy.sRahmensystemVariante = sRahmensystemVariante.Clone()
            copy.sFluegelsystemVariante = sFluegelsystemVariante.Clone()
            copy.sFibsystemVariante = sFibsystemVariante.Clone()
            ' The AluPlus colour arrays are copied into copy's 134-element and 14-element arrays
            ' respectively.
            Utility.Clone(Of UMGrdAluPlusFarbe)(tAluPlusFarben, copy.tAluPlusFarben)
            Utility.Clone(Of UMGrdAluPlusFarbe)(tAluPlusRollFarben, copy.tAluPlusRollFarben)
            ' The counts are copied as separate scalars, next to the fixed 30-element arrays they
            ' belong to.
            copy.iAnzEigenschaften = iAnzEigenschaften.Clone()
            Utility.Clone(Of UMGrdAluPlusEigenschaft)(tAluPlusEigenschaften, copy.tAluPlusEigenschaften)
            copy.iAnzGewichte = iAnzGewichte.Clone()
            Utility.Clone(Of UMGrdAluPlusGewicht)(tAluPlusGewichte, copy.tAluPlusGewichte)
            Utility.Clone(Of Byte20)(sAluPlusBearbSysteme, copy.sAluPlusBearbSysteme)

            ' copy holds arrays of its own. Whether an element object inside them is shared with
            ' this instance depends on the copy call used for that member.
            Return copy
        End Function

        ''' <summary>
        ''' Adds up Utility.SizeOf for each serialized item, in the same sequence Serialize writes
        ''' them. Serialize uses the total to size its stream, so a member that is written there but
        ''' missing here makes the total smaller than the data written.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            ' Starting from 0 lets each following line carry its own '+ _' continuation. Array
            ' terms pass the whole array to Utility.SizeOf, for example all 93 Byte1 of
            ' sBeschlagFrei in one term.
            Return 0 + _
            Utility.SizeOf(Me.sVersion) + _
            Utility.SizeOf(m_sGrdSchema) + _
            Utility.SizeOf(m_sGrdVariante) + _
            Utility.SizeOf(m_sGrdVarianteU) + _
            Utility.SizeOf(m_sGrdVarianteRoll) + _
            Utility.SizeOf(m_sGrdVarianteJ) + _
            Utility.SizeOf(m_sGrdVarianteF) + _
            Utility.SizeOf(Me.tProdukt) + _
            Utility.SizeOf(Me.iVorgabeRandverbund) + _
            Utility.SizeOf(m_sVorgabeAbstHalterKey) + _
            Utility.SizeOf(m_sVorgabeAbstFarbeKey) + _
            Utility.SizeOf(m_sVorgabeSekDichtKey) + _
            Utility.SizeOf(m_sVorgabeDichtArtKey) + _
            Utility.SizeOf(Me.bVorgabeDruckAusgleich) + _
            Utility.SizeOf(Me.tSprosse) + _
            Utility.SizeOf(Me.sGlaspreisliste) + _
            Utility.SizeOf(Me.sStandardglas) + _
            Utility.SizeOf(Me.sSonderglas) + _
            Utility.SizeOf(Me.iRandVbNr) + _
            Utility.SizeOf(Me.iRandVbFarbNr) + _
            Utility.SizeOf(Me.iBezugVermUmriss) + _
            Utility.SizeOf(Me.eLichtzugabe) + _
            Utility.SizeOf(Me.iBezugVermPfRie) + _
            Utility.SizeOf(Me.iGlasbezughandel) + _
            Utility.SizeOf(Me.iModusPreisfindung) + _
            Utility.SizeOf(Me.sBeschlagsGruppe) + _
            Utility.SizeOf(Me.sGlasMappingliste) + _
            Utility.SizeOf(Me.sBeschlagFrei) + _
            Utility.SizeOf(Me.sDuebelsystem) + _
            Utility.SizeOf(Me.sDuebelsystemText) + _
            Utility.SizeOf(Me.sEntwsystem) + _
            Utility.SizeOf(Me.sEntwsystemText) + _
            Utility.SizeOf(Me.iFlgSystemAusTyp) + _
            Utility.SizeOf(Me.iPreistabellenzugriff) + _
            Utility.SizeOf(Me.iB10B13Lichtmass) + _
            Utility.SizeOf(Me.iOliveInSkizze) + _
            Utility.SizeOf(Me.iPrfZugriffMitAufd) + _
            Utility.SizeOf(Me.iLieferArt) + _
            Utility.SizeOf(Me.iUwWertAusEingabeMass) + _
            Utility.SizeOf(Me.iExakteLaengeGlassprosse) + _
            Utility.SizeOf(Me.iLuftVermassung) + _
            Utility.SizeOf(Me.sAllgemeinFrei) + _
            Utility.SizeOf(Me.sHolzProfGruppe) + _
            Utility.SizeOf(Me.sHolzRahmensystem) + _
            Utility.SizeOf(Me.sHolzFluegelsystem) + _
            Utility.SizeOf(Me.sHolzFluegelsystemFib) + _
            Utility.SizeOf(Me.sHolzVgTab) + _
            Utility.SizeOf(Me.sHolzVgTabFib) + _
            Utility.SizeOf(Me.sAussenprofil) + _
            Utility.SizeOf(Me.sNutFalz) + _
            Utility.SizeOf(Me.iNutFalzLage) + _
            Utility.SizeOf(Me.iNutFalzArt) + _
            Utility.SizeOf(Me.eNutFalzMass1) + _
            Utility.SizeOf(Me.eNutFalzMass2) + _
            Utility.SizeOf(Me.eNutFalzMass3) + _
            Utility.SizeOf(Me.sNutFalzBem) + _
            Utility.SizeOf(Me.sHolzVariante) + _
            Utility.SizeOf(Me.sHolzEvSystem) + _
            Utility.SizeOf(Me.sMaterialpreisliste) + _
            Utility.SizeOf(Me.sHolzart) + _
            Utility.SizeOf(Me.sHolzartDetail) + _
            Utility.SizeOf(Me.sKantelAufbauDetail) + _
            Utility.SizeOf(Me.sAnstrich) + _
            Utility.SizeOf(Me.sAnstrichText) + _
            Utility.SizeOf(Me.sAnstrichTextI) + _
            Utility.SizeOf(Me.sAnstrichTextA) + _
            Utility.SizeOf(Me.sPaletteI) + _
            Utility.SizeOf(Me.sPaletteA) + _
            Utility.SizeOf(m_sHolzRaltonI) + _
            Utility.SizeOf(m_sHolzRaltonA) + _
            Utility.SizeOf(m_iHolzMawiHand) + _
            Utility.SizeOf(Me.sDetailAnstrich) + _
            Utility.SizeOf(Me.sDetailPalette) + _
            Utility.SizeOf(Me.iDetailBereich) + _
            Utility.SizeOf(Me.iDetailLage) + _
            Utility.SizeOf(Me.sDetailRalton) + _
            Utility.SizeOf(Me.iDetailMawiHand) + _
            Utility.SizeOf(Me.sAusfAlu) + _
            Utility.SizeOf(Me.sAusfAluText) + _
            Utility.SizeOf(Me.sAusfDicht) + _
            Utility.SizeOf(Me.sAusfDichtText) + _
            Utility.SizeOf(Me.sVersieg) + _
            Utility.SizeOf(Me.sVersiegText) + _
            Utility.SizeOf(Me.sHolzSprVar) + _
            Utility.SizeOf(Me.iHolzWienerNr) + _
            Utility.SizeOf(Me.iHolzWienerFarbNr) + _
            Utility.SizeOf(Me.iHolzVermAufd) + _
            Utility.SizeOf(Me.iHolzAufdLage) + _
            Utility.SizeOf(Me.sHolzAufdProf) + _
            Utility.SizeOf(Me.eHolzAufdBr) + _
            Utility.SizeOf(Me.sRegenschiene) + _
            Utility.SizeOf(Me.sKlinkschiene) + _
            Utility.SizeOf(Me.eKlinkMass) + _
            Utility.SizeOf(Me.sAbdeckProf) + _
            Utility.SizeOf(Me.iAbdeckFormel) + _
            Utility.SizeOf(Me.iHolzFSsystem) + _
            Utility.SizeOf(Me.iKantelKalk) + _
            Utility.SizeOf(Me.iCbmKalk) + _
            Utility.SizeOf(Me.iHolzSprKombi) + _
            Utility.SizeOf(Me.eAbzAbdeck) + _
            Utility.SizeOf(Me.sKantelAufbau) + _
            Utility.SizeOf(Me.iAbdeckSpr45) + _
            Utility.SizeOf(Me.iKopplungHolzaluWieHolz) + _
            Utility.SizeOf(Me.iAbdeckKennung) + _
            Utility.SizeOf(Me.sHolzFrei) + _
            Utility.SizeOf(Me.sKunstProfGruppe) + _
            Utility.SizeOf(Me.sKunstSerie) + _
            Utility.SizeOf(Me.sKunstRahmensystem) + _
            Utility.SizeOf(Me.sKunstFluegelsystem) + _
            Utility.SizeOf(Me.sKunstFluegelsystemFib) + _
            Utility.SizeOf(Me.sKunstVerstVar) + _
            Utility.SizeOf(Me.sKunstVglVar) + _
            Utility.SizeOf(Me.sKunstVgTab) + _
            Utility.SizeOf(Me.sKunstVgTabFib) + _
            Utility.SizeOf(Me.sDichtSys) + _
            Utility.SizeOf(Me.sKunstEvSystem) + _
            Utility.SizeOf(Me.sAusf) + _
            Utility.SizeOf(Me.sAusfText) + _
            Utility.SizeOf(Me.sAusfTextI) + _
            Utility.SizeOf(Me.sAusfTextA) + _
            Utility.SizeOf(Me.sRaltonInnen) + _
            Utility.SizeOf(Me.sRaltonAussen) + _
            Utility.SizeOf(Me.sPalGll) + _
            Utility.SizeOf(Me.sAttrGll) + _
            Utility.SizeOf(Me.sRaltonGll) + _
            Utility.SizeOf(Me.iMawiHandGll) + _
            Utility.SizeOf(Me.sPal1farbig) + _
            Utility.SizeOf(Me.sAttr1farbig) + _
            Utility.SizeOf(Me.sRalton1farbig) + _
            Utility.SizeOf(Me.iMawiHand1farbig) + _
            Utility.SizeOf(Me.sVwAusfBld) + _
            Utility.SizeOf(Me.sVwAusfFlg) + _
            Utility.SizeOf(Me.sVwAusfSpr) + _
            Utility.SizeOf(Me.sKunstSprVar) + _
            Utility.SizeOf(Me.iKunstWienerNr) + _
            Utility.SizeOf(Me.iKunstWienerFarbNr) + _
            Utility.SizeOf(Me.iKunstVermAufd) + _
            Utility.SizeOf(Me.iKunstAufdLage) + _
            Utility.SizeOf(Me.sKunstAufdProf) + _
            Utility.SizeOf(Me.eKunstAufdBr) + _
            Utility.SizeOf(Me.sKunstAufdVerbLU) + _
            Utility.SizeOf(Me.sKunstAufdVerbRO) + _
            Utility.SizeOf(Me.iKunstFSsystem) + _
            Utility.SizeOf(Me.iKgPreis) + _
            Utility.SizeOf(Me.iKunstSprKombi) + _
            Utility.SizeOf(Me.eKgPreis) + _
            Utility.SizeOf(Me.iAusfMawiHand) + _
            Utility.SizeOf(Me.iVerstKategorie) + _
            Utility.SizeOf(Me.sKunstPaletteI) + _
            Utility.SizeOf(Me.sKunstPaletteA) + _
            Utility.SizeOf(Me.iKunstPaletteHandI) + _
            Utility.SizeOf(Me.iKunstPaletteHandA) + _
            Utility.SizeOf(Me.sWindlastKennung) + _
            Utility.SizeOf(Me.tKunstRollFarben) + _
            Utility.SizeOf(Me.sRollKunstDetailFarben) + _
            Utility.SizeOf(Me.iIPSChip) + _
            Utility.SizeOf(Me.sKunstFrei) + _
            Utility.SizeOf(Me.sRolladenhersteller) + _
            Utility.SizeOf(Me.sRolladensystem) + _
            Utility.SizeOf(Me.sRolladenansoben) + _
            Utility.SizeOf(Me.sRolladenansunten) + _
            Utility.SizeOf(Me.eFuehrungseitlich) + _
            Utility.SizeOf(Me.eRolladenmasse) + _
            Utility.SizeOf(Me.iRolladenvermassung) + _
            Utility.SizeOf(Me.iRolladenanNrOben) + _
            Utility.SizeOf(Me.iRolladenanNrUnten) + _
            Utility.SizeOf(Me.sRolladenVersion) + _
            Utility.SizeOf(Me.sRollKastenSystem) + _
            Utility.SizeOf(Me.sRollKastenVorgabe) + _
            Utility.SizeOf(Me.sRollPanzerSystem) + _
            Utility.SizeOf(Me.sRollBedienSystem) + _
            Utility.SizeOf(Me.sRollBedienSeite) + _
            Utility.SizeOf(Me.sRollFuehrungsMatart) + _
            Utility.SizeOf(Me.sRollAusfuehrung) + _
            Utility.SizeOf(Me.sRollAusfuehrText) + _
            Utility.SizeOf(Me.iRolladenStulpAufAchse) + _
            Utility.SizeOf(Me.sRolladenFrei1) + _
            Utility.SizeOf(Me.iBerEntw) + _
            Utility.SizeOf(Me.iBerBem) + _
            Utility.SizeOf(Me.iBerBes) + _
            Utility.SizeOf(Me.iBerFlg) + _
            Utility.SizeOf(Me.iBerBld) + _
            Utility.SizeOf(Me.iBerSpr) + _
            Utility.SizeOf(Me.iBerGlas) + _
            Utility.SizeOf(Me.iBerRoll) + _
            Utility.SizeOf(Me.iBerFlgAlu) + _
            Utility.SizeOf(Me.iBerBldAlu) + _
            Utility.SizeOf(Me.sSystemJ) + _
            Utility.SizeOf(Me.sSystemAusfJ) + _
            Utility.SizeOf(Me.sBedienArtJ) + _
            Utility.SizeOf(Me.iBedienSeiteJ) + _
            Utility.SizeOf(Me.sLamellenFarbe) + _
            Utility.SizeOf(Me.sSystemF) + _
            Utility.SizeOf(Me.sSystemAusfF) + _
            Utility.SizeOf(Me.sBedienArtF) + _
            Utility.SizeOf(Me.iBedienSeiteF) + _
            Utility.SizeOf(Me.sSchienenFarbe) + _
            Utility.SizeOf(Me.sGewebeFarbe) + _
            Utility.SizeOf(Me.sRahmensystemVariante) + _
            Utility.SizeOf(Me.sFluegelsystemVariante) + _
            Utility.SizeOf(Me.sFibsystemVariante) + _
            Utility.SizeOf(Me.tAluPlusFarben) + _
            Utility.SizeOf(Me.tAluPlusRollFarben) + _
            Utility.SizeOf(Me.iAnzEigenschaften) + _
            Utility.SizeOf(Me.tAluPlusEigenschaften) + _
            Utility.SizeOf(Me.iAnzGewichte) + _
            Utility.SizeOf(Me.tAluPlusGewichte) + _
            Utility.SizeOf(Me.sAluPlusBearbSysteme)
        End Function

        ''' <summary>
        ''' Produces the byte image that Deserialize reads back. Each item is converted by
        ''' Utility.Serialize and appended with WriteBytes in the fixed sequence. Reordering these
        ''' lines without the same change in Deserialize and SizeOf makes older and newer images
        ''' unreadable to each other.
        ''' </summary>
        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            ' The stream is created with the total from SizeOf before the first write.
            Dim stream As New Telbetra.Framework.IO.ArchiveStream(Me.SizeOf())
            ' result stays Nothing until every write has succeeded and ToArray has run.
            Dim result As Byte() = Nothing

            Try
                ' sVersion goes first; Deserialize expects it at the start of the array.
                stream.WriteBytes(Utility.Serialize(sVersion))
                ' The Grunddaten keys are written through their m_ fields, just as SizeOf and
                ' Deserialize name them.
                stream.WriteBytes(Utility.Serialize(m_sGrdSchema))
                stream.WriteBytes(Utility.Serialize(m_sGrdVariante))
                stream.WriteBytes(Utility.Serialize(m_sGrdVarianteU))
                stream.WriteBytes(Utility.Serialize(m_sGrdVarianteRoll))
                stream.WriteBytes(Utility.Serialize(m_sGrdVarianteJ))
                stream.WriteBytes(Utility.Serialize(m_sGrdVarianteF))
                ' tProdukt is handed over as the whole three-element array in one call.
                stream.WriteBytes(Utility.Serialize(tProdukt))
                stream.WriteBytes(Utility.Serialize(iVorgabeRandverbund))
                stream.WriteBytes(Utility.Serialize(m_sVorgabeAbstHalterKey))
                stream.WriteBytes(Utility.Serialize(m_sVorgabeAbstFarbeKey))
                stream.WriteBytes(Utility.Serialize(m_sVorgabeSekDichtKey))
                stream.WriteBytes(Utility.Serialize(m_sVorgabeDichtArtKey))
                stream.WriteBytes(Utility.Serialize(bVorgabeDruckAusgleich))
                stream.WriteBytes(Utility.Serialize(tSprosse))
                stream.WriteBytes(Utility.Serialize(sGlaspreisliste))
                stream.WriteBytes(Utility.Serialize(sStandardglas))
                stream.WriteBytes(Utility.Serialize(sSonderglas))
                stream.WriteBytes(Utility.Serialize(iRandVbNr))
                stream.WriteBytes(Utility.Serialize(iRandVbFarbNr))
                stream.WriteBytes(Utility.Serialize(iBezugVermUmriss))
                stream.WriteBytes(Utility.Serialize(eLichtzugabe))
                stream.WriteBytes(Utility.Serialize(iBezugVermPfRie))
                stream.WriteBytes(Utility.Serialize(iGlasbezughandel))
                stream.WriteBytes(Utility.Serialize(iModusPreisfindung))
                stream.WriteBytes(Utility.Serialize(sBeschlagsGruppe))
                stream.WriteBytes(Utility.Serialize(sGlasMappingliste))
                ' The reserved Byte1 blocks are written in full, so the offsets of later fields do
                ' not depend on their contents.
                stream.WriteBytes(Utility.Serialize(sBeschlagFrei))
                stream.WriteBytes(Utility.Serialize(sDuebelsystem))
                stream.WriteBytes(Utility.Serialize(sDuebelsystemText))
                stream.WriteBytes(Utility.Serialize(sEntwsystem))
                stream.WriteBytes(Utility.Serialize(sEntwsystemText))
                stream.WriteBytes(Utility.Serialize(iFlgSystemAusTyp))
                stream.WriteBytes(Utility.Serialize(iPreistabellenzugriff))
                stream.WriteBytes(Utility.Serialize(iB10B13Lichtmass))
                stream.WriteBytes(Utility.Serialize(iOliveInSkizze))
                stream.WriteBytes(Utility.Serialize(iPrfZugriffMitAufd))
                stream.WriteBytes(Utility.Serialize(iLieferArt))
                stream.WriteBytes(Utility.Serialize(iUwWertAusEingabeMass))
                stream.WriteBytes(Utility.Serialize(iExakteLaengeGlassprosse))
                stream.WriteBytes(Utility.Serialize(iLuftVermassung))
                stream.WriteBytes(Utility.Serialize(sAllgemeinFrei))
                stream.WriteBytes(Utility.Serialize(sHolzProfGruppe))
                stream.WriteBytes(Utility.Serialize(sHolzRahmensystem))
                stream.WriteBytes(Utility.Serialize(sHolzFluegelsystem))
                stream.WriteBytes(Utility.Serialize(sHolzFluegelsystemFib))
                stream.WriteBytes(Utility.Serialize(sHolzVgTab))
                stream.WriteBytes(Utility.Serialize(sHolzVgTabFib))
                stream.WriteBytes(Utility.Serialize(sAussenprofil))
                stream.WriteBytes(Utility.Serialize(sNutFalz))
                stream.WriteBytes(Utility.Serialize(iNutFalzLage))
                stream.WriteBytes(Utility.Serialize(iNutFalzArt))
                stream.WriteBytes(Utility.Serialize(eNutFalzMass1))
                stream.WriteBytes(Utility.Serialize(eNutFalzMass2))
                stream.WriteBytes(Utility.Serialize(eNutFalzMass3))
                stream.WriteBytes(Utility.Serialize(sNutFalzBem))
                stream.WriteBytes(Utility.Serialize(sHolzVariante))
                stream.WriteBytes(Utility.Serialize(sHolzEvSystem))
                stream.WriteBytes(Utility.Serialize(sMaterialpreisliste))
                stream.WriteBytes(Utility.Serialize(sHolzart))
                stream.WriteBytes(Utility.Serialize(sHolzartDetail))
                stream.WriteBytes(Utility.Serialize(sKantelAufbauDetail))
                stream.WriteBytes(Utility.Serialize(sAnstrich))
                stream.WriteBytes(Utility.Serialize(sAnstrichText))
                stream.WriteBytes(Utility.Serialize(sAnstrichTextI))
                stream.WriteBytes(Utility.Serialize(sAnstrichTextA))
                stream.WriteBytes(Utility.Serialize(sPaletteI))
                stream.WriteBytes(Utility.Serialize(sPaletteA))
                ' The wood RAL tone and Mawi arrays are written through their properties here,
                ' while Deserialize and SizeOf use the m_ fields; the storage is the same.
                stream.WriteBytes(Utility.Serialize(sHolzRaltonI))
                stream.WriteBytes(Utility.Serialize(sHolzRaltonA))
                stream.WriteBytes(Utility.Serialize(iHolzMawiHand))
                stream.WriteBytes(Utility.Serialize(sDetailAnstrich))
                stream.WriteBytes(Utility.Serialize(sDetailPalette))
                stream.WriteBytes(Utility.Serialize(iDetailBereich))
                stream.WriteBytes(Utility.Serialize(iDetailLage))
                stream.WriteBytes(Utility.Serialize(sDetailRalton))
                stream.WriteBytes(Utility.Serialize(iDetailMawiHand))
                stream.WriteBytes(Utility.Serialize(sAusfAlu))
                stream.WriteBytes(Utility.Serialize(sAusfAluText))
                stream.WriteBytes(Utility.Serialize(sAusfDicht))
                stream.WriteBytes(Utility.Serialize(sAusfDichtText))
                stream.WriteBytes(Utility.Serialize(sVersieg))
                stream.WriteBytes(Utility.Serialize(sVersiegText))
                stream.WriteBytes(Utility.Serialize(sHolzSprVar))
                stream.WriteBytes(Utility.Serialize(iHolzWienerNr))
                stream.WriteBytes(Utility.Serialize(iHolzWienerFarbNr))
                stream.WriteBytes(Utility.Serialize(iHolzVermAufd))
                stream.WriteBytes(Utility.Serialize(iHolzAufdLage))
                stream.WriteBytes(Utility.Serialize(sHolzAufdProf))
                stream.WriteBytes(Utility.Serialize(eHolzAufdBr))
                stream.WriteBytes(Utility.Serialize(sRegenschiene))
                stream.WriteBytes(Utility.Serialize(sKlinkschiene))
                stream.WriteBytes(Utility.Serialize(eKlinkMass))
                stream.WriteBytes(Utility.Serialize(sAbdeckProf))
                stream.WriteBytes(Utility.Serialize(iAbdeckFormel))
                stream.WriteBytes(Utility.Serialize(iHolzFSsystem))
                stream.WriteBytes(Utility.Serialize(iKantelKalk))
                stream.WriteBytes(Utility.Serialize(iCbmKalk))
                stream.WriteBytes(Utility.Serialize(iHolzSprKombi))
                stream.WriteBytes(Utility.Serialize(eAbzAbdeck))
                stream.WriteBytes(Utility.Serialize(sKantelAufbau))
                stream.WriteBytes(Utility.Serialize(iAbdeckSpr45))
                stream.WriteBytes(Utility.Serialize(iKopplungHolzaluWieHolz))
                stream.WriteBytes(Utility.Serialize(iAbdeckKennung))
                stream.WriteBytes(Utility.Serialize(sHolzFrei))
                stream.WriteBytes(Utility.Serialize(sKunstProfGruppe))
                stream.WriteBytes(Utility.Serialize(sKunstSerie))
                stream.WriteBytes(Utility.Serialize(sKunstRahmensystem))
                stream.WriteBytes(Utility.Serialize(sKunstFluegelsystem))
                stream.WriteBytes(Utility.Serialize(sKunstFluegelsystemFib))
                stream.WriteBytes(Utility.Serialize(sKunstVerstVar))
                stream.WriteBytes(Utility.Serialize(sKunstVglVar))
                stream.WriteBytes(Utility.Serialize(sKunstVgTab))
                stream.WriteBytes(Utility.Serialize(sKunstVgTabFib))
                stream.WriteBytes(Utility.Serialize(sDichtSys))
                stream.WriteBytes(Utility.Serialize(sKunstEvSystem))
                stream.WriteBytes(Utility.Serialize(sAusf))
                stream.WriteBytes(Utility.Serialize(sAusfText))
                stream.WriteBytes(Utility.Serialize(sAusfTextI))
                stream.WriteBytes(Utility.Serialize(sAusfTextA))
                stream.WriteBytes(Utility.Serialize(sRaltonInnen))
                stream.WriteBytes(Utility.Serialize(sRaltonAussen))
                stream.WriteBytes(Utility.Serialize(sPalGll))
                stream.WriteBytes(Utility.Serialize(sAttrGll))
                stream.WriteBytes(Utility.Serialize(sRaltonGll))
                stream.WriteBytes(Utility.Serialize(iMawiHandGll))
                stream.WriteBytes(Utility.Serialize(sPal1farbig))
                stream.WriteBytes(Utility.Serialize(sAttr1farbig))
                stream.WriteBytes(Utility.Serialize(sRalton1farbig))
                stream.WriteBytes(Utility.Serialize(iMawiHand1farbig))
                ' Multi-dimensional arrays such as sVwAusfBld are passed to Utility.Serialize
                ' unchanged, in the same position Deserialize reads them from.
                stream.WriteBytes(Utility.Serialize(sVwAusfBld))
                stream.WriteBytes(Utility.Serialize(sVwAusfFlg))
                stream.WriteBytes(Utility.Serialize(sVwAusfSpr))
                stream.WriteBytes(Utility.Serialize(sKunstSprVar))
                stream.WriteBytes(Utility.Serialize(iKunstWienerNr))
                stream.WriteBytes(Utility.Serialize(iKunstWienerFarbNr))
                stream.WriteBytes(Utility.Serialize(iKunstVermAufd))
                stream.WriteBytes(Utility.Serialize(iKunstAufdLage))
                stream.WriteBytes(Utility.Serialize(sKunstAufdProf))
                stream.WriteBytes(Utility.Serialize(eKunstAufdBr))
                stream.WriteBytes(Utility.Serialize(sKunstAufdVerbLU))
                stream.WriteBytes(Utility.Serialize(sKunstAufdVerbRO))
                stream.WriteBytes(Utility.Serialize(iKunstFSsystem))
                stream.WriteBytes(Utility.Serialize(iKgPreis))
                stream.WriteBytes(Utility.Serialize(iKunstSprKombi))
                stream.WriteBytes(Utility.Serialize(eKgPreis))
                stream.WriteBytes(Utility.Serialize(iAusfMawiHand))
                stream.WriteBytes(Utility.Serialize(iVerstKategorie))
                stream.WriteBytes(Utility.Serialize(sKunstPaletteI))
                stream.WriteBytes(Utility.Serialize(sKunstPaletteA))
                stream.WriteBytes(Utility.Serialize(iKunstPaletteHandI))
                stream.WriteBytes(Utility.Serialize(iKunstPaletteHandA))
                stream.WriteBytes(Utility.Serialize(sWindlastKennung))
                stream.WriteBytes(Utility.Serialize(tKunstRollFarben))
                stream.WriteBytes(Utility.Serialize(sRollKunstDetailFarben))
                stream.WriteBytes(Utility.Serialize(iIPSChip))
                stream.WriteBytes(Utility.Serialize(sKunstFrei))
                stream.WriteBytes(Utility.Serialize(sRolladenhersteller))
                stream.WriteBytes(Utility.Serialize(sRolladensystem))
                stream.WriteBytes(Utility.Serialize(sRolladenansoben))
                stream.WriteBytes(Utility.Serialize(sRolladenansunten))
                stream.WriteBytes(Utility.Serialize(eFuehrungseitlich))
                stream.WriteBytes(Utility.Serialize(eRolladenmasse))
                stream.WriteBytes(Utility.Serialize(iRolladenvermassung))
                stream.WriteBytes(Utility.Serialize(iRolladenanNrOben))
                stream.WriteBytes(Utility.Serialize(iRolladenanNrUnten))
                stream.WriteBytes(Utility.Serialize(sRolladenVersion))
                stream.WriteBytes(Utility.Serialize(sRollKastenSystem))
                stream.WriteBytes(Utility.Serialize(sRollKastenVorgabe))
                stream.WriteBytes(Utility.Serialize(sRollPanzerSystem))
                stream.WriteBytes(Utility.Serialize(sRollBedienSystem))
                stream.WriteBytes(Utility.Serialize(sRollBedienSeite))
                stream.WriteBytes(Utility.Serialize(sRollFuehrungsMatart))
                stream.WriteBytes(Utility.Serialize(sRollAusfuehrung))
                stream.WriteBytes(Utility.Serialize(sRollAusfuehrText))
                stream.WriteBytes(Utility.Serialize(iRolladenStulpAufAchse))
                stream.WriteBytes(Utility.Serialize(sRolladenFrei1))
                stream.WriteBytes(Utility.Serialize(iBerEntw))
                stream.WriteBytes(Utility.Serialize(iBerBem))
                stream.WriteBytes(Utility.Serialize(iBerBes))
                stream.WriteBytes(Utility.Serialize(iBerFlg))
                stream.WriteBytes(Utility.Serialize(iBerBld))
                stream.WriteBytes(Utility.Serialize(iBerSpr))
                stream.WriteBytes(Utility.Serialize(iBerGlas))
                stream.WriteBytes(Utility.Serialize(iBerRoll))
                stream.WriteBytes(Utility.Serialize(iBerFlgAlu))
                stream.WriteBytes(Utility.Serialize(iBerBldAlu))
                stream.WriteBytes(Utility.Serialize(sSystemJ))
                stream.WriteBytes(Utility.Serialize(sSystemAusfJ))
                stream.WriteBytes(Utility.Serialize(sBedienArtJ))
                stream.WriteBytes(Utility.Serialize(iBedienSeiteJ))
                stream.WriteBytes(Utility.Serialize(sLamellenFarbe))
                stream.WriteBytes(Utility.Serialize(sSystemF))
                stream.WriteBytes(Utility.Serialize(sSystemAusfF))
                stream.WriteBytes(Utility.Serialize(sBedienArtF))
                stream.WriteBytes(Utility.Serialize(iBedienSeiteF))
                stream.WriteBytes(Utility.Serialize(sSchienenFarbe))
                stream.WriteBytes(Utility.Serialize(sGewebeFarbe))
                stream.WriteBytes(Utility.Serialize(sRahmensystemVariante))
                stream.WriteBytes(Utility.Serialize(sFluegelsystemVariante))
                stream.WriteBytes(Utility.Serialize(sFibsystemVariante))
                stream.WriteBytes(Utility.Serialize(tAluPlusFarben))
                stream.WriteBytes(Utility.Serialize(tAluPlusRollFarben))
                ' The stored counts are written before their arrays but do not limit how many
                ' elements follow; all 30 are written each time.
                stream.WriteBytes(Utility.Serialize(iAnzEigenschaften))
                stream.WriteBytes(Utility.Serialize(tAluPlusEigenschaften))
                stream.WriteBytes(Utility.Serialize(iAnzGewichte))
                stream.WriteBytes(Utility.Serialize(tAluPlusGewichte))
                ' Last write; its end is the end of the record.
                stream.WriteBytes(Utility.Serialize(sAluPlusBearbSysteme))

                ' ToArray is taken inside Try, before Flush and Close, so the bytes are copied out
                ' while the stream is still open.
                result = stream.ToArray
            Finally
                ' Flush and Close run even when a write throws.
                stream.Flush()
                stream.Close()
            End Try

            ' This line is reached only when no write threw; an exception from the Try block
            ' propagates after Finally has run.
            Return result
        End Function

#End Region


#Region " 1 Version "

        ''' <summary>
        ''' Größe des UBS-Bestandteiles
        ''' </summary>
        ''' <value>Größe des UBS-Bestandteiles</value>
        ''' <returns>Größe des UBS-Bestandteiles</returns>
        Public Property sVersion() As Byte5
            Get
                ' The getter returns the stored instance itself, so changes the caller makes to it
                ' show up in this object and in the next Serialize.
                Return Me.m_sVersion
            End Get
            Set(ByVal value As Byte5)
                ' Refusing Nothing keeps sVersion.Clone() in Clone and the Utility calls in SizeOf
                ' and Serialize from receiving Nothing.
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                ' The caller's instance is stored, not copied, so later changes the caller makes
                ' to it affect this object.
                Me.m_sVersion = value
            End Set
        End Property
        ''' <summary>
        ''' Created by its field initializer, so every new instance has a Byte5 here before any
        ''' setter runs, whichever constructor is used.
        ''' </summary>
        Private m_sVersion As New Byte5

#End Region


#Region " 2 Grunddaten-Schlüssel "

        ''' <summary>
        ''' Grunddatensatz relevant für 
        ''' Positionen im UMeinstieg
        ''' 
        ''' Schlüssel der Grunddaten für das gesamte System
        ''' </summary>
        ''' <value>Schlüssel der Grunddaten</value>
        ''' <returns>Schlüssel der Grunddaten</returns>
        Public Property sGrdSchema() As Byte20
            Get
                ' Returns the live Byte20. Deserialize writes this field directly, bypassing the
                ' setter.
                Return Me.m_sGrdSchema
            End Get
            Set(ByVal value As Byte20)
                ' Same null rule as the other scalar keys; a Nothing here would reach
                ' Utility.Serialize and Clone unchecked.
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_sGrdSchema = value
            End Set
        End Property
        ''' <summary>
        ''' Serialized right after sVersion and before the five other Grunddaten keys.
        ''' </summary>
        Private m_sGrdSchema As New Byte20


        ''' <summary>
        ''' Grunddatenschlüssel Variante
        ''' vom Grunddatensatz relevant für Positionen
        ''' 
        ''' welche Grunddatenvariante soll verwendet werden ?
        ''' (die Grunddatenvariante verweist dann auf die jeweils gültige Hercules Version.
        ''' </summary>
        ''' <value>Schlüssel der Grunddatenvariante</value>
        ''' <returns>Schlüssel der Grunddatenvariante</returns>
        Public Property sGrdVariante() As Byte20
            Get
                Return Me.m_sGrdVariante
            End Get
            Set(ByVal value As Byte20)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_sGrdVariante = value
            End Set
        End Property
        ''' <summary>
        ''' Second of the six Byte20 keys in this region, stored in the same way as sGrdSchema.
        ''' </summary>
        Private m_sGrdVariante As New Byte20


        ''' <summary>
        ''' Grunddatenvariantenschlüssel Unterlagen
        ''' </summary>
        ''' <value>Grunddatenvariantenschlüssel</value>
        ''' <returns>Grunddatenvariantenschlüssel</returns>
        Public Property sGrdVarianteU() As Byte20
            Get
                Return Me.m_sGrdVarianteU
            End Get
            Set(ByVal value As Byte20)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_sGrdVarianteU = value
            End Set
        End Property
        ''' <summary>
        ''' Third Byte20 key. Like its neighbours, it is read and written through this field by
        ''' Deserialize, SizeOf and Serialize.
        ''' </summary>
        Private m_sGrdVarianteU As New Byte20


        ''' <summary>
        '''  Icat Grunddatenvariante Rollladen
        ''' </summary>
        ''' <value>Grunddatenvariante Rollladen</value>
        ''' <returns>Grunddatenvariante Rollladen</returns>
        Public Property sGrdVarianteRoll() As Byte20
            Get
                Return Me.m_sGrdVarianteRoll
            End Get
            Set(ByVal value As Byte20)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_sGrdVarianteRoll = value
            End Set
        End Property
        ''' <summary>
        ''' Fourth Byte20 key, for the roller shutter variant.
        ''' </summary>
        Private m_sGrdVarianteRoll As New Byte20

        ''' <summary>
        ''' Icat Grunddatenvarianten Jalousien
        ''' </summary>
        ''' <value>Grunddatenvariante Jalousien</value>
        ''' <returns>Grunddatenvariante Jalousien</returns>
        Public Property sGrdVarianteJ() As Byte20
            Get
                Return Me.m_sGrdVarianteJ
            End Get
            Set(ByVal value As Byte20)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_sGrdVarianteJ = value
            End Set
        End Property
        ''' <summary>
        ''' Fifth Byte20 key, for the Jalousie variant.
        ''' </summary>
        Private m_sGrdVarianteJ As New Byte20


        ''' <summary>
        ''' Icat Grunddatenvarianten Fliegengitter
        ''' </summary>
        ''' <value>Grunddatenvariante Fliegengitter</value>
        ''' <returns>Grunddatenvariante Fliegengitter</returns>
        Public Property sGrdVarianteF() As Byte20
            Get
                Return Me.m_sGrdVarianteF
            End Get
            Set(ByVal value As Byte20)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_sGrdVarianteF = value
            End Set
        End Property
        ''' <summary>
        ''' sGrdVarianteF closes the key group; the next item in the stream is the tProdukt array.
        ''' </summary>
        Private m_sGrdVarianteF As New Byte20

#End Region


#Region " 3 Stammdatenschlüssel einer Produktkategorie "

        ''' <summary>
        ''' Max. 3 Produktkategorien zulässig
        ''' 
        ''' Produktkategorienstruktur
        ''' </summary>
        ''' <value>Produktkategorie des Produktes</value>
        ''' <returns>Produktkategorie des Produktes</returns>
        Public Property tProdukt() As UMGrdProdukt()
            Get
                ' Returns the live three-element array. Writing an element through the returned
                ' array changes this object without passing the setter.
                Return Me.m_tProdukt
            End Get
            Set(ByVal value As UMGrdProdukt())
                ' A null array is refused before its Length is read, which would otherwise raise a
                ' NullReferenceException.
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                ' Length is compared with the fixed array, so only a three-element array is
                ' accepted. An array of two or four elements raises ArgumentOutOfRangeException.
                If Me.m_tProdukt.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                ' The elements are copied into the existing array rather than replacing it.
                ' References handed out earlier by the getter therefore stay valid and see the new
                ' elements, and the element objects themselves are shared with value.
                Array.Copy(value, Me.m_tProdukt, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' Upper bound 2 gives three elements. The declaration leaves each element Nothing, and the
        ''' parameterless constructor passes the array to Utility.Initialize.
        ''' </summary>
        Private m_tProdukt(2) As UMGrdProdukt

#End Region


#Region " 4 Vorgaben mit einfachem Schlüssel "

        ''' <summary>
        ''' 
        ''' Systemrelevante Maße und Positionsdatenvorgaben addieren / subtrahieren
        ''' 2-fach 1 0-stellig
        ''' Datenquelle :Dos gdt.gd5 EG VorgabeRandverbund
        ''' icat:
        ''' Schlüssel               sVOB_Code
        ''' Normaltext              sVOB_Text
        ''' Feinsteuerung1          memoVOB_FS1
        ''' Feinsteuerung2          memoVOB_FS2
        ''' Feinsteuerung1 Html         sVOB_FS1_Html
        ''' icat ID                 iVOB_ID
        ''' </summary>
        ''' <value>Vorgabe Randverbund</value>
        ''' <returns>Vorgabe Randverbund</returns>
        Public Property iVorgabeRandverbund() As Byte2
            Get
                ' Returns the live Byte2; no check on the value range is made on the way in or
                ' out.
                Return Me.m_iVorgabeRandverbund
            End Get
            Set(ByVal value As Byte2)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_iVorgabeRandverbund = value
            End Set
        End Property
        ''' <summary>
        ''' Byte2 value serialized directly after tProdukt.
        ''' </summary>
        Private m_iVorgabeRandverbund As New Byte2


        ''' <summary>
        ''' 
        ''' SNP Abstandshalterkennung
        ''' 
        ''' Verweis auf GrdVing_Abstandshalterfarbe
        ''' </summary>
        ''' <value>Abstandshalter Key</value>
        ''' <returns>Abstandshalter Key</returns>
        Public Property sVorgabeAbstHalterKey() As Byte20
            Get
                Return Me.m_sVorgabeAbstHalterKey
            End Get
            Set(ByVal value As Byte20)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_sVorgabeAbstHalterKey = value
            End Set
        End Property
        ''' <summary>
        ''' Byte20 key read and written through this m_ field in Deserialize, SizeOf and Serialize;
        ''' Clone goes through the property.
        ''' </summary>
        Private m_sVorgabeAbstHalterKey As New Byte20


        ''' <summary>
        ''' 
        ''' SNP Abstandshalterfarbe
        ''' 
        ''' Verweis auf GrdAbsta_Flg_Farbe
        ''' </summary>
        ''' <value>Abstandshalterfarbe</value>
        ''' <returns>Abstandshalterfarbe</returns>
        Public Property sVorgabeAbstFarbeKey() As Byte20
            Get
                Return Me.m_sVorgabeAbstFarbeKey
            End Get
            Set(ByVal value As Byte20)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_sVorgabeAbstFarbeKey = value
            End Set
        End Property
        ''' <summary>
        ''' Stored like the Abstandshalter key above it and serialized directly after it.
        ''' </summary>
        Private m_sVorgabeAbstFarbeKey As New Byte20


        ''' <summary>
        ''' 
        ''' SNP Sekundärdichtung
        ''' 
        ''' Verweis auf GrdVing_Sekundaerdichtung
        ''' </summary>
        ''' <value>Sekundärdichtung</value>
        ''' <returns>Sekundärdichtung</returns>
        Public Property sVorgabeSekDichtKey() As Byte20
            Get
                Return Me.m_sVorgabeSekDichtKey
            End Get
            Set(ByVal value As Byte20)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_sVorgabeSekDichtKey = value
            End Set
        End Property
        ''' <summary>
        ''' Third of the four Byte20 Vorgabe keys.
        ''' </summary>
        Private m_sVorgabeSekDichtKey As New Byte20

        ''' <summary>
        ''' 
        ''' SNP Dichtungsart
        ''' 
        ''' Verweis auf GrdVing_Dichtungsbillingart
        ''' </summary>
        ''' <value>Dichtungsart</value>
        ''' <returns>Dichtungsart</returns>
        Public Property sVorgabeDichtArtKey() As Byte20
            Get
                Return Me.m_sVorgabeDichtArtKey
            End Get
            Set(ByVal value As Byte20)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_sVorgabeDichtArtKey = value
            End Set
        End Property
        ''' <summary>
        ''' Last of the four Vorgabe keys; the Druckausgleich switch follows it in the stream.
        ''' </summary>
        Private m_sVorgabeDichtArtKey As New Byte20

        ''' <summary>
        ''' 
        ''' Druckausgleich vorgeben
        ''' 1 = mit Druckausgleich
        ''' 0 = ohne Druckausgleich
        ''' </summary>
        ''' <value>Druckausgleich</value>
        ''' <returns>Druckausgleich</returns>
        Public Property bVorgabeDruckAusgleich() As Byte2
            Get
                Return Me.m_bVorgabeDruckAusgleich
            End Get
            Set(ByVal value As Byte2)
                ' The setter accepts any Byte2 apart from Nothing; the 1 and 0 meanings listed
                ' above are not enforced here.
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_bVorgabeDruckAusgleich = value
            End Set
        End Property
        ''' <summary>
        ''' Byte2 like the other switches in this class, and placed before the tSprosse array in the
        ''' stream.
        ''' </summary>
        Private m_bVorgabeDruckAusgleich As New Byte2

#End Region


#Region " 5 Sprossenstruktur "

        ''' <summary>
        ''' Max. 2 Sprossenarten zulässig Teil- oder Wienersprosse
        ''' 
        ''' Sprossenstruktur
        ''' </summary>
        ''' <value>Sprossen des Produktes</value>
        ''' <returns>Sprossen des Produktes</returns>
        Public Property tSprosse() As UMGrdSprosse()
            Get
                ' Returns the live two-element array, in the same way tProdukt does.
                Return Me.m_tSprosse
            End Get
            Set(ByVal value As UMGrdSprosse())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                ' Only arrays of exactly two elements pass; an array of three, for example, raises
                ' ArgumentOutOfRangeException.
                If Me.m_tSprosse.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                ' The elements are taken over by reference into the existing array, so the array
                ' identity is kept.
                Array.Copy(value, Me.m_tSprosse, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' Upper bound 1 gives two elements.
        ''' </summary>
        Private m_tSprosse(1) As UMGrdSprosse

#End Region


#Region " 6 Preisliste "

        ''' <summary>
        ''' 
        ''' Glaspreisliste
        ''' arbeitet mit Glasliste zusammen
        ''' Schlüssel + Bezeichnung
        ''' </summary>
        ''' <value>Glaspreisliste</value>
        ''' <returns>Glaspreisliste</returns>
        Public Property sGlaspreisliste() As Byte7
            Get
                Return Me.m_sGlaspreisliste
            End Get
            Set(ByVal value As Byte7)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_sGlaspreisliste = value
            End Set
        End Property
        ''' <summary>
        ''' Byte7 created by its initializer; serialized after tSprosse.
        ''' </summary>
        Private m_sGlaspreisliste As New Byte7


        ''' <summary>
        ''' Max. 3 Standardgläser zulässig
        ''' Standardglasverbund
        ''' </summary>
        ''' <value>Standardglasverbund</value>
        ''' <returns>Standardglasverbund</returns>
        Public Property sStandardglas() As Byte6()
            Get
                Return Me.m_sStandardglas
            End Get
            Set(ByVal value As Byte6())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                ' Exactly three Byte6 elements are accepted.
                If Me.m_sStandardglas.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                ' Copies the three element references into the existing array.
                Array.Copy(value, Me.m_sStandardglas, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' Upper bound 2 gives three Byte6 elements.
        ''' </summary>
        Private m_sStandardglas(2) As Byte6


        ''' <summary>
        ''' Max. 2 Sondergläser zulässig
        ''' 
        ''' Sonderglasverbund
        ''' </summary>
        ''' <value>Sonderglasverbund</value>
        ''' <returns>Sonderglasverbund</returns>
        Public Property sSonderglas() As Byte6()
            Get
                Return Me.m_sSonderglas
            End Get
            Set(ByVal value As Byte6())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                ' Exactly two Byte6 elements are accepted, one fewer than sStandardglas.
                If Me.m_sSonderglas.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, Me.m_sSonderglas, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' Upper bound 1 gives two Byte6 elements.
        ''' </summary>
        Private m_sSonderglas(1) As Byte6


        ''' <summary>
        ''' 
        ''' SNP Randverbund
        ''' 
        ''' icat feinsteuerung
        ''' 
        ''' Verweis auf extra Feinsteuerung
        ''' </summary>
        ''' <value>Randverbund</value>
        ''' <returns>Randverbund</returns>
        Public Property iRandVbNr() As Byte2
            Get
                Return Me.m_iRandVbNr
            End Get
            Set(ByVal value As Byte2)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_iRandVbNr = value
            End Set
        End Property
        ''' <summary>
        ''' Byte2 written after sSonderglas and read back at the same position.
        ''' </summary>
        Private m_iRandVbNr As New Byte2


        ''' <summary>
        ''' 
        ''' SNP Randverbundfarbe
        ''' 
        ''' Verweis auf Grdverg Randverbundfarbe
        ''' </summary>
        ''' <value>Randverbundfarbe</value>
        ''' <returns>Randverbundfarbe</returns>
        Public Property iRandVbFarbNr() As Byte2
            Get
                Return Me.m_iRandVbFarbNr
            End Get
            Set(ByVal value As Byte2)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_iRandVbFarbNr = value
            End Set
        End Property
        ''' <summary>
        ''' Byte2 that follows iRandVbNr in the stream.
        ''' </summary>
        Private m_iRandVbFarbNr As New Byte2


        ''' <summary>
        ''' 
        ''' Umrissverfahren
        ''' 1=Umriss
        ''' 0= kein Umriss
        ''' 
        ''' Bank:
        ''' 0 - Bezug LS
        ''' 1 - Bezug Umriss
        ''' </summary>
        ''' <value>Umrissverfahren</value>
        ''' <returns>Umrissverfahren</returns>
        Public Property iBezugVermUmriss() As Byte2
            Get
                Return Me.m_iBezugVermUmriss
            End Get
            Set(ByVal value As Byte2)
                ' No range check: any Byte2 other than Nothing is stored, regardless of the 0 and
                ' 1 meanings listed above.
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_iBezugVermUmriss = value
            End Set
        End Property
        Private m_iBezugVermUmriss As New Byte2


        ''' <summary>
        ''' 
        ''' Lichtzugabe (max. 4 zulässig)
        ''' 1 HA                        1.Lichtzugabe
        ''' 2 HA
        ''' 3 NA
        ''' 4 NA
        ''' </summary>
        ''' <value>Lichtzugabe</value>
        ''' <returns>Lichtzugabe</returns>
        Public Property eLichtzugabe() As Byte4()
            Get
                Return Me.m_eLichtzugabe
            End Get
            Set(ByVal value As Byte4())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                ' The four-element length is enforced here, so shorter lists must be padded by the
                ' caller to four entries.
                If Me.m_eLichtzugabe.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, Me.m_eLichtzugabe, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' Upper bound 3 gives four Byte4 elements, indices 0 to 3.
        ''' </summary>
        Private m_eLichtzugabe(3) As Byte4


        ''' <summary>
        ''' 
        ''' Bezugsvermassung für Fensterpreisrichtungen
        ''' 1 = äussere Bezugsvermassung
        ''' 0 = innere Bezugsvermassung
        ''' </summary>
        ''' <value>Bezugsvermassung für Fensterpreisrichtungen</value>
        ''' <returns>Bezugsvermassung für Fensterpreisrichtungen</returns>
        Public Property iBezugVermPfRie() As Byte2
            Get
                Return Me.m_iBezugVermPfRie
            End Get
            Set(ByVal value As Byte2)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_iBezugVermPfRie = value
            End Set
        End Property
        ''' <summary>
        ''' Byte2 switch, serialized between eLichtzugabe and iGlasbezughandel.
        ''' </summary>
        Private m_iBezugVermPfRie As New Byte2


        ''' <summary>
        ''' 
        ''' Glasbezughandel
        ''' 0 = Glas als separate Position
        ''' 1 = Glas Kalkulationsbestandteil
        ''' </summary>
        ''' <value>Glasbezughandel</value>
        ''' <returns>Glasbezughandel</returns>
        Public Property iGlasbezughandel() As Byte2
            Get
                Return Me.m_iGlasbezughandel
            End Get
            Set(ByVal value As Byte2)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_iGlasbezughandel = value
            End Set
        End Property
        ''' <summary>
        ''' Byte2 switch; values other than those listed are stored without complaint.
        ''' </summary>
        Private m_iGlasbezughandel As New Byte2

        ''' <summary>
        ''' 
        ''' Modus Preisfindung
        ''' 
        ''' 0 = Alle GSSprosse span
        ''' 1 = NUR 5til Sprossen span
        ''' </summary>
        ''' <value>Modus Pifi</value>
        ''' <returns>Modus Pifi</returns>
        Public Property iModusPreisfindung() As Byte2
            Get
                Return Me.m_iModusPreisfindung
            End Get
            Set(ByVal value As Byte2)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_iModusPreisfindung = value
            End Set
        End Property
        ''' <summary>
        ''' Byte2 that ends the price list region in the stream.
        ''' </summary>
        Private m_iModusPreisfindung As New Byte2

#End Region


#Region " 7 Beschläge "

        ''' <summary>
        ''' 
        ''' DOS: Zeile 95 Schlüssel
        ''' Diverse Beschläge, unter anderem Düsbelgattung
        ''' 0 Dübel
        ''' Verweis auf GrdBeschld_Behind Typ D
        ''' </summary>
        ''' <value>Beschlagsgruppe</value>
        ''' <returns>Beschlagsgruppe</returns>
        Public Property sBeschlagsGruppe() As Byte6
            Get
                Return Me.m_sBeschlagsGruppe
            End Get
            Set(ByVal value As Byte6)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_sBeschlagsGruppe = value
            End Set
        End Property
        ''' <summary>
        ''' Byte6 key, first item of the fittings region.
        ''' </summary>
        Private m_sBeschlagsGruppe As New Byte6

        ''' <summary>
        ''' 
        ''' Glasmappingliste
        ''' 
        ''' Verweis auf GrdMapp_Kopf/Mapp_Kopf_Ng_Pos
        ''' </summary>
        ''' <value>Glasmappingliste</value>
        ''' <returns>Glasmappingliste</returns>
        Public Property sGlasMappingliste() As Byte7
            Get
                Return Me.m_sGlasMappingliste
            End Get
            Set(ByVal value As Byte7)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_sGlasMappingliste = value
            End Set
        End Property
        ''' <summary>
        ''' Byte7, the same wrapper type as sGlaspreisliste.
        ''' </summary>
        Private m_sGlasMappingliste As New Byte7


        ''' <summary>
        ''' 
        ''' Beschlag (Behindert, Lichtschacht)
        ''' 
        ''' Bitkombinationen
        ''' 1 Bit für Behindertenausführung pro Beschlagsgruppe
        ''' 
        ''' 32 Bit für Lichtschachtgriff
        ''' 
        ''' </summary>
        ''' <value>Beschlag (Behindert, Lichtschacht)</value>
        ''' <returns>Beschlag (Behindert, Lichtschacht)</returns>
        Public Property sBeschlagFrei() As Byte1()
            Get
                Return Me.m_sBeschlagFrei
            End Get
            Set(ByVal value As Byte1())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                ' The summary speaks of bits, but storage is 93 separate Byte1 elements; this
                ' class does no bit arithmetic on them.
                If Me.m_sBeschlagFrei.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, Me.m_sBeschlagFrei, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' Upper bound 92 gives 93 Byte1 elements.
        ''' </summary>
        Private m_sBeschlagFrei(92) As Byte1


        ''' <summary>
        ''' 
        ''' Dübelsystem / Produkt
        ''' 
        ''' Verweis auf GrdBeschld_Behind
        ''' </summary>
        ''' <value>Dübelsystem</value>
        ''' <returns>Dübelsystem</returns>
        Public Property sDuebelsystem() As Byte2S
            Get
                Return Me.m_sDuebelsystem
            End Get
            Set(ByVal value As Byte2S)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_sDuebelsystem = value
            End Set
        End Property
        ''' <summary>
        ''' Byte2S key; its text follows as sDuebelsystemText.
        ''' </summary>
        Private m_sDuebelsystem As New Byte2S


        ''' <summary>
        ''' 
        ''' Dübelsystem / Produkt  Text
        ''' </summary>
        ''' <value>Dübelsystem Text</value>
        ''' <returns>Dübelsystem Text</returns>
        Public Property sDuebelsystemText() As Byte20
            Get
                Return Me.m_sDuebelsystemText
            End Get
            Set(ByVal value As Byte20)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_sDuebelsystemText = value
            End Set
        End Property
        ''' <summary>
        ''' Byte20 text, serialized directly after sDuebelsystem.
        ''' </summary>
        Private m_sDuebelsystemText As New Byte20


        ''' <summary>
        ''' 
        ''' Entwässerungssystem
        ''' 
        ''' Verweis auf GrdEntw
        ''' </summary>
        ''' <value>Entwässerungssystem</value>
        ''' <returns>Entwässerungssystem</returns>
        Public Property sEntwsystem() As Byte2S
            Get
                Return Me.m_sEntwsystem
            End Get
            Set(ByVal value As Byte2S)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_sEntwsystem = value
            End Set
        End Property
        ''' <summary>
        ''' Byte2S key, stored in the same way as sDuebelsystem.
        ''' </summary>
        Private m_sEntwsystem As New Byte2S


        ''' <summary>
        ''' 
        ''' Entwässerungssystem Text
        ''' </summary>
        ''' <value>Entwässerungssystem Text</value>
        ''' <returns>Entwässerungssystem Text</returns>
        Public Property sEntwsystemText() As Byte20
            Get
                Return Me.m_sEntwsystemText
            End Get
            Set(ByVal value As Byte20)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_sEntwsystemText = value
            End Set
        End Property
        ''' <summary>
        ''' Byte20 text that closes the fittings region.
        ''' </summary>
        Private m_sEntwsystemText As New Byte20

#End Region


#Region " 8 Rahmen "

        ''' <summary>
        ''' 
        ''' Rahmensystem aus Türverg Systemnummer ermitteln
        ''' 
        ''' Dos: WahrheitswertNr
        ''' 
        ''' NR. =  Frontplatte
        ''' 
        ''' 0			Standard "T"
        ''' 1			Neigewendeflügel
        ''' 2			verdeckt liegend "V"
        ''' 3 			Festfeld "F"
        ''' 4			Festf. spez. für Lüftung
        ''' 
        ''' N F V S L - 1 - - T
        ''' N F V S L - 1 - - V
        ''' H O L Z / A L U / P R O F I L I E R T . M E S S G U E T E
        ''' B E Z E I C H N U N G   a = T h e r m H o l z   b = I N O T E H
        ''' 
        ''' ' bedingung für Beschlag
        ''' '   = 0       dann Standard beschlagen
        ''' '   >= 1     dann NAT beschlagen
        ''' 
        ''' NR. = Wahrheitswert
        ''' 0   no
        ''' 1   yes
        ''' 
        ''' 
        ''' 
        ''' ALT S.iFlgSystemAusTyp
        ''' 
        ''' Rahmensystem aus Türverg Obernummer ermitteln
        ''' 
        ''' Dos:Neigewendeflügel 
        ''' 
        ''' 1 Rahmen Neige beschlagen
        ''' 0 Rahmen  Standard (T,V,F) beschlagen
        ''' 
        ''' 
        ''' Neu S.iFlgSystemAusTyp
        ''' 
        ''' </summary>
        ''' <value>Fluegelsystem aus Typ</value>
        ''' <returns>Fluegelsystem aus Typ</returns>
        Public Property iFlgSystemAusTyp() As Byte2
            Get
                Return Me.m_iFlgSystemAusTyp
            End Get
            Set(ByVal value As Byte2)
                ' The setter stores any Byte2; the mapping of the numbers above to frame types
                ' lives outside this class.
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_iFlgSystemAusTyp = value
            End Set
        End Property
        ''' <summary>
        ''' Byte2, first item of the frame region.
        ''' </summary>
        Private m_iFlgSystemAusTyp As New Byte2


        ''' <summary>
        ''' 
        ''' Preistabellenzugriff aktivieren vor,ein
        ''' 0 - vor
        ''' 1 - ein
        ''' 
        ''' 0 = Preise wie in Preisliste
        ''' 1 = Aktivierung der WSG-Preise/Standardmaße innerhalb der Preisliste
        ''' 2 = Aktivierung der WSG-Preise auch für Sonderformen
        ''' Bank                iPtzugriff
        ''' Dos: PtZugriff.sel 0xABTF205033
        ''' </summary>
        ''' <value>Preistabellenzugriff</value>
        ''' <returns>Preistabellenzugriff</returns>
        Public Property iPreistabellenzugriff() As Byte2
            Get
                Return Me.m_iPreistabellenzugriff
            End Get
            Set(ByVal value As Byte2)
                ' Values 0, 1 and 2 are all accepted, and so is anything else, since only Nothing
                ' is refused.
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_iPreistabellenzugriff = value
            End Set
        End Property
        ''' <summary>
        ''' Byte2, serialized after iFlgSystemAusTyp.
        ''' </summary>
        Private m_iPreistabellenzugriff As New Byte2


        ''' <summary>
        ''' 
        ''' B10 / B13 Lichtmaße 
        ''' 
        ''' 0 - Lüftungsflügel KLS
        ''' 1 - Anschlaglüftung BT / WL
        ''' 
        ''' Dos: b13lv.sel 0x ABTL204053
        ''' </summary>
        ''' <value>B10 / B13 Lichtmaße</value>
        ''' <returns>B10 / B13 Lichtmaße</returns>
        Public Property iB10B13Lichtmass() As Byte2
            Get
                Return Me.m_iB10B13Lichtmass
            End Get
            Set(ByVal value As Byte2)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_iB10B13Lichtmass = value
            End Set
        End Property
        ''' <summary>
        ''' Byte2 switch for the B10/B13 choice.
        ''' </summary>
        Private m_iB10B13Lichtmass As New Byte2


        ''' <summary>
        ''' 
        ''' Olive in Skizze anzeigen
        ''' Bank                   iOliveInSkizze
        ''' 0 - ja
        ''' 1 - nö
        ''' 
        ''' Dos: oliveskz.sel 0xABTn7801024
        ''' </summary>
        ''' <value>Olive in Skizze anzeigen</value>
        ''' <returns>Olive in Skizze anzeigen</returns>
        Public Property iOliveInSkizze() As Byte2
            Get
                Return Me.m_iOliveInSkizze
            End Get
            Set(ByVal value As Byte2)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_iOliveInSkizze = value
            End Set
        End Property
        ''' <summary>
        ''' Byte2 switch; note the listed meaning is 0 for yes and 1 for no.
        ''' </summary>
        Private m_iOliveInSkizze As New Byte2


        ''' <summary>
        ''' 
        ''' Profilzugriff mit Aufdoppelung
        ''' 0 - bei Rahmenaufdoppelung prüfen ob Zugriff aus der Datenbank (Profilausnahmen bei P/Rahmen P/Glas P/Bautiefen) ausreichend ist oder
        ''' 1 - Zugriff immer aus den Profilvararianteninformationen ist.
        ''' 
        ''' Dos: PrfZugriffMitAufd.Sel 0x ABTL2010123
        ''' </summary>
        ''' <value>Profilzugriff mit Aufdoppelung</value>
        ''' <returns>Profilzugriff mit Aufdoppelung</returns>
        Public Property iPrfZugriffMitAufd() As Byte2
            Get
                Return Me.m_iPrfZugriffMitAufd
            End Get
            Set(ByVal value As Byte2)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_iPrfZugriffMitAufd = value
            End Set
        End Property
        ''' <summary>
        ''' Byte2 that closes the frame region.
        ''' </summary>
        Private m_iPrfZugriffMitAufd As New Byte2

#End Region


#Region " 9 Allgemein "

        ''' <summary>
        ''' 
        ''' Lieferart (Max. 18)
        ''' 0 = Standard
        ''' 1 = vormontiert
        ''' 18 = Quartell
        ''' 
        ''' (Max: 18)    18 --> ist der Index zu der Bitkombination
        ''' </summary>
        ''' <value>Lieferart</value>
        ''' <returns>Lieferart</returns>
        Public Property iLieferArt() As Byte2()
            Get
                Return Me.m_iLieferArt
            End Get
            Set(ByVal value As Byte2())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                ' Exactly 18 elements are required; passing the 18 listed delivery types as an
                ' array of 18 works, and 17 or 19 raise ArgumentOutOfRangeException.
                If Me.m_iLieferArt.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, Me.m_iLieferArt, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' Upper bound 17 gives 18 elements, indices 0 to 17.
        ''' </summary>
        Private m_iLieferArt(17) As Byte2


        ''' <summary>
        ''' 
        ''' UW Wert aus Eingabemass ermitteln
        ''' Max: BST
        ''' 0 - aus LSMass
        ''' 1 - aus Bestellmaßen
        ''' </summary>
        ''' <value>UW Wert aus Eingabemass ermitteln</value>
        ''' <returns>UW Wert aus Eingabemass ermitteln</returns>
        Public Property iUwWertAusEingabeMass() As Byte2
            Get
                Return Me.m_iUwWertAusEingabeMass
            End Get
            Set(ByVal value As Byte2)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_iUwWertAusEingabeMass = value
            End Set
        End Property
        ''' <summary>
        ''' Byte2 switch between LS dimension and order dimensions.
        ''' </summary>
        Private m_iUwWertAusEingabeMass As New Byte2


        ''' <summary>
        ''' 
        ''' Exakte Länge der Glassprossen ermitteln
        ''' DOS: s68sx      xABTL230147
        ''' 0 - NEIN
        ''' 1 - JA
        ''' </summary>
        ''' <value>Exakte Länge der Glassprossen ermitteln</value>
        ''' <returns>Exakte Länge der Glassprossen ermitteln</returns>
        Public Property iExakteLaengeGlassprosse() As Byte2
            Get
                Return Me.m_iExakteLaengeGlassprosse
            End Get
            Set(ByVal value As Byte2)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_iExakteLaengeGlassprosse = value
            End Set
        End Property
        ''' <summary>
        ''' Byte2 switch; the yes/no meaning is not checked.
        ''' </summary>
        Private m_iExakteLaengeGlassprosse As New Byte2


        ''' <summary>
        ''' 
        ''' Luftvermassung im Ng-Programm Schalter
        ''' 0 - Lichtmassanzeige rund
        ''' 1 - Lichtmassanzeige Eck-Lichtmass
        ''' </summary>
        ''' <value>Luftvermassung im Ng-Programm Schalter</value>
        ''' <returns>Luftvermassung im Ng-Programm Schalter</returns>
        Public Property iLuftVermassung() As Byte2
            Get
                Return Me.m_iLuftVermassung
            End Get
            Set(ByVal value As Byte2)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_iLuftVermassung = value
            End Set
        End Property
        ''' <summary>
        ''' Byte2 switch for the display mode; it is the last named field of the general region.
        ''' </summary>
        Private m_iLuftVermassung As New Byte2


        ''' <summary>
        ''' Reserved block of 74 Byte1 elements in the general region. It is serialized like the
        ''' data around it, so its length is part of the byte layout.
        ''' </summary>
        Public Property sAllgemeinFrei() As Byte1()
            Get
                Return Me.m_sAllgemeinFrei
            End Get
            Set(ByVal value As Byte1())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                ' Only a 74-element array passes.
                If Me.m_sAllgemeinFrei.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, Me.m_sAllgemeinFrei, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' Upper bound 73 gives 74 Byte1 elements.
        ''' </summary>
        Private m_sAllgemeinFrei(73) As Byte1

#End Region


#Region " 10 Holz "

        ''' <summary>
        ''' Profilgruppe
        ''' </summary>
        ''' <value>Profilgruppe</value>
        ''' <returns>Profilgruppe</returns>
        Public Property sHolzProfGruppe() As Byte11
            Get
                Return Me.m_sHolzProfGruppe
            End Get
            Set(ByVal value As Byte11)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_sHolzProfGruppe = value
            End Set
        End Property
        ''' <summary>
        ''' Byte11, first item of the wood region in the stream.
        ''' </summary>
        Private m_sHolzProfGruppe As New Byte11


        ''' <summary>
        ''' 
        ''' Holzrahmensystem
        ''' 
        ''' Verweis auf GrdProfR/GrdTafelR
        ''' 
        ''' GrdTafelR/Rahmen_Variante    sProfil_Variante
        ''' 
        ''' Zuordnung zu Verglasungstabelle
        ''' 
        ''' ProfilErkennung für verdeckten und mehrlagig liegende Rahmen
        ''' </summary>
        ''' <value>Rahmensystem</value>
        ''' <returns>Rahmensystem</returns>
        Public Property sHolzRahmensystem() As Byte11
            Get
                Return Me.m_sHolzRahmensystem
            End Get
            Set(ByVal value As Byte11)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_sHolzRahmensystem = value
            End Set
        End Property
        ''' <summary>
        ''' Byte11 key, serialized after sHolzProfGruppe.
        ''' </summary>
        Private m_sHolzRahmensystem As New Byte11

        ''' <summary>
        ''' 
        ''' Holzflügelsystem
        ''' 
        ''' Verweis auf GrdProfG
        ''' GrdProfG/Flüge_Prof_Variante
        ''' 
        ''' Zuordnung zu Verglasungstabelle
        ''' </summary>
        ''' <value>Flügelsystem</value>
        ''' <returns>Flügelsystem</returns>
        Public Property sHolzFluegelsystem() As Byte11
            Get
                Return Me.m_sHolzFluegelsystem
            End Get
            Set(ByVal value As Byte11)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_sHolzFluegelsystem = value
            End Set
        End Property
        ''' <summary>
        ''' Byte11 key for the sash system.
        ''' </summary>
        Private m_sHolzFluegelsystem As New Byte11


        ''' <summary>
        ''' 
        ''' Holzflügelsystem Fibe
        ''' 
        ''' Verweis auf GrdProfG
        ''' GrdProfG/Flüge_Prof_Variante
        ''' 
        ''' Zuordnung zu Verglasungstabelle
        ''' </summary>
        ''' <value>Flügelsystem Fibe</value>
        ''' <returns>Flügelsystem Fibe</returns>
        Public Property sHolzFluegelsystemFib() As Byte11
            Get
                Return Me.m_sHolzFluegelsystemFib
            End Get
            Set(ByVal value As Byte11)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_sHolzFluegelsystemFib = value
            End Set
        End Property
        ''' <summary>
        ''' Byte11 key, the Fibe counterpart of sHolzFluegelsystem.
        ''' </summary>
        Private m_sHolzFluegelsystemFib As New Byte11


        ''' <summary>
        ''' 
        ''' Verweis auf GrdVndg_Tafel
        ''' GrdVndg_Tafel/Profil_Variante_Prog
        ''' 
        ''' Verglasungsvariante (Art flügeldefiniert (A,B,C,D)
        ''' für Holz 
        ''' </summary>
        ''' <value>Verglasungstabelle</value>
        ''' <returns>Verglasungstabelle</returns>
        Public Property sHolzVgTab() As Byte11
            Get
                Return Me.m_sHolzVgTab
            End Get
            Set(ByVal value As Byte11)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_sHolzVgTab = value
            End Set
        End Property
        ''' <summary>
        ''' Byte11 glazing table key.
        ''' </summary>
        Private m_sHolzVgTab As New Byte11


        ''' <summary>
        ''' 
        ''' Verweis auf GrdVndg_Tafel
        ''' GrdVndg_Tafel/Profil_Variante_Prog
        ''' 
        ''' Verglasungsvariante (Art flügeldefiniert (A,B,C,D)
        ''' für Holz Fibe
        ''' </summary>
        ''' <value>Verglasungstabelle Fibe</value>
        ''' <returns>Verglasungstabelle Fibe</returns>
        Public Property sHolzVgTabFib() As Byte11
            Get
                Return Me.m_sHolzVgTabFib
            End Get
            Set(ByVal value As Byte11)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_sHolzVgTabFib = value
            End Set
        End Property
        ''' <summary>
        ''' Byte11 glazing table key for Fibe, serialized before the sAussenprofil array.
        ''' </summary>
        Private m_sHolzVgTabFib As New Byte11


        ''' <summary>
        ''' Aussenprofil des Parametersets
        ''' Max. 4 Aussenprofile je Holzproduktvariante zulässig
        ''' 
        ''' Beziehung zwischen 
        ''' Produktvariante und Profiltruktur
        ''' </summary>
        ''' <value>Aussenprofil</value>
        ''' <returns>Aussenprofil</returns>
        Public Property sAussenprofil() As Byte11()
            Get
                Return Me.m_sAussenprofil
            End Get
            Set(ByVal value As Byte11())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                ' Exactly four Byte11 elements are accepted, matching the limit of four outer
                ' profiles.
                If Me.m_sAussenprofil.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, Me.m_sAussenprofil, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' Upper bound 3 gives four Byte11 elements.
        ''' </summary>
        Private m_sAussenprofil(3) As Byte11


        ''' <summary>
        ''' Nut-Falz dieses Profils (max 4 ---> NUT-File) 
        ''' Max. 4 Nut-Falz Profile der Außenprofilstruktur zulässig
        ''' 
        ''' Bezug zu Außenprofilstruktur "sAussenprofil"
        ''' </summary>
        ''' <value>Nut-Falz</value>
        ''' <returns>Nut-Falz</returns>
        Public Property sNutFalz() As Byte11()
            Get
                Return Me.m_sNutFalz
            End Get
            Set(ByVal value As Byte11())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                If Me.m_sNutFalz.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, Me.m_sNutFalz, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' Upper bound 3 gives four Byte11 elements, the same count as sAussenprofil.
        ''' </summary>
        Private m_sNutFalz(3) As Byte11


        ''' <summary>
        ''' Falz- Nut- Lage des Profils 
        ''' (max.4) Dieses Fefeld ist von icat nicht gepflegt
        ''' 
        ''' "Erforderlich für Übernahme in NUT-File   "
        ''' 
        ''' ( 0 = Auf der Ansichtsseite, 1 = nicht auf der Ansichtsseite )
        ''' </summary>
        ''' <value>Falz- Nut Lage des Profils</value>
        ''' <returns>Falz- Nut Lage des Profils</returns>
        Public Property iNutFalzLage() As Byte2(,)
            Get
                Return Me.m_iNutFalzLage
            End Get
            Set(ByVal value As Byte2(,))
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                ' Length of a two-dimensional array is its total count, 16 here. A 2 by 8 array
                ' also has 16 and passes, and Array.Copy then fills the 4 by 4 target in row-major
                ' order. A one-dimensional 16-element array passes the check too, but Array.Copy
                ' then throws RankException because the ranks differ.
                If Me.m_iNutFalzLage.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                ' Array.Copy treats both 4 by 4 arrays as one row-major run of 16 elements.
                Array.Copy(value, Me.m_iNutFalzLage, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' Bounds (3, 3) give a 4 by 4 array of 16 Byte2.
        ''' </summary>
        Private m_iNutFalzLage(3, 3) As Byte2


        ''' <summary>
        ''' Falz- Nut Art des Profils (1- N, 2- F, 3- Rahmennut)
        ''' 
        ''' "Erforderlich für Übernahme in NUT-File   "
        ''' </summary>
        ''' <value>Falz- Nut- Art des Profils</value>
        ''' <returns>Falz- Nut- Art des Profils</returns>
        Public Property iNutFalzArt() As Byte2(,)
            Get
                Return Me.m_iNutFalzArt
            End Get
            Set(ByVal value As Byte2(,))
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                ' Same rule as iNutFalzLage: 16 elements in total and a two-dimensional array.
                If Me.m_iNutFalzArt.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, Me.m_iNutFalzArt, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' Bounds (3, 3) give 16 Byte2 elements.
        ''' </summary>
        Private m_iNutFalzArt(3, 3) As Byte2


        ''' <summary>
        ''' 
        ''' Falz- Nut Standardmaß 1-
        ''' 
        ''' "Erforderlich für Übernahme in NUT-File   "
        ''' </summary>
        ''' <value>Falz- Nut Standardmaß 1-</value>
        ''' <returns>Falz- Nut Standardmaß 1-</returns>
        Public Property eNutFalzMass1() As Byte4(,)
            Get
                Return Me.m_eNutFalzMass1
            End Get
            Set(ByVal value As Byte4(,))
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                If Me.m_eNutFalzMass1.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, Me.m_eNutFalzMass1, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' Bounds (3, 3) give 16 Byte4 elements, the same shape as the other Falz-Nut arrays.
        ''' </summary>
        Private m_eNutFalzMass1(3, 3) As Byte4


        ''' <summary>
        ''' 
        ''' Falz- Nut Standardmaß 2-Typ Standardmaß hier im Brop ist : xx.x) 
        ''' 
        ''' "Erforderlich für Übernahme in NUT-File   "
        ''' </summary>
        ''' <value>Falz- Nut Standardmaß 2</value>
        ''' <returns>Falz- Nut Standardmaß2</returns>
        Public Property eNutFalzMass2() As Byte4(,)
            Get
                Return Me.m_eNutFalzMass2
            End Get
            Set(ByVal value As Byte4(,))
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                If Me.m_eNutFalzMass2.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, Me.m_eNutFalzMass2, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' 4 by 4 Byte4 array, serialized between Mass1 and Mass3.
        ''' </summary>
        Private m_eNutFalzMass2(3, 3) As Byte4


        ''' <summary>
        ''' 
        ''' Falz- Nut Standardmaß 3- Typ Standardmaß hier im Brop ist : xx.x
        ''' 
        ''' "Erforderlich für Übernahme in NUT-File   "
        ''' </summary>
        ''' <value>Falz- Nut Standardmaß3-</value>
        ''' <returns>Falz-  Nut Standardmaß 3-</returns>
        Public Property eNutFalzMass3() As Byte4(,)
            Get
                Return Me.m_eNutFalzMass3
            End Get
            Set(ByVal value As Byte4(,))
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                If Me.m_eNutFalzMass3.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, Me.m_eNutFalzMass3, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' 4 by 4 Byte4 array, the last of the three measure arrays.
        ''' </summary>
        Private m_eNutFalzMass3(3, 3) As Byte4


        ''' <summary>
        ''' 
        ''' Falz Nut Bemerkung zum Profil 
        ''' </summary>
        ''' <value>Falz- Nut Bemerkung</value>
        ''' <returns>Falz- Nut Bemerkung</returns>
        Public Property sNutFalzBem() As Byte20(,)
            Get
                Return Me.m_sNutFalzBem
            End Get
            Set(ByVal value As Byte20(,))
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                ' Requires 16 elements and rank two, like the other Falz-Nut arrays.
                If Me.m_sNutFalzBem.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, Me.m_sNutFalzBem, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' Bounds (3, 3) give 16 Byte20 remarks.
        ''' </summary>
        Private m_sNutFalzBem(3, 3) As Byte20


        ''' <summary>
        ''' Holzproduktvarianten  (GrdVAR.Standard_var_xx)
        ''' Max 3 zulässig
        ''' </summary>
        ''' <value>Holzproduktvarianten</value>
        ''' <returns>Holzproduktvarianten</returns>
        Public Property sHolzVariante() As Byte11()
            Get
                Return Me.m_sHolzVariante
            End Get
            Set(ByVal value As Byte11())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                ' Exactly three Byte11 elements pass.
                If Me.m_sHolzVariante.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, Me.m_sHolzVariante, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' Upper bound 2 gives three Byte11 elements.
        ''' </summary>
        Private m_sHolzVariante(2) As Byte11


        ''' <summary>
        ''' Holzeckverbindungssystem
        ''' EV-Art / Evinummer
        ''' </summary>
        ''' <value>Holzeckverbindungssystem Evinummer</value>
        ''' <returns>Holzeckverbindungssystem Evinummer</returns>
        Public Property sHolzEvSystem() As Byte11()
            Get
                Return Me.m_sHolzEvSystem
            End Get
            Set(ByVal value As Byte11())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                If Me.m_sHolzEvSystem.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, Me.m_sHolzEvSystem, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' Upper bound 1 gives two Byte11 elements.
        ''' </summary>
        Private m_sHolzEvSystem(1) As Byte11


        ''' <summary>
        ''' 
        ''' Preisliste Holz / Holzkomponenten
        ''' 
        ''' SNP
        ''' 	 GrdPl			Pl_Kopf
        ''' 
        ''' 	Kupplung          		Kupp_pl
        ''' 	Verstrebung       		Verstr._pl
        ''' 	Vergleiche PLE!
        ''' </summary>
        ''' <value>Preisliste Holz / Holzkomponenten</value>
        ''' <returns>Preisliste Holz / Holzkomponenten"</returns>
        Public Property sMaterialpreisliste() As Byte8S
            Get
                Return Me.m_sMaterialpreisliste
            End Get
            Set(ByVal value As Byte8S)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_sMaterialpreisliste = value
            End Set
        End Property
        ''' <summary>
        ''' Byte8S price list key.
        ''' </summary>
        Private m_sMaterialpreisliste As New Byte8S


        ''' <summary>
        ''' 
        ''' FFB Kalkulation neu 
        ''' mit Kleinbuchstaben= alt
        ''' aus GRD Oberholzart 
        ''' Oberholzart
        ''' 1 = saib                Oberholzart innen
        ''' 2 = saib                Oberholzart außen
        ''' 0 = sonst.
        ''' 3 = saib              Oberholzart innen
        ''' 4 = saib              Oberholzart außen
        ''' </summary>
        ''' <value>Oberholzart</value>
        ''' <returns>Oberholzart</returns>
        Public Property sHolzart() As Byte3
            Get
                Return Me.m_sHolzart
            End Get
            Set(ByVal value As Byte3)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_sHolzart = value
            End Set
        End Property
        ''' <summary>
        ''' A single Byte3 here, while sHolzartDetail next to it is an array of 27.
        ''' </summary>
        Private m_sHolzart As New Byte3


        ''' <summary>
        ''' 
        ''' FFB Kalkulation (GRD  )  Oberholzart Detail
        ''' </summary>
        ''' <value>Oberholzart</value>
        ''' <returns>Oberholzart</returns>
        Public Property sHolzartDetail() As Byte3()
            Get
                Return Me.m_sHolzartDetail
            End Get
            Set(ByVal value As Byte3())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                ' Exactly 27 elements are accepted.
                If Me.m_sHolzartDetail.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, Me.m_sHolzartDetail, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' Upper bound 26 gives 27 Byte3 elements.
        ''' </summary>
        Private m_sHolzartDetail(26) As Byte3


        ''' <summary>
        ''' 
        ''' FFB Kalkulation Grd, Aufbau/ Kantel Detail
        ''' </summary>
        ''' <value>FFB Kalkulation, Aufbau/Kantel</value>
        ''' <returns>FFB Kalkulation, Aufbau/Kantel</returns>
        Public Property sKantelAufbauDetail() As Byte20()
            Get
                Return Me.m_sKantelAufbauDetail
            End Get
            Set(ByVal value As Byte20())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                If Me.m_sKantelAufbauDetail.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, Me.m_sKantelAufbauDetail, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' Upper bound 26 gives 27 Byte20 elements, the same count as sHolzartDetail.
        ''' </summary>
        Private m_sKantelAufbauDetail(26) As Byte20

        ''' <summary>
        ''' Erstanstrich FFB Kalkulation (GRD ) Anstrich
        ''' </summary>
        ''' <value>Anstrich</value>
        ''' <returns>Anstrich</returns>
        Public Property sAnstrich() As Byte20()
            Get
                Return Me.m_sAnstrich
            End Get
            Set(ByVal value As Byte20())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                If Me.m_sAnstrich.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, Me.m_sAnstrich, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' Upper bound 4 gives five Byte20 elements.
        ''' </summary>
        Private m_sAnstrich(4) As Byte20

        ''' <summary>
        ''' Erstanstrich  Name von GRD.xlt
        ''' </summary>
        ''' <value>Erstanstrich  Name von GRD.xlt</value>
        ''' <returns>Erstanstrich  Name von GRD.xlt</returns>
        Public Property sAnstrichText() As Byte215()
            Get
                Return Me.m_sAnstrichText
            End Get
            Set(ByVal value As Byte215())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                If Me.m_sAnstrichText.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, Me.m_sAnstrichText, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' Five Byte215 elements; its texts are the widest wrapper used in this class.
        ''' </summary>
        Private m_sAnstrichText(4) As Byte215


        ''' <summary>
        ''' 
        ''' FFB Kalkulation 9GRD)
        ''' Alle gefundenen Lack- und Lasurlieferanten werden hier in der markierten Reihenfolge aufgelistet
        ''' </summary>
        ''' <value>Erstanstrich  Name von GRD.xlt</value>
        ''' <returns>Erstanstrich  Name von GRD.xlt</returns>
        Public Property sAnstrichTextI() As Byte100()
            Get
                Return Me.m_sAnstrichTextI
            End Get
            Set(ByVal value As Byte100())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                If Me.m_sAnstrichTextI.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, Me.m_sAnstrichTextI, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' Five Byte100 elements.
        ''' </summary>
        Private m_sAnstrichTextI(4) As Byte100


        ''' <summary>
        ''' 
        ''' FFB Kalkulation GRD)
        ''' </summary>
        ''' <value>Erstanstrich  Name von GRD.xlt</value>
        ''' <returns>Erstanstrich  Name von GRD.xlt</returns>
        Public Property sAnstrichTextA() As Byte100()
            Get
                Return Me.m_sAnstrichTextA
            End Get
            Set(ByVal value As Byte100())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                If Me.m_sAnstrichTextA.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, Me.m_sAnstrichTextA, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' Five Byte100 elements, serialized after sAnstrichTextI.
        ''' </summary>
        Private m_sAnstrichTextA(4) As Byte100


        ''' <summary>
        ''' 
        '''  FFB Kalkulation ( GRD) Palette innen
        ''' </summary>
        ''' <value>Palette innen</value>
        ''' <returns> Palette innen</returns>
        Public Property sPaletteI() As Byte20()
            Get
                Return Me.m_sPaletteI
            End Get
            Set(ByVal value As Byte20())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                If Me.m_sPaletteI.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, Me.m_sPaletteI, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' Five Byte20 elements.
        ''' </summary>
        Private m_sPaletteI(4) As Byte20


        ''' <summary>
        ''' Outer counterpart of sPaletteI with the same five Byte20 elements. It sits between
        ''' sPaletteI and sHolzRaltonI in the stream.
        ''' </summary>
        Public Property sPaletteA() As Byte20()
            Get
                Return Me.m_sPaletteA
            End Get
            Set(ByVal value As Byte20())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                ' Only a five-element array passes, the same as for sPaletteI.
                If Me.m_sPaletteA.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, Me.m_sPaletteA, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' Upper bound 4 gives five Byte20 elements.
        ''' </summary>
        Private m_sPaletteA(4) As Byte20

        '*** Ralton als Index auf Palette

        ''' <summary>
        ''' 
        ''' FFB Kalkulation (GRD ) Ralton innen 
        ''' Ralton für erste Palette
        ''' </summary>
        ''' <value>Ralton, innen</value>
        ''' <returns>Ralton, innen</returns>
        Public Property sHolzRaltonI() As Byte15()
            Get
                Return Me.m_sHolzRaltonI
            End Get
            Set(ByVal value As Byte15())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                If Me.m_sHolzRaltonI.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, Me.m_sHolzRaltonI, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' Five Byte15 elements; Deserialize, SizeOf and the constructor reach it through this m_
        ''' field.
        ''' </summary>
        Private m_sHolzRaltonI(4) As Byte15


        ''' <summary>
        ''' 
        ''' FFB Kalkulation ( GRD ) Ralton außen
        ''' </summary>
        ''' <value>Ralton, außen</value>
        ''' <returns>Ralton, außen</returns>
        Public Property sHolzRaltonA() As Byte15()
            Get
                Return Me.m_sHolzRaltonA
            End Get
            Set(ByVal value As Byte15())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                If Me.m_sHolzRaltonA.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, Me.m_sHolzRaltonA, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' Five Byte15 elements, handled through the m_ field in the same way as the inner array.
        ''' </summary>
        Private m_sHolzRaltonA(4) As Byte15

        ''' <summary>
        ''' 
        ''' FFB Kalkulation ( GRD )Mawi Hand innen
        ''' </summary>
        ''' <value>Mawi innen</value>
        ''' <returns>Mawi innen</returns>
        Public Property iHolzMawiHand() As Byte2()
            Get
                Return Me.m_iHolzMawiHand
            End Get
            Set(ByVal value As Byte2())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                If Me.m_iHolzMawiHand.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, Me.m_iHolzMawiHand, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' Five Byte2 elements, also handled through its m_ field in Deserialize and SizeOf.
        ''' </summary>
        Private m_iHolzMawiHand(4) As Byte2


        ''' <summary>
        ''' 
        ''' FFB Kalkulation ( GRD ) Anstrich-Detail
        ''' </summary>
        ''' <value>Anstrich Detail</value>
        ''' <returns>Anstrich Detail</returns>
        Public Property sDetailAnstrich() As Byte20(,)
            Get
                Return Me.m_sDetailAnstrich
            End Get
            Set(ByVal value As Byte20(,))
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                ' Requires 40 elements in a two-dimensional array.
                If Me.m_sDetailAnstrich.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, Me.m_sDetailAnstrich, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' Bounds (4, 7) give a 5 by 8 array of 40 Byte20.
        ''' </summary>
        Private m_sDetailAnstrich(4, 7) As Byte20


        ''' <summary>
        ''' 
        ''' FFB Kalkulation ( GRD ) Palette: icat Lackart
        ''' </summary>
        ''' <value>Palette: icat Lackart</value>
        ''' <returns>Palette: icat Lackart</returns>
        Public Property sDetailPalette() As Byte20(,)
            Get
                Return Me.m_sDetailPalette
            End Get
            Set(ByVal value As Byte20(,))
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                If Me.m_sDetailPalette.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, Me.m_sDetailPalette, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' 5 by 8 Byte20 array, the same shape as sDetailAnstrich.
        ''' </summary>
        Private m_sDetailPalette(4, 7) As Byte20


        ''' <summary>
        ''' 
        ''' FFB Kalkulation: (GRD ) Bereich SAIB
        ''' </summary>
        ''' <value>Bereich</value>
        ''' <returns>Bereich</returns>
        Public Property iDetailBereich() As Byte2(,)
            Get
                Return Me.m_iDetailBereich
            End Get
            Set(ByVal value As Byte2(,))
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                If Me.m_iDetailBereich.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, Me.m_iDetailBereich, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' 5 by 8 Byte2 array.
        ''' </summary>
        Private m_iDetailBereich(4, 7) As Byte2

        ''' <summary>
        ''' 
        ''' FFB Kalkulation: (GRD ) Lage SAIB
        ''' </summary>
        ''' <value>Lage SAIB</value>
        ''' <returns>Lage SAIB</returns>
        Public Property iDetailLage() As Byte2(,)
            Get
                Return Me.m_iDetailLage
            End Get
            Set(ByVal value As Byte2(,))
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                If Me.m_iDetailLage.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, Me.m_iDetailLage, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' 5 by 8 Byte2 array, serialized after iDetailBereich.
        ''' </summary>
        Private m_iDetailLage(4, 7) As Byte2


        ''' <summary>
        ''' 
        ''' FFB Kalkulation: (GRD ) Detail Ralton
        ''' </summary>
        ''' <value>Detail Ralton</value>
        ''' <returns>Detail Ralton</returns>
        Public Property sDetailRalton() As Byte15(,)
            Get
                Return Me.m_sDetailRalton
            End Get
            Set(ByVal value As Byte15(,))
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                If Me.m_sDetailRalton.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, Me.m_sDetailRalton, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' 5 by 8 Byte15 array; the constructor passes this m_ field to Utility.Initialize.
        ''' </summary>
        Private m_sDetailRalton(4, 7) As Byte15


        ''' <summary>
        ''' 
        ''' FFB Kalkulation: (GRD ) Detail Mawi Hand 
        ''' </summary>
        ''' <value>Detail Mawi Hand </value>
        ''' <returns>Detail Mawi Hand </returns>
        Public Property iDetailMawiHand() As Byte2(,)
            Get
                Return Me.m_iDetailMawiHand
            End Get
            Set(ByVal value As Byte2(,))
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                If Me.m_iDetailMawiHand.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, Me.m_iDetailMawiHand, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' 5 by 8 Byte2 array, the last of the detail group.
        ''' </summary>
        Private m_iDetailMawiHand(4, 7) As Byte2


        ''' <summary>
        ''' 
        ''' FFB Kalkulation ( GRD ) Ausführung Alu 
        ''' Max 14 Ausführungen zulässig.
        ''' Bank sAusfAluN6_14
        ''' Dos: Alu_Ausfueh_01,02......14
        ''' max Länge = 4 beachten
        ''' </summary>
        ''' <value>Ausführung Alu 14 Ausführungen</value>
        ''' <returns>Ausführung Alu 14 Ausführungen"</returns>
        Public Property sAusfAlu() As Byte4S()
            Get
                Return Me.m_sAusfAlu
            End Get
            Set(ByVal value As Byte4S())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                ' Exactly 14 elements pass, matching the maximum of 14 versions.
                If Me.m_sAusfAlu.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, Me.m_sAusfAlu, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' Upper bound 13 gives 14 Byte4S elements.
        ''' </summary>
        Private m_sAusfAlu(13) As Byte4S


        ''' <summary>
        ''' 
        ''' FFB Kalkulation ( GRD ) Ausführung Alu als TEXT
        ''' </summary>
        ''' <value>Ausführung Alu als TEXT</value>
        ''' <returns>Ausführung Alu als TEXT"</returns>
        Public Property sAusfAluText() As Byte30()
            Get
                Return Me.m_sAusfAluText
            End Get
            Set(ByVal value As Byte30())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                If Me.m_sAusfAluText.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, Me.m_sAusfAluText, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' Upper bound 13 gives 14 Byte30 texts, one slot per sAusfAlu element.
        ''' </summary>
        Private m_sAusfAluText(13) As Byte30


        ''' <summary>
        ''' 
        '''  FFB Kalkulation ( GRD ) Ausführung Dichtung
        ''' </summary>
        ''' <value>Ausführung Dichtung</value>
        ''' <returns>Ausführung Dichtung"</returns>
        Public Property sAusfDicht() As Byte4S
            Get
                Return Me.m_sAusfDicht
            End Get
            Set(ByVal value As Byte4S)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_sAusfDicht = value
            End Set
        End Property
        ''' <summary>
        ''' A single Byte4S value, not an array.
        ''' </summary>
        Private m_sAusfDicht As New Byte4S


        ''' <summary>
        ''' 
        ''' FFB Kalkulation ( GRD ) Ausführung Dichtung
        ''' </summary>
        ''' <value>Ausführung Dichtung als Text</value>
        ''' <returns>Ausführung Dichtung als Text"</returns>
        Public Property sAusfDichtText() As Byte30
            Get
                Return Me.m_sAusfDichtText
            End Get
            Set(ByVal value As Byte30)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_sAusfDichtText = value
            End Set
        End Property
        ''' <summary>
        ''' A single Byte30 text.
        ''' </summary>
        Private m_sAusfDichtText As New Byte30


        ''' <summary>
        ''' 
        ''' FFB Kalkulation ( GRD) Ausführung Versieg.
        ''' </summary>
        ''' <value>Ausführung Versieg.</value>
        ''' <returns>Ausführung Versieg."</returns>
        Public Property sVersieg() As Byte4S
            Get
                Return Me.m_sVersieg
            End Get
            Set(ByVal value As Byte4S)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_sVersieg = value
            End Set
        End Property
        ''' <summary>
        ''' A single Byte4S value.
        ''' </summary>
        Private m_sVersieg As New Byte4S


        ''' <summary>
        ''' 
        '''  FFB Kalkulation ( GRD) Ausführung Versieg (txt).
        ''' </summary>
        ''' <value>Ausführung Versieg (txt).</value>
        ''' <returns> Ausführung Versieg (txt)."</returns>
        Public Property sVersiegText() As Byte30()
            Get
                Return Me.m_sVersiegText
            End Get
            Set(ByVal value As Byte30())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                If Me.m_sVersiegText.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, Me.m_sVersiegText, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' Unlike sVersieg, which is a single Byte4S, this text is an array of three Byte30.
        ''' </summary>
        Private m_sVersiegText(2) As Byte30


        ''' <summary>
        ''' 
        ''' FFB Kalkulation ( GRD ) Sprossenvariante
        ''' 0 - ohne Sprosse
        ''' 1 - 6 Teilungen
        ''' 2 - 9 Teilungen
        ''' 3 - 18 Teilungen
        ''' 4 - Wiener Sprosse
        ''' 5 - Sonstig
        ''' 
        ''' Die Reihenfolge ist mit dem icat Schlüssel erforderlich
        ''' </summary>
        ''' <value>Sprossenvariante</value>
        ''' <returns>Sprossenvariante"</returns>
        Public Property sHolzSprVar() As Byte3()
            Get
                Return Me.m_sHolzSprVar
            End Get
            Set(ByVal value As Byte3())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                ' Exactly two elements pass.
                If Me.m_sHolzSprVar.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, Me.m_sHolzSprVar, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' Upper bound 1 gives two Byte3 elements, the same count as the two Wiener arrays that
        ''' follow.
        ''' </summary>
        Private m_sHolzSprVar(1) As Byte3


        ''' <summary>
        ''' 
        ''' FFB Kalkulation ( GRD ) Wiener Nummer
        ''' bei Wienersprosse nach Variante ( runde /eckig)bestimmen.
        ''' </summary>
        ''' <value>Wiener Nummer</value>
        ''' <returns>Wiener Nummer""</returns>
        Public Property iHolzWienerNr() As Byte2()
            Get
                Return Me.m_iHolzWienerNr
            End Get
            Set(ByVal value As Byte2())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                If Me.m_iHolzWienerNr.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, Me.m_iHolzWienerNr, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' Two Byte2 elements.
        ''' </summary>
        Private m_iHolzWienerNr(1) As Byte2

        ''' <summary>
        ''' 
        ''' FFB Kalkulation ( GRD ) Wiener Farbe
        ''' </summary>
        ''' <value>Wiener Farbe</value>
        ''' <returns>Wiener Farbe</returns>
        Public Property iHolzWienerFarbNr() As Byte2()
            Get
                Return Me.m_iHolzWienerFarbNr
            End Get
            Set(ByVal value As Byte2())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                If Me.m_iHolzWienerFarbNr.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, Me.m_iHolzWienerFarbNr, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' Two Byte2 elements, serialized after iHolzWienerNr.
        ''' </summary>
        Private m_iHolzWienerFarbNr(1) As Byte2


        '*** Einzelheiten Aufdoppelung Rahmen

        ''' <summary>
        ''' 
        ''' FFB Kalkulation ( GRD ) Vermassung Aufdoppelung
        ''' 0 - Z.
        ''' 1 - LM
        ''' </summary>
        ''' <value>Vermassung Aufdoppelung</value>
        ''' <returns>Vermassung Aufdoppelung"</returns>
        Public Property iHolzVermAufd() As Byte2
            Get
                Return Me.m_iHolzVermAufd
            End Get
            Set(ByVal value As Byte2)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_iHolzVermAufd = value
            End Set
        End Property
        ''' <summary>
        ''' A single Byte2 ahead of the three 16-element doubling arrays.
        ''' </summary>
        Private m_iHolzVermAufd As New Byte2


        ''' <summary>
        ''' 
        ''' FFB Kalkulation ( GRD ) Lage Aufdoppelung
        ''' </summary>
        ''' <value>Lage Aufdoppelung</value>
        ''' <returns>Lage Aufdoppelung</returns>
        Public Property iHolzAufdLage() As Byte2()
            Get
                Return Me.m_iHolzAufdLage
            End Get
            Set(ByVal value As Byte2())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                ' Exactly 16 elements pass.
                If Me.m_iHolzAufdLage.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, Me.m_iHolzAufdLage, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' Upper bound 15 gives 16 Byte2 elements.
        ''' </summary>
        Private m_iHolzAufdLage(15) As Byte2


        ''' <summary>
        ''' 
        ''' FFB Kalkulation ( GRD )  Aufdoppelung
        ''' </summary>
        ''' <value>Aufdoppelungsprofil</value>
        ''' <returns>Aufdoppelungsprofil</returns>
        Public Property sHolzAufdProf() As Byte11()
            Get
                Return Me.m_sHolzAufdProf
            End Get
            Set(ByVal value As Byte11())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                If Me.m_sHolzAufdProf.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, Me.m_sHolzAufdProf, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' 16 Byte11 elements, the same length as iHolzAufdLage.
        ''' </summary>
        Private m_sHolzAufdProf(15) As Byte11


        ''' <summary>
        ''' 
        ''' FFB Kalkulation ( GRD ) Breite
        ''' </summary>
        ''' <value>Breite</value>
        ''' <returns>Breite</returns>
        Public Property eHolzAufdBr() As Byte4()
            Get
                Return Me.m_eHolzAufdBr
            End Get
            Set(ByVal value As Byte4())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                If Me.m_eHolzAufdBr.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, Me.m_eHolzAufdBr, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' 16 Byte4 elements, the same length as iHolzAufdLage and sHolzAufdProf.
        ''' </summary>
        Private m_eHolzAufdBr(15) As Byte4

        ''' <summary>
        ''' 
        '''  FFB Kalkulation ( GRD ) Regenschiene(n)
        ''' </summary>
        ''' <value>Regenschiene(n)</value>
        ''' <returns>Regenschiene(n)</returns>
        Public Property sRegenschiene() As Byte11()
            Get
                Return Me.m_sRegenschiene
            End Get
            Set(ByVal value As Byte11())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                If Me.m_sRegenschiene.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, Me.m_sRegenschiene, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' Upper bound 2 gives three Byte11 elements.
        ''' </summary>
        Private m_sRegenschiene(2) As Byte11


        ''' <summary>
        ''' 
        '''  FFB Kalkulation ( GRD ) Klinkschiene(n) P,R, An
        ''' </summary>
        ''' <value>EKlinkschiene(n) P,R, An</value>
        ''' <returns>EKlinkschiene(n) P,R, An</returns>
        Public Property sKlinkschiene() As Byte11(,)
            Get
                Return Me.m_sKlinkschiene
            End Get
            Set(ByVal value As Byte11(,))
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                ' Requires six elements in a two-dimensional array.
                If Me.m_sKlinkschiene.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, Me.m_sKlinkschiene, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' Bounds (2, 1) give a 3 by 2 array of six Byte11.
        ''' </summary>
        Private m_sKlinkschiene(2, 1) As Byte11


        '*** Klinkschienen Datensatz
        ''' <summary>
        ''' 
        ''' FFB Kalkulation ( GRD )Klinkschiene Profilbreite
        ''' </summary>
        ''' <value>Klinkschiene Profilbreite</value>
        ''' <returns>Klinkschiene Profilbreite</returns>
        Public Property eKlinkMass() As Byte4(,)
            Get
                Return Me.m_eKlinkMass
            End Get
            Set(ByVal value As Byte4(,))
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                If Me.m_eKlinkMass.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, Me.m_eKlinkMass, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' Bounds (1, 1) give a 2 by 2 array of four Byte4.
        ''' </summary>
        Private m_eKlinkMass(1, 1) As Byte4


        ''' <summary>
        ''' 
        ''' FFB Kalkulation ( GRD )  Abdeckprofil(e) rechts/links oder Einzelstoß
        ''' </summary>
        ''' <value>Abdeckprofil(e) rechts/links oder Einzelstoß</value>
        ''' <returns>Abdeckprofil(e) rechts/links oder Einzelstoß</returns>
        Public Property sAbdeckProf() As Byte11()
            Get
                Return Me.m_sAbdeckProf
            End Get
            Set(ByVal value As Byte11())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                If Me.m_sAbdeckProf.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, Me.m_sAbdeckProf, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' Three Byte11 elements.
        ''' </summary>
        Private m_sAbdeckProf(2) As Byte11


        ''' <summary>
        ''' 
        ''' FFB Kalkulation ( GRD ) Abdeck-Formel
        ''' Vormals Abzug Abdeckung
        ''' </summary>
        ''' <value>Biegeart </value>
        ''' <returns>Biegeart</returns>
        Public Property iAbdeckFormel() As Byte2()
            Get
                Return Me.m_iAbdeckFormel
            End Get
            Set(ByVal value As Byte2())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                If Me.m_iAbdeckFormel.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, Me.m_iAbdeckFormel, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' Three Byte2 elements.
        ''' </summary>
        Private m_iAbdeckFormel(2) As Byte2

        ''' <summary>
        ''' 
        ''' FFB Kalkulation ( GRD ) Fenster/Türen-System
        ''' 0 - Klassisch
        ''' 1 - Luftdicht geklebt
        ''' 2 - System Oslo
        ''' </summary>
        ''' <value>Fenster/Türen-System </value>
        ''' <returns>Fenster/Türen-System</returns>
        Public Property iHolzFSsystem() As Byte2
            Get
                Return Me.m_iHolzFSsystem
            End Get
            Set(ByVal value As Byte2)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                ' Any Byte2 other than Nothing is stored; the values 0 to 2 listed above are not
                ' enforced.
                Me.m_iHolzFSsystem = value
            End Set
        End Property
        ''' <summary>
        ''' Single Byte2.
        ''' </summary>
        Private m_iHolzFSsystem As New Byte2


        ''' <summary>
        ''' 
        ''' FFB Kalkulation ( GRD ) Kalkulationsbestandteil
        ''' </summary>
        ''' <value>Kalkulationsbestandteil</value>
        ''' <returns>Kalkulationsbestandteil</returns>
        Public Property iKantelKalk() As Byte2
            Get
                Return Me.m_iKantelKalk
            End Get
            Set(ByVal value As Byte2)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_iKantelKalk = value
            End Set
        End Property
        ''' <summary>
        ''' Single Byte2.
        ''' </summary>
        Private m_iKantelKalk As New Byte2

        ''' <summary>
        ''' 
        ''' FFB Kalkulation ( GRD )  CBM Kalkulation (Kalkulationsbestandteil
        ''' 0 - ohne (EK-Preis)
        ''' 1 - Konst.Stufe
        ''' 2 - Preis je cbm (EK-Preis)
        ''' </summary>
        ''' <value>CBM Kalkulation Kalkulationsbestandteil </value>
        ''' <returns>CBM Kalkulation Kalkulationsbestandteil</returns>
        Public Property iCbmKalk() As Byte2
            Get
                Return Me.m_iCbmKalk
            End Get
            Set(ByVal value As Byte2)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_iCbmKalk = value
            End Set
        End Property
        ''' <summary>
        ''' Single Byte2; the three listed modes are not checked here.
        ''' </summary>
        Private m_iCbmKalk As New Byte2

        ''' <summary>
        ''' 
        ''' FFB Kalkulation ( GRD ) Sprossenart mit F/T System kombiniert
        ''' </summary>
        ''' <value>Sprossenart mit F/T System kombiniert</value>
        ''' <returns>Sprossenart mit F/T System kombiniert</returns>
        Public Property iHolzSprKombi() As Byte2
            Get
                Return Me.m_iHolzSprKombi
            End Get
            Set(ByVal value As Byte2)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_iHolzSprKombi = value
            End Set
        End Property
        ''' <summary>
        ''' Single Byte2.
        ''' </summary>
        Private m_iHolzSprKombi As New Byte2


        ''' <summary>
        ''' Abzug der biegearten Max. 3
        ''' </summary>
        ''' <value>Abzug</value>
        ''' <returns>Abzug</returns>
        Public Property eAbzAbdeck() As Byte4()
            Get
                Return Me.m_eAbzAbdeck
            End Get
            Set(ByVal value As Byte4())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                If Me.m_eAbzAbdeck.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, Me.m_eAbzAbdeck, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' Three Byte4 elements, one per bending type in the limit of three.
        ''' </summary>
        Private m_eAbzAbdeck(2) As Byte4


        ''' <summary>
        ''' 
        ''' FFB Kalkulation ( GRD ) Kantel- bzw. Aufbausystem
        ''' </summary>
        ''' <value>Aufbausystem</value>
        ''' <returns>Aufbausystem,</returns>
        Public Property sKantelAufbau() As Byte20
            Get
                Return Me.m_sKantelAufbau
            End Get
            Set(ByVal value As Byte20)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_sKantelAufbau = value
            End Set
        End Property
        ''' <summary>
        ''' A single Byte20, while sKantelAufbauDetail is its 27-element array counterpart.
        ''' </summary>
        Private m_sKantelAufbau As New Byte20


        ''' <summary>
        ''' 
        ''' FFB Kalkulation ( GRD ) Staffel ( Archiv )
        ''' </summary>
        ''' <value>Staffel ( Archiv )</value>
        ''' <returns>Staffel ( Archiv )</returns>
        Public Property iAbdeckSpr45() As Byte2
            Get
                Return Me.m_iAbdeckSpr45
            End Get
            Set(ByVal value As Byte2)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_iAbdeckSpr45 = value
            End Set
        End Property
        ''' <summary>
        ''' Single Byte2.
        ''' </summary>
        Private m_iAbdeckSpr45 As New Byte2

        ''' <summary>
        ''' 
        ''' FFB Kalkulation ( GRD ) Kopplung Holz/Alu // wie Holz
        ''' </summary>
        ''' <value>Kopplung Holz/Alu // wie Holz</value>
        ''' <returns>Kopplung Holz/Alu // wieHolz</returns>
        Public Property iKopplungHolzaluWieHolz() As Byte2
            Get
                Return Me.m_iKopplungHolzaluWieHolz
            End Get
            Set(ByVal value As Byte2)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_iKopplungHolzaluWieHolz = value
            End Set
        End Property
        ''' <summary>
        ''' Single Byte2.
        ''' </summary>
        Private m_iKopplungHolzaluWieHolz As New Byte2


        '*** Abdeckungplatte Informationen

        ''' <summary>
        ''' 
        ''' FFB Kalkulation ( GRD )) Abdeckungen Kennung
        ''' Plattenbezeichnung a = r. Platte
        ''' </summary>
        ''' <value>Abdeckungen Kennung</value>
        ''' <returns>Abdeckungen Kennung</returns>
        Public Property iAbdeckKennung() As Byte2()
            Get
                Return Me.m_iAbdeckKennung
            End Get
            Set(ByVal value As Byte2())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                If Me.m_iAbdeckKennung.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, Me.m_iAbdeckKennung, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' Three Byte2 elements.
        ''' </summary>
        Private m_iAbdeckKennung(2) As Byte2

        ''' <summary>
        ''' 
        ''' Frei      0  - 132
        ''' </summary>
        ''' <value>Frei (Archiv)</value>
        ''' <returns>Frei (Archiv)</returns>
        Public Property sHolzFrei() As Byte1()
            Get
                Return Me.m_sHolzFrei
            End Get
            Set(ByVal value As Byte1())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                ' Only a 133-element array passes.
                If Me.m_sHolzFrei.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, Me.m_sHolzFrei, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' Upper bound 132 gives 133 Byte1 elements, indices 0 to 132.
        ''' </summary>
        Private m_sHolzFrei(132) As Byte1

#End Region


#Region " 11 Kunststoff "

        ''' <summary>
        ''' 
        ''' Profilgruppe
        ''' 
        ''' Kal_GrdKst/ProfilGrp
        ''' </summary>
        ''' <value>Profilgruppe</value>
        ''' <returns>Profilgruppe</returns>
        Public Property sKunstProfGruppe() As Byte20
            Get
                Return Me.m_sKunstProfGruppe
            End Get
            Set(ByVal value As Byte20)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_sKunstProfGruppe = value
            End Set
        End Property
        ''' <summary>
        ''' Byte20, first item of the plastic region.
        ''' </summary>
        Private m_sKunstProfGruppe As New Byte20


        ''' <summary>
        ''' 
        ''' Serie
        ''' 
        '''Verweis auf GrdPrfKst
        ''' </summary>
        ''' <value>Serie</value>
        ''' <returns>Serie</returns>
        Public Property sKunstSerie() As Byte20
            Get
                Return Me.m_sKunstSerie
            End Get
            Set(ByVal value As Byte20)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_sKunstSerie = value
            End Set
        End Property
        ''' <summary>
        ''' Byte20 key.
        ''' </summary>
        Private m_sKunstSerie As New Byte20

        ''' <summary>
        ''' 
        ''' Rahmensystem
        ''' 
        ''' Verweis auf GrdPrfKst
        ''' </summary>
        ''' <value>Rahmensystem</value>
        ''' <returns>Rahmensystem</returns>
        Public Property sKunstRahmensystem() As Byte20
            Get
                Return Me.m_sKunstRahmensystem
            End Get
            Set(ByVal value As Byte20)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_sKunstRahmensystem = value
            End Set
        End Property
        ''' <summary>
        ''' Byte20 key.
        ''' </summary>
        Private m_sKunstRahmensystem As New Byte20


        ''' <summary>
        ''' 
        ''' Flügelsystem
        ''' 
        ''' Verweis auf GrdPrfKst
        ''' </summary>
        ''' <value>Flügelsystem</value>
        ''' <returns>Flügelsystem</returns>
        Public Property sKunstFluegelsystem() As Byte20
            Get
                Return Me.m_sKunstFluegelsystem
            End Get
            Set(ByVal value As Byte20)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_sKunstFluegelsystem = value
            End Set
        End Property
        ''' <summary>
        ''' Byte20 key.
        ''' </summary>
        Private m_sKunstFluegelsystem As New Byte20


        ''' <summary>
        ''' 
        ''' Flügelsystem als Fibesystem
        ''' 
        ''' Verweis auf GrdPrfKst
        ''' </summary>
        ''' <value>Flügelsystem als Fibesystem</value>
        ''' <returns>Flügelsystem als Fibesystem</returns>
        Public Property sKunstFluegelsystemFib() As Byte20
            Get
                Return Me.m_sKunstFluegelsystemFib
            End Get
            Set(ByVal value As Byte20)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_sKunstFluegelsystemFib = value
            End Set
        End Property
        ''' <summary>
        ''' Byte20 key, the Fibe counterpart of sKunstFluegelsystem.
        ''' </summary>
        Private m_sKunstFluegelsystemFib As New Byte20


        ''' <summary>
        ''' 
        ''' Verstärkungsvariante
        ''' 
        ''' Kal_GrdKst/VerstVar
        ''' </summary>
        ''' <value>Verstärkungsvariante</value>
        ''' <returns>Verstärkungsvariante</returns>
        Public Property sKunstVerstVar() As Byte20
            Get
                Return Me.m_sKunstVerstVar
            End Get
            Set(ByVal value As Byte20)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_sKunstVerstVar = value
            End Set
        End Property
        ''' <summary>
        ''' Byte20 key.
        ''' </summary>
        Private m_sKunstVerstVar As New Byte20


        ''' <summary>
        ''' 
        ''' Verglasungsvariante
        ''' 
        ''' Kal_GrdKst/VglVar
        ''' </summary>
        ''' <value>Verglasungsvariante</value>
        ''' <returns>Verglasungsvariante</returns>
        Public Property sKunstVglVar() As Byte20
            Get
                Return Me.m_sKunstVglVar
            End Get
            Set(ByVal value As Byte20)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_sKunstVglVar = value
            End Set
        End Property
        ''' <summary>
        ''' Byte20 key.
        ''' </summary>
        Private m_sKunstVglVar As New Byte20


        ''' <summary>
        ''' 
        ''' Verglasungstabelle
        ''' 
        ''' Kal_GrdKst/VglTab
        ''' </summary>
        ''' <value>Verglasungstabelle</value>
        ''' <returns>Verglasungstabelle</returns>
        Public Property sKunstVgTab() As Byte20
            Get
                Return Me.m_sKunstVgTab
            End Get
            Set(ByVal value As Byte20)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_sKunstVgTab = value
            End Set
        End Property
        ''' <summary>
        ''' Byte20 key.
        ''' </summary>
        Private m_sKunstVgTab As New Byte20

        ''' <summary>
        ''' 
        ''' Verglasungstabelle Fibe
        ''' 
        ''' Kal_GrdKst/VglTabFib
        ''' </summary>
        ''' <value>Verglasungstabelle</value>
        ''' <returns>Verglasungstabelle</returns>
        Public Property sKunstVgTabFib() As Byte20
            Get
                Return Me.m_sKunstVgTabFib
            End Get
            Set(ByVal value As Byte20)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_sKunstVgTabFib = value
            End Set
        End Property
        ''' <summary>
        ''' Byte20 key.
        ''' </summary>
        Private m_sKunstVgTabFib As New Byte20


        ''' <summary>
        ''' 
        ''' Dichtungssystem über Evinummer
        ''' 
        ''' GrdPrfKst/EvNummer
        ''' </summary>
        ''' <value>Dichtungssystem über Evinummer</value>
        ''' <returns>Dichtungssystem über Evinummer</returns>
        Public Property sDichtSys() As Byte20
            Get
                Return Me.m_sDichtSys
            End Get
            Set(ByVal value As Byte20)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_sDichtSys = value
            End Set
        End Property
        ''' <summary>
        ''' A single Byte20, while the corner joint system next to it is an array.
        ''' </summary>
        Private m_sDichtSys As New Byte20


        ''' <summary>
        ''' 
        ''' Eckverbindungssystem  über Evinummer
        ''' 
        ''' GrdPrfKst/EvNummer
        ''' </summary>
        ''' <value>Eckverbindungssystem  über Evinummer</value>
        ''' <returns>Eckverbindungssystem  über Evinummer</returns>
        Public Property sKunstEvSystem() As Byte20()
            Get
                Return Me.m_sKunstEvSystem
            End Get
            Set(ByVal value As Byte20())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                If Me.m_sKunstEvSystem.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, Me.m_sKunstEvSystem, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' Upper bound 1 gives two Byte20 elements.
        ''' </summary>
        Private m_sKunstEvSystem(1) As Byte20


        ''' <summary>
        ''' 
        ''' Ausführung
        ''' Max 10
        ''' quasi eine feine Farbfeld (FF_Farbe) 
        ''' 
        ''' Unterliegt der Speicherart
        ''' </summary>
        ''' <value>Ausführung</value>
        ''' <returns>Ausführung</returns>
        Public Property sAusf() As Byte4S()
            Get
                Return Me.m_sAusf
            End Get
            Set(ByVal value As Byte4S())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                ' Exactly ten elements pass, matching the maximum of ten.
                If Me.m_sAusf.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, Me.m_sAusf, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' Upper bound 9 gives ten Byte4S elements.
        ''' </summary>
        Private m_sAusf(9) As Byte4S


        ''' <summary>
        ''' 
        ''' Ausführung als Text
        ''' Max 10
        ''' Text Feinfarbe
        ''' </summary>
        ''' <value>Ausführung als Text</value>
        ''' <returns>Ausführung als Text</returns>
        Public Property sAusfText() As Byte65()
            Get
                Return Me.m_sAusfText
            End Get
            Set(ByVal value As Byte65())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                If Me.m_sAusfText.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, Me.m_sAusfText, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' Ten Byte65 texts, the same count as sAusf.
        ''' </summary>
        Private m_sAusfText(9) As Byte65

        ''' <summary>
        ''' 
        ''' FFB Kalkulation  ( GRD  ) Lacke/Lasur innen als Text
        ''' Max 4
        ''' </summary>
        ''' <value>Lacke/Lasur innen als Text</value>
        ''' <returns>Lacke/Lasur innen als Text</returns>
        Public Property sAusfTextI() As Byte25()
            Get
                Return Me.m_sAusfTextI
            End Get
            Set(ByVal value As Byte25())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                If Me.m_sAusfTextI.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, Me.m_sAusfTextI, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' Upper bound 3 gives four Byte25 elements.
        ''' </summary>
        Private m_sAusfTextI(3) As Byte25


        ''' <summary>
        ''' Outer counterpart of sAusfTextI with four Byte25 elements, serialized directly after it.
        ''' </summary>
        Public Property sAusfTextA() As Byte25()
            Get
                Return Me.m_sAusfTextA
            End Get
            Set(ByVal value As Byte25())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                ' Only a four-element array passes.
                If Me.m_sAusfTextA.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, Me.m_sAusfTextA, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' Upper bound 3 gives four Byte25 elements.
        ''' </summary>
        Private m_sAusfTextA(3) As Byte25


        ''' <summary>
        ''' 
        ''' FFB Kalkulation ( GRD) Ralton  innen
        ''' </summary>
        ''' <value>Ralton  innen</value>
        ''' <returns>Ralton  innen</returns>
        Public Property sRaltonInnen() As Byte15()
            Get
                Return Me.m_sRaltonInnen
            End Get
            Set(ByVal value As Byte15())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                If Me.m_sRaltonInnen.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, Me.m_sRaltonInnen, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' Four Byte15 elements; the constructor initializes it through this m_ field.
        ''' </summary>
        Private m_sRaltonInnen(3) As Byte15

        ''' <summary>
        ''' Outer counterpart of sRaltonInnen with four Byte15 elements, serialized directly after
        ''' it.
        ''' </summary>
        Public Property sRaltonAussen() As Byte15()
            Get
                Return Me.m_sRaltonAussen
            End Get
            Set(ByVal value As Byte15())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                ' Only a four-element array passes.
                If Me.m_sRaltonAussen.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, Me.m_sRaltonAussen, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' Upper bound 3 gives four Byte15 elements.
        ''' </summary>
        Private m_sRaltonAussen(3) As Byte15


        '*** Details Lacke Lasuren

        ''' <summary>
        ''' 
        ''' FFB Kalkulation ( GRD ) Palette
        ''' </summary>
        ''' <value>Palette</value>
        ''' <returns>Palette</returns>
        Public Property sPalGll() As Byte25(,)
            Get
                Return Me.m_sPalGll
            End Get
            Set(ByVal value As Byte25(,))
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                If Me.m_sPalGll.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, Me.m_sPalGll, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' Bounds (2, 1) give a 3 by 2 array of six Byte25.
        ''' </summary>
        Private m_sPalGll(2, 1) As Byte25


        ''' <summary>
        ''' 
        ''' FFB Kalkulation ( GRD ) Attribut
        ''' </summary>
        ''' <value>Attribut</value>
        ''' <returns>Attribut</returns>
        Public Property sAttrGll() As Byte20(,)
            Get
                Return Me.m_sAttrGll
            End Get
            Set(ByVal value As Byte20(,))
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                If Me.m_sAttrGll.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, Me.m_sAttrGll, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' 3 by 2 Byte20 array.
        ''' </summary>
        Private m_sAttrGll(2, 1) As Byte20


        ''' <summary>
        ''' 
        ''' FFB Kalkulation ( GRD) Ralton 
        ''' </summary>
        ''' <value>Ralton </value>
        ''' <returns>Ralton </returns>
        Public Property sRaltonGll() As Byte15(,)
            Get
                Return Me.m_sRaltonGll
            End Get
            Set(ByVal value As Byte15(,))
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                If Me.m_sRaltonGll.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, Me.m_sRaltonGll, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' 3 by 2 Byte15 array.
        ''' </summary>
        Private m_sRaltonGll(2, 1) As Byte15


        ''' <summary>
        ''' 
        ''' FFB Kalkulation (GRD ) Mawi Hand 
        ''' </summary>
        ''' <value>Mawi Hand </value>
        ''' <returns>Mawi Hand </returns>
        Public Property iMawiHandGll() As Byte2(,)
            Get
                Return Me.m_iMawiHandGll
            End Get
            Set(ByVal value As Byte2(,))
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                If Me.m_iMawiHandGll.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, Me.m_iMawiHandGll, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' 3 by 2 Byte2 array.
        ''' </summary>
        Private m_iMawiHandGll(2, 1) As Byte2


        '*** Einfarbiglasur

        ''' <summary>
        ''' 
        ''' FFB Kalkulation ( GRD ) Einfarbig 1 Palette
        ''' </summary>
        ''' <value>Einfarbig 1 Palette</value>
        ''' <returns>Einfarbig 1 Palette</returns>
        Public Property sPal1farbig() As Byte25(,)
            Get
                Return Me.m_sPal1farbig
            End Get
            Set(ByVal value As Byte25(,))
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                If Me.m_sPal1farbig.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, Me.m_sPal1farbig, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' Bounds (2, 2) give a 3 by 3 array of nine Byte25.
        ''' </summary>
        Private m_sPal1farbig(2, 2) As Byte25


        ''' <summary>
        ''' 
        ''' FFB Kalkulation ( GRD ) Attribut
        ''' </summary>
        ''' <value>Attribut Einfarbig 1</value>
        ''' <returns>Attribut Einfarbig 1</returns>
        Public Property sAttr1farbig() As Byte20(,)
            Get
                Return Me.m_sAttr1farbig
            End Get
            Set(ByVal value As Byte20(,))
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                If Me.m_sAttr1farbig.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, Me.m_sAttr1farbig, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' 3 by 3 Byte20 array.
        ''' </summary>
        Private m_sAttr1farbig(2, 2) As Byte20


        ''' <summary>
        ''' 
        ''' FFB Kalkulation ( GRD ) Ralton 
        ''' </summary>
        ''' <value>Ralton </value>
        ''' <returns>Ralton </returns>
        Public Property sRalton1farbig() As Byte15(,)
            Get
                Return Me.m_sRalton1farbig
            End Get
            Set(ByVal value As Byte15(,))
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                If Me.m_sRalton1farbig.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, Me.m_sRalton1farbig, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' 3 by 3 Byte15 array.
        ''' </summary>
        Private m_sRalton1farbig(2, 2) As Byte15


        ''' <summary>
        ''' 
        ''' FFB Kalkulation (GRD ) Mawi Hand 
        ''' </summary>
        ''' <value>Mawi Hand </value>
        ''' <returns>Mawi Hand</returns>
        Public Property iMawiHand1farbig() As Byte2(,)
            Get
                Return Me.m_iMawiHand1farbig
            End Get
            Set(ByVal value As Byte2(,))
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                If Me.m_iMawiHand1farbig.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, Me.m_iMawiHand1farbig, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' 3 by 3 Byte2 array.
        ''' </summary>
        Private m_iMawiHand1farbig(2, 2) As Byte2


        '*** Ausführung für Verglasungspreisrichtung
        ''' <summary>
        ''' 
        ''' VGPRE UNGSR. RICHT.  Veredelung Absteckung
        ''' </summary>
        ''' <value>Vereldelung Absteckung</value>
        ''' <returns>Veredelung Absteckung</returns>
        Public Property sVwAusfBld() As Byte4S(,,)
            Get
                Return Me.m_sVwAusfBld
            End Get
            Set(ByVal value As Byte4S(,,))
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                ' For this three-dimensional array the length check compares 90 elements; a
                ' 90-element array of the same rank but another shape passes, and Array.Copy fills
                ' the target in row-major order.
                If Me.m_sVwAusfBld.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, Me.m_sVwAusfBld, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' Bounds (4, 2, 5) give 5 × 3 × 6 = 90 Byte4S.
        ''' </summary>
        Private m_sVwAusfBld(4, 2, 5) As Byte4S

        ''' <summary>
        ''' Two-dimensional Byte4S array serialized between sVwAusfBld and sVwAusfSpr; the setter
        ''' takes only 30-element arrays of rank two.
        ''' </summary>
        Public Property sVwAusfFlg() As Byte4S(,)
            Get
                Return Me.m_sVwAusfFlg
            End Get
            Set(ByVal value As Byte4S(,))
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                If Me.m_sVwAusfFlg.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, Me.m_sVwAusfFlg, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' Bounds (2, 9) give 3 × 10 = 30 Byte4S.
        ''' </summary>
        Private m_sVwAusfFlg(2, 9) As Byte4S

        ''' <summary>
        ''' Three-dimensional Byte4S array; the setter requires 30 elements and rank three.
        ''' </summary>
        Public Property sVwAusfSpr() As Byte4S(,,)
            Get
                Return Me.m_sVwAusfSpr
            End Get
            Set(ByVal value As Byte4S(,,))
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                If Me.m_sVwAusfSpr.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, Me.m_sVwAusfSpr, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' Bounds (1, 2, 4) give 2 × 3 × 5 = 30 Byte4S.
        ''' </summary>
        Private m_sVwAusfSpr(1, 2, 4) As Byte4S


        ''' <summary>
        ''' 
        ''' FFB Kalkulation ( GRD ) Sprossenvarianten
        ''' Wiener. Teilsprossen aufgeschlüsselt in (Rund/eckig)
        ''' </summary>
        ''' <value>Sprossenvarianten Max 2 </value>
        ''' <returns>Sprossenvarianten Max 2</returns>
        Public Property sKunstSprVar() As Byte3()
            Get
                Return Me.m_sKunstSprVar
            End Get
            Set(ByVal value As Byte3())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                If Me.m_sKunstSprVar.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, Me.m_sKunstSprVar, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' Upper bound 1 gives two Byte3 elements.
        ''' </summary>
        Private m_sKunstSprVar(1) As Byte3

        ''' <summary>
        ''' 
        ''' FFB Kalkulation ( GRD ) Wiener Nummer
        ''' bei Wienersprosse nach Variante ( runde /eckig)bestimmen.
        ''' </summary>
        ''' <value>Wiener Nummer</value>
        ''' <returns>Wiener Nummer""</returns>
        Public Property iKunstWienerNr() As Byte2()
            Get
                Return Me.m_iKunstWienerNr
            End Get
            Set(ByVal value As Byte2())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                If Me.m_iKunstWienerNr.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, Me.m_iKunstWienerNr, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' Two Byte2 elements.
        ''' </summary>
        Private m_iKunstWienerNr(1) As Byte2


        '*** Einzelheiten Kunststoff

        ''' <summary>
        ''' 
        ''' FFB Kalkulation ( GRD ) Wiener Farbe
        ''' </summary>
        ''' <value>Wiener Farbe</value>
        ''' <returns>Wiener Farbe</returns>
        Public Property iKunstWienerFarbNr() As Byte2()
            Get
                Return Me.m_iKunstWienerFarbNr
            End Get
            Set(ByVal value As Byte2())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                If Me.m_iKunstWienerFarbNr.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, Me.m_iKunstWienerFarbNr, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' Two Byte2 elements.
        ''' </summary>
        Private m_iKunstWienerFarbNr(1) As Byte2


        '*** Einzelheiten Aufdoppelung Rahmen

        ''' <summary>
        ''' 
        ''' FFB Kalkulation ( GRD ) Vermassung Aufdoppelung
        ''' </summary>
        ''' <value>Vermassung Aufdoppelung</value>
        ''' <returns>Vermassung Aufdoppelung</returns>
        Public Property iKunstVermAufd() As Byte2
            Get
                Return Me.m_iKunstVermAufd
            End Get
            Set(ByVal value As Byte2)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_iKunstVermAufd = value
            End Set
        End Property
        ''' <summary>
        ''' A single Byte2 ahead of the 16-element doubling arrays.
        ''' </summary>
        Private m_iKunstVermAufd As New Byte2


        ''' <summary>
        ''' 
        ''' FFB Kalkulation ( GRD ) Lage Aufdoppelung
        ''' </summary>
        ''' <value>Lage Aufdoppelung</value>
        ''' <returns>Lage Aufdoppelung</returns>
        Public Property iKunstAufdLage() As Byte2()
            Get
                Return Me.m_iKunstAufdLage
            End Get
            Set(ByVal value As Byte2())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                If Me.m_iKunstAufdLage.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, Me.m_iKunstAufdLage, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' 16 Byte2 elements.
        ''' </summary>
        Private m_iKunstAufdLage(15) As Byte2


        ''' <summary>
        ''' 
        ''' FFB Kalkulation ( GRD)  Aufdoppelung
        ''' </summary>
        ''' <value>Aufdoppelungsprofil</value>
        ''' <returns>Aufdoppelungsprofil</returns>
        Public Property sKunstAufdProf() As Byte20()
            Get
                Return Me.m_sKunstAufdProf
            End Get
            Set(ByVal value As Byte20())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                If Me.m_sKunstAufdProf.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, Me.m_sKunstAufdProf, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' 16 Byte20 elements; here the profiles are Byte20, whereas the wood version uses Byte11.
        ''' </summary>
        Private m_sKunstAufdProf(15) As Byte20


        ''' <summary>
        ''' 
        ''' FFB Kalkulation ( GRD ) Breite
        ''' </summary>
        ''' <value>Breite</value>
        ''' <returns>Breite</returns>
        Public Property eKunstAufdBr() As Byte4()
            Get
                Return Me.m_eKunstAufdBr
            End Get
            Set(ByVal value As Byte4())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                If Me.m_eKunstAufdBr.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, Me.m_eKunstAufdBr, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' 16 Byte4 elements.
        ''' </summary>
        Private m_eKunstAufdBr(15) As Byte4

        ''' <summary>
        ''' 
        ''' FFB Kalkulation ( GRD ) Aufdoppelungs Verbindung
        ''' </summary>
        ''' <value>Verbidungssystem unterer /linker Anschlag</value>
        ''' <returns>Verbidungssystem unterer /linker Anschlag</returns>
        Public Property sKunstAufdVerbLU() As Byte3()
            Get
                Return Me.m_sKunstAufdVerbLU
            End Get
            Set(ByVal value As Byte3())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                If Me.m_sKunstAufdVerbLU.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, Me.m_sKunstAufdVerbLU, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' 16 Byte3 elements.
        ''' </summary>
        Private m_sKunstAufdVerbLU(15) As Byte3


        ''' <summary>
        ''' 
        ''' FFB Kalkulation ( GRD ) Aufdoppelungs Verbindung
        ''' </summary>
        ''' <value>Verbidungssystem oberer /rechter Anschlag</value>
        ''' <returns>Verbidungssystem oberer /rechter Anschlag</returns>
        Public Property sKunstAufdVerbRO() As Byte3()
            Get
                Return Me.m_sKunstAufdVerbRO
            End Get
            Set(ByVal value As Byte3())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                If Me.m_sKunstAufdVerbRO.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, Me.m_sKunstAufdVerbRO, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' 16 Byte3 elements, the counterpart of sKunstAufdVerbLU.
        ''' </summary>
        Private m_sKunstAufdVerbRO(15) As Byte3


        ''' <summary>
        ''' 
        ''' FFB Kalkulation ( GRD )Fenster/Türsystem
        ''' 0 - Klassisch
        ''' 1 - Luftdicht geklebt
        ''' 2 - System Oslo
        ''' </summary>
        ''' <value>Fenster/Türsystem</value>
        ''' <returns>Fenster/Türsystem</returns>
        Public Property iKunstFSsystem() As Byte2
            Get
                Return Me.m_iKunstFSsystem
            End Get
            Set(ByVal value As Byte2)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                ' Any Byte2 other than Nothing is stored; the values 0 to 2 are not enforced.
                Me.m_iKunstFSsystem = value
            End Set
        End Property
        ''' <summary>
        ''' Single Byte2.
        ''' </summary>
        Private m_iKunstFSsystem As New Byte2


        ''' <summary>
        ''' 
        ''' FFB Kalkulation ( GRD) Preistabelle Kunststoffkalkulation 
        ''' </summary>
        ''' <value>Preistabelle Kunststoffkalkulation</value>
        ''' <returns>Preistabelle Kunststoffkalkulation</returns>
        Public Property iKgPreis() As Byte2
            Get
                Return Me.m_iKgPreis
            End Get
            Set(ByVal value As Byte2)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_iKgPreis = value
            End Set
        End Property
        ''' <summary>
        ''' Byte2, whereas eKgPreis further down is a Byte4.
        ''' </summary>
        Private m_iKgPreis As New Byte2


        ''' <summary>
        ''' 
        ''' FFB Kalkulation ( GRD ) Sprossenart mit F/T//( GRD) bezogen
        ''' </summary>
        ''' <value>Sprossenart mit F/T</value>
        ''' <returns>Sprossenart mit F/T</returns>
        Public Property iKunstSprKombi() As Byte2
            Get
                Return Me.m_iKunstSprKombi
            End Get
            Set(ByVal value As Byte2)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_iKunstSprKombi = value
            End Set
        End Property
        ''' <summary>
        ''' Single Byte2.
        ''' </summary>
        Private m_iKunstSprKombi As New Byte2


        ''' <summary>
        ''' 
        ''' FFB Kalkulation ( GRD ) Kostengruppe
        ''' </summary>
        ''' <value>Kostengruppe</value>
        ''' <returns>Kostengruppe</returns>
        Public Property eKgPreis() As Byte4
            Get
                Return Me.m_eKgPreis
            End Get
            Set(ByVal value As Byte4)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_eKgPreis = value
            End Set
        End Property
        ''' <summary>
        ''' Byte4, serialized after iKunstSprKombi.
        ''' </summary>
        Private m_eKgPreis As New Byte4


        ''' <summary>
        ''' 
        ''' FFB Kalkulation  (GRD ) Mawihand innen (Transferfarbe)
        ''' </summary>
        ''' <value>Mawihand innen (Transferfarbe)</value>
        ''' <returns>Mawihand innen (Transferfarbe)</returns>
        Public Property iAusfMawiHand() As Byte2()
            Get
                Return Me.m_iAusfMawiHand
            End Get
            Set(ByVal value As Byte2())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                If Me.m_iAusfMawiHand.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, Me.m_iAusfMawiHand, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' Upper bound 3 gives four Byte2 elements.
        ''' </summary>
        Private m_iAusfMawiHand(3) As Byte2


        ''' <summary>
        ''' 
        ''' FFB Kalkulation  (GRD ) Verstärkung
        ''' Die Varianten folgen den grafischen Darstellungen im Bild GRD
        ''' 	0	keine
        ''' 	1	Einseitig mit Distanz-Verstärkung
        ''' 	2	Zweiseitig mit Distanz-Verstärkung
        ''' 	3	Mehrfache Distanz-Verstärkung 
        ''' </summary>
        ''' <value>Verstärkung</value>
        ''' <returns>Verstärkung</returns>
        Public Property iVerstKategorie() As Byte2
            Get
                Return Me.m_iVerstKategorie
            End Get
            Set(ByVal value As Byte2)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_iVerstKategorie = value
            End Set
        End Property
        ''' <summary>
        ''' Single Byte2; the categories 0 to 3 listed above are not checked.
        ''' </summary>
        Private m_iVerstKategorie As New Byte2


        ''' <summary>
        ''' 
        ''' FFB Kalkulation ( GRD ) Palette innen / außen
        ''' </summary>
        ''' <value>Palette innen</value>
        ''' <returns>Palette innen</returns>
        Public Property sKunstPaletteI() As Byte20()
            Get
                Return Me.m_sKunstPaletteI
            End Get
            Set(ByVal value As Byte20())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                If Me.m_sKunstPaletteI.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, Me.m_sKunstPaletteI, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' Upper bound 2 gives three Byte20 elements.
        ''' </summary>
        Private m_sKunstPaletteI(2) As Byte20

        ''' <summary>
        ''' FFB Kalkulation ( GRD ) Palette innen / außen
        ''' </summary>
        ''' <value>Palette außen</value>
        ''' <returns>Palette außen</returns>
        Public Property sKunstPaletteA() As Byte20()
            Get
                Return Me.m_sKunstPaletteA
            End Get
            Set(ByVal value As Byte20())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                If Me.m_sKunstPaletteA.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, Me.m_sKunstPaletteA, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' Three Byte20 elements.
        ''' </summary>
        Private m_sKunstPaletteA(2) As Byte20


        ''' <summary>
        ''' 
        ''' FFB Kalkulation ( GRD )Kunststoff Mawihand(e) innen /aussen 
        ''' 	MT - Malerweiss
        ''' </summary>
        ''' <value>Mawihand innen </value>
        ''' <returns> Mawihand innen </returns>
        Public Property iKunstPaletteHandI() As Byte2()
            Get
                Return Me.m_iKunstPaletteHandI
            End Get
            Set(ByVal value As Byte2())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                If Me.m_iKunstPaletteHandI.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, Me.m_iKunstPaletteHandI, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' Three Byte2 elements.
        ''' </summary>
        Private m_iKunstPaletteHandI(2) As Byte2

        ''' <summary>
        ''' 
        ''' FFB Kalkulation ( GRD )Kunststoff Mawihand(e) innen /aussen 
        ''' 	MT - Malerweiss
        ''' </summary>
        ''' <value>Mawihand innen /aussen </value>
        ''' <returns> Mawihand innen /aussen </returns>
        Public Property iKunstPaletteHandA() As Byte2()
            Get
                Return Me.m_iKunstPaletteHandA
            End Get
            Set(ByVal value As Byte2())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                If Me.m_iKunstPaletteHandA.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, Me.m_iKunstPaletteHandA, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' Three Byte2 elements.
        ''' </summary>
        Private m_iKunstPaletteHandA(2) As Byte2


        ''' <summary>
        ''' 
        ''' FFB Kalkulation ( GRD ) Kennung Windlast
        ''' 1 - Wlast
        ''' </summary>
        ''' <value>Kennung Windlast</value>
        ''' <returns>Kennung Windlast</returns>
        Public Property sWindlastKennung() As Byte50
            Get
                Return Me.m_sWindlastKennung
            End Get
            Set(ByVal value As Byte50)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_sWindlastKennung = value
            End Set
        End Property
        ''' <summary>
        ''' Byte50, the widest single text of the plastic region.
        ''' </summary>
        Private m_sWindlastKennung As New Byte50

        ''' <summary>
        ''' 
        ''' FFB Kalkulation ( GRD  ) Kunststoff Rollofarben
        ''' </summary>
        ''' <value>Kunststoff Rollofarben</value>
        ''' <returns>Kunststoff Rollofarben</returns>
        Public Property tKunstRollFarben() As UMGrdKunstFarbe()
            Get
                Return Me.m_tKunstRollFarben
            End Get
            Set(ByVal value As UMGrdKunstFarbe())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                ' Exactly eight elements pass.
                If Me.m_tKunstRollFarben.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, Me.m_tKunstRollFarben, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' Upper bound 7 gives eight UMGrdKunstFarbe.
        ''' </summary>
        Private m_tKunstRollFarben(7) As UMGrdKunstFarbe

        ''' <summary>
        ''' 
        ''' FFB Kalkulation ( GRD ) Kunststoffrollo Details Farben
        ''' </summary>
        ''' <value>Kunsstoffrollo Details Farben</value>
        ''' <returns>Kunststoffrollo Details Farben</returns>
        Public Property sRollKunstDetailFarben() As Byte4S(,)
            Get
                Return Me.m_sRollKunstDetailFarben
            End Get
            Set(ByVal value As Byte4S(,))
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                If Me.m_sRollKunstDetailFarben.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, Me.m_sRollKunstDetailFarben, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' Bounds (1, 2) give a 2 by 3 array of six Byte4S.
        ''' </summary>
        Private m_sRollKunstDetailFarben(1, 2) As Byte4S


        ''' <summary>
        ''' 
        ''' Anzahl der IPS-Chips je Profil
        ''' Default: 0 oder 1
        ''' 
        ''' Anzahl der Informationsträger Chips (Siehe informationsträger tafel 1 - 50)
        ''' Pro Tafel (max 4 Tafeln) pro Artikel zulässig: Bedeutet: Je Profil
        ''' </summary>
        ''' <value>IPS Chip</value>
        ''' <returns>IPS Chip</returns>
        Public Property iIPSChip() As Byte2
            Get
                Return Me.m_iIPSChip
            End Get
            Set(ByVal value As Byte2)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_iIPSChip = value
            End Set
        End Property
        ''' <summary>
        ''' Single Byte2 count; no upper limit is checked here.
        ''' </summary>
        Private m_iIPSChip As New Byte2


        ''' <summary>
        ''' 
        ''' Frei
        ''' </summary>
        ''' <value>Frei</value>
        ''' <returns>Frei</returns>
        Public Property sKunstFrei() As Byte1()
            Get
                Return Me.m_sKunstFrei
            End Get
            Set(ByVal value As Byte1())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                If Me.m_sKunstFrei.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, Me.m_sKunstFrei, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' Upper bound 28 gives 29 Byte1 elements.
        ''' </summary>
        Private m_sKunstFrei(28) As Byte1

#End Region


#Region " 12 Rolladen "

        ''' <summary>
        ''' Hersteller Des Rollladens
        ''' </summary>
        ''' <value>Hersteller</value>
        ''' <returns>Hersteller</returns>
        Public Property sRolladenhersteller() As Byte20
            Get
                Return Me.m_sRolladenhersteller
            End Get
            Set(ByVal value As Byte20)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_sRolladenhersteller = value
            End Set
        End Property
        ''' <summary>
        ''' Byte20, first item of the roller shutter region.
        ''' </summary>
        Private m_sRolladenhersteller As New Byte20


        ''' <summary>
        ''' Das System welches der Hersteller hat
        ''' </summary>
        ''' <value>System</value>
        ''' <returns>System</returns>
        Public Property sRolladensystem() As Byte20
            Get
                Return Me.m_sRolladensystem
            End Get
            Set(ByVal value As Byte20)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_sRolladensystem = value
            End Set
        End Property
        ''' <summary>
        ''' Byte20.
        ''' </summary>
        Private m_sRolladensystem As New Byte20

        ''' <summary>
        ''' Rollpanzer Ansoben
        ''' </summary>
        ''' <value>Rollpanzer Ansoben</value>
        ''' <returns>Rollpanzer Ansoben</returns>
        Public Property sRolladenansoben() As Byte20
            Get
                Return Me.m_sRolladenansoben
            End Get
            Set(ByVal value As Byte20)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_sRolladenansoben = value
            End Set
        End Property
        ''' <summary>
        ''' Byte20.
        ''' </summary>
        Private m_sRolladenansoben As New Byte20


        ''' <summary>
        ''' Rolladenpanzer Ansunten
        ''' </summary>
        ''' <value>geht auch getrennt an Achse</value>
        ''' <returns>geht auch getrennt an Achse</returns>
        Public Property sRolladenansunten() As Byte20
            Get
                Return Me.m_sRolladenansunten
            End Get
            Set(ByVal value As Byte20)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_sRolladenansunten = value
            End Set
        End Property
        ''' <summary>
        ''' Byte20.
        ''' </summary>
        Private m_sRolladenansunten As New Byte20


        ''' <summary>
        ''' Führungsseitlich
        ''' </summary>
        ''' <value>Führungsseitlich</value>
        ''' <returns>Führungsseitlich</returns>
        Public Property eFuehrungseitlich() As Byte4
            Get
                Return Me.m_eFuehrungseitlich
            End Get
            Set(ByVal value As Byte4)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_eFuehrungseitlich = value
            End Set
        End Property
        ''' <summary>
        ''' A single Byte4.
        ''' </summary>
        Private m_eFuehrungseitlich As New Byte4

        ''' <summary>
        ''' Gurtbreite (max 5 zulässig) Gurtbreiten Rolladen
        ''' </summary>
        ''' <value>Gurtbreite</value>
        ''' <returns>Gurtbreite</returns>
        Public Property eRolladenmasse() As Byte4()
            Get
                Return Me.m_eRolladenmasse
            End Get
            Set(ByVal value As Byte4())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                ' Exactly five elements pass, matching the limit of five belt widths.
                If Me.m_eRolladenmasse.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, Me.m_eRolladenmasse, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' Upper bound 4 gives five Byte4 elements.
        ''' </summary>
        Private m_eRolladenmasse(4) As Byte4


        ''' <summary>
        ''' Vermassung Rollladen
        ''' 0 = Max Maß
        ''' 1 = Lichtmaß
        ''' </summary>
        ''' <value>Vermassung Lage</value>
        ''' <returns>Vermassung Lage</returns>
        Public Property iRolladenvermassung() As Byte2
            Get
                Return Me.m_iRolladenvermassung
            End Get
            Set(ByVal value As Byte2)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_iRolladenvermassung = value
            End Set
        End Property
        ''' <summary>
        ''' Single Byte2; the 0 and 1 meanings are not enforced.
        ''' </summary>
        Private m_iRolladenvermassung As New Byte2


        ''' <summary>
        ''' Ansoben Menge
        ''' </summary>
        ''' <value>Menge</value>
        ''' <returns>Menge</returns>
        Public Property iRolladenanNrOben() As Byte2
            Get
                Return Me.m_iRolladenanNrOben
            End Get
            Set(ByVal value As Byte2)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_iRolladenanNrOben = value
            End Set
        End Property
        ''' <summary>
        ''' Single Byte2.
        ''' </summary>
        Private m_iRolladenanNrOben As New Byte2

        ''' <summary>
        ''' Lower counterpart of iRolladenanNrOben, a single Byte2 that the setter refuses when
        ''' Nothing. It is serialized directly after the upper value.
        ''' </summary>
        Public Property iRolladenanNrUnten() As Byte2
            Get
                Return Me.m_iRolladenanNrUnten
            End Get
            Set(ByVal value As Byte2)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_iRolladenanNrUnten = value
            End Set
        End Property
        ''' <summary>
        ''' Single Byte2.
        ''' </summary>
        Private m_iRolladenanNrUnten As New Byte2


        ''' <summary>
        ''' Version des Rollladensystems wenn der kunde gewechselt werden kann.
        ''' </summary>
        ''' <value>Version</value>
        ''' <returns>Version</returns>
        Public Property sRolladenVersion() As Byte1
            Get
                Return Me.m_sRolladenVersion
            End Get
            Set(ByVal value As Byte1)
                Me.m_sRolladenVersion = value
            End Set
        End Property
        ''' <summary>
        ''' A single Byte1 created by its initializer.
        ''' </summary>
        Private m_sRolladenVersion As New Byte1

        ''' <summary>
        ''' Kastenausführung
        ''' </summary>
        ''' <value>Kastensystem Innen</value>
        ''' <returns>Kastensystem Innen</returns>
        Public Property sRollKastenSystem() As Byte20
            Get
                Return Me.m_sRollKastenSystem
            End Get
            Set(ByVal value As Byte20)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_sRollKastenSystem = value
            End Set
        End Property
        ''' <summary>
        ''' Byte20.
        ''' </summary>
        Private m_sRollKastenSystem As New Byte20

        ''' <summary>
        ''' Kastenausführung Vorgabe
        ''' </summary>
        ''' <value>Kastensystem Vorgabe innen</value>
        ''' <returns>Kastensystem Vorgabe innen</returns>
        Public Property sRollKastenVorgabe() As Byte20
            Get
                Return Me.m_sRollKastenVorgabe
            End Get
            Set(ByVal value As Byte20)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_sRollKastenVorgabe = value
            End Set
        End Property
        ''' <summary>
        ''' Byte20.
        ''' </summary>
        Private m_sRollKastenVorgabe As New Byte20


        ''' <summary>
        ''' Panzer
        ''' </summary>
        ''' <value>Panzer</value>
        ''' <returns>Panzer</returns>
        Public Property sRollPanzerSystem() As Byte20
            Get
                Return Me.m_sRollPanzerSystem
            End Get
            Set(ByVal value As Byte20)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_sRollPanzerSystem = value
            End Set
        End Property
        ''' <summary>
        ''' Byte20.
        ''' </summary>
        Private m_sRollPanzerSystem As New Byte20


        ''' <summary>
        ''' Bedienseite  z. B - 0 - zuweisbar = Bedieneinrichtung
        ''' </summary>
        ''' <value>Bedienseite z. B - 0 - zuweisbar = Bedieneinrichtung</value>
        ''' <returns>Bedienseite</returns>
        Public Property sRollBedienSystem() As Byte20
            Get
                Return Me.m_sRollBedienSystem
            End Get
            Set(ByVal value As Byte20)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_sRollBedienSystem = value
            End Set
        End Property
        ''' <summary>
        ''' Byte20.
        ''' </summary>
        Private m_sRollBedienSystem As New Byte20


        ''' <summary>
        ''' Bedien Seite z. B - 0 - links = Seite
        ''' </summary>
        ''' <value>Links o. Rechts</value>
        ''' <returns>Links o. Rechts</returns>
        Public Property sRollBedienSeite() As Byte1
            Get
                Return m_sRollBedienSeite
            End Get
            Set(ByVal value As Byte1)
                m_sRollBedienSeite = value
            End Set
        End Property
        ''' <summary>
        ''' A single Byte1.
        ''' </summary>
        Private m_sRollBedienSeite As New Byte1


        ''' <summary>
        ''' 0 = nur Gurt
        ''' 1 = nur Kunststoff
        ''' 2 = mit Lamelle bzw. Anschubprof.
        ''' 3 = 2teilig. Lamelle im Sichtbereich m. Anschubprof.
        ''' 4 = 2teilig. Lamelle unten nicht im Sichtbereich
        ''' 5 = 2-3tlg Lamelle Vorhangschieber m. Anschubprof
        ''' 6 = mit Lamelle am Panzer angebracht (Kompakter Rollladen)
        ''' </summary>
        ''' <value>Materialart der Führung</value>
        ''' <returns>Materialart der Führung</returns>
        Public Property sRollFuehrungsMatart() As Byte1
            Get
                Return m_sRollFuehrungsMatart
            End Get
            Set(ByVal value As Byte1)
                m_sRollFuehrungsMatart = value
            End Set
        End Property
        ''' <summary>
        ''' A single Byte1; values 0 to 6 listed above share this one field.
        ''' </summary>
        Private m_sRollFuehrungsMatart As New Byte1

        ''' <summary>
        '''Ausführung
        ''' </summary>
        ''' <value>Ausführung</value>
        ''' <returns>Ausführung</returns>
        Public Property sRollAusfuehrung() As Byte4S()
            Get
                Return Me.m_sRollAusfuehrung
            End Get
            Set(ByVal value As Byte4S())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                ' Exactly six elements pass.
                If Me.m_sRollAusfuehrung.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, Me.m_sRollAusfuehrung, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' Upper bound 5 gives six Byte4S elements.
        ''' </summary>
        Private m_sRollAusfuehrung(5) As Byte4S


        ''' <summary>
        ''' Ausführung Text
        ''' </summary>
        ''' <value>Ausführung Text</value>
        ''' <returns>Ausführung Text</returns>
        Public Property sRollAusfuehrText() As Byte25()
            Get
                Return Me.m_sRollAusfuehrText
            End Get
            Set(ByVal value As Byte25())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                If Me.m_sRollAusfuehrText.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, Me.m_sRollAusfuehrText, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' Six Byte25 texts, the same count as sRollAusfuehrung.
        ''' </summary>
        Private m_sRollAusfuehrText(5) As Byte25


        ''' <summary>
        ''' Stulpabstand über Trennwert definiert hier Automatik
        ''' </summary>
        ''' <value>Trennwert</value>
        ''' <returns>Trennwert</returns>
        Public Property iRolladenStulpAufAchse() As Byte2
            Get
                Return Me.m_iRolladenStulpAufAchse
            End Get
            Set(ByVal value As Byte2)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_iRolladenStulpAufAchse = value
            End Set
        End Property
        ''' <summary>
        ''' Single Byte2.
        ''' </summary>
        Private m_iRolladenStulpAufAchse As New Byte2


        ''' <summary>
        ''' Frei
        ''' </summary>
        ''' <value>Frei</value>
        ''' <returns>Frei</returns>
        Public Property sRolladenFrei1() As Byte1()
            Get
                Return Me.m_sRolladenFrei1
            End Get
            Set(ByVal value As Byte1())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                If Me.m_sRolladenFrei1.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, Me.m_sRolladenFrei1, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' Upper bound 57 gives 58 Byte1 elements.
        ''' </summary>
        Private m_sRolladenFrei1(57) As Byte1

#End Region


#Region " 13 Berechtigungen "
        ''' <summary>
        ''' Berechtigung 
        ''' 0 - keine nd
        ''' 1 - nur lesen
        ''' 2 - ändern nur eingeschränkt
        ''' 3 - vollen Zugriff
        ''' Leser
        ''' </summary>
        ''' <value>Berechtigung</value>
        ''' <returns>Berechtigung</returns>
        Public Property iBerEntw() As Byte2()
            Get
                Return Me.m_iBerEntw
            End Get
            Set(ByVal value As Byte2())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                ' Exactly ten elements pass; each element holds one permission value as described
                ' above.
                If Me.m_iBerEntw.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, Me.m_iBerEntw, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' Upper bound 9 gives ten Byte2 elements.
        ''' </summary>
        Private m_iBerEntw(9) As Byte2


        ''' <summary>
        ''' Berechtigung 
        ''' 0 - keine nd
        ''' 1 - nur lesen
        ''' 2 - ändern nur eingeschränkt
        ''' 3 - vollen Zugriff
        ''' Leser
        ''' </summary>
        ''' <value>Berechtigung</value>
        ''' <returns>Berechtigung</returns>
        Public Property iBerBem() As Byte2()
            Get
                Return Me.m_iBerBem
            End Get
            Set(ByVal value As Byte2())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                If Me.m_iBerBem.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, Me.m_iBerBem, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' Ten Byte2 elements.
        ''' </summary>
        Private m_iBerBem(9) As Byte2

        ''' <summary>
        ''' Permission array with eight Byte2 elements; only an eight-element array passes the
        ''' setter.
        ''' </summary>
        Public Property iBerBes() As Byte2()
            Get
                Return Me.m_iBerBes
            End Get
            Set(ByVal value As Byte2())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                If Me.m_iBerBes.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, Me.m_iBerBes, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' Upper bound 7 gives eight elements.
        ''' </summary>
        Private m_iBerBes(7) As Byte2

        ''' <summary>
        ''' Permission array with 15 Byte2 elements.
        ''' </summary>
        Public Property iBerFlg() As Byte2()
            Get
                Return Me.m_iBerFlg
            End Get
            Set(ByVal value As Byte2())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                If Me.m_iBerFlg.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, Me.m_iBerFlg, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' Upper bound 14 gives 15 elements.
        ''' </summary>
        Private m_iBerFlg(14) As Byte2

        ''' <summary>
        ''' Permission array with 20 Byte2 elements, the longest of this region.
        ''' </summary>
        Public Property iBerBld() As Byte2()
            Get
                Return Me.m_iBerBld
            End Get
            Set(ByVal value As Byte2())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                If Me.m_iBerBld.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, Me.m_iBerBld, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' Upper bound 19 gives 20 elements.
        ''' </summary>
        Private m_iBerBld(19) As Byte2

        ''' <summary>
        ''' Permission array with nine Byte2 elements.
        ''' </summary>
        Public Property iBerSpr() As Byte2()
            Get
                Return Me.m_iBerSpr
            End Get
            Set(ByVal value As Byte2())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                If Me.m_iBerSpr.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, Me.m_iBerSpr, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' Upper bound 8 gives nine elements.
        ''' </summary>
        Private m_iBerSpr(8) As Byte2

        ''' <summary>
        ''' Permission array with ten Byte2 elements.
        ''' </summary>
        Public Property iBerGlas() As Byte2()
            Get
                Return Me.m_iBerGlas
            End Get
            Set(ByVal value As Byte2())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                If Me.m_iBerGlas.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, Me.m_iBerGlas, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' Upper bound 9 gives ten elements.
        ''' </summary>
        Private m_iBerGlas(9) As Byte2

        ''' <summary>
        ''' Permission array with twelve Byte2 elements.
        ''' </summary>
        Public Property iBerRoll() As Byte2()
            Get
                Return Me.m_iBerRoll
            End Get
            Set(ByVal value As Byte2())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                If Me.m_iBerRoll.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, Me.m_iBerRoll, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' Upper bound 11 gives twelve elements.
        ''' </summary>
        Private m_iBerRoll(11) As Byte2

        ''' <summary>
        ''' Permission array with eleven Byte2 elements.
        ''' </summary>
        Public Property iBerFlgAlu() As Byte2()
            Get
                Return Me.m_iBerFlgAlu
            End Get
            Set(ByVal value As Byte2())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                If Me.m_iBerFlgAlu.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, Me.m_iBerFlgAlu, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' Upper bound 10 gives eleven elements.
        ''' </summary>
        Private m_iBerFlgAlu(10) As Byte2

        ''' <summary>
        ''' Permission array with twelve Byte2 elements, the last of the region.
        ''' </summary>
        Public Property iBerBldAlu() As Byte2()
            Get
                Return Me.m_iBerBldAlu
            End Get
            Set(ByVal value As Byte2())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                If Me.m_iBerBldAlu.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, Me.m_iBerBldAlu, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' Upper bound 11 gives twelve elements.
        ''' </summary>
        Private m_iBerBldAlu(11) As Byte2

#End Region


#Region " 14 Jalousien "

        ''' <summary>
        ''' Byte50 system key of the Jalousie region, first of its five items in the stream; Nothing
        ''' is refused.
        ''' </summary>
        Public Property sSystemJ() As Byte50
            Get
                Return Me.m_sSystemJ
            End Get
            Set(ByVal value As Byte50)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_sSystemJ = value
            End Set
        End Property
        ''' <summary>
        ''' Byte50 created by its initializer.
        ''' </summary>
        Private m_sSystemJ As New Byte50

        ''' <summary>
        ''' Byte50 version of the Jalousie system, serialized after sSystemJ.
        ''' </summary>
        Public Property sSystemAusfJ() As Byte50
            Get
                Return Me.m_sSystemAusfJ
            End Get
            Set(ByVal value As Byte50)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_sSystemAusfJ = value
            End Set
        End Property
        Private m_sSystemAusfJ As New Byte50

        ''' <summary>
        ''' Byte50 operating type of the Jalousie.
        ''' </summary>
        Public Property sBedienArtJ() As Byte50
            Get
                Return Me.m_sBedienArtJ
            End Get
            Set(ByVal value As Byte50)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_sBedienArtJ = value
            End Set
        End Property
        Private m_sBedienArtJ As New Byte50


        ''' <summary>
        ''' The one Byte2 of the Jalousie region; any value other than Nothing is stored.
        ''' </summary>
        Public Property iBedienSeiteJ() As Byte2
            Get
                Return Me.m_iBedienSeiteJ
            End Get
            Set(ByVal value As Byte2)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_iBedienSeiteJ = value
            End Set
        End Property
        Private m_iBedienSeiteJ As New Byte2


        ''' <summary>
        ''' Byte50 that closes the Jalousie region in the stream.
        ''' </summary>
        Public Property sLamellenFarbe() As Byte50
            Get
                Return Me.m_sLamellenFarbe
            End Get
            Set(ByVal value As Byte50)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_sLamellenFarbe = value
            End Set
        End Property
        Private m_sLamellenFarbe As New Byte50

#End Region


#Region " 15 fliegengitter "

        ''' <summary>
        ''' Byte50 system key of the Fliegengitter region, laid out like the Jalousie region plus
        ''' two colour fields.
        ''' </summary>
        Public Property sSystemF() As Byte50
            Get
                Return Me.m_sSystemF
            End Get
            Set(ByVal value As Byte50)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_sSystemF = value
            End Set
        End Property
        Private m_sSystemF As New Byte50

        ''' <summary>
        ''' Byte50 version of the Fliegengitter system.
        ''' </summary>
        Public Property sSystemAusfF() As Byte50
            Get
                Return Me.m_sSystemAusfF
            End Get
            Set(ByVal value As Byte50)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_sSystemAusfF = value
            End Set
        End Property
        Private m_sSystemAusfF As New Byte50

        ''' <summary>
        ''' Byte50 operating type.
        ''' </summary>
        Public Property sBedienArtF() As Byte50
            Get
                Return Me.m_sBedienArtF
            End Get
            Set(ByVal value As Byte50)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_sBedienArtF = value
            End Set
        End Property
        Private m_sBedienArtF As New Byte50


        ''' <summary>
        ''' Byte2 operating side, the only Byte2 of this region.
        ''' </summary>
        Public Property iBedienSeiteF() As Byte2
            Get
                Return Me.m_iBedienSeiteF
            End Get
            Set(ByVal value As Byte2)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_iBedienSeiteF = value
            End Set
        End Property
        Private m_iBedienSeiteF As New Byte2

        ''' <summary>
        ''' Byte50 colour.
        ''' </summary>
        Public Property sSchienenFarbe() As Byte50
            Get
                Return Me.m_sSchienenFarbe
            End Get
            Set(ByVal value As Byte50)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_sSchienenFarbe = value
            End Set
        End Property
        Private m_sSchienenFarbe As New Byte50
        ''' <summary>
        ''' Byte50 colour, serialized last in the Fliegengitter region.
        ''' </summary>
        Public Property sGewebeFarbe() As Byte50
            Get
                Return Me.m_sGewebeFarbe
            End Get
            Set(ByVal value As Byte50)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_sGewebeFarbe = value
            End Set
        End Property
        Private m_sGewebeFarbe As New Byte50

#End Region


#Region " 16 aluplus "

        ''' <summary>
        ''' Byte20 frame system variant, first item of the AluPlus region.
        ''' </summary>
        Public Property sRahmensystemVariante() As Byte20
            Get
                Return Me.m_sRahmensystemVariante
            End Get
            Set(ByVal value As Byte20)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_sRahmensystemVariante = value
            End Set
        End Property
        ''' <summary>
        ''' Byte20 created by its initializer.
        ''' </summary>
        Private m_sRahmensystemVariante As New Byte20
        ''' <summary>
        ''' Täßchenvariante der Alu Plus Baureihe
        ''' </summary>
        ''' <value>Täßchenvariante</value>
        ''' <returns>Tässchenvariante</returns>
        Public Property sFluegelsystemVariante() As Byte20
            Get
                Return Me.m_sFluegelsystemVariante
            End Get
            Set(ByVal value As Byte20)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_sFluegelsystemVariante = value
            End Set
        End Property
        ''' <summary>
        ''' Byte20.
        ''' </summary>
        Private m_sFluegelsystemVariante As New Byte20


        ''' <summary>
        ''' Täßchenvariante der Alu Plus Fibebaureihe
        ''' </summary>
        ''' <value>FIBE Tässchen Variante</value>
        ''' <returns>FIBE Tässchen Variante</returns>
        Public Property sFibsystemVariante() As Byte20
            Get
                Return Me.m_sFibsystemVariante
            End Get
            Set(ByVal value As Byte20)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_sFibsystemVariante = value
            End Set
        End Property
        ''' <summary>
        ''' Byte20.
        ''' </summary>
        Private m_sFibsystemVariante As New Byte20

        ''' <summary>
        ''' Die bis zu 134 möglichen AluPlus Farben
        ''' </summary>
        ''' <value>Die 134 möglichen AluPlus Farben</value>
        ''' <returns>Die 134 möglichen AluPlus Farben</returns>
        Public Property tAluPlusFarben() As UMGrdAluPlusFarbe()
            Get
                Return Me.m_tAluPlusFarben
            End Get
            Set(ByVal value As UMGrdAluPlusFarbe())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                ' Exactly 134 elements pass.
                If Me.m_tAluPlusFarben.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, Me.m_tAluPlusFarben, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' Upper bound 133 gives 134 UMGrdAluPlusFarbe.
        ''' </summary>
        Private m_tAluPlusFarben(133) As UMGrdAluPlusFarbe
        ''' <summary>
        ''' Die bis zu 14 möglichen AluPlus Rollladenfarben
        ''' </summary>
        ''' <value>Die 14 möglichen AluPlus Rollladenfarben</value>
        ''' <returns>Die 14 möglichen AluPlus Rollladenfarben</returns>
        Public Property tAluPlusRollFarben() As UMGrdAluPlusFarbe()
            Get
                Return Me.m_tAluPlusRollFarben
            End Get
            Set(ByVal value As UMGrdAluPlusFarbe())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                If Me.m_tAluPlusRollFarben.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, Me.m_tAluPlusRollFarben, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' Upper bound 13 gives 14 UMGrdAluPlusFarbe.
        ''' </summary>
        Private m_tAluPlusRollFarben(13) As UMGrdAluPlusFarbe

        ''' <summary>
        ''' ANzahl der möglichen Eigenschaften
        ''' </summary>
        ''' <value>ANzahl der möglichen Eigenschaften</value>
        ''' <returns>ANzahl der möglichen Eigenschaften</returns>
        Public Property iAnzEigenschaften() As Byte2
            Get
                Return Me.m_iAnzEigenschaften
            End Get
            Set(ByVal value As Byte2)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                ' Stores the count as a separate Byte2. It is not compared with the 30 elements of
                ' tAluPlusEigenschaften.
                Me.m_iAnzEigenschaften = value
            End Set
        End Property
        ''' <summary>
        ''' Single Byte2.
        ''' </summary>
        Private m_iAnzEigenschaften As New Byte2


        ''' <summary>
        ''' Alu Plus  Eigenschaften der Baureihen 
        ''' </summary>
        ''' <value>Alu Plus  Eigenschaften der Baureihen</value>
        ''' <returns>Alu Plus  Eigenschaften der Baureihen</returns>
        Public Property tAluPlusEigenschaften() As UMGrdAluPlusEigenschaft()
            Get
                Return Me.m_tAluPlusEigenschaften
            End Get
            Set(ByVal value As UMGrdAluPlusEigenschaft())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                If Me.m_tAluPlusEigenschaften.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, Me.m_tAluPlusEigenschaften, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' Upper bound 29 gives 30 UMGrdAluPlusEigenschaft.
        ''' </summary>
        Private m_tAluPlusEigenschaften(29) As UMGrdAluPlusEigenschaft

        ''' <summary>
        ''' String Dimension sAluPlusGewichte
        ''' </summary>
        ''' <value>String Dimension sAluPlusGewichte</value>
        ''' <returns>String Dimension sAluPlusGewichte</returns>
        Public Property iAnzGewichte() As Byte2
            Get
                Return Me.m_iAnzGewichte
            End Get
            Set(ByVal value As Byte2)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                ' Stored separately from tAluPlusGewichte; the setter does not compare it with the
                ' array.
                Me.m_iAnzGewichte = value
            End Set
        End Property
        ''' <summary>
        ''' Single Byte2.
        ''' </summary>
        Private m_iAnzGewichte As New Byte2


        ''' <summary>
        ''' AluPlus als Datenobjekt der Gewichte
        ''' ACHTUNG: In <values> wird wird das Gewicht jeweils für die alternativen 
        ''' Glasstärken und immer für das linke und rechte Seitenteil angegeben
        ''' </summary>
        ''' <value>AluPlus als Datenobjekt der Gewichte</value>
        ''' <returns>AluPlus als Datenobjekt der Gewichte</returns>
        Public Property tAluPlusGewichte() As UMGrdAluPlusGewicht()
            Get
                Return Me.m_tAluPlusGewichte
            End Get
            Set(ByVal value As UMGrdAluPlusGewicht())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                If Me.m_tAluPlusGewichte.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, Me.m_tAluPlusGewichte, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' Upper bound 29 gives 30 UMGrdAluPlusGewicht.
        ''' </summary>
        Private m_tAluPlusGewichte(29) As UMGrdAluPlusGewicht

        ''' <summary>
        ''' Alu Plus Bearbeitungssysteme
        ''' </summary>
        ''' <value>Alu Plus Bearbeitungssysteme</value>
        ''' <returns>Alu Plus Bearbeitungssysteme</returns>
        Public Property sAluPlusBearbSysteme() As Byte20()
            Get
                Return Me.m_sAluPlusBearbSysteme
            End Get
            Set(ByVal value As Byte20())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                If Me.m_sAluPlusBearbSysteme.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, Me.m_sAluPlusBearbSysteme, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' Upper bound 14 gives 15 Byte20 elements; this is the last item of the record.
        ''' </summary>
        Private m_sAluPlusBearbSysteme(14) As Byte20
#End Region


        ''' <summary>
        ''' Builds an empty record ready for use. The scalar fields are already created by their As
        ''' New initializers, but each array declaration leaves its elements Nothing, so every array
        ''' field is passed to Utility.Initialize here. Clone depends on this constructor for the
        ''' arrays it writes into.
        ''' </summary>
        Public Sub New()
            ' Runs the base constructor first; the field initializers run after it, so the arrays
            ' exist when the calls below use them.
            MyBase.New()

            ' The element type is given explicitly for each call, matching the array's declared
            ' element type.
            Utility.Initialize(Of UMGrdProdukt)(Me.tProdukt)
            Utility.Initialize(Of UMGrdSprosse)(Me.tSprosse)
            Utility.Initialize(Of Byte6)(Me.sStandardglas)
            Utility.Initialize(Of Byte6)(Me.sSonderglas)
            Utility.Initialize(Of Byte4)(Me.eLichtzugabe)
            Utility.Initialize(Of Byte1)(Me.sBeschlagFrei)
            Utility.Initialize(Of Byte2)(Me.iLieferArt)
            Utility.Initialize(Of Byte1)(Me.sAllgemeinFrei)
            Utility.Initialize(Of Byte11)(Me.sAussenprofil)
            Utility.Initialize(Of Byte11)(Me.sNutFalz)
            Utility.Initialize(Of Byte2)(Me.iNutFalzLage)
            Utility.Initialize(Of Byte2)(Me.iNutFalzArt)
            Utility.Initialize(Of Byte4)(Me.eNutFalzMass1)
            Utility.Initialize(Of Byte4)(Me.eNutFalzMass2)
            Utility.Initialize(Of Byte4)(Me.eNutFalzMass3)
            Utility.Initialize(Of Byte20)(Me.sNutFalzBem)
            Utility.Initialize(Of Byte11)(Me.sHolzVariante)
            Utility.Initialize(Of Byte11)(Me.sHolzEvSystem)
            Utility.Initialize(Of Byte3)(Me.sHolzartDetail)
            Utility.Initialize(Of Byte20)(Me.sKantelAufbauDetail)
            Utility.Initialize(Of Byte20)(Me.sAnstrich)
            Utility.Initialize(Of Byte215)(Me.sAnstrichText)
            Utility.Initialize(Of Byte100)(Me.sAnstrichTextI)
            Utility.Initialize(Of Byte100)(Me.sAnstrichTextA)
            Utility.Initialize(Of Byte20)(Me.sPaletteI)
            Utility.Initialize(Of Byte20)(Me.sPaletteA)
            ' Some arrays are passed through their m_ fields; the getters return those same
            ' arrays, so the effect is the same either way.
            Utility.Initialize(Of Byte15)(Me.m_sHolzRaltonI)
            Utility.Initialize(Of Byte15)(Me.m_sHolzRaltonA)
            Utility.Initialize(Of Byte2)(Me.m_iHolzMawiHand)
            Utility.Initialize(Of Byte20)(Me.sDetailAnstrich)
            Utility.Initialize(Of Byte20)(Me.sDetailPalette)
            Utility.Initialize(Of Byte2)(Me.iDetailBereich)
            Utility.Initialize(Of Byte2)(Me.iDetailLage)
            Utility.Initialize(Of Byte15)(Me.m_sDetailRalton)
            Utility.Initialize(Of Byte2)(Me.m_iDetailMawiHand)
            Utility.Initialize(Of Byte4S)(Me.sAusfAlu)
            Utility.Initialize(Of Byte30)(Me.sAusfAluText)
            Utility.Initialize(Of Byte30)(Me.sVersiegText)
            Utility.Initialize(Of Byte3)(Me.sHolzSprVar)
            Utility.Initialize(Of Byte2)(Me.iHolzWienerNr)
            Utility.Initialize(Of Byte2)(Me.iHolzWienerFarbNr)
            Utility.Initialize(Of Byte2)(Me.iHolzAufdLage)
            Utility.Initialize(Of Byte11)(Me.sHolzAufdProf)
            Utility.Initialize(Of Byte4)(Me.eHolzAufdBr)
            Utility.Initialize(Of Byte11)(Me.sRegenschiene)
            Utility.Initialize(Of Byte11)(Me.sKlinkschiene)
            Utility.Initialize(Of Byte4)(Me.eKlinkMass)
            Utility.Initialize(Of Byte11)(Me.sAbdeckProf)
            Utility.Initialize(Of Byte2)(Me.iAbdeckFormel)
            Utility.Initialize(Of Byte4)(Me.eAbzAbdeck)
            Utility.Initialize(Of Byte2)(Me.iAbdeckKennung)
            Utility.Initialize(Of Byte1)(Me.sHolzFrei)
            Utility.Initialize(Of Byte20)(Me.sKunstEvSystem)
            Utility.Initialize(Of Byte4S)(Me.sAusf)
            Utility.Initialize(Of Byte65)(Me.sAusfText)
            Utility.Initialize(Of Byte25)(Me.sAusfTextI)
            Utility.Initialize(Of Byte25)(Me.sAusfTextA)
            Utility.Initialize(Of Byte15)(Me.m_sRaltonInnen)
            Utility.Initialize(Of Byte15)(Me.m_sRaltonAussen)
            Utility.Initialize(Of Byte25)(Me.m_sPalGll)
            Utility.Initialize(Of Byte20)(Me.m_sAttrGll)
            Utility.Initialize(Of Byte15)(Me.m_sRaltonGll)
            Utility.Initialize(Of Byte2)(Me.m_iMawiHandGll)
            Utility.Initialize(Of Byte25)(Me.m_sPal1farbig)
            Utility.Initialize(Of Byte20)(Me.m_sAttr1farbig)
            Utility.Initialize(Of Byte15)(Me.m_sRalton1farbig)
            Utility.Initialize(Of Byte2)(Me.m_iMawiHand1farbig)
            ' The multi-dimensional sVwAusf arrays are passed in the same way as the
            ' one-dimensional ones.
            Utility.Initialize(Of Byte4S)(Me.sVwAusfBld)
            Utility.Initialize(Of Byte4S)(Me.sVwAusfFlg)
            Utility.Initialize(Of Byte4S)(Me.sVwAusfSpr)
            Utility.Initialize(Of Byte3)(Me.sKunstSprVar)
            Utility.Initialize(Of Byte2)(Me.iKunstWienerNr)
            Utility.Initialize(Of Byte2)(Me.iKunstWienerFarbNr)
            Utility.Initialize(Of Byte2)(Me.iKunstAufdLage)
            Utility.Initialize(Of Byte20)(Me.sKunstAufdProf)
            Utility.Initialize(Of Byte4)(Me.eKunstAufdBr)
            Utility.Initialize(Of Byte3)(Me.sKunstAufdVerbLU)
            Utility.Initialize(Of Byte3)(Me.sKunstAufdVerbRO)
            Utility.Initialize(Of Byte2)(Me.iAusfMawiHand)
            Utility.Initialize(Of Byte20)(Me.sKunstPaletteI)
            Utility.Initialize(Of Byte20)(Me.sKunstPaletteA)
            Utility.Initialize(Of Byte2)(Me.iKunstPaletteHandI)
            Utility.Initialize(Of Byte2)(Me.iKunstPaletteHandA)
            Utility.Initialize(Of UMGrdKunstFarbe)(Me.tKunstRollFarben)
            Utility.Initialize(Of Byte4S)(Me.sRollKunstDetailFarben)
            Utility.Initialize(Of Byte1)(Me.sKunstFrei)
            Utility.Initialize(Of Byte4)(Me.eRolladenmasse)
            Utility.Initialize(Of Byte4S)(Me.sRollAusfuehrung)
            Utility.Initialize(Of Byte25)(Me.sRollAusfuehrText)
            Utility.Initialize(Of Byte1)(Me.sRolladenFrei1)
            Utility.Initialize(Of Byte2)(Me.iBerEntw)
            Utility.Initialize(Of Byte2)(Me.iBerBem)
            Utility.Initialize(Of Byte2)(Me.iBerBes)
            Utility.Initialize(Of Byte2)(Me.iBerFlg)
            Utility.Initialize(Of Byte2)(Me.iBerBld)
            Utility.Initialize(Of Byte2)(Me.iBerSpr)
            Utility.Initialize(Of Byte2)(Me.iBerGlas)
            Utility.Initialize(Of Byte2)(Me.iBerRoll)
            Utility.Initialize(Of Byte2)(Me.iBerFlgAlu)
            Utility.Initialize(Of Byte2)(Me.iBerBldAlu)
            Utility.Initialize(Of UMGrdAluPlusFarbe)(Me.tAluPlusFarben)
            Utility.Initialize(Of UMGrdAluPlusFarbe)(Me.tAluPlusRollFarben)
            Utility.Initialize(Of UMGrdAluPlusEigenschaft)(Me.tAluPlusEigenschaften)
            Utility.Initialize(Of UMGrdAluPlusGewicht)(Me.tAluPlusGewichte)
            ' sAluPlusBearbSysteme is the last array field; a new array field needs its own line
            ' here as well as in Deserialize, SizeOf, Serialize and Clone.
            Utility.Initialize(Of Byte20)(Me.sAluPlusBearbSysteme)

        End Sub

        ''' <summary>
        ''' Builds an instance directly from a byte array written by Serialize. This constructor
        ''' does not run the Utility.Initialize pass of the parameterless one, so the contents of
        ''' the array elements come only from what Deserialize reads.
        ''' </summary>
        Public Sub New(ByVal transformation As Byte())
            MyBase.New()

            ' A failing read propagates out of the constructor, so no half-built instance is
            ' handed to the caller.
            Me.Deserialize(transformation)
        End Sub

    End Class

End Namespace
