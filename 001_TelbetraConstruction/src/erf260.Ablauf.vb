' Runs the full calculation of one element from an entry string whose letters select stages: field
' setup, frame and insert assignment, glass and bars, fittings, seals and glass beads. The helper
' routines build the field table, map fields to figures and reset glass thickness bounds for those
' stages. VTMF_ablauf works only on shared module state (CSaftmerk, BSz, the BS1/BS2 tables,
' xiFehlanz, gtVarAllg, gtSchalter) and runs its stages inside nested loops with fixed pass
' limits. VTMF_BestimmeFeldinBldueb must run before VTMF_BestimmeBldfeldinBldueb, because the
' second reads the inner-side figure numbers the first writes. Each routine saves csFehlerzeile on
' entry, sets its own marker and puts the saved value back on every normal exit.
Imports System.Math
Imports Telbetra.Construction.Text
Imports Telbetra.Construction.Types
Imports Telbetra.Construction.Utility

Partial Module erf260
    ' Seite innen von BSbldfeld().iPtrSeite; Kennbit, über das Nachfolgerbld weitergeht.
    Private Const iSeiteInn As Short = 1
    Private Const iStNext As Short = 1

    Public Sub VTMF_ablauf(ByRef psEinstieg As String, _
                           ByRef piAnzind As Short, _
                           ByRef piFlgIndex As Short(), _
                           Optional ByRef pbAusRahmen As Boolean = False, _
                           Optional ByRef pbVariantenBerechnung As Boolean = False, _
                           Optional ByVal pbMitServiceBeschlag As Boolean = True, _
                           Optional ByVal pbAufrufKunstAusRahmenBerechnung As Boolean = False, _
                           Optional ByRef pbEinstRahmenBerechnung As Boolean = False)

        Dim idxAbsch As Integer

        ' The caller's marker is saved and restored before each Exit Sub and at the normal end, so
        ' a stage that stops the run still leaves the caller's marker as it was.
        idxAbsch = csFehlerzeile
        csFehlerzeile = 6093014

        ' Cleared at entry so that the flag is True only around the fitting run with "B" further
        ' down, even if an earlier call ended inside that run.
        gbKorrEinstFlgAusBeschlag = False

        Try
            Dim i As Short
            Dim iZaehlAbasArg As Short
            Dim iDurchlauf As Short
            Dim iAbasArg As Short
            Dim iFehlanzVorAuftrag As Short
            Dim iFehlerRahmen As Short
            Dim iDummy As Short
            Dim SubKpfNr As Short

            Dim bVariante As Boolean
            Dim bEinstFlgAendernFALSCH As Boolean
            Dim bSprosseVorhanden As Boolean
            Dim bKunstgVorhanden As Boolean
            Dim bRedGlas As Boolean

            ' Snapshot of the error count: after each stage, any growth over this value ends the
            ' run, so errors that existed before the call do not stop it.
            iFehlanzVorAuftrag = xiFehlanz

            ' Only this U test is case-sensitive; a lowercase u still reaches the frame and insert
            ' stages below but skips this field setup.
            If InStr(psEinstieg, "U") > 0 OrElse InStr(psEinstieg, "®") > 0 Then

                With CSaftmerk
                    Call ALLG_SetzeBit(.flgstatus, 255, 1)
                End With

                iDummy = -1
                Call SCHB_initGesamt(iDummy)

                iDummy = -1
                Call MBUF_felder(iDummy)

                If xiFehlanz > iFehlanzVorAuftrag Then

                    csFehlerzeile = idxAbsch

                    Exit Sub
                End If

                iDummy = -1
                Call MBUF_korrekturspitze(iDummy)

                iDummy = -1
                Call MBUF_stulpbelegung(iDummy)

                Call MBUF_ZuordnungFelder(psEinstieg)

                If xiFehlanz > iFehlanzVorAuftrag Then

                    csFehlerzeile = idxAbsch

                    Exit Sub
                End If

                ' piFlgIndex becomes the identity list with index 0 unused, e.g. three fields give
                ' entries 1, 2, 3 at positions 1 to 3; with zero fields no ReDim happens and the
                ' caller's array stays as passed.
                piAnzind = BSz.feldueb

                If piAnzind > 0 Then
                    ReDim piFlgIndex(piAnzind)
                End If

                For i = 1 To piAnzind
                    piFlgIndex(i) = i
                Next i

                With CSaftmerk
                    Call ALLG_SetzeBit(.flgstatus, _
                              1, _
                              0)
                End With
            End If

            If InStr(UCase(psEinstieg), "U") > 0 OrElse InStr(UCase(psEinstieg), "X") > 0 Then

                Call erf26d.MBUF_Bldeinleger()

            End If

            ' One outer pass normally. If the fitting check sets bEinstFlgAendernFALSCH, there are
            ' three passes in total, since the flag is never reset in the loop; on the later
            ' passes the fitting block is skipped and only the pass limit of 3 ends the loop.
            iDurchlauf = 0
            bEinstFlgAendernFALSCH = False

            Do
                iDurchlauf = iDurchlauf + 1

                ' iAbasArg is the pass target of the middle loop; it starts at 2 and grows only in
                ' the glass bead step, so a plain element makes exactly two passes: pass 1 (1 < 2)
                ' continues, pass 2 (2 >= 2) exits.
                iZaehlAbasArg = 0
                iAbasArg = 2
                bSprosseVorhanden = False

                Do

                    iZaehlAbasArg = iZaehlAbasArg + 1

                    ' Cleared per pass so that only the variant check of the current pass decides
                    ' which exit rule applies at the end.
                    bVariante = False

                    ' Repeats the first stages while something sets bit 2 of merkmal4; the bit is
                    ' cleared before each repeat, so another round happens only if a stage sets it
                    ' again.
                    Do

                        If InStr(UCase(psEinstieg), "U") > 0 OrElse InStr(UCase(psEinstieg), "A") > 0 OrElse InStr(UCase(psEinstieg), "X") > 0 Then

                            With CSaftmerk
                                Call ALLG_SetzeBit(.flgstatus, _
                                          254, _
                                          1)
                            End With

                            With CSaftmerk
                                Call ALLG_SetzeBit(.aktion2, _
                                          6, _
                                          1)
                            End With

                            Call erf262.MBFL_InitundAussen(psEinstieg, piAnzind, piFlgIndex)

                            If xiFehlanz > iFehlanzVorAuftrag Then

                                csFehlerzeile = idxAbsch

                                Exit Sub
                            End If

                            With CSaftmerk
                                Call ALLG_SetzeBit(.flgstatus, _
                                          2, _
                                          0)
                            End With

                            Call VTMF_LageFeldseite()

                            ' Insert assignments are corrected for side 1 and side 2 only after
                            ' VTMF_LageFeldseite has placed the field sides.
                            Call MBFL_KorrekturZuordnungEinleger(1, BS1fz, BS1einlf, BS1einl, BS1felds)
                            Call MBFL_KorrekturZuordnungEinleger(2, BS2fz, BS2einlf, BS2einl, BS2felds)

                        End If

                        If InStr(UCase(psEinstieg), "E") > 0 OrElse InStr(UCase(psEinstieg), "V") > 0 Then

                            With CSaftmerk
                                Call ALLG_SetzeBit(.flgstatus, _
                                          252, _
                                          1)
                            End With

                            With CSaftmerk
                                Call ALLG_SetzeBit(.aktion2, _
                                          16, _
                                          1)
                            End With

                            Call erf263.MBFL_EinlgundVerbindung(psEinstieg, _
                                                                piAnzind, _
                                                                piFlgIndex, _
                                                                BS1z, BS1bld, BS1averb, BS1akverb, _
                                                                BS2z, BS2bld, BS2averb, BS2akverb)

                            ' When bit 4 of aktion is set, the error count is zeroed and direct
                            ' messages are cleared before leaving, so the caller does not see
                            ' these errors as pending; the run ends either way.
                            If xiFehlanz > iFehlanzVorAuftrag Then
                                If (Asc_C(CSaftmerk.aktion) And 4) > 0 Then
                                    xiFehlanz = 0
                                    Call ALLG_FEHL_Direktmeldungloeschen(-1)
                                End If

                                csFehlerzeile = idxAbsch

                                Exit Sub
                            End If
                        End If

                        If InStr(UCase(psEinstieg), "I") > 0 Then

                            With CSaftmerk
                                Call ALLG_SetzeBit(.flgstatus, _
                                          240, _
                                          1)
                            End With

                            Call erf264.MBFE_Gesamt(psEinstieg, piAnzind, piFlgIndex)

                            If xiFehlanz > iFehlanzVorAuftrag Then
                                If (Asc_C(CSaftmerk.aktion) And 4) > 0 Then
                                    xiFehlanz = 0
                                    Call ALLG_FEHL_Direktmeldungloeschen(-1)
                                End If

                                csFehlerzeile = idxAbsch

                                Exit Sub
                            End If

                            ' Only for wood-aluminium, fields are mapped to second-side figures
                            ' first and figure fields second, in this order because the second
                            ' call reads what the first wrote.
                            If CSaftmerk.material.IsWoodAluminum Then
                                Call VTMF_BestimmeFeldinBldueb(-1)

                                Call VTMF_BestimmeBldfeldinBldueb()
                            End If
                        End If

                        If (Asc_C(CSaftmerk.merkmal6) And 64) = 0 Then
                            If xiProgramm = 1 Then
                                Call VTMF_SetzeNeueIdentifizierung(-1)
                            End If
                        End If

                        If (Asc_C(CSaftmerk.merkmal4) And 2) > 0 Then

                            With CSaftmerk
                                Call ALLG_SetzeBit(.merkmal4, _
                                          2, _
                                          0)
                            End With
                        Else
                            Exit Do
                        End If
                    Loop ' Schleif-Mal

                    ' The level/rank field table is rebuilt only when U is present.
                    If InStr(psEinstieg, "U") > 0 Then

                        Call VTMF_feldtabfuellen()

                    End If

                    If Not InStr(psEinstieg, "[") > 0 Then

                        Call erf26g.ANLF_Erfassung(1, _
                                                   BS1z, BS1AnlfIdxBld, BS1AnlfBld, BS1AnlfIdxPf, BS1AnlfPf, BS1bldueb, BS1zwbld, BS1bld, BS1prs, BS1felds)

                        If CSaftmerk.material.IsWoodAluminum Then
                            Call erf26g.ANLF_Erfassung(2, _
                                                       BS2z, BS2AnlfIdxBld, BS2AnlfBld, BS2AnlfIdxPf, BS2AnlfPf, BS2bldueb, BS2zwbld, BS2bld, BS2prs, BS2felds)
                        End If

                        Call erf26g.ANLF_Vents()

                        Call Vent_Ablauf()

                    End If

                    ' The red-glass count and list are reset once before the glass loop, not on
                    ' each of its passes.
                    If InStr(psEinstieg, "G") > 0 OrElse InStr(psEinstieg, "S") > 0 Then

                        bRedGlas = False

                        BSz.iRedGlas = 0
                        ReDim BSredGlas(1)
                        Initialize(BSredGlas)

                        ' The glass loop runs at most twice: a positive red-glass check sets
                        ' bRedGlas and repeats the calculation, and the repeat clears bRedGlas
                        ' without checking again, which ends the loop. Outside
                        ' aluminium/plastics/AluPlus, or with aktion bit 2 or 4 set, it runs once.
                        Do

                            Call erf265.MBGL_Ablauf(piAnzind, piFlgIndex)

                            If xiFehlanz > iFehlanzVorAuftrag Then

                                csFehlerzeile = idxAbsch

                                Exit Sub
                            End If

                            If BSz.iGllfeld > 0 Then
                                Call erf265.MBGLL_Ablauf()
                            End If

                            With CSaftmerk
                                Call ALLG_SetzeBit(.flgstatus, _
                                          224, _
                                          1)
                            End With

                            ' The glass stage can change the field count, so the index list is
                            ' rebuilt to keep every field visible to the later stages.
                            If piAnzind <> BSz.feldueb Then
                                piAnzind = BSz.feldueb
                                ReDim piFlgIndex(piAnzind)
                                For i = 1 To piAnzind
                                    piFlgIndex(i) = i
                                Next i
                            End If

                            ' Bars and sashes run only when aktion bits 2 and 4 are both clear or
                            ' bit 16 is set; bSprosseVorhanden then gates the bar conversion and
                            ' the insert split further down.
                            If (Asc_C(CSaftmerk.aktion) And 6) = 0 OrElse (Asc_C(CSaftmerk.aktion) And 16) > 0 Then
                                Call erf640.SPR_berechnung(psEinstieg, piAnzind, piFlgIndex, SubKpfNr)
                                bSprosseVorhanden = True
                            End If

                            ' A nonzero SubKpfNr from the bar calculation ends the run without
                            ' raising the error count.
                            If SubKpfNr > 0 Then
                                csFehlerzeile = idxAbsch

                                Exit Sub
                            End If

                            Call VTMF_setzeBitSprosseVorhanden(-1)

                            With CSaftmerk
                                Call ALLG_SetzeBit(.flgstatus, _
                                          32, 0)
                            End With

                            If (Asc_C(CSaftmerk.aktion) And 6) = 0 OrElse (Asc_C(CSaftmerk.aktion) And 16) > 0 Then
                                ' The last argument is True only on the pass where the counter
                                ' equals the current target, e.g. pass 2 of a plain element.
                                Call erf650.SCHB_ablauf(psEinstieg, piAnzind, piFlgIndex, (iZaehlAbasArg = iAbasArg))
                            End If

                            If xiFehlanz > iFehlanzVorAuftrag Then

                                csFehlerzeile = idxAbsch

                                Exit Sub
                            End If

                            With CSaftmerk
                                Call ALLG_SetzeBit(.flgstatus, _
                                          64,
                                          0)
                            End With

                            If CSaftmerk.material.IsAluminumOrPlasticsOrAluPlus AndAlso (Asc_C(CSaftmerk.aktion) And 6) = 0 Then

                                If bRedGlas Then
                                    bRedGlas = False
                                Else
                                    Call erf050.PLSB_Ablauf(0, "A")

                                    Call VTMF_Glasdicke()

                                    Call VTMF_PruefeRedGlasEinst(bRedGlas)

                                End If
                            End If

                        Loop While bRedGlas
                    End If

                    ' Bar conversion needs S, a zero achsmass and bars computed in this run of the
                    ' middle loop.
                    If InStr(psEinstieg, "S") > 0 Then
                        If CSaftmerk.achsmass = 0 Then

                            If bSprosseVorhanden Then

                                Call erf640.SPR_UmrBerechnung()

                                If xiFehlanz > iFehlanzVorAuftrag Then

                                    csFehlerzeile = idxAbsch

                                    Exit Sub
                                End If

                            End If
                        End If

                    End If

                    With CSaftmerk
                        Call ALLG_SetzeBit(.flgstatus, _
                                   128, _
                                   0)
                    End With

                    ' With ® the middle loop ends right after glass and bars, skipping fittings,
                    ' variants, seals and the pass count.
                    If InStr(psEinstieg, "®") > 0 Then
                        Exit Do
                    End If

                    ' Without mirroring, the fitting run comes before the variant check when
                    ' achsmass is zero and after it otherwise, so exactly one of the two runs per
                    ' pass; with mirroring neither runs.
                    If gtSchalter.bSpiegeln = False Then

                        If CSaftmerk.achsmass = 0 Then
                            Call erf050.PLSB_Ablauf(0, "AFGHJL")
                            Call VTMF_Beschlagsfalz()
                        End If
                    End If

                    Call VTMF_Glasdicke()

                    ' A set bKeinePruefung skips one variant check and is cleared here, so the
                    ' next pass checks again.
                    If gtVarAllg.bVarianteAktiv Then

                        If gtVarAllg.bKeinePruefung Then

                            gtVarAllg.bKeinePruefung = False

                        Else

                            Call erf26f.VARH_Pruefen(bVariante, pbAusRahmen, pbVariantenBerechnung)

                            If xiProgramm = 1 Then

                                Call erf26g.ANLF_Erfassung(1, BS1z, BS1AnlfIdxBld, BS1AnlfBld, BS1AnlfIdxPf, BS1AnlfPf, BS1bldueb, BS1zwbld, BS1bld, BS1prs, BS1felds)

                            End If

                        End If

                    End If

                    If gtSchalter.bSpiegeln = False Then
                        If CSaftmerk.achsmass <> 0 Then
                            Call erf050.PLSB_Ablauf(0, "AFGHJL")

                            Call VTMF_Beschlagsfalz()

                        End If
                    End If

                    ' Seals run only for non-wood with aktion bits 2 and 4 clear and zero
                    ' achsmass; VSTI_Gesamt additionally needs pbAusRahmen False and
                    ' aluminium/plastics/AluPlus.
                    If Not CSaftmerk.material.IsWood Then

                        If (Asc_C(CSaftmerk.aktion) And 6) = 0 Then

                            If CSaftmerk.achsmass = 0 Then

                                Call erf280.EADI_Gesamt()

                                If pbAusRahmen = False Then

                                    If CSaftmerk.material.IsAluminumOrPlasticsOrAluPlus Then

                                        Call erf290.VSTI_Gesamt(True)

                                    End If
                                End If
                            End If
                        End If
                    End If

                    ' iAbasArg grows only inside this branch, so with a nonzero achsmass and no
                    ' variant the middle loop always stops after two passes.
                    If CSaftmerk.achsmass = 0 Then

                        Call erf26e.BGLL_Gesamt(bKunstgVorhanden)

                        If CSaftmerk.material.IsAluminumOrPlastics Then
                            Call erf280.EADI_Glasleiste()
                        End If

                        If bKunstgVorhanden Then
                            iAbasArg = iAbasArg + 1
                        Else
                            If gtVarAllg.bProfilWechsel Then

                                If bVariante = False Then
                                    iAbasArg = iAbasArg + 1
                                End If

                            End If
                        End If

                        If CSaftmerk.material.IsAluminumOrPlasticsOrAluPlus Then
                            Call erf050.PLSB_Verglasung()
                        End If

                    End If

                    Call erf265.MBGLL_Ablauf()

                    ' With a variant in this pass the loop stops at five passes; otherwise at the
                    ' target or once the target reaches 7. If every pass raises the target, passes
                    ' 1 to 5 give targets 3 to 7 and the loop stops at pass 5 through the limit.
                    If bVariante Then

                        If iZaehlAbasArg >= 5 Then
                            Exit Do
                        End If
                    Else
                        If iZaehlAbasArg >= iAbasArg OrElse iAbasArg >= 7 Then
                            Exit Do
                        End If
                    End If

                Loop ' zaehl_Abars

                If (gtDiAa(0).iFlag(8) And 1536) > 0 Then

                    Call VTMF_AenderungPrfSprosse()

                End If

                If Not bEinstFlgAendernFALSCH Then

                    If pbMitServiceBeschlag AndAlso
                        InStr(psEinstieg, "ß") = 0 AndAlso
                        InStr(psEinstieg, "®") = 0 Then

                        iFehlerRahmen = ALLG_FEHL_KlassNr(11, 115)
                        Call ALLG_FEHL_loeschen(1, iFehlerRahmen, iFehlerRahmen, 0, 0)

                        If pbAufrufKunstAusRahmenBerechnung Then

                            Call erf280.EADI_Gesamt()
                            Call erf290.VSTI_Gesamt(False)

                        End If

                        ' gbKorrEinstFlgAusBeschlag is True only for this one PLSB_Ablauf call, so
                        ' code it reaches can tell this run from the other fitting runs here.
                        gbKorrEinstFlgAusBeschlag = True
                        Call erf050.PLSB_Ablauf(0, "B")
                        gbKorrEinstFlgAusBeschlag = False

                        If CSaftmerk.material.IsAluminumOrPlasticsOrAluPlus AndAlso SSKvorbeleg(1).bBesEinstAngleichen Then

                            Call erf262.MBFL_aussen_Flucht(1)

                            ' VTMF_PruefeEinstFlg may set bEinstFlgAendernFALSCH, which starts the
                            ' three-pass outer loop, or pbEinstRahmenBerechnung, which leaves the
                            ' outer loop at once and reports the flag to the caller.
                            Call VTMF_PruefeEinstFlg(bEinstFlgAendernFALSCH, pbEinstRahmenBerechnung)

                            If pbEinstRahmenBerechnung Then
                                Exit Do
                            End If

                        End If
                    End If
                End If

                If bEinstFlgAendernFALSCH = False OrElse iDurchlauf >= 3 Then
                    Exit Do
                End If

            Loop

            If xiProgramm = 1 Then

                Call erf050.PLSB_Ablauf(0, "M")

            End If

            If gbGlasProdukt Then

                Const iGlasProduktTabNr_PRODUKT = 0
                Const iGlasProduktTabOffset_Fabaz = 0

                Call erf706.FLLG_HoleGlasProduktSprosseDaten(iGlasProduktTabNr_PRODUKT, iGlasProduktTabOffset_Fabaz)

            End If

            ' After bars split inserts, seals are recomputed under the same conditions as inside
            ' the middle loop.
            If bSprosseVorhanden Then

                If (BSz.iSprTeinl > 0) Then

                    Call VTMF_SprosseTeiltEinleger()

                    If Not CSaftmerk.material.IsWood Then
                        If CSaftmerk.achsmass = 0 Then

                            Call erf280.EADI_Gesamt()

                            If Not pbAusRahmen Then

                                If CSaftmerk.material.IsAluminumOrPlasticsOrAluPlus Then

                                    Call erf290.VSTI_Gesamt(True)

                                End If
                            End If
                        End If
                    End If
                End If
            End If

            ' bFehlerBerechnungVar is set only when the middle loop ended at exactly five passes,
            ' the limit used while a variant is active; any other count clears it.
            If iZaehlAbasArg = 5 Then
                gtSchalter.bFehlerBerechnungVar = True
            Else
                gtSchalter.bFehlerBerechnungVar = False
            End If

            csFehlerzeile = idxAbsch

        Catch ex As Exception

            ' Under program 2 the exception is turned into error 210 for the caller; otherwise the
            ' program-end handler receives it. csFehlerzeile is not restored on this path.
            If xiProgramm = 2 Then

                Err.Raise(210)

            Else

                Call ALLG_ProgrammEndeBeiFehler(ex, Err.Number)

            End If

        End Try
    End Sub

    ''' <summary>
    ''' Copies into each figure field the inner-side figure number that VTMF_BestimmeFeldinBldueb
    ''' stored on the matching entry field; entries with no side pointer or no entry field keep
    ''' their previous iElement.
    ''' </summary>
    Public Sub VTMF_BestimmeBldfeldinBldueb()

        Dim idxAbsch As Integer

        idxAbsch = csFehlerzeile
        csFehlerzeile = 6093016

        Dim iFeldue, i_Bld_fe, iFeldSeite, iBldFeld As Short

        For iFeldue = 1 To BSz.iBldfeld

            ' Chain: BSbldfeld side pointer, then BS2bldfelds entry, then its BSfeldueb index,
            ' whose figure number is stored as a character code.
            iFeldSeite = BSbldfeld(iFeldue).iPtrSeite(iSeiteInn)

            If iFeldSeite > 0 Then

                i_Bld_fe = BS2bldfelds(iFeldSeite).iErfFeld

                If i_Bld_fe > 0 Then

                    iBldFeld = Asc_C(BSfeldueb(i_Bld_fe).bldueb(iSeiteInn))

                    BSbldfeld(iFeldue).iElement(iSeiteInn) = iBldFeld

                End If

            End If

        Next iFeldue

        csFehlerzeile = idxAbsch

    End Sub

    ''' <summary>
    ''' Finds for each entry field which second-side figure it belongs to, using the midpoint of the
    ''' field's inner click rectangle, and stores that figure number as a character in bldueb.
    ''' piDummy is not used.
    ''' </summary>
    Public Sub VTMF_BestimmeFeldinBldueb(ByRef piDummy As Short)

        Dim idxAbsch As Integer

        idxAbsch = csFehlerzeile
        csFehlerzeile = 6093018

        Dim rnext As Short
        Dim ifeld, i As Short
        Dim iuebz, figr As Short
        Dim ianzfg, iflager As Short

        ' Indexed by field number with index 0 unused; PIF_zuordnung leaves the chosen figure for
        ' each field in gptr.
        Dim uzppr(BSz.feldueb) As zuordnungspunkt

        Initialize(uzppr)

        Dim Feld(1) As tSeite

        Initialize(Feld)

        iflager = BSz.feldueb

        For ifeld = 1 To BSz.feldueb

            ' With a single figure there is nothing to choose: every field gets 1 and the routine
            ' returns right after this loop.
            If BS2z.bldueb = 1 Then ' kein bldueb

                BSfeldueb(ifeld).bldueb(iSeiteInn) = Chr(1)
                Continue For
            End If

            ' Example: ax=100, ex=300, ay=50, ey=250 gives the point (200, 150).
            uzppr(ifeld).x = (BSfeldueb(ifeld).klick(iSeiteInn).ax + BSfeldueb(ifeld).klick(iSeiteInn).ex) / 2
            uzppr(ifeld).y = (BSfeldueb(ifeld).klick(iSeiteInn).ay + BSfeldueb(ifeld).klick(iSeiteInn).ey) / 2

        Next ifeld

        If BS2z.bldueb = 1 Then

            csFehlerzeile = idxAbsch

            Exit Sub
        End If

        ' Feld is rebuilt for each figure as a 1-based list of its contour elements.
        For i = 1 To BS2z.bldueb

            ianzfg = 0
            ReDim Feld(1)
            Initialize(Feld)

            iuebz = BS2bldueb(i).ptr
            If iuebz > 0 Then

                figr = iuebz

                ' If the start element has bit 1 of kz set, the walk starts at its successor;
                ' iuebz moves along, so the loop still closes after exactly one round.
                If (Asc_C(BS2bld(figr).kz) And 1) = 1 Then

                    rnext = iStNext
                    figr = Nachfolgerbld(figr, rnext, BS2bld)
                    iuebz = figr

                End If

                Do

                    ' Elements with bit 128 of kz are stepped over but not collected; for types
                    ' other than "l" the arc centre and radius come from BSbogen through the
                    ' element's ptr.
                    If (Asc_C(BS2bld(figr).kz) And 128) = 0 Then
                        ianzfg = ianzfg + 1
                        ReDim Preserve Feld(ianzfg)
                        Initialize(Feld)

                        Feld(ianzfg).ken = BS2bld(figr).typ
                        Feld(ianzfg).ax = BS2bld(figr).aussen.ax
                        Feld(ianzfg).ay = BS2bld(figr).aussen.ay
                        Feld(ianzfg).ex = BS2bld(figr).aussen.ex
                        Feld(ianzfg).ey = BS2bld(figr).aussen.ey
                        If BS2bld(figr).typ <> "l" Then
                            Feld(ianzfg).mpx = BSbogen(BS2bld(figr).ptr).mpx
                            Feld(ianzfg).mpy = BSbogen(BS2bld(figr).ptr).mpy
                            Feld(ianzfg).radius = BSbogen(BS2bld(figr).ptr).radius
                        End If
                    End If
                    rnext = iStNext
                    figr = Nachfolgerbld(figr, rnext, BS2bld)

                Loop Until figr = iuebz
                Call PIF_zuordnung(i, _
                                   iflager, ianzfg, Feld, _
                                   BSz.feldueb, uzppr)

            End If

            ' iflager starts at the field count; once it is 0 the remaining figures are not
            ' examined.
            If iflager = 0 Then
                Exit For
            End If

        Next i

        For ifeld = 1 To BSz.feldueb

            BSfeldueb(ifeld).bldueb(iSeiteInn) = Chr(uzppr(ifeld).gptr)

        Next ifeld

        csFehlerzeile = idxAbsch

    End Sub

    ''' <summary>
    ''' Builds BSfeldtab(level, rank) holding field numbers and sets BSzebene and BSzrang to the
    ''' largest level and rank. Ranks come from each field's stored rang unless CSanzschr is 0, side
    ''' 1 has profiles and BSiz.idpp is 0; then they are derived from the x positions of the side-1
    ''' profiles.
    ''' </summary>
    Public Sub VTMF_feldtabfuellen()

        Dim idxAbsch As Integer

        idxAbsch = csFehlerzeile
        csFehlerzeile = 6093020

        Dim ifeld, i As Short
        Dim igr As Short
        Dim iu As New echtkoord
        Dim i_vers() As Short

        ReDim i_vers(0)
        BSzebene = 0
        BSzrang = 0

        If BSz.feldueb > 0 Then

            ReDim i_vers(BSz.feldueb)

            If CSanzschr > 0 _
                Or BS1z.PRS = 0 _
                Or BSiz.idpp > 0 Then

                For ifeld = 1 To BSz.feldueb

                    i_vers(ifeld) = Asc_C(BSfeldueb(ifeld).rang)

                Next ifeld

            Else

                Dim ianzvv As Short
                Dim u_zzp() As Single
                Dim zp As Short

                ianzvv = 0
                ReDim u_zzp(1)

                ' Only profiles with kz bits 1 and 64 both clear contribute their start x.
                For i = 1 To BS1z.PRS

                    If ((Asc_C(BS1prs(i).kz) And 1) = 0) And ((Asc_C(BS1prs(i).kz) And 64) = 0) Then

                        ianzvv = ianzvv + 1
                        ReDim Preserve u_zzp(ianzvv)
                        u_zzp(ianzvv) = BS1prs(i).koord.ax

                    End If

                Next i

                If ianzvv > 0 Then

                    ' Sorted ascending by pairwise swaps; afterwards values within 1 of their
                    ' sorted neighbour are dropped. The test compares with the previous sorted
                    ' value, not the last one kept, so a run such as 0, 0.8, 1.6 collapses to 0.
                    For i = 1 To ianzvv - 1
                        For zp = (i + 1) To ianzvv

                            If u_zzp(zp) < u_zzp(i) Then

                                Call Swap(u_zzp(zp), u_zzp(i))

                            End If

                        Next zp
                    Next i

                    ' ignoriert zu enge Rangeinteilung

                    i = 1

                    For zp = 2 To ianzvv

                        If Abs(u_zzp(zp) - u_zzp(zp - 1)) > 1 Then

                            i = i + 1
                            u_zzp(i) = u_zzp(zp)

                        End If

                    Next zp

                    ianzvv = i
                    ' A boundary of 1000000 is appended as the outer right edge, so fields right
                    ' of the last profile still get a rank.
                    ianzvv = ianzvv + 1 ' aussen rechts
                    ReDim Preserve u_zzp(ianzvv)
                    u_zzp(ianzvv) = 1000000


                    For ifeld = 1 To BSz.feldueb

                        igr = BSfeldueb(ifeld).fptr(1)

                        Call GRZ_feld(igr, iu, BS1felds, "A", " ", 0, 0, 0, False)

                        ' Rank is the first boundary right of a test point just inside the field's
                        ' left edge. Example: boundaries 0, 600, 1200, 1000000 (ianzvv=4), field
                        ' ax=610, ex=1190: 610 + 580/5 = 726, first boundary above is 1200, rank
                        ' 3.
                        For zp = 1 To ianzvv
                            If iu.ax + _
                               (iu.ex - iu.ax) / (ianzvv + 1) < u_zzp(zp) Then

                                i_vers(ifeld) = zp

                                Exit For

                            End If
                        Next zp

                    Next ifeld

                Else

                    ' No profile qualified, so the stored rang of each field is used as in the
                    ' first case.
                    For ifeld = 1 To BSz.feldueb

                        i_vers(ifeld) = Asc_C(BSfeldueb(ifeld).rang)

                    Next ifeld

                End If

            End If
        End If

        For ifeld = 1 To BSz.feldueb

            If Asc_C(BSfeldueb(ifeld).ebene) > BSzebene Then

                BSzebene = Asc_C(BSfeldueb(ifeld).ebene)

            End If

            If i_vers(ifeld) > BSzrang Then

                BSzrang = i_vers(ifeld)

            End If

        Next ifeld

        ' If no field has a level and rank above 0, the table keeps its previous shape. Fields
        ' sharing a level and rank share one cell, and the later field number wins.
        If BSzebene > 0 And BSzrang > 0 Then
            ReDim BSfeldtab(BSzebene, BSzrang)

            For ifeld = 1 To BSz.feldueb

                BSfeldtab(Asc_C(BSfeldueb(ifeld).ebene), i_vers(ifeld)) = ifeld

            Next ifeld

        End If
        csFehlerzeile = idxAbsch

    End Sub

    ''' <summary>
    ''' Resets the thickness pair of every side-1 figure and of every field on both sides to 10000
    ''' and 0, then recomputes each field: side 1 always, side 2 only when the field's kz character
    ''' code exceeds 90. VTMF_ablauf calls it several times, so values are rebuilt from scratch each
    ''' time.
    ''' </summary>
    Public Sub VTMF_Glasdicke()

        Dim idxAbsch As Integer

        idxAbsch = csFehlerzeile
        csFehlerzeile = 6093022

        Dim zaehl As Short
        Dim i As Short

        For zaehl = 1 To BS1z.bldueb
            BS1bldueb(zaehl).eGlasdicke(1) = 10000
            BS1bldueb(zaehl).eGlasdicke(2) = 0
        Next zaehl

        For zaehl = 1 To BSz.feldueb

            For i = 1 To 2
                BSfeldueb(zaehl).eGlasdicke(i, 1) = 10000
                BSfeldueb(zaehl).eGlasdicke(i, 2) = 0
            Next i

            Call VTMF_Glasdicke_Feld(zaehl, 1)

            If Asc_C(BSfeldueb(zaehl).kz) > 90 Then

                Call VTMF_Glasdicke_Feld(zaehl, 2)

            End If

        Next zaehl

        csFehlerzeile = idxAbsch

    End Sub

End Module
