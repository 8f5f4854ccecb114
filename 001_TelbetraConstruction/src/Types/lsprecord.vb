Option Strict On
Option Explicit On

Imports Telbetra.Framework
Imports Telbetra.Framework.Attributes
Imports Telbetra.Construction.Text
Namespace Types

	Partial Public NotInheritable Class lsprecord
        Implements ISimpleCloneable(Of lsprecord)
        Implements ITransformable

        ''' <summary>
        ''' Each FixedString and FixedStringCollection field has its own New in its initializer, so
        ''' every record gets its own text buffers and two records never share one. The widths given
        ''' here (8, 20, 60 and so on) are the fixed text lengths of the line item.
        ''' </summary>
        Private m_satzken As Short
        ''' <summary>
        ''' Width 8 is shared with m_pos, m_sVentSkz and m_sHornSkz, and is the second argument of
        ''' m_skznr and m_sHornSkzUO.
        ''' </summary>
        Private m_atnr As New Telbetra.Construction.Text.FixedString(8)
        ''' <summary>
        ''' The constructor does not set scalar numeric fields such as this one. Short, Integer and
        ''' Single fields start at 0 by the language default, so a new record reads as all zeros
        ''' until something assigns them.
        ''' </summary>
        Private m_atnrind As Short
        ''' <summary>
        ''' A Char field with no initializer starts as ChrW(0), not as a space, so on a freshly
        ''' built record it equals neither a letter nor a blank. The same holds for m_sprtyp,
        ''' m_stcklage, m_einhnr and every other Char field here.
        ''' </summary>
        Private m_posken As Char
        Private m_pos As New Telbetra.Construction.Text.FixedString(8)
        Private m_posind As Short
        ''' <summary>
        ''' m_lfnr is Integer while most counters around it are Short. A Short holds only -32768 to
        ''' 32767, so copying a larger value into one of the Short fields needs CShort under Option
        ''' Strict On, and CShort then throws OverflowException.
        ''' </summary>
        Private m_lfnr As Integer
        Private m_lauf As Short
        Private m_profilgr As New Telbetra.Construction.Text.FixedString(20)
        ''' <summary>
        ''' Width 4 is shared with m_sAusfnrorg and m_sVentNr.
        ''' </summary>
        Private m_ausf As New Telbetra.Construction.Text.FixedString(4)
        ''' <summary>
        ''' The arguments (1, 25) are the same as those of m_sAusfAnstrGrdIA and m_sAusftextorgIA,
        ''' so all three collections are created with the same shape.
        ''' </summary>
        Private m_sAusfTextIA As New Telbetra.Construction.Text.FixedStringCollection(1, 25)
        ''' <summary>
        ''' Width 15 is shared with m_sTrennKzorg further down, so a change to one leaves the two
        ''' widths unequal.
        ''' </summary>
        Private m_sTrennKz As New Telbetra.Construction.Text.FixedString(15)
        ''' <summary>
        ''' A Visual Basic array declaration gives the upper bound, not the length. Both colour
        ''' arrays therefore hold three Short values, indices 0 to 2.
        ''' </summary>
        Private m_iRGBinnen(2) As Short
        Private m_iRGBaussen(2) As Short
        ''' <summary>
        ''' As a Single, m_stck can hold fractional values but carries only about seven significant
        ''' digits.
        ''' </summary>
        Private m_stck As Single
        Private m_feld As Short
        Private m_bogennr As Short
        Private m_hauptident As Short
        ''' <summary>
        ''' The initializer builds m_teilident with New Byte2S(), so it already holds a value when
        ''' the constructor body starts, and the constructor does not touch it afterwards.
        ''' </summary>
        Private m_teilident As New Byte2S()
        ''' <summary>
        ''' m_prnr and m_sProfilNr both have width 20. That is the most frequent width in this
        ''' record, also used by m_quernr, m_einh, m_bem and many more.
        ''' </summary>
        Private m_prnr As New Telbetra.Construction.Text.FixedString(20)
        Private m_sProfilNr As New Telbetra.Construction.Text.FixedString(20)
        Private m_iVariantenNr As Integer
        Private m_bez As New Telbetra.Construction.Text.FixedString(60)
        Private m_quernr As New Telbetra.Construction.Text.FixedString(20)
        Private m_typ As Short
        Private m_sprtyp As Char
        Private m_sprvar As Short
        Private m_posart As Short
        Private m_elementart As Short
        Private m_feldart As Short
        Private m_stckart As Short
        Private m_stcklage As Char
        ''' <summary>
        ''' m_verb, m_verbart and m_verbform all take 1 as their first argument and 11, 1 and 3 as
        ''' their second. The width 11 of m_sZusVerb further down matches m_verb.
        ''' </summary>
        Private m_verb As New Telbetra.Construction.Text.FixedStringCollection(1, 11)
        Private m_verbart As New Telbetra.Construction.Text.FixedStringCollection(1, 1)
        Private m_verbform As New Telbetra.Construction.Text.FixedStringCollection(1, 3)
        ''' <summary>
        ''' m_laenge(3) holds four values (0 to 3). m_bogenlaenge(2) and m_eLichtbogenlaenge(2) hold
        ''' three each. Code that loops over them must stop at the upper bound, not at the declared
        ''' number plus one.
        ''' </summary>
        Private m_laenge(3) As Single
        ''' <summary>
        ''' Like m_laenge, both arrays are zeroed with 0.0F in the constructor.
        ''' </summary>
        Private m_bogenlaenge(2) As Single
        Private m_eLichtbogenlaenge(2) As Single
        ''' <summary>
        ''' Arrays declared with (1) hold exactly two values, indices 0 and 1. This applies to every
        ''' (1) field in this record, for example m_sekwink, m_lima, m_eGlasDicke and the
        ''' roller-shutter pairs.
        ''' </summary>
        Private m_sekwink(1) As Single
        Private m_eLichtsekwink(1) As Single
        ''' <summary>
        ''' m_breite(2) and m_staerke(2) have upper bound 2, so they hold three values each, indices
        ''' 0 to 2, one more than the (1) arrays.
        ''' </summary>
        Private m_breite(2) As Single
        Private m_staerke(2) As Single
        Private m_lima(1) As Single
        Private m_falzlima(1) As Single
        ''' <summary>
        ''' m_wink(3) and m_gwink(3) hold four values each, indices 0 to 3, the same count as
        ''' m_laenge.
        ''' </summary>
        Private m_wink(3) As Single
        Private m_gwink(3) As Single
        Private m_innenrad As Single
        Private m_aussenrad As Single
        Private m_stckprf As Single
        Private m_stange As Single
        Private m_eBruttoPreis As Single
        Private m_iKgPreis As Short
        Private m_eBruttoPreisOberfl As Single
        Private m_epr As Single
        Private m_eprProf As Single
        Private m_eprOberfl As Single
        ''' <summary>
        ''' m_eprBeschichter holds two Single values. The collections m_sBestellkodeBeschichter,
        ''' m_sPrfPreisgruppeBeschichter and m_sBeschichter are all created with the same (1, 20)
        ''' arguments.
        ''' </summary>
        Private m_eprBeschichter(1) As Single
        Private m_gpr As Single
        Private m_posgpr As Single
        Private m_verschn As Single
        ''' <summary>
        ''' Width 100 is twice the 50 of m_sBestellkodeAusf and m_sBestellkodeProf below. m_bemEntw,
        ''' m_bemDueb and m_sFrei4 also use 100.
        ''' </summary>
        Private m_sBestellkodeAllg As New Telbetra.Construction.Text.FixedString(100)
        Private m_sBestellkodeAusf As New Telbetra.Construction.Text.FixedString(50)
        Private m_sBestellkodeProf As New Telbetra.Construction.Text.FixedString(50)
        Private m_sBestellkodeBeschichter As New Telbetra.Construction.Text.FixedStringCollection(1, 20)
        ''' <summary>
        ''' The m_ptr fields from here to m_ptrLSR are Integers that start at 0, because the
        ''' constructor gives them no other value.
        ''' </summary>
        Private m_ptrSKO As Integer
        Private m_ptrLSM As Integer
        Private m_ptrLSE As Integer
        Private m_ptrLSK As Integer
        Private m_ptrLSD As Integer
        Private m_ptrLSPaufd As Integer
        Private m_ptrLSR As Integer
        Private m_kglfm As Single
        Private m_fach As Short
        Private m_einh As New Telbetra.Construction.Text.FixedString(20)
        Private m_einhnr As Char
        Private m_bem As New Telbetra.Construction.Text.FixedString(20)
        Private m_element As Short
        Private m_feldneu As Short
        Private m_lssvh As Char
        Private m_standaend As Char
        Private m_kalkberech As Char
        Private m_glsdicht As New Telbetra.Construction.Text.FixedString(20)
        Private m_sLageLO As Char
        Private m_iAnzVerst As Short
        ''' <summary>
        ''' m_falzrad and m_eFalzradSpr further down are separate scalar Singles, and the
        ''' constructor sets neither.
        ''' </summary>
        Private m_falzrad As Single
        ''' <summary>
        ''' This is a two-dimensional array with bounds (1, 1), so it holds 2 × 2 = 4 Single values,
        ''' from (0,0) to (1,1).
        ''' </summary>
        Private m_eWink42(1, 1) As Single
        ''' <summary>
        ''' m_RolladenAuswertung is a Char, not a Boolean. It stores one character and starts as
        ''' ChrW(0).
        ''' </summary>
        Private m_RolladenAuswertung As Char
        Private m_ptrLSMfeld As Integer
        ''' <summary>
        ''' Both values of m_eFalzAufFalz are zeroed in the constructor.
        ''' </summary>
        Private m_eFalzAufFalz(1) As Single
        Private m_sArtNrIntern As New Telbetra.Construction.Text.FixedString(20)
        Private m_sHolzartbez As New Telbetra.Construction.Text.FixedString(50)
        Private m_lPtrProfTeil As Integer
        Private m_sAusfAnstrGrd As New Telbetra.Construction.Text.FixedString(65)
        Private m_sAusfAnstrGrdIA As New Telbetra.Construction.Text.FixedStringCollection(1, 25)
        Private m_iLieferArt As Short
        Private m_eFalzradSpr As Single
        ''' <summary>
        ''' m_sRaltonIA takes (1, 15), a second argument different from the (1, 25) of the other
        ''' collections ending in IA.
        ''' </summary>
        Private m_sRaltonIA As New Telbetra.Construction.Text.FixedStringCollection(1, 15)
        Private m_sVentNr As New Telbetra.Construction.Text.FixedString(4)
        Private m_sVentSkz As New Telbetra.Construction.Text.FixedString(8)
        ''' <summary>
        ''' m_eVentBreite, m_eVentHoehe and m_eVentAbstand are scalars left at their default 0. Only
        ''' the array m_eVentStart below is filled by the constructor.
        ''' </summary>
        Private m_eVentBreite As Single
        Private m_eVentHoehe As Single
        Private m_eVentAbstand As Single
        ''' <summary>
        ''' Upper bound 4 gives five start values, indices 0 to 4.
        ''' </summary>
        Private m_eVentStart(4) As Single
        ''' <summary>
        ''' m_sPrfSystem and m_sPrfSystemVariante share width 20. m_sPrfVstvar and m_sPrfNutfalzvar
        ''' below share width 11, and m_sPrfHolzart has width 3.
        ''' </summary>
        Private m_sPrfSystem As New Telbetra.Construction.Text.FixedString(20)
        Private m_sPrfSystemVariante As New Telbetra.Construction.Text.FixedString(20)
        Private m_iPrfAendModus As Short
        Private m_iPrfProfilForm As Short
        Private m_sPrfPreisgruppe As New Telbetra.Construction.Text.FixedString(20)
        Private m_sPrfPreisgruppeOberfl As New Telbetra.Construction.Text.FixedString(20)
        Private m_sPrfPreisgruppeBeschichter As New Telbetra.Construction.Text.FixedStringCollection(1, 20)
        Private m_sPrfVstvar As New Telbetra.Construction.Text.FixedString(11)
        Private m_sPrfNutfalzvar As New Telbetra.Construction.Text.FixedString(11)
        Private m_iPrfStulpvar As Short
        Private m_iPrfHerkunft As Short
        Private m_ePrfOberfl As Single
        Private m_lPrfIdNr As Integer
        Private m_iPrfBasisProfil As Short
        Private m_sPrfHolzart As New Telbetra.Construction.Text.FixedString(3)
        Private m_sQusLage As Char
        ''' <summary>
        ''' m_sQusAP, m_sQusEP and m_sQusMP all have width 25.
        ''' </summary>
        Private m_sQusAP As New Telbetra.Construction.Text.FixedString(25)
        Private m_sQusEP As New Telbetra.Construction.Text.FixedString(25)
        Private m_sQusMP As New Telbetra.Construction.Text.FixedString(25)
        Private m_eQusRadius As Single
        Private m_iAnzUmr As Short
        Private m_lPtrUmr As Integer
        Private m_iTypHPvonZP As Short
        Private m_iSprUeberlappend As Short
        ''' <summary>
        ''' The constructor zeroes both values of m_ePrfOberflAI. The scalar m_ePrfOberfl above is
        ''' left at its default 0.
        ''' </summary>
        Private m_ePrfOberflAI(1) As Single
        Private m_iNichtAuswerten As Short
        Private m_sHersteller As New Telbetra.Construction.Text.FixedString(20)
        Private m_iPrfBaugruppe As Short
        Private m_iPSHnichtauswerten As Short
        ''' <summary>
        ''' The m_sFrei fields differ in width: 73 here, then 90, 85, 100 and 91 for m_sFrei2 to
        ''' m_sFrei5. Each has its own length, so one cannot be swapped for another without changing
        ''' the text size.
        ''' </summary>
        Private m_sFrei1 As New Telbetra.Construction.Text.FixedString(73)
        ''' <summary>
        ''' m_skznr, m_gfalz and m_afalz take 3 as their first argument, while m_falz takes 1. The
        ''' second arguments 8 and 11 reappear as the widths of m_sZusSkznr and m_sZusAfalz.
        ''' </summary>
        Private m_skznr As New Telbetra.Construction.Text.FixedStringCollection(3, 8)
        Private m_gfalz As New Telbetra.Construction.Text.FixedStringCollection(3, 11)
        Private m_afalz As New Telbetra.Construction.Text.FixedStringCollection(3, 11)
        Private m_falz As New Telbetra.Construction.Text.FixedStringCollection(1, 20)
        Private m_anstrichnr As New Telbetra.Construction.Text.FixedString(20)
        Private m_oberfl As New Telbetra.Construction.Text.FixedString(65)
        Private m_sAusftextorg As New Telbetra.Construction.Text.FixedString(65)
        Private m_fblage As Char
        Private m_fbhoeheaussen As Single
        Private m_fbtiefeaussen As Single
        Private m_fbhoeheinnen As Single
        Private m_fbtiefeinnen As Single
        Private m_fbnuttiefe As Single
        Private m_ptrLSPsegm As Integer
        Private m_anzsegm As Short
        ''' <summary>
        ''' m_szl and m_fszl hold four values each and are both zeroed in the constructor. m_eZusszl
        ''' and m_eZusfszl later form a similar pair in two dimensions.
        ''' </summary>
        Private m_szl(3) As Single
        Private m_fszl(3) As Single
        Private m_anlagelu As New Telbetra.Construction.Text.FixedString(3)
        Private m_anlagero As New Telbetra.Construction.Text.FixedString(3)
        Private m_abstandl As Short
        Private m_abstandr As Short
        Private m_kmassli As Single
        Private m_kmassre As Single
        Private m_KantelNr As New Telbetra.Construction.Text.FixedString(20)
        Private m_Holzausf As New Telbetra.Construction.Text.FixedString(20)
        Private m_KantBreite As Single
        Private m_KantStaerke As Single
        Private m_KantLaenge As Single
        Private m_LaengenZugabe As Single
        Private m_GeduldVers As Single
        Private m_laengeidx As Char
        Private m_sSZTausch As Char
        ''' <summary>
        ''' m_sFalzwechsel (1, 1) and m_sKantForm (1, 3) use the same arguments as m_verbart and
        ''' m_verbform.
        ''' </summary>
        Private m_sFalzwechsel As New Telbetra.Construction.Text.FixedStringCollection(1, 1)
        Private m_sKantForm As New Telbetra.Construction.Text.FixedStringCollection(1, 3)
        Private m_sStueckPreis As Char
        ''' <summary>
        ''' m_eSegmAussen and m_eSegmInnen hold four values each and are both zeroed in the
        ''' constructor.
        ''' </summary>
        Private m_eSegmAussen(3) As Single
        Private m_eSegmInnen(3) As Single
        Private m_sSkizzeBereich As New Telbetra.Construction.Text.FixedString(2)
        ''' <summary>
        ''' m_eEinstandMasskette and m_eSzlVerb hold two values each and are zeroed in the
        ''' constructor.
        ''' </summary>
        Private m_eEinstandMasskette(1) As Single
        Private m_eSzlVerb(1) As Single
        Private m_eEinlBreite As Single
        Private m_lLspNrAnfang As Integer
        Private m_lLspNrEnde As Integer
        Private m_sAenderungNFvar As Char
        Private m_iGrzBrSegm As Short
        Private m_eHornLg As Single
        Private m_sHornSkz As New Telbetra.Construction.Text.FixedString(8)
        Private m_eFalzTiefeGDT(1) As Single
        Private m_iHornLage As Short
        ''' <summary>
        ''' m_eHornLgUO holds two values. m_sHornSkzUO next is created with (1, 8), and 8 is also
        ''' the width of the scalar m_sHornSkz.
        ''' </summary>
        Private m_eHornLgUO(1) As Single
        Private m_sHornSkzUO As New Telbetra.Construction.Text.FixedStringCollection(1, 8)
        Private m_lLSPnrAufdKopie As Integer
        Private m_lLSPnrAufdGMK As Integer
        Private m_eGlasDicke(1) As Single
        Private m_lLSPnrTbog As Integer
        Private m_lLSPnrTgll As Integer
        Private m_iTeilbogen As Short
        Private m_sKantelAufbau As New Telbetra.Construction.Text.FixedString(20)
        Private m_sKantelLieferant As New Telbetra.Construction.Text.FixedString(20)
        ''' <summary>
        ''' m_iTeileVerbinden holds Short elements, so the constructor zeroes it with 0S rather than
        ''' 0.0F.
        ''' </summary>
        Private m_iTeileVerbinden(1) As Short
        Private m_iGlasleisteAustrennen As Short
        Private m_iKappschnitteAusfuehren As Short
        Private m_eLgInnenkante As Single
        Private m_lLSPnrSegmTbog As Integer
        Private m_iKantelauswerten As Short
        Private m_iLzNrFS As Short
        Private m_sFrei2 As New Telbetra.Construction.Text.FixedString(90)
        ''' <summary>
        ''' Upper bound 3 gives four lspDichtungEA entries, indices 0 to 3.
        ''' </summary>
        Private m_tDichtungEA(3) As lspDichtungEA
        Private m_nrerg As New Telbetra.Construction.Text.FixedString(50)
        Private m_ptrLSPverst As Integer
        ''' <summary>
        ''' m_ancode and m_abcode are created with the same (1, 10) arguments.
        ''' </summary>
        Private m_ancode As New Telbetra.Construction.Text.FixedStringCollection(1, 10)
        Private m_abcode As New Telbetra.Construction.Text.FixedStringCollection(1, 10)
        Private m_entwabstand As New Telbetra.Construction.Text.FixedString(2)
        Private m_bemEntw As New Telbetra.Construction.Text.FixedString(100)
        Private m_duebeln As New Telbetra.Construction.Text.FixedString(2)
        Private m_bemDueb As New Telbetra.Construction.Text.FixedString(100)
        Private m_iDoppelteilNr As Short
        ''' <summary>
        ''' m_sAusfnrorg, m_sAusftextorgIA and m_sTrennKzorg repeat the shapes of m_ausf (4),
        ''' m_sAusfTextIA (1, 25) and m_sTrennKz (15). Each pair stays equal in size only while both
        ''' are changed together.
        ''' </summary>
        Private m_sAusfnrorg As New Telbetra.Construction.Text.FixedString(4)
        Private m_sAusftextorgIA As New Telbetra.Construction.Text.FixedStringCollection(1, 25)
        Private m_sTrennKzorg As New Telbetra.Construction.Text.FixedString(15)
        Private m_sKzKorrGehr As Char
        Private m_ptrLSPstulp As Integer
        Private m_eLgFeBiegeteil As Single
        Private m_eLgZuBiegeteil As Single
        Private m_sInBiegeteil As Char
        Private m_eVerstkurzRoll As Single
        Private m_iLageProfil As Short
        Private m_iWinkelZusProfil As Short
        Private m_iUeberschlagEntfernen As Short
        Private m_iFormelNr As Short
        Private m_eLgUmlaufend As Single
        Private m_sInUmlaufend As Char
        Private m_sLoseKopplung As Char
        Private m_sDichtvar As New Telbetra.Construction.Text.FixedString(4)
        Private m_iLageKammer As Short
        Private m_sKennung As New Telbetra.Construction.Text.FixedString(3)
        Private m_eVstLageUnten As Single
        ''' <summary>
        ''' The three m_eVstEinschubtiefe arrays hold two values each and are zeroed in the
        ''' constructor. The scalar m_eVstLageUnten above is not.
        ''' </summary>
        Private m_eVstEinschubtiefeMax(1) As Single
        Private m_eVstEinschubtiefeOben(1) As Single
        Private m_eVstEinschubtiefeUnten(1) As Single
        Private m_iTechnKennung As Short
        ''' <summary>
        ''' The six fields from here to m_sGrdKoerperAttr all have width 25.
        ''' </summary>
        Private m_sAusfInnenText As New Telbetra.Construction.Text.FixedString(25)
        Private m_sAusfInnenAttr As New Telbetra.Construction.Text.FixedString(25)
        Private m_sAusfAussenText As New Telbetra.Construction.Text.FixedString(25)
        Private m_sAusfAussenAttr As New Telbetra.Construction.Text.FixedString(25)
        Private m_sGrdKoerperText As New Telbetra.Construction.Text.FixedString(25)
        Private m_sGrdKoerperAttr As New Telbetra.Construction.Text.FixedString(25)
        Private m_iFarbKz As Short
        Private m_sKennWoher As Char
        Private m_iAusfNrGlsDicht As Short
        Private m_sGlsDichtAusfText As New Telbetra.Construction.Text.FixedString(20)
        Private m_iArtBgrp As Short
        Private m_iLageBgrp As Short
        Private m_iBezugBgrp As Short
        Private m_eEinstBgrp As Single
        Private m_iAnzBgrp As Short
        Private m_lPtrLSPbgrp As Integer
        Private m_iAusfMawiHand As Short
        ''' <summary>
        ''' m_sRabattGrp and m_sRabattGrpOberfl have width 20. Their Single neighbours m_eRabatt and
        ''' m_eRabattOberfl start at 0.
        ''' </summary>
        Private m_sRabattGrp As New Telbetra.Construction.Text.FixedString(20)
        Private m_eRabatt As Single
        Private m_sRabattGrpOberfl As New Telbetra.Construction.Text.FixedString(20)
        Private m_eRabattOberfl As Single
        Private m_iUrTypBgrp As Short
        Private m_lPtrLSPbgrpHP As Integer
        Private m_iAnzStangen As Short
        ''' <summary>
        ''' Upper bound 9 gives ten lspStange entries, indices 0 to 9. An index of 10 or more raises
        ''' IndexOutOfRangeException.
        ''' </summary>
        Private m_tStangen(9) As lspStange
        Private m_iSonderFarbe As Short
        ''' <summary>
        ''' m_eFalzTiefeK is not passed to Utility.Initialize in the constructor, unlike
        ''' m_eGlasFalzTiefe, m_eFalzTiefe and m_eFalzTiefeGDT. As a new Single array, its two
        ''' elements still start at 0.
        ''' </summary>
        Private m_eFalzTiefeK(1) As Single
        Private m_eGlasFalzTiefe(1) As Single
        Private m_eFalzHoehe As Single
        Private m_iLfdNrBgrp As Short
        ''' <summary>
        ''' m_sBeschichter and m_sAusfVariante both use (1, 20).
        ''' </summary>
        Private m_sBeschichter As New Telbetra.Construction.Text.FixedStringCollection(1, 20)
        Private m_sAusfVariante As New Telbetra.Construction.Text.FixedStringCollection(1, 20)
        Private m_iBeschichtungsArt As Short
        Private m_iLieferVariante As Short
        Private m_sVerbinderKz As New Telbetra.Construction.Text.FixedString(20)
        ''' <summary>
        ''' m_eTechAbwBeschichtung, m_eTechAbwEloxal and m_eMechAbwBeschichtung hold two values each
        ''' and are all zeroed in the constructor.
        ''' </summary>
        Private m_eTechAbwBeschichtung(1) As Single
        Private m_eTechAbwEloxal(1) As Single
        Private m_eMechAbwBeschichtung(1) As Single
        Private m_iAnzVbkomp As Short
        Private m_lPtrLSPvbkomp As Integer
        Private m_lPtrLSPvbkompHP As Integer
        Private m_iWerksKundenVerbund As Short
        Private m_iAnzVerb As Short
        Private m_lPtrLSPverb As Integer
        Private m_lPtrLSPverbHP As Integer
        ''' <summary>
        ''' This two-element Short array is zeroed with 0S in the constructor.
        ''' </summary>
        Private m_iBeschichterAusfPaletteEloxal(1) As Short
        Private m_iOptiKalk As Short
        Private m_lPtrFix As Integer
        Private m_iImVerbinderSet As Short
        Private m_iWechselEinleger As Short
        Private m_eBreiteAufdStd As Single
        Private m_iMassGebKopp As Short
        Private m_sFrei3 As New Telbetra.Construction.Text.FixedString(85)
        ''' <summary>
        ''' m_rollmontage, m_rahmnippel, m_rollichterahm and m_gurthoehe are scalars. The
        ''' two-element arrays m_eRollmontage and the others that follow are separate fields, and
        ''' only those arrays are zeroed in the constructor.
        ''' </summary>
        Private m_rollmontage As Single
        Private m_rahmnippel As Single
        Private m_schnittwinkel As Single
        Private m_rollichterahm As Single
        Private m_gurthoehe As Single
        Private m_flatterabmass As Single
        Private m_nuttiefe As Single
        Private m_nuttiefealu As Single
        Private m_nutbreite As Single
        Private m_nutbreitealuteil As Single
        ''' <summary>
        ''' m_eFalzTiefe holds two values. m_sFalzTiefeWechsel beside it uses (1, 1), the same
        ''' arguments as m_sFalzwechsel.
        ''' </summary>
        Private m_eFalzTiefe(1) As Single
        Private m_sFalzTiefeWechsel As New Telbetra.Construction.Text.FixedStringCollection(1, 1)
        ''' <summary>
        ''' This array is declared Short, not Boolean, so it holds numbers. The constructor fills it
        ''' with the Short literal 0S.
        ''' </summary>
        Private m_bRollDatenDa(1) As Short
        ''' <summary>
        ''' m_eRollmontage, m_eRahmnippel, m_eRollichterahm, m_eGurthoehe, m_eAbstOben and
        ''' m_eAbstUnten hold two values each, and all are zeroed with 0.0F.
        ''' </summary>
        Private m_eRollmontage(1) As Single
        Private m_eRahmnippel(1) As Single
        Private m_eRollichterahm(1) As Single
        Private m_eGurthoehe(1) As Single
        Private m_lPtrLSProll As Integer
        Private m_eAbstOben(1) As Single
        Private m_eAbstUnten(1) As Single
        ''' <summary>
        ''' m_lPtrLSProllfuehr is a two-element Integer array, zeroed with the Integer literal 0.
        ''' </summary>
        Private m_lPtrLSProllfuehr(1) As Integer
        Private m_sFrei4 As New Telbetra.Construction.Text.FixedString(100)
        Private m_lPtrONT As Integer
        Private m_ePlusMass As Single
        ''' <summary>
        ''' m_prgrnr takes (3, 3); its first argument matches m_skznr, m_gfalz and m_afalz. Width 3
        ''' reappears in m_prgtyp, m_weiterb and m_sZusPrgnr.
        ''' </summary>
        Private m_prgrnr As New Telbetra.Construction.Text.FixedStringCollection(3, 3)
        Private m_prgtyp As New Telbetra.Construction.Text.FixedString(3)
        Private m_weiterb As New Telbetra.Construction.Text.FixedString(3)
        ''' <summary>
        ''' The bounds passed here, Dimension(1) and Dimension(2), are the same as those of
        ''' m_eZusszl(1, 2) and m_eZusfszl(1, 2) below. If those numeric arrays change shape, the
        ''' text arrays m_sZusVerb, m_sZusAfalz, m_sZusSkznr and m_sZusPrgnr must keep the same
        ''' bounds.
        ''' </summary>
        Private m_sZusVerb As New Telbetra.Construction.Text.FixedStringArray2D(New Telbetra.Framework.Dimension(1), New Telbetra.Framework.Dimension(2), 11)
        ''' <summary>
        ''' Width 11 here matches the second argument of m_afalz, in the same way that the 11 of
        ''' m_sZusVerb matches m_verb.
        ''' </summary>
        Private m_sZusAfalz As New Telbetra.Construction.Text.FixedStringArray2D(New Telbetra.Framework.Dimension(1), New Telbetra.Framework.Dimension(2), 11)
        ''' <summary>
        ''' With bounds (1, 2) this array holds 2 × 3 = 6 Single values, from (0,0) to (1,2).
        ''' </summary>
        Private m_eZusszl(1, 2) As Single
        ''' <summary>
        ''' m_eZusfszl has the same (1, 2) shape as m_eZusszl and is zeroed the same way.
        ''' </summary>
        Private m_eZusfszl(1, 2) As Single
        ''' <summary>
        ''' Widths 8 and 3 on these two arrays match the second arguments of m_skznr and m_prgrnr.
        ''' </summary>
        Private m_sZusSkznr As New Telbetra.Construction.Text.FixedStringArray2D(New Telbetra.Framework.Dimension(1), New Telbetra.Framework.Dimension(2), 8)
        Private m_sZusPrgnr As New Telbetra.Construction.Text.FixedStringArray2D(New Telbetra.Framework.Dimension(1), New Telbetra.Framework.Dimension(2), 3)
        Private m_sGedrehtAusw As Char
        Private m_eBohrTiefe As Single
        Private m_sMkKoppNr As Char
        Private m_sGriffsitz As Char
        Private m_lPtrLspEinlZuBld As Integer
        Private m_sLageGlasleiste As Char
        Private m_eBeschlagsfalzmass As Single
        Private m_eGesamtAnsichtAufdopplung As Single
        Private m_iPosindCnc As Short
        ''' <summary>
        ''' Upper bound 3 gives four Integer entries, indices 0 to 3.
        ''' </summary>
        Private m_lPtrLSPnutfalz(3) As Integer
        Private m_eEinstandBeschlag As Single
        Private m_eProfilAnsichtsbreite As Single
        Private m_sAuflageSeite As Char
        Private m_sKoppsys As New Telbetra.Construction.Text.FixedString(20)
        Private m_iInnerhalbVerm As Short
        Private m_sFrei5 As New Telbetra.Construction.Text.FixedString(91)
        ''' <summary>
        ''' Upper bound 15 gives sixteen values, indices 0 to 15. m_sPrsKantelNr and m_sPrsHolzausf
        ''' below take 15 as their first argument, the same number as this bound. Changing one of
        ''' these four fields alone breaks that match.
        ''' </summary>
        Private m_ePrsKalEpr(15) As Single
        ''' <summary>
        ''' m_ePrsKalVerschn has the same sixteen values as m_ePrsKalEpr, and both are zeroed with
        ''' 0.0F.
        ''' </summary>
        Private m_ePrsKalVerschn(15) As Single
        Private m_sPrsKantelNr As New Telbetra.Construction.Text.FixedStringCollection(15, 11)
        Private m_sPrsHolzausf As New Telbetra.Construction.Text.FixedStringCollection(15, 7)

#Region "Konstante(n)"
        ''' <summary>
        ''' As a Private Const Integer, s_Version is fixed when compiled and visible only inside
        ''' lsprecord.
        ''' </summary>
        Private Const s_Version As Integer = 1
#End Region

#Region "Private Membervariablen"
        ''' <summary>
        ''' This field starts as Nothing, and nothing in this file creates the list. Any code that
        ''' reads it must handle Nothing.
        ''' </summary>
        Private m_KantenTyp As List(Of ConstructionElement) = Nothing

        ''' <summary>
        ''' Spaltenindex der Holzart in der Tabelle F_LSP <see cref="dbLspTabelle.Holzausf"/>.
        ''' </summary>
        ''' <value>Holzart</value>
        ''' <remarks>
        ''' Migration auf neue Holzart Tabelle.<br/>
        ''' Holzart löschen, wenn Migration der Datenstrukturen und Anpassung der Vb-Programme abgeschlossen.
        ''' </remarks>
        Private m_iIdxHolzArt As Short
#End Region

        ''' <summary>
        ''' Field initializers run before this body, so every array and FixedString instance passed
        ''' here already exists. Each call receives the array through its property, not through the
        ''' m_ field. The explicit type argument and the typed literals (0S for Short, 0.0F for
        ''' Single, 0 for Integer) keep the fill value the same type as the array elements under
        ''' Option Strict On.
        ''' </summary>
        Public Sub New()
            ' The colour arrays have Short elements, so they take 0S. Passing 0.0F with (Of Short)
            ' would not compile under Option Strict On, because Single to Short is a narrowing
            ' conversion.
            Utility.Initialize(Of Short)(iRGBinnen, 0S)
            Utility.Initialize(Of Short)(iRGBaussen, 0S)
            ' Each Single array from here to eprBeschichter gets 0.0F in every slot. Lengths
            ' differ: four for laenge, wink and gwink, three for bogenlaenge, eLichtbogenlaenge,
            ' breite and staerke, and two for the (1) arrays.
            Utility.Initialize(Of Single)(laenge, 0.0F)
            Utility.Initialize(Of Single)(bogenlaenge, 0.0F)
            Utility.Initialize(Of Single)(eLichtbogenlaenge, 0.0F)
            Utility.Initialize(Of Single)(sekwink, 0.0F)
            Utility.Initialize(Of Single)(eLichtsekwink, 0.0F)
            Utility.Initialize(Of Single)(breite, 0.0F)
            Utility.Initialize(Of Single)(staerke, 0.0F)
            Utility.Initialize(Of Single)(lima, 0.0F)
            Utility.Initialize(Of Single)(falzlima, 0.0F)
            Utility.Initialize(Of Single)(wink, 0.0F)
            Utility.Initialize(Of Single)(gwink, 0.0F)
            Utility.Initialize(Of Single)(eprBeschichter, 0.0F)
            ' eWink42 is two-dimensional (four values). It goes through the same Initialize call
            ' as the one-dimensional arrays, as do eZusszl and eZusfszl, which hold six values
            ' each.
            Utility.Initialize(Of Single)(eWink42, 0.0F)
            Utility.Initialize(Of Single)(eFalzAufFalz, 0.0F)
            ' All five entries of eVentStart, indices 0 to 4, are set.
            Utility.Initialize(Of Single)(eVentStart, 0.0F)
            Utility.Initialize(Of Single)(ePrfOberflAI, 0.0F)
            ' szl, fszl, eSegmAussen and eSegmInnen each hold four elements.
            Utility.Initialize(Of Single)(szl, 0.0F)
            Utility.Initialize(Of Single)(fszl, 0.0F)
            Utility.Initialize(Of Single)(eSegmAussen, 0.0F)
            Utility.Initialize(Of Single)(eSegmInnen, 0.0F)
            Utility.Initialize(Of Single)(eEinstandMasskette, 0.0F)
            Utility.Initialize(Of Single)(eSzlVerb, 0.0F)
            Utility.Initialize(Of Single)(eFalzTiefeGDT, 0.0F)
            Utility.Initialize(Of Single)(eGlasFalzTiefe, 0.0F)
            Utility.Initialize(Of Single)(eTechAbwBeschichtung, 0.0F)
            Utility.Initialize(Of Single)(eTechAbwEloxal, 0.0F)
            Utility.Initialize(Of Single)(eMechAbwBeschichtung, 0.0F)
            ' iBeschichterAusfPaletteEloxal sits among Single arrays but uses 0S. The type
            ' argument must follow each array's element type, not its neighbours in the call list.
            Utility.Initialize(Of Short)(iBeschichterAusfPaletteEloxal, 0S)
            Utility.Initialize(Of Single)(eHornLgUO, 0.0F)
            Utility.Initialize(Of Short)(iTeileVerbinden, 0S)
            Utility.Initialize(Of Single)(eGlasDicke, 0.0F)
            ' No fill value is passed for the lspDichtungEA and lspStange arrays, unlike the
            ' numeric arrays around them.
            Utility.Initialize(Of lspDichtungEA)(tDichtungEA)
            Utility.Initialize(Of Single)(eVstEinschubtiefeMax, 0.0F)
            Utility.Initialize(Of Single)(eVstEinschubtiefeOben, 0.0F)
            Utility.Initialize(Of Single)(eVstEinschubtiefeUnten, 0.0F)
            Utility.Initialize(Of lspStange)(tStangen)
            Utility.Initialize(Of Single)(eFalzTiefe, 0.0F)
            Utility.Initialize(Of Short)(bRollDatenDa, 0S)
            Utility.Initialize(Of Single)(eRollmontage, 0.0F)
            Utility.Initialize(Of Single)(eRahmnippel, 0.0F)
            Utility.Initialize(Of Single)(eRollichterahm, 0.0F)
            Utility.Initialize(Of Single)(eGurthoehe, 0.0F)
            Utility.Initialize(Of Single)(eAbstOben, 0.0F)
            Utility.Initialize(Of Single)(eAbstUnten, 0.0F)
            ' The Integer arrays take a plain 0, which is already an Integer literal, so it needs
            ' no suffix. The same applies to lPtrLSPnutfalz below.
            Utility.Initialize(Of Integer)(lPtrLSProllfuehr, 0)
            Utility.Initialize(Of Single)(eZusszl, 0.0F)
            Utility.Initialize(Of Single)(eZusfszl, 0.0F)
            Utility.Initialize(Of Integer)(lPtrLSPnutfalz, 0)
            ' ePrsKalEpr and ePrsKalVerschn each receive sixteen zeros, indices 0 to 15.
            Utility.Initialize(Of Single)(ePrsKalEpr, 0.0F)
            Utility.Initialize(Of Single)(ePrsKalVerschn, 0.0F)
        End Sub

    End Class

End Namespace
