' Looks up, checks and compares glass products kept in the shared gtGlasProdukt array, addressed
' by Int16 slot indexes. FLLG_Lese_GlasProdukt either hands back an occupied, not yet sized slot
' with the same product, supplier and changes, reporting that slot's stored errors once, or claims
' the given slot and loads its data through FLLG_ServiceGlasGetProduktData.
' FLLG_PruefeStatikProdukt writes the pane size from BSglas into the product, tests it with
' FLLG_GlasProdukt_InnerhalbGrenzen and reloads product data when a case requires it.
' FLLG_IdentischeGlasProdukte compares two slots field by field, and
' FLLG_IdentischeProduktScheiben uses it to compare two fill entries from BSfuellDaten. Each
' routine saves csFehlerzeile on entry, sets its own value and puts the saved value back on every
' exit path.
Imports Telbetra.Construction.Text
Imports Telbetra.Construction.Globales

Partial Module erf706

    '------------------------------------------------------------------------------------------------------------------------------------------
    ' Indirekter Aufruf über FLLG_GlasProdukt_Pruefen() oder direkter Aufruf bei Datenbeladestart.
    '
    Public Function FLLG_Lese_GlasProdukt(ByRef piIdx As Int16,
                                          ByRef piAkt As Int16,
                                          Optional pbVerwendeRandverbundVorgabe As Boolean = False) As Int16

        Dim iC, iZaehl As Int16
        Dim iFehlerart1, iFehlerart2 As Int16
        Dim bHatFehlerConstrainsRegister As Boolean
        Dim lsFehlerKz(), lsFehlerart1(), lsFehlerart2() As String

        ' The caller's csFehlerzeile is kept here and written back before both returns, at the
        ' early exit after a match and at the end of the function.
        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6186052
        ' The With block supplies only .iProdukt, the number of slots to scan. The comparison slot
        ' iC is taken from the scan, not from the input index, because one product can be used by
        ' several entries in a group.
        With gtGPz  '!PTR: Vergleichsindex! Produkt darf NICHT EingabeIndex sein ( mehrfachverwendung von Produkten in Gruppen möglich )      

            ' The scan runs over slots 1 to iProdukt and stops at the first match. A slot matches
            ' when it is occupied, has the same product and supplier as piIdx, passes
            ' FLLG_GlasProdukt_HatGleicheChanges and has eVglGroesse(0) below 1.
            ' FLLG_PruefeStatikProdukt writes the pane width into eVglGroesse(0), so a slot that
            ' has already been sized there is not handed out again.
            For iC = 1 To .iProdukt
                If gtGlasProdukt(iC).bBelegt Then
                    If gtGlasProdukt(iC).sProdukt = gtGlasProdukt(piIdx).sProdukt AndAlso
                        gtGlasProdukt(iC).sLieferant = gtGlasProdukt(piIdx).sLieferant AndAlso
                        gtGlasProdukt(iC).eVglGroesse(0) < 1 AndAlso
                        FLLG_GlasProdukt_HatGleicheChanges(piIdx, iC) Then

                        ' fall 10951, 11331: Controls, die auf andere gezogen werden und identisch sind, müssen auch gleichartige Fehler
                        '                    bekommen
                        piIdx = iC
                        ' piIdx and piAkt are ByRef, so the caller's input and current indexes are
                        ' both moved to the found slot. The function also returns that slot.
                        piAkt = iC

                        'Kode zurückgeben und filtern
                        FLLG_Lese_GlasProdukt = iC

                        'Fehler behandeln, wenn nicht bereits schon behandelt
                        If gtGlasProdukt(iC).bFehlerVorhanden AndAlso Not gtGlasProdukt(iC).bFehlerAusgegeben Then
                            ' This block runs once per slot because bFehlerAusgegeben is set to
                            ' True just below. Both error kinds start at 1 and 0 and are only
                            ' raised by codes read inside the loop.
                            bHatFehlerConstrainsRegister = False
                            iFehlerart1 = 1
                            iFehlerart2 = 0
                            ' The codes are split on "/" and the texts on Chr(1) further down.
                            ' They are paired by position, so the i-th text is logged with the
                            ' kinds parsed from the i-th code and type entries.
                            lsFehlerart1 = Split(gtGlasProdukt(iC).sFehlerKode, "/")
                            lsFehlerart2 = Split(gtGlasProdukt(iC).sFehlerTyp, "/")

                            ' Permitted Status, egal was hier einkommt, hier auf Fehler 3 "SUPER_USER_PERMITTED" prüfen !!

                            If gtGlasProdukt(iC).sPermittedAt.Length > 5 Then
                                ' When sPermittedAt is longer than five characters, the first kind
                                ' is forced to 3 and bHatFehlerConstrainsRegister stays False.
                                ' Per-error codes are then not read, and every text is logged with
                                ' kinds 3 and 0.
                                iFehlerart1 = 3
                            ElseIf gtGlasProdukt(iC).sFehlerKode.Length > 0 Then
                                ' Per-error kinds are read from the code lists only in this case:
                                ' not permitted and a non-empty sFehlerKode.
                                bHatFehlerConstrainsRegister = True
                            End If

                            ' The slot is marked as reported before logging, so a later call that
                            ' lands on the same slot skips this whole block.
                            gtGlasProdukt(iC).bFehlerAusgegeben = True

                            ' fall 7089: in Prf-Tasks den StatusCode auf Fehler setzen, wenn vorhanden
                            If xiProgramm = 1 AndAlso
                                gtGlasProdukt(iC).sFehlerKode.Length > 0 Then

                                ' The status flag is set only when xiProgramm is 1 and an error
                                ' code is present. Nothing is logged here.
                                gtGlasProdukt(iC).bPrfStatusSetzen = True
                            End If

                            lsFehlerKz = Split(gtGlasProdukt(iC).sFehlerTexte, Chr(1))

                            ' fall 11524: 
                            If gtGlasProdukt(iC).bFehlerIstStatus Then
                                ' Status errors only raise bAustauschStatusSetzen. The logging
                                ' loop and ALLG_FEHL_auswerten below are skipped for them.
                                gtGlasProdukt(iC).bAustauschStatusSetzen = True
                            End If

                            If Not gtGlasProdukt(iC).bFehlerIstStatus Then
                                ' einzelne Fehler isoliert starten 
                                For iZaehl = 0 To CShort(UBound(lsFehlerKz))
                                    ' constrains register ... bei 1 Fehler kann es nur einer sein ... somit kann die iZaehl ignoriert werden... bei 2 fehlern ist es einfach
                                    If bHatFehlerConstrainsRegister Then
                                        ' Val reads the leading number of the code entry. Only 3
                                        ' and 2 change the kind; any other value leaves the kind
                                        ' from the previous entry in place. Example: with codes
                                        ' "3/1", both errors are logged with first kind 3.
                                        Select Case Val(lsFehlerart1(iZaehl))

                                            Case 3
                                                iFehlerart1 = 3

                                            Case 2
                                                iFehlerart1 = 2
                                        End Select

                                        ' The second kind follows the same rule from the
                                        ' sFehlerTyp entries, starting from 0, so it stays 0
                                        ' unless an entry reads 2 or 3.
                                        Select Case Val(lsFehlerart2(iZaehl))

                                            Case 3
                                                iFehlerart2 = 3

                                            Case 2
                                                iFehlerart2 = 2
                                        End Select
                                    End If

                                    ' One ALLG_FEHL_aufnehmen call is made per text entry. The
                                    ' fixed arguments 2, 410 and 8008 are passed with protocol
                                    ' number 0, the text and the two kinds of this round.
                                    ALLG_FEHL_aufnehmen(2,
                                                        410,
                                                        0,                      'ProtokollNummer
                                                        lsFehlerKz(iZaehl),
                                                        8008,
                                                        iFehlerart1,            'FehlerArt
                                                        iFehlerart2,            'FehlerArt
                                                        False)
                                Next

                                ' ALLG_FEHL_auswerten runs once, after all texts of the slot have
                                ' been collected.
                                ALLG_FEHL_auswerten(0)

                            End If
                        End If

                        ' Restore before leaving from inside the scan, since the normal restore at
                        ' the end is not reached on this path.
                        csFehlerzeile = iFehlerzeileAlt
                        Exit Function
                    End If
                End If
            Next

        End With

        'Produkt nicht gefunden, also übernehmen
        gtGlasProdukt(piIdx).bBelegt = True
        ' When no match is found, slot piIdx is claimed and filled by
        ' FLLG_ServiceGlasGetProduktData with glass number 0 and the caller's edge-seal default
        ' flag.
        FLLG_ServiceGlasGetProduktData(piIdx, piAkt, 0, pbVerwendeRandverbundVorgabe)
        ' Whatever piAkt held before, the caller receives piIdx as the current index after the
        ' load.
        piAkt = piIdx

        'Kode zurückgeben und filtern
        FLLG_Lese_GlasProdukt = piIdx
        csFehlerzeile = iFehlerzeileAlt

    End Function

    '------------------------------------------------------------------------------------------------------------------------------------------
    ' Prüft, ob das Glasprodukt zur Scheibengröße passt, und setzt bei Bedarf die Produktdaten neu.
    '
    Public Sub FLLG_PruefeStatikProdukt(ByRef piPtrEin As Int16,
                                        ByRef piPtrAkt As Int16,
                                        piGlasNr As Int16)
        ' iPtrNeu receives a fresh slot when the input product still has to be split off from its
        ' shared entry.
        Dim iPtrNeu As Int16
        Dim iGl As Int16
        Dim iFehler As Int16
        Dim bProdSuchen As Boolean
        Dim bResizeEvent As Boolean
        Dim cRet As Char

        Dim iGlas, iKlassNr, iProddef As Int16
        Dim iOptionen As Int16

        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6186054

        ' This clearing runs only when xiProgramm is 1. "And 64" keeps one bit of the pane
        ' character's code, so iGlas is either 0 or 64. Together with product definition 81, it
        ' picks the class number passed to ALLG_FEHL_loeschen for this pane.
        If xiProgramm = 1 Then  'fall 10994
            With BSglasupd(piGlasNr)
                cRet = .kz
                ' The character is copied into cRet, passed to ALLG_SetzeBit with 16 and 0, and
                ' then written back to BSglasupd.
                erfz25.ALLG_SetzeBit(cRet, 16, 0)
                .kz = cRet
            End With

            iGlas = CShort(erfz25.Asc_C(BSglas(piGlasNr).kz) And 64)
            iProddef = 81
            ALLG_FEHL_KlassNr_GLAS(iKlassNr, iGlas, iProddef)
            ALLG_FEHL_loeschen(3, iKlassNr, iKlassNr, piGlasNr, 0)

            ' For every pane whose kz equals "F", the class-81 entries are passed to
            ' ALLG_FEHL_loeschen twice, once with option value 0 and once with 64, so both
            ' variants are covered whatever that pane's bit is.
            For iGl = 1 To BSz.glas
                If BSglas(iGl).kz = "F" Then
                    ALLG_FEHL_KlassNr_GLAS(iKlassNr, 0, 81)
                    ALLG_FEHL_loeschen(3, iKlassNr, iKlassNr, iGl, 0)
                    ALLG_FEHL_KlassNr_GLAS(iKlassNr, 64, 81)
                    ALLG_FEHL_loeschen(3, iKlassNr, iKlassNr, iGl, 0)
                End If
            Next
        End If

        '       Setzen der Statik-Kz der kurzen StatusBar Anzeige, leeren der Standard-Anzeige
        '       Diese kann expliziet mit sGflShowProdukt wieder angezeigt werden
        csanzeige = ""

        ' der neue Check oder default -verfahrens 

        If gtGlasProdukt(piPtrEin).eVglGroesse(0) < 1 Then
            ' A slot with eVglGroesse(0) below 1 can still be handed out by FLLG_Lese_GlasProdukt
            ' to other panes. The product is therefore cloned into a new slot before its size is
            ' written, and both ByRef indexes are moved to that slot. The shared entry stays
            ' unsized and reusable.
            iPtrNeu = FLLG_HoleGlasProduktIndex()
            gtGlasProdukt(iPtrNeu) = gtGlasProdukt(piPtrEin).Clone
            piPtrEin = iPtrNeu
            piPtrAkt = iPtrNeu
        End If

        ' The resize flag is True when the stored size is larger than the pane in width or height.
        ' Example: stored 1200 x 900 and pane 1000 x 900 gives True; pane 1300 x 900 gives False.
        bResizeEvent = False

        If gtGlasProdukt(piPtrEin).eVglGroesse(0) > BSglas(piGlasNr).breite OrElse
            gtGlasProdukt(piPtrEin).eVglGroesse(1) > BSglas(piGlasNr).hoehe Then

            bResizeEvent = True
        End If

        ' The pane size is stored after the comparison above. It becomes the reference for the
        ' next call and makes the slot ineligible for matching in FLLG_Lese_GlasProdukt once the
        ' width is at least 1.
        gtGlasProdukt(piPtrEin).eVglGroesse(0) = BSglas(piGlasNr).breite
        gtGlasProdukt(piPtrEin).eVglGroesse(1) = BSglas(piGlasNr).hoehe

        ' Only the first matching branch of the chain below decides. Mapping, product rules and a
        ' shrunken follow-up glass each force a reload before the limits are even tested.
        bProdSuchen = False

        '  fall 8154
        If FLLG_PruefeStatikProdukt_NachMapping(piPtrEin) Then
            bProdSuchen = True

        ElseIf gtGlasProdukt(piPtrEin).bAuswertProduktRegeln Then
            bProdSuchen = True

        ElseIf gtGlasProdukt(piPtrAkt).bFolgeGlas AndAlso bResizeEvent Then
            ' The follow-up flag is read from the current product piPtrAkt, not the input one. It
            ' leads to a reload only together with a shrink detected above.
            bProdSuchen = True

        ElseIf gtGlasProdukt(piPtrEin).bValid AndAlso _
            FLLG_GlasProdukt_InnerhalbGrenzen(piPtrEin, piGlasNr, iFehler) Then

            ' A valid input product that fits its limits becomes the current product, with no
            ' reload unless it carries a permission stamp.
            piPtrAkt = piPtrEin

            ' A permission stamp longer than five characters forces a reload even though the
            ' product fits.
            If gtGlasProdukt(piPtrAkt).sPermittedAt.Length > 5 Then ' fall 11537
                bProdSuchen = True
            Else
                ' fall 11524
                iOptionen = CShort(erfz25.Asc_C(BSglas(piGlasNr).kz) And 64)
                ' The class number is built from the same 0/64 bit as above but with definition
                ' 86, and is passed to ALLG_FEHL_loeschen for this pane.
                ALLG_FEHL_KlassNr_GLAS(iKlassNr, iOptionen, 86)
                ALLG_FEHL_loeschen(3, iKlassNr, iKlassNr, piGlasNr, 0)
            End If
        Else
            'Produkt Suchen (Produkt ist neu ODER vorhandenes Produkt mit neuem Größenbereich
            'In diesem Fall nach Möglichkeit neues bzw. anderes Produkt einsetzen
            bProdSuchen = True
        End If

        ' The reload passes the pane number and True as the last argument. FLLG_Lese_GlasProdukt,
        ' in contrast, passes 0 and its optional flag.
        If bProdSuchen Then
            'Produktdaten setzen
            FLLG_ServiceGlasGetProduktData(piPtrEin, piPtrAkt, piGlasNr, True)
        End If

        csFehlerzeile = iFehlerzeileAlt
    End Sub


    '------------------------------------------------------------------------------------------------------------------------------------------
    'Prüft, ob die Scheibe in das Produkt passt.
    '    Ergebnis:                   TRUE = wenn Scheibe in Produkt passt
    '                           sonst Fehlernummer in piFehler
    '
    Public Function FLLG_GlasProdukt_InnerhalbGrenzen(piIdx As Int16,
                                                 piGlasNr As Int16,
                                                 ByRef piFehler As Int16) As Boolean

        Dim fBreite, fHoehe As Single
        Dim fVerhaeltnis As Single
        Dim fVerhaelt As Single
        Dim fOberfl As Single
        Dim bGedreht As Boolean

        '   13-11-13  gedreht muss den eigentlichen fehlertext verändern

        Dim bNichtDrehbar As Boolean
        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        Dim lsNumerisch As String = String.Empty


        csFehlerzeile = 6186056
        ' The result starts False. Each failing check sets piFehler and leaves. piFehler is not
        ' written when the pane fits.
        FLLG_GlasProdukt_InnerhalbGrenzen = False

        fBreite = BSglas(piGlasNr).breite
        fHoehe = BSglas(piGlasNr).hoehe

        ' prüfen ob Werte vertauscht werden sollen 
        bGedreht = False
        ' For a rotatable product, width and height are swapped so that the smaller side is in
        ' fBreite, and bGedreht records the swap. Example: 1500 x 800 becomes 800 x 1500 with
        ' bGedreht True.
        If gtGlasProdukt(piIdx).bDrehbar Then
            If fBreite > fHoehe Then
                erfz25.Swap(fBreite, fHoehe)
                bGedreht = True
            End If
        End If

        'Fehler:  Größentext = <Zul.Höhe <=  = Zul.Breite <=
        '         Produktbreite kleiner als zulässige Breite

        'prüfen ob alle werte in den grenzen, dann muss nichts mehr getestet werden

        bNichtDrehbar = True
        ' A rotatable product passes the single-side checks below when the pane fits the limits
        ' either as is or crosswise. Bounds are inclusive at both ends. A non-rotatable product
        ' keeps bNichtDrehbar True and is always checked side by side.
        If gtGlasProdukt(piIdx).bDrehbar Then
            ' fall 11103, da es innerhalb Grenzen heißt, kann 'kleiner gleich' geprüft werden
            If fBreite >= gtGlasProdukt(piIdx).tGrz.iZulBreite(0) AndAlso
                fBreite <= gtGlasProdukt(piIdx).tGrz.iZulBreite(1) AndAlso
                fHoehe >= gtGlasProdukt(piIdx).tGrz.iZulHoehe(0) AndAlso
                fHoehe <= gtGlasProdukt(piIdx).tGrz.iZulHoehe(1) Then

                bNichtDrehbar = False
            End If

            If bNichtDrehbar Then
                '   prüfen ob es nicht doch in ein gedrehtes produkt passt, aber dafür scheibe nicht gedreht werden kann
                ' fall 11103, da es innerhalb Grenzen heißt, kann 'kleiner gleich' geprüft werden
                If fBreite >= gtGlasProdukt(piIdx).tGrz.iZulHoehe(0) AndAlso
                    fBreite <= gtGlasProdukt(piIdx).tGrz.iZulHoehe(1) AndAlso
                    fHoehe >= gtGlasProdukt(piIdx).tGrz.iZulBreite(0) AndAlso
                    fHoehe <= gtGlasProdukt(piIdx).tGrz.iZulBreite(1) Then

                    bNichtDrehbar = False
                End If
            End If
        End If

        If bNichtDrehbar Then

            If fBreite < gtGlasProdukt(piIdx).tGrz.iZulBreite(0) OrElse
                fBreite > gtGlasProdukt(piIdx).tGrz.iZulBreite(1) Then

                '   spez. Größenfehler 5009 w/h zur Verfügung stellen          30-03-13
                If bGedreht Then
                    ' After a swap, fBreite holds the original height, so the width and height
                    ' error numbers trade places. Example: an original height out of range reports
                    ' 5009 both with and without the swap.
                    piFehler = 5009
                Else
                    piFehler = 5008

                End If

                If fBreite < gtGlasProdukt(piIdx).tGrz.iZulBreite(0) Then

                    ' ALLG_FuelleFehlerwerte receives the actual value, the comparison sign and
                    ' the limit that was broken: the lower bound for "<", the upper bound for ">".
                    ALLG_FuelleFehlerwerte(fBreite,
                                           "<",
                                           gtGlasProdukt(piIdx).tGrz.iZulBreite(0))
                Else

                    ALLG_FuelleFehlerwerte(fBreite,
                                           ">",
                                           gtGlasProdukt(piIdx).tGrz.iZulBreite(1))
                End If

                csFehlerzeile = iFehlerzeileAlt
                Exit Function
            End If
        End If

        If bNichtDrehbar Then
            ' The height check mirrors the width check, with the error numbers swapped the other
            ' way when bGedreht is set.
            If fHoehe < gtGlasProdukt(piIdx).tGrz.iZulHoehe(0) OrElse
                fHoehe > gtGlasProdukt(piIdx).tGrz.iZulHoehe(1) Then
                '   spez. Größenfehler 5009 w/h zur Verfügung stellen
                If bGedreht Then
                    piFehler = 5008
                Else
                    piFehler = 5009

                End If

                If fHoehe < gtGlasProdukt(piIdx).tGrz.iZulHoehe(0) Then
                    ALLG_FuelleFehlerwerte(fHoehe,
                                           "<",
                                           gtGlasProdukt(piIdx).tGrz.iZulHoehe(0))
                Else
                    ALLG_FuelleFehlerwerte(fHoehe,
                                           ">",
                                           gtGlasProdukt(piIdx).tGrz.iZulHoehe(1))
                End If

                csFehlerzeile = iFehlerzeileAlt
                Exit Function

            End If

        End If

        ' The ratio uses the possibly swapped sides. Example: 800 x 1500 gives about 0.533.
        fVerhaeltnis = fBreite / fHoehe

        'Scheibenverhält. in end. oder unend. Intervall?
        If fBreite < gtGlasProdukt(piIdx).tGrz.iKante Then
            ' Panes narrower than iKante are tested against eSverh(1), and all others against
            ' eSverh(0).
            fVerhaelt = gtGlasProdukt(piIdx).tGrz.eSverh(1)
        Else
            fVerhaelt = gtGlasProdukt(piIdx).tGrz.eSverh(0)
        End If

        'Fehler:  Verhältnistext = <? Edge-Max = <?
        '         Scheibenverhältnis kleiner als Min-Verhältnis

        lsNumerisch = CStr(fVerhaelt)

        ' A limit below 1 acts as a minimum ratio, and a limit of 1 or more as a maximum. Example:
        ' limit 0.4 and pane 300 x 1000 gives 0.3, which fails. Limit 4 and pane 2000 x 400 gives
        ' 5, which fails.
        If (fVerhaelt < 1 AndAlso fVerhaeltnis < fVerhaelt) OrElse
            (fVerhaeltnis > fVerhaelt AndAlso
             fVerhaelt >= 1) Then

            piFehler = 5010

            ' The sign text carries the limit as a string after "<?" or ">?", in addition to the
            ' numeric limit passed as the third argument.
            If fVerhaelt < 1 Then
                ALLG_FuelleFehlerwerte(fVerhaeltnis,
                                       "<?" & lsNumerisch,
                                       fVerhaelt)
            Else
                ALLG_FuelleFehlerwerte(fVerhaeltnis,
                                       ">?" & lsNumerisch,
                                       fVerhaelt)
            End If

            csFehlerzeile = iFehlerzeileAlt
            Exit Function

        End If
        'Prüfe max. Scheibenoberfläche
        fOberfl = fBreite / 1000 * fHoehe / 1000

        ' The area is width/1000 times height/1000. Example: 1000 x 2000 gives 2.0, which fails
        ' when eOberfl is below 2.0.
        If fOberfl > gtGlasProdukt(piIdx).tGrz.eOberfl Then

            piFehler = 5011

            ALLG_FuelleFehlerwerte(fOberfl,
                                   ">",
                                   gtGlasProdukt(piIdx).tGrz.eOberfl)

            csFehlerzeile = iFehlerzeileAlt
            Exit Function
        End If

        ' True is reached only after the size, ratio and area checks have all passed.
        FLLG_GlasProdukt_InnerhalbGrenzen = True

        csFehlerzeile = iFehlerzeileAlt
    End Function

    '********************************************************************************************************************************************
    'Prüfen, ob die angegebenen Produkte identisch sind
    '
    ' Schalter:                 pbBearbeiten = true: nur die beeinflussbaren Produktdaten vergleichen
    '                           pbBearbeiten = false:  alle Daten vergleichen
    '
    Public Function FLLG_IdentischeGlasProdukte(piPtr1 As Int16,
                                                piPtr2 As Int16,
                                                pbBearbeiten As Boolean,
                                                Optional pbMitPermitted As Boolean = True) As Boolean
        Dim Zaehl As Int16

        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6186058
        ' The same index compares as identical whatever the flags are.
        If piPtr1 = piPtr2 Then
            FLLG_IdentischeGlasProdukte = True
            csFehlerzeile = iFehlerzeileAlt
            Exit Function
        End If

        ' The checks are nested. A mismatch either jumps to Identisch_nein or skips the rest of
        ' the If blocks and falls through to it, so False is the result whenever True is not
        ' reached explicitly.
        If gtGlasProdukt(piPtr1).sLieferant = gtGlasProdukt(piPtr2).sLieferant AndAlso
            gtGlasProdukt(piPtr1).sProdukt = gtGlasProdukt(piPtr2).sProdukt AndAlso
             gtGlasProdukt(piPtr1).bTechWerteOutOfDate = gtGlasProdukt(piPtr2).bTechWerteOutOfDate AndAlso
              gtGlasProdukt(piPtr1).iMerkmale = gtGlasProdukt(piPtr2).iMerkmale Then

            ' With pbMitPermitted False, differing permission user and time do not prevent a
            ' match.
            If pbMitPermitted = False OrElse
                (gtGlasProdukt(piPtr1).sPermittedBy = gtGlasProdukt(piPtr2).sPermittedBy AndAlso
                gtGlasProdukt(piPtr1).sPermittedAt = gtGlasProdukt(piPtr2).sPermittedAt) Then


                If gtGlasProdukt(piPtr1).tTW.dG = gtGlasProdukt(piPtr2).tTW.dG AndAlso
                    gtGlasProdukt(piPtr1).tTW.dUG = gtGlasProdukt(piPtr2).tTW.dUG AndAlso
                     gtGlasProdukt(piPtr1).tTW.dSC = gtGlasProdukt(piPtr2).tTW.dSC AndAlso
                      gtGlasProdukt(piPtr1).tTW.dTL = gtGlasProdukt(piPtr2).tTW.dTL AndAlso
                       gtGlasProdukt(piPtr1).tTW.dRL = gtGlasProdukt(piPtr2).tTW.dRL AndAlso
                        gtGlasProdukt(piPtr1).tTW.dRA = gtGlasProdukt(piPtr2).tTW.dRA AndAlso
                         gtGlasProdukt(piPtr1).tTW.dRW = gtGlasProdukt(piPtr2).tTW.dRW Then

                    ' All five dPsi entries, four glass layers and three gap entries are compared
                    ' by index. The first difference jumps to the shared False exit.
                    For Zaehl = 0 To 4
                        If gtGlasProdukt(piPtr1).tTW.dPsi(Zaehl) <> gtGlasProdukt(piPtr2).tTW.dPsi(Zaehl) Then
                            GoTo Identisch_nein
                        End If
                    Next
                    If gtGlasProdukt(piPtr1).tTW.iWS = gtGlasProdukt(piPtr2).tTW.iWS AndAlso
                        gtGlasProdukt(piPtr1).tTW.sWS = gtGlasProdukt(piPtr2).tTW.sWS Then


                        For Zaehl = 0 To 3
                            If gtGlasProdukt(piPtr1).tGlas(Zaehl).sKbez <> gtGlasProdukt(piPtr2).tGlas(Zaehl).sKbez OrElse
                            gtGlasProdukt(piPtr1).tGlas(Zaehl).eDicke <> gtGlasProdukt(piPtr2).tGlas(Zaehl).eDicke OrElse
                            gtGlasProdukt(piPtr1).tGlas(Zaehl).bGedreht <> gtGlasProdukt(piPtr2).tGlas(Zaehl).bGedreht Then

                                GoTo Identisch_nein
                            End If
                        Next

                        For Zaehl = 0 To 2
                            If gtGlasProdukt(piPtr1).tSZR(Zaehl).eDicke <> gtGlasProdukt(piPtr2).tSZR(Zaehl).eDicke OrElse
                                gtGlasProdukt(piPtr1).tSZR(Zaehl).sGas <> gtGlasProdukt(piPtr2).tSZR(Zaehl).sGas OrElse
                                gtGlasProdukt(piPtr1).tSZR(Zaehl).sGasBez <> gtGlasProdukt(piPtr2).tSZR(Zaehl).sGasBez Then

                                GoTo Identisch_nein
                            End If
                        Next

                        If gtGlasProdukt(piPtr1).tRV.bDruckAusgleich = gtGlasProdukt(piPtr2).tRV.bDruckAusgleich AndAlso
                            gtGlasProdukt(piPtr1).tRV.sAbstHalter = gtGlasProdukt(piPtr2).tRV.sAbstHalter AndAlso
                            gtGlasProdukt(piPtr1).tRV.sSekDicht = gtGlasProdukt(piPtr2).tRV.sSekDicht AndAlso
                            gtGlasProdukt(piPtr1).tRV.sDichtArt = gtGlasProdukt(piPtr2).tRV.sDichtArt Then

                            ' With pbBearbeiten True, the comparison ends here. Supplier, product,
                            ' tech values, layers, gaps and the edge-seal codes decide, and the
                            ' descriptive, price, colour and limit fields below are ignored.
                            If pbBearbeiten Then
                                FLLG_IdentischeGlasProdukte = True
                                csFehlerzeile = iFehlerzeileAlt
                                Exit Function
                            End If

                            ' For a full comparison, weight, thickness, error marker, the change
                            ' byte and price-on-request must also match.
                            If gtGlasProdukt(piPtr1).dGewicht = gtGlasProdukt(piPtr2).dGewicht AndAlso
                                gtGlasProdukt(piPtr1).eDicke = gtGlasProdukt(piPtr2).eDicke AndAlso
                                gtGlasProdukt(piPtr1).iFehlerKz = gtGlasProdukt(piPtr2).iFehlerKz AndAlso
                                gtGlasProdukt(piPtr1).iChByte = gtGlasProdukt(piPtr2).iChByte AndAlso
                                gtGlasProdukt(piPtr1).bPreisAufAnfrage = gtGlasProdukt(piPtr2).bPreisAufAnfrage Then


                                For Zaehl = 0 To 3
                                    If gtGlasProdukt(piPtr1).bBmodus(Zaehl) <> gtGlasProdukt(piPtr2).bBmodus(Zaehl) Then
                                        GoTo Identisch_nein
                                    End If
                                Next
                                If gtGlasProdukt(piPtr1).sStdProdukt = gtGlasProdukt(piPtr2).sStdProdukt AndAlso
                                    gtGlasProdukt(piPtr1).sProduktBez = gtGlasProdukt(piPtr2).sProduktBez Then

                                    For Zaehl = 0 To 1
                                        If gtGlasProdukt(piPtr1).sDruckTextErf(Zaehl) <> gtGlasProdukt(piPtr2).sDruckTextErf(Zaehl) OrElse
                                            gtGlasProdukt(piPtr1).sProduktText(Zaehl) <> gtGlasProdukt(piPtr2).sProduktText(Zaehl) Then

                                            GoTo Identisch_nein
                                        End If
                                    Next

                                    If gtGlasProdukt(piPtr1).sPreisGruppe = gtGlasProdukt(piPtr2).sPreisGruppe AndAlso
                                        gtGlasProdukt(piPtr1).sSortKz = gtGlasProdukt(piPtr2).sSortKz Then

                                        '   fall 8188 begin
                                        For Zaehl = 0 To 3
                                            ' The colour presence flag is checked before the three
                                            ' iRGB values, so two layers without colour still have
                                            ' their stored RGB values compared.
                                            If gtGlasProdukt(piPtr1).tGlas(Zaehl).bRGBda <> gtGlasProdukt(piPtr2).tGlas(Zaehl).bRGBda Then
                                                GoTo Identisch_nein
                                            End If

                                            Dim iFarbe As Int16
                                            For iFarbe = 0 To 2
                                                If gtGlasProdukt(piPtr1).tGlas(Zaehl).iRGB(iFarbe) <> gtGlasProdukt(piPtr2).tGlas(Zaehl).iRGB(iFarbe) Then
                                                    GoTo Identisch_nein
                                                End If
                                            Next

                                            If gtGlasProdukt(piPtr1).tGlas(Zaehl).bDrehbar <> gtGlasProdukt(piPtr2).tGlas(Zaehl).bDrehbar OrElse
                                                gtGlasProdukt(piPtr1).tGlas(Zaehl).bStrukturSeite <> gtGlasProdukt(piPtr2).tGlas(Zaehl).bStrukturSeite OrElse
                                                gtGlasProdukt(piPtr1).tGlas(Zaehl).sBez <> gtGlasProdukt(piPtr2).tGlas(Zaehl).sBez OrElse
                                                gtGlasProdukt(piPtr1).tGlas(Zaehl).sSkizze <> gtGlasProdukt(piPtr2).tGlas(Zaehl).sSkizze OrElse
                                                gtGlasProdukt(piPtr1).tGlas(Zaehl).sFarbe <> gtGlasProdukt(piPtr2).tGlas(Zaehl).sFarbe OrElse
                                                gtGlasProdukt(piPtr1).tGlas(Zaehl).sFarbeBez <> gtGlasProdukt(piPtr2).tGlas(Zaehl).sFarbeBez OrElse
                                                gtGlasProdukt(piPtr1).tGlas(Zaehl).sFarbeRal <> gtGlasProdukt(piPtr2).tGlas(Zaehl).sFarbeRal Then
                                                GoTo Identisch_nein
                                            End If
                                        Next

                                        '   fall 8188 end

                                        If gtGlasProdukt(piPtr1).tRV.sAbstHalterBez = gtGlasProdukt(piPtr2).tRV.sAbstHalterBez AndAlso
                                            gtGlasProdukt(piPtr1).tRV.sAbstFarbe = gtGlasProdukt(piPtr2).tRV.sAbstFarbe AndAlso
                                            gtGlasProdukt(piPtr1).tRV.sAbstFarbeBez = gtGlasProdukt(piPtr2).tRV.sAbstFarbeBez AndAlso
                                            gtGlasProdukt(piPtr1).tRV.sSekDichtBez = gtGlasProdukt(piPtr2).tRV.sSekDichtBez AndAlso
                                            gtGlasProdukt(piPtr1).tRV.sDichtArtBez = gtGlasProdukt(piPtr2).tRV.sDichtArtBez Then


                                            ' The size limits, both ratio limits, iKante and
                                            ' eOberfl must match as well. These are the values
                                            ' that FLLG_GlasProdukt_InnerhalbGrenzen tests
                                            ' against.
                                            For Zaehl = 0 To 1
                                                If gtGlasProdukt(piPtr1).tGrz.iZulBreite(Zaehl) <> gtGlasProdukt(piPtr2).tGrz.iZulBreite(Zaehl) OrElse
                                                    gtGlasProdukt(piPtr1).tGrz.iZulHoehe(Zaehl) <> gtGlasProdukt(piPtr2).tGrz.iZulHoehe(Zaehl) Then
                                                    GoTo Identisch_nein
                                                End If
                                            Next
                                            For Zaehl = 0 To 1
                                                If gtGlasProdukt(piPtr1).tGrz.eSverh(Zaehl) <> gtGlasProdukt(piPtr2).tGrz.eSverh(Zaehl) Then
                                                    GoTo Identisch_nein
                                                End If
                                            Next
                                            If gtGlasProdukt(piPtr1).tGrz.iKante = gtGlasProdukt(piPtr2).tGrz.iKante AndAlso
                                                gtGlasProdukt(piPtr1).tGrz.eOberfl = gtGlasProdukt(piPtr2).tGrz.eOberfl Then

                                                FLLG_IdentischeGlasProdukte = True
                                                csFehlerzeile = iFehlerzeileAlt
                                                Exit Function
                                            End If

                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If

' Shared exit for all mismatches, reached by GoTo or by falling out of the nested If blocks.
Identisch_nein:
        FLLG_IdentischeGlasProdukte = False
        csFehlerzeile = iFehlerzeileAlt
    End Function

    '------------------------------------------------------------------------------------------------------------------------------------------
    ' Ergebnis: TRUE = Füllungs-, Sprossen- und Glasproduktdaten sind identisch
    '
    ' aufrufanlass : Kombinations GlSg handling, Glas-Treiber identisch-prüfung
    '
    ' pprüft:  Füllungs- und Spsprossendaten
    '
    Public Function FLLG_IdentischeProduktScheiben(piFuPtr1 As Int16,
                                                   piFuPtr2 As Int16) As Boolean

        Dim bRet As Boolean

        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6186060
        ' The three checks below return False at the first difference: fill input data, bar data,
        ' then the input glass products compared in full including permissions.
        bRet = False
        'Füllungs- und Sprossendaten
        ' fall 8942 start
        If Not BSfuellDaten(piFuPtr1).tFuEin.Equals(BSfuellDaten(piFuPtr2).tFuEin) Then
            csFehlerzeile = iFehlerzeileAlt
            FLLG_IdentischeProduktScheiben = bRet
            Exit Function
        ElseIf Not BSfuellDaten(piFuPtr1).tSprosse.Equals(BSfuellDaten(piFuPtr2).tSprosse) Then
            csFehlerzeile = iFehlerzeileAlt
            FLLG_IdentischeProduktScheiben = bRet
            Exit Function
        ElseIf Not FLLG_IdentischeGlasProdukte(BSfuellDaten(piFuPtr1).iPtrGPein, BSfuellDaten(piFuPtr2).iPtrGPein, False, True) Then
            ' ich vergleiche nur die input glasprodukte, nicht die outputprodukte. das kann wegen mapping weiterer differenzen geben
            ' und somite dazu führen, dass da zwei KOMBinationen für eine beschaffung der anzahlen gezählt werden und dran kommt.
            ' wenn die einMerkmale nicht identisch sind, gibt es keine und kann auch nicht in einem aktuator realisiert werden.
            ' egal ob man statikwerte oder behandlungswerte einträgt
            csFehlerzeile = iFehlerzeileAlt
            FLLG_IdentischeProduktScheiben = bRet
            Exit Function
        End If

        ' When either entry's current product differs from its input product, the two current
        ' products must also be fully identical. When both entries still use their input products,
        ' the earlier comparison is enough.
        If Not (BSfuellDaten(piFuPtr1).iPtrGPein = BSfuellDaten(piFuPtr1).iPtrGPakt) Or
               Not (BSfuellDaten(piFuPtr2).iPtrGPein = BSfuellDaten(piFuPtr2).iPtrGPakt) Then

            ' wenn die ps1/2 modifiziert wurden (von eu manipuliert), ist der input die einzigste referenz hinsichtlich der grenzwerte
            If Not FLLG_IdentischeGlasProdukte(BSfuellDaten(piFuPtr1).iPtrGPakt, BSfuellDaten(piFuPtr2).iPtrGPakt, False, True) Then
                csFehlerzeile = iFehlerzeileAlt
                FLLG_IdentischeProduktScheiben = False
                Exit Function
            End If
        End If

        ' True is reached only when every check above has matched.
        bRet = True

        csFehlerzeile = iFehlerzeileAlt
        FLLG_IdentischeProduktScheiben = bRet

    End Function

End Module
