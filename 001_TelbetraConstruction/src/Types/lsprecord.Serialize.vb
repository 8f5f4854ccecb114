' Converts lsprecord and lspStange records into flat byte arrays, and converts lspStange arrays
' back into records. Each Serialize opens an ArchiveStream from its own SizeOf. It then appends
' the output of Utility.Serialize for every field in one fixed sequence, takes the stream's array
' and closes the stream in a Finally block. The format carries no field names or tags, so the
' order of the writes is the format itself. lspStange's Deserialize reads eLaenge and sBestellkode
' in exactly the order its Serialize writes them, and a change to one order must be made to the
' other. lspStange also keeps its order code at a fixed width of 50 through its property setter,
' which Clone passes through.
Option Strict On
Option Explicit On
Imports Telbetra.Construction.Text


Namespace Types

    Partial Public NotInheritable Class lsprecord : Implements ISimpleCloneable(Of lsprecord), ITransformable

        ''' <summary>
        ''' Produces the record's bytes by appending each field's serialized form one after another;
        ''' nothing between fields is added here, so whatever Utility.Serialize emits for a field is
        ''' all that marks it. A field's position depends on the sizes of all fields before it: say
        ''' satzken yields 4 bytes and atnr 10, then atnr starts at offset 4 and atnrind at offset
        ''' 14. Reordering, inserting or removing any write below moves every later field for
        ''' whatever reads this array.
        ''' </summary>
        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            'create byte array
            Dim stream As New Telbetra.Framework.IO.ArchiveStream(Me.SizeOf)
            ' Starts as Nothing because it is assigned inside Try; if a write or ToArray throws,
            ' the exception leaves the function once Finally has run, so Return is reached only
            ' after the array has been taken.
            Dim b() As Byte = Nothing
            Try
                ' With Option Strict On, the Utility.Serialize overload for each call is chosen at
                ' compile time from the field's declared type, so changing a field's type can
                ' switch the overload and the number of bytes that field contributes.
                stream.WriteBytes(Utility.Serialize(satzken))
                stream.WriteBytes(Utility.Serialize(atnr))
                stream.WriteBytes(Utility.Serialize(atnrind))
                stream.WriteBytes(Utility.Serialize(posken))
                stream.WriteBytes(Utility.Serialize(pos))
                stream.WriteBytes(Utility.Serialize(posind))
                stream.WriteBytes(Utility.Serialize(lfnr))
                stream.WriteBytes(Utility.Serialize(lauf))
                stream.WriteBytes(Utility.Serialize(profilgr))
                stream.WriteBytes(Utility.Serialize(ausf))
                stream.WriteBytes(Utility.Serialize(sAusfTextIA))
                stream.WriteBytes(Utility.Serialize(sTrennKz))
                stream.WriteBytes(Utility.Serialize(iRGBinnen))
                stream.WriteBytes(Utility.Serialize(iRGBaussen))
                stream.WriteBytes(Utility.Serialize(stck))
                stream.WriteBytes(Utility.Serialize(feld))
                stream.WriteBytes(Utility.Serialize(bogennr))
                stream.WriteBytes(Utility.Serialize(hauptident))
                stream.WriteBytes(Utility.Serialize(teilident))
                stream.WriteBytes(Utility.Serialize(prnr))
                stream.WriteBytes(Utility.Serialize(sProfilNr))
                stream.WriteBytes(Utility.Serialize(iVariantenNr))
                stream.WriteBytes(Utility.Serialize(bez))
                stream.WriteBytes(Utility.Serialize(quernr))
                stream.WriteBytes(Utility.Serialize(typ))
                stream.WriteBytes(Utility.Serialize(sprtyp))
                stream.WriteBytes(Utility.Serialize(sprvar))
                stream.WriteBytes(Utility.Serialize(posart))
                stream.WriteBytes(Utility.Serialize(elementart))
                stream.WriteBytes(Utility.Serialize(feldart))
                stream.WriteBytes(Utility.Serialize(stckart))
                stream.WriteBytes(Utility.Serialize(stcklage))
                stream.WriteBytes(Utility.Serialize(verb))
                stream.WriteBytes(Utility.Serialize(verbart))
                stream.WriteBytes(Utility.Serialize(verbform))
                stream.WriteBytes(Utility.Serialize(laenge))
                stream.WriteBytes(Utility.Serialize(bogenlaenge))
                stream.WriteBytes(Utility.Serialize(eLichtbogenlaenge))
                stream.WriteBytes(Utility.Serialize(sekwink))
                stream.WriteBytes(Utility.Serialize(eLichtsekwink))
                stream.WriteBytes(Utility.Serialize(breite))
                stream.WriteBytes(Utility.Serialize(staerke))
                stream.WriteBytes(Utility.Serialize(lima))
                stream.WriteBytes(Utility.Serialize(falzlima))
                stream.WriteBytes(Utility.Serialize(wink))
                stream.WriteBytes(Utility.Serialize(gwink))
                stream.WriteBytes(Utility.Serialize(innenrad))
                stream.WriteBytes(Utility.Serialize(aussenrad))
                stream.WriteBytes(Utility.Serialize(stckprf))
                stream.WriteBytes(Utility.Serialize(stange))
                stream.WriteBytes(Utility.Serialize(eBruttoPreis))
                stream.WriteBytes(Utility.Serialize(iKgPreis))
                stream.WriteBytes(Utility.Serialize(eBruttoPreisOberfl))
                stream.WriteBytes(Utility.Serialize(epr))
                stream.WriteBytes(Utility.Serialize(eprProf))
                stream.WriteBytes(Utility.Serialize(eprOberfl))
                stream.WriteBytes(Utility.Serialize(eprBeschichter))
                stream.WriteBytes(Utility.Serialize(gpr))
                stream.WriteBytes(Utility.Serialize(posgpr))
                stream.WriteBytes(Utility.Serialize(verschn))
                stream.WriteBytes(Utility.Serialize(sBestellkodeAllg))
                stream.WriteBytes(Utility.Serialize(sBestellkodeAusf))
                stream.WriteBytes(Utility.Serialize(sBestellkodeProf))
                stream.WriteBytes(Utility.Serialize(sBestellkodeBeschichter))
                stream.WriteBytes(Utility.Serialize(ptrSKO))
                stream.WriteBytes(Utility.Serialize(ptrLSM))
                stream.WriteBytes(Utility.Serialize(ptrLSE))
                stream.WriteBytes(Utility.Serialize(ptrLSK))
                stream.WriteBytes(Utility.Serialize(ptrLSD))
                stream.WriteBytes(Utility.Serialize(ptrLSPaufd))
                stream.WriteBytes(Utility.Serialize(ptrLSR))
                stream.WriteBytes(Utility.Serialize(kglfm))
                stream.WriteBytes(Utility.Serialize(fach))
                stream.WriteBytes(Utility.Serialize(einh))
                stream.WriteBytes(Utility.Serialize(einhnr))
                stream.WriteBytes(Utility.Serialize(bem))
                stream.WriteBytes(Utility.Serialize(element))
                stream.WriteBytes(Utility.Serialize(feldneu))
                stream.WriteBytes(Utility.Serialize(lssvh))
                stream.WriteBytes(Utility.Serialize(standaend))
                stream.WriteBytes(Utility.Serialize(kalkberech))
                stream.WriteBytes(Utility.Serialize(glsdicht))
                stream.WriteBytes(Utility.Serialize(sLageLO))
                stream.WriteBytes(Utility.Serialize(iAnzVerst))
                stream.WriteBytes(Utility.Serialize(falzrad))
                stream.WriteBytes(Utility.Serialize(eWink42))
                stream.WriteBytes(Utility.Serialize(RolladenAuswertung))
                stream.WriteBytes(Utility.Serialize(ptrLSMfeld))
                stream.WriteBytes(Utility.Serialize(eFalzAufFalz))
                stream.WriteBytes(Utility.Serialize(sArtNrIntern))
                stream.WriteBytes(Utility.Serialize(sHolzartbez))
                stream.WriteBytes(Utility.Serialize(lPtrProfTeil))
                stream.WriteBytes(Utility.Serialize(sAusfAnstrGrd))
                stream.WriteBytes(Utility.Serialize(sAusfAnstrGrdIA))
                stream.WriteBytes(Utility.Serialize(iLieferArt))
                stream.WriteBytes(Utility.Serialize(eFalzradSpr))
                stream.WriteBytes(Utility.Serialize(sRaltonIA))
                stream.WriteBytes(Utility.Serialize(sVentNr))
                stream.WriteBytes(Utility.Serialize(sVentSkz))
                stream.WriteBytes(Utility.Serialize(eVentBreite))
                stream.WriteBytes(Utility.Serialize(eVentHoehe))
                stream.WriteBytes(Utility.Serialize(eVentAbstand))
                stream.WriteBytes(Utility.Serialize(eVentStart))
                stream.WriteBytes(Utility.Serialize(sPrfSystem))
                stream.WriteBytes(Utility.Serialize(sPrfSystemVariante))
                stream.WriteBytes(Utility.Serialize(iPrfAendModus))
                stream.WriteBytes(Utility.Serialize(iPrfProfilForm))
                stream.WriteBytes(Utility.Serialize(sPrfPreisgruppe))
                stream.WriteBytes(Utility.Serialize(sPrfPreisgruppeOberfl))
                stream.WriteBytes(Utility.Serialize(sPrfPreisgruppeBeschichter))
                stream.WriteBytes(Utility.Serialize(sPrfVstvar))
                stream.WriteBytes(Utility.Serialize(sPrfNutfalzvar))
                stream.WriteBytes(Utility.Serialize(iPrfStulpvar))
                stream.WriteBytes(Utility.Serialize(iPrfHerkunft))
                stream.WriteBytes(Utility.Serialize(ePrfOberfl))
                stream.WriteBytes(Utility.Serialize(lPrfIdNr))
                stream.WriteBytes(Utility.Serialize(iPrfBasisProfil))
                stream.WriteBytes(Utility.Serialize(sPrfHolzart))
                stream.WriteBytes(Utility.Serialize(sQusLage))
                stream.WriteBytes(Utility.Serialize(sQusAP))
                stream.WriteBytes(Utility.Serialize(sQusEP))
                stream.WriteBytes(Utility.Serialize(sQusMP))
                stream.WriteBytes(Utility.Serialize(eQusRadius))
                stream.WriteBytes(Utility.Serialize(iAnzUmr))
                stream.WriteBytes(Utility.Serialize(lPtrUmr))
                stream.WriteBytes(Utility.Serialize(iTypHPvonZP))
                stream.WriteBytes(Utility.Serialize(iSprUeberlappend))
                stream.WriteBytes(Utility.Serialize(ePrfOberflAI))
                stream.WriteBytes(Utility.Serialize(iNichtAuswerten))
                stream.WriteBytes(Utility.Serialize(sHersteller))
                stream.WriteBytes(Utility.Serialize(iPrfBaugruppe))
                stream.WriteBytes(Utility.Serialize(iPSHnichtauswerten))
                ' sFrei1, like sFrei2 through sFrei5 further down, is written in its own slot like
                ' any other field; removing one would shift every field after it, whatever its
                ' content is.
                stream.WriteBytes(Utility.Serialize(sFrei1))
                stream.WriteBytes(Utility.Serialize(skznr))
                stream.WriteBytes(Utility.Serialize(gfalz))
                stream.WriteBytes(Utility.Serialize(afalz))
                stream.WriteBytes(Utility.Serialize(falz))
                stream.WriteBytes(Utility.Serialize(anstrichnr))
                stream.WriteBytes(Utility.Serialize(oberfl))
                stream.WriteBytes(Utility.Serialize(sAusftextorg))
                stream.WriteBytes(Utility.Serialize(fblage))
                stream.WriteBytes(Utility.Serialize(fbhoeheaussen))
                stream.WriteBytes(Utility.Serialize(fbtiefeaussen))
                stream.WriteBytes(Utility.Serialize(fbhoeheinnen))
                stream.WriteBytes(Utility.Serialize(fbtiefeinnen))
                stream.WriteBytes(Utility.Serialize(fbnuttiefe))
                stream.WriteBytes(Utility.Serialize(ptrLSPsegm))
                stream.WriteBytes(Utility.Serialize(anzsegm))
                stream.WriteBytes(Utility.Serialize(szl))
                stream.WriteBytes(Utility.Serialize(fszl))
                stream.WriteBytes(Utility.Serialize(anlagelu))
                stream.WriteBytes(Utility.Serialize(anlagero))
                stream.WriteBytes(Utility.Serialize(abstandl))
                stream.WriteBytes(Utility.Serialize(abstandr))
                stream.WriteBytes(Utility.Serialize(kmassli))
                stream.WriteBytes(Utility.Serialize(kmassre))
                stream.WriteBytes(Utility.Serialize(KantelNr))
                stream.WriteBytes(Utility.Serialize(Holzausf))
                stream.WriteBytes(Utility.Serialize(KantBreite))
                stream.WriteBytes(Utility.Serialize(KantStaerke))
                stream.WriteBytes(Utility.Serialize(KantLaenge))
                stream.WriteBytes(Utility.Serialize(LaengenZugabe))
                stream.WriteBytes(Utility.Serialize(GeduldVers))
                stream.WriteBytes(Utility.Serialize(laengeidx))
                stream.WriteBytes(Utility.Serialize(sSZTausch))
                stream.WriteBytes(Utility.Serialize(sFalzwechsel))
                stream.WriteBytes(Utility.Serialize(sKantForm))
                stream.WriteBytes(Utility.Serialize(sStueckPreis))
                stream.WriteBytes(Utility.Serialize(eSegmAussen))
                stream.WriteBytes(Utility.Serialize(eSegmInnen))
                stream.WriteBytes(Utility.Serialize(sSkizzeBereich))
                stream.WriteBytes(Utility.Serialize(eEinstandMasskette))
                stream.WriteBytes(Utility.Serialize(eSzlVerb))
                stream.WriteBytes(Utility.Serialize(eEinlBreite))
                stream.WriteBytes(Utility.Serialize(lLspNrAnfang))
                stream.WriteBytes(Utility.Serialize(lLspNrEnde))
                stream.WriteBytes(Utility.Serialize(sAenderungNFvar))
                stream.WriteBytes(Utility.Serialize(iGrzBrSegm))
                stream.WriteBytes(Utility.Serialize(eHornLg))
                stream.WriteBytes(Utility.Serialize(sHornSkz))
                stream.WriteBytes(Utility.Serialize(eFalzTiefeGDT))
                stream.WriteBytes(Utility.Serialize(iHornLage))
                stream.WriteBytes(Utility.Serialize(eHornLgUO))
                stream.WriteBytes(Utility.Serialize(sHornSkzUO))
                stream.WriteBytes(Utility.Serialize(lLSPnrAufdKopie))
                stream.WriteBytes(Utility.Serialize(lLSPnrAufdGMK))
                stream.WriteBytes(Utility.Serialize(eGlasDicke))
                stream.WriteBytes(Utility.Serialize(lLSPnrTbog))
                stream.WriteBytes(Utility.Serialize(lLSPnrTgll))
                stream.WriteBytes(Utility.Serialize(iTeilbogen))
                stream.WriteBytes(Utility.Serialize(sKantelAufbau))
                stream.WriteBytes(Utility.Serialize(sKantelLieferant))
                stream.WriteBytes(Utility.Serialize(iTeileVerbinden))
                stream.WriteBytes(Utility.Serialize(iGlasleisteAustrennen))
                stream.WriteBytes(Utility.Serialize(iKappschnitteAusfuehren))
                stream.WriteBytes(Utility.Serialize(eLgInnenkante))
                stream.WriteBytes(Utility.Serialize(lLSPnrSegmTbog))
                stream.WriteBytes(Utility.Serialize(iKantelauswerten))
                stream.WriteBytes(Utility.Serialize(iLzNrFS))
                stream.WriteBytes(Utility.Serialize(sFrei2))
                stream.WriteBytes(Utility.Serialize(tDichtungEA))
                stream.WriteBytes(Utility.Serialize(nrerg))
                stream.WriteBytes(Utility.Serialize(ptrLSPverst))
                stream.WriteBytes(Utility.Serialize(ancode))
                stream.WriteBytes(Utility.Serialize(abcode))
                stream.WriteBytes(Utility.Serialize(entwabstand))
                stream.WriteBytes(Utility.Serialize(bemEntw))
                stream.WriteBytes(Utility.Serialize(duebeln))
                stream.WriteBytes(Utility.Serialize(bemDueb))
                stream.WriteBytes(Utility.Serialize(iDoppelteilNr))
                stream.WriteBytes(Utility.Serialize(sAusfnrorg))
                stream.WriteBytes(Utility.Serialize(sAusftextorgIA))
                stream.WriteBytes(Utility.Serialize(sTrennKzorg))
                stream.WriteBytes(Utility.Serialize(sKzKorrGehr))
                stream.WriteBytes(Utility.Serialize(ptrLSPstulp))
                stream.WriteBytes(Utility.Serialize(eLgFeBiegeteil))
                stream.WriteBytes(Utility.Serialize(eLgZuBiegeteil))
                stream.WriteBytes(Utility.Serialize(sInBiegeteil))
                stream.WriteBytes(Utility.Serialize(eVerstkurzRoll))
                stream.WriteBytes(Utility.Serialize(iLageProfil))
                stream.WriteBytes(Utility.Serialize(iWinkelZusProfil))
                stream.WriteBytes(Utility.Serialize(iUeberschlagEntfernen))
                stream.WriteBytes(Utility.Serialize(iFormelNr))
                stream.WriteBytes(Utility.Serialize(eLgUmlaufend))
                stream.WriteBytes(Utility.Serialize(sInUmlaufend))
                stream.WriteBytes(Utility.Serialize(sLoseKopplung))
                stream.WriteBytes(Utility.Serialize(sDichtvar))
                stream.WriteBytes(Utility.Serialize(iLageKammer))
                stream.WriteBytes(Utility.Serialize(sKennung))
                stream.WriteBytes(Utility.Serialize(eVstLageUnten))
                stream.WriteBytes(Utility.Serialize(eVstEinschubtiefeMax))
                stream.WriteBytes(Utility.Serialize(eVstEinschubtiefeOben))
                stream.WriteBytes(Utility.Serialize(eVstEinschubtiefeUnten))
                stream.WriteBytes(Utility.Serialize(iTechnKennung))
                stream.WriteBytes(Utility.Serialize(sAusfInnenText))
                stream.WriteBytes(Utility.Serialize(sAusfInnenAttr))
                stream.WriteBytes(Utility.Serialize(sAusfAussenText))
                stream.WriteBytes(Utility.Serialize(sAusfAussenAttr))
                stream.WriteBytes(Utility.Serialize(sGrdKoerperText))
                stream.WriteBytes(Utility.Serialize(sGrdKoerperAttr))
                stream.WriteBytes(Utility.Serialize(iFarbKz))
                stream.WriteBytes(Utility.Serialize(sKennWoher))
                stream.WriteBytes(Utility.Serialize(iAusfNrGlsDicht))
                stream.WriteBytes(Utility.Serialize(sGlsDichtAusfText))
                stream.WriteBytes(Utility.Serialize(iArtBgrp))
                stream.WriteBytes(Utility.Serialize(iLageBgrp))
                stream.WriteBytes(Utility.Serialize(iBezugBgrp))
                stream.WriteBytes(Utility.Serialize(eEinstBgrp))
                stream.WriteBytes(Utility.Serialize(iAnzBgrp))
                stream.WriteBytes(Utility.Serialize(lPtrLSPbgrp))
                stream.WriteBytes(Utility.Serialize(iAusfMawiHand))
                stream.WriteBytes(Utility.Serialize(sRabattGrp))
                stream.WriteBytes(Utility.Serialize(eRabatt))
                stream.WriteBytes(Utility.Serialize(sRabattGrpOberfl))
                stream.WriteBytes(Utility.Serialize(eRabattOberfl))
                stream.WriteBytes(Utility.Serialize(iUrTypBgrp))
                stream.WriteBytes(Utility.Serialize(lPtrLSPbgrpHP))
                stream.WriteBytes(Utility.Serialize(iAnzStangen))
                ' iAnzStangen is written immediately before tStangen, but the two are serialized
                ' independently here; this method does not compare the count with tStangen's
                ' contents and writes both as they stand.
                stream.WriteBytes(Utility.Serialize(tStangen))
                stream.WriteBytes(Utility.Serialize(iSonderFarbe))
                stream.WriteBytes(Utility.Serialize(eFalzTiefeK))
                stream.WriteBytes(Utility.Serialize(eGlasFalzTiefe))
                stream.WriteBytes(Utility.Serialize(eFalzHoehe))
                stream.WriteBytes(Utility.Serialize(iLfdNrBgrp))
                stream.WriteBytes(Utility.Serialize(sBeschichter))
                stream.WriteBytes(Utility.Serialize(sAusfVariante))
                stream.WriteBytes(Utility.Serialize(iBeschichtungsArt))
                stream.WriteBytes(Utility.Serialize(iLieferVariante))
                stream.WriteBytes(Utility.Serialize(sVerbinderKz))
                stream.WriteBytes(Utility.Serialize(eTechAbwBeschichtung))
                stream.WriteBytes(Utility.Serialize(eTechAbwEloxal))
                stream.WriteBytes(Utility.Serialize(eMechAbwBeschichtung))
                stream.WriteBytes(Utility.Serialize(iAnzVbkomp))
                stream.WriteBytes(Utility.Serialize(lPtrLSPvbkomp))
                stream.WriteBytes(Utility.Serialize(lPtrLSPvbkompHP))
                stream.WriteBytes(Utility.Serialize(iWerksKundenVerbund))
                stream.WriteBytes(Utility.Serialize(iAnzVerb))
                stream.WriteBytes(Utility.Serialize(lPtrLSPverb))
                stream.WriteBytes(Utility.Serialize(lPtrLSPverbHP))
                stream.WriteBytes(Utility.Serialize(iBeschichterAusfPaletteEloxal))
                stream.WriteBytes(Utility.Serialize(iOptiKalk))
                stream.WriteBytes(Utility.Serialize(lPtrFix))
                stream.WriteBytes(Utility.Serialize(iImVerbinderSet))
                stream.WriteBytes(Utility.Serialize(iWechselEinleger))
                stream.WriteBytes(Utility.Serialize(eBreiteAufdStd))
                stream.WriteBytes(Utility.Serialize(iMassGebKopp))
                stream.WriteBytes(Utility.Serialize(sFrei3))
                ' rollmontage, rahmnippel, rollichterahm and gurthoehe are written here, and
                ' eRollmontage, eRahmnippel, eRollichterahm and eGurthoehe follow a few lines
                ' later; they are separate fields with separate slots, so each must stay in its
                ' own position.
                stream.WriteBytes(Utility.Serialize(rollmontage))
                stream.WriteBytes(Utility.Serialize(rahmnippel))
                stream.WriteBytes(Utility.Serialize(schnittwinkel))
                stream.WriteBytes(Utility.Serialize(rollichterahm))
                stream.WriteBytes(Utility.Serialize(gurthoehe))
                stream.WriteBytes(Utility.Serialize(flatterabmass))
                stream.WriteBytes(Utility.Serialize(nuttiefe))
                stream.WriteBytes(Utility.Serialize(nuttiefealu))
                stream.WriteBytes(Utility.Serialize(nutbreite))
                stream.WriteBytes(Utility.Serialize(nutbreitealuteil))
                stream.WriteBytes(Utility.Serialize(eFalzTiefe))
                stream.WriteBytes(Utility.Serialize(sFalzTiefeWechsel))
                stream.WriteBytes(Utility.Serialize(bRollDatenDa))
                stream.WriteBytes(Utility.Serialize(eRollmontage))
                stream.WriteBytes(Utility.Serialize(eRahmnippel))
                stream.WriteBytes(Utility.Serialize(eRollichterahm))
                stream.WriteBytes(Utility.Serialize(eGurthoehe))
                ' lPtrLSProll and lPtrLSProllfuehr are separated by eAbstOben and eAbstUnten, so
                ' their slots follow this interleaving rather than any grouping by name.
                stream.WriteBytes(Utility.Serialize(lPtrLSProll))
                stream.WriteBytes(Utility.Serialize(eAbstOben))
                stream.WriteBytes(Utility.Serialize(eAbstUnten))
                stream.WriteBytes(Utility.Serialize(lPtrLSProllfuehr))
                stream.WriteBytes(Utility.Serialize(sFrei4))
                stream.WriteBytes(Utility.Serialize(lPtrONT))
                stream.WriteBytes(Utility.Serialize(ePlusMass))
                stream.WriteBytes(Utility.Serialize(prgrnr))
                stream.WriteBytes(Utility.Serialize(prgtyp))
                stream.WriteBytes(Utility.Serialize(weiterb))
                stream.WriteBytes(Utility.Serialize(sZusVerb))
                stream.WriteBytes(Utility.Serialize(sZusAfalz))
                stream.WriteBytes(Utility.Serialize(eZusszl))
                stream.WriteBytes(Utility.Serialize(eZusfszl))
                stream.WriteBytes(Utility.Serialize(sZusSkznr))
                stream.WriteBytes(Utility.Serialize(sZusPrgnr))
                stream.WriteBytes(Utility.Serialize(sGedrehtAusw))
                stream.WriteBytes(Utility.Serialize(eBohrTiefe))
                stream.WriteBytes(Utility.Serialize(sMkKoppNr))
                stream.WriteBytes(Utility.Serialize(sGriffsitz))
                stream.WriteBytes(Utility.Serialize(lPtrLspEinlZuBld))
                stream.WriteBytes(Utility.Serialize(sLageGlasleiste))
                stream.WriteBytes(Utility.Serialize(eBeschlagsfalzmass))
                stream.WriteBytes(Utility.Serialize(eGesamtAnsichtAufdopplung))
                stream.WriteBytes(Utility.Serialize(iPosindCnc))
                stream.WriteBytes(Utility.Serialize(lPtrLSPnutfalz))
                stream.WriteBytes(Utility.Serialize(eEinstandBeschlag))
                stream.WriteBytes(Utility.Serialize(eProfilAnsichtsbreite))
                stream.WriteBytes(Utility.Serialize(sAuflageSeite))
                stream.WriteBytes(Utility.Serialize(sKoppsys))
                stream.WriteBytes(Utility.Serialize(iInnerhalbVerm))
                stream.WriteBytes(Utility.Serialize(sFrei5))
                stream.WriteBytes(Utility.Serialize(ePrsKalEpr))
                stream.WriteBytes(Utility.Serialize(ePrsKalVerschn))
                stream.WriteBytes(Utility.Serialize(sPrsKantelNr))
                ' Last write. A new field appended after sPrsHolzausf leaves the offsets of all
                ' earlier fields unchanged, while a field inserted anywhere above shifts
                ' everything that follows it.
                stream.WriteBytes(Utility.Serialize(sPrsHolzausf))

                ' ToArray is taken inside Try, before Finally flushes and closes the stream, so
                ' the array is obtained while the stream is still open.
                b = stream.ToArray
            Finally
                ' Flush and Close run on the normal path and also when a write throws; in the
                ' failing case the exception continues to the caller after the stream is closed,
                ' and no partial array is returned.
                stream.Flush()
                stream.Close()
            End Try
            Return b
        End Function

    End Class

    ''' <summary>
    ''' Small record holding a length and a fixed-width order code. It can be created empty or from
    ''' bytes, copied with Clone, measured with SizeOf and written with Serialize. Serialize,
    ''' Deserialize and SizeOf all handle the same two fields, eLaenge first and sBestellkode
    ''' second, which is what lets Deserialize take back the bytes that Serialize produced.
    ''' </summary>
    Public NotInheritable Class lspStange : Implements ISimpleCloneable(Of lspStange), ITransformable

        ''' <summary>
        ''' Leaves eLaenge at 0 and sBestellkode at the 50-wide FixedString created by its field
        ''' initializer; Clone uses this constructor before assigning both properties.
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>
        ''' Field initializers run before this body, so m_sBestellkode already holds a 50-wide
        ''' FixedString when Deserialize fills both properties from the given bytes.
        ''' </summary>
        Public Sub New(ByVal transformation() As Byte)
            Deserialize(transformation)
        End Sub

        Private m_eLaenge As Single
        Public Property eLaenge() As Single
            Get
                Return m_eLaenge
            End Get
            Set(ByVal value As Single)
                m_eLaenge = value
            End Set
        End Property
        ''' <summary>
        ''' The width of 50 is set once here; the setter rebuilds from m_sBestellkode.Length, so the
        ''' width stays 50 for the life of the instance.
        ''' </summary>
        Private m_sBestellkode As New Text.FixedString(50)
        Public Property sBestellkode() As Text.FixedString
            Get
                Return m_sBestellkode
            End Get
            Set(ByVal value As Text.FixedString)
                ' Rejecting Nothing keeps the backing field set at all times, which Clone (calling
                ' sBestellkode.Clone) and SizeOf depend on.
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' Stores a new FixedString built from the current width and the given value, not
                ' the caller's instance, so the field's width does not follow the argument.
                ' Assigning a value whose Length is 80 still yields a FixedString constructed with
                ' width 50; how the value is fitted to that width is decided by FixedString.
                m_sBestellkode = New Text.FixedString(m_sBestellkode.Length, value)
            End Set
        End Property

        ''' <summary>
        ''' Constant 1, reported through the Version property and the same for every instance.
        ''' </summary>
        Private Const s_Version As Integer = 1
        Public ReadOnly Property Version() As Integer Implements ITransformable.Version
            Get
                Return Types.lspStange.s_Version
            End Get
        End Property

        ''' <summary>
        ''' Reads the two fields in the order Serialize writes them: first eLaenge, then
        ''' sBestellkode. The properties themselves are passed as arguments; when VB passes a
        ''' property to a ByRef parameter, it assigns the result back through the setter, so a value
        ''' read for sBestellkode would go through the Nothing check and be rebuilt at width 50.
        ''' </summary>
        Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
            Dim stream As New Telbetra.Framework.IO.ArchiveStream(transformation)
            Try
                Utility.Deserialize(stream, eLaenge)
                Utility.Deserialize(stream, sBestellkode)
            Finally
                ' Flush and Close run whether or not a read throws, so the stream is released
                ' before any exception reaches the caller.
                stream.Flush()
                stream.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Builds a fresh instance and copies both fields through their setters; the result of
        ''' sBestellkode.Clone is then wrapped again by the setter at the new instance's width of
        ''' 50.
        ''' </summary>
        Public Function Clone() As lspStange Implements ISimpleCloneable(Of lspStange).Clone
            Return New lspStange With { _
                .eLaenge = Me.eLaenge, _
                .sBestellkode = Me.sBestellkode.Clone _
            }
        End Function

        ''' <summary>
        ''' Adds the size of each field that Serialize writes, one term per field; the result is the
        ''' value Serialize passes to its ArchiveStream, so a field added to Serialize needs a term
        ''' here too. The leading 0 only lets each term sit on its own continued line.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Return 0 + _
            Utility.SizeOf(Me.eLaenge) + _
            Utility.SizeOf(Me.sBestellkode)
        End Function

        ''' <summary>
        ''' Writes eLaenge and then sBestellkode, the order Deserialize reads them, so an array from
        ''' this method can be passed to the byte constructor or to Deserialize.
        ''' </summary>
        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim stream As New Telbetra.Framework.IO.ArchiveStream(Me.SizeOf)
            Dim b() As Byte = Nothing
            Try
                stream.WriteBytes(Utility.Serialize(eLaenge))
                stream.WriteBytes(Utility.Serialize(sBestellkode))
                b = stream.ToArray
            Finally
                stream.Flush()
                stream.Close()
            End Try
            Return b
        End Function

    End Class

End Namespace
