' Makes a field-by-field copy of an lsprecord that shares no arrays with the original. The new
' record comes from the parameterless constructor, which supplies the target arrays. Members are
' copied in one of four ways: direct assignment, the member's own Clone, Array.Copy into the
' clone's array, or Utility.Clone for the two structured members. The ConstructionElement array is
' rebuilt only when bHasConstructionElement is set. The source record is only read, and each step
' writes to a different member of the new record, so the steps do not depend on one another.
Namespace Types
Partial Public NotInheritable Class lsprecord
    Implements ISimpleCloneable(Of lsprecord), ITransformable

    ''' <summary>
    ''' Returns a new record and leaves Me unchanged. A field added to the class is not copied
    ''' unless a matching step is added here; without one, the clone keeps whatever the constructor
    ''' gave that field.
    ''' </summary>
    Public Function Clone() As lsprecord Implements ISimpleCloneable(Of lsprecord).Clone
        ' In Visual Basic the function name is also its return variable, so every later Clone.x
        ' assignment writes into this new instance. It has to be created first. Its constructor
        ' must also allocate every array that the Array.Copy steps below write into.
        Clone = New lsprecord
        ' Plain assignments such as this one copy the value held in the field. For a
        ' reference-typed field, the clone and the original would refer to the same object.
        Clone.satzken = Me.satzken
        ' Members copied through their own Clone get the result of that call rather than the
        ' original reference. How deep that copy goes depends on the member's type.
        Clone.atnr = Me.atnr.Clone
        Clone.atnrind = Me.atnrind
        Clone.posken = Me.posken
        Clone.pos = Me.pos.Clone
        Clone.posind = Me.posind
        Clone.lfnr = Me.lfnr
        Clone.lauf = Me.lauf
        Clone.profilgr = Me.profilgr.Clone
        Clone.ausf = Me.ausf.Clone
        Clone.sAusfTextIA = Me.sAusfTextIA.Clone
        Clone.sTrennKz = Me.sTrennKz.Clone
        ' Array.Copy copies into the array the constructor already created; it does not allocate a
        ' new one. The clone's array must be at least as long as Me's, or the call throws. A
        ' source array of Nothing also throws. For example, with three source elements, elements 0
        ' to 2 of the clone's array are overwritten, and any extra slots in a longer target keep
        ' their constructor values.
        Array.Copy(Me.iRGBinnen, Clone.iRGBinnen, Me.iRGBinnen.Length)
        Array.Copy(Me.iRGBaussen, Clone.iRGBaussen, Me.iRGBaussen.Length)
        ' Quantity-type scalars are assigned directly. The clone starts with the same counts as
        ' the original, and the two can then be changed independently.
        Clone.stck = Me.stck
        Clone.feld = Me.feld
        Clone.bogennr = Me.bogennr
        Clone.hauptident = Me.hauptident
        Clone.teilident = Me.teilident.Clone
        Clone.prnr = Me.prnr.Clone
        Clone.sProfilNr = Me.sProfilNr.Clone
        Clone.iVariantenNr = Me.iVariantenNr
        Clone.bez = Me.bez.Clone
        Clone.quernr = Me.quernr.Clone
        Clone.typ = Me.typ
        Clone.sprtyp = Me.sprtyp
        Clone.sprvar = Me.sprvar
        Clone.posart = Me.posart
        Clone.elementart = Me.elementart
        Clone.feldart = Me.feldart
        Clone.stckart = Me.stckart
        Clone.stcklage = Me.stcklage
        Clone.verb = Me.verb.Clone
        Clone.verbart = Me.verbart.Clone
        Clone.verbform = Me.verbform.Clone
        ' Each measurement array (laenge through gwink) keeps its own storage in the clone.
        ' Replacing clone.laenge(0) later does not change Me.laenge(0). This follows from copying
        ' elements into a separate array instead of assigning the array reference.
        Array.Copy(Me.laenge, Clone.laenge, Me.laenge.Length)
        Array.Copy(Me.bogenlaenge, Clone.bogenlaenge, Me.bogenlaenge.Length)
        Array.Copy(Me.eLichtbogenlaenge, Clone.eLichtbogenlaenge, Me.eLichtbogenlaenge.Length)
        Array.Copy(Me.sekwink, Clone.sekwink, Me.sekwink.Length)
        Array.Copy(Me.eLichtsekwink, Clone.eLichtsekwink, Me.eLichtsekwink.Length)
        Array.Copy(Me.breite, Clone.breite, Me.breite.Length)
        Array.Copy(Me.staerke, Clone.staerke, Me.staerke.Length)
        Array.Copy(Me.lima, Clone.lima, Me.lima.Length)
        Array.Copy(Me.falzlima, Clone.falzlima, Me.falzlima.Length)
        Array.Copy(Me.wink, Clone.wink, Me.wink.Length)
        Array.Copy(Me.gwink, Clone.gwink, Me.gwink.Length)
        Clone.innenrad = Me.innenrad
        Clone.aussenrad = Me.aussenrad
        Clone.stckprf = Me.stckprf
        Clone.stange = Me.stange
        Clone.eBruttoPreis = Me.eBruttoPreis
        Clone.iKgPreis = Me.iKgPreis
        Clone.eBruttoPreisOberfl = Me.eBruttoPreisOberfl
        Clone.epr = Me.epr
        Clone.eprProf = Me.eprProf
        Clone.eprOberfl = Me.eprOberfl
        Array.Copy(Me.eprBeschichter, Clone.eprBeschichter, Me.eprBeschichter.Length)
        Clone.gpr = Me.gpr
        Clone.posgpr = Me.posgpr
        Clone.verschn = Me.verschn
        Clone.sBestellkodeAllg = Me.sBestellkodeAllg.Clone
        Clone.sBestellkodeAusf = Me.sBestellkodeAusf.Clone
        Clone.sBestellkodeProf = Me.sBestellkodeProf.Clone
        Clone.sBestellkodeBeschichter = Me.sBestellkodeBeschichter.Clone
        ' The ptr and lPtr fields are assigned as they stand. The clone holds exactly the same
        ' values as the original, and whatever those values identify is not duplicated here.
        Clone.ptrSKO = Me.ptrSKO
        Clone.ptrLSM = Me.ptrLSM
        Clone.ptrLSE = Me.ptrLSE
        Clone.ptrLSK = Me.ptrLSK
        Clone.ptrLSD = Me.ptrLSD
        Clone.ptrLSPaufd = Me.ptrLSPaufd
        Clone.ptrLSR = Me.ptrLSR
        Clone.kglfm = Me.kglfm
        Clone.fach = Me.fach
        Clone.einh = Me.einh.Clone
        Clone.einhnr = Me.einhnr
        Clone.bem = Me.bem.Clone
        Clone.element = Me.element
        Clone.feldneu = Me.feldneu
        Clone.lssvh = Me.lssvh
        Clone.standaend = Me.standaend
        Clone.kalkberech = Me.kalkberech
        Clone.glsdicht = Me.glsdicht
        Clone.sLageLO = Me.sLageLO
        Clone.iAnzVerst = Me.iAnzVerst
        Clone.falzrad = Me.falzrad
        Array.Copy(Me.eWink42, Clone.eWink42, Me.eWink42.Length)
        Clone.RolladenAuswertung = Me.RolladenAuswertung
        Clone.ptrLSMfeld = Me.ptrLSMfeld
        Array.Copy(Me.eFalzAufFalz, Clone.eFalzAufFalz, Me.eFalzAufFalz.Length)
        Clone.sArtNrIntern = Me.sArtNrIntern.Clone
        Clone.sHolzartbez = Me.sHolzartbez.Clone
        Clone.lPtrProfTeil = Me.lPtrProfTeil
        Clone.sAusfAnstrGrd = Me.sAusfAnstrGrd.Clone
        Clone.sAusfAnstrGrdIA = Me.sAusfAnstrGrdIA.Clone
        Clone.iLieferArt = Me.iLieferArt
        Clone.eFalzradSpr = Me.eFalzradSpr
        Clone.sRaltonIA = Me.sRaltonIA.Clone
        Clone.sVentNr = Me.sVentNr.Clone
        Clone.sVentSkz = Me.sVentSkz.Clone
        Clone.eVentBreite = Me.eVentBreite
        Clone.eVentHoehe = Me.eVentHoehe
        Clone.eVentAbstand = Me.eVentAbstand
        Array.Copy(Me.eVentStart, Clone.eVentStart, Me.eVentStart.Length)
        Clone.sPrfSystem = Me.sPrfSystem.Clone
        Clone.sPrfSystemVariante = Me.sPrfSystemVariante.Clone
        Clone.iPrfAendModus = Me.iPrfAendModus
        Clone.iPrfProfilForm = Me.iPrfProfilForm
        Clone.sPrfPreisgruppe = Me.sPrfPreisgruppe.Clone
        Clone.sPrfPreisgruppeOberfl = Me.sPrfPreisgruppeOberfl.Clone
        Clone.sPrfPreisgruppeBeschichter = Me.sPrfPreisgruppeBeschichter.Clone
        Clone.sPrfVstvar = Me.sPrfVstvar.Clone
        Clone.sPrfNutfalzvar = Me.sPrfNutfalzvar.Clone
        Clone.iPrfStulpvar = Me.iPrfStulpvar
        Clone.iPrfHerkunft = Me.iPrfHerkunft
        Clone.ePrfOberfl = Me.ePrfOberfl
        Clone.lPrfIdNr = Me.lPrfIdNr
        Clone.iPrfBasisProfil = Me.iPrfBasisProfil
        Clone.sPrfHolzart = Me.sPrfHolzart.Clone
        Clone.sQusLage = Me.sQusLage
        Clone.sQusAP = Me.sQusAP.Clone
        Clone.sQusEP = Me.sQusEP.Clone
        Clone.sQusMP = Me.sQusMP.Clone
        Clone.eQusRadius = Me.eQusRadius
        ' The count iAnzUmr and the value lPtrUmr are copied separately. In the clone they agree
        ' with each other exactly as much as they did in Me; nothing here recalculates or checks
        ' them.
        Clone.iAnzUmr = Me.iAnzUmr
        Clone.lPtrUmr = Me.lPtrUmr
        Clone.iTypHPvonZP = Me.iTypHPvonZP
        Clone.iSprUeberlappend = Me.iSprUeberlappend
        Array.Copy(Me.ePrfOberflAI, Clone.ePrfOberflAI, Me.ePrfOberflAI.Length)
        Clone.iNichtAuswerten = Me.iNichtAuswerten
        Clone.sHersteller = Me.sHersteller.Clone
        Clone.iPrfBaugruppe = Me.iPrfBaugruppe
        Clone.iPSHnichtauswerten = Me.iPSHnichtauswerten
        Clone.sFrei1 = Me.sFrei1.Clone
        Clone.skznr = Me.skznr.Clone
        Clone.gfalz = Me.gfalz.Clone
        Clone.afalz = Me.afalz.Clone
        Clone.falz = Me.falz.Clone
        Clone.anstrichnr = Me.anstrichnr.Clone
        Clone.oberfl = Me.oberfl.Clone
        Clone.sAusftextorg = Me.sAusftextorg.Clone
        Clone.fblage = Me.fblage
        Clone.fbhoeheaussen = Me.fbhoeheaussen
        Clone.fbtiefeaussen = Me.fbtiefeaussen
        Clone.fbhoeheinnen = Me.fbhoeheinnen
        Clone.fbtiefeinnen = Me.fbtiefeinnen
        Clone.fbnuttiefe = Me.fbnuttiefe
        Clone.ptrLSPsegm = Me.ptrLSPsegm
        ' anzsegm and ptrLSPsegm are copied side by side without any check between them. Their
        ' relationship in the clone is the same as in the source record.
        Clone.anzsegm = Me.anzsegm
        Array.Copy(Me.szl, Clone.szl, Me.szl.Length)
        Array.Copy(Me.fszl, Clone.fszl, Me.fszl.Length)
        Clone.anlagelu = Me.anlagelu.Clone
        Clone.anlagero = Me.anlagero.Clone
        Clone.abstandl = Me.abstandl
        Clone.abstandr = Me.abstandr
        Clone.kmassli = Me.kmassli
        Clone.kmassre = Me.kmassre
        Clone.KantelNr = Me.KantelNr.Clone
        Clone.Holzausf = Me.Holzausf.Clone
        Clone.KantBreite = Me.KantBreite
        Clone.KantStaerke = Me.KantStaerke
        Clone.KantLaenge = Me.KantLaenge
        Clone.LaengenZugabe = Me.LaengenZugabe
        Clone.GeduldVers = Me.GeduldVers
        Clone.laengeidx = Me.laengeidx
        Clone.sSZTausch = Me.sSZTausch
        Clone.sFalzwechsel = Me.sFalzwechsel.Clone
        Clone.sKantForm = Me.sKantForm.Clone
        Clone.sStueckPreis = Me.sStueckPreis
        Array.Copy(Me.eSegmAussen, Clone.eSegmAussen, Me.eSegmAussen.Length)
        Array.Copy(Me.eSegmInnen, Clone.eSegmInnen, Me.eSegmInnen.Length)
        Clone.sSkizzeBereich = Me.sSkizzeBereich.Clone
        Array.Copy(Me.eEinstandMasskette, Clone.eEinstandMasskette, Me.eEinstandMasskette.Length)
        Array.Copy(Me.eSzlVerb, Clone.eSzlVerb, Me.eSzlVerb.Length)
        Clone.eEinlBreite = Me.eEinlBreite
        Clone.lLspNrAnfang = Me.lLspNrAnfang
        Clone.lLspNrEnde = Me.lLspNrEnde
        Clone.sAenderungNFvar = Me.sAenderungNFvar
        Clone.iGrzBrSegm = Me.iGrzBrSegm
        Clone.eHornLg = Me.eHornLg
        Clone.sHornSkz = Me.sHornSkz.Clone
        Array.Copy(Me.eFalzTiefeGDT, Clone.eFalzTiefeGDT, Me.eFalzTiefeGDT.Length)
        Clone.iHornLage = Me.iHornLage
        Array.Copy(Me.eHornLgUO, Clone.eHornLgUO, Me.eHornLgUO.Length)
        Clone.sHornSkzUO = Me.sHornSkzUO.Clone
        Clone.lLSPnrAufdKopie = Me.lLSPnrAufdKopie
        Clone.lLSPnrAufdGMK = Me.lLSPnrAufdGMK
        Array.Copy(Me.eGlasDicke, Clone.eGlasDicke, Me.eGlasDicke.Length)
        Clone.lLSPnrTbog = Me.lLSPnrTbog
        Clone.lLSPnrTgll = Me.lLSPnrTgll
        Clone.iTeilbogen = Me.iTeilbogen
        Clone.sKantelAufbau = Me.sKantelAufbau.Clone
        Clone.sKantelLieferant = Me.sKantelLieferant.Clone
        Array.Copy(Me.iTeileVerbinden, Clone.iTeileVerbinden, Me.iTeileVerbinden.Length)
        Clone.iGlasleisteAustrennen = Me.iGlasleisteAustrennen
        Clone.iKappschnitteAusfuehren = Me.iKappschnitteAusfuehren
        Clone.eLgInnenkante = Me.eLgInnenkante
        Clone.lLSPnrSegmTbog = Me.lLSPnrSegmTbog
        Clone.iKantelauswerten = Me.iKantelauswerten
        Clone.iLzNrFS = Me.iLzNrFS
        Clone.sFrei2 = Me.sFrei2.Clone
        ' tDichtungEA is passed, source first and clone member second, to Utility.Clone instead of
        ' Array.Copy or a Clone method. Its copy behaviour is therefore whatever that helper does
        ' with the pair.
        Utility.Clone(Me.tDichtungEA, Clone.tDichtungEA)
        Clone.nrerg = Me.nrerg.Clone
        Clone.ptrLSPverst = Me.ptrLSPverst
        Clone.ancode = Me.ancode.Clone
        Clone.abcode = Me.abcode.Clone
        Clone.entwabstand = Me.entwabstand.Clone
        Clone.bemEntw = Me.bemEntw.Clone
        Clone.duebeln = Me.duebeln.Clone
        Clone.bemDueb = Me.bemDueb.Clone
        Clone.iDoppelteilNr = Me.iDoppelteilNr
        Clone.sAusfnrorg = Me.sAusfnrorg.Clone
        Clone.sAusftextorgIA = Me.sAusftextorgIA.Clone
        Clone.sTrennKzorg = Me.sTrennKzorg.Clone
        Clone.sKzKorrGehr = Me.sKzKorrGehr
        Clone.ptrLSPstulp = Me.ptrLSPstulp
        Clone.eLgFeBiegeteil = Me.eLgFeBiegeteil
        Clone.eLgZuBiegeteil = Me.eLgZuBiegeteil
        Clone.sInBiegeteil = Me.sInBiegeteil
        Clone.eVerstkurzRoll = Me.eVerstkurzRoll
        Clone.iLageProfil = Me.iLageProfil
        Clone.iWinkelZusProfil = Me.iWinkelZusProfil
        Clone.iUeberschlagEntfernen = Me.iUeberschlagEntfernen
        Clone.iFormelNr = Me.iFormelNr
        Clone.eLgUmlaufend = Me.eLgUmlaufend
        Clone.sInUmlaufend = Me.sInUmlaufend
        Clone.sLoseKopplung = Me.sLoseKopplung
        Clone.sDichtvar = Me.sDichtvar.Clone
        Clone.iLageKammer = Me.iLageKammer
        Clone.sKennung = Me.sKennung.Clone
        Clone.eVstLageUnten = Me.eVstLageUnten
        Array.Copy(Me.eVstEinschubtiefeMax, Clone.eVstEinschubtiefeMax, Me.eVstEinschubtiefeMax.Length)
        Array.Copy(Me.eVstEinschubtiefeOben, Clone.eVstEinschubtiefeOben, Me.eVstEinschubtiefeOben.Length)
        Array.Copy(Me.eVstEinschubtiefeUnten, Clone.eVstEinschubtiefeUnten, Me.eVstEinschubtiefeUnten.Length)
        Clone.iTechnKennung = Me.iTechnKennung
        Clone.sAusfInnenText = Me.sAusfInnenText.Clone
        Clone.sAusfInnenAttr = Me.sAusfInnenAttr.Clone
        Clone.sAusfAussenText = Me.sAusfAussenText.Clone
        Clone.sAusfAussenAttr = Me.sAusfAussenAttr.Clone
        Clone.sGrdKoerperText = Me.sGrdKoerperText.Clone
        Clone.sGrdKoerperAttr = Me.sGrdKoerperAttr.Clone
        Clone.iFarbKz = Me.iFarbKz
        Clone.sKennWoher = Me.sKennWoher
        Clone.iAusfNrGlsDicht = Me.iAusfNrGlsDicht
        Clone.sGlsDichtAusfText = Me.sGlsDichtAusfText.Clone
        Clone.iArtBgrp = Me.iArtBgrp
        Clone.iLageBgrp = Me.iLageBgrp
        Clone.iBezugBgrp = Me.iBezugBgrp
        Clone.eEinstBgrp = Me.eEinstBgrp
        Clone.iAnzBgrp = Me.iAnzBgrp
        Clone.lPtrLSPbgrp = Me.lPtrLSPbgrp
        Clone.iAusfMawiHand = Me.iAusfMawiHand
        Clone.sRabattGrp = Me.sRabattGrp.Clone
        Clone.eRabatt = Me.eRabatt
        Clone.sRabattGrpOberfl = Me.sRabattGrpOberfl.Clone
        Clone.eRabattOberfl = Me.eRabattOberfl
        Clone.iUrTypBgrp = Me.iUrTypBgrp
        Clone.lPtrLSPbgrpHP = Me.lPtrLSPbgrpHP
        Clone.iAnzStangen = Me.iAnzStangen
        ' iAnzStangen is assigned on the previous line and tStangen is copied here through
        ' Utility.Clone. The stored count and the collection are handled independently, so any
        ' mismatch in Me carries over unchanged.
        Utility.Clone(Me.tStangen, Clone.tStangen)
        Clone.iSonderFarbe = Me.iSonderFarbe
        Array.Copy(Me.eFalzTiefeK, Clone.eFalzTiefeK, Me.eFalzTiefeK.Length)
        Array.Copy(Me.eGlasFalzTiefe, Clone.eGlasFalzTiefe, Me.eGlasFalzTiefe.Length)
        Clone.eFalzHoehe = Me.eFalzHoehe
        Clone.iLfdNrBgrp = Me.iLfdNrBgrp
        Clone.sBeschichter = Me.sBeschichter.Clone
        Clone.sAusfVariante = Me.sAusfVariante.Clone
        Clone.iBeschichtungsArt = Me.iBeschichtungsArt
        Clone.iLieferVariante = Me.iLieferVariante
        Clone.sVerbinderKz = Me.sVerbinderKz.Clone
        Array.Copy(Me.eTechAbwBeschichtung, Clone.eTechAbwBeschichtung, Me.eTechAbwBeschichtung.Length)
        Array.Copy(Me.eTechAbwEloxal, Clone.eTechAbwEloxal, Me.eTechAbwEloxal.Length)
        Array.Copy(Me.eMechAbwBeschichtung, Clone.eMechAbwBeschichtung, Me.eMechAbwBeschichtung.Length)
        ' The counts and pointer values for the vbkomp and verb groups (iAnzVbkomp through
        ' lPtrLSPverbHP) are plain assignments. They are not tied to any array length inside this
        ' method.
        Clone.iAnzVbkomp = Me.iAnzVbkomp
        Clone.lPtrLSPvbkomp = Me.lPtrLSPvbkomp
        Clone.lPtrLSPvbkompHP = Me.lPtrLSPvbkompHP
        Clone.iWerksKundenVerbund = Me.iWerksKundenVerbund
        Clone.iAnzVerb = Me.iAnzVerb
        Clone.lPtrLSPverb = Me.lPtrLSPverb
        Clone.lPtrLSPverbHP = Me.lPtrLSPverbHP
        Array.Copy(Me.iBeschichterAusfPaletteEloxal, Clone.iBeschichterAusfPaletteEloxal, Me.iBeschichterAusfPaletteEloxal.Length)
        Clone.iOptiKalk = Me.iOptiKalk
        Clone.lPtrFix = Me.lPtrFix
        Clone.iImVerbinderSet = Me.iImVerbinderSet
        Clone.iWechselEinleger = Me.iWechselEinleger
        Clone.eBreiteAufdStd = Me.eBreiteAufdStd
        Clone.iMassGebKopp = Me.iMassGebKopp
        Clone.sFrei3 = Me.sFrei3.Clone
        Clone.rollmontage = Me.rollmontage
        Clone.rahmnippel = Me.rahmnippel
        Clone.schnittwinkel = Me.schnittwinkel
        Clone.rollichterahm = Me.rollichterahm
        Clone.gurthoehe = Me.gurthoehe
        Clone.flatterabmass = Me.flatterabmass
        Clone.nuttiefe = Me.nuttiefe
        Clone.nuttiefealu = Me.nuttiefealu
        Clone.nutbreite = Me.nutbreite
        Clone.nutbreitealuteil = Me.nutbreitealuteil
        Array.Copy(Me.eFalzTiefe, Clone.eFalzTiefe, Me.eFalzTiefe.Length)
        Clone.sFalzTiefeWechsel = Me.sFalzTiefeWechsel.Clone
        ' bRollDatenDa and the roll arrays that follow get their own storage in the clone, copied
        ' with the same length rule as the other arrays.
        Array.Copy(Me.bRollDatenDa, Clone.bRollDatenDa, Me.bRollDatenDa.Length)
        Array.Copy(Me.eRollmontage, Clone.eRollmontage, Me.eRollmontage.Length)
        Array.Copy(Me.eRahmnippel, Clone.eRahmnippel, Me.eRahmnippel.Length)
        Array.Copy(Me.eRollichterahm, Clone.eRollichterahm, Me.eRollichterahm.Length)
        Array.Copy(Me.eGurthoehe, Clone.eGurthoehe, Me.eGurthoehe.Length)
        Clone.lPtrLSProll = Me.lPtrLSProll
        Array.Copy(Me.eAbstOben, Clone.eAbstOben, Me.eAbstOben.Length)
        Array.Copy(Me.eAbstUnten, Clone.eAbstUnten, Me.eAbstUnten.Length)
        ' lPtrLSProllfuehr holds pointer-style values inside an array. The array object is
        ' separate in the clone, but every element value is identical to the original's.
        Array.Copy(Me.lPtrLSProllfuehr, Clone.lPtrLSProllfuehr, Me.lPtrLSProllfuehr.Length)
        Clone.sFrei4 = Me.sFrei4.Clone
        Clone.lPtrONT = Me.lPtrONT
        Clone.ePlusMass = Me.ePlusMass
        Clone.prgrnr = Me.prgrnr.Clone
        Clone.prgtyp = Me.prgtyp.Clone
        Clone.weiterb = Me.weiterb.Clone
        Clone.sZusVerb = Me.sZusVerb.Clone
        Clone.sZusAfalz = Me.sZusAfalz.Clone
        Array.Copy(Me.eZusszl, Clone.eZusszl, Me.eZusszl.Length)
        Array.Copy(Me.eZusfszl, Clone.eZusfszl, Me.eZusfszl.Length)
        Clone.sZusSkznr = Me.sZusSkznr.Clone
        Clone.sZusPrgnr = Me.sZusPrgnr.Clone
        Clone.sGedrehtAusw = Me.sGedrehtAusw
        Clone.eBohrTiefe = Me.eBohrTiefe
        Clone.sMkKoppNr = Me.sMkKoppNr
        Clone.sGriffsitz = Me.sGriffsitz
        Clone.lPtrLspEinlZuBld = Me.lPtrLspEinlZuBld
        Clone.sLageGlasleiste = Me.sLageGlasleiste
        Clone.eBeschlagsfalzmass = Me.eBeschlagsfalzmass
        Clone.eGesamtAnsichtAufdopplung = Me.eGesamtAnsichtAufdopplung
        Clone.iPosindCnc = Me.iPosindCnc
        ' lPtrLSPnutfalz is copied element by element like the other arrays. After this step the
        ' clone's elements equal Me's, but the array itself is not shared.
        Array.Copy(Me.lPtrLSPnutfalz, Clone.lPtrLSPnutfalz, Me.lPtrLSPnutfalz.Length)
        Clone.eEinstandBeschlag = Me.eEinstandBeschlag
        Clone.eProfilAnsichtsbreite = Me.eProfilAnsichtsbreite
        Clone.sAuflageSeite = Me.sAuflageSeite
        Clone.sKoppsys = Me.sKoppsys.Clone
        Clone.iInnerhalbVerm = Me.iInnerhalbVerm
        Clone.sFrei5 = Me.sFrei5.Clone
        Array.Copy(Me.ePrsKalEpr, Clone.ePrsKalEpr, Me.ePrsKalEpr.Length)
        Array.Copy(Me.ePrsKalVerschn, Clone.ePrsKalVerschn, Me.ePrsKalVerschn.Length)
        Clone.sPrsKantelNr = Me.sPrsKantelNr.Clone
        Clone.sPrsHolzausf = Me.sPrsHolzausf.Clone

        ' KantenTyp is copied only when bHasConstructionElement is set and the source array
        ' exists. Otherwise Clone.KantenTyp keeps whatever value the constructor gave it.
        If bHasConstructionElement AndAlso Me.KantenTyp IsNot Nothing Then
            ' A list is used because the array is rebuilt element by element and then turned back
            ' into an array of exactly the source's length.
            Dim aList As New List(Of ConstructionElement)
            ' Elements are visited in array order, so the clone's array has the same order. For
            ' example, a two-element KantenTyp becomes a two-element array holding the Clone
            ' results of element 0 and element 1.
            For Each e As ConstructionElement In Me.KantenTyp
                ' Each entry is the element's own Clone result, not the original reference, so the
                ' clone's array never contains the same entries as Me's array. An entry of Nothing
                ' would fail on this call.
                aList.Add(e.Clone())
            Next
            ' ToArray always produces a new array. An empty source gives an empty array rather
            ' than Nothing.
            Clone.KantenTyp = aList.ToArray()
        End If
        ' iIdxHolzArt is copied after the conditional block. It is set whether or not the
        ' KantenTyp branch runs.
        Clone.iIdxHolzArt = Me.iIdxHolzArt
    End Function

End Class
End Namespace
