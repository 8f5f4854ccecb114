' Reads the order's base-data record from the order file and spreads its fields over the shared
' order state in CSaftmerk and several global tables and switches. Control runs in a fixed order:
' reset the update and property tables, make sure the order file is open, read the "GD" record
' until the read reports status 0, then deserialize the bytes behind a 24-byte header into a
' UMPosGrunddaten value. In direct-call evaluation mode only the paint details are rebuilt before
' returning. Otherwise the code reads basic variants, glass data, a wood block, a
' plastic/aluminium block, roller-shutter, blind and screen data, in that order. Several steps
' depend on earlier ones: paint slot 5 falls back to slot 3 before it is evaluated, and stamm data
' is initialized before wood types are looked up.
Imports Telbetra.Construction.Runtime
Imports Telbetra.Construction.Gateways
Imports Telbetra.Construction.ObjectServices
Imports Telbetra.Framework.ApplicationServices
Imports Telbetra.Framework.Interop

Partial Public Module erf10ag

    ''' <summary>
    ''' psNutFalz receives the named groove/rebate variant for directions 1 to 4 when groove/rebate
    ''' handling is active, so the caller's array needs an upper bound of at least 4.
    ''' pbHolzInitialisieren is passed on to VariableninitStammGrunddaten in both the direct-call
    ''' path and the wood path.
    ''' </summary>
    Public Sub AUFT_LesenGrunddaten(ByRef psZubehoerbasis As String, ByRef psNutFalz() As String, ByRef pbHolzInitialisieren As Boolean)
        'COMMON ***** Lesen/Auswerten der Grunddaten aus Auftragsdatei, Bildschirmanlage *****

        Dim liFehlerzeile As Integer = csFehlerzeile
        ' The caller's error-line marker is saved in liFehlerzeile and restored before each Exit
        ' Sub and Return and at the end. When Err.Raise(210) fires in the glass check, control
        ' leaves before that restore, so the caller still sees this value.
        csFehlerzeile = 6401006

        Dim liSchrl As Short, liSchrp As Short, liSchrr As Short, li As Short, liNutFalzAusrichtung As Short
        Dim liIndexWPosD As Short, liIndexWPosD2 As Short, liIndex As Short, liVwPrf As Short, liVwId As Short, liIndexA As Short
        Dim liBehauptung As Short, liDBe As Short, liDLa As Short, liDEx As Short, liGTc As Short, liBrush As Short, liDMH As Short
        Dim liAuftrag As Short
        Dim liIndexCSmerk(0 To 4) As Short
        Dim llZahl As Integer
        Dim lrZahl As Single
        Dim lrPosDaten() As Types.UMPosGrunddaten
        ' Two elements are created and initialized; element 1 becomes the working record, and the
        ' whole array is later handed to the permission callback in the order program.
        ReDim lrPosDaten(0 To 1)

        Call Telbetra.Construction.Utility.Initialize(Of Types.UMPosGrunddaten)(lrPosDaten)

        Dim lwPosDaten As Types.UMPosGrunddaten = lrPosDaten(1)

        Dim lwBrush As String = String.Empty, lwDRal As String = String.Empty, lwAuswChar As String = String.Empty
        Dim lwTexte1 As String = String.Empty
        Dim lyBuffer() As Byte
        ' The block copy below reads llRecLen bytes starting at offset 24, so by then the buffer
        ' must hold at least 24 + llRecLen bytes.
        ReDim lyBuffer(0 To 1)

        ' The frame-update list is cleared to a zero count and a freshly initialized two-element
        ' table before any record data is read.
        giAnzBldUpd = 0
        ReDim gtBldUpd(0 To 1)
        Call Telbetra.Construction.Utility.Initialize(Of Telbetra.Construction.Types.Trahmenupdate)(gtBldUpd)

        ' Property and weight tables shrink to one initialized element and their counters return
        ' to 0, so no entries from a previous order remain.
        ReDim SSAeigen(0 To 0)
        Call Telbetra.Construction.Utility.Initialize(Of Telbetra.Construction.Types.TASeigenschaft)(SSAeigen)
        ReDim SSAgewicht(0 To 0)
        Call Telbetra.Construction.Utility.Initialize(Of Telbetra.Construction.Types.TASprofilgewicht)(SSAgewicht)
        SSAz.iEigen = 0
        SSAz.iGewicht = 0

        ' Service data for drainage and dowel systems and the reinforcement-category texts are
        ' loaded before the record is read; the dowel and drainage description lookups further
        ' down use them.
        AUFT_ServiceGetEntwDuebSysteme()
        AUFT_VerstKatTexte()

        ' When the order file is not open, one open attempt is made. If it still is not open, the
        ' marker is restored and the sub leaves before any order state is changed.
        If Not CSoffen(5) Then
            Call Erf005.PGM_OeffneAuftragsdatei(False)
            If Not CSoffen(5) Then
                csFehlerzeile = liFehlerzeile
                Exit Sub ' Allg/Auftrag sperren nicht erfolgreich
            End If
        End If

        ' The read returns its status in liAuftrag, where 0 means success. The final True asks for
        ' every error to be reported, including a missing record.
        Call Erf005.PGM_BinaerBelegGet("GD", False, 0, liAuftrag, llZahl, lyBuffer, True) ' alle Fehler, incl. Satz nicht da, melden
        ' The loop has no count limit and ends only once a read returns status 0. Each failed read
        ' records error 8000 with the status plus 100 (status 5 is logged as 105), evaluates the
        ' error list, and then tries again.
        Do While liAuftrag <> 0
            Call Erfz28.ALLG_FEHL_aufnehmen(2, 8000, 4, "GD", liAuftrag + 100, False)
            Call erfz04.ALLG_FEHL_auswerten(0)
            Call Erf005.PGM_BinaerBelegGet("GD", False, 0, liAuftrag, llZahl, lyBuffer, True)
        Loop

        '  In die UMPosGrunddaten-Daten auslesen
        Dim llRecLen As Integer = lwPosDaten.SizeOf
        ' liBuffer is declared 0 To llRecLen, so it holds llRecLen + 1 bytes. Only llRecLen are
        ' copied, which leaves the last byte at 0. With a record size of 1000, source bytes 24 to
        ' 1023 fill target bytes 0 to 999.
        Dim liBuffer(0 To llRecLen) As Byte
        System.Buffer.BlockCopy(lyBuffer, 24, liBuffer, 0, llRecLen)
        lwPosDaten.Deserialize(liBuffer)

        ' In direct-call evaluation mode only the paint detail list is rebuilt from the record.
        ' Glass, wood, plastic and shutter data are not touched, and the sub returns early.
        If gbAuswertungAusErfassungDirectCall Then
            Call erfz09.VariableninitStammGrunddaten(pbHolzInitialisieren)

            ' An empty fifth paint code (index 4) means slot 5 takes over the eight detail entries
            ' of slot 3 (index 2). Only the detail fields are copied here; the main paint fields
            ' are not.
            Call ALLG_ByteInString(lwTexte1, 0, 0, lwPosDaten.sAnstrich(4).y)

            If (Trim$(lwTexte1) = "") Then
                For liSchrl = 1 To 8
                    lwPosDaten.sDetailPalette(4, liSchrl - 1) = lwPosDaten.sDetailPalette(2, liSchrl - 1).Clone()
                    lwPosDaten.iDetailBereich(4, liSchrl - 1) = lwPosDaten.iDetailBereich(2, liSchrl - 1).Clone()
                    lwPosDaten.iDetailLage(4, liSchrl - 1) = lwPosDaten.iDetailLage(2, liSchrl - 1).Clone()
                    lwPosDaten.iDetailMawiHand(4, liSchrl - 1) = lwPosDaten.iDetailMawiHand(2, liSchrl - 1).Clone()
                    lwPosDaten.sDetailRalton(4, liSchrl - 1) = lwPosDaten.sDetailRalton(2, liSchrl - 1).Clone()
                    lwPosDaten.sDetailAnstrich(4, liSchrl - 1) = lwPosDaten.sDetailAnstrich(2, liSchrl - 1).Clone()
                Next
            End If

            ' For each of the five paint slots the detail count is reset, and the pointer is set
            ' to the next free position in the active detail list. For example, with iDetailAkt =
            ' 12 the slot's details start at 13.
            For li = 1 To 5
                CSaftmerk.iAnstrichDanz(li) = 0
                CSaftmerk.iAnstrichDptr(li) = SSMz.iDetailAkt + 1
                For liSchrl = 1 To 8
                    ' Each slot has eight detail entries. An entry with an empty palette is
                    ' skipped without any message.
                    Call ALLG_ByteInString(True, False, lwBrush, 0, 0, lwPosDaten.sDetailPalette(li - 1, liSchrl - 1).y)
                    lwBrush = Trim$(lwBrush)
                    If lwBrush <> String.Empty Then
                        liBrush = STMP_Palette(lwBrush)
                        liDBe = ALLG_ByteInInteger(1, lwPosDaten.iDetailBereich(li - 1, liSchrl - 1).y)
                        liDLa = ALLG_ByteInInteger(1, lwPosDaten.iDetailLage(li - 1, liSchrl - 1).y)
                        liDMH = ALLG_ByteInInteger(1, lwPosDaten.iDetailMawiHand(li - 1, liSchrl - 1).y)
                        Call ALLG_ByteInString(True, False, lwDRal, 0, 0, lwPosDaten.sDetailRalton(li - 1, liSchrl - 1).y)
                        Call ALLG_ByteInString(True, False, lwTexte1, 0, 0, lwPosDaten.sDetailAnstrich(li - 1, liSchrl - 1).y)
                        lwTexte1 = Trim$(lwTexte1)
                        ' When the entry names its own paint, that paint is looked up. If it is
                        ' found, the detail is appended and takes quantity, article flag and
                        ' groups from variant 0 of that paint. If it is not found, the entry is
                        ' dropped without a message.
                        If lwTexte1 <> String.Empty Then
                            liGTc = STMP_Anstrich(lwTexte1)
                            If liGTc > 0 Then
                                Call STMP_DetailAktAufnehmen(li, liDBe, liDLa, liBrush, liDMH, lwDRal)
                                SSMdetailAkt(SSMz.iDetailAkt).eFarbMenge = SSManstrich(liGTc).eFarbMenge(0)
                                SSMdetailAkt(SSMz.iDetailAkt).bMitArtikel = SSManstrich(liGTc).bMitArtikel(0)
                                SSMdetailAkt(SSMz.iDetailAkt).iAnstrGrp = SSManstrich(liGTc).iAnstrGrp
                                SSMdetailAkt(SSMz.iDetailAkt).iPrGrp = SSManstrich(liGTc).iPrGrp
                                SSMdetailAkt(SSMz.iDetailAkt).iPrGrpPrf = SSManstrich(liGTc).iPrGrpPrf
                            End If
                        Else
                            ' Without its own paint text, the entry must match an existing detail
                            ' for the same slot, area and position. The new active detail then
                            ' copies quantity, article flag and groups from that match.
                            liDEx = STMP_DetailVorhanden(li, liDBe, liDLa)
                            If liDEx > 0 Then
                                Call STMP_DetailAktAufnehmen(li, liDBe, liDLa, liBrush, liDMH, lwDRal)
                                SSMdetailAkt(SSMz.iDetailAkt).eFarbMenge = SSMdetail(liDEx).eFarbMenge
                                SSMdetailAkt(SSMz.iDetailAkt).bMitArtikel = SSMdetail(liDEx).bMitArtikel
                                SSMdetailAkt(SSMz.iDetailAkt).iAnstrGrp = SSMdetail(liDEx).iAnstrGrp
                                SSMdetailAkt(SSMz.iDetailAkt).iPrGrp = SSMdetail(liDEx).iPrGrp
                                SSMdetailAkt(SSMz.iDetailAkt).iPrGrpPrf = SSMdetail(liDEx).iPrGrpPrf
                            Else
                                ' With neither a paint nor a matching detail, error 4102 is
                                ' recorded with the slot's paint short name, area and position.
                                ' When the order program is reading positions, error 8010 with
                                ' severity 4 is recorded as well. In this branch
                                ' CSaftmerk.iAnstrich(li) is not read from the record, so the
                                ' value already held is used.
                                Call Erfz28.ALLG_FEHL_aufnehmen(2, 4102, 35, SSManstrich(CSaftmerk.iAnstrich(li)).sKbez + "/" + gsDetailBereich(liDBe) + " " + gsDetailLage(liDLa), 104, False)
                                If xiProgramm = 1 And xbLesenPos Then
                                    Call Erfz28.ALLG_FEHL_aufnehmen(4, 8010, 35, SSManstrich(CSaftmerk.iAnstrich(li)).sKbez + "/" + gsDetailBereich(liDBe) + " " + gsDetailLage(liDLa), 104, False)
                                End If
                            End If
                        End If
                    End If
                Next liSchrl
                ' A slot whose count stayed 0 gets pointer 0, so 0 marks a slot without details.
                If CSaftmerk.iAnstrichDanz(li) = 0 Then
                    CSaftmerk.iAnstrichDptr(li) = 0
                End If
            Next li
            csFehlerzeile = liFehlerzeile
            Return
        End If

        ' Basic schema and variants are stored trimmed. The record fields map to variant indices
        ' like this: plain → 0, Roll → 1, J → 2, F → 3, U → 4.
        Call ALLG_ByteInString(lwTexte1, 0, 0, lwPosDaten.sGrdSchema.y)
        CSaftmerk.sGrdSchema = Trim$(lwTexte1) 'Grundzustand
        Call ALLG_ByteInString(lwTexte1, 0, 0, lwPosDaten.sGrdVariante.y)
        CSaftmerk.sGrdVariante(0) = Trim$(lwTexte1)
        Call ALLG_ByteInString(lwTexte1, 0, 0, lwPosDaten.sGrdVarianteU.y)
        CSaftmerk.sGrdVariante(4) = Trim$(lwTexte1)
        Call ALLG_ByteInString(lwTexte1, 0, 0, lwPosDaten.sGrdVarianteRoll.y)
        CSaftmerk.sGrdVariante(1) = Trim$(lwTexte1)
        Call ALLG_ByteInString(lwTexte1, 0, 0, lwPosDaten.sGrdVarianteJ.y)
        CSaftmerk.sGrdVariante(2) = Trim$(lwTexte1)
        Call ALLG_ByteInString(lwTexte1, 0, 0, lwPosDaten.sGrdVarianteF.y)
        CSaftmerk.sGrdVariante(3) = Trim$(lwTexte1)

        ' RandverbundVorgabe
        If gbGlasProdukt Then
            ' The edge-seal evaluation mode comes from the record. It is then forced to 1 when bit
            ' value 4 is set in the character code of aktion4; for example, a code of 6 has that
            ' bit, so the stored value is overridden.
            CSaftmerk.tRandverbundVorgabe.iAuswerten = ByteBuffer.ToInt16(lwPosDaten.iVorgabeRandverbund.y)

            ' liegt Vorgabe in Sonderfunktion als "Glas mit 2 Abstandhalter" vor
            If (erfz25.Asc_C(CSaftmerk.aktion4) And 4) > 0 Then
                CSaftmerk.tRandverbundVorgabe.iAuswerten = 1
            End If
            ' The pressure-compensation default is only ever switched on here. A stored value
            ' other than 1 leaves whatever CSaftmerk already held.
            If ByteBuffer.ToInt16(lwPosDaten.bVorgabeDruckAusgleich.y) = 1 Then
                CSaftmerk.tRandverbundVorgabe.bDruckAusgleich = True
            End If
            Call ALLG_ByteInString(lwTexte1, 0, 0, lwPosDaten.sVorgabeAbstHalterKey.y)
            CSaftmerk.tRandverbundVorgabe.sAbstHalter = Trim$(lwTexte1)
            Call ALLG_ByteInString(lwTexte1, 0, 0, lwPosDaten.sVorgabeAbstFarbeKey.y)
            CSaftmerk.tRandverbundVorgabe.sAbstFarbe = Trim$(lwTexte1)
            Call ALLG_ByteInString(lwTexte1, 0, 0, lwPosDaten.sVorgabeSekDichtKey.y)
            CSaftmerk.tRandverbundVorgabe.sSekDicht = Trim$(lwTexte1)
            Call ALLG_ByteInString(lwTexte1, 0, 0, lwPosDaten.sVorgabeDichtArtKey.y)
            CSaftmerk.tRandverbundVorgabe.sDichtArt = Trim$(lwTexte1)

            'glasliste
            Call ALLG_ByteInString(lwTexte1, 0, 0, lwPosDaten.sGlasMappingliste.y)
            CSaftmerk.sGlasMapping = Trim$(lwTexte1)

            ' Set when any product slot holds a deleted glass product. The error is collected in
            ' the loop and evaluated only after all three slots are read.
            Dim lwbGlasprodukt_P2_Zeile_fehlt_flag As Boolean = False

            ' Record product slots 0, 1, 2 map to CSaftmerk slots 0, 2, 1. Standard glass uses
            ' these plus 1, so the products land in stdglas(1), stdglas(3) and stdglas(2).
            liIndexCSmerk(0) = 0
            liIndexCSmerk(1) = 2
            liIndexCSmerk(2) = 1

            For liIndexWPosD = 0 To 2
                ' falls kein Glasprodukt für P2 vorhanden, verwende P1
                liIndexWPosD2 = liIndexWPosD
                ' For slots 1 and 2, an empty product name makes every field of that slot come
                ' from record slot 0. For example, an empty slot 1 reads tProdukt(0) and stores it
                ' into CSaftmerk slot 2 and stdglas(3).
                If liIndexWPosD > 0 Then
                    Call ALLG_ByteInString(lwTexte1, 0, 0, lwPosDaten.tProdukt(liIndexWPosD).sProdukt.y)
                    If Trim$(lwTexte1) = "" Then
                        liIndexWPosD2 = 0
                    End If
                End If

                Call ALLG_ByteInString(lwTexte1, 0, 0, lwPosDaten.tProdukt(liIndexWPosD2).sProdukt.y)
                ' A product name that starts with Chr(1) marks a deleted product. The error gets
                ' the mapping list and the name after the marker, the standard glass entry is
                ' cleared, and the flag is set.
                If Left(lwTexte1, 1) = Text.StringTools.Chr(1) Then
                    ' gelöschtes Glasprodukt -> Fehlermeldung merken und zum Schluss ausgeben und Fehler werfen
                    Erfz28.ALLG_FEHL_aufnehmen(2, 410, 0, (CSaftmerk.sGlasMapping.Value & " / " & Trim$(Mid$(lwTexte1, 2))), 8018, False)
                    CSaftmerk.stdglas(liIndexCSmerk(liIndexWPosD) + 1) = ""
                    lwbGlasprodukt_P2_Zeile_fehlt_flag = True
                Else
                    CSaftmerk.stdglas(liIndexCSmerk(liIndexWPosD) + 1) = Trim$(lwTexte1)
                End If

                Call ALLG_ByteInString(lwTexte1, 0, 0, lwPosDaten.tProdukt(liIndexWPosD2).sLieferant.y)
                CSaftmerk.sGlasProduktLieferant(liIndexCSmerk(liIndexWPosD)) = Trim$(lwTexte1)
                Call ALLG_ByteInString(lwTexte1, 0, 0, lwPosDaten.tProdukt(liIndexWPosD2).sPermittetBy.y)
                CSaftmerk.sGlasPermittedBy(liIndexCSmerk(liIndexWPosD)) = Trim$(lwTexte1)
                Call ALLG_ByteInString(lwTexte1, 0, 0, lwPosDaten.tProdukt(liIndexWPosD2).sPermittetAt.y)
                CSaftmerk.sGlasPermittedAt(liIndexCSmerk(liIndexWPosD)) = Trim$(lwTexte1)
                If ByteBuffer.ToInt16(lwPosDaten.tProdukt(liIndexWPosD2).bOutOfDate.y) = 1 Then
                    CSaftmerk.bGlasTWOutOfDate(liIndexCSmerk(liIndexWPosD)) = True
                Else
                    CSaftmerk.bGlasTWOutOfDate(liIndexCSmerk(liIndexWPosD)) = False
                End If
                If ByteBuffer.ToInt16(lwPosDaten.tProdukt(liIndexWPosD2).bScheibeChanged.y) = 1 Then
                    ' Change flags are ORed into iGlasProduktChange: 1 for the pane, 2 for the
                    ' edge seal. They are only ever set here, never cleared.
                    CSaftmerk.iGlasProduktChange(liIndexCSmerk(liIndexWPosD)) = CSaftmerk.iGlasProduktChange(liIndexCSmerk(liIndexWPosD)) Or &H1S
                End If
                If ByteBuffer.ToInt16(lwPosDaten.tProdukt(liIndexWPosD2).bRandVbChanged.y) = 1 Then
                    CSaftmerk.iGlasProduktChange(liIndexCSmerk(liIndexWPosD)) = CSaftmerk.iGlasProduktChange(liIndexCSmerk(liIndexWPosD)) Or &H2S
                End If
                ' Thermal values are stored as doubles per product slot; the window value is read
                ' as a 32-bit integer.
                CSaftmerk.tTW(liIndexCSmerk(liIndexWPosD)).dUG = ByteBuffer.ToDouble(lwPosDaten.tProdukt(liIndexWPosD2).dUg.y)
                CSaftmerk.tTW(liIndexCSmerk(liIndexWPosD)).dG = ByteBuffer.ToDouble(lwPosDaten.tProdukt(liIndexWPosD2).dG.y)
                CSaftmerk.tTW(liIndexCSmerk(liIndexWPosD)).dSC = ByteBuffer.ToDouble(lwPosDaten.tProdukt(liIndexWPosD2).dSC.y)
                CSaftmerk.tTW(liIndexCSmerk(liIndexWPosD)).dTL = ByteBuffer.ToDouble(lwPosDaten.tProdukt(liIndexWPosD2).dTL.y)
                CSaftmerk.tTW(liIndexCSmerk(liIndexWPosD)).dRL = ByteBuffer.ToDouble(lwPosDaten.tProdukt(liIndexWPosD2).dRL.y)
                CSaftmerk.tTW(liIndexCSmerk(liIndexWPosD)).dRA = ByteBuffer.ToDouble(lwPosDaten.tProdukt(liIndexWPosD2).dRA.y)
                CSaftmerk.tTW(liIndexCSmerk(liIndexWPosD)).dRW = ByteBuffer.ToDouble(lwPosDaten.tProdukt(liIndexWPosD2).dRW.y)
                CSaftmerk.tTW(liIndexCSmerk(liIndexWPosD)).iWS = ByteBuffer.ToInt32(lwPosDaten.tProdukt(liIndexWPosD2).lWS.y)
                CSaftmerk.iGlasMerkmale(liIndexCSmerk(liIndexWPosD)) = ByteBuffer.ToInt16(lwPosDaten.tProdukt(liIndexWPosD2).iEigenschaften.y)
                ' Edge-seal change bits are ORed into tRV.iChanged: 1 for the spacer, 2 for the
                ' secondary seal.
                If ByteBuffer.ToInt16(lwPosDaten.tProdukt(liIndexWPosD2).bAbstHalterChanged.y) = 1 Then
                    CSaftmerk.tRV(liIndexCSmerk(liIndexWPosD)).iChanged = CSaftmerk.tRV(liIndexCSmerk(liIndexWPosD)).iChanged Or &H1S
                End If
                If ByteBuffer.ToInt16(lwPosDaten.tProdukt(liIndexWPosD2).bSekDichtChanged.y) = 1 Then
                    CSaftmerk.tRV(liIndexCSmerk(liIndexWPosD)).iChanged = CSaftmerk.tRV(liIndexCSmerk(liIndexWPosD)).iChanged Or &H2S
                End If

                Call ALLG_ByteInString(lwTexte1, 0, 0, lwPosDaten.tProdukt(liIndexWPosD2).sAbstHalterKey.y)
                CSaftmerk.tRV(liIndexCSmerk(liIndexWPosD)).sAbstHalter = Trim$(lwTexte1)
                Call ALLG_ByteInString(lwTexte1, 0, 0, lwPosDaten.tProdukt(liIndexWPosD2).sAbstFarbeKey.y)
                CSaftmerk.tRV(liIndexCSmerk(liIndexWPosD)).sAbstFarbe = Trim$(lwTexte1)
                Call ALLG_ByteInString(lwTexte1, 0, 0, lwPosDaten.tProdukt(liIndexWPosD2).sSekDichtKey.y)
                CSaftmerk.tRV(liIndexCSmerk(liIndexWPosD)).sSekDicht = Trim$(lwTexte1)
                Call ALLG_ByteInString(lwTexte1, 0, 0, lwPosDaten.tProdukt(liIndexWPosD2).sDichtArtKey.y)
                CSaftmerk.tRV(liIndexCSmerk(liIndexWPosD)).sDichtArt = Trim$(lwTexte1)
                If ByteBuffer.ToInt16(lwPosDaten.tProdukt(liIndexWPosD2).bDruckAusgleich.y) = 1 Then
                    CSaftmerk.tRV(liIndexCSmerk(liIndexWPosD)).bDruckAusgleich = True
                Else
                    CSaftmerk.tRV(liIndexCSmerk(liIndexWPosD)).bDruckAusgleich = False
                End If
                ' Each product holds four panes (key, thickness as Single, rotated flag) and three
                ' gaps (gas key, thickness).
                For liIndex = 0 To 3
                    Call ALLG_ByteInString(lwTexte1, 0, 0, lwPosDaten.tProdukt(liIndexWPosD2).tScheibe(liIndex).sKey.y)
                    CSaftmerk.tGlas(liIndexCSmerk(liIndexWPosD), liIndex).sKbez = Trim$(lwTexte1)
                    CSaftmerk.tGlas(liIndexCSmerk(liIndexWPosD), liIndex).eDicke = CType(ByteBuffer.ToDouble(lwPosDaten.tProdukt(liIndexWPosD2).tScheibe(liIndex).dDicke.y), Single)
                    If ByteBuffer.ToInt16(lwPosDaten.tProdukt(liIndexWPosD2).tScheibe(liIndex).bGedreht.y) = 1 Then
                        CSaftmerk.tGlas(liIndexCSmerk(liIndexWPosD), liIndex).bGedreht = True
                    Else
                        CSaftmerk.tGlas(liIndexCSmerk(liIndexWPosD), liIndex).bGedreht = False
                    End If
                Next liIndex
                For liIndex = 0 To 2
                    Call ALLG_ByteInString(lwTexte1, 0, 0, lwPosDaten.tProdukt(liIndexWPosD2).tSzr(liIndex).sKey.y)
                    CSaftmerk.tSzr(liIndexCSmerk(liIndexWPosD), liIndex).sGas = Trim$(lwTexte1)
                    CSaftmerk.tSzr(liIndexCSmerk(liIndexWPosD), liIndex).eDicke = CType(ByteBuffer.ToDouble(lwPosDaten.tProdukt(liIndexWPosD2).tSzr(liIndex).dDicke.y), Single)
                Next liIndex
            Next liIndexWPosD

            ' After all three slots are read, the collected errors are evaluated. In program 2,
            ' error 210 is raised as well, so the form can show it; this leaves the sub at this
            ' point.
            If lwbGlasprodukt_P2_Zeile_fehlt_flag = True Then
                ' error_flag weiterreichen
                Call erfz04.ALLG_FEHL_auswerten(0)
                If xiProgramm = 2 Then
                    ' wegen Anzeige in Maske
                    Err.Raise(210)
                End If
            End If

            ' Glazing bar data for two entries: take-profile and take-spacer-colour flags, text,
            ' colour name and system, colour and stock keys.
            For liSchrl = 0 To 1
                If ByteBuffer.ToInt16(lwPosDaten.tSprosse(liSchrl).bNehmeProfil.y) = 1 Then
                    CSaftmerk.tSpr(liSchrl).bNehmeProfil = True
                Else
                    CSaftmerk.tSpr(liSchrl).bNehmeProfil = False
                End If
                If ByteBuffer.ToInt16(lwPosDaten.tSprosse(liSchrl).bNehmeAbsthalterFarbe.y) = 1 Then
                    CSaftmerk.tSpr(liSchrl).bNehmeAbsthalterFarbe = True
                Else
                    CSaftmerk.tSpr(liSchrl).bNehmeAbsthalterFarbe = False
                End If
                Call ALLG_ByteInString(lwTexte1, 0, 0, lwPosDaten.tSprosse(liSchrl).sBem.y)
                CSaftmerk.tSpr(liSchrl).tSave.sBem = Trim$(lwTexte1)
                Call ALLG_ByteInString(lwTexte1, 0, 0, lwPosDaten.tSprosse(liSchrl).sFarbeBez.y)
                CSaftmerk.tSpr(liSchrl).tSave.sFarbeBez = Trim$(lwTexte1)
                ' Eindeutige Systemkennung
                Call ALLG_ByteInString(lwTexte1, 0, 0, lwPosDaten.tSprosse(liSchrl).sSystemKey.y)
                CSaftmerk.tSpr(liSchrl).tSave.sSystemKey = Trim$(lwTexte1)
                ' Eindeutige Farbekennung
                Call ALLG_ByteInString(lwTexte1, 0, 0, lwPosDaten.tSprosse(liSchrl).sSystemFarbeKey.y)
                CSaftmerk.tSpr(liSchrl).tSave.sSystemFarbeKey = Trim$(lwTexte1)
                ' Eindeutige Lagerkennung
                Call ALLG_ByteInString(lwTexte1, 0, 0, lwPosDaten.tSprosse(liSchrl).sSystemLageKey.y)
                CSaftmerk.tSpr(liSchrl).tSave.sSystemLageKey = Trim$(lwTexte1)
                ' Systemspezifische Farbekennung
                Call ALLG_ByteInString(lwTexte1, 0, 0, lwPosDaten.tSprosse(liSchrl).sSystemFarbeAussenKey.y)
                CSaftmerk.tSpr(liSchrl).sSystemFarbeAussenKey = Trim$(lwTexte1)
                Call ALLG_ByteInString(lwTexte1, 0, 0, lwPosDaten.tSprosse(liSchrl).sSystemFarbeInnenKey.y)
                CSaftmerk.tSpr(liSchrl).sSystemFarbeInnenKey = Trim$(lwTexte1)

                ' Stored colours are read only when the bar does not take the spacer colour. In
                ' that case iFarbKz and the RGB/RAL values are left unchanged.
                If CSaftmerk.tSpr(liSchrl).bNehmeAbsthalterFarbe = False Then
                    If ByteBuffer.ToInt16(lwPosDaten.tSprosse(liSchrl).bFarbeChanged.y) = 1 Then
                        ' Bit value 4 in tSave.iChanged marks a changed bar colour.
                        CSaftmerk.tSpr(liSchrl).tSave.iChanged = CSaftmerk.tSpr(liSchrl).tSave.iChanged Or &H4S
                    End If
                    For liSchrp = 0 To 1
                        For liSchrr = 0 To 2
                            CSaftmerk.tSpr(liSchrl).tSave.iRGB(liSchrp, liSchrr) = ByteBuffer.ToInt16(lwPosDaten.tSprosse(liSchrl).iRGB(liSchrp, liSchrr).y)
                        Next liSchrr
                        Call ALLG_ByteInString(lwTexte1, 0, 0, lwPosDaten.tSprosse(liSchrl).sRal(liSchrp).y)
                        CSaftmerk.tSpr(liSchrl).tSave.sRal(liSchrp) = Trim$(lwTexte1)
                    Next liSchrp
                    ' A negative first RGB component on side 1 means one colour for both sides.
                    ' Side 0's RGB and RAL are copied to side 1, and iFarbKz becomes 1; otherwise
                    ' iFarbKz is 2. For example, iRGB(1,0) = -1 makes both sides equal to side 0.
                    If CSaftmerk.tSpr(liSchrl).tSave.iRGB(1, 0) < 0 Then
                        CSaftmerk.tSpr(liSchrl).tSave.iFarbKz = 1
                        For liSchrr = 0 To 2
                            CSaftmerk.tSpr(liSchrl).tSave.iRGB(1, liSchrr) = CSaftmerk.tSpr(liSchrl).tSave.iRGB(0, liSchrr)
                        Next liSchrr
                        CSaftmerk.tSpr(liSchrl).tSave.sRal(1) = CSaftmerk.tSpr(liSchrl).tSave.sRal(0)
                    Else
                        CSaftmerk.tSpr(liSchrl).tSave.iFarbKz = 2
                    End If
                End If
            Next liSchrl

            ' Two special-glass texts are read. When the second is empty and the first is not, the
            ' first is copied into the second.
            For liSchrl = 0 To 1 ' Sonderglas
                Call ALLG_ByteInString(lwTexte1, 0, 0, lwPosDaten.sSonderglas(liSchrl).y)
                CSaftmerk.sGlasSF(liSchrl) = Trim$(lwTexte1)
            Next liSchrl
            ' Standartglas
            If CSaftmerk.sGlasSF(1).Equals(String.Empty) Then
                If CSaftmerk.sGlasSF(0) <> "" Then 'Umstellung EM2 -> string nutzen
                    CSaftmerk.sGlasSF(1) = CSaftmerk.sGlasSF(0)
                End If
            End If
        End If

        ' Preisliste
        Call ALLG_ByteInString(lwTexte1, 0, 0, lwPosDaten.sGlaspreisliste.y)
        ' Program 2 overwrites the price list only when the current value compares at or below
        ' seven spaces, so a blank value is filled and one starting with a letter is kept. Other
        ' programs overwrite it every time.
        If xiProgramm = 2 Then
            If CSaftmerk.glas <= Space(7) Then
                CSaftmerk.glas = lwTexte1
            End If
        Else
            CSaftmerk.glas = lwTexte1
        End If

        ' Glasprodukt ????? hier kein "ElseIf",
        ' weil das alte Produkt ueber die Glasliste einfliesst
        ' und das darf hier nicht verloren gehen ???????

        If gbGlasProdukt Then
            ' With glass products, an empty mapping list falls back to the price-list name read
            ' just above.
            If Trim$(CSaftmerk.sGlasMapping.Value) = "" Then
                CSaftmerk.sGlasMapping = CSaftmerk.glas
            End If

        Else

            ' Without glass products, record standard glass 1, 2, 3 goes to stdglas 1, 3, 2, and
            ' special glass 1, 2 goes to sSoglas 1, 3.
            For liSchrl = 1 To 3
                Call ALLG_ByteInString(lwTexte1, 0, 0, lwPosDaten.sStandardglas(liSchrl - 1).y)
                Select Case liSchrl
                    Case 1
                        CSaftmerk.stdglas(1) = Trim$(lwTexte1)
                    Case 2
                        CSaftmerk.stdglas(3) = Trim$(lwTexte1)
                    Case 3
                        CSaftmerk.stdglas(2) = Trim$(lwTexte1)
                End Select
            Next liSchrl
            For liSchrl = 1 To 2
                Call ALLG_ByteInString(lwTexte1, 0, 0, lwPosDaten.sSonderglas(liSchrl - 1).y)
                CSaftmerk.sSoglas(1 + (liSchrl - 1) * 2) = Trim$(lwTexte1)
            Next liSchrl
        End If

        ' The triple-glazing flag is decided before the fallbacks below copy slot 1, so it
        ' reflects only values actually present in slot 3.
        gtDaten67.bWechselGlasFlgFib = False 'wechselglas flg fib
        If CSaftmerk.stdglas(3) <> "" Or CSaftmerk.sSoglas(3) <> "" Then
            gtDaten67.bWechselGlasFlgFib = True 'dreifachverglasung
        End If

        ' falls kein Standglas vorhanden, verwende P1
        If CSaftmerk.stdglas(2).Equals(String.Empty) Then
            If gbGlasProdukt Then
                CSaftmerk.sGlasProduktLieferant(1) = CSaftmerk.sGlasProduktLieferant(0)
                CSaftmerk.bGlasNehmeDatenFlg(0) = True
            End If
            CSaftmerk.stdglas(2) = CSaftmerk.stdglas(1)
        End If
        ' falls kein Standglas vorhanden, verwende P1
        If CSaftmerk.stdglas(3).Equals(String.Empty) Then
            If gbGlasProdukt Then
                CSaftmerk.sGlasProduktLieferant(2) = CSaftmerk.sGlasProduktLieferant(0)
                CSaftmerk.bGlasNehmeDatenFlg(1) = True
            End If
            CSaftmerk.stdglas(3) = CSaftmerk.stdglas(1)
        End If
        ' falls kein Sonderglas vorhanden, verwende P1
        If CSaftmerk.sSoglas(3).Equals(String.Empty) Then
            CSaftmerk.sSoglas(3) = CSaftmerk.sSoglas(1)
        End If
        CSaftmerk.iRandVbNr = ByteBuffer.ToInt16(lwPosDaten.iRandVbNr.y)
        CSaftmerk.iRandVbFarbNr = ByteBuffer.ToInt16(lwPosDaten.iRandVbFarbNr.y)

        ' The stored references are 0-based and the kept bytes are 1-based, so a stored 0 becomes
        ' 1.
        CSaftmerk.yVermUmr = CType(1 + ByteBuffer.ToInt16(lwPosDaten.iBezugVermUmriss.y), Byte)
        CSaftmerk.yVermPfRie = CType(1 + ByteBuffer.ToInt16(lwPosDaten.iBezugVermPfRie.y), Byte)
        ' Four light allowances are read. Any nonzero value switches bLuftAusPosGrd on, and it is
        ' never switched off here.
        For liSchrl = 1 To 4  'Lichtzugabe empfangen
            CSaftmerk.lichtzu(liSchrl) = ByteBuffer.ToSingle(lwPosDaten.eLichtzugabe(liSchrl - 1).y)
            If CSaftmerk.lichtzu(liSchrl) <> 0 Then
                gtSchalter.bLuftAusPosGrd = True
            End If
        Next liSchrl
        Call ALLG_ByteInString(lwTexte1, 0, 0, lwPosDaten.sBeschlagsGruppe.y) 'Kettbezeichnung
        CSaftmerk.beschlag = lwTexte1
        Call ALLG_ByteInString(lwTexte1, 0, 0, lwPosDaten.sEntwsystem.y)
        ' Only leading blanks are removed. Type 1 looks up the drainage system description and
        ' type 0 the dowel system description.
        CSaftmerk.sDuebEntw(2) = LTrim(lwTexte1)

        CSaftmerk.sDuebEntwText(2) = erf258.MBRA_HoleBezEntwDuebelsystem(1, CSaftmerk.sDuebEntw(2).Value, False)
        Call ALLG_ByteInString(lwTexte1, 0, 0, lwPosDaten.sDuebelsystem.y)
        CSaftmerk.sDuebEntw(1) = LTrim(lwTexte1)
        CSaftmerk.sDuebEntwText(1) = erf258.MBRA_HoleBezEntwDuebelsystem(0, CSaftmerk.sDuebEntw(1).Value, False)

        ' The glass-sourcing bits, price-finding mode, price-table access and doubling access are
        ' set only in the order program.
        If xiProgramm = 1 Then ' Auftrag
            ' Value 1 sets bit 1 in merkmal10, 2 sets bit 64 in merkmal, and 3 sets both. Other
            ' values set nothing, and no bit is cleared here.
            Select Case ByteBuffer.ToInt16(lwPosDaten.iGlasbezughandel.y)
                Case 1 ' Glasbezug: Handel ?
                    Call erfz25.ALLG_SetzeBit(CSaftmerk.merkmal10, 1, 1)
                Case 2 ' Glasbezug: Eigen-Scheibenfertigung ?
                    Call erfz25.ALLG_SetzeBit(CSaftmerk.merkmal, 64, 1)
                Case 3 ' Eigen-Scheiben + Produkte (Handel)
                    Call erfz25.ALLG_SetzeBit(CSaftmerk.merkmal10, 1, 1)
                    Call erfz25.ALLG_SetzeBit(CSaftmerk.merkmal, 64, 1)
            End Select

            liVwPrf = ByteBuffer.ToInt16(lwPosDaten.iModusPreisfindung.y)   '  Ausfuehrung wurde anders bewertet
            'Modus
            CSaftmerk.yBerPrf = 0
            Select Case liVwPrf
                Case 0 'nur aktuelles Preisbuch
                    CSaftmerk.yBerPrf = CSaftmerk.yBerPrf Or 1
                Case 1 'nur historische Preisbücher
                    CSaftmerk.yBerPrf = CSaftmerk.yBerPrf Or 2
                Case 2 'aktuelles und historisches Preisbuch
                    CSaftmerk.yBerPrf = CSaftmerk.yBerPrf Or 1
                    CSaftmerk.yBerPrf = CSaftmerk.yBerPrf Or 2
            End Select
            giModusFensterMass = ByteBuffer.ToInt16(lwPosDaten.iPreistabellenzugriff.y)

            If ByteBuffer.ToInt16(lwPosDaten.iPrfZugriffMitAufd.y) = 1 Then
                gtSonder.bZugriffInklAufdopplung = True
            Else
                gtSonder.bZugriffInklAufdopplung = False
            End If
        End If ' Auftrag

        ' Abkn. Abmessungen
        If ByteBuffer.ToInt16(lwPosDaten.iB10B13Lichtmass.y) = 1 Then
            Call erfz25.ALLG_SetzeBit(CSaftmerk.merkmal7, 128, 1)
        End If
        ' Eighteen delivery types, indices 0 to 17, are copied one to one.
        For li = 0 To 17
            CSaftmerk.iLieferArt(li) = ByteBuffer.ToInt16(lwPosDaten.iLieferArt(li).y)
        Next li
        If ByteBuffer.ToInt16(lwPosDaten.iOliveInSkizze.y) = 1 Then
            Call erfz25.ALLG_SetzeBit(CSaftmerk.merkmal6, 4, 1)
        End If

        If ByteBuffer.ToInt16(lwPosDaten.iUwWertAusEingabeMass.y) = 1 Then
            Call erfz25.ALLG_SetzeBit(CSaftmerk.merkmal5, 64, 1)
        End If
        ' Exakte Längen bei Typ-6 Sprossen, nur wenn Glasprodukte genutzt werden.
        If xiProgramm = 1 Then
            If ByteBuffer.ToInt16(lwPosDaten.iExakteLaengeGlassprosse.y) = 1 AndAlso gbGlasProdukt Then
                gbExakteTyp6Sprossen = True
            Else
                gbExakteTyp6Sprossen = False
            End If
        End If

        If ByteBuffer.ToInt16(lwPosDaten.iLuftVermassung.y) = 1 Then
            Call erfz25.ALLG_SetzeBit(CSaftmerk.merkmal11, 32, 1)
        End If
        ' Wood and wood-aluminium data: profile group, frame and sash systems, comparison tables,
        ' outer profiles, variants, grooves, paints, aluminium parts and covers.
        If CSaftmerk.material.IsWoodOrWoodAluminum Then 'Holz holen ======================
            Call ALLG_ByteInString(lwTexte1, 0, 0, lwPosDaten.sHolzProfGruppe.y)
            CSaftmerk.sProfGrpH = Trim$(lwTexte1)
            Call ALLG_ByteInString(lwTexte1, 0, 0, lwPosDaten.sHolzRahmensystem.y) 'Kettbezeichnung
            CSaftmerk.bldholz = Trim$(lwTexte1)
            Call ALLG_ByteInString(lwTexte1, 0, 0, lwPosDaten.sHolzFluegelsystem.y) 'Kettbezeichnung
            CSaftmerk.flgholz(1) = Trim$(lwTexte1)
            Call ALLG_ByteInString(lwTexte1, 0, 0, lwPosDaten.sHolzFluegelsystemFib.y) 'Kettbezeichnung
            CSaftmerk.flgholz(2) = Trim$(lwTexte1)
            Call ALLG_ByteInString(lwTexte1, 0, 0, lwPosDaten.sHolzVgTab.y)
            CSaftmerk.vgltab(1) = lwTexte1
            Call ALLG_ByteInString(lwTexte1, 0, 0, lwPosDaten.sHolzVgTabFib.y)
            CSaftmerk.vgltab(2) = lwTexte1
            For liNutFalzAusrichtung = 1 To 4
                Call ALLG_ByteInString(lwTexte1, 0, 0, lwPosDaten.sAussenprofil(liNutFalzAusrichtung - 1).y)
                CSaftmerk.aprofil(liNutFalzAusrichtung) = Trim$(lwTexte1)
            Next liNutFalzAusrichtung

            For liNutFalzAusrichtung = 1 To 3
                Call ALLG_ByteInString(lwTexte1, 1, 11, lwPosDaten.sHolzVariante(liNutFalzAusrichtung - 1).y)
                gtVarAllg.sVarNr(liNutFalzAusrichtung) = Trim$(lwTexte1)
            Next liNutFalzAusrichtung
            If gtSonder.bNutFalzAktiv Then ' Nut-/Falzdaten einlesen
                ' liIndexCSmerk is reused from the glass mapping. Record directions 1, 2, 3, 4 go
                ' to gtVarAllg slots 2, 4, 1, 3.
                liIndexCSmerk(1) = 2 : liIndexCSmerk(2) = 4 : liIndexCSmerk(3) = 1 : liIndexCSmerk(4) = 3 ' Nut-/Falznummer: 1 = unten 2 = rechts 3 = links 4 = oben
                For liNutFalzAusrichtung = 1 To 4
                    liVwId = liIndexCSmerk(liNutFalzAusrichtung)
                    gtVarAllg.iAnzNF(liVwId) = 0
                    Call ALLG_ByteInString(lwTexte1, 1, 11, lwPosDaten.sNutFalz(liNutFalzAusrichtung - 1).y)
                    psNutFalz(liNutFalzAusrichtung) = Trim$(lwTexte1)
                    ' Single grooves are read only when no named groove variant is given. Up to
                    ' four entries are scanned, and those with a first measure of 0 or less are
                    ' skipped, so the kept ones are packed. For example, measures 5, 0, 3, 0 give
                    ' iAnzNF = 2, filled from entries 1 and 3.
                    If psNutFalz(liNutFalzAusrichtung) = "" Then 'Nuten einlesen
                        liSchrl = 1
                        Do
                            lrZahl = ByteBuffer.ToSingle(lwPosDaten.eNutFalzMass1(liNutFalzAusrichtung - 1, liSchrl - 1).y)
                            If lrZahl > 0 Then
                                gtVarAllg.iAnzNF(liVwId) = gtVarAllg.iAnzNF(liVwId) + 1

                                ' Position and type are stored 0-based and kept 1-based.
                                gtVarAllg.tNF(liVwId, gtVarAllg.iAnzNF(liVwId)).yLage = CType(1 + ByteBuffer.ToInt16(lwPosDaten.iNutFalzLage(liNutFalzAusrichtung - 1, liSchrl - 1).y), Byte)

                                gtVarAllg.tNF(liVwId, gtVarAllg.iAnzNF(liVwId)).yArt = CType(1 + ByteBuffer.ToInt16(lwPosDaten.iNutFalzArt(liNutFalzAusrichtung - 1, liSchrl - 1).y), Byte)

                                gtVarAllg.tNF(liVwId, gtVarAllg.iAnzNF(liVwId)).eMass(1) = lrZahl

                                gtVarAllg.tNF(liVwId, gtVarAllg.iAnzNF(liVwId)).eMass(2) = ByteBuffer.ToSingle(lwPosDaten.eNutFalzMass2(liNutFalzAusrichtung - 1, liSchrl - 1).y)

                                gtVarAllg.tNF(liVwId, gtVarAllg.iAnzNF(liVwId)).eMass(3) = ByteBuffer.ToSingle(lwPosDaten.eNutFalzMass3(liNutFalzAusrichtung - 1, liSchrl - 1).y)
                                Call ALLG_ByteInString(True, False, lwTexte1, 0, 0, lwPosDaten.sNutFalzBem(liNutFalzAusrichtung - 1, liSchrl - 1).y)
                                gtVarAllg.tNF(liVwId, gtVarAllg.iAnzNF(liVwId)).sText = Trim$(lwTexte1)
                            End If

                            liSchrl = liSchrl + 1
                        Loop Until liSchrl > 4
                    End If

                Next liNutFalzAusrichtung
            End If
            For liNutFalzAusrichtung = 1 To 2
                Call ALLG_ByteInString(lwTexte1, 0, 0, lwPosDaten.sHolzEvSystem(liNutFalzAusrichtung - 1).y)
                CSaftmerk.evsholz(liNutFalzAusrichtung) = Trim$(lwTexte1)
            Next liNutFalzAusrichtung
            Call ALLG_ByteInString(lwTexte1, 0, 0, lwPosDaten.sMaterialpreisliste.y)
            ' Same rule as the glass price list, with a limit of eight spaces: program 2 keeps a
            ' non-blank material price list.
            If xiProgramm = 2 Then
                If CSaftmerk.matpreis <= Space(8) Then
                    CSaftmerk.matpreis = lwTexte1
                End If
            Else
                CSaftmerk.matpreis = lwTexte1
            End If
            ' The material price list is compared first. Stamm data is then initialized, and only
            ' after that are the wood types looked up.
            AUFT_VergleicheMatPrXH0()
            Call erfz09.VariableninitStammGrunddaten(pbHolzInitialisieren)
            Call ALLG_ByteInString(lwTexte1, 0, 0, lwPosDaten.sHolzart.y)
            CSaftmerk.iHolzArt(0) = STMP_Holzart(Trim$(lwTexte1), False)
            ' The loop runs downward, so detail 24 is already resolved when index 7 comes up. If
            ' iHolzArt(24) is then 0, detail 7 is looked up with True and written to 7 and to 24
            ' through 27. Otherwise index 7 keeps its previous value.
            For liNutFalzAusrichtung = 27 To 1 Step -1
                Call ALLG_ByteInString(lwTexte1, 0, 0, lwPosDaten.sHolzartDetail(liNutFalzAusrichtung - 1).y)
                If liNutFalzAusrichtung = 7 Then
                    If CSaftmerk.iHolzArt(24) = 0 Then
                        CSaftmerk.iHolzArt(liNutFalzAusrichtung) = STMP_Holzart(Trim$(lwTexte1), True)
                        For liSchrl = 24 To 27
                            CSaftmerk.iHolzArt(liSchrl) = CSaftmerk.iHolzArt(liNutFalzAusrichtung)
                        Next liSchrl
                    End If
                Else
                    CSaftmerk.iHolzArt(liNutFalzAusrichtung) = STMP_Holzart(Trim$(lwTexte1), False)
                End If
            Next liNutFalzAusrichtung
            Call ALLG_ByteInString(lwTexte1, 0, 0, lwPosDaten.sKantelAufbau.y)
            CSaftmerk.sKantelAufbau(0) = Trim$(lwTexte1)
            For liNutFalzAusrichtung = 1 To 27
                Call ALLG_ByteInString(lwTexte1, 0, 0, lwPosDaten.sKantelAufbauDetail(liNutFalzAusrichtung - 1).y)
                CSaftmerk.sKantelAufbau(liNutFalzAusrichtung) = Trim$(lwTexte1)
            Next liNutFalzAusrichtung
            ' An empty fifth paint code makes slot 5 take slot 3's complete paint data. This is
            ' done before the slot loop below, so slot 5 is evaluated from the copied values.
            Call ALLG_ByteInString(lwTexte1, 0, 0, lwPosDaten.sAnstrich(4).y)
            If (Trim$(lwTexte1) = "") Then
                lwPosDaten.sAnstrich(4) = lwPosDaten.sAnstrich(2).Clone()
                lwPosDaten.sAnstrichText(4) = lwPosDaten.sAnstrichText(2).Clone()
                lwPosDaten.sAnstrichTextI(4) = lwPosDaten.sAnstrichTextI(2).Clone()
                lwPosDaten.sAnstrichTextA(4) = lwPosDaten.sAnstrichTextA(2).Clone()
                lwPosDaten.sPaletteI(4) = lwPosDaten.sPaletteI(2).Clone()
                lwPosDaten.sPaletteA(4) = lwPosDaten.sPaletteA(2).Clone()
                lwPosDaten.sHolzRaltonI(4) = lwPosDaten.sHolzRaltonI(2).Clone()
                lwPosDaten.sHolzRaltonA(4) = lwPosDaten.sHolzRaltonA(2).Clone()
                lwPosDaten.iHolzMawiHand(4) = lwPosDaten.iHolzMawiHand(2).Clone()
                For liSchrl = 1 To 8
                    lwPosDaten.sDetailPalette(4, liSchrl - 1) = lwPosDaten.sDetailPalette(2, liSchrl - 1).Clone()
                    lwPosDaten.iDetailBereich(4, liSchrl - 1) = lwPosDaten.iDetailBereich(2, liSchrl - 1).Clone()
                    lwPosDaten.iDetailLage(4, liSchrl - 1) = lwPosDaten.iDetailLage(2, liSchrl - 1).Clone()
                    lwPosDaten.iDetailMawiHand(4, liSchrl - 1) = lwPosDaten.iDetailMawiHand(2, liSchrl - 1).Clone()
                    lwPosDaten.sDetailRalton(4, liSchrl - 1) = lwPosDaten.sDetailRalton(2, liSchrl - 1).Clone()
                    lwPosDaten.sDetailAnstrich(4, liSchrl - 1) = lwPosDaten.sDetailAnstrich(2, liSchrl - 1).Clone()
                Next liSchrl
            End If
            For li = 1 To 5
                Call ALLG_ByteInString(lwTexte1, 0, 0, lwPosDaten.sAnstrich(li - 1).y)
                CSaftmerk.iAnstrich(li) = STMP_Anstrich(Trim$(lwTexte1))
                Call ALLG_ByteInString(lwTexte1, 0, 0, lwPosDaten.sAnstrichText(li - 1).y)
                CSaftmerk.sAnstrich(li, 3) = Trim$(lwTexte1)
                Call ALLG_ByteInString(lwTexte1, 0, 0, lwPosDaten.sAnstrichTextI(li - 1).y)
                CSaftmerk.sAnstrich(li, 1) = Trim$(lwTexte1)
                Call ALLG_ByteInString(lwTexte1, 0, 0, lwPosDaten.sAnstrichTextA(li - 1).y)
                CSaftmerk.sAnstrich(li, 2) = Trim$(lwTexte1)
                ' For wood, the inner palette and RAL go to index 1 and the outer ones to index 0.
                Call ALLG_ByteInString(True, False, lwTexte1, 0, 0, lwPosDaten.sPaletteI(li - 1).y)
                CSaftmerk.iAnstrichPalette(li, 1) = STMP_Palette(Trim$(lwTexte1))
                Call ALLG_ByteInString(True, False, lwTexte1, 0, 0, lwPosDaten.sPaletteA(li - 1).y)
                CSaftmerk.iAnstrichPalette(li, 0) = STMP_Palette(Trim$(lwTexte1))
                Call ALLG_ByteInString(True, False, lwTexte1, 0, 0, lwPosDaten.sHolzRaltonI(li - 1).y)
                CSaftmerk.sRalTonH(li, 1) = Trim$(lwTexte1)
                Call ALLG_ByteInString(True, False, lwTexte1, 0, 0, lwPosDaten.sHolzRaltonA(li - 1).y)
                CSaftmerk.sRalTonH(li, 0) = Trim$(lwTexte1)
                CSaftmerk.iMawiHandH(li - 1) = ALLG_ByteInInteger(1, lwPosDaten.iHolzMawiHand(li - 1).y)

                ' The detail entries are evaluated the same way as in the direct-call branch
                ' above, with the same error codes.
                CSaftmerk.iAnstrichDptr(li) = SSMz.iDetailAkt + 1
                For liSchrl = 1 To 8
                    Call ALLG_ByteInString(True, False, lwBrush, 0, 0, lwPosDaten.sDetailPalette(li - 1, liSchrl - 1).y)
                    lwBrush = Trim$(lwBrush)
                    If lwBrush <> String.Empty Then
                        liBrush = STMP_Palette(lwBrush)
                        liDBe = ALLG_ByteInInteger(1, lwPosDaten.iDetailBereich(li - 1, liSchrl - 1).y)
                        liDLa = ALLG_ByteInInteger(1, lwPosDaten.iDetailLage(li - 1, liSchrl - 1).y)
                        liDMH = ALLG_ByteInInteger(1, lwPosDaten.iDetailMawiHand(li - 1, liSchrl - 1).y)
                        Call ALLG_ByteInString(True, False, lwDRal, 0, 0, lwPosDaten.sDetailRalton(li - 1, liSchrl - 1).y)
                        Call ALLG_ByteInString(True, False, lwTexte1, 0, 0, lwPosDaten.sDetailAnstrich(li - 1, liSchrl - 1).y)
                        lwTexte1 = Trim$(lwTexte1)
                        If lwTexte1 <> String.Empty Then
                            liGTc = STMP_Anstrich(lwTexte1)
                            If liGTc > 0 Then
                                Call STMP_DetailAktAufnehmen(li, liDBe, liDLa, liBrush, liDMH, lwDRal)
                                SSMdetailAkt(SSMz.iDetailAkt).eFarbMenge = SSManstrich(liGTc).eFarbMenge(0)
                                SSMdetailAkt(SSMz.iDetailAkt).bMitArtikel = SSManstrich(liGTc).bMitArtikel(0)
                                SSMdetailAkt(SSMz.iDetailAkt).iAnstrGrp = SSManstrich(liGTc).iAnstrGrp
                                SSMdetailAkt(SSMz.iDetailAkt).iPrGrp = SSManstrich(liGTc).iPrGrp
                                SSMdetailAkt(SSMz.iDetailAkt).iPrGrpPrf = SSManstrich(liGTc).iPrGrpPrf
                            End If
                        Else
                            liDEx = STMP_DetailVorhanden(li, liDBe, liDLa)
                            If liDEx > 0 Then
                                Call STMP_DetailAktAufnehmen(li, liDBe, liDLa, liBrush, liDMH, lwDRal)
                                SSMdetailAkt(SSMz.iDetailAkt).eFarbMenge = SSMdetail(liDEx).eFarbMenge
                                SSMdetailAkt(SSMz.iDetailAkt).bMitArtikel = SSMdetail(liDEx).bMitArtikel
                                SSMdetailAkt(SSMz.iDetailAkt).iAnstrGrp = SSMdetail(liDEx).iAnstrGrp
                                SSMdetailAkt(SSMz.iDetailAkt).iPrGrp = SSMdetail(liDEx).iPrGrp
                                SSMdetailAkt(SSMz.iDetailAkt).iPrGrpPrf = SSMdetail(liDEx).iPrGrpPrf
                            Else
                                Call Erfz28.ALLG_FEHL_aufnehmen(2, 4102, 35, SSManstrich(CSaftmerk.iAnstrich(li)).sKbez + "/" + gsDetailBereich(liDBe) + " " + gsDetailLage(liDLa), 104, False)
                                If xiProgramm = 1 And xbLesenPos Then
                                    Call Erfz28.ALLG_FEHL_aufnehmen(4, 8010, 35, SSManstrich(CSaftmerk.iAnstrich(li)).sKbez + "/" + gsDetailBereich(liDBe) + " " + gsDetailLage(liDLa), 104, False)
                                End If
                            End If
                        End If
                    End If
                Next liSchrl
                If CSaftmerk.iAnstrichDanz(li) = 0 Then
                    CSaftmerk.iAnstrichDptr(li) = 0
                End If
            Next li
            ' Ten aluminium parts are read. The number is parsed with Val, so non-numeric text
            ' gives 0, and is passed to STDH_FarbtextAlu.
            For liNutFalzAusrichtung = 1 To 10 '                       Aluminium
                Call ALLG_ByteInString(lwTexte1, 0, 0, lwPosDaten.sAusfAlu(liNutFalzAusrichtung - 1).y)
                liBehauptung = CShort(Text.StringTools.Val(lwTexte1))
                CSaftmerk.iAlu(liNutFalzAusrichtung) = STDH_FarbtextAlu(liBehauptung)
                Call ALLG_ByteInString(lwTexte1, 0, 0, lwPosDaten.sAusfAluText(liNutFalzAusrichtung - 1).y)
                CSaftmerk.sAluText(liNutFalzAusrichtung) = Trim$(lwTexte1)
            Next liNutFalzAusrichtung
            Call ALLG_ByteInString(lwTexte1, 0, 0, lwPosDaten.sAusfDicht.y)
            ' The Val results are converted with CShort, which throws when a parsed value lies
            ' outside the Short range.
            CSaftmerk.iDicht = CShort(Text.StringTools.Val(lwTexte1))
            Call ALLG_ByteInString(lwTexte1, 0, 0, lwPosDaten.sAusfDichtText.y)
            CSaftmerk.sDicht = Trim$(lwTexte1)
            Call ALLG_ByteInString(lwTexte1, 0, 0, lwPosDaten.sVersieg.y)
            CSaftmerk.iVersieg = CShort(Text.StringTools.Val(lwTexte1))
            For liNutFalzAusrichtung = 1 To 3
                Call ALLG_ByteInString(lwTexte1, 0, 0, lwPosDaten.sVersiegText(liNutFalzAusrichtung - 1).y)
                CSaftmerk.sVersieg(liNutFalzAusrichtung) = Trim$(lwTexte1)
            Next liNutFalzAusrichtung

            For liNutFalzAusrichtung = 1 To 2
                ' Both colour-number indices 1 and 2 of a bar variant receive the same stored
                ' value.
                Call ALLG_ByteInString(lwTexte1, 0, 0, lwPosDaten.sHolzSprVar(liNutFalzAusrichtung - 1).y)
                CSaftmerk.iSprVar(liNutFalzAusrichtung) = CShort(Text.StringTools.Val(lwTexte1))
                CSaftmerk.iWienerNr(liNutFalzAusrichtung) = ByteBuffer.ToInt16(lwPosDaten.iHolzWienerNr(liNutFalzAusrichtung - 1).y)
                For liSchrl = 1 To 2
                    CSaftmerk.iWienerFarbNr(liSchrl, liNutFalzAusrichtung) = ByteBuffer.ToInt16(lwPosDaten.iHolzWienerFarbNr(liNutFalzAusrichtung - 1).y)
                Next liSchrl
            Next liNutFalzAusrichtung
            ' 0 gives inner dimensioning "I" and 1 gives outer "A"; other values keep the old
            ' letter. Wood-aluminium copies the letter to the plastic-side field.
            Select Case ByteBuffer.ToInt16(lwPosDaten.iHolzVermAufd.y)
                Case 0 'innenvermassung
                    CSaftmerk.steuaufdH = "I"c
                Case 1 'aussenvermassung
                    CSaftmerk.steuaufdH = "A"c
            End Select
            If CSaftmerk.material.IsWoodAluminum Then
                CSaftmerk.steuaufdK = CSaftmerk.steuaufdH
            End If
            ' Each rain rail is stored by name and resolved to a table pointer for its position 1
            ' to 3.
            For liNutFalzAusrichtung = 1 To 3
                Call ALLG_ByteInString(lwTexte1, 0, 0, lwPosDaten.sRegenschiene(liNutFalzAusrichtung - 1).y)
                CSaftmerk.sRschiene(liNutFalzAusrichtung) = Trim$(lwTexte1)
                CSaftmerk.iPtrRS(liNutFalzAusrichtung) = STDH_Regenschiene(CSaftmerk.sRschiene(liNutFalzAusrichtung), liNutFalzAusrichtung)
            Next liNutFalzAusrichtung
            For liNutFalzAusrichtung = 1 To 3
                For liSchrl = 1 To 2
                    Call ALLG_ByteInString(lwTexte1, 0, 0, lwPosDaten.sKlinkschiene(liNutFalzAusrichtung - 1, liSchrl - 1).y)
                    CSaftmerk.sKlinksch(liNutFalzAusrichtung, liSchrl) = Trim$(lwTexte1)
                Next liSchrl
            Next liNutFalzAusrichtung
            ' Clamp rail measures are taken from the record only in program 2.
            If xiProgramm = 2 Then

                For liSchrl = 1 To 2
                    For liNutFalzAusrichtung = 1 To 2
                        CSaftmerk.klinkmass(liSchrl, liNutFalzAusrichtung) = ByteBuffer.ToSingle(lwPosDaten.eKlinkMass(liSchrl - 1, liNutFalzAusrichtung - 1).y)
                    Next liNutFalzAusrichtung
                Next liSchrl

            End If
            ' Record covers 1, 2, 3 go to CSaftmerk indices 1, 2, 0.
            For liNutFalzAusrichtung = 1 To 3
                If liNutFalzAusrichtung = 3 Then
                    liSchrl = 0
                Else
                    liSchrl = liNutFalzAusrichtung
                End If
                CSaftmerk.iAbdeckKenn(liSchrl) = ByteBuffer.ToInt16(lwPosDaten.iAbdeckKennung(liNutFalzAusrichtung - 1).y)
                ' Code 219 selects "5" for the profile lookup. Any other code selects "1" and is
                ' itself replaced by 217.
                If CSaftmerk.iAbdeckKenn(liSchrl) = 219 Then
                    lwAuswChar = "5"
                Else
                    lwAuswChar = "1"
                    CSaftmerk.iAbdeckKenn(liSchrl) = 217
                End If
                Call ALLG_ByteInString(lwTexte1, 0, 0, lwPosDaten.sAbdeckProf(liNutFalzAusrichtung - 1).y)
                CSaftmerk.iPtrAbdeck(liSchrl) = STDH_zusatzprofil(lwAuswChar, lwTexte1, 0)
                ' The deduction's sign is inverted into a formula suffix: 2.5 gives "-2.5", -1.5
                ' gives "+1.5", 0 gives nothing. CStr follows the current culture, so the decimal
                ' separator may be a comma.
                lrZahl = ByteBuffer.ToSingle(lwPosDaten.eAbzAbdeck(liNutFalzAusrichtung - 1).y)
                Select Case lrZahl
                    Case Is > 0
                        lwTexte1 = "-" & CStr(lrZahl)
                    Case 0
                        lwTexte1 = String.Empty
                    Case Is < 0
                        lwTexte1 = "+" & CStr(Math.Abs(lrZahl))
                End Select

                ' Formula 0 gives "FAP1" plus the suffix and 1 gives "FAP2" plus the suffix. Other
                ' values keep the previous formula.
                Select Case ByteBuffer.ToInt16(lwPosDaten.iAbdeckFormel(liNutFalzAusrichtung - 1).y)
                    Case 0 'FAP1
                        CSaftmerk.sAbdeckFormel(liSchrl) = "FAP1" + lwTexte1
                    Case 1 ' FAP2
                        CSaftmerk.sAbdeckFormel(liSchrl) = "FAP2" + lwTexte1
                End Select
            Next liNutFalzAusrichtung
            If ByteBuffer.ToInt16(lwPosDaten.iHolzFSsystem.y) = 1 Then
                Call erfz25.ALLG_SetzeBit(CSaftmerk.merkmal, 16, 1)
            End If

            ' Only the first character of the number's text is kept; for example, 12 becomes "1"
            ' and -1 becomes "-".
            gtDaten67.sHolzCbmBezug = CChar(CStr(ByteBuffer.ToInt16(lwPosDaten.iCbmKalk.y)))
            gtDaten67.bKantelKalkulation = ALLG_ByteInInteger(1, lwPosDaten.iKantelKalk.y) = 1
            CSaftmerk.bAbdeckSpr45 = ALLG_ByteInInteger(1, lwPosDaten.iAbdeckSpr45.y) = 1
            gbKopplungUanHanpassen = ALLG_ByteInInteger(1, lwPosDaten.iKopplungHolzaluWieHolz.y) = 1
            'iSprosKombiArt:
            Select Case ByteBuffer.ToInt16(lwPosDaten.iHolzSprKombi.y)
                Case 1
                    liNutFalzAusrichtung = 32
                Case 2
                    liNutFalzAusrichtung = 128
                Case Else
                    liNutFalzAusrichtung = 0
            End Select
            Call erfz25.ALLG_SetzeBit(CSaftmerk.merkmal, liNutFalzAusrichtung, 1)
        End If 'end holz =================================================================
        ' Plastic, aluminium and AluPlus: chip flag, comparison tables and comparison variant. For
        ' these materials the comparison tables replace any set by the wood branch.
        If CSaftmerk.material.IsAluminumOrPlasticsOrAluPlus Then 'Kunststoff holen =======================
            CSaftmerk.iIPSChip = ByteBuffer.ToInt16(lwPosDaten.iIPSChip.y)

            Call ALLG_ByteInString(lwTexte1, 0, 0, lwPosDaten.sKunstVgTab.y)
            CSaftmerk.vgltab(1) = lwTexte1
            Call ALLG_ByteInString(lwTexte1, 0, 0, lwPosDaten.sKunstVgTabFib.y)
            CSaftmerk.vgltab(2) = lwTexte1
            ' vglliste FIB
            Call ALLG_ByteInString(lwTexte1, 0, 0, lwPosDaten.sKunstVglVar.y)
            CSaftmerk.sVglVar = Trim$(lwTexte1)
        End If 'end kunststoff ============================================================
        ' Shared block for plastic, aluminium, wood-aluminium and AluPlus, covering profile group,
        ' series, systems and reinforcement.
        If CSaftmerk.material.IsAluminumOrPlasticsOrWoodAluminiumOrAluPlus Then
            ' Profilgruppe als ASV-Variante rausnehmen
            Call ALLG_ByteInString(lwTexte1, 0, 0, lwPosDaten.sKunstProfGruppe.y)
            CSaftmerk.sProfGrpK = Trim$(lwTexte1)
            Call ALLG_ByteInString(lwTexte1, 0, 0, lwPosDaten.sKunstSerie.y)
            CSaftmerk.sSerie = Trim$(lwTexte1)
            Call ALLG_ByteInString(lwTexte1, 0, 0, lwPosDaten.sKunstRahmensystem.y) 'Kettbezeichnung
            CSaftmerk.bldkunst = Trim$(lwTexte1)
            Call ALLG_ByteInString(lwTexte1, 0, 0, lwPosDaten.sKunstFluegelsystem.y) 'Kettbezeichnung
            CSaftmerk.flgkunst(1) = Trim$(lwTexte1)
            Call ALLG_ByteInString(lwTexte1, 0, 0, lwPosDaten.sKunstFluegelsystemFib.y) 'Kettbezeichnung 'NP-A-FIB
            CSaftmerk.flgkunst(2) = Trim$(lwTexte1)
            'Kunstverstärkungsvariante statt TPM: lesen
            Call ALLG_ByteInString(lwTexte1, 0, 0, lwPosDaten.sKunstVerstVar.y)
            CSaftmerk.sVstVar = Trim$(lwTexte1)
            ' The reinforcement variant is also kept as its base-data value next to the category
            ' from the record.
            CSaftmerk.sVstVarGrd = CSaftmerk.sVstVar
            CSaftmerk.iVstKatGrd = ByteBuffer.ToInt16(lwPosDaten.iVerstKategorie.y)

            Call ALLG_ByteInString(lwTexte1, 0, 0, lwPosDaten.sDichtSys.y) 'Kettbezeichnung
            CSaftmerk.sDichtSys = Trim$(lwTexte1)

            For liNutFalzAusrichtung = 1 To 2
                Call ALLG_ByteInString(lwTexte1, 0, 0, lwPosDaten.sKunstEvSystem(liNutFalzAusrichtung - 1).y)
                CSaftmerk.evskunst(liNutFalzAusrichtung) = Trim$(lwTexte1)
            Next liNutFalzAusrichtung

            For liNutFalzAusrichtung = 1 To 9
                Call ALLG_ByteInString(lwTexte1, 0, 0, lwPosDaten.sAusf(liNutFalzAusrichtung - 1).y)
                CSaftmerk.iAusf(liNutFalzAusrichtung) = CShort(Text.StringTools.Val(lwTexte1))
                Call ALLG_ByteInString(lwTexte1, 0, 0, lwPosDaten.sAusfText(liNutFalzAusrichtung - 1).y)
                CSaftmerk.sAusf(liNutFalzAusrichtung, 3) = Trim$(lwTexte1)
            Next liNutFalzAusrichtung
            For liNutFalzAusrichtung = 1 To 4
                Call ALLG_ByteInString(lwTexte1, 0, 0, lwPosDaten.sAusfTextI(liNutFalzAusrichtung - 1).y)
                CSaftmerk.sAusf(liNutFalzAusrichtung, 1) = Trim$(lwTexte1)
                Call ALLG_ByteInString(lwTexte1, 0, 0, lwPosDaten.sAusfTextA(liNutFalzAusrichtung - 1).y)
                CSaftmerk.sAusf(liNutFalzAusrichtung, 2) = Trim$(lwTexte1)
            Next liNutFalzAusrichtung
            For liNutFalzAusrichtung = 1 To 4
                Call ALLG_ByteInString(True, False, lwTexte1, 0, 0, lwPosDaten.sRaltonInnen(liNutFalzAusrichtung - 1).y)
                CSaftmerk.sRalTonK(liNutFalzAusrichtung, 1) = Trim$(lwTexte1)
                Call ALLG_ByteInString(True, False, lwTexte1, 0, 0, lwPosDaten.sRaltonAussen(liNutFalzAusrichtung - 1).y)
                CSaftmerk.sRalTonK(liNutFalzAusrichtung, 0) = Trim$(lwTexte1)
            Next liNutFalzAusrichtung
            ' Four stock/hand values are read with 0-based indices on both sides.
            For liNutFalzAusrichtung = 0 To 3
                CSaftmerk.iAusfMawiHand(liNutFalzAusrichtung) = ByteBuffer.ToInt16(lwPosDaten.iAusfMawiHand(liNutFalzAusrichtung).y)
            Next liNutFalzAusrichtung
            For liNutFalzAusrichtung = 0 To 2
                ' For plastic palettes the inner value goes to index 0 and the outer to index 1,
                ' the reverse of the wood palette order above.
                Call ALLG_ByteInString(True, False, lwTexte1, 0, 0, lwPosDaten.sKunstPaletteI(liNutFalzAusrichtung).y)
                CSaftmerk.sAusfPalette(liNutFalzAusrichtung, 0) = Trim$(lwTexte1)
                Call ALLG_ByteInString(True, False, lwTexte1, 0, 0, lwPosDaten.sKunstPaletteA(liNutFalzAusrichtung).y)
                CSaftmerk.sAusfPalette(liNutFalzAusrichtung, 1) = Trim$(lwTexte1)
                CSaftmerk.iAusfPaletteHand(liNutFalzAusrichtung, 0) = ByteBuffer.ToInt16(lwPosDaten.iKunstPaletteHandI(liNutFalzAusrichtung).y)
                CSaftmerk.iAusfPaletteHand(liNutFalzAusrichtung, 1) = ByteBuffer.ToInt16(lwPosDaten.iKunstPaletteHandA(liNutFalzAusrichtung).y)
            Next liNutFalzAusrichtung
            For liNutFalzAusrichtung = 1 To 3
                For li = 1 To 2
                    Call ALLG_ByteInString(True, False, lwTexte1, 0, 0, lwPosDaten.sPalGll(liNutFalzAusrichtung - 1, li - 1).y)
                    CSaftmerk.sPalGll(liNutFalzAusrichtung, li - 1) = Trim$(lwTexte1)
                    Call ALLG_ByteInString(True, False, lwTexte1, 0, 0, lwPosDaten.sAttrGll(liNutFalzAusrichtung - 1, li - 1).y)
                    CSaftmerk.sAttrGll(liNutFalzAusrichtung, li - 1) = Trim$(lwTexte1)
                    Call ALLG_ByteInString(True, False, lwTexte1, 0, 0, lwPosDaten.sRaltonGll(liNutFalzAusrichtung - 1, li - 1).y)
                    CSaftmerk.sRalGll(liNutFalzAusrichtung, li - 1) = Trim$(lwTexte1)
                    CSaftmerk.iMawiHandGll(liNutFalzAusrichtung, li - 1) = ALLG_ByteInInteger(1, lwPosDaten.iMawiHandGll(liNutFalzAusrichtung - 1, li - 1).y)
                Next li
            Next liNutFalzAusrichtung
            For liNutFalzAusrichtung = 1 To 3
                For li = 1 To 3
                    Call ALLG_ByteInString(True, False, lwTexte1, 0, 0, lwPosDaten.sPal1farbig(liNutFalzAusrichtung - 1, li - 1).y)
                    CSaftmerk.sPal1farbig(liNutFalzAusrichtung, li - 1) = Trim$(lwTexte1)
                    Call ALLG_ByteInString(True, False, lwTexte1, 0, 0, lwPosDaten.sAttr1farbig(liNutFalzAusrichtung - 1, li - 1).y)
                    CSaftmerk.sAttr1farbig(liNutFalzAusrichtung, li - 1) = Trim$(lwTexte1)
                    Call ALLG_ByteInString(True, False, lwTexte1, 0, 0, lwPosDaten.sRalton1farbig(liNutFalzAusrichtung - 1, li - 1).y)
                    CSaftmerk.sRal1farbig(liNutFalzAusrichtung, li - 1) = Trim$(lwTexte1)
                    CSaftmerk.iMawiHand1farbig(liNutFalzAusrichtung, li - 1) = ALLG_ByteInInteger(1, lwPosDaten.iMawiHand1farbig(liNutFalzAusrichtung - 1, li - 1).y)
                Next li
            Next liNutFalzAusrichtung
            ' Wood-aluminium keeps the bar variants and inner/outer letter read in the wood
            ' branch. The other materials take them from the plastic fields.
            If CSaftmerk.material.IsWoodAluminum = False Then
                For liNutFalzAusrichtung = 1 To 2
                    Call ALLG_ByteInString(lwTexte1, 0, 0, lwPosDaten.sKunstSprVar(liNutFalzAusrichtung - 1).y)
                    CSaftmerk.iSprVar(liNutFalzAusrichtung) = CShort(Text.StringTools.Val(lwTexte1))
                    CSaftmerk.iWienerNr(liNutFalzAusrichtung) = ByteBuffer.ToInt16(lwPosDaten.iKunstWienerNr(liNutFalzAusrichtung - 1).y)
                    For liSchrl = 1 To 2
                        CSaftmerk.iWienerFarbNr(liSchrl, liNutFalzAusrichtung) = ByteBuffer.ToInt16(lwPosDaten.iKunstWienerFarbNr(liNutFalzAusrichtung - 1).y)
                    Next liSchrl
                Next liNutFalzAusrichtung
                Select Case ByteBuffer.ToInt16(lwPosDaten.iKunstVermAufd.y)
                    Case 0 'innenvermassung
                        CSaftmerk.steuaufdK = "I"c
                    Case 1 'aussenvermassung
                        CSaftmerk.steuaufdK = "A"c
                End Select
            End If

            ' The reference table is rebuilt with nine initialized entries, 0 to 8, before being
            ' filled.
            SSKz.iVerweis = 8
            ReDim SSKverweis(0 To SSKz.iVerweis)
            Call Telbetra.Construction.Utility.Initialize(Of Types.TKSverweistabelle)(SSKverweis)

            ' AluPlus fills the reference table in its own routine from the same record.
            If CSaftmerk.material.IsAluPlus Then
                AUFT_LesenGrunddaten_AluPlus(lwPosDaten)
            Else
                ' Five attachment systems map to table entries 1, 4, 5, 6, 7 with the executions
                ' iAusf(2), (5), (6), (7), (8).
                For liVwPrf = 1 To 5
                    Select Case liVwPrf
                        Case 1 'Rollladensystem
                            liVwId = 1
                            SSKverweis(liVwId).iAusfNr = CSaftmerk.iAusf(2)
                        Case 2 'Sektionaltor
                            liVwId = 4
                            SSKverweis(liVwId).iAusfNr = CSaftmerk.iAusf(5)
                        Case 3 'Raffstore
                            liVwId = 5
                            SSKverweis(liVwId).iAusfNr = CSaftmerk.iAusf(6)
                        Case 4 'Schlagladen
                            liVwId = 6
                            SSKverweis(liVwId).iAusfNr = CSaftmerk.iAusf(7)
                        Case 5 'Insektenschutz
                            liVwId = 7
                            SSKverweis(liVwId).iAusfNr = CSaftmerk.iAusf(8)
                    End Select
                    ' The six stored columns map to (part, sub-index) pairs: 1 → (6,1), 2 → (2,1),
                    ' 3 → (3,3), 4 → (3,1), 5 → (5,1), 6 → (4,1). Each pair takes three values.
                    For liSchrl = 1 To 6
                        liIndexA = 1
                        Select Case liSchrl
                            Case 1
                                liSchrp = 6
                            Case 2
                                liSchrp = 2
                            Case 3
                                liSchrp = 3 : liIndexA = 3
                            Case 4
                                liSchrp = 3
                            Case 5
                                liSchrp = 5
                            Case 6
                                liSchrp = 4
                        End Select
                        For liSchrr = 1 To 3
                            Call ALLG_ByteInString(lwTexte1, 0, 0, lwPosDaten.sVwAusfBld(liVwPrf - 1, liSchrr - 1, liSchrl - 1).y)
                            ' Verweis
                            SSKverweis(liVwId).iAusf(liSchrp, liIndexA, liSchrr) = CShort(Text.StringTools.Val(lwTexte1))
                        Next liSchrr
                    Next liSchrl
                Next liVwPrf
                ' The sash entry is table entry 2 with execution iAusf(3). It uses the same column
                ' mapping except that column 4 goes to (3,2).
                liVwId = 2
                SSKverweis(liVwId).iAusfNr = CSaftmerk.iAusf(3)
                For liSchrl = 1 To 6
                    liIndexA = 1
                    Select Case liSchrl
                        Case 1
                            liSchrp = 6
                        Case 2
                            liSchrp = 2
                        Case 3
                            liSchrp = 3
                            liIndexA = 3
                        Case 4
                            liSchrp = 3
                            liIndexA = 2
                        Case 5
                            liSchrp = 5
                        Case 6
                            liSchrp = 4
                        Case Else
                            liSchrp = 0 ' Standflügel herausnehmen
                    End Select
                    If liSchrp > 0 Then
                        For liSchrr = 1 To 3
                            Call ALLG_ByteInString(lwTexte1, 0, 0, lwPosDaten.sVwAusfFlg(liSchrr - 1, liSchrl - 1).y)
                            ' Verweis
                            SSKverweis(liVwId).iAusf(liSchrp, liIndexA, liSchrr) = CShort(Text.StringTools.Val(lwTexte1))
                        Next liSchrr
                    End If ' liSchrp
                Next liSchrl
                ' Two single sash fields fill iVbFlg: column 7 of row 1 goes to index 2, and
                ' column 9 of row 2 goes to index 1.
                liVwId = 2
                Call ALLG_ByteInString(lwTexte1, 0, 0, lwPosDaten.sVwAusfFlg(0, 6).y)
                SSKverweis(liVwId).iVbFlg(2) = CShort(Text.StringTools.Val(lwTexte1))
                Call ALLG_ByteInString(lwTexte1, 0, 0, lwPosDaten.sVwAusfFlg(1, 8).y)
                SSKverweis(liVwId).iVbFlg(1) = CShort(Text.StringTools.Val(lwTexte1))
                ' Columns 8 and 10 each give three values, stored in iVbFlgGll index 2 and index
                ' 1.
                For liSchrl = 8 To 10 Step 2
                    Select Case liSchrl
                        Case 8
                            liSchrp = 2
                        Case 10
                            liSchrp = 1
                    End Select
                    For liSchrr = 1 To 3
                        Call ALLG_ByteInString(lwTexte1, 0, 0, lwPosDaten.sVwAusfFlg(liSchrr - 1, liSchrl - 1).y)
                        SSKverweis(liVwId).iVbFlgGll(liSchrp, liSchrr) = CShort(Text.StringTools.Val(lwTexte1))
                    Next liSchrr
                Next liSchrl
                ' Two window types map to table entries 3 and 8 with executions iAusf(4) and
                ' iAusf(9). Columns 1 to 5 map to parts 6, 2, 3 (sub-index 3), 5 and 4.
                For liVwPrf = 1 To 2
                    Select Case liVwPrf
                        Case 1 'Doppelhubfenster
                            liVwId = 3
                            SSKverweis(liVwId).iAusfNr = CSaftmerk.iAusf(4)
                        Case 2 'Schlagfenster
                            liVwId = 8
                            SSKverweis(liVwId).iAusfNr = CSaftmerk.iAusf(9)
                    End Select
                    For liSchrl = 1 To 5
                        liIndexA = 1
                        Select Case liSchrl
                            Case 1
                                liSchrp = 6
                            Case 2
                                liSchrp = 2
                            Case 3
                                liSchrp = 3 : liIndexA = 3
                            Case 4
                                liSchrp = 5
                            Case 5
                                liSchrp = 4
                        End Select
                        For liSchrr = 1 To 3
                            Call ALLG_ByteInString(lwTexte1, 0, 0, lwPosDaten.sVwAusfSpr(liVwPrf - 1, liSchrr - 1, liSchrl - 1).y)
                            ' Verweis
                            SSKverweis(liVwId).iAusf(liSchrp, liIndexA, liSchrr) = CShort(Text.StringTools.Val(lwTexte1))
                            ' Verweis Jalousie init Pfeilrichtung
                            If liSchrl = 5 Then
                                ' Column 5's values are also copied into part 7 for the same
                                ' sub-index.
                                SSKverweis(liVwId).iAusf(7, liIndexA, liSchrr) = SSKverweis(liVwId).iAusf(liSchrp, liIndexA, liSchrr)
                            End If
                        Next liSchrr
                    Next liSchrl
                Next liVwPrf
            End If 'isaluplus

            ' Same record-flag handling as in the wood branch: bit 16 when the system flag is 1,
            ' and bit 32 or 128 for the bar combination.
            If ByteBuffer.ToInt16(lwPosDaten.iKunstFSsystem.y) = 1 Then
                Call erfz25.ALLG_SetzeBit(CSaftmerk.merkmal, 16, 1)
            End If

            Select Case ByteBuffer.ToInt16(lwPosDaten.iKunstSprKombi.y)
                Case 1
                    liNutFalzAusrichtung = 32
                Case 2
                    liNutFalzAusrichtung = 128
                Case Else
                    liNutFalzAusrichtung = 0
            End Select
            Call erfz25.ALLG_SetzeBit(CSaftmerk.merkmal, liNutFalzAusrichtung, 1)

            CSaftmerk.kgpreiskalk = ByteBuffer.ToSingle(lwPosDaten.eKgPreis.y)
            Call ALLG_ByteInString(lwTexte1, 0, 0, lwPosDaten.sWindlastKennung.y)
            gtSpezDat.sWindlastKennung = Trim$(lwTexte1) 'WINDLAST

            ' Eight roller colours fill slots 0 to 7. The six detail executions follow through the
            ' running counter into 8 to 13: (0,0) → 8, (0,2) → 10, (1,0) → 11, (1,2) → 13.
            If CSaftmerk.material.IsAluminumOrPlasticsOrWoodAluminium Then
                For liSchrl = 0 To 7
                    Call ALLG_ByteInString(lwTexte1, 0, 0, lwPosDaten.tKunstRollFarben(liSchrl).sAusfTabNr.y)
                    CSaftmerk.iRollAusfuehrungStd(liSchrl) = CShort(Text.StringTools.Val(lwTexte1))
                    Call ALLG_ByteInString(lwTexte1, 0, 0, lwPosDaten.tKunstRollFarben(liSchrl).sAusfPalette.y)
                    CSaftmerk.tRollAusfFarben(liSchrl).sAusfPalette = Trim$(lwTexte1)
                    Call ALLG_ByteInString(lwTexte1, 0, 0, lwPosDaten.tKunstRollFarben(liSchrl).sRalTon.y)
                    CSaftmerk.tRollAusfFarben(liSchrl).sFarbcode = Trim$(lwTexte1)
                    Call ALLG_ByteInString(lwTexte1, 0, 0, lwPosDaten.tKunstRollFarben(liSchrl).sAusfText.y)
                    CSaftmerk.tRollAusfFarben(liSchrl).sAusfText = Trim$(lwTexte1)
                    CSaftmerk.tRollAusfFarben(liSchrl).iMawiHand = ALLG_ByteInInteger(1, lwPosDaten.tKunstRollFarben(liSchrl).iMawiHand.y)
                Next liSchrl
                liSchrr = 7
                For liNutFalzAusrichtung = 0 To 1
                    For liSchrl = 0 To 2
                        liSchrr = liSchrr + 1
                        Call ALLG_ByteInString(lwTexte1, 0, 0, lwPosDaten.sRollKunstDetailFarben(liNutFalzAusrichtung, liSchrl).y)
                        CSaftmerk.iRollAusfuehrungStd(liSchrr) = CShort(Text.StringTools.Val(lwTexte1))
                    Next liSchrl
                Next liNutFalzAusrichtung
            End If

        End If ' CSaftmerk.material = kunststof und noch andere

        ' Only the first character of the number's text is kept, and the same character becomes
        ' the roller dimension basis.
        CSaftmerk.rollvermassung = CChar(CStr(ByteBuffer.ToInt16(lwPosDaten.iRolladenvermassung.y)))
        CSaftmerk.sRolladenMassBasis = CSaftmerk.rollvermassung

        Call ALLG_ByteInString(lwTexte1, 0, 0, lwPosDaten.sRolladenhersteller.y)
        CSaftmerk.sHerstellerRollladen = Trim$(lwTexte1)  ' Systeminterne Fremdartikel

        ' An empty maker gets "STANDARD" only while bit 8 of merkmal8 is clear. Otherwise it stays
        ' empty.
        If Trim$(lwTexte1) = "" AndAlso (erfz25.Asc_C(CSaftmerk.merkmal8) And 8) = 0 Then
            ' Wenn kein Hersteller gefunden, dann ist es wohl der Standard.
            CSaftmerk.sHerstellerRollladen = "STANDARD"
        End If

        Call ALLG_ByteInString(lwTexte1, 0, 0, lwPosDaten.sRolladensystem.y)
        CSaftmerk.rolladen = lwTexte1
        ' Existing attachments are ORed into iVorhAnbaute: 1 for a roller system, 2 for a J
        ' system, 4 for an F system. They are only set here.
        If Trim$(CSaftmerk.rolladen.ToString) <> String.Empty Then
            gtDaten67.iVorhAnbaute = gtDaten67.iVorhAnbaute Or &H1S
        End If
        Call ALLG_ByteInString(lwTexte1, 0, 0, lwPosDaten.sRolladenansoben.y)
        CSaftmerk.rollanoben = lwTexte1
        Call ALLG_ByteInString(lwTexte1, 0, 0, lwPosDaten.sRolladenansunten.y)
        CSaftmerk.rollanunten = lwTexte1
        CSaftmerk.rollfuehrseitl = ByteBuffer.ToSingle(lwPosDaten.eFuehrungseitlich.y)
        ' Five roller measures are read. A nonzero measure 2 or 3 switches bMontagemassAusPosGrd
        ' on.
        For liSchrl = 1 To 5
            CSaftmerk.rollmasse(liSchrl) = ByteBuffer.ToSingle(lwPosDaten.eRolladenmasse(liSchrl - 1).y)
            If (liSchrl = 2 Or liSchrl = 3) AndAlso CSaftmerk.rollmasse(liSchrl) <> 0 Then
                gtSchalter.bMontagemassAusPosGrd = True
            End If
        Next liSchrl

        Call ALLG_ByteInString(lwTexte1, 0, 0, lwPosDaten.sRolladenVersion.y)
        ' The version text must equal "1" exactly, untrimmed, for bit 32 of merkmal9 to be set.
        If lwTexte1 = "1" Then
            Call erfz25.ALLG_SetzeBit(CSaftmerk.merkmal9, 32, 1)
        End If

        Call ALLG_ByteInString(lwTexte1, 0, 0, lwPosDaten.sRollKastenSystem.y)
        CSaftmerk.sKastenSystem = lwTexte1
        Call ALLG_ByteInString(lwTexte1, 0, 0, lwPosDaten.sRollKastenVorgabe.y)
        CSaftmerk.sKasten = lwTexte1
        Call ALLG_ByteInString(lwTexte1, 0, 0, lwPosDaten.sRollPanzerSystem.y)
        CSaftmerk.sPanzerSystem = lwTexte1
        Call ALLG_ByteInString(lwTexte1, 0, 0, lwPosDaten.sRollBedienSystem.y)
        CSaftmerk.sBediensystem = lwTexte1
        Call ALLG_ByteInString(lwTexte1, 0, 0, lwPosDaten.sRollBedienSeite.y)
        CSaftmerk.iBedienSeite = CShort(Text.StringTools.Val(lwTexte1))
        ' Operating side 0, which also results from empty or non-numeric text because of Val,
        ' becomes 1.
        If CSaftmerk.iBedienSeite = 0 Then
            CSaftmerk.iBedienSeite = 1
        End If

        For liSchrl = 1 To 5
            Call ALLG_ByteInString(lwTexte1, 0, 0, lwPosDaten.sRollAusfuehrung(liSchrl - 1).y)
            CSaftmerk.iRollAusfuehrung(liSchrl) = CShort(Text.StringTools.Val(lwTexte1))
            Call ALLG_ByteInString(lwTexte1, 0, 0, lwPosDaten.sRollAusfuehrText(liSchrl - 1).y) 'Kettbezeichnung
            CSaftmerk.sRollAusfuehrungtext(liSchrl) = lwTexte1
        Next liSchrl
        ' The stulp-on-axle flag is only set here, never cleared.
        If ByteBuffer.ToInt16(lwPosDaten.iRolladenStulpAufAchse.y) = 1 Then
            CSaftmerk.bRolladenStulpAufAchse = True
        End If

        Call ALLG_ByteInString(True, False, lwTexte1, 0, 0, lwPosDaten.sSystemJ.y)
        CSaftmerk.sSystemJ = Trim$(lwTexte1)
        If CSaftmerk.sSystemJ <> String.Empty Then
            gtDaten67.iVorhAnbaute = gtDaten67.iVorhAnbaute Or &H2S
        End If
        Call ALLG_ByteInString(True, False, lwTexte1, 0, 0, lwPosDaten.sSystemAusfJ.y)
        CSaftmerk.sSystemAusfJ = Trim$(lwTexte1)
        Call ALLG_ByteInString(True, False, lwTexte1, 0, 0, lwPosDaten.sBedienArtJ.y)
        CSaftmerk.sBedienArtJ = Trim$(lwTexte1)
        ' The J and F operating sides go to the first entry of their general tables.
        BSallgJ(0).iBedSeite = ALLG_ByteInInteger(1, lwPosDaten.iBedienSeiteJ.y)
        Call ALLG_ByteInString(True, False, lwTexte1, 0, 0, lwPosDaten.sLamellenFarbe.y)
        CSaftmerk.sLamellenFarbe = Trim$(lwTexte1)

        Call ALLG_ByteInString(True, False, lwTexte1, 0, 0, lwPosDaten.sSystemF.y)
        CSaftmerk.sSystemF = Trim$(lwTexte1)

        If CSaftmerk.sSystemF <> String.Empty Then
            gtDaten67.iVorhAnbaute = gtDaten67.iVorhAnbaute Or &H4S
        End If

        Call ALLG_ByteInString(True, False, lwTexte1, 0, 0, lwPosDaten.sSystemAusfF.y)
        CSaftmerk.sSystemAusfF = Trim$(lwTexte1)
        Call ALLG_ByteInString(True, False, lwTexte1, 0, 0, lwPosDaten.sBedienArtF.y)
        CSaftmerk.sBedienArtF = Trim$(lwTexte1)
        BSallgF(0).iBedSeite = ALLG_ByteInInteger(1, lwPosDaten.iBedienSeiteF.y)
        Call ALLG_ByteInString(True, False, lwTexte1, 0, 0, lwPosDaten.sSchienenFarbe.y)
        CSaftmerk.sSchienenFarbe = Trim$(lwTexte1)
        Call ALLG_ByteInString(True, False, lwTexte1, 0, 0, lwPosDaten.sGewebeFarbe.y)
        CSaftmerk.sGewebeFarbe = Trim$(lwTexte1)

        If xiProgramm = 1 Then
            ' The order program hands the whole record array to the permission callback.
            Callbacks.AUFT_Berechtigungen.Invoke(lrPosDaten)
        End If

        ' Takes the profile and width of the lowest position whose layer is 0, then stops. This
        ' runs only in the order program, with bit 16 of merkmal8 set, and not for wood.
        If xiProgramm = 1 And (erfz25.Asc_C(CSaftmerk.merkmal8) And 16) = 16 And Not CSaftmerk.material.IsWood Then
            For liSchrl = 1 To 16 ' vorwärts mit Abbruch, damit der Wert der oberen Pos. 1 nicht von Pos. 2 überschrieben wird
                ' When no position has layer 0, sBasisprofilNeu and eBasisprofilbreite keep their
                ' previous values.
                If ByteBuffer.ToInt16(lwPosDaten.iKunstAufdLage(liSchrl - 1).y) = 0 Then
                    Call ALLG_ByteInString(lwTexte1, 0, 0, lwPosDaten.sKunstAufdProf(liSchrl - 1).y)
                    CSaftmerk.sBasisprofilNeu = lwTexte1
                    CSaftmerk.eBasisprofilbreite = ByteBuffer.ToSingle(lwPosDaten.eKunstAufdBr(liSchrl - 1).y)
                    Exit For
                End If
            Next liSchrl
        End If

        ' The bar variants are copied after all material branches, so gtDaten67 holds whichever
        ' branch wrote last.
        For liSchrl = 1 To 2
            gtDaten67.iSprVar(liSchrl) = CSaftmerk.iSprVar(liSchrl)
        Next liSchrl

        ' The caller's error-line marker is restored on the normal exit.
        csFehlerzeile = liFehlerzeile
    End Sub

End Module
