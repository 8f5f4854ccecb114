' Derives eDicke values and iFuellStaerke limits from the SSK and SSH tables, compares BSglas
' sizes and generated filling rectangles with stored values, and records mismatches through the
' ALLG_FEHL_ routines. PRDK_DickeAnSpr follows a BSspr entry's verbindung at one end to the
' pointer of whatever it meets and returns that pointer's eDicke. It uses PRDK_DickeAnSpr_StdPtr
' for BSspr pointers, and PRDK_FehlerAufnehmen turns two such values into one error text. The
' PLSB_ checks that record errors first call ALLG_FEHL_loeschen for their class, then add one
' entry per failing item. Every routine saves csFehlerzeile, sets its own marker and puts the
' saved value back before returning, so the caller's marker survives nested calls.
Imports Telbetra.Construction.Types
Imports Telbetra.Construction.Utility
Imports Telbetra.Framework

Partial Module erf050

    ''' <summary>
    ''' Returns the eDicke of the pointer that BSspr entry piIdx meets at end piLage, or -1 when no
    ''' positive pointer is resolved. psProf receives its sKbez, psVerb the text from
    ''' STDK_Eckverb_Sprosse and piStdPtr the entry's own pointer. piDurchlauf 2 changes both the
    ''' BS0bld lookup and the way PRDK_DickeAnSpr_StdPtr resolves pointers.
    ''' </summary>
    Function PRDK_DickeAnSpr(ByRef piDurchlauf As Short,
                             ByRef piStdPtr As Short,
                             ByRef psVerb As String,
                             ByRef psProf As String,
                             ByRef piSprTyp As Short,
                             ByRef piIdx As Short, ByRef piLage As Short,
                             ByRef BS0z As Tzaehler, ByRef BS0bld() As Tblendrahmen,
                             ByRef BS0prs() As Tprs, ByRef BS0pfueb() As Tkopplungueberblick, ByRef BS0pfteil() As Tkopplungteil, ByRef BS0fz As Tfzaehler,
                             ByRef BS0felds() As Tfeldseite, ByRef BS0einlf() As Short, ByRef BS0einl() As Teinleger) As Single
        Dim d_Return As Single

        Dim iOldErrLine As Integer
        Dim nachbarfeld, verbfeld, prs, einlfeld As Short
        Dim iBldNr, j, k, l, n As Short
        Dim ihp(2) As Short
        Dim eRLw, eRLf As Single
        Dim bGefunden As Boolean

        iOldErrLine = csFehlerzeile
        csFehlerzeile = 6015116

        ' prs starts at 0, so when no branch below sets it the result stays -1 and psProf is left
        ' unchanged.
        d_Return = -1

        piStdPtr = PRDK_DickeAnSpr_StdPtr(piDurchlauf, piIdx)

        ' The first character of the field number, passed through Asc_C, is the BSfeldueb index
        ' checked for bit 64 further down.
        nachbarfeld = Asc_C(Left(BSspr(piIdx).feldnr.ToString, 1))
        verbfeld = BSspr(piIdx).verbindung(1, piLage)
        psVerb = STDK_Eckverb_Sprosse(piIdx, piLage, BSspr, 0, False, False)
        ' verbindung values beyond ±5000 name another BSspr entry: -5003 becomes entry 3, whose
        ' pointer comes from PRDK_DickeAnSpr_StdPtr. Smaller values index BS0felds.
        If Math.Abs(verbfeld) > 5000 Then
            verbfeld = Math.Abs(verbfeld) - 5000
            prs = PRDK_DickeAnSpr_StdPtr(piDurchlauf, verbfeld)
        ElseIf BS0felds(verbfeld).anzeinl > 0 Then
            ' ALLG_EINL_ObersterEinleger reports a hit as index plus 5000, so 5002 reads
            ' BS0einl(2). Any result up to 5000 leaves prs at 0.
            einlfeld = ALLG_EINL_ObersterEinleger((Asc_C(BSspr(piIdx).kz) And 32) > 0, nachbarfeld, verbfeld, 0, BS0fz.einlf + 1, BS0bld, BS0felds, BS0einlf, BS0einl, True, False, 0)
            If einlfeld > 5000 Then
                einlfeld = einlfeld - 5000
                prs = BS0einl(einlfeld).stdptr
            End If
        Else
            ' With bit 64 set, BSurfelds decides. An snr above 1000 is a BS0prs entry (1004 gives
            ' BS0prs(4)), a smaller positive snr is a BS0bld number, and 0 leaves prs unset.
            If Asc_C(BSfeldueb(nachbarfeld).hz) And 64 Then
                If BSurfelds(BS0felds(verbfeld).snr).snr > 0 Then
                    If BSurfelds(BS0felds(verbfeld).snr).snr > 1000 Then
                        j = BSurfelds(BS0felds(verbfeld).snr).snr - 1000
                        prs = BS0prs(j).stdptr
                    Else
                        iBldNr = BSurfelds(BS0felds(verbfeld).snr).snr
                        ' For piDurchlauf 2 the number is first mapped through BS1bld. The BS0bld
                        ' entry with that snr whose side list (iAnzFeld entries of BS2AnlfBld from
                        ' iPtrDaten) contains verbfeld supplies the pointer, and bGefunden ends
                        ' both loops at the first hit.
                        If piDurchlauf = 2 Then
                            k = BS1bld(iBldNr).snr
                            For l = 1 To BS0z.bld
                                If BS0bld(l).snr = k Then
                                    For n = 1 To BS2AnlfIdxBld(l).iAnzFeld
                                        If BS2AnlfBld(BS2AnlfIdxBld(l).iPtrDaten + n - 1).iFeldSeite = verbfeld Then
                                            prs = BS0bld(l).stdptr
                                            bGefunden = True
                                            Exit For
                                        End If
                                    Next
                                    If bGefunden Then Exit For
                                End If
                            Next
                            ' If no BS0bld entry lists the side, a mapped snr above 1000 falls
                            ' back to its BS0prs entry, as in the branch above.
                            If Not bGefunden AndAlso prs = 0 Then
                                If k > 1000 Then
                                    j = k - 1000
                                    prs = BS0prs(j).stdptr
                                End If
                            End If
                        Else
                            prs = BS0bld(iBldNr).stdptr
                        End If
                    End If
                End If
            Else
                ' Without bit 64 the BS0felds side's own stdptr is used.
                prs = BS0felds(verbfeld).stdptr
            End If
        End If

        ' Pointers above 5000 are split into candidates ihp(1) and ihp(2) for BS0prs(j), with j as
        ' set in the BSurfelds branches above. Vonrechtsoderlinks tests a point against that
        ' entry's line: the ex/ey point for piLage 1, otherwise ax/ay. A result of -1 picks
        ' ihp(1); any other result picks ihp(2).
        If prs > 5000 Then
            ALLG_PRS_KUNST_SystemStdPtrLR(j, BS0z, BS0pfueb, BS0pfteil, ihp, 0, 0, 0)

            If piLage = 1 Then
                eRLw = BSspr(piIdx).seiteLiRe(1).ex
                eRLf = BSspr(piIdx).seiteLiRe(1).ey
            Else
                eRLw = BSspr(piIdx).seiteLiRe(1).ax
                eRLf = BSspr(piIdx).seiteLiRe(1).ay
            End If

            If Vonrechtsoderlinks("O", 0, BS0prs(j).koord.ax, BS0prs(j).koord.ay, BS0prs(j).koord.ex, BS0prs(j).koord.ey, eRLw, eRLf) = -1 Then
                prs = ihp(1)
            Else
                prs = ihp(2)
            End If
        End If

        ' SSKhpv gives the name directly and, through iPtrHP, the SSKhp record holding eDicke.
        If prs > 0 Then
            psProf = SSKhpv(prs).sKbez
            d_Return = SSKhp(SSKhpv(prs).iPtrHP).eDicke
        End If

        csFehlerzeile = iOldErrLine

        Return d_Return

    End Function

    ''' <summary>
    ''' Returns the BSspr entry's standard pointer, or 0 when its variant number is not positive or,
    ''' for piDurchlauf 2, STDH_HoleAluVariante finds nothing.
    ''' </summary>
    Function PRDK_DickeAnSpr_StdPtr(ByRef piDurchlauf As Short, ByRef piIdx As Short) As Short
        Dim d_Return As Short

        Dim iOldErrLine As Integer
        Dim iVars, i, stdptr, iVar As Short
        Dim iIndex As Short

        iOldErrLine = csFehlerzeile
        csFehlerzeile = 6015118

        ' Bit 128 of kztyp selects slot 2 of variante and qptr in the user data; otherwise slot 1
        ' is used.
        If Asc_C(BSspr(piIdx).kztyp) And 128 Then
            iVars = 2
        Else
            iVars = 1
        End If

        iIndex = SPR_IndexBenutzerAusBSspr(piIdx)

        iVar = BSsprbenutzer(iIndex).daten.variante(iVars)

        If iVar > 0 Then
            ' piDurchlauf 2 maps the variant through STDH_HoleAluVariante before reading
            ' iStdPtr(1). Other values prefer the entry's own qptr and fall back to the variant's
            ' iStdPtr(1) when that qptr is 0.
            If piDurchlauf = 2 Then
                i = STDH_HoleAluVariante(iVar)
                If i > 0 Then
                    stdptr = SSKsprvar(i).iStdPtr(1)
                End If
            Else
                stdptr = BSsprbenutzer(iIndex).daten.qptr(iVars)
                If stdptr = 0 Then
                    stdptr = SSKsprvar(iVar).iStdPtr(1)
                End If
            End If
        End If

        d_Return = stdptr
        csFehlerzeile = iOldErrLine
        Return d_Return

    End Function

    ''' <summary>
    ''' Builds one text for a mismatch between two eDicke values, e.g. "P1/20 : V  1.5 : P2/18" for
    ''' P1 at 20 against P2 at 18, connection V and eMaxDiff 1.5 from SSKhpf(piIdxf). CStr formats
    ''' the numbers with the current culture.
    ''' </summary>
    Sub PRDK_FehlerAufnehmen(ByRef piKlassNr As Short, ByRef psProf As String, ByRef peDicke As Single, ByRef psProfG As String, ByRef peDickeG As Single, ByRef psVerb As String, ByRef piIdxf As Short,
                         Optional ByRef piFeldNr As Short = 0)

        Dim iOldErrLine As Integer
        Dim sText As String

        iOldErrLine = csFehlerzeile
        csFehlerzeile = 6015120

        sText = String.Empty
        sText = psProf + "/" + CStr(peDicke) + " : " + psVerb + "  " + CStr(SSKhpf(piIdxf).eMaxDiff) + " : " + psProfG + "/" + CStr(peDickeG)

        ' With xiProgramm 1 the entry goes to the caller's class and field. Otherwise it goes to a
        ' fixed class and ALLG_FEHL_auswerten runs at once, so that branch restores csFehlerzeile
        ' itself before Exit Sub.
        If xiProgramm = 1 Then
            ALLG_FEHL_aufnehmen(1, piKlassNr, piFeldNr, sText, 8051, False)
        Else
            ALLG_FEHL_aufnehmen(2, 410, 0, sText, 8004, False)
            ALLG_FEHL_auswerten(0) : csFehlerzeile = iOldErrLine : Exit Sub
        End If

        csFehlerzeile = iOldErrLine
        Exit Sub

    End Sub

    ''' <summary>
    ''' Sets iFuellStaerke(0) and (1) only for fields whose anzsch(1) is 1; other fields keep their
    ''' previous values.
    ''' </summary>
    Sub PLSB_FuellungsStaerkenMinMax()
        Dim iOldErrLine As Integer
        Dim sStr As String
        Dim iFld, k, iVgl As Short
        Dim j As Single
        Dim l_holz As Boolean

        iOldErrLine = csFehlerzeile
        csFehlerzeile = 6015122

        sStr = String.Empty

        l_holz = CSaftmerk.material.IsWoodOrWoodAluminum

        For iFld = 1 To BSz.feldueb
            If BSfeldupd(iFld).anzsch(1) = 1 Then
                ' Both values are cleared first, so a field with no usable table row ends with 0
                ' and 0.
                BSfeldueb(iFld).iFuellStaerke(0) = 0
                BSfeldueb(iFld).iFuellStaerke(1) = 0
                ' When l_holz is set, both values are copied from the SSHvgldicken row returned by
                ' STDH_VglTabDicken, if that row is positive.
                If l_holz Then
                    iVgl = STDH_VglTabDicken(iFld)
                    If iVgl > 0 Then
                        BSfeldueb(iFld).iFuellStaerke(0) = SSHvgldicken(iVgl).iFuellStaerke(0)
                        BSfeldueb(iFld).iFuellStaerke(1) = SSHvgldicken(iVgl).iFuellStaerke(1)
                    End If
                Else
                    ' The field's SSKvg row lists iAnzDi SSKvgdicke values from iPtrVg. This loop
                    ' stores the value just before the first one accepted by STDK_DatenAusVglTab,
                    ' or 0 if the first is accepted. The backward loop stores the last accepted
                    ' value. For 16, 20, 24 with 20 and 24 accepted, the field gets 16 and 24;
                    ' with none accepted both stay 0.
                    For k = 1 To SSKvg(BSfeldueb(iFld).iPtrVgltab).iAnzDi
                        j = SSKvgdicke(SSKvg(BSfeldueb(iFld).iPtrVgltab).iPtrVg + k - 1).eDicke
                        If STDK_DatenAusVglTab(3, 0, BSfeldueb(iFld).iPtrVgltab, j, False) = 1 Then
                            If k = 1 Then
                                BSfeldueb(iFld).iFuellStaerke(0) = 0
                                Exit For
                            Else
                                BSfeldueb(iFld).iFuellStaerke(0) = SSKvgdicke(SSKvg(BSfeldueb(iFld).iPtrVgltab).iPtrVg + k - 2).eDicke
                                Exit For
                            End If
                        End If
                    Next k

                    For k = SSKvg(BSfeldueb(iFld).iPtrVgltab).iAnzDi To 1 Step -1
                        j = SSKvgdicke(SSKvg(BSfeldueb(iFld).iPtrVgltab).iPtrVg + k - 1).eDicke
                        If STDK_DatenAusVglTab(3, 0, BSfeldueb(iFld).iPtrVgltab, j, False) = 1 Then
                            BSfeldueb(iFld).iFuellStaerke(1) = j
                            Exit For
                        End If
                    Next k
                End If
            End If
        Next iFld

        csFehlerzeile = iOldErrLine
        Exit Sub

    End Sub

    ''' <summary>
    ''' Returns True when product piIdx was evaluated by rules but has no eVglGroesse(0). It also
    ''' returns True when limit checking is on and BSglas width or height differs from eVglGroesse
    ''' by more than 1. With checking off, the result is False regardless of size.
    ''' </summary>
    Function PLSB_Glas_MassAenderung(piIdx As Short, piGlasNr As Short, Optional piIdxAkt As Short = 0) As Boolean
        Dim d_Return As Boolean

        Dim iOldErrLine As Integer

        iOldErrLine = csFehlerzeile
        csFehlerzeile = 6015124

        If gtGlasProdukt(piIdx).bAuswertProduktRegeln AndAlso gtGlasProdukt(piIdx).eVglGroesse(0) = 0 Then
            'Glas gefunden aber nicht Passend
            d_Return = True
        ElseIf gtGlasProdukt(piIdx).tGrz.bCheckGrenzen = False Then
            d_Return = False
        ElseIf Math.Abs(BSglas(piGlasNr).breite - gtGlasProdukt(piIdx).eVglGroesse(0)) > 1 OrElse Math.Abs(BSglas(piGlasNr).hoehe - gtGlasProdukt(piIdx).eVglGroesse(1)) > 1 Then
            d_Return = True
        Else
            ' Within tolerance, a positive piIdxAkt repeats the comparison against that product
            ' and returns True on a difference above 1; otherwise the result is False.
            If piIdxAkt > 0 Then
                If Math.Abs(BSglas(piGlasNr).breite - gtGlasProdukt(piIdxAkt).eVglGroesse(0)) > 1 OrElse Math.Abs(BSglas(piGlasNr).hoehe - gtGlasProdukt(piIdxAkt).eVglGroesse(1)) > 1 Then
                    d_Return = True 'GlasNr zwischengespeichert
                End If
            Else
                d_Return = False
            End If
        End If

        csFehlerzeile = iOldErrLine
        Return d_Return

    End Function

    ''' <summary>
    ''' For each field whose first BSglasupd entry has bHatTuerFuellung and a fuptr, regenerates the
    ''' filling rectangles into BS0gf and compares them with the sizes stored in BSfuellflg. Any
    ''' mismatch records one entry for the field, after the class was passed to ALLG_FEHL_loeschen.
    ''' </summary>
    Sub PLSB_FertigFuellungPruefen()
        Dim iOldErrLine As Integer
        Dim iFld, iFFlg, iFuellungVariante, iExtrudierung, iAblord As Short
        Dim l_fehler As Boolean
        Dim BS0gf(1, 4) As bildkoord
        Dim eRelA(1, 3) As Single
        Dim eRelE(1, 3) As Single
        Dim eOeB(1, 3) As Single
        Dim eBKR(3), eBKR1(3) As Single

        iOldErrLine = csFehlerzeile
        csFehlerzeile = 6015126

        Initialize(BS0gf)

        Dim iKlasse As Short
        iKlasse = ALLG_FEHL_KlassNr(35, 63)
        ALLG_FEHL_loeschen(5, iKlasse, iKlasse, 0, 8052)

        For iFld = 1 To BSz.feldueb
            If BSfeldupd(iFld).anzsch(1) = 1 AndAlso BSfeldueb(iFld).gptr(1) > 0 Then
                If BSglasupd(BSfeldueb(iFld).gptr(1)).bHatTuerFuellung Then
                    If BSglasupd(BSfeldueb(iFld).gptr(1)).fuptr > 0 Then
                        l_fehler = False
                        ' Only data with bit 8 set in sFuellkz is compared. For other data
                        ' l_fehler stays False, because it was reset for this field.
                        If Asc_C(BSfuellDaten(BSglasupd(BSfeldueb(iFld).gptr(1)).fuptr).sFuellkz) And 8 Then
                            ' ebene and rang are concatenated as text to find the BSfuellflg
                            ' entry. When the result is 0, the rectangles are still generated but
                            ' nothing is compared.
                            iFFlg = FLLG_SucheTuerFuellungsFeld(BSfeldueb(iFld).ebene & BSfeldueb(iFld).rang)
                            If iFFlg > 0 Then
                                iFuellungVariante = BSfuellflg(iFFlg).iFuellVariante
                            End If

                            ' AufsatzWerte fills eRelA, eRelE and eOeB, which AufrufWerte then
                            ' reads to build BS0gf, so this call must come first.
                            FLLG_FuellungsGenerator_AufsatzWerte(1, iFld, eRelA, eRelE, eOeB)

                            FLLG_FuellungsGenerator_AufrufWerte(1, iExtrudierung, iAblord, eBKR, eBKR1, iFld, eRelA, eRelE, eOeB, BS0gf, True, iFuellungVariante)
                            If iFFlg > 0 Then
                                ' Row 0 of iBrHoe is checked against BS0gf(1, 2), row 1 against
                                ' (1, 1) and row 2 against (1, 0), with column 0 as ex - ax and
                                ' column 1 as ey - ay. Row 2 is only checked when the stored value
                                ' is above 1, and all comparisons are exact, with no tolerance.
                                If BSfuellflg(iFFlg).iBrHoe(0, 0) <> BS0gf(1, 2).ex - BS0gf(1, 2).ax Then
                                    l_fehler = True
                                ElseIf BSfuellflg(iFFlg).iBrHoe(0, 1) <> BS0gf(1, 2).ey - BS0gf(1, 2).ay Then
                                    l_fehler = True
                                ElseIf BSfuellflg(iFFlg).iBrHoe(1, 0) <> BS0gf(1, 1).ex - BS0gf(1, 1).ax Then
                                    l_fehler = True
                                ElseIf BSfuellflg(iFFlg).iBrHoe(1, 1) <> BS0gf(1, 1).ey - BS0gf(1, 1).ay Then
                                    l_fehler = True
                                ElseIf BSfuellflg(iFFlg).iBrHoe(2, 0) > 1 AndAlso
                                    BSfuellflg(iFFlg).iBrHoe(2, 0) <> BS0gf(1, 0).ex - BS0gf(1, 0).ax Then
                                    l_fehler = True
                                ElseIf BSfuellflg(iFFlg).iBrHoe(2, 1) > 1 AndAlso
                                    BSfuellflg(iFFlg).iBrHoe(2, 1) <> BS0gf(1, 0).ey - BS0gf(1, 0).ay Then
                                    l_fehler = True
                                End If
                            End If
                        End If
                        ' Program mode 1 records the field under the class computed above; other
                        ' modes use a fixed class and evaluate at once.
                        If l_fehler Then
                            If xiProgramm = 1 Then
                                ALLG_FEHL_aufnehmen(1, iKlasse, iFld, "", 8052, False)
                            Else
                                ALLG_FEHL_aufnehmen(2, 400, iFld, "", 8007, False)
                                ALLG_FEHL_auswerten(0)
                            End If
                        End If
                    End If
                End If
            End If
        Next iFld

        csFehlerzeile = iOldErrLine
        Exit Sub
    End Sub

    ''' <summary>
    ''' Returns True at the first field that meets the same field, BSglasupd and fuptr conditions
    ''' that PLSB_FertigFuellungPruefen requires, so False means that routine has nothing to
    ''' compare.
    ''' </summary>
    Function PLSB_PruefeObFertigFuellungPruefen() As Boolean
        Dim d_Return As Boolean

        Dim iOldErrLine As Integer
        Dim iFld As Short

        iOldErrLine = csFehlerzeile
        csFehlerzeile = 6015128

        d_Return = False

        For iFld = 1 To BSz.feldueb
            If BSfeldupd(iFld).anzsch(1) = 1 AndAlso BSfeldueb(iFld).gptr(1) > 0 Then
                If BSglasupd(BSfeldueb(iFld).gptr(1)).bHatTuerFuellung Then
                    If BSglasupd(BSfeldueb(iFld).gptr(1)).fuptr > 0 Then
                        d_Return = True
                        Exit For
                    End If
                End If
            End If
        Next iFld

        csFehlerzeile = iOldErrLine

        Return d_Return
    End Function

    ''' <summary>
    ''' For each BSspr entry of type 2, 4 or 5 whose kz is not "F", compares its per-side eDicke
    ''' with that of the first BSglasleiste values found for the BSglas of its field. It records the
    ''' BSglas number when the BSspr value is larger on either side. pbHolz True reads the SSH
    ''' tables and gtGlasLeiste; False reads the SSK tables.
    ''' </summary>
    Sub PLSB_PruefeAufgeklebteSprossen(pbHolz As Boolean)
        Dim iOldErrLine As Integer
        Dim iSpr, nachbarfeld, idx0, iVar, iVars, j, iGll, iGlasnr, iSeitenNr As Short
        Dim eSprHDi(1) As Single
        Dim eGllHDi(1) As Single
        Dim iKlasse As Short
        Dim iTyp As Short

        iOldErrLine = csFehlerzeile
        csFehlerzeile = 6015128

        iKlasse = ALLG_FEHL_KlassNr(48, 98)
        ALLG_FEHL_loeschen(1, iKlasse, iKlasse, 0, 0)

        For iSpr = 1 To BSz.sprosse
            If BSspr(iSpr).kz <> "F" Then
                iTyp = ALLG_SprossenTyp(iSpr)
                If iTyp = 2 OrElse iTyp = 4 OrElse iTyp = 5 Then
                    nachbarfeld = Asc_C(Left(BSspr(iSpr).feldnr.Value, 1))
                    If Asc_C(BSspr(iSpr).kztyp) And 128 Then
                        iVars = 2
                    Else
                        iVars = 1
                    End If

                    idx0 = SPR_IndexBenutzerAusBSspr(iSpr)
                    iVar = BSsprbenutzer(idx0).daten.variante(iVars)

                    ' Index 0 is read from qptr2 or iStdPtr(2), and index 1 from qptr1, the
                    ' entry's own qptr or iStdPtr(1). Below, index 0 is paired with BSglasleiste
                    ' iStdPtr(1) and index 1 with iStdPtr(2).
                    If pbHolz Then
                        'holz
                        If iTyp = 2 Then
                            'Glasspross HDicke pro Seite
                            eSprHDi(0) = SSHsprgq(SSHsprvar(iVar).qptr2).eDicke(1)
                            eSprHDi(1) = SSHsprgq(SSHsprvar(iVar).qptr1).eDicke(1)
                        Else
                            eSprHDi(0) = SSHsprq(SSHsprvar(iVar).qptr2).eDicke(1)
                            eSprHDi(1) = SSHsprq(SSHsprvar(iVar).qptr1).eDicke(1)
                        End If
                    Else
                        'alu
                        eSprHDi(0) = SSKhp(SSKhpv(SSKsprvar(iVar).iStdPtr(2)).iPtrHP).eDicke
                        ' A qptr of the entry's own overrides the variant's iStdPtr(1), just as
                        ' PRDK_DickeAnSpr_StdPtr does when piDurchlauf is not 2.
                        If BSsprbenutzer(idx0).daten.qptr(iVars) > 0 Then
                            eSprHDi(1) = SSKhp(SSKhpv(BSsprbenutzer(idx0).daten.qptr(iVars)).iPtrHP).eDicke
                        Else
                            eSprHDi(1) = SSKhp(SSKhpv(SSKsprvar(iVar).iStdPtr(1)).iPtrHP).eDicke
                        End If
                    End If

                    iGlasnr = FLLG_SucheScheibeZumSprossenfeld(SPR_indexfeldnummer(BSspr(iSpr).feldnr.Value, ((Asc_C(BSspr(iSpr).kz) And 32) > 0), BSsprbenutzer(idx0).daten.bUeberlappend))
                    ' Both values are reset for each BSspr entry, so a BSglas without matching
                    ' BSgllfeld rows keeps 0 and the check below cannot fire.
                    eGllHDi(0) = 0 : eGllHDi(1) = 0
                    ' Only the first BSgllfeld row with bit 1 of sKz clear and this BSglas number
                    ' is used. Its BSglasleiste entries form a ring through iWptr that starts at
                    ' iPtrSeite and must lead back to it. The walk stops at the first entry giving
                    ' a positive value on either side.
                    For iGll = 1 To BSz.iGllfeld
                        If (Asc_C(BSgllfeld(iGll).sKz) And 1) = 0 AndAlso BSgllfeld(iGll).iGlasNr = iGlasnr Then
                            'Gllleisten mit erstem als Referenz und KlReferenz und linking(Folge) einzeln checken
                            iSeitenNr = BSgllfeld(iGll).iPtrSeite
                            j = iSeitenNr
                            Do
                                ' Pointers of 0 or of 10000 and above are not read from the
                                ' tables.
                                If BSglasleiste(j).iStdPtr(1) > 0 AndAlso BSglasleiste(j).iStdPtr(1) < 10000 Then
                                    If pbHolz Then
                                        eGllHDi(0) = gtGlasLeiste(BSglasleiste(j).iStdPtr(1)).eFDickeTaw
                                    Else
                                        eGllHDi(0) = SSKgll(BSglasleiste(j).iStdPtr(1)).eDicke
                                    End If
                                End If

                                If BSglasleiste(j).iStdPtr(2) > 0 AndAlso BSglasleiste(j).iStdPtr(2) < 10000 Then
                                    If pbHolz Then
                                        eGllHDi(1) = gtGlasLeiste(BSglasleiste(j).iStdPtr(2)).eFDickeTaw
                                    Else
                                        eGllHDi(1) = SSKgll(BSglasleiste(j).iStdPtr(2)).eDicke
                                    End If
                                End If

                                If eGllHDi(0) > 0 OrElse eGllHDi(1) > 0 Then
                                    Exit Do
                                End If
                                j = BSglasleiste(j).iWptr
                            Loop While j <> iSeitenNr
                            Exit For

                        End If
                    Next iGll

                    ' Example: a BSspr value of 4 against 3 on the same side records the BSglas;
                    ' equal values or a 0 on either side do not.
                    If (eSprHDi(0) > 0 AndAlso eGllHDi(0) > 0 AndAlso eSprHDi(0) > eGllHDi(0)) OrElse
                        (eSprHDi(1) > 0 AndAlso eGllHDi(1) > 0 AndAlso eSprHDi(1) > eGllHDi(1)) Then
                        ALLG_FEHL_aufnehmen(1, iKlasse, iGlasnr, "", 8141, False)
                    End If

                End If
            End If
        Next iSpr

        csFehlerzeile = iOldErrLine
        Exit Sub
    End Sub

    ''' <summary>
    ''' Records each positive index in giHolzPfCh (entries 1 to giAnzHolzPfCh) when bit 4 of kz is
    ''' clear in both BS1prs and BS2prs. The class was first passed to ALLG_FEHL_loeschen.
    ''' </summary>
    Sub PLSB_PfostenBreitenU()

        Dim iOldErrLine As Integer
        Dim j, iKlasse As Short

        iOldErrLine = csFehlerzeile
        csFehlerzeile = 6015130

        iKlasse = ALLG_FEHL_KlassNr(11, 107)
        ALLG_FEHL_loeschen(1, iKlasse, iKlasse, 0, 0)

        For j = 1 To giAnzHolzPfCh
            If giHolzPfCh(j) > 0 Then
                If (Asc_C(BS1prs(giHolzPfCh(j)).kz) And 4) = 0 AndAlso (Asc_C(BS2prs(giHolzPfCh(j)).kz) And 4) = 0 Then
                    ALLG_FEHL_aufnehmen(1, iKlasse, giHolzPfCh(j), "", 8243, False)
                End If
            End If
        Next j

        csFehlerzeile = iOldErrLine
        Exit Sub
    End Sub

End Module
