' Builds sash field sides from the UR side chains and derives their offset outer contours: the
' main chain in BS1felds, a second composite chain, and the aluminium chain in BS2felds.
' MBFL_InitundAussen drives the run. MBFL_init clears and rebuilds side records, updates and
' inserts according to the letters of the entry string, and MBFL_ebenenurfeld fills the level
' references. Then MBFL_aussen, MBFL_aussenkorrektur, MBFL_aussenVerbund and MBFL_aussenHolzAlu
' compute the contours in that order. Each contour routine walks a circular chain, offsets two
' neighbouring sides by their widths, lets Verschiebungsschnitt intersect them and writes the
' rounded corner into the end of one side and the start of the next. All routines share the global
' record arrays and the csFehlerzeile marker, which each routine saves, replaces with its own ID
' and restores before leaving, and the driver reads xbDirektfehler after every contour step.
Imports System.Math
Imports Telbetra.Construction.Types
Imports Telbetra.Construction.Text.StringTools
Imports Telbetra.Construction.Utility

Public Module erf262
    'Trennes Module von ERF260 um Ausdehnung der Module diesese Namensraums zu vermeiden/verringern

    Const klModul As Short = 6095     ' Nummer des Moduls
    ''' <summary>
    ''' Base for the routine IDs written to csFehlerzeile; each routine adds its own offset, e.g.
    ''' MBFL_aussen uses klModulID + 2 and MBFL_aussen_Flucht_Ok klModulID + 74.
    ''' </summary>
    Const klModulID As Integer = 6095000

    ' Bestimmung der Außenkontur für MB-FL
    Sub MBFL_aussen(ByVal piFeldNr As Short, ByVal psKz As String, ByVal psHz As String, ByVal piStulpfolge As Short, ByRef piUrAnz As Short, ByRef piUrPtr As Short, ByRef piFptr As Short)
        ' Computes the outer contour of one sash field in BS1felds from its UR sides. A
        ' single-side field only gets a shrunken arc and shifted end points. Otherwise both chains
        ' are walked in step: each UR side and its successor get an offset width, and
        ' Verschiebungsschnitt joins the two offset lines into the corner stored on the matching
        ' sash sides. If a corner cannot be formed, one side is marked and the whole walk
        ' restarts; if no side qualifies, error 219 is recorded and the routine leaves. Finally,
        ' arc sides get their course recomputed from the new end points.
        Const klUnterProgrammID As Integer = klModulID + 2
        ' The caller's csFehlerzeile is kept here and written back before every exit, so after
        ' return the caller's ID is in place again.
        Dim klsFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = klUnterProgrammID
        ' ilIdx and ilNachUr walk the UR chain, while ilKfidx and ilOldKfidx walk the sash chain
        ' at the same position; ilOldKfidx is the successor sash side, whatever its name suggests.
        Dim ilNachUr, ilIdx, ilKfidx, ilOldKfidx, ilErg, j, k, ilStdPtr, ilDummy As Short
        Dim ilStd(2) As Short
        Dim ilHP As Short
        Dim blFlggref, blEnde, blHolz As Boolean
        Dim rlBreiteRef, rlBreiteKfid, rlBreiteStdKfid As Single
        Dim llAussen(3), llAussenOld(3) As Single

        ' blHolz holds when psKz is found in "HhU", e.g. "H" or "U". It decides whether the
        ' standard pointer comes from the side's iStdA or from stdptr or the PRS record.
        ' MBFL_EinstandimRahmen and MBFL_EinstandStulp apply the same test.
        If InStr("HhU", psKz) > 0 Then
            blHolz = True       'Unterschiedliche Bestimmung der Standardbreiten
        End If

        ' Bit 64 of the first character of psHz. When it is set, frame sides use their width plus
        ' the eVschM shift only, without insert widths or Einstand, and MBFL_EinstandimRahmen
        ' returns 0 for this flag anyway.
        blFlggref = (Asc_C(psHz) And 64) = 64

        ' A one-side field is treated as a closed arc standing on the transom point. There is no
        ' neighbour to intersect with, so the arc and both end points are offset by the same
        ' amount and the routine returns.
        If piUrAnz = 1 Then
            If blFlggref Then
                'Links--> salt und umgekehrt 
                rlBreiteRef = BSurfelds(piUrPtr).breite
            Else
                If blHolz Then
                    'Standardbreite in der Aussenkontur addieren - Holz: Stulp im Flügel
                    ilStdPtr = BS1felds(piFptr).iStdA
                Else
                    'Standardbreite in der Aussenkontur addieren - Holz: Stulp im Rahmen
                    ilStdPtr = BS1felds(piFptr).stdptr
                End If

                ' Offset = UR width minus the Einstand found for the standard pointer; e.g. breite
                ' 60 and an Einstand of 12 give 48.
                rlBreiteRef = BSurfelds(piUrPtr).breite - MBFL_EinstandimRahmen(psKz, blFlggref, ilStdPtr, piFptr)
            End If

            ' With a non-zero achsmass the contour is not offset at all; MBFL_neuerbogen likewise
            ' keeps the original radius in that case.
            If CSaftmerk.achsmass <> 0 Then rlBreiteRef = 0

            'Aussenkontur bestimmen (Halbkreis auf dem Kämpferpunkt stehend)
            BS1felds(piFptr).ptr = MBFL_neuerbogen(BSurfelds(piUrPtr).ptr, rlBreiteRef, "i")
            ' ptr now holds a fresh arc record whose radius is the UR radius minus rlBreiteRef
            ' (type "i" subtracts). iPtrI is set to the same record, so both fields refer to one
            ' arc.
            BS1felds(piFptr).iPtrI = BS1felds(piFptr).ptr

            BS1felds(piFptr).aussen = BSurfelds(piUrPtr).aussen.Clone
            ' Only the x ends move inward, while ay and ey keep the UR values. With UR ax 0, ex
            ' 1000 and an offset of 48, the sash side runs from 48 to 952.
            BS1felds(piFptr).aussen.ax = BSurfelds(piUrPtr).aussen.ax + rlBreiteRef
            BS1felds(piFptr).aussen.ex = BSurfelds(piUrPtr).aussen.ex - rlBreiteRef
            csFehlerzeile = klsFehlerzeile  'ReDim-Preserve-Bug
            Exit Sub
        End If

        ' The outer loop repeats the full walk whenever a corner failed and a side was marked (bit
        ' 4 on the UR side, 39 on the sash side). blEnde stays True only when a pass completes
        ' without such a marking, so each restart sees the markings set by the previous pass.
        Do 'Bis das Ende der Kette erreicht ist
            blEnde = True
            k = piUrPtr
            ilIdx = k
            ' A start side with bit 4 set is skipped by moving to its successor. k then records
            ' the real start, and the inner loop ends when the walk returns to it.
            If (Asc_C(BSurfelds(ilIdx).kz) And 4) = 4 Then 'Geschlossen
                ilIdx = Nachfolgerurflg(ilIdx, 4) 'Am Nachfolger weitermachen
                k = ilIdx
            End If

            ilKfidx = piFptr
            ' The sash chain start is skipped in the same way, so ilIdx and ilKfidx describe the
            ' same position in both chains.
            If (Asc_C(BS1felds(ilKfidx).kz) And 4) = 4 Then
                ilKfidx = Nachfolgerflg(ilKfidx, 4, BS1felds, False)
            End If

            Do
                ' ilNachUr and ilOldKfidx are the successors in the UR and sash chains; each inner
                ' pass handles the corner between the current side and these successors.
                ilNachUr = Nachfolgerurflg(ilIdx, 4)   'Überlegung, da Geschlossen gegebenenfalls unnötig!!!
                ilOldKfidx = Nachfolgerflg(ilKfidx, 4, BS1felds, False)
                'Rahmen oder Kämpfer
                If (Asc_C(BSurfelds(ilIdx).kz) And 128) = 0 Then
                    ' Frame or transom side (UR bit 128 clear). j is the sign VTMF_VorzeichenVschM
                    ' returns for this side and is applied to its eVschM shift.
                    j = VTMF_VorzeichenVschM(ilIdx)
                    If blFlggref Then   'Links--> salt und umgekehrt 
                        rlBreiteRef = BSurfelds(ilIdx).breite + j * BSurfelds(ilIdx).eVschM
                    Else
                        ' Without the bit-64 flag, the offset also adds the width of the inserts
                        ' at this side and subtracts the Einstand. Example: breite 70, j -1,
                        ' eVschM 5, insert 10 and Einstand 15 give 70 - 5 + 10 - 15 = 60.
                        rlBreiteStdKfid = MBBE_EinlegerBreite(1, ilIdx, BS1fz, BS1bldfelds, BS1bldfeldsteil, False, 0, 0, 0, False)

                        If blHolz Then
                            'Standardbreite in der Aussenkontur addieren - Holz: Stulp im Flügel
                            ilStdPtr = BS1felds(ilKfidx).iStdA
                        Else
                            'Standardbreite in der Aussenkontur addieren - Holz: Stulp im Rahmen
                            ilStdPtr = BS1felds(ilKfidx).stdptr

                            'Falze der obersten Einleger (selber Bild, keine Schnittlinie) auf den Falz übertragen
                            ilHP = MBBE_ObersterEinlegerKunst(ilIdx, piFeldNr)

                            ' When MBBE_ObersterEinlegerKunst finds a topmost insert, its fold
                            ' code from the profile tables overwrites the UR side's eFalz.
                            If ilHP > 0 Then
                                BSurfelds(ilIdx).eFalz = SSKhpfakz(SSKhp(SSKhpv(BS1einl(ilHP).stdptr).iPtrHP).iPtrFalzKz(1)).eBiFalzFlg
                            End If
                        End If

                        rlBreiteRef = BSurfelds(ilIdx).breite + j * BSurfelds(ilIdx).eVschM + rlBreiteStdKfid - MBFL_EinstandimRahmen(psKz, blFlggref, ilStdPtr, ilKfidx)
                    End If
                Else    'Stulp
                    If blHolz Then
                        'Standardbreite in der Aussenkontur addieren - Holz: Stulp im Flügel
                        ilStdPtr = BS1felds(ilKfidx).iStdA
                    Else
                        'Standardbreite in der Aussenkontur addieren - Holz: Stulp im Rahmen
                        ilStdPtr = BS1prs(BSurfelds(ilIdx).snr - 1000).stdptr
                    End If

                    ' Stulp side: the offset is the negated MBFL_EinstandStulp value, e.g. a
                    ' returned -26 yields an offset of 26.
                    rlBreiteRef = -MBFL_EinstandStulp(psKz, psHz, piStulpfolge, ilStdPtr, ilKfidx)
                End If

                ' Same width rules for the successor side, using the successor sash side's
                ' standard pointer. rlBreiteStdKfid is recomputed here, so the value from the
                ' current side is not carried over.
                If (Asc_C(BSurfelds(ilNachUr).kz) And 128) = 0 Then
                    j = VTMF_VorzeichenVschM(ilNachUr)
                    If blFlggref Then
                        rlBreiteKfid = BSurfelds(ilNachUr).breite + j * BSurfelds(ilNachUr).eVschM
                    Else
                        rlBreiteStdKfid = MBBE_EinlegerBreite(1, ilNachUr, BS1fz, BS1bldfelds, BS1bldfeldsteil, False, 0, 0, 0, False)

                        If blHolz Then
                            'Standardbreite in der Aussenkontur addieren - Holz: Stulp im Flügel
                            ilStdPtr = BS1felds(ilOldKfidx).iStdA
                        Else
                            'Standardbreite in der Aussenkontur addieren - Holz: Stulp im Rahmen
                            ilStdPtr = BS1felds(ilOldKfidx).stdptr

                            'Falze der obersten Einleger (selber Bild, keine Schnittlinie) auf den Falz übertragen
                            ilHP = MBBE_ObersterEinlegerKunst(ilNachUr, piFeldNr)

                            If ilHP > 0 Then
                                BSurfelds(ilNachUr).eFalz = SSKhpfakz(SSKhp(SSKhpv(BS1einl(ilHP).stdptr).iPtrHP).iPtrFalzKz(1)).eBiFalzFlg
                            End If
                        End If

                        rlBreiteKfid = BSurfelds(ilNachUr).breite + j * BSurfelds(ilNachUr).eVschM + rlBreiteStdKfid - MBFL_EinstandimRahmen(psKz, blFlggref, ilStdPtr, ilOldKfidx)
                    End If
                Else    'Stulp
                    If blHolz Then
                        'Standardbreite in der Aussenkontur addieren - Holz: Stulp im Flügel
                        ilStdPtr = BS1felds(ilOldKfidx).iStdA
                    Else
                        'Standardbreite in der Aussenkontur addieren - Holz: Stulp im Rahmen
                        ilStdPtr = BS1prs(BSurfelds(ilNachUr).snr - 1000).stdptr
                    End If

                    rlBreiteKfid = -MBFL_EinstandStulp(psKz, psHz, piStulpfolge, ilStdPtr, ilOldKfidx)
                End If

                'Gelenkfuge bei schrägem Verbinder
                If (Asc_C(BSurfelds(ilIdx).kz) And 2) = 2 Then
                    ' For a UR side with bit 2, bit 128 of merkmal9 and the reference point
                    ' gtSpezDat.eVx/eVy are set just before the following Verschiebungsschnitt
                    ' call. The bit is cleared again right after that call, whether or not the
                    ' side had bit 2.
                    With CSaftmerk
                        ALLG_SetzeBit(.merkmal9, 128, 1)
                    End With

                    'Vor jeder Verschiebungsberechnung muß Merker gesetzt sein, da im Holz
                    'nur eine Fläge pro Feld möglich ist. Erst später muß der Verbidner=1 betrachtet werden.
                    gtSpezDat.eVx = BSurfelds(ilIdx).aussen.ax
                    gtSpezDat.eVy = BSurfelds(ilIdx).aussen.ay
                End If

                ' Intersects the current side offset by rlBreiteRef with the successor offset by
                ' rlBreiteKfid. A result of 1 means success, and the corner is read from
                ' llAussen(1) as x and llAussenOld(1) as y.
                ilErg = Verschiebungsschnitt(" ", BSurfelds(ilIdx).typ, BSurfelds(ilIdx).kurs, BSurfelds(ilIdx).aussen, BSurfelds(ilIdx).ptr, rlBreiteRef, BSurfelds(ilNachUr).typ, BSurfelds(ilNachUr).kurs, BSurfelds(ilNachUr).aussen, BSurfelds(ilNachUr).ptr, rlBreiteKfid, 0, llAussen, llAussenOld, ilDummy, ilStd)

                With CSaftmerk
                    ALLG_SetzeBit(.merkmal9, 128, 0)
                End With

                ' The rounded pair is written unchanged to the end of one side and the start of
                ' the next, so both sides share exactly the same corner.
                llAussen(1) = ALLG_Runden(llAussen(1), 3)
                llAussenOld(1) = ALLG_Runden(llAussenOld(1), 3)

                ' Result 1 stores the corner on both sash sides. Otherwise a side to drop is
                ' chosen in this order: the current side with UR bit 1 or 2; the successor with
                ' bit 1 or 2; an arc current side before a straight odd-course successor; a
                ' straight odd-course current side before an arc successor. The chosen side gets
                ' bit 4 on its UR record and 39 on its sash record, and the walk restarts.
                If ilErg = 1 Then
                    BS1felds(ilKfidx).aussen.ex = llAussen(1)
                    BS1felds(ilKfidx).aussen.ey = llAussenOld(1)

                    BS1felds(ilOldKfidx).aussen.ax = llAussen(1)
                    BS1felds(ilOldKfidx).aussen.ay = llAussenOld(1)
                Else
                    'Wenn keine Verschiebung möglich ist, wird die Suche abgebrochen!
                    If (Asc_C(BSurfelds(ilIdx).kz) And 3) > 0 Then
                        blEnde = False
                        ALLG_SetzeBit(BSurfelds(ilIdx).kz, 4, 1)
                        ALLG_SetzeBit(BS1felds(ilKfidx).kz, 39, 1)
                        Exit Do
                    ElseIf (Asc_C(BSurfelds(ilNachUr).kz) And 3) > 0 Then
                        blEnde = False
                        ALLG_SetzeBit(BSurfelds(ilNachUr).kz, 4, 1)
                        ALLG_SetzeBit(BS1felds(ilOldKfidx).kz, 39, 1)
                        Exit Do
                    ElseIf BSurfelds(ilIdx).typ <> "l" And InStr("l1,l3,l5,l7", BSurfelds(ilNachUr).typ.ToString & BSurfelds(ilNachUr).kurs.ToString) > 0 Then 'Nur bei Gerade möglich
                        blEnde = False
                        ALLG_SetzeBit(BSurfelds(ilIdx).kz, 4, 1)
                        ALLG_SetzeBit(BS1felds(ilKfidx).kz, 39, 1)
                        Exit Do
                    ElseIf InStr("l1,l3,l5,l7", BSurfelds(ilIdx).typ.ToString & BSurfelds(ilIdx).kurs.ToString) > 0 And BSurfelds(ilNachUr).typ <> "l" Then 'Nur bei Gerade möglich
                        blEnde = False
                        ALLG_SetzeBit(BSurfelds(ilNachUr).kz, 4, 1)
                        ALLG_SetzeBit(BS1felds(ilOldKfidx).kz, 39, 1)
                        Exit Do
                    Else
                        ' No side may be dropped: error 219 is recorded and the routine returns
                        ' with the contour only partly computed.
                        ALLG_FEHL_aufnehmen(2, 400, 0, String.Empty, 219, False)
                        csFehlerzeile = klsFehlerzeile  'ReDim-Preserve-Bug
                        Exit Sub
                    End If
                End If

                ' Arc sides get their own offset arc with the same offset. The side type is
                ' passed, so type "a" enlarges the radius and any other type reduces it.
                If BSurfelds(ilIdx).typ <> "l" Then
                    BS1felds(ilKfidx).ptr = MBFL_neuerbogen(BSurfelds(ilIdx).ptr, rlBreiteRef, BSurfelds(ilIdx).typ.ToString)
                    BS1felds(ilKfidx).iPtrI = BS1felds(ilKfidx).ptr
                End If

                ' Both chains advance together; the inner loop ends after handling the corner back
                ' to the start side.
                ilIdx = ilNachUr
                ilKfidx = ilOldKfidx
            Loop Until ilIdx = k

        Loop Until blEnde = True

        ' After all corners are set, the course of every non-straight sash side is recomputed by
        ' Richtung from its new end points, again starting after a skipped start side.
        ilKfidx = piFptr
        k = piFptr

        If (Asc_C(BS1felds(ilKfidx).kz) And 4) = 4 Then  'Geschloessen
            ilKfidx = Nachfolgerflg(ilKfidx, 4, BS1felds, False)   'Am Nachfolger die Richtung bestimmen
            k = ilKfidx
        End If

        Do
            If BS1felds(ilKfidx).typ <> "l" Then
                BS1felds(ilKfidx).kurs = Richtung(BS1felds(ilKfidx).aussen.ax, BS1felds(ilKfidx).aussen.ay, BS1felds(ilKfidx).aussen.ex, BS1felds(ilKfidx).aussen.ey, 0)
            End If

            ilKfidx = Nachfolgerflg(ilKfidx, 4, BS1felds, False)
        Loop Until ilKfidx = k
        csFehlerzeile = klsFehlerzeile  'ReDim-Preserve-Bug
    End Sub

    'Bestimmung der Außenkontur von Holz-Alu- oder Alu-Holz-Systemen
    Sub MBFL_aussenHolzAlu(ByRef piFeldNr As Short)
        ' Derives the aluminium chain in BS2felds from the wood chain in BS1felds of the same
        ' field. Each side is offset by MBFL_EinstandFeldbeiHolzAlu, neighbouring offset sides are
        ' intersected, and the corner is stored in BS2felds at the same indices, so both arrays
        ' must be indexed alike. Unlike MBFL_aussen, a failed corner is not retried: error 219 is
        ' recorded and the routine returns.
        Const klUnterProgrammID As Integer = klModulID + 4
        Dim klsFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = klUnterProgrammID
        Dim ilDummy As Short
        Dim ilStd2(2) As Short
        Dim rlAussen(3), rlAussenOld(3) As Single
        Dim rlHolzbreite, rlAluBreite As Single
        Dim ilStd, ilErg, ild, ilSP, ilIdx As Short
        Dim psHz As String = String.Empty
        ' hz is passed on as a one-character string because MBFL_EinstandFeldbeiHolzAlu tests its
        ' bit 64 through Asc_C.
        Dim typ As Char = BSfeldueb(piFeldNr).hz

        psHz = typ.ToString

        'Einstieg Holzteil
        ilIdx = BSfeldueb(piFeldNr).fptr(1)

        ' A single-side field only gets a new arc, the wood arc shrunk by the wood offset; its
        ' BS2felds end points are not changed here.
        If BSfeldueb(piFeldNr).anz = 1 Then
            rlHolzbreite = MBFL_EinstandFeldbeiHolzAlu(psHz, piFeldNr, ilIdx)

            BS2felds(ilIdx).ptr = MBFL_neuerbogen(BS1felds(ilIdx).ptr, rlHolzbreite, "i")
            BS2felds(ilIdx).iPtrI = BS2felds(ilIdx).ptr

            csFehlerzeile = klsFehlerzeile  'ReDim-Preserve-Bug
            Exit Sub
        End If

        ilSP = ilIdx
        ild = ilSP

        ' First full round over wptr: every BS1 side with bit 4 marks its BS2 counterpart with 39,
        ' so sides dropped in the wood contour are marked in the aluminium chain as well.
        Do
            If (Asc_C(BS1felds(ild).kz) And 4) = 4 Then
                ALLG_SetzeBit(BS2felds(ild).kz, 39, 1)
            End If

            ild = BS1felds(ild).wptr
        Loop Until ild = ilSP

        ' The first loop ends with ild back at the start; a marked start is skipped so the corner
        ' walk begins on the following side.
        If (Asc_C(BS1felds(ild).kz) And 4) = 4 Then  'Geschloessen
            ild = Nachfolgerflg(ild, 4, BS1felds, False)   'Am Nachfolger die Richtung bestimmen
            ilSP = ild
        End If

        Do
            ' ilStd holds the successor side index here, not a standard pointer.
            ilStd = Nachfolgerflg(ild, 4, BS1felds, False)

            'Der Einstand wird nur vom Holzteil übergeben.Der Einstand
            'vom Aluteil wird vom Kämpfer aus ermittelt, da dieser auch zum Aluteil geschlagen wird!
            rlHolzbreite = MBFL_EinstandFeldbeiHolzAlu(psHz, piFeldNr, ild)
            ' Both offsets come from the same function, for the current side and for its
            ' successor. For example, 62 and 55 shift the two lines inward by those amounts before
            ' they are intersected.
            rlAluBreite = MBFL_EinstandFeldbeiHolzAlu(psHz, piFeldNr, ilStd)
            ilErg = Verschiebungsschnitt(" ", BS1felds(ild).typ, BS1felds(ild).kurs, BS1felds(ild).aussen, BS1felds(ild).ptr, rlHolzbreite, BS1felds(ilStd).typ, BS1felds(ilStd).kurs, BS1felds(ilStd).aussen, BS1felds(ilStd).ptr, rlAluBreite, 0, rlAussen, rlAussenOld, ilDummy, ilStd2)

            rlAussen(1) = ALLG_Runden(rlAussen(1), 3)
            rlAussenOld(1) = ALLG_Runden(rlAussenOld(1), 3)

            ' The corner goes to the end of the BS2 side and to the start of its BS2 successor.
            If ilErg = 1 Then
                BS2felds(ild).aussen.ex = rlAussen(1)
                BS2felds(ild).aussen.ey = rlAussenOld(1)

                BS2felds(ilStd).aussen.ax = rlAussen(1)
                BS2felds(ilStd).aussen.ay = rlAussenOld(1)
            Else
                ALLG_FEHL_aufnehmen(2, 400, 0, String.Empty, 219, False)
                csFehlerzeile = klsFehlerzeile  'ReDim-Preserve-Bug
                Exit Sub
            End If

            ' Arc sides get a new arc from the wood arc, changed by the wood offset according to
            ' the side type.
            If BS1felds(ild).typ <> "l" Then
                BS2felds(ild).ptr = MBFL_neuerbogen(BS1felds(ild).ptr, rlHolzbreite, BS1felds(ild).typ.ToString)
                BS2felds(ild).iPtrI = BS2felds(ild).ptr
            End If

            ild = ilStd
        Loop Until ild = ilSP

        csFehlerzeile = klsFehlerzeile  'ReDim-Preserve-Bug
    End Sub

    ''' <summary>
    ''' Removes sides that collapsed during offsetting, on whichever chain is passed (BS1felds or
    ''' BS2felds). An open side whose offset direction is reversed against its UR side
    ''' (Richtungumgekehrt) is marked, and its predecessor and successor are intersected directly
    ''' with zero offset. If that fails, one neighbour is marked as well and the gap widens by one
    ''' side. After every change the scan restarts from the top, until a pass finds no reversed
    ''' side.
    ''' </summary>
    Sub MBFL_aussenkorrektur(ByRef pbFib As Boolean, ByRef piFanz As Short, ByRef piFptr As Short, ByRef BS0felds() As Tfeldseite)
        Const klUnterprogrammID As Integer = klModulID + 6
        Dim klsFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = klUnterprogrammID
        Dim ilNachfolger, ilVorger, ilVorgaenger, ilIdx, i As Short
        Dim blEnde, blNachfolger, blVorger As Boolean
        Dim ilDummy As Short
        Dim slStd(2) As Short
        Dim llAussen(3), llAussenOld(3) As Single

        ' A single side has no neighbours to join, so nothing is corrected.
        If piFanz = 1 Then
            csFehlerzeile = klsFehlerzeile  'ReDim-Preserve-Bug
            Exit Sub
        End If

        ilIdx = piFptr

        Do 'Bis das Ende der Kette erreicht ist
            blEnde = True

            blNachfolger = False
            blVorger = False

            ilVorger = ilIdx

            ' A marked start side is skipped, and ilIdx becomes the stop point of the inner loop.
            If (Asc_C(BS0felds(ilVorger).kz) And 4) = 4 Then
                ilVorger = Nachfolgerflg(ilVorger, 4, BS0felds, False)
                ilIdx = ilVorger
            End If

            Do
                ' Only sides whose kz lacks bit 4 are tested for reversal.
                If (Asc_C(BS0felds(ilVorger).kz) And 4) = 0 Then 'Offen

                    If Richtungumgekehrt(BSurfelds(BS0felds(ilVorger).snr).aussen, BS0felds(ilVorger).aussen, 1) Then
                        blEnde = False

                        ' pbFib selects the marking value: 7 when the field has hz bit &H40, 39
                        ' otherwise.
                        If pbFib Then
                            ALLG_SetzeBit(BS0felds(ilVorger).kz, 7, 1)
                        Else
                            ALLG_SetzeBit(BS0felds(ilVorger).kz, 39, 1)
                        End If

                        ' The reversed side is bridged: its direct neighbours are intersected with
                        ' zero offset, since their offset lines already exist.
                        ilNachfolger = Nachfolgerflg(ilVorger, 4, BS0felds, False)
                        ilVorgaenger = Vorgaengerflg(ilVorger, 4, BS0felds)
                        i = Verschiebungsschnitt(" ", BS0felds(ilVorgaenger).typ, BS0felds(ilVorgaenger).kurs, BS0felds(ilVorgaenger).aussen, BS0felds(ilVorgaenger).ptr, 0, BS0felds(ilNachfolger).typ, BS0felds(ilNachfolger).kurs, BS0felds(ilNachfolger).aussen, BS0felds(ilNachfolger).ptr, 0, 0, llAussen, llAussenOld, ilDummy, slStd)

                        llAussen(1) = ALLG_Runden(llAussen(1), 3)
                        llAussenOld(1) = ALLG_Runden(llAussenOld(1), 3)

                        ' On success the predecessor ends and the successor starts at the new
                        ' corner. The inner loop is left, and because blEnde is False the scan
                        ' restarts.
                        If i = 1 Then
                            BS0felds(ilVorgaenger).aussen.ex = llAussen(1)
                            BS0felds(ilVorgaenger).aussen.ey = llAussenOld(1)

                            BS0felds(ilNachfolger).aussen.ax = llAussen(1)
                            BS0felds(ilNachfolger).aussen.ay = llAussenOld(1)
                            Exit Do
                        Else
                            ' Bridging failed, so one more side is marked, chosen in this order:
                            ' predecessor with UR bit 2; successor with UR bit 2; a successor that
                            ' is reversed itself; a predecessor that is reversed itself. For two
                            ' straight UR sides the shorter one is marked, e.g. lengths 200 and
                            ' 350 mark the predecessor. Anything else records error 220.
                            If (Asc_C(BSurfelds(BS0felds(ilVorgaenger).snr).kz) And 2) > 0 Then
                                ALLG_SetzeBit(BS0felds(ilVorgaenger).kz, 39, 1)
                                blVorger = True
                                Exit Do
                            ElseIf (Asc_C(BSurfelds(BS0felds(ilNachfolger).snr).kz) And 2) > 0 Then
                                ALLG_SetzeBit(BS0felds(ilNachfolger).kz, 39, 1)
                                blNachfolger = True
                                Exit Do
                            ElseIf Richtungumgekehrt(BSurfelds(BS0felds(ilNachfolger).snr).aussen, BS0felds(ilNachfolger).aussen, 1) Then
                                ALLG_SetzeBit(BS0felds(ilNachfolger).kz, 39, 1)
                                blNachfolger = True
                                Exit Do
                            ElseIf Richtungumgekehrt(BSurfelds(BS0felds(ilVorgaenger).snr).aussen, BS0felds(ilVorgaenger).aussen, 1) Then
                                ALLG_SetzeBit(BS0felds(ilVorgaenger).kz, 39, 1)
                                blVorger = True
                                Exit Do
                            Else
                                If BSurfelds(BS0felds(ilNachfolger).snr).typ = "l" And BSurfelds(BS0felds(ilVorgaenger).snr).typ = "l" Then
                                    If AbstandAnachB(BSurfelds(BS0felds(ilVorgaenger).snr).aussen.ax,
                                                     BSurfelds(BS0felds(ilVorgaenger).snr).aussen.ay,
                                                     BSurfelds(BS0felds(ilVorgaenger).snr).aussen.ex,
                                                     BSurfelds(BS0felds(ilVorgaenger).snr).aussen.ey) < AbstandAnachB(BSurfelds(BS0felds(ilNachfolger).snr).aussen.ax,
                                                                                                                          BSurfelds(BS0felds(ilNachfolger).snr).aussen.ay,
                                                                                                                          BSurfelds(BS0felds(ilNachfolger).snr).aussen.ex,
                                                                                                                          BSurfelds(BS0felds(ilNachfolger).snr).aussen.ey) Then
                                        ALLG_SetzeBit(BS0felds(ilVorgaenger).kz, 39, 1)
                                        blVorger = True
                                        Exit Do
                                    Else
                                        ALLG_SetzeBit(BS0felds(ilNachfolger).kz, 39, 1)
                                        blNachfolger = True
                                        Exit Do
                                    End If
                                Else
                                    ALLG_FEHL_aufnehmen(2, 400, 0, String.Empty, 220, False)
                                    csFehlerzeile = klsFehlerzeile  'ReDim-Preserve-Bug
                                    Exit Sub
                                End If
                            End If
                        End If

                    End If

                End If

                ilVorger = Nachfolgerflg(ilVorger, 4, BS0felds, False)
            Loop Until ilVorger = ilIdx

            ' After marking a neighbour, the bridge moves one step further on that side. For sides
            ' P1, P2, S, N with P2 marked, P1 is then intersected with N.
            If blNachfolger Or blVorger Then
                If blNachfolger Then
                    ilNachfolger = Nachfolgerflg(ilNachfolger, 4, BS0felds, False)
                Else
                    ilVorgaenger = Vorgaengerflg(ilVorgaenger, 4, BS0felds)
                End If

                ' Second bridge attempt. Failure records error 220 and ends the routine; success
                ' lets the outer loop scan again.
                i = Verschiebungsschnitt(" ", BS0felds(ilVorgaenger).typ, BS0felds(ilVorgaenger).kurs, BS0felds(ilVorgaenger).aussen, BS0felds(ilVorgaenger).ptr, 0, BS0felds(ilNachfolger).typ, BS0felds(ilNachfolger).kurs, BS0felds(ilNachfolger).aussen, BS0felds(ilNachfolger).ptr, 0, 0, llAussen, llAussenOld, ilDummy, slStd)

                llAussen(1) = ALLG_Runden(llAussen(1), 3)
                llAussenOld(1) = ALLG_Runden(llAussenOld(1), 3)

                If i = 1 Then
                    BS0felds(ilVorgaenger).aussen.ex = llAussen(1)
                    BS0felds(ilVorgaenger).aussen.ey = llAussenOld(1)

                    BS0felds(ilNachfolger).aussen.ax = llAussen(1)
                    BS0felds(ilNachfolger).aussen.ay = llAussenOld(1)
                Else
                    ALLG_FEHL_aufnehmen(2, 400, 0, String.Empty, 220, False)
                    csFehlerzeile = klsFehlerzeile  'ReDim-Preserve-Bug
                    Exit Sub
                End If
            End If
        Loop Until blEnde = True
        csFehlerzeile = klsFehlerzeile  'ReDim-Preserve-Bug
    End Sub

    ' Bestimmung der Außenkontur bei Verbund
    Sub MBFL_aussenVerbund(ByRef piFeldNr As Short, ByRef piFptr1 As Short, ByRef piFptr2 As Short, ByRef piFanz As Short, ByRef BS0bld() As Tblendrahmen)
        ' Builds the second chain of a closed composite field (start piFptr2) from the first chain
        ' (start piFptr1). The two chains are walked in lockstep, so both must hold the same sides
        ' in the same order. Wood systems derive each second-chain width from the first-chain
        ' width, the insert widths and the SSHflga differences; other materials take the offset
        ' from MBFL_aussenVerbund_DiffmassKunst. Corners are intersections of first-chain sides
        ' shifted by these offsets and are written to the second chain.
        Const klUnterprogrammID As Integer = klModulID + 8
        Dim klsFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = klUnterprogrammID
        Dim ilIdx, ilKfidx, ilOldKfidx, i, m, ilFuehrer, ilErg, ilDummy As Short
        Dim ilStd(2) As Short
        Dim llAussen(3), llAussenOld(3) As Single
        Dim rlBreiteFuehrer, rlBreiteKfid, rlSVst, rlSVstOld As Single

        ' ilFuehrer is the first-pass system of the field and serves as the lookup key for
        ' non-wood offsets.
        ilFuehrer = BSfeldueb(piFeldNr).fsys(1)

        If piFanz = 1 Then
            If CSaftmerk.material.IsWood Then
                ' rlSVst, the offset of the second chain, comes from eVbDiffA when the side has an
                ' iStdA pointer and stays 0 otherwise.
                If BS1felds(piFptr2).iStdA > 0 Then
                    rlSVst = SSHflga(BS1felds(piFptr2).iStdA).eVbDiffA
                End If

                'Der Einstand wird nur vom Holzteil übergeben.Der Einstand
                'vom Aluteil wird vom Kämpfer aus ermittelt, da dieser auch zum Aluteil geschlagen wird!
                rlBreiteFuehrer = MBFL_BreiteEinleger(0, piFeldNr, piFptr1)
                rlBreiteKfid = MBFL_BreiteEinleger(-1, piFeldNr, piFptr2)
                ' Width of the second side = first width + leading insert width - second insert
                ' width - eVbDiffA, e.g. 80 + 10 - 4 - 6 = 80.
                BS1felds(piFptr2).breite = BS1felds(piFptr1).breite + rlBreiteFuehrer - rlBreiteKfid - SSHflga(BS1felds(piFptr2).iStdA).eVbDiffA

                ' A width of zero or less cannot form a contour: error 225 is recorded and the
                ' routine returns.
                If BS1felds(piFptr2).breite <= 0 Then
                    ALLG_FEHL_aufnehmen(2, 400, 0, String.Empty, 225, False)
                    csFehlerzeile = klsFehlerzeile  'ReDim-Preserve-Bug
                    Exit Sub
                End If
            Else
                rlSVst = MBFL_aussenVerbund_DiffmassKunst(ilFuehrer, piFptr2)

                ' A negative offset sets bit 8 of the field's hz.
                If rlSVst < 0 Then
                    ALLG_SetzeBit(BSfeldueb(piFeldNr).hz, 8, 1)
                End If
            End If

            BS1felds(piFptr2).aussen = BS1felds(piFptr1).aussen.Clone
            ' The x ends move inward by rlSVst and the arc shrinks by it; e.g. ax 20, ex 980 and
            ' rlSVst 6 give 26 and 974.
            BS1felds(piFptr2).aussen.ax = BS1felds(piFptr1).aussen.ax + rlSVst
            BS1felds(piFptr2).aussen.ex = BS1felds(piFptr1).aussen.ex - rlSVst

            BS1felds(piFptr2).ptr = MBFL_neuerbogen(BS1felds(piFptr1).ptr, rlSVst, "i")
            BS1felds(piFptr2).iPtrI = BS1felds(piFptr2).ptr
            csFehlerzeile = klsFehlerzeile  'ReDim-Preserve-Bug
            Exit Sub
        End If

        'Sichern der Verschiebung am anderen Alu-Flügel
        ilIdx = piFptr2
        ' First 39 is cleared on every second-chain side. Then the markers of the first chain are
        ' copied position by position along wptr, so sides dropped in the first chain are dropped
        ' in the second too.
        ilKfidx = ilIdx

        Do
            ALLG_SetzeBit(BS1felds(ilKfidx).kz, 39, 0)
            ilKfidx = BS1felds(ilKfidx).wptr
        Loop Until ilKfidx = ilIdx

        ilIdx = piFptr1
        ilKfidx = ilIdx
        ilOldKfidx = piFptr2

        Do
            ' Where a first-chain side carries all bits of 39, the side at the same position of
            ' the second chain is marked; both pointers advance together.
            If (Asc_C(BS1felds(ilKfidx).kz) And 39) = 39 Then
                ALLG_SetzeBit(BS1felds(ilOldKfidx).kz, 39, 1)
            End If

            ilKfidx = BS1felds(ilKfidx).wptr
            ilOldKfidx = BS1felds(ilOldKfidx).wptr
        Loop Until ilKfidx = ilIdx

        ilKfidx = ilIdx
        ilOldKfidx = piFptr2

        ' Skipping a marked start moves both chains forward one step so they stay aligned.
        If (Asc_C(BS1felds(ilKfidx).kz) And 4) = 4 Then  'Geschloessen
            ilKfidx = Nachfolgerflg(ilKfidx, 4, BS1felds, False)   'Am Nachfolger die Richtung bestimmen
            ilOldKfidx = Nachfolgerflg(ilOldKfidx, 4, BS1felds, False)
            ilIdx = ilKfidx
        End If

        Do
            ' i and m are the successors in the first and the second chain.
            i = Nachfolgerflg(ilKfidx, 4, BS1felds, False)
            m = Nachfolgerflg(ilOldKfidx, 4, BS1felds, False)

            If CSaftmerk.material.IsWood Then
                rlSVst = 0

                If BS1felds(ilOldKfidx).iStdA > 0 Then
                    rlSVst = SSHflga(BS1felds(ilOldKfidx).iStdA).eVbDiffA
                End If

                'Der Einstand wird nur vom Holzteil übergeben.Der Einstand
                'vom Aluteil wird vom Kämpfer aus ermittelt, da dieser auch zum Aluteil geschlagen wird!
                rlBreiteFuehrer = MBFL_BreiteEinleger(0, piFeldNr, ilKfidx)
                rlBreiteKfid = MBFL_BreiteEinleger(-1, piFeldNr, ilOldKfidx)
                ' Wood width of the second side, here also less eVbDiffI; e.g. 78 + 8 - 3 - 5 - 2
                ' = 76.
                BS1felds(ilOldKfidx).breite = BS1felds(ilKfidx).breite + rlBreiteFuehrer - rlBreiteKfid - SSHflga(BS1felds(ilOldKfidx).iStdA).eVbDiffA - SSHflga(BS1felds(ilOldKfidx).iStdA).eVbDiffI

                If BS1felds(ilOldKfidx).breite <= 0 Then
                    ALLG_FEHL_aufnehmen(2, 400, 0, String.Empty, 225, False)
                    csFehlerzeile = klsFehlerzeile  'ReDim-Preserve-Bug
                    Exit Sub
                End If

                ' rlSVstOld, the successor's offset, changes only when m has both stdptr and
                ' iStdA; otherwise it keeps the value from the previous side.
                If BS1felds(m).stdptr > 0 Then
                    If BS1felds(m).iStdA > 0 Then
                        rlSVstOld = SSHflga(BS1felds(m).iStdA).eVbDiffA
                    End If
                End If
            Else
                ' Non-wood: both offsets come from the system table by side position, and either
                ' one being negative sets hz bit 8.
                rlSVst = MBFL_aussenVerbund_DiffmassKunst(ilFuehrer, ilOldKfidx)
                rlSVstOld = MBFL_aussenVerbund_DiffmassKunst(ilFuehrer, m)

                If rlSVst < 0 Or rlSVstOld < 0 Then
                    ALLG_SetzeBit(BSfeldueb(piFeldNr).hz, 8, 1)
                End If
            End If

            ' Intersects a first-chain side and its successor, shifted by rlSVst and rlSVstOld;
            ' the corner is stored on the matching second-chain pair.
            ilErg = Verschiebungsschnitt(" ", BS1felds(ilKfidx).typ, BS1felds(ilKfidx).kurs, BS1felds(ilKfidx).aussen, BS1felds(ilKfidx).ptr, rlSVst, BS1felds(i).typ, BS1felds(i).kurs, BS1felds(i).aussen, BS1felds(i).ptr, rlSVstOld, 0, llAussen, llAussenOld, ilDummy, ilStd)

            llAussen(1) = ALLG_Runden(llAussen(1), 3)
            llAussenOld(1) = ALLG_Runden(llAussenOld(1), 3)

            If ilErg = 1 Then
                BS1felds(ilOldKfidx).aussen.ex = llAussen(1)
                BS1felds(ilOldKfidx).aussen.ey = llAussenOld(1)

                BS1felds(m).aussen.ax = llAussen(1)
                BS1felds(m).aussen.ay = llAussenOld(1)
            Else
                ' A failed corner records error 221 and ends the routine without retry.
                ALLG_FEHL_aufnehmen(2, 400, 0, String.Empty, 221, False)
                csFehlerzeile = klsFehlerzeile  'ReDim-Preserve-Bug
                Exit Sub
            End If

            If BS1felds(ilKfidx).typ <> "l" Then
                ' Second-chain arcs are new arcs derived from the first-chain arc with offset
                ' rlSVst.
                BS1felds(ilOldKfidx).ptr = MBFL_neuerbogen(BS1felds(ilKfidx).ptr, rlSVst, BS1felds(ilKfidx).typ.ToString)
                BS1felds(ilOldKfidx).iPtrI = BS1felds(ilOldKfidx).ptr
            End If

            ilKfidx = i
            ilOldKfidx = m
        Loop Until ilKfidx = ilIdx

        csFehlerzeile = klsFehlerzeile  'ReDim-Preserve-Bug
    End Sub

    ''' <summary>
    ''' Looks up the difference measure eDiffAI for one side. The side's position from
    ''' ALLG_BestimmeLageKunst is matched against the entries of system piSysPtr, block 1 for
    ''' AluPlus and 2 otherwise, and the first entry with that position and yWas 0 wins. Returns 0
    ''' when no entry matches.
    ''' </summary>
    Function MBFL_aussenVerbund_DiffmassKunst(ByRef piSysPtr As Short, ByRef piIdx As Short) As Single
        Const klUnterprogrammID As Integer = klModulID + 10
        Dim klsFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = klUnterprogrammID
        Dim ilI As Short
        Dim ilLage As Byte
        Dim ilMydim As Short

        If CSaftmerk.material.IsAluPlus Then ilMydim = 1 Else ilMydim = 2
        MBFL_aussenVerbund_DiffmassKunst = 0

        'Lage wird aus dem Feld bestimmt und damit der Diffmass gesucht
        ilLage = CByte(Val(ALLG_BestimmeLageKunst(BS1felds(piIdx).kurs.ToString, BS1felds(piIdx).aussen, False)))

        ' Entries run from iFptr to iFptr + iFanz - 1; e.g. iFptr 40 and iFanz 4 cover 40 to 43,
        ' and iFanz 0 runs no pass.
        For ilI = SSKfsysv(piSysPtr).iFptr(ilMydim) To SSKfsysv(piSysPtr).iFptr(ilMydim) + SSKfsysv(piSysPtr).iFanz(ilMydim) - 1
            If SSKfsysp(ilI).yLage = ilLage Then
                If SSKfsysp(ilI).yWas = 0 Then
                    MBFL_aussenVerbund_DiffmassKunst = SSKfsysp(ilI).eDiffAI
                    Exit For
                End If
            End If
        Next
        csFehlerzeile = klsFehlerzeile  'ReDim-Preserve-Bug
    End Function

    ' Bestimmung der Breite für Einleger bei Holz (Unterschiedliche Alu-Profile im Rahmen und im Falz)
    Function MBFL_BreiteEinleger(ByRef pbVerbund As Short, ByRef piFeldNr As Short, ByRef piIdx As Short, Optional ByRef peKorrSoAlu As Single = 0) As Single
        ' Sums the widths of the inserts that sit on one BS1 side. An insert counts when it has
        ' the field's level/rank key, zwnr equal to the side's profile or frame number, the same
        ' corner pair, and kz bits 1 and 8 clear. Its kz bit &H80 must also equal &H80 when
        ' pbVerbund is non-zero, or 0 otherwise. Each insert with iStdA reduces the sum by its
        ' coupling Einstand. peKorrSoAlu receives eKorrALu of the last matching insert with iStdI
        ' and is left untouched when none has one.
        Const klUnterprogrammID As Integer = klModulID + 12
        Dim klsFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = klUnterprogrammID
        Dim ilIdx, ilAuVrsch, ilVZnr As Short
        Dim slEbAb As String = String.Empty
        Dim slZuord As String = String.Empty

        ' Keys are built by concatenating characters, e.g. ebene "A" and rang "2" give "A2"; the
        ' insert side uses the same construction.
        slEbAb = BSfeldueb(piFeldNr).ebene.ToString & BSfeldueb(piFeldNr).rang.ToString
        slZuord = BS1felds(piIdx).anfecke.ToString & BS1felds(piIdx).endecke.ToString

        ' The comparison number: a UR snr above 1000 is used directly, a smaller positive one is
        ' resolved through BS1bld, and with snr 0 or less ilVZnr stays 0.
        If BSurfelds(BS1felds(piIdx).snr).snr > 0 Then
            If BSurfelds(BS1felds(piIdx).snr).snr > 1000 Then
                ilVZnr = BSurfelds(BS1felds(piIdx).snr).snr
            Else 'Ausgehend von Schnittlibie-Feld Blendrahmennummer in UR ermitteln
                ilVZnr = BS1bld(BSurfelds(BS1felds(piIdx).snr).snr).snr
            End If
        End If

        ' Callers pass 0 or -1; any non-zero value requires the &H80 kz bit on the insert.
        If pbVerbund Then
            ilAuVrsch = &H80
        End If

        With BS1fz
            For ilIdx = 1 To .einlf
                If BS1einlf(ilIdx) > 0 Then
                    If (Asc_C(BS1einl(BS1einlf(ilIdx)).kz) And 9) = 0 Then
                        If slEbAb = BS1einl(BS1einlf(ilIdx)).ebene.ToString & BS1einl(BS1einlf(ilIdx)).rang.ToString Then
                            If BS1einl(BS1einlf(ilIdx)).zwnr = ilVZnr And
                                (BS1einl(BS1einlf(ilIdx)).anfecke.ToString & BS1einl(BS1einlf(ilIdx)).endecke.ToString) = slZuord AndAlso
                                (Asc_C(BS1einl(BS1einlf(ilIdx)).kz) And &H80) = ilAuVrsch Then
                                ' The function result starts at 0 and accumulates, so with no
                                ' matching insert the width is 0.
                                MBFL_BreiteEinleger += BS1einl(BS1einlf(ilIdx)).breite
                                If BS1einl(BS1einlf(ilIdx)).iStdA > 0 Then
                                    MBFL_BreiteEinleger -= STDH_HoleEinstandKopplungEinleger(BS1einlf(ilIdx), BS1einl) 'Einstand verbundene Einleger (z.B. Gummibalg)
                                End If
                                If BS1einl(BS1einlf(ilIdx)).iStdI > 0 Then
                                    peKorrSoAlu = SSHflgi(BS1einl(BS1einlf(ilIdx)).iStdI).eKorrALu
                                End If
                            End If
                        End If
                    End If
                End If
            Next
        End With
        csFehlerzeile = klsFehlerzeile  'ReDim-Preserve-Bug
    End Function

    ''' <summary>
    ''' For each field in flgindex, scans its UR chain for the outermost straight side of each
    ''' course: course 1 with the smallest ax, 3 with the largest ay, 5 with the largest ax, 7 with
    ''' the smallest ay. Each found side decides one level reference in BSfeldupd. For a profile
    ''' side (snr above 1000), MBFL_querverweisEbene maps the frame overview's value through that
    ''' profile. Otherwise, or when no side of that course exists, the overview's value is copied.
    ''' Fields with urptr 0 are skipped.
    ''' </summary>
    Sub MBFL_ebenenurfeld(ByRef anzind As Short, ByRef flgindex() As Short, ByRef BS0bldueb() As Tbldueberblick, ByRef BS0bld() As Tblendrahmen)
        Const klUnterprogrammID As Integer = klModulID + 14
        Dim klsFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = klUnterprogrammID
        Dim ilIdx, ilFeldNr, ilWOU, ilUOU, ilNOU, ilNAnf, ilNEnd, ilNW, ilSW As Short
        Dim llMinmax As New echtkoord

        With llMinmax
            .ax = 100000
            .ex = 0
            .ay = 100000
            .ey = 0
        End With

        For ilIdx = 1 To anzind
            ' The extremes restart for every field, and a side only wins when it lies beyond the
            ' running value; e.g. an l1 side with ax 100000 or more never becomes ilNW.
            With llMinmax
                .ax = 100000
                .ex = 0
                .ay = 100000
                .ey = 0
            End With

            ilNW = 0
            ilSW = 0
            ilNAnf = 0
            ilNEnd = 0
            ilFeldNr = flgindex(ilIdx)

            If BSfeldueb(ilFeldNr).urptr > 0 Then
                ' The frame overview index comes from the character code of bldueb(1).
                ilWOU = Asc_C(BSfeldueb(ilFeldNr).bldueb(1))
                ilUOU = BSfeldueb(ilFeldNr).urptr
                ilNOU = ilUOU

                Do
                    Select Case BSurfelds(ilNOU).typ.ToString & BSurfelds(ilNOU).kurs.ToString
                        Case "l1"
                            If BSurfelds(ilNOU).aussen.ax < llMinmax.ax Then
                                llMinmax.ax = BSurfelds(ilNOU).aussen.ax
                                ilNW = ilNOU
                            End If
                        Case "l3"
                            ' The ey slot holds the running maximum y of course-3 sides here, not
                            ' an end point.
                            If BSurfelds(ilNOU).aussen.ay > llMinmax.ey Then
                                llMinmax.ey = BSurfelds(ilNOU).aussen.ay
                                ilSW = ilNOU
                            End If
                        Case "l5"
                            If BSurfelds(ilNOU).aussen.ax > llMinmax.ex Then
                                llMinmax.ex = BSurfelds(ilNOU).aussen.ax
                                ilNAnf = ilNOU
                            End If
                        Case "l7"
                            If BSurfelds(ilNOU).aussen.ay < llMinmax.ay Then
                                llMinmax.ay = BSurfelds(ilNOU).aussen.ay
                                ilNEnd = ilNOU
                            End If
                    End Select

                    ilNOU = BSurfelds(ilNOU).wptr
                Loop Until ilNOU = ilUOU

                If ilNW > 0 Then
                    If BSurfelds(ilNW).snr > 1000 Then
                        ' Profile number = snr - 1000; "P" reads prstab .ax and "A" searches the
                        ' lugr column. GetChar turns the returned string into the stored
                        ' character.
                        BSfeldupd(ilFeldNr).sebvon = GetChar(MBFL_querverweisEbene(BS0bldueb(ilWOU).sebvon, BSurfelds(ilNW).snr - 1000, "P", "A", CSanzseb, ebenes))
                    Else
                        BSfeldupd(ilFeldNr).sebvon = BS0bldueb(ilWOU).sebvon
                    End If
                Else
                    BSfeldupd(ilFeldNr).sebvon = BS0bldueb(ilWOU).sebvon
                End If

                If ilNAnf > 0 Then
                    If BSurfelds(ilNAnf).snr > 1000 Then
                        BSfeldupd(ilFeldNr).sebbis = GetChar(MBFL_querverweisEbene(BS0bldueb(ilWOU).sebbis, BSurfelds(ilNAnf).snr - 1000, "P", "E", CSanzseb, ebenes))
                    Else
                        BSfeldupd(ilFeldNr).sebbis = BS0bldueb(ilWOU).sebbis
                    End If
                Else
                    BSfeldupd(ilFeldNr).sebbis = BS0bldueb(ilWOU).sebbis
                End If

                If ilSW > 0 Then
                    If BSurfelds(ilSW).snr > 1000 Then
                        BSfeldupd(ilFeldNr).webvon = GetChar(MBFL_querverweisEbene(BS0bldueb(ilWOU).webvon, BSurfelds(ilSW).snr - 1000, "R", "A", CSanzweb, ebenew))
                    Else
                        BSfeldupd(ilFeldNr).webvon = BS0bldueb(ilWOU).webvon
                    End If
                Else
                    BSfeldupd(ilFeldNr).webvon = BS0bldueb(ilWOU).webvon
                End If

                If ilNEnd > 0 Then
                    If BSurfelds(ilNEnd).snr > 1000 Then
                        BSfeldupd(ilFeldNr).webbis = GetChar(MBFL_querverweisEbene(BS0bldueb(ilWOU).webbis, BSurfelds(ilNEnd).snr - 1000, "R", "E", CSanzweb, ebenew))
                    Else
                        BSfeldupd(ilFeldNr).webbis = BS0bldueb(ilWOU).webbis
                    End If
                Else
                    BSfeldupd(ilFeldNr).webbis = BS0bldueb(ilWOU).webbis
                End If
            End If
        Next

        csFehlerzeile = klsFehlerzeile  'ReDim-Preserve-Bug
    End Sub

    ''' <summary>
    ''' Releases the links of inserts with the level/rank key psVglFeld. For inserts whose kz bits 1
    ''' and 8 equal piKzEinl, both connection records are marked "F" and unlinked. If pbLoeschen is
    ''' set and the field's sash system changed per the update list, the insert's remark and the
    ''' insert itself are freed and its index slot zeroed. Inserts whose bits equal piKzEinl + 8 are
    ''' removed on the same condition. Finally the index list is compacted and its count updated.
    ''' </summary>
    Sub MBFL_EinlgPtrAufheben(ByRef pbLoeschen As Boolean, ByRef piKzEinl As Short, ByRef psVglFeld As String, ByRef piKopieZ As Short,
                              ByRef ptKopieUpd() As Tfeldupdate, ByRef BS0fzeinlf As Short, ByRef BS0einlf() As Short,
                              ByRef BS0einl() As Teinleger, ByRef BS0iverb() As Tiverbindung)
        Const klUnterprogrammID As Integer = klModulID + 16
        Dim klsFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = klUnterprogrammID
        Dim ilLoopInd, ilInd As Short

        For ilLoopInd = 1 To BS0fzeinlf
            If BS0einlf(ilLoopInd) > 0 Then
                If (psVglFeld = BS0einl(BS0einlf(ilLoopInd)).ebene.ToString & BS0einl(BS0einlf(ilLoopInd)).rang.ToString) Then
                    ' piKzEinl 0 matches inserts with both bits clear, and piKzEinl 1 those with
                    ' bit 1 only; the +8 branch catches the same kinds carrying bit 8.
                    If (Asc_C(BS0einl(BS0einlf(ilLoopInd)).kz) And 9) = piKzEinl Then
                        For ilInd = 1 To 2
                            If BS0einl(BS0einlf(ilLoopInd)).vbptr(ilInd) > 0 Then
                                BS0iverb(BS0einl(BS0einlf(ilLoopInd)).vbptr(ilInd)).kz = "F"
                                BS0einl(BS0einlf(ilLoopInd)).vbptr(ilInd) = 0
                            End If
                        Next

                        ' And is not short-circuited, so MBFL_FluegelsystemAenderung runs even
                        ' when pbLoeschen is False.
                        If pbLoeschen And MBFL_FluegelsystemAenderung(psVglFeld, piKopieZ, ptKopieUpd) Then
                            If BS0einl(BS0einlf(ilLoopInd)).tptr > 0 Then
                                BSbemerkung(BS0einl(BS0einlf(ilLoopInd)).tptr).kz = "F"
                                BS0einl(BS0einlf(ilLoopInd)).tptr = 0
                            End If

                            BS0einl(BS0einlf(ilLoopInd)).kz = "F"
                            BS0einlf(ilLoopInd) = 0
                        End If

                    ElseIf (Asc_C(BS0einl(BS0einlf(ilLoopInd)).kz) And 9) = piKzEinl + 8 Then 'gelöschte Einleger vor Systemänderung auch mit Verbindungen löschen
                        If pbLoeschen And MBFL_FluegelsystemAenderung(psVglFeld, piKopieZ, ptKopieUpd) Then
                            BS0einl(BS0einlf(ilLoopInd)).kz = "F"
                            BS0einlf(ilLoopInd) = 0
                        End If
                    End If
                End If
            End If
        Next

        ' Order-preserving compaction: [5, 0, 7, 0, 9] becomes [5, 7, 9] with count 3, and slots
        ' past the new count keep their old values.
        ilInd = 0

        For ilLoopInd = 1 To BS0fzeinlf
            If BS0einlf(ilLoopInd) <> 0 Then
                ilInd += 1
                BS0einlf(ilInd) = BS0einlf(ilLoopInd)
            End If
        Next

        BS0fzeinlf = ilInd
        csFehlerzeile = klsFehlerzeile  'ReDim-Preserve-Bug
    End Sub

    ''' <summary>
    ''' Returns the offset of a wood side of a wood-aluminium field. Without hz bit 64 it is wood
    ''' width + wood insert widths - aluminium side width - aluminium insert widths, plus the
    ''' aluminium Einstand and the correction rlKorrSoAlu. With the bit set, the value comes from
    ''' MBUF_EinstandFeldbeiHolzAlu for the UR side. Example: 90 + 12 - 40 - 0 = 62, then Einstand 3
    ''' and correction 1 give 66.
    ''' </summary>
    Function MBFL_EinstandFeldbeiHolzAlu(ByRef psHz As String, ByRef piFeldNr As Short, ByRef piFeldSnr As Short) As Single
        Const klUnterProgrammID As Integer = klModulID + 18
        Dim klsFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = klUnterProgrammID
        Dim rlHolzbreite, rlAluBreite, rlEinstandAlu As Single
        Dim rlKorrSoAlu As Single = 0

        If (Asc_C(psHz) And 64) = 0 Then
            ' rlKorrSoAlu starts from the side's own iStdI entry and is replaced when
            ' MBFL_BreiteEinleger finds a matching insert with iStdI.
            If BS1felds(piFeldSnr).iStdI > 0 Then
                rlKorrSoAlu = SSHflgi(BS1felds(piFeldSnr).iStdI).eKorrALu
            End If

            'Der Einstand wird nur vom Holzteil übergeben. Der Einstand
            'vom Aluteil wird vom Kämpfer aus ermittelt, da dieser auch zum Aluteil geschlagen wird!
            rlHolzbreite = MBFL_BreiteEinleger(0, piFeldNr, piFeldSnr, rlKorrSoAlu)
            ' rlEinstandAlu is set by MBFL_BreiteEinlegerAlu only when a matching aluminium insert
            ' has a standard pointer; otherwise it stays 0.
            rlAluBreite = MBFL_BreiteEinlegerAlu(piFeldNr, piFeldSnr, rlEinstandAlu)

            ' Berechnung der Breite des Holzfeldes
            MBFL_EinstandFeldbeiHolzAlu = BS1felds(piFeldSnr).breite + rlHolzbreite - BS2felds(piFeldSnr).breite - rlAluBreite

            ' With no aluminium insert, the Einstand comes from the BS2 side. It uses the side's
            ' own eSoAlu when iChange bit &H20 is set (as MBFL_Standardsystem does for transoms in
            ' wood), else the profile table value.
            If rlAluBreite = 0 Then         'Korrektur Holz zu Alu-Elox oder Plast (immer Einsatz von Alu-Kämpfern)
                If BS2felds(piFeldSnr).stdptr > 0 Then
                    If (BS2felds(piFeldSnr).iChange And &H20) > 0 Then
                        rlEinstandAlu = BS2felds(piFeldSnr).eSoAlu
                    Else
                        rlEinstandAlu = SSKhpfakz(SSKhp(SSKhpv(BS2felds(piFeldSnr).stdptr).iPtrHP).iPtrFalzKz(1)).eSoAlu
                    End If
                End If
            End If

            MBFL_EinstandFeldbeiHolzAlu += rlEinstandAlu + rlKorrSoAlu
        Else
            MBFL_EinstandFeldbeiHolzAlu = MBUF_EinstandFeldbeiHolzAlu(BS1felds(piFeldSnr).snr)
        End If

        csFehlerzeile = klsFehlerzeile  'ReDim-Preserve-Bug
    End Function

    ''' <summary>
    ''' Einstand of a sash side against the frame: 0 when pbFib is set or there is no standard
    ''' pointer, otherwise the wood or aluminium routine chosen by psKz. piStdPtr only gates the
    ''' result; the value itself is derived from piIdx.
    ''' </summary>
    Function MBFL_EinstandimRahmen(ByVal psKz As String, ByRef pbFib As Boolean, ByRef piStdPtr As Short, ByRef piIdx As Short) As Single
        Const klUnterprogrammID As Integer = klModulID + 20
        Dim klsFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = klUnterprogrammID

        If pbFib Or piStdPtr = 0 Then
            MBFL_EinstandimRahmen = 0
            csFehlerzeile = klsFehlerzeile  'ReDim-Preserve-Bug

        Else
            If InStr("HhU", psKz) > 0 Then
                'Standardbreite in der Aussenkontur addieren - Holz: Stulp im Flügel
                'Der Einstand wird im Unterprogramm entsprechend der Flügelkonfiguration ermittelt.
                MBFL_EinstandimRahmen = STDH_EinstandFluegel(piIdx)
            Else
                'Standardbreite in der Aussenkontur addieren - Holz: Stulp im Rahmen
                'Der Einstand wird im Unterprogramm entsprechend der Flügelkonfiguration ermittelt.
                MBFL_EinstandimRahmen = STDK_EinstandFluegel(piIdx, False, False, False, True)
            End If

            csFehlerzeile = klsFehlerzeile  'ReDim-Preserve-Bug
        End If
    End Function

    ''' <summary>
    ''' Einstand of a sash side at a stulp; wood-type psKz delegates to STDH_EinstandStulp.
    ''' Otherwise the value starts at minus half the main profile width. If the stulp does not run
    ''' through this side, the sash Einstand is added; else the coupling value eKpEkoppl is added.
    ''' E.g. eBreite 60 and eKpEkoppl 4 give -26, which MBFL_aussen negates to an offset of 26.
    ''' </summary>
    Function MBFL_EinstandStulp(ByVal psKz As String, psHz As String, ByVal piStulpfolge As Short, ByRef piStdPtr As Short, ByRef piIdx As Short) As Single
        Const klUnterprogrammID As Integer = klModulID + 22
        Dim klsFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = klUnterprogrammID
        Dim blStulpUnterbrochen As Boolean

        If piStdPtr = 0 Then
            MBFL_EinstandStulp = 0
            csFehlerzeile = klsFehlerzeile  'ReDim-Preserve-Bug

        Else
            If InStr("HhU", psKz) > 0 Then
                'Standardbreite in der Aussenkontur addieren - Holz: Stulp im Flügel
                'Der Einstand wird im Unterprogramm entsprechend der Flügelkonfiguration ermittelt.
                MBFL_EinstandStulp = STDH_EinstandStulp(piIdx)
            Else
                'Standardbreite in der Aussenkontur ADDIEREN - Holz: Stulp im Rahmen
                MBFL_EinstandStulp = -SSKhp(SSKhpv(piStdPtr).iPtrHP).eBreite / 2

                ' Courses 1 and 3 test stulp bits 1 and 4 (mask 5), courses 5 and 7 bits 1 and 8
                ' (mask 9). For example, piStulpfolge 4 interrupts a course-3 side but not a
                ' course-5 side; MBFL_Feldbestimmen_Stulpseite uses the same masks.
                If InStr("13", BS1felds(piIdx).kurs) > 0 AndAlso (piStulpfolge And 5) > 0 Then
                    'kein Stulp durch diesen Flügel
                    blStulpUnterbrochen = True
                ElseIf InStr("57", BS1felds(piIdx).kurs) > 0 AndAlso (piStulpfolge And 9) > 0 Then
                    'kein Stulp durch diesen Flügel
                    blStulpUnterbrochen = True
                End If

                If blStulpUnterbrochen Then
                    MBFL_EinstandStulp += STDK_EinstandFluegel(piIdx, True, False, False, True)
                Else
                    'Standardbreite des Eckpfostens ignorieren (sie bildet doch die Aussenkontur,???)
                    MBFL_EinstandStulp += SSKhpfakz(SSKhp(SSKhpv(piStdPtr).iPtrHP).iPtrFalzKz(2)).eKpEkoppl
                End If
            End If

            csFehlerzeile = klsFehlerzeile  'ReDim-Preserve-Bug
        End If
    End Function

    ''' <summary>
    ''' Builds the BS0felds records of a field for pass piInd. Each UR side gets a record at its own
    ''' UR index (snr is that index), copies type, course, links and corners, and receives widths
    ''' and standard pointers from MBFL_Standardsystem. Stulp sides that the stulp runs through also
    ''' get their PRS standard pointer and updates. For a closed field in pass 1, a second chain of
    ''' anz records is then built in free or appended slots, linked circularly and set up with type
    ''' "V".
    ''' </summary>
    Sub MBFL_Feldbestimmen(ByRef piInd As Short, ByRef piFeldNr As Short, ByRef piKopieZ As Short, ByRef ptKopieUpd() As Tfeldupdate, ByRef BS0fz As Tfzaehler, ByRef BS0felds() As Tfeldseite, ByRef BS0z As Tzaehler, ByRef BS0bld() As Tblendrahmen, ByRef BS0prs() As Tprs, ByRef BS0bldupd() As Trahmenupdate, ByRef BS0feldsupd() As Trahmenupdate)
        Const klUnterprogrammID As Integer = klModulID + 24
        Dim klsFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = klUnterprogrammID
        Dim ilfolge, illFeldIdx, ilLoopInd, ilvorgaenger, ilFStlp, ilVarNr, ilSysUrsprung, ilSysZeiger, ilSNr, ilVariante, ilFeldVariante, ilStlpseite, ilZahl As Short
        Dim blStddnung As Boolean = False
        Dim blVstneu As Boolean

        'Update suchen Ebene/Abseite
        For ilLoopInd = 1 To piKopieZ
            ' blStddnung is set only when the update with the same level and rank carries kzstulp
            ' bit &H80, the marker MBFL_FluegelsystemAenderung looks for.
            If ptKopieUpd(ilLoopInd).ebene = BSfeldueb(piFeldNr).ebene And ptKopieUpd(ilLoopInd).rang = BSfeldueb(piFeldNr).rang Then
                If (Asc_C(ptKopieUpd(ilLoopInd).kzstulp) And &H80) <> &H80 Then
                    Exit For
                End If

                blStddnung = True
                Exit For
            End If
        Next

        'Berechnung der Breite des Fenstersystem für Flügel und den Standardzeiger
        'Flügelstulp dazu addieren
        ilFStlp = 0

        ' Only a field with hz bit 1 or 2 has a stulp sequence; otherwise ilFStlp 0 makes
        ' MBFL_Feldbestimmen_Stulpseite return 0 for every side.
        If (Asc_C(BSfeldueb(piFeldNr).hz) And 3) > 0 Then
            ilFStlp = BSfeldueb(piFeldNr).iStulpfolge
        End If

        ilSysZeiger = BSfeldueb(piFeldNr).fsys(piInd) 'Fensterystem von Feldübersicht

        'FELDDATEN-AUSBILDUNG Felder
        ilSysUrsprung = BSfeldueb(piFeldNr).urptr
        illFeldIdx = ilSysUrsprung

        BSfeldueb(piFeldNr).fptr(piInd) = ilSysUrsprung

        'Aufbauen der Felder
        Do
            Dim tlFeldSysA As New Datenausbldupdate
            Dim tlFeldSysB As New Datenausbldupdate

            ' kz is reset on every rebuild. A UR side with bit 32 (Fests) gets Chr(167), hz bit 8
            ' and a two-way i2PktBock link to its partner.
            BS0felds(illFeldIdx).kz = Chr(0)

            If (Asc_C(BSurfelds(illFeldIdx).kz) And 32) > 0 Then        'Fests
                BS0felds(illFeldIdx).kz = Chr(167)
                ALLG_SetzeBit(BS0felds(illFeldIdx).hz, 8, 1)
                BS0felds(illFeldIdx).i2PktBock = BSurfelds(illFeldIdx).i2PktBock
                BS0felds(BSurfelds(illFeldIdx).i2PktBock).i2PktBock = illFeldIdx
            End If

            BS0felds(illFeldIdx).typ = BSurfelds(illFeldIdx).typ
            BS0felds(illFeldIdx).kurs = BSurfelds(illFeldIdx).kurs
            BS0felds(illFeldIdx).wptr = BSurfelds(illFeldIdx).wptr
            BS0felds(illFeldIdx).zptr = BSurfelds(illFeldIdx).zptr
            BS0felds(illFeldIdx).snr = illFeldIdx
            BS0felds(illFeldIdx).anfecke = BSurfelds(illFeldIdx).anfecke
            BS0felds(illFeldIdx).endecke = BSurfelds(illFeldIdx).endecke

            ' Bestimmen, ob bei Mehrfachstulp der Feldaufbau dieser Seite betroffen ist
            ilVarNr = MBFL_Feldbestimmen_Stulpseite(ilFStlp, BS0felds(illFeldIdx).snr)

            ' ilVarNr is 1 or 2 on stulp sides (1 where the stulp is interrupted) and 0 elsewhere;
            ' MBFL_Standardsystem uses it to pick stulp pointers.
            MBFL_Standardsystem(illFeldIdx, ilSysZeiger, piFeldNr, "F", blStddnung, ilVarNr, BSurfelds(illFeldIdx).aussen, piInd, BS0felds, BS0fz, BS0feldsupd, BS0bld)

            ' In pass 1 of wood systems, the standard range is then filled from the variable
            ' width.
            If CSaftmerk.material.IsWoodOrWoodAluminum And piInd = 1 Then
                'Standardbereich aus der variablen Breite ausfüllen
                VARH_SetzeStandard_Flg((Asc_C(BSfeldueb(piFeldNr).hz) And 64) > 0, illFeldIdx, BS0felds)
            End If

            If gtVarAllg.bVarianteAktiv And piInd = 1 Then
                MBFL_Feldbestimmen_Variante(piInd, illFeldIdx, BS0felds)
            End If

            ' ilVarNr 2: the stulp runs through this side, so its PRS record (UR snr - 1000)
            ' receives the stulp standard pointer.
            If ilVarNr = 2 Then
                If ilSysZeiger > 0 Then
                    ilSNr = BSurfelds(illFeldIdx).snr - 1000

                    If blStddnung Then
                        EH_SatzZuruecksetzen("H", ilSNr, String.Empty, String.Empty, BS0z.rahmupd, BS0bldupd)
                    End If

                    If CSaftmerk.material.IsWoodOrWoodAluminum And piInd = 1 Then
                        BS0prs(ilSNr).stdptr = SSHflgs(ilSysZeiger).stlpptr
                    Else
                        ' Side index 1 to 4 from the course: (kurs + 1) \ 2, e.g. course 5 gives
                        ' 3.
                        ilStlpseite = (Val(BS0felds(illFeldIdx).kurs) + 1) \ 2
                        'Aus der Feldübersicht (BSfeldupd) die Variantennummer holen....
                        ilFeldVariante = BSfeldupd(piFeldNr).iStVar(ilStlpseite)
                        ilVariante = STDK_StulpVariante(ilSysZeiger, ilFeldVariante, True, False)

                        BS0prs(ilSNr).stdptr = SSKstvar(ilVariante).iStPtr
                        blVstneu = True
                    End If

                    'Verweise müssen am Bildsatz zurückgesetzt werden
                    tlFeldSysA.ptr(1) = 0

                    ' Only for data ending "TYP" in program 1: when the update found equals the
                    ' new pointer, the Q record is deleted.
                    If UCase(CSaftmerk.datendung) = "TYP" And xiProgramm = 1 Then
                        Rahmenaenderungensuchen(tlFeldSysA, 1, 2, -1, "Q", ilSNr, " ", " ", 0, BS0z.rahmupd, BS0bldupd, False, False)
                        If tlFeldSysA.ptr(1) > 0 And tlFeldSysA.ptr(1) = BS0prs(ilSNr).stdptr Then Q_SatzProfilLoeschen(ilSNr, BS0z, BS0bldupd)
                    End If

                    tlFeldSysA.ptr(1) = 0
                    tlFeldSysA.ptr(5) = 0

                    ' Without a system change, an existing update keeps priority. If none is found
                    ' and a new variant was chosen, the Q record is deleted and the BSfehlStulp
                    ' entry for this PRS number is flagged bKommtVor; MBFL_init reports those
                    ' after the rebuild. With a system change the Q record is deleted
                    ' unconditionally.
                    If Not blStddnung Then
                        Rahmenaenderungensuchen(tlFeldSysA, 1, 34, -1, "Q", ilSNr, " ", " ", 0, BS0z.rahmupd, BS0bldupd, False, False)

                        If tlFeldSysA.ptr(1) = 0 And blVstneu Then

                            Q_SatzProfilLoeschen(ilSNr, BS0z, BS0bldupd)

                            For ilLoopInd = 1 To BSz.iAnzFS
                                If BSfehlStulp(ilLoopInd).iPnr = ilSNr Then
                                    BSfehlStulp(ilLoopInd).bKommtVor = True
                                    Exit For
                                End If
                            Next

                        End If
                    Else
                        Q_SatzProfilLoeschen(ilSNr, BS0z, BS0bldupd)
                    End If

                    ' A found update pointer replaces the standard pointer. tptr takes ptr(5), and
                    ' a linked remark is reactivated.
                    If tlFeldSysA.ptr(1) > 0 Then
                        BS0prs(ilSNr).stdptr = tlFeldSysA.ptr(1)
                    End If
                    BS0prs(ilSNr).tptr = tlFeldSysA.ptr(5)

                    If BS0prs(ilSNr).tptr > 0 Then
                        BSbemerkung(BS0prs(ilSNr).tptr).kz = String.Empty
                    End If

                    tlFeldSysB.ptr(1) = 0
                    tlFeldSysB.ptr(5) = 0
                End If
            End If

            illFeldIdx = BSurfelds(illFeldIdx).wptr
        Loop Until illFeldIdx = ilSysUrsprung 'Bis wieder bei Ursprung ist

        ' Wenn Geschlossen wird Urschild auch rückgesetzt
        If piInd = 1 Then
            ' A kz character above 90 marks a closed contour. Wood systems use the next system
            ' entry for the second chain, matching fsys(2) = fsys(1) + 1 in MBFL_init.
            If Asc_C(BSfeldueb(piFeldNr).kz) > 90 Then
                If CSaftmerk.material.IsWood Then
                    ilSysZeiger += 1
                End If

                ' Anzahl der Schranklinien 
                ilZahl = BSfeldueb(piFeldNr).anz
                ' dimm(1..anz) collects the record indices of the second chain: a free slot from
                ' SuchinType_BSfelds or, when it returns 0, a slot appended at the end.
                Dim dimm(ilZahl) As Short
                For ilLoopInd = 1 To ilZahl
                    dimm(ilLoopInd) = SuchinType_BSfelds(BS0felds, BS0fz.fseite)
                    If dimm(ilLoopInd) = 0 Then
                        BS0fz.fseite += 1
                        ReDim Preserve BS0felds(BS0fz.fseite)
                        Initialize(BS0felds)
                        dimm(ilLoopInd) = BS0fz.fseite
                    Else
                        TypeInit(dimm(ilLoopInd), BS0felds)
                    End If
                Next

                BSfeldueb(piFeldNr).fptr(2) = dimm(1)

                illFeldIdx = ilSysUrsprung
                ilLoopInd = 0
                Do
                    ilLoopInd += 1
                    BS0felds(dimm(ilLoopInd)).kz = Chr(0)
                    BS0felds(dimm(ilLoopInd)).typ = BSurfelds(illFeldIdx).typ
                    BS0felds(dimm(ilLoopInd)).kurs = BSurfelds(illFeldIdx).kurs
                    ' Circular links: with anz 3, dimm(3).wptr is dimm(1) and dimm(1).zptr is
                    ' dimm(3). The walk follows the UR chain, so the UR chain must have exactly
                    ' anz sides.
                    ilfolge = ilLoopInd + 1
                    If ilLoopInd = ilZahl Then
                        ilfolge = 1
                    End If
                    ilvorgaenger = ilLoopInd - 1
                    If ilLoopInd = 1 Then
                        ilvorgaenger = ilZahl
                    End If
                    BS0felds(dimm(ilLoopInd)).wptr = dimm(ilfolge)
                    BS0felds(dimm(ilLoopInd)).zptr = dimm(ilvorgaenger)
                    ' snr points back to the UR side, as in the first chain, although the record
                    ' index differs from the UR index.
                    BS0felds(dimm(ilLoopInd)).snr = illFeldIdx
                    BS0felds(dimm(ilLoopInd)).anfecke = BSurfelds(illFeldIdx).anfecke
                    BS0felds(dimm(ilLoopInd)).endecke = BSurfelds(illFeldIdx).endecke

                    ' Bestimmen, ob bei Mehrfachstulp der Feldaufbau dieser Seite betroffen ist
                    ilVarNr = MBFL_Feldbestimmen_Stulpseite(ilFStlp, illFeldIdx)

                    ' Second-chain sides are set up with type "V", which makes MBFL_Standardsystem
                    ' use block 2 of the tables for non-wood systems.
                    MBFL_Standardsystem(dimm(ilLoopInd),
                        ilSysZeiger,
                        piFeldNr,
                        "V",
                        blStddnung,
                        ilVarNr,
                        BSurfelds(illFeldIdx).aussen,
                        piInd,
                        BS0felds,
                        BS0fz,
                        BS0feldsupd,
                        BS0bld)

                    'Standardbereich aus der variablen Breite ausfüllen
                    If CSaftmerk.material.IsWood Then VARH_SetzeStandard_Flg(False, dimm(ilLoopInd), BS0felds)

                    If gtVarAllg.bVarianteAktiv Then
                        MBFL_Feldbestimmen_Variante(2, dimm(ilLoopInd), BS0felds)
                    End If

                    illFeldIdx = BSurfelds(illFeldIdx).wptr
                Loop Until illFeldIdx = ilSysUrsprung
            End If
        End If
        csFehlerzeile = klsFehlerzeile  'ReDim-Preserve-Bug
    End Sub

    ' Logik bei der Obereinstieg festhalten ob variabler Bereich aktiv ist
    Sub MBFL_Feldbestimmen_Variante(ByRef piInd As Short, ByRef piIdx As Short, ByRef BS0felds() As Tfeldseite)
        ' Rewrites the three standard indices iStdA, iStdI and iStdB of one side through
        ' VARH_IdxAenderung (selectors 1, 2 and 4). The call is keyed by "F" for pass 1 or "V"
        ' otherwise, the side's profile or frame number, and its corner codes.
        Const klUnterprogrammID As Integer = klModulID + 26
        Dim klsFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = klUnterprogrammID
        'Sub bestimmt die Variante der Fläche vom MB-Schlüssel
        Dim slTyp As String = String.Empty
        Dim ilSNr As Short

        If piInd = 1 Then
            slTyp = "F"
        Else
            slTyp = "V"
        End If

        ' A UR snr above 1000 is used directly; any other is resolved through BS1bld.
        If BSurfelds(BS0felds(piIdx).snr).snr > 1000 Then
            ilSNr = BSurfelds(BS0felds(piIdx).snr).snr
        Else
            ilSNr = BS1bld(BSurfelds(BS0felds(piIdx).snr).snr).snr
        End If

        BS0felds(piIdx).iStdA = VARH_IdxAenderung(BS0felds(piIdx).iStdA, 0, 1 _
                                                , slTyp, ilSNr, Asc_C(BS0felds(piIdx).anfecke), Asc_C(BS0felds(piIdx).endecke), 0, 0, 0, False, False)
        BS0felds(piIdx).iStdI = VARH_IdxAenderung(BS0felds(piIdx).iStdI, 0, 2 _
                                                , slTyp, ilSNr, Asc_C(BS0felds(piIdx).anfecke), Asc_C(BS0felds(piIdx).endecke), 0, 0, 0, False, False)
        BS0felds(piIdx).iStdB = VARH_IdxAenderung(BS0felds(piIdx).iStdB, 0, 4 _
                                                , slTyp, ilSNr, Asc_C(BS0felds(piIdx).anfecke), Asc_C(BS0felds(piIdx).endecke), 0, 0, 0, False, False)
        csFehlerzeile = klsFehlerzeile  'ReDim-Preserve-Bug
    End Sub

    ''' <summary>
    ''' Releases the records side k points to (remark, the four arc pointers, connections) by
    ''' marking them "F" and zeroing the pointer. A remark or arc pointer past the end of its array
    ''' is left as it is. Connection pointers are always zeroed.
    ''' </summary>
    Sub MBFL_feldptraufheben(ByRef k As Short, ByRef BS0felds() As Tfeldseite, ByRef BS0averb() As Taverbindung, ByRef BS0akverb() As Takverbindung)
        Const klUnterprogrammID As Integer = klModulID + 28
        Dim klsFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = klUnterprogrammID
        Dim ilInd As Short

        If BS0felds(k).tptr > 0 And UBound(BSbemerkung) >= BS0felds(k).tptr Then
            BSbemerkung(BS0felds(k).tptr).kz = "F"
            BS0felds(k).tptr = 0
        End If

        If BS0felds(k).ptr > 0 And UBound(BSbogen) >= BS0felds(k).ptr Then
            BSbogen(BS0felds(k).ptr).kz = "F"
            BS0felds(k).ptr = 0
        End If

        If BS0felds(k).iPtrI > 0 And UBound(BSbogen) >= BS0felds(k).iPtrI Then
            BSbogen(BS0felds(k).iPtrI).kz = "F"
            BS0felds(k).iPtrI = 0
        End If

        If BS0felds(k).iPtrL > 0 And UBound(BSbogen) >= BS0felds(k).iPtrL Then
            BSbogen(BS0felds(k).iPtrL).kz = "F"
            BS0felds(k).iPtrL = 0
        End If

        If BS0felds(k).gptr > 0 And UBound(BSbogen) >= BS0felds(k).gptr Then
            BSbogen(BS0felds(k).gptr).kz = "F"
            BS0felds(k).gptr = 0
        End If

        For ilInd = 1 To 2
            If BS0felds(k).vbptr(ilInd) > 0 Then
                ' Bit 8 of kz decides the array for the first connection pointer and bit 16 for
                ' the second: set means BS0akverb, clear means BS0averb.
                If (Asc_C(BS0felds(k).kz) And (8 * ilInd)) = 0 Then

                    If UBound(BS0averb) >= BS0felds(k).vbptr(ilInd) Then
                        BS0averb(BS0felds(k).vbptr(ilInd)).kz = "F"
                    End If

                Else
                    If UBound(BS0akverb) >= BS0felds(k).vbptr(ilInd) Then
                        BS0akverb(BS0felds(k).vbptr(ilInd)).kz = "F"
                    End If
                End If

                BS0felds(k).vbptr(ilInd) = 0
            End If
        Next

        csFehlerzeile = klsFehlerzeile  'ReDim-Preserve-Bug
    End Sub

    ''' <summary>
    ''' True as soon as one of the first piAnz updates has the same level/rank key and kzstulp bit
    ''' 128 set; with piAnz 0 the result is False.
    ''' </summary>
    Function MBFL_FluegelsystemAenderung(ByRef psVglFeld As String, ByRef piAnz As Short, ByRef ptUpd() As Tfeldupdate) As Boolean
        Const klUnterprogrammID As Integer = klModulID + 30
        Dim klsFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = klUnterprogrammID
        Dim ilIdx As Short

        MBFL_FluegelsystemAenderung = False

        For ilIdx = 1 To piAnz
            'Merker: Wechsel des Flügelsystems?
            If ptUpd(ilIdx).ebene.ToString & ptUpd(ilIdx).rang.ToString = psVglFeld AndAlso (Asc_C(ptUpd(ilIdx).kzstulp) And 128) > 0 Then
                MBFL_FluegelsystemAenderung = True
                Exit For
            End If
        Next

        csFehlerzeile = klsFehlerzeile  'ReDim-Preserve-Bug
    End Function

    ''' <summary>
    ''' Clears and rebuilds the sash data of the fields in piFlgIndex. The letters in psEinstieg
    ''' select the work: "U" rebuilds all BS1 sides and "X" only those of the listed fields; "u" and
    ''' "x" do the same for BS2 in wood-aluminium systems; "K" clears the update list. Fields whose
    ''' sash system changed first lose profile markings, variants, additional profiles and layout
    ''' rows. The update list is snapshotted into atFeldUpd, the later steps work from that
    ''' snapshot, and missing stulp profiles collected during the rebuild are reported at the end.
    ''' </summary>
    Sub MBFL_init(ByRef psEinstieg As String, ByRef piAnzind As Short, ByRef piFlgIndex() As Short,
                  ByRef BS1z As Tzaehler, ByRef BS1bld() As Tblendrahmen, ByRef BS1prs() As Tprs,
                  ByRef BS1averb() As Taverbindung, ByRef BS1akverb() As Takverbindung, ByRef BS1iverb() As Tiverbindung,
                  ByRef BS1bldupd() As Trahmenupdate, ByRef BS2z As Tzaehler, ByRef BS2bld() As Tblendrahmen,
                  ByRef BS2prs() As Tprs, ByRef BS2averb() As Taverbindung, ByRef BS2akverb() As Takverbindung,
                  ByRef BS2iverb() As Tiverbindung, ByRef BS2bldupd() As Trahmenupdate, ByRef piAnzEinl As Short,
                  ByRef ptBldEinl() As Teinleger)
        Const klUnterprogrammID As Integer = klModulID + 32
        Dim klsFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = klUnterprogrammID
        Dim ilIdx, ilFeldNr, ilVglFeldIdx, ilI, ilAkt, ilZz, illFeldIdx, ilSeiteIdx As Short
        Dim blFelderloeschen As Boolean
        Dim slVglFeld As String = String.Empty
        Dim alFlgSysUpd(1) As Short
        Dim alVglSysFelder(5) As Short
        Dim atFeldUpd() As Tfeldupdate

        For ilIdx = 1 To piAnzind
            ilFeldNr = piFlgIndex(ilIdx)
            slVglFeld = BSfeldueb(ilFeldNr).ebene.ToString & BSfeldueb(ilFeldNr).rang.ToString

            ' This check reads the live update list, before it is snapshotted further down.
            If MBFL_FluegelsystemAenderung(slVglFeld, BSz.feldupd, BSfeldupd) Then
                'Vergleich mit der Systemübersicht Flg_zur Suche der Profile
                ReDim alFlgSysUpd(1)
                erfz23.PRF_Loeschen(20, 0, alFlgSysUpd, 0)
                erfz23.PRF_Loeschen(20, 0, alFlgSysUpd, 1)

                ReDim alVglSysFelder(5)
                erfz23.PRF_IdNr_Feld(ilFeldNr, False, alVglSysFelder)
                erfz23.PRF_ZurueckSetzen(4, alVglSysFelder, 8)

                If (gtDaten67.iPrfAendToDo And 256) > 0 Then
                    erfz23.PRF_Setzen(4, alVglSysFelder, 1, 0, False)
                End If

                ReDim alVglSysFelder(5)
                erfz23.PRF_IdNr_Feld(ilFeldNr, True, alVglSysFelder)
                erfz23.PRF_ZurueckSetzen(4, alVglSysFelder, 8)

                'Die Updates des Auftragshögers zurücksetzen
                MBFL_init_LoescheAeIr(ilFeldNr)

                ' The four stulp variants are cleared so that MBFL_Systemzuordnen and
                ' MBFL_Standardsystem choose them again.
                For ilI = 1 To 4
                    BSfeldupd(ilFeldNr).iStVar(ilI) = 0
                Next

                With BS1fz
                    MBFL_LoescheZusatzprofile(slVglFeld, .fzprof, BS1fzprof)
                End With

                If CSaftmerk.material.IsWoodAluminum Then
                    With BS2fz
                        MBFL_LoescheZusatzprofile(slVglFeld, .fzprof, BS2fzprof)
                    End With
                End If

                'Anrecken des Überlappungsmakros löschen
                MBFL_AufbauNrLoeschen(ilFeldNr)
            End If
        Next

        ' The bit-256 request applies to every changed field in the loop and is reset only
        ' afterwards.
        gtDaten67.iPrfAendToDo = 0

        ' Full rebuild: every BS1 side is released and the array reset to the UR side count, so
        ' BS1 indices again match UR indices.
        If InStr(psEinstieg, "U") > 0 Then
            'Löschen der UR-Seiten (Gesamte Anlage)
            For ilIdx = 1 To BS1fz.fseite
                MBFL_feldptraufheben(ilIdx, BS1felds, BS1averb, BS1akverb)
            Next

            'Setzen der Feldwerte Anz, Anf, End und Dicke als Auftragswerte
            BS1fz.fseite = BSz.urfseite
            ReDim BS1felds(BS1fz.fseite)
            Initialize(BS1felds)
        End If

        ' Partial rebuild: only sides of listed fields with a chain are released. The second chain
        ' is also marked "F" and fptr(2) reset, so MBFL_Feldbestimmen builds it again.
        If InStr(psEinstieg, "X") > 0 Then
            'Nur betroffen abgearbeiteten Felder
            For ilIdx = 1 To piAnzind
                ilFeldNr = piFlgIndex(ilIdx)

                If BSfeldueb(ilFeldNr).fptr(1) > 0 Then

                    'Nun ist nur die Seite durchzugehen
                    illFeldIdx = BSfeldueb(ilFeldNr).fptr(1)
                    ilSeiteIdx = illFeldIdx

                    Do
                        MBFL_feldptraufheben(ilSeiteIdx, BS1felds, BS1averb, BS1akverb)
                        ilSeiteIdx = BS1felds(ilSeiteIdx).wptr
                    Loop Until ilSeiteIdx = illFeldIdx

                    'Die Schriftlinie durchgehen und Dicke und Profilangaben löschen
                    If Asc_C(BSfeldueb(ilFeldNr).kz) > 90 Then    'Geschlossen

                        illFeldIdx = BSfeldueb(ilFeldNr).fptr(2)
                        ilSeiteIdx = illFeldIdx

                        Do
                            MBFL_feldptraufheben(ilSeiteIdx, BS1felds, BS1averb, BS1akverb)
                            BS1felds(ilSeiteIdx).kz = "F"
                            ilSeiteIdx = BS1felds(ilSeiteIdx).wptr
                        Loop Until ilSeiteIdx = illFeldIdx

                        'Anzahl der Verbinderlinien ist in X-entsprechende Linien im Hauptfeld vorhanden
                        BSfeldueb(ilFeldNr).fptr(2) = 0
                    End If

                End If 'Feld betroffen
            Next

            ' If the UR has more sides than BS1 holds, BS1 is enlarged to that size.
            If BSz.urfseite > BS1fz.fseite Then 'Es gibt Blendrahmen
                ReDim Preserve BS1felds(BSz.urfseite)
                Initialize(BS1felds)
            End If
        End If

        If InStr(psEinstieg, "u") > 0 AndAlso CSaftmerk.material.IsWoodAluminum Then
            'Löschen der UR-Seiten (Gesamte Anlage)
            For ilIdx = 1 To BS2fz.fseite
                MBFL_feldptraufheben(ilIdx, BS2felds, BS2averb, BS2akverb)
            Next

            'Setzen der Feldwerte Anz, Anf, End und Dicke als Auftragswerte
            BS2fz.fseite = BSz.urfseite
            ReDim BS2felds(BS2fz.fseite)
            Initialize(BS2felds)
        End If

        If InStr(psEinstieg, "x") > 0 AndAlso CSaftmerk.material.IsWoodAluminum Then
            'Nur betroffen abgearbeiteten Felder
            For ilIdx = 1 To piAnzind
                ilFeldNr = piFlgIndex(ilIdx)

                ' fptr(2) serves here as the start of the BS2 chain.
                If BSfeldueb(ilFeldNr).fptr(2) > 0 Then 'Zugeordneter Alu-Flügel ist in UR vorhanden ?

                    illFeldIdx = BSfeldueb(ilFeldNr).fptr(2)
                    ilSeiteIdx = illFeldIdx

                    Do
                        MBFL_feldptraufheben(ilSeiteIdx, BS2felds, BS2averb, BS2akverb)
                        ilSeiteIdx = BS2felds(ilSeiteIdx).wptr
                    Loop Until ilSeiteIdx = illFeldIdx
                End If

            Next

            If BSz.urfseite > BS2fz.fseite Then 'Es gibt Blendrahmen
                ReDim Preserve BS2felds(BSz.urfseite)
                Initialize(BS2felds)
            End If
        End If

        'Löschen der Kopien
        'Kopieren Flügelupdate in BSfeldupd (temporär) und in dieser zweiten Struktur löschen
        ilAkt = 0
        ReDim atFeldUpd(0)
        Initialize(atFeldUpd)

        ' atFeldUpd keeps the updates including bit 128, while bit 128 is cleared in BSfeldupd.
        ' From here on, the system-change marker is read only from the snapshot.
        If BSz.feldupd > 0 Then 'Nur Flügel
            ilAkt = BSz.feldupd
            ReDim atFeldUpd(ilAkt)
            Initialize(atFeldUpd)

            For ilIdx = 1 To ilAkt
                atFeldUpd(ilIdx) = BSfeldupd(ilIdx).Clone
                ALLG_SetzeBit(BSfeldupd(ilIdx).kzstulp, 128, 0)
            Next
        End If

        ' "U" or "K" empties the update list and sizes it to the field count.
        If InStr(psEinstieg, "U") > 0 Or InStr(psEinstieg, "K") > 0 Then            'Löschen der Updates       (Umstieg/Kopie)
            BSz.feldupd = 0
            ReDim BSfeldupd(BSz.feldueb)    'Anzahl der Felder vom Auftrag von der AUSFÜHRUNG ÜBERNOMMEN, dass Feldupdates aktualisiert sind
            Initialize(BSfeldupd)
        End If

        If InStr(psEinstieg, "U") > 0 Or InStr(psEinstieg, "X") > 0 Then            'Neuaufbau der UR-Flügelgrundstruktur von UR-Seiten (Umstieg/Kopie)
            'Bei Systemänderung vorher löschen der betroffenen Elemente
            '       BS1fz, BSfeldueb, BSfeldupd
            '       Alle Element des Schlüssels werden in BSfeldupd hinzugefügt
            For ilIdx = 1 To piAnzind
                ilFeldNr = piFlgIndex(ilIdx)
                slVglFeld = BSfeldueb(ilFeldNr).ebene.ToString & BSfeldueb(ilFeldNr).rang.ToString

                'Fälze löschen
                If BS1fz.einlf > 0 Then
                    ' Kind 0 with deletion: inserts with both kz bits clear lose their connections
                    ' and are removed when the field's system changed.
                    blFelderloeschen = True
                    ilVglFeldIdx = 0

                    MBFL_EinlgPtrAufheben(blFelderloeschen, ilVglFeldIdx, slVglFeld, ilAkt, atFeldUpd, BS1fz.einlf, BS1einlf, BS1einl, BS1iverb)
                End If
            Next
        End If

        'Löschen der Einleger (Nur Kopie)
        If InStr(psEinstieg, "u") > 0 Or InStr(psEinstieg, "x") > 0 Then
            For ilIdx = 1 To piAnzind
                ilFeldNr = piFlgIndex(ilIdx)

                If CSaftmerk.material.IsWoodAluminum Then
                    slVglFeld = BSfeldueb(ilFeldNr).ebene.ToString & BSfeldueb(ilFeldNr).rang.ToString

                    If BS2fz.einlf > 0 Then
                        blFelderloeschen = True
                        ilVglFeldIdx = 0

                        MBFL_EinlgPtrAufheben(blFelderloeschen, ilVglFeldIdx, slVglFeld, ilAkt, atFeldUpd, BS2fz.einlf, BS2einlf, BS2einl, BS2iverb)
                    End If
                End If
            Next
        End If

        'wiederherstellen der Feldwerte der geänderten Systeme
        If InStr(psEinstieg, "U") > 0 Or InStr(psEinstieg, "X") > 0 Then
            'Setzen der Feldupdatecounter auf die Anzahl der Felder
            BSz.feldupd = BSz.feldueb

            ' With the update counter set to the field count, update index and field number
            ' coincide; each listed field's update is refilled from the overview.
            For ilIdx = 1 To piAnzind
                ilFeldNr = piFlgIndex(ilIdx)

                BSfeldupd(ilFeldNr).ebene = BSfeldueb(ilFeldNr).ebene
                BSfeldupd(ilFeldNr).rang = BSfeldueb(ilFeldNr).rang

                For ilI = 1 To 4
                    BSfeldupd(ilFeldNr).sIdNr(ilI) = BSfeldueb(ilFeldNr).sIdNr(ilI)
                    BSfeldupd(ilFeldNr).sIdWo(ilI) = BSfeldueb(ilFeldNr).sIdWo(ilI)
                Next

                ' The low stulp bits are cleared and, for stulp fields, set again from
                ' iStulpfolge; MBFL_Systemzuordnen later reads iStulpfolge back from the low four
                ' bits.
                ALLG_SetzeBit(BSfeldupd(ilFeldNr).kzstulp, 15, 0)

                If (Asc_C(BSfeldueb(ilFeldNr).hz) And 3) > 0 Then
                    ALLG_SetzeBit(BSfeldupd(ilFeldNr).kzstulp, BSfeldueb(ilFeldNr).iStulpfolge, 1)
                End If

                'Systemzuordnung der Felddaten: BS1fz und BSfeldueb (Neu bestimmen)
                MBFL_Systemzuordnen(1, ilFeldNr, ilAkt, atFeldUpd)

                'Standard Felddaten und Nummernkreise
                MBFL_Feldbestimmen(1, ilFeldNr, ilAkt, atFeldUpd, BS1fz, BS1felds, BS1z, BS1bld, BS1prs, BS1bldupd, BS1feldsupd)

                ' For closed contours, the second chain's system is fsys(1) + 1 in wood systems
                ' and fsys(1) otherwise.
                If Asc_C(BSfeldueb(ilFeldNr).kz) > 90 Then  'geschlossene Kontur
                    If BSfeldueb(ilFeldNr).fsys(1) > 0 Then
                        If CSaftmerk.material.IsWood Then
                            BSfeldueb(ilFeldNr).fsys(2) = BSfeldueb(ilFeldNr).fsys(1) + 1
                        Else
                            BSfeldueb(ilFeldNr).fsys(2) = BSfeldueb(ilFeldNr).fsys(1)
                        End If
                    End If
                End If
            Next
        End If

        'Aufbau der Alu-Sytem-Flügel-Index beim Komplettstart
        If InStr(psEinstieg, "u") > 0 Or InStr(psEinstieg, "x") > 0 Then

            For ilIdx = 1 To piAnzind
                ilFeldNr = piFlgIndex(ilIdx)

                'Aufbau des Alu-Flügel-Systems für die Alu-Elemente der Kombination (Flügel)
                If CSaftmerk.material.IsWoodAluminum Then
                    'Systemzuordnung der Felddaten: BS1fz und BSfeldueb (Neu bestimmen)
                    MBFL_Systemzuordnen(2, ilFeldNr, ilAkt, atFeldUpd)

                    'Standard Felddaten und Nummernkreise
                    MBFL_Feldbestimmen(2, ilFeldNr, ilAkt, atFeldUpd, BS2fz, BS2felds, BS2z, BS1bld, BS2prs, BS2bldupd, BS2feldsupd)
                End If
            Next
        End If

        'Aufbau der FLÜGEL-Einleger beim Komplettstart UND KOMBINATION
        If InStr(psEinstieg, "U") > 0 Or InStr(psEinstieg, "X") > 0 Then

            'BS1fz.einlf ist Index auf alle Einleger und steht daher (weil löschen von Einlegern erst im Anschluß)
            'im Alu-Breitennachlauf unten
            'Plus-Ecken-Einleger-Teillösung
            If CSaftmerk.material.IsAluPlus Then
                ' AluPlus systems check frame-related inserts in MBFL_BldEinlgPruefen and return
                ' the removed ones through piAnzEinl and ptBldEinl. Other systems handle kind-1
                ' inserts per field, deleting them only when hz bit &H40 is set and the system
                ' changed.
                Call MBFL_BldEinlgPruefen(piAnzind, piFlgIndex, ilAkt, atFeldUpd, BS1fz, BS1einlf, BS1einl, BS1iverb, BS1bldfeldsteil, piAnzEinl, ptBldEinl)
            Else

                For ilIdx = 1 To piAnzind
                    ilFeldNr = piFlgIndex(ilIdx)
                    slVglFeld = BSfeldueb(ilFeldNr).ebene.ToString & BSfeldueb(ilFeldNr).rang.ToString

                    If BS1fz.einlf > 0 Then
                        blFelderloeschen = (Asc_C(BSfeldueb(ilFeldNr).hz) And &H40) = &H40
                        ilVglFeldIdx = 1

                        MBFL_EinlgPtrAufheben(blFelderloeschen, ilVglFeldIdx, slVglFeld, ilAkt, atFeldUpd, BS1fz.einlf, BS1einlf, BS1einl, BS1iverb)
                    End If
                Next
            End If
        End If

        If InStr(psEinstieg, "u") > 0 Or InStr(psEinstieg, "x") > 0 Then

            For ilIdx = 1 To piAnzind
                ilFeldNr = piFlgIndex(ilIdx)

                If CSaftmerk.material.IsWoodAluminum Then
                    slVglFeld = BSfeldueb(ilFeldNr).ebene.ToString & BSfeldueb(ilFeldNr).rang.ToString

                    If BS2fz.einlf > 0 Then 'Noch vorhanden??
                        blFelderloeschen = (Asc_C(BSfeldueb(ilFeldNr).hz) And &H40) = &H40
                        ilVglFeldIdx = 1
                        MBFL_EinlgPtrAufheben(blFelderloeschen, ilVglFeldIdx, slVglFeld, ilAkt, atFeldUpd, BS2fz.einlf, BS2einlf, BS2einl, BS2iverb)
                    End If
                End If
            Next
        End If

        'Einleger löschen, die den gleich Profiltyp haben und austauschbar sind
        '(Derzeit nur Eckpfosten)

        For ilIdx = 1 To ilAkt
            ' After the rebuild, update index equals field number, so an update with bit 128 is
            ' matched against the listed fields by index.
            If (Asc_C(atFeldUpd(ilIdx).kzstulp) And 128) > 0 Then
                For ilI = 1 To piAnzind
                    If piFlgIndex(ilI) = ilIdx Then
                        MBFL_LoescheFluegelaenderungen(ilIdx, BS1felds, BS1fz.feldsupd, BS1feldsupd, BS1z.rahmupd, BS1bldupd, BS1bld)

                        If CSaftmerk.material.IsWoodAluminum Then
                            MBFL_LoescheFluegelaenderungen(ilIdx, BS2felds, BS2fz.feldsupd, BS2feldsupd, BS2z.rahmupd, BS2bldupd, BS1bld)
                        End If

                        Exit For
                    End If
                Next
            End If
        Next

        'Standard Zusatzprofile (Flügel)
        For ilIdx = 1 To piAnzind
            ilFeldNr = piFlgIndex(ilIdx)
            MBFL_StandardZusatzprofile(1, ilFeldNr, BS1fz.fzprof, BS1fzprof)

            'Standard Alu Zusatzprofile (Flügel)
            If CSaftmerk.material.IsWoodAluminum Then
                MBFL_StandardZusatzprofile(2, ilFeldNr, BS2fz.fzprof, BS2fzprof)
            End If
        Next

        Array.Clear(atFeldUpd, 0, atFeldUpd.Length)

        'Einen eventuellen Überschlageungsfehler anzeigen
        If BSz.iAnzFS > 0 Then
            ' ilFeldNr is reused as the count of distinct profile numbers, and blFelderloeschen as
            ' "already listed". E.g. flagged entries "P1", "P2", "P1" give two messages 2002,
            ' followed by the summary 500/567 and its evaluation.
            ilFeldNr = 0
            Dim aslProfNR(1) As String
            Initialize(aslProfNR, String.Empty)

            For ilZz = 1 To BSz.iAnzFS
                If BSfehlStulp(ilZz).bKommtVor Then
                    blFelderloeschen = False

                    For ilI = 1 To ilFeldNr
                        If BSfehlStulp(ilZz).sProfNr = aslProfNR(ilI) Then
                            blFelderloeschen = True
                            Exit For
                        End If
                    Next

                    If blFelderloeschen = False Then
                        ilFeldNr += 1
                        ReDim Preserve aslProfNR(ilFeldNr)
                        Initialize(aslProfNR, String.Empty)
                        aslProfNR(ilFeldNr) = BSfehlStulp(ilZz).sProfNr
                    End If
                End If
            Next

            For ilIdx = 1 To ilFeldNr
                ALLG_FEHL_aufnehmen(2, 2002, 12, aslProfNR(ilIdx), 104, False)
            Next

            If ilFeldNr > 0 Then
                ALLG_FEHL_aufnehmen(2, 500, 0, String.Empty, 567, False)
                ALLG_FEHL_auswerten(0)
            End If
        End If

        csFehlerzeile = klsFehlerzeile  'ReDim-Preserve-Bug
    End Sub

    ''' <summary>
    ''' Resets stored values that reference the field. For wood systems whose first system record
    ''' has kz "F", every BSflgER row listing the field in sFeld gets eStich 0; sFeld is read in
    ''' two-character pieces through GetInt16. Then the first BSeinlER row with eStich that names
    ''' the field via DatenEinlegerER gets eStich 0.
    ''' </summary>
    Sub MBFL_init_LoescheAeIr(ByRef piFeldNr As Short)
        Const klUnterprogrammID As Integer = klModulID + 33
        Dim klsFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = klUnterprogrammID
        Dim ilZeile, ilAnz, ilIdx, ilFStichAnz As Short

        'Prüfen ob Material Holz ist
        If CSaftmerk.material.IsWoodOrWoodAluminum Then
            'Prüfen ob holzsystem älter als 5.10 ist Für diese Updates rücksetzen
            If BSfeldupd(piFeldNr).sysptr(1) > 0 Then
                If SSHflgs(BSfeldupd(piFeldNr).sysptr(1)).kz = "F" Then

                    'Abschnittnr älter als Version 5.11 werden zurückgesetzt
                    '- Flügelverschraubung
                    For ilZeile = 1 To BSz.iFlgER   'Flügelverstärkung
                        If BSflgER(ilZeile).eStich > 0 Then
                            ilAnz = Len(BSflgER(ilZeile).sFeld) / 2
                            For ilIdx = 1 To ilAnz
                                ilFStichAnz = GetInt16(Mid(BSflgER(ilZeile).sFeld, 1 + ((ilIdx - 1) * 2), 2))
                                If piFeldNr = ilFStichAnz Then
                                    BSflgER(ilZeile).eStich = 0
                                    Exit For
                                End If
                            Next
                        End If
                    Next
                End If
            End If
        End If

        'älter als 5.11 "eckig rund"
        For ilZeile = 1 To BSz.iEinlER
            If BSeinlER(ilZeile).eStich > 0 Then
                Dim slWerte(1) As DatenEckigRundEinleger
                Initialize(slWerte)

                Call DatenEinlegerER(ilZeile, ilAnz, slWerte)
                For ilIdx = 1 To ilAnz
                    If piFeldNr = slWerte(ilIdx).iFeld Then
                        BSeinlER(ilZeile).eStich = 0
                        ' The routine returns on the first match, so later BSeinlER rows are not
                        ' examined.
                        csFehlerzeile = klsFehlerzeile  'ReDim-Preserve-Bug
                        Exit Sub
                    End If
                Next
            End If
        Next

        csFehlerzeile = klsFehlerzeile  'ReDim-Preserve-Bug
    End Sub

    ''' <summary>
    ''' Entry for rebuilding sash fields and their contours. "U" or "X" in either case runs
    ''' MBFL_init and MBFL_ebenenurfeld, while MBFL_init itself distinguishes upper and lower case.
    ''' MBBE_Gesamt always runs. With "A", each field gets its BS1 outer contour and correction, and
    ''' closed contours also get the composite chain. Any failure sets a jz bit and ends the routine
    ''' before the "a" stage, which builds the aluminium chain for fields with kz "U".
    ''' </summary>
    Sub MBFL_InitundAussen(ByRef einstieg As String, ByRef anzind As Short, ByRef flgindex() As Short)
        Const klUnterprogrammID As Integer = klModulID + 34
        Dim klsFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = klUnterprogrammID
        Dim ilIdx, ilFlgnr, ilistd As Short
        Dim blhzna, blEinlgGeloescht As Boolean

        'Übergabe der Sichtanschubbänge aus ERF262 für MBFL_init
        Dim ptBldFlg(1) As Teinleger   'Flügel-Füllung / Einleger mit Verweis auf quadratischen Rahmen (z. B. Glas, Blech)
        Initialize(ptBldFlg)

        If InStr(UCase(einstieg), "U") > 0 Or InStr(UCase(einstieg), "X") > 0 Then 'Initialisieren der Felder wenn Umstieg
            Call MBFL_init(einstieg, anzind, flgindex, BS1z, BS1bld, BS1prs, BS1averb, BS1akverb, BS1iverb, BS1bldupd, BS2z, BS2bld, BS2prs, BS2averb, BS2akverb, BS2iverb, BS2bldupd, ilistd, ptBldFlg)

            'Die Ebenenursprungsfeldern die seite besetzen
            Call MBFL_ebenenurfeld(anzind, flgindex, BS1bldueb, BS1bld)
        End If

        ' ilistd and ptBldFlg carry the count and copies of inserts removed by
        ' MBFL_BldEinlgPruefen; they stay at 0 and an empty list when that step did not run.
        MBBE_Gesamt(einstieg, ilistd, ptBldFlg)

        'Alle Felder außen bestimmen
        If InStr(einstieg, "A") > 0 Then          'Außenkonturaufbau, nur Einstieg 'A', bzw. für Alu-Holz ab V3.6 'A und a'
            ' Wood: at the first closed field, bit 1 of merkmal4 is cleared if set, otherwise bit
            ' 3 is set; later closed fields do not change it.
            If CSaftmerk.material.IsWood Then
                For ilIdx = 1 To anzind
                    ilFlgnr = flgindex(ilIdx)

                    'nur geschlossene Linien
                    If Asc_C(BSfeldueb(ilFlgnr).kz) > 90 Then
                        'Geschlossene Kontur, die nicht der Durchgang sein kann ist das Urschild ist eine Verbundlinie
                        If (Asc_C(CSaftmerk.merkmal4) And 1) = 1 Then      'Verbund Zahnung Flügel
                            ALLG_SetzeBit(CSaftmerk.merkmal4, 1, 0)
                        Else            'Verbundkonturen bei Einstieg A übernehmen
                            ALLG_SetzeBit(CSaftmerk.merkmal4, 3, 1)
                        End If

                        Exit For
                    End If
                Next
            End If

            blEinlgGeloescht = False

            For ilIdx = 1 To anzind
                ilFlgnr = flgindex(ilIdx)

                'Außenkontur bilden
                'Löschen jeder Linie, sonst kann nicht erkannt werden welche Felder betroffen und gelöscht werden
                'also Löschen von XS-Linien erfolgt beim Einleger-Einfügen und nicht im init 
                ALLG_SetzeBit(BSfeldueb(ilFlgnr).jz, 3, 0)

                'Lösche FUR Einleger aus BSfeldueb Falls BSfeldueb nicht in Ausführung geupdated wurde und nochmal geupdated werden muss
                Call MBFL_Loeschungzuruecksetzen(BSfeldueb(ilFlgnr).urptr, BSfeldueb(ilFlgnr).fptr(1))

                'Aussenkontur mit Fehlerrückgabe
                xbDirektfehler = False

                ' xbDirektfehler is reset before each step and read right after it. Markers left
                ' from a previous run were cleared just before by MBFL_Loeschungzuruecksetzen.
                MBFL_aussen(ilFlgnr, BSfeldueb(ilFlgnr).kz.ToString, BSfeldueb(ilFlgnr).hz.ToString, BSfeldueb(ilFlgnr).iStulpfolge,
                               BSfeldueb(ilFlgnr).anz, BSfeldueb(ilFlgnr).urptr, BSfeldueb(ilFlgnr).fptr(1))

                ' A failure in the main contour sets jz bit 1, and failures in the composite chain
                ' set bit 2. Any such failure stops the aluminium stage for all fields.
                If xbDirektfehler Then
                    ALLG_SetzeBit(BSfeldueb(ilFlgnr).jz, 1, 1)
                    blEinlgGeloescht = True
                Else
                    blhzna = ((Asc_C(BSfeldueb(ilFlgnr).hz) And &H40) = &H40)

                    Call MBFL_aussenkorrektur(blhzna, BSfeldueb(ilFlgnr).anz, BSfeldueb(ilFlgnr).fptr(1), BS1felds)

                    'Fehlerbehandlung
                    If xbDirektfehler Then
                        ALLG_SetzeBit(BSfeldueb(ilFlgnr).jz, 1, 1)
                        blEinlgGeloescht = True
                    Else
                        If Asc_C(BSfeldueb(ilFlgnr).kz) > 90 Then 'Geschlossene Kontur
                            ' The composite chain exists only for closed contours, and its
                            ' correction runs on the chain starting at fptr(2).
                            Call MBFL_aussenVerbund(ilFlgnr, BSfeldueb(ilFlgnr).fptr(1), BSfeldueb(ilFlgnr).fptr(2), BSfeldueb(ilFlgnr).anz, BS1bld)

                            If xbDirektfehler Then
                                ALLG_SetzeBit(BSfeldueb(ilFlgnr).jz, 2, 1)
                                blEinlgGeloescht = True
                            Else
                                Call MBFL_aussenkorrektur(blhzna, BSfeldueb(ilFlgnr).anz, BSfeldueb(ilFlgnr).fptr(2), BS1felds)

                                If xbDirektfehler Then
                                    ALLG_SetzeBit(BSfeldueb(ilFlgnr).jz, 2, 1)
                                    blEinlgGeloescht = True
                                End If
                            End If
                        End If
                    End If
                End If
            Next
        End If

        'Einleger wurden gelöscht...........
        If blEinlgGeloescht Then
            csFehlerzeile = klsFehlerzeile  'ReDim-Preserve-Bug
            Exit Sub
        End If

        If InStr(einstieg, "a") > 0 Then          'Außenkontur-Aufbau/ Alu (Holz-Verbund) Kontur
            'Alu-Kontur bestimmen
            For ilIdx = 1 To anzind
                ilFlgnr = flgindex(ilIdx)

                'Außenkontur bilden für Holz-Alu-Systeme, wenn Fehler einer der
                'Konturteile auftritt die Einleger löschen
                If BSfeldueb(ilFlgnr).kz = "U" Then

                    'Außenkontur mit Fehlerrückgabe
                    xbDirektfehler = False

                    'Ziel: Löschen der Einleger die sich auf den nicht vorhandenen Flügel beziehen!
                    Call MBFL_aussenHolzAlu(ilFlgnr)

                    ' A failure in the aluminium chain or its correction sets jz bit 2.
                    If xbDirektfehler Then
                        ALLG_SetzeBit(BSfeldueb(ilFlgnr).jz, 2, 1)
                        blEinlgGeloescht = True
                    Else
                        blhzna = (Asc_C(BSfeldueb(ilFlgnr).hz) And &H40) = &H40
                        Call MBFL_aussenkorrektur(blhzna, BSfeldueb(ilFlgnr).anz, BSfeldueb(ilFlgnr).fptr(2), BS2felds)

                        'Fehlerbehandlung
                        If xbDirektfehler Then
                            ALLG_SetzeBit(BSfeldueb(ilFlgnr).jz, 2, 1)
                            blEinlgGeloescht = True
                        End If
                    End If
                End If
            Next
        End If
        csFehlerzeile = klsFehlerzeile  'ReDim-Preserve-Bug
    End Sub

    ''' <summary>
    ''' For each UR side of a field, resets its "E" updates via EH_SatzZuruecksetzen. It also clears
    ''' chbyte and iChange of the first "F", "V" or "Y" update matching the side's profile or frame
    ''' number and corners. BS0felds is indexed by the UR index, as MBFL_Feldbestimmen lays out the
    ''' first chain. Nothing happens with an empty update list or a field without UR sides.
    ''' </summary>
    Sub MBFL_LoescheFluegelaenderungen(ByRef piFeldNr As Short, ByRef BS0felds() As Tfeldseite, ByRef BS0fzfeldsupd As Short, ByRef BS0feldsupd() As Trahmenupdate, ByRef BS0zrahmupd As Short, ByRef BS0bldupd() As Trahmenupdate, ByRef BS0bld() As Tblendrahmen)
        Const klUnterprogrammID As Integer = klModulID + 36
        Dim klsFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = klUnterprogrammID
        Dim ilIdx, ilFStart, ilFSNr, ilSNr As Short
        Dim slAnf, slEnd As String

        If BS0fzfeldsupd = 0 Then
            csFehlerzeile = klsFehlerzeile  'ReDim-Preserve-Bug
            Exit Sub
        End If

        ilFStart = BSfeldueb(piFeldNr).urptr

        If ilFStart = 0 Then 'Kein Feld
            csFehlerzeile = klsFehlerzeile  'ReDim-Preserve-Bug
            Exit Sub
        End If

        ilFSNr = ilFStart

        'Alle Flügel im Update suchen und entfernen
        Do
            If BSurfelds(ilFSNr).snr > 1000 Then
                ilSNr = BSurfelds(ilFSNr).snr
            Else
                ilSNr = BS1bld(BSurfelds(ilFSNr).snr).snr
            End If

            slAnf = BS0felds(ilFSNr).anfecke.ToString
            slEnd = BS0felds(ilFSNr).endecke.ToString

            EH_SatzZuruecksetzen("E", ilSNr, slAnf, slEnd, BS0fzfeldsupd, BS0feldsupd)

            For ilIdx = 1 To BS0fzfeldsupd
                ' The And inside the parentheses is not short-circuited, so all three comparisons
                ' run; only the first matching update is cleared.
                If InStr("FVY", BS0feldsupd(ilIdx).typ.ToString) > 0 _
                    AndAlso (BS0feldsupd(ilIdx).idnr1 = ilSNr _
                    And BS0feldsupd(ilIdx).idnr2 = slAnf _
                    And BS0feldsupd(ilIdx).idnr3 = slEnd) Then

                    BS0feldsupd(ilIdx).chbyte = Chr(0)
                    BS0feldsupd(ilIdx).iChange = 0
                    Exit For
                End If
            Next

            ilFSNr = BSurfelds(ilFSNr).wptr
        Loop Until ilFSNr = ilFStart

        csFehlerzeile = klsFehlerzeile  'ReDim-Preserve-Bug
    End Sub

    ''' <summary>
    ''' Removes every additional profile with the level/rank key psVglFeld by compacting the kept
    ''' records to the front. E.g. keys A1, B1, A1 with psVglFeld "A1" leave one record B1 and a
    ''' count of 1.
    ''' </summary>
    Sub MBFL_LoescheZusatzprofile(ByRef psVglFeld As String, ByRef BS0fzfzprof As Short, ByRef BS0fzprof() As Tflgzusatzprofil)
        Const klUnterprogrammID As Integer = klModulID + 38
        Dim klsFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = klUnterprogrammID
        Dim ilAnzZ As Short
        Dim ilAnz As Short

        'gefundene Sätze aus BS0fzprof löschen
        ilAnz = 0

        For ilAnzZ = 1 To BS0fzfzprof

            If (BS0fzprof(ilAnzZ).ebene.ToString & BS0fzprof(ilAnzZ).rang.ToString <> psVglFeld) Then
                ilAnz += 1
                BS0fzprof(ilAnz) = BS0fzprof(ilAnzZ).Clone
            End If
        Next

        BS0fzfzprof = ilAnz
        csFehlerzeile = klsFehlerzeile  'ReDim-Preserve-Bug
    End Sub

    ' Alle Flags der Linie und den URPtr von der Ebene und Abseite löschen, wird benötigt bei UR,K bzw. Ka um die
    ' Anzahl TUR/TUF/K bzw. A zu bestimmen (Löschen der G-Linien)Durchgang nötig! Bsp: 1.Durchgang BS1felds kann anz schon
    ' ungleich 0 haben aufgrund des Einlesens der BS1felds für den 2. Durchgang
    Sub MBFL_Loeschungzuruecksetzen(ByRef piStartUr As Short, ByRef piStart As Short)
        ' Clears deletion markers before a new contour run. Bit 4 is cleared on each UR side of
        ' the chain without bit 32 (Fests), and 39 on each BS1 side whose UR side lacks bit 32;
        ' fixed sides keep their markers. Both chains are walked once around via wptr.
        Const klUnterprogrammID As Integer = klModulID + 40
        Dim klsFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = klUnterprogrammID
        Dim ilSeiteIdx As Short

        ilSeiteIdx = piStartUr

        Do
            If (Asc_C(BSurfelds(ilSeiteIdx).kz) And 32) = 0 Then  ' Fests
                ALLG_SetzeBit(BSurfelds(ilSeiteIdx).kz, 4, 0)   'lösche Löschen
            End If

            ilSeiteIdx = BSurfelds(ilSeiteIdx).wptr
        Loop Until ilSeiteIdx = piStartUr

        ilSeiteIdx = piStart

        Do
            If (Asc_C(BSurfelds(BS1felds(ilSeiteIdx).snr).kz) And 32) = 0 Then  ' Fests
                ALLG_SetzeBit(BS1felds(ilSeiteIdx).kz, 39, 0)   'lösche Löschen
            End If

            ilSeiteIdx = BS1felds(ilSeiteIdx).wptr
        Loop Until ilSeiteIdx = piStart

        csFehlerzeile = klsFehlerzeile  'ReDim-Preserve-Bug
    End Sub

    ''' <summary>
    ''' Allocates a new arc record from erfz15.BOG_zeigerholen and copies kz, vorrang and centre
    ''' from bptr. The radius grows by abzug for type "a" and shrinks for any other type, e.g. 500
    ''' with 48 gives 452. A non-zero achsmass keeps the original radius. A negative radius records
    ''' error 219, but the record is still returned.
    ''' </summary>
    Function MBFL_neuerbogen(ByRef bptr As Short, ByRef abzug As Single, typ As String) As Short
        Const klUnterprogrammID As Integer = klModulID + 42
        Dim klsFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = klUnterprogrammID
        Dim ilBg As Short = 0

        MBFL_neuerbogen = erfz15.BOG_zeigerholen(ilBg)

        BSbogen(MBFL_neuerbogen).kz = BSbogen(bptr).kz
        BSbogen(MBFL_neuerbogen).vorrang = BSbogen(bptr).vorrang
        BSbogen(MBFL_neuerbogen).mpx = BSbogen(bptr).mpx
        BSbogen(MBFL_neuerbogen).mpy = BSbogen(bptr).mpy

        If typ = "a" Then
            BSbogen(MBFL_neuerbogen).radius = BSbogen(bptr).radius + abzug
        Else
            BSbogen(MBFL_neuerbogen).radius = BSbogen(bptr).radius - abzug
        End If

        If CSaftmerk.achsmass <> 0 Then
            BSbogen(MBFL_neuerbogen).radius = BSbogen(bptr).radius
        End If

        If BSbogen(MBFL_neuerbogen).radius < 0 Then
            ALLG_FEHL_aufnehmen(2, 400, 0, String.Empty, 219, False)
        End If

        csFehlerzeile = klsFehlerzeile  'ReDim-Preserve-Bug
    End Function

    ''' <summary>
    ''' Maps a level reference through a profile and returns awert unchanged unless there is more
    ''' than one level. With more levels, the profile's prstab value (.ax for "P", .ay otherwise) is
    ''' searched in the lugr column for "A" or the rogr column otherwise. The index of the first
    ''' match is returned as Chr(index), e.g. a match at level 2 gives Chr(2); no match keeps awert.
    ''' </summary>
    Function MBFL_querverweisEbene(ByVal awert As String, ByRef pnr As Short, ByRef t As String, ByRef m As String, ByRef anzeb As Short, ByRef ptEbene() As VermEbene) As String
        Const klUnterprogrammID As Integer = klModulID + 44
        Dim klsFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = klUnterprogrammID
        Dim ilIdx As Short
        Dim ila As Short

        MBFL_querverweisEbene = awert

        If anzeb > 1 Then 'Mehrebenensystem wird Übergang gebildet
            'Suchen der zugeordneten Ebene, wenn die Hauptlinie bei MBFL_aussen gebröchen wurde
            If t = "P" Then  'Profil
                ila = prstab(pnr).ax
            Else
                ila = prstab(pnr).ay
            End If

            If m = "A" Then  'Ablageebene für außenanschlag
                For ilIdx = 1 To anzeb
                    If ila = ptEbene(ilIdx).lugr Then
                        MBFL_querverweisEbene = Chr(ilIdx)
                        csFehlerzeile = klsFehlerzeile  'ReDim-Preserve-Bug
                        Exit Function
                    End If
                Next
            Else
                For ilIdx = 1 To anzeb
                    If ila = ptEbene(ilIdx).rogr Then
                        MBFL_querverweisEbene = Chr(ilIdx)
                        csFehlerzeile = klsFehlerzeile  'ReDim-Preserve-Bug
                        Exit Function
                    End If
                Next
            End If
        End If

        csFehlerzeile = klsFehlerzeile  'ReDim-Preserve-Bug
    End Function

    ''' <summary>
    ''' Sets width, standard pointer and thickness of one side for system piSysPtr, then applies
    ''' stored updates. Wood sides take widths and pointers from SSHflgs by position: framed fields
    ''' use bptr and type "Y", stulp sides the stulp entries. Aluminium sides take the pointer from
    ''' the stulp variant or the system's position table, and the width from the main profile. With
    ''' a system change the routine stops before updates are read. Otherwise Rahmenaenderungensuchen
    ''' supplies width and pointer, and change bits, Einstand corrections, remark and cut-stop flags
    ''' are transferred.
    ''' </summary>
    Sub MBFL_Standardsystem(ByVal piIdx As Short, ByRef piSysPtr As Short, ByRef piFeldNr As Short, ByRef psTyp As String, ByRef pbFluegelSystemAenderung As Boolean, ByRef piStulpseite As Short, ByRef ptKoord As echtkoord, ByRef piIndex As Short, ByRef BS0felds() As Tfeldseite, ByRef BS0fz As Tfzaehler, ByRef BS0feldsupd() As Trahmenupdate, ByRef BS0bld() As Tblendrahmen)
        'Bestimmung der Feldausbildung nach der Systemzuordnung
        Const klUnterprogrammID As Integer = klModulID + 46
        Dim klsFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = klUnterprogrammID
        Dim ilStd, ilFeldVariante, ilStlpseite, ilVariante, illPos, ilDefWSWert, ilVZnr, ilMxStgrOrNull As Short
        Dim blVstneu, blHolz, blStddnung As Boolean
        Dim slTyp As String = String.Empty
        Dim slHolz As String = String.Empty
        Dim slAnf, slEnd As String    'Damit Rahmenaenderungensuchen und Doppelpunkt der Übergabeparameter nicht zum Typecast auf ':' nach 'End' führt

        Dim gtFeldSysA As New Datenausbldupdate

        With gtFeldSysA
            slTyp = psTyp
            slHolz = UCase(BSfeldueb(piFeldNr).kz.ToString)

            ' kz is uppercased first, so "h" and "u" count as wood too; pass 2 never takes the
            ' wood branch.
            If InStr("HU", slHolz) > 0 AndAlso piIndex = 1 Then
                blHolz = True
            End If

            'Breite addieren oder nicht
            If piSysPtr > 0 Then
                If blHolz Then
                    illPos = ALLG_BestimmeLageHolz(BS0felds(piIdx).kurs.ToString, ptKoord)
                    BS0felds(piIdx).breite = SSHflgs(piSysPtr).breite(illPos)

                    ' Framed field (hz &H40): the side uses bptr, the update type becomes "Y", and
                    ' blStddnung keeps the thickness update below from running.
                    If (Asc_C(BSfeldueb(piFeldNr).hz) And &H40) = &H40 Then     'gefasst
                        blStddnung = True       'Flügel vom Rahmen abziehen
                        BS0felds(piIdx).stdptr = SSHflgs(piSysPtr).bptr(illPos)
                        slTyp = "Y"
                    Else
                        ' On stulp sides, piStulpseite (1 or 2) selects both the pointer and the
                        ' width of the stulp entry.
                        If piStulpseite > 0 Then
                            BS0felds(piIdx).stdptr = SSHflgs(piSysPtr).qstlp(piStulpseite)
                            BS0felds(piIdx).breite = SSHflgs(piSysPtr).breitestlp(piStulpseite)
                        Else
                            BS0felds(piIdx).stdptr = SSHflgs(piSysPtr).qptr(illPos)
                        End If

                        BS0felds(piIdx).eDicke = SSHflgq(BS0felds(piIdx).stdptr).eDicke(1)
                    End If
                ElseIf InStr("AKP", slHolz) > 0 OrElse piIndex = 2 Then            'Alu
                    'Lage aus Koordinaten
                    'weiterreichen des Falz

                    illPos = CShort(Val(ALLG_BestimmeLageKunst(BS0felds(piIdx).kurs.ToString, ptKoord, False)))
                    BS0felds(piIdx).stdptr = 0
                    BS0felds(piIdx).breite = 0

                    If psTyp = "V" Then
                        ' Second-chain sides ("V") read block 2 of the system tables, others block
                        ' 1.
                        ilMxStgrOrNull = 2
                    Else
                        ilMxStgrOrNull = 1
                    End If

                    If piStulpseite > 0 Then
                        ilStlpseite = (Val(BS0felds(piIdx).kurs) + 1) \ 2
                        'Aus der Feldübersicht (BSfeldupd) die Variantennummer holen....
                        ilFeldVariante = BSfeldupd(piFeldNr).iStVar(ilStlpseite)

                        ' Without a stored variant for this side, the system's default variant is
                        ' taken and stored in BSfeldupd.
                        If ilFeldVariante = 0 AndAlso SSKfsysa(SSKfsysv(piSysPtr).iPtrAllg).iSptr > 0 Then
                            ilFeldVariante = SSKstvar(SSKfsysa(SSKfsysv(piSysPtr).iPtrAllg).iSptr).iVarNr
                            BSfeldupd(piFeldNr).iStVar(ilStlpseite) = ilFeldVariante
                        End If

                        ilVariante = STDK_StulpVariante(piSysPtr, ilFeldVariante, True, blVstneu)

                        If blVstneu Then
                            BSfeldupd(piFeldNr).iStVar(ilStlpseite) = ilFeldVariante
                        End If

                        BS0felds(piIdx).stdptr = SSKstvar(ilVariante).iStdPtr(ilMxStgrOrNull, piStulpseite)
                    Else
                        With SSKfsysv(piSysPtr)
                            ' The first table entry with this position and yWas 0 supplies the
                            ' pointer; with none, stdptr and breite stay 0.
                            For ilStd = .iFptr(ilMxStgrOrNull) To .iFptr(ilMxStgrOrNull) + .iFanz(ilMxStgrOrNull) - 1
                                If SSKfsysp(ilStd).yLage = illPos Then
                                    If SSKfsysp(ilStd).yWas = 0 Then        'Nummernkreis wie nicht bei HdGlasesch
                                        BS0felds(piIdx).stdptr = SSKfsysp(ilStd).iStdPtr
                                        Exit For
                                    End If
                                End If
                            Next
                        End With
                    End If

                    If BS0felds(piIdx).stdptr > 0 Then
                        BS0felds(piIdx).breite = SSKhp(SSKhpv(BS0felds(piIdx).stdptr).iPtrHP).eBreite
                    End If

                End If
            End If

            ' On a system change, stored updates are not applied to the side.
            If pbFluegelSystemAenderung Then
                csFehlerzeile = klsFehlerzeile  'ReDim-Preserve-Bug
                Exit Sub
            End If

            'Updates werden NICHT in der UR-NICHT angewandt
            .breite = BS0felds(piIdx).breite
            ' The search record is preset with the values just computed, and the side takes back
            ' whatever .breite and .ptr(1) hold after Rahmenaenderungensuchen.
            .ptr(1) = BS0felds(piIdx).stdptr
            .ptr(5) = 0
            .segm = 0
            .fbptr = 0

            ' Profile or frame number as the comparison key; a UR snr of 0 or less gives 0.
            If BSurfelds(BS0felds(piIdx).snr).snr > 0 Then
                If BSurfelds(BS0felds(piIdx).snr).snr > 1000 Then
                    ilVZnr = BSurfelds(BS0felds(piIdx).snr).snr
                Else
                    ilVZnr = BS1bld(BSurfelds(BS0felds(piIdx).snr).snr).snr
                End If
            Else
                ilVZnr = 0
            End If

            slAnf = BS0felds(piIdx).anfecke.ToString
            slEnd = BS0felds(piIdx).endecke.ToString

            If blHolz Then
                ilDefWSWert = 10275
            ElseIf CSaftmerk.material.IsWoodAluminum AndAlso piIndex = 2 Then
                ilDefWSWert = 16419
            Else
                ilDefWSWert = 35
            End If

            Rahmenaenderungensuchen(gtFeldSysA, 7, ilDefWSWert + 32768 + 65536, -1, slTyp, ilVZnr, slAnf, slEnd, 0, BS0fz.feldsupd, BS0feldsupd, False, False)

            BS0felds(piIdx).breite = .breite
            BS0felds(piIdx).stdptr = .ptr(1)

            If blHolz AndAlso Not blStddnung Then
                'Update------------------------------------------------
                If .bUpdateDicke Then
                    BS0felds(piIdx).eDicke = .eDicke
                Else
                    BS0felds(piIdx).eDicke = SSHflgq(BS0felds(piIdx).stdptr).eDicke(1)
                End If

                ' Change bits are merged into the side. Bit 2 also sets bit 4 on the predecessor,
                ' and bit 4 sets bit 2 on the successor.
                If .iChange > 0 Then
                    BS0felds(piIdx).iChange = BS0felds(piIdx).iChange Or .iChange

                    If (BS0felds(piIdx).iChange And 2) > 0 Then
                        Dim wl As Short = Vorgaengerflg(piIdx, 2, BS0felds)

                        BS0felds(wl).iChange = BS0felds(wl).iChange Or 4
                    End If

                    If (BS0felds(piIdx).iChange And 4) > 0 Then
                        Dim wl As Short = Nachfolgerflg(piIdx, 2, BS0felds, False)

                        BS0felds(wl).iChange = BS0felds(wl).iChange Or 2
                    End If
                End If

            ElseIf CSaftmerk.material.IsWoodAluminum AndAlso piIndex = 2 Then
                'Alu-Gestaltung bei Holzkämpfern
                If (.iChange And 128) > 0 Then   'Kämpfer im Holz
                    'Einstand übergeben per ENDE Input oder Update

                    BS0felds(piIdx).iChange = BS0felds(piIdx).iChange Or 32
                    ' Update bit 128 stores eEinstAlu(0) as the side's eSoAlu and adds iChange 32;
                    ' MBFL_EinstandFeldbeiHolzAlu reads eSoAlu when that bit is set.
                    BS0felds(piIdx).eSoAlu = .eEinstAlu(0)
                End If
            Else
                If (.iChange And 512) > 0 _
                              Then   'Eventuelle Korrektur in Ausführung ermitteln, auch bei entfernen der Standards
                    ' Bits 512 and 1024 carry eKorrEinstBes and eKorrEinstStd, the values
                    ' MBFL_aussen_Flucht later compares and overwrites.
                    BS0felds(piIdx).eKorrEinstBes = .eKorrEinstBes
                End If

                If (.iChange And 1024) > 0 _
                              Then   'Eventuelle Korrektur in Ausführung ermitteln, auch bei entfernen der Standards
                    BS0felds(piIdx).eKorrEinstStd = .eKorrEinstStd
                End If

            End If

            BS0felds(piIdx).tptr = .ptr(5)

            If BS0felds(piIdx).tptr > 0 Then
                BSbemerkung(BS0felds(piIdx).tptr).kz = String.Empty
            End If

            '-----------------------------------------------------------------------------------------------------------------------
            'Festellung der Schnittanschläge
            '-----------------------------------------------------------------------------------------------------------------------
            If InStr("AKP", slHolz) > 0 OrElse (slHolz = "U" AndAlso piIndex = 2) Then
                'Schnitt Außenanschlag
                If (.segm And 2) = 2 Then
                    ' Aluminium sides: segm bit 2 sets hz bit 1, and fbptr bit 2 sets hz bit 2.
                    ALLG_SetzeBit(BS0felds(piIdx).hz, 1, 1)
                End If

                'Schnitt Falzanschlag
                If (.fbptr And 2) = 2 Then
                    ALLG_SetzeBit(BS0felds(piIdx).hz, 2, 1)
                End If
            End If
        End With

        csFehlerzeile = klsFehlerzeile  'ReDim-Preserve-Bug
    End Sub

    ' Bestimmung des Flügelsystems für MB-FL (ungerade Numerierung im Schlüssel)
    Sub MBFL_StandardZusatzprofile(ByRef piDurchlauf As Short, ByRef piFeldNr As Short, ByRef BS0fzfzprof As Short, ByRef BS0fzprof() As Tflgzusatzprofil)
        ' Appends the standard additional profiles of a field's system, unless records for its
        ' level/rank key already exist. Wood systems in pass 1 read them by the system name
        ' through STDH_ZusatzprofileSystem and copy each width. Other systems and pass 2 use
        ' STDK_ZusatzprofileAusSystem. New records go after the existing ones, e.g. 5 records plus
        ' 3 new ones fill positions 6 to 8.
        Const klUnterprogrammID As Integer = klModulID + 48
        Dim klsFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = klUnterprogrammID
        Dim il, ilSD, ilPos As Short
        Dim blNeuef As Boolean
        Dim slAWert As String = String.Empty
        Dim slBoVorlesen As String = String.Empty
        Dim a1zusatzprofile() As Zusatzprofile

        slAWert = BSfeldueb(piFeldNr).ebene.ToString & BSfeldueb(piFeldNr).rang.ToString

        'Diese Werte bereits vorhanden ? nur bei Umstieg präsent
        'Es wird aus der Gesamtanzahl das aktuelle Feld herausgesucht und aus der Übersicht die
        'Werte zunächst entfernt.

        For il = 1 To BS0fzfzprof
            If BS0fzprof(il).ebene.ToString & BS0fzprof(il).rang.ToString = slAWert Then
                csFehlerzeile = klsFehlerzeile  'ReDim-Preserve-Bug
                Exit Sub
            End If
        Next

        'Aufbau der übervorlesbaren Werte.
        blNeuef = True

        If CSaftmerk.material.IsAluminumOrPlasticsOrAluPlus OrElse piDurchlauf = 2 Then
            blNeuef = False
        End If

        ReDim a1zusatzprofile(1)
        Initialize(a1zusatzprofile)

        If blNeuef Then
            'Verarbeitung der neuen Profillogik (Systeme vorhanden, Vorlesen von Profilen nur einmal als einfache Übergabe)
            slBoVorlesen = SSHflgs(BSfeldueb(piFeldNr).fsys(piDurchlauf)).bez.ToString

            ' The name is passed on only when it compares greater than a blank string of its own
            ' length.
            If (slBoVorlesen > Space(Len(slBoVorlesen))) Then
                Call STDH_ZusatzprofileSystem(slBoVorlesen, ilSD, a1zusatzprofile, True)
            End If
        Else
            Call STDK_ZusatzprofileAusSystem(2, BSfeldueb(piFeldNr).fsys(piDurchlauf), ilSD, a1zusatzprofile)
        End If

        If (ilSD) > 0 Then
            ilPos = BS0fzfzprof
            BS0fzfzprof += ilSD

            ReDim Preserve BS0fzprof(BS0fzfzprof)
            Initialize(BS0fzprof)

            For il = 1 To ilSD
                ' sKz starts as Chr(1), and profiles of kind "V" also get bit 128.
                BS0fzprof(ilPos + il).sKz = Chr(1)

                'Standard Festprofil
                If a1zusatzprofile(il).sKz = "V" Then           'nur bei Lage nötig Verbreiterung im Holz bereits in Struktur BS0fzprof, da Standard und keine Variante, sonst nummerkreislogik!!!!
                    ALLG_SetzeBit(BS0fzprof(ilPos + il).sKz, 128, 1)
                End If

                BS0fzprof(ilPos + il).iStdPtr = a1zusatzprofile(il).iStdPtr
                If blNeuef Then
                    BS0fzprof(ilPos + il).eBreite = SSHzprof(BS0fzprof(ilPos + il).iStdPtr).eBreite(0)
                End If
                BS0fzprof(ilPos + il).sProfArt = a1zusatzprofile(il).sProfArt
                BS0fzprof(ilPos + il).sFormel = a1zusatzprofile(il).sFormel.ToString        'Formel raus, da keine Ersatzvar. --> Variante verwenden
                BS0fzprof(ilPos + il).sOnline = a1zusatzprofile(il).sOnline
                BS0fzprof(ilPos + il).yLage = a1zusatzprofile(il).yLage
                BS0fzprof(ilPos + il).yWinkel = a1zusatzprofile(il).yWinkel

                BS0fzprof(ilPos + il).ebene = BSfeldueb(piFeldNr).ebene
                BS0fzprof(ilPos + il).rang = BSfeldueb(piFeldNr).rang

                'Neu:Lieferart Vorbesetzung
                If a1zusatzprofile(il).iLieferArt >= 0 Then
                    ' A negative delivery kind falls back to the order's default iLieferArt(2).
                    BS0fzprof(ilPos + il).iLieferArt = a1zusatzprofile(il).iLieferArt
                Else        'Lieferart not defined
                    BS0fzprof(ilPos + il).iLieferArt = CSaftmerk.iLieferArt(2)
                End If

                'Prüfziffer
                BS0fzprof(ilPos + il).sEigenKey = a1zusatzprofile(il).sEigenKey
                BS0fzprof(ilPos + il).iOperator = a1zusatzprofile(il).iOperator
                BS0fzprof(ilPos + il).sEigenWert = a1zusatzprofile(il).sEigenWert
            Next
        End If

        csFehlerzeile = klsFehlerzeile  'ReDim-Preserve-Bug
    End Sub

    ''' <summary>
    ''' Determines the sash system of a field for pass piFeldIdx and copies the field settings from
    ''' a matching update. The default comes from gtDaten67 (index 2 for FIB fittings) unless
    ''' pgmversion is "4". An update found by MBFL_ZuordnungUpdate may replace system, variants,
    ''' stulp bits and fitting data. In pass 1 the system's kind also decides the field's kz
    ''' character and hz bits, and the order pointers are stored.
    ''' </summary>
    Sub MBFL_Systemzuordnen(ByRef piFeldIdx As Short, ByRef piFeldNr As Short, ByRef piKopieZ As Short, ByRef ptKopieUpd() As Tfeldupdate)
        Const klUnterprogrammID As Integer = klModulID + 50
        Dim klsFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = klUnterprogrammID
        Dim ilFIBIndex, ilWSystem, ilBptr, ilUpd, ilEtPtr, ilPtPtr, ilIprfCon, ilLageHolz, ilHoNu As Short
        Dim slbosystem As String = String.Empty
        Dim blFIB As Boolean

        'Einstieg für Aluteil bestimmen
        blFIB = False
        ilHoNu = 1

        ' An update whose fitting image name contains "FIB" selects the second default system and
        ' the fixed standard pointer 3.
        If MBFL_ZuordnungUpdate(piFeldNr, ilUpd, piKopieZ, ptKopieUpd) Then
            'Feststellung Feldtyp Holz Alu FIB
            If ptKopieUpd(ilUpd).bptr > 0 Then
                If InStr(BSbeschlag(ptKopieUpd(ilUpd).bptr).sBildKbez.ToString, "FIB") > 0 Then
                    blFIB = True
                    ilHoNu = 2
                End If
            End If
        End If

        ilWSystem = 0
        ilBptr = 0
        ilEtPtr = 0
        ilPtPtr = 0

        'Betreuende Systemnummer zuordnen
        If CSaftmerk.material.IsWoodOrWoodAluminum AndAlso piFeldIdx = 1 Then
            If CSaftmerk.pgmversion <> "4" Then
                ilWSystem = gtDaten67.iStdFlgSysH(ilHoNu)   'älter 5.12?
            End If
        ElseIf CSaftmerk.material.IsAluminumOrPlasticsOrAluPlus OrElse piFeldIdx = 2 Then
            If CSaftmerk.pgmversion <> "4" Then
                ilWSystem = gtDaten67.iStdFlgSysK(ilHoNu)

                ' Aluminium defaults: all four stulp variants come from the default variant of the
                ' system's general record.
                For ilFIBIndex = 1 To 4
                    BSfeldupd(piFeldNr).iStVar(ilFIBIndex) = SSKstvar(SSKfsysa(SSKfsysv(ilWSystem).iPtrAllg).iSptr).iVarNr
                Next
            End If
        End If

        If piFeldIdx = 1 Then
            If blFIB Then           'Gefixter Standardzeiger 3 für Fibstandard
                BSfeldupd(piFeldNr).fuptr(piFeldIdx) = 3
            Else
                BSfeldupd(piFeldNr).fuptr(piFeldIdx) = piFeldIdx
            End If
            BSfeldupd(piFeldNr).fuptr(2) = 2
        Else
            'Einstieg bestimmen
            BSfeldupd(piFeldNr).fuptr(piFeldIdx) = piFeldIdx
        End If

        If MBFL_ZuordnungUpdate(piFeldNr, ilUpd, piKopieZ, ptKopieUpd) Then        'Flügelsystem vorhanden
            ' The low four stulp bits are copied only when any is set, and &H20 and &H40 are added
            ' separately. Bit 128 is then cleared, and iStulpfolge takes the low four bits, e.g.
            ' bits 1 and 4 give 5.
            If (Asc_C(ptKopieUpd(ilUpd).kzstulp) And &HF) > 0 Then
                BSfeldupd(piFeldNr).kzstulp = ptKopieUpd(ilUpd).kzstulp
            End If

            If (Asc_C(ptKopieUpd(ilUpd).kzstulp) And &H20) = &H20 Then        'Falztausch Rahmen
                ALLG_SetzeBit(BSfeldupd(piFeldNr).kzstulp, &H20, 1)
            End If

            If (Asc_C(ptKopieUpd(ilUpd).kzstulp) And &H40) = &H40 Then        'Falztausch Flügel
                ALLG_SetzeBit(BSfeldupd(piFeldNr).kzstulp, &H40, 1)
            End If

            ALLG_SetzeBit(BSfeldupd(piFeldNr).kzstulp, 128, 0)        'Löschen des Festmarkers, um Mehrfachstulpstandards anzuziehen, steht erst nach dem gefundenen Systemwechsel zur Verfügung
            BSfeldueb(piFeldNr).iStulpfolge = (Asc_C(BSfeldupd(piFeldNr).kzstulp) And &HF)

            BSfeldupd(piFeldNr).fuptr(piFeldIdx) = ptKopieUpd(ilUpd).fuptr(piFeldIdx)
            BSfeldupd(piFeldNr).anzsch(piFeldIdx) = ptKopieUpd(ilUpd).anzsch(piFeldIdx)

            'Pivotmass, Modus alu Aufschlag
            'Neu: Auch Bandanordnung testen (AK)
            'Bandposition, -abstand, Bandseite( Alu/Holz "L")
            BSfeldupd(piFeldNr).sPivotmass = ptKopieUpd(ilUpd).sPivotmass
            BSfeldupd(piFeldNr).sModusAuf = ptKopieUpd(ilUpd).sModusAuf
            BSfeldupd(piFeldNr).sAufschlag = ptKopieUpd(ilUpd).sAufschlag
            BSfeldupd(piFeldNr).eGriffsitz = ptKopieUpd(ilUpd).eGriffsitz
            BSfeldupd(piFeldNr).sGriffsitz = ptKopieUpd(ilUpd).sGriffsitz
            BSfeldupd(piFeldNr).sGriffsitzErf = ptKopieUpd(ilUpd).sGriffsitzErf

            BSfeldupd(piFeldNr).sBesBlob = ptKopieUpd(ilUpd).sBesBlob
            BSfeldupd(piFeldNr).iAnzBesParam = ptKopieUpd(ilUpd).iAnzBesParam
            BSfeldupd(piFeldNr).iBesParam = ptKopieUpd(ilUpd).iBesParam
            BSfeldupd(piFeldNr).iAnzBesEinParam = ptKopieUpd(ilUpd).iAnzBesEinParam
            BSfeldupd(piFeldNr).iBesEinParam = ptKopieUpd(ilUpd).iBesEinParam

            BSfeldupd(piFeldNr).iLaufSpur = ptKopieUpd(ilUpd).iLaufSpur
            BSfeldupd(piFeldNr).bVollblatt = ptKopieUpd(ilUpd).bVollblatt
            BSfeldupd(piFeldNr).bVollblattRahmen = ptKopieUpd(ilUpd).bVollblattRahmen
            BSfeldupd(piFeldNr).bBesUmrissGespiegelt = ptKopieUpd(ilUpd).bBesUmrissGespiegelt
            BSfeldupd(piFeldNr).tVollblatt(0) = ptKopieUpd(ilUpd).tVollblatt(0).Clone
            BSfeldupd(piFeldNr).tVollblatt(1) = ptKopieUpd(ilUpd).tVollblatt(1).Clone
            'leifalzversatz bei beschlägen
            BSfeldupd(piFeldNr).eBesGewichtR = ptKopieUpd(ilUpd).eBesGewichtR
            BSfeldupd(piFeldNr).eBesGewichtF = ptKopieUpd(ilUpd).eBesGewichtF

            If piFeldIdx = 1 Then
                BSfeldupd(piFeldNr).fuptr(2) = ptKopieUpd(ilUpd).fuptr(2)
                BSfeldupd(piFeldNr).anzsch(2) = ptKopieUpd(ilUpd).anzsch(2)
                ilBptr = ptKopieUpd(ilUpd).bptr                 'Beschlagnummer fürs update der Bestellung als Datenart
                ilEtPtr = ptKopieUpd(ilUpd).etptr               'Etikettendatenart
                ilPtPtr = ptKopieUpd(ilUpd).ptptr               'Preisdatenart
                ilIprfCon = ptKopieUpd(ilUpd).iPrfCon           'Preisconfiguration
            End If

            If ptKopieUpd(ilUpd).sysptr(piFeldIdx) > 0 Then
                ' An explicit system in the update replaces the default. For aluminium the
                ' variants are reset to that system's default, and then any non-zero variant
                ' stored in the update wins.
                ilWSystem = ptKopieUpd(ilUpd).sysptr(piFeldIdx)

                If (CSaftmerk.material.IsAluminumOrPlasticsOrAluPlus OrElse piFeldIdx = 2) Then            'im Plus-System immer Aluflügel bei Umbau der Systeme
                    For ilFIBIndex = 1 To 4
                        BSfeldupd(piFeldNr).iStVar(ilFIBIndex) = SSKstvar(SSKfsysa(SSKfsysv(ilWSystem).iPtrAllg).iSptr).iVarNr
                    Next
                End If
            End If

            For ilFIBIndex = 1 To 4
                If ptKopieUpd(ilUpd).iStVar(ilFIBIndex) > 0 Then
                    BSfeldupd(piFeldNr).iStVar(ilFIBIndex) = ptKopieUpd(ilUpd).iStVar(ilFIBIndex)
                End If
            Next
        End If

        slbosystem = CSaftmerk.material.ToString
        If ilWSystem > 0 AndAlso piFeldIdx = 1 Then
            ilLageHolz = 0
            'Lage im Feld des Holzsystems
            If CSaftmerk.material.IsWoodOrWoodAluminum Then
                ' Wood systems with kz "V" change the field type to "h", and kz "F" sets
                ' ilLageHolz &H40. Aluminium systems with yWas 2 use the "L" form of the material
                ' string, and yWas 3 sets &H40.
                If SSHflgs(ilWSystem).kz = "V" Then
                    slbosystem = "h"
                ElseIf SSHflgs(ilWSystem).kz = "F" Then
                    ilLageHolz = &H40
                End If
            ElseIf CSaftmerk.material.IsAluminumOrPlasticsOrAluPlus Then
                If SSKfsysa(SSKfsysv(ilWSystem).iPtrAllg).yWas = 2 Then
                    slbosystem = CSaftmerk.material.ToString("L")
                ElseIf SSKfsysa(SSKfsysv(ilWSystem).iPtrAllg).yWas = 3 Then
                    ilLageHolz = &H40
                End If
            End If
        End If

        ' A stulp field (hz bit 1 or 2) does not keep a system of the &H40 kind: the system is
        ' dropped and the flag cleared.
        If (Asc_C(BSfeldueb(piFeldNr).hz) And 3) > 0 AndAlso ilLageHolz = &H40 Then
            ilWSystem = 0       'System löschen und Home eintragen, sonst entsteht in FL_HomeSeite kein Teilung
            ilLageHolz = 0
        End If

        BSfeldueb(piFeldNr).fsys(piFeldIdx) = ilWSystem
        BSfeldupd(piFeldNr).sysptr(piFeldIdx) = ilWSystem

        'FeldPTR bei dem ersten Durchlauf vom VZ im Feldüberblick selber schreiben, da phyischer Satz von der Autraggeber vorhanden ist
        'Pitr Feldüberblick identisch mit PTR im Updateblock!!!!!!!
        If piFeldIdx = 1 Then
            ' kz gets the first character of the system type; above 90 it marks a closed contour,
            ' which gets a second frame reference equal to the first.
            BSfeldueb(piFeldNr).kz = GetChar(slbosystem)
            'Es wird in der Tabelle gleich eine Verzweigungslinie aufgemacht
            If Asc_C(BSfeldueb(piFeldNr).kz) > 90 Then
                BSfeldueb(piFeldNr).bldueb(2) = BSfeldueb(piFeldNr).bldueb(1)
            End If

            ALLG_SetzeBit(BSfeldueb(piFeldNr).hz, 64, 0) 'Lösche Festmaß für Holzteil 
            ALLG_SetzeBit(BSfeldueb(piFeldNr).hz, ilLageHolz, 1) 'Setze Flag, dass Feld im Holz ist
            BSfeldupd(piFeldNr).bptr = ilBptr
            BSfeldupd(piFeldNr).etptr = ilEtPtr             'Etikettendatenart
            BSfeldupd(piFeldNr).ptptr = ilPtPtr             'Preisdatenart
            BSfeldupd(piFeldNr).iPrfCon = ilIprfCon         'Preisconfiguration
        End If

        csFehlerzeile = klsFehlerzeile  'ReDim-Preserve-Bug
    End Sub

    ''' <summary>
    ''' Finds the aluminium frame-view side for a UR side. The midpoint is the mean of the end
    ''' points for straight sides. For arcs it is the middle point of ALLG_Bogenzerlegung's points:
    ''' 5 points use point 3, 6 points the mean of 3 and 4. A profile side without BS2prs bit 4
    ''' returns its number directly. Otherwise the BS2bld chains are searched for a side with the
    ''' target number whose contour contains the midpoint, and that index is returned; 0 when
    ''' nothing matches.
    ''' </summary>
    Function MBFL_ZuordnungSeiteAlu(ByRef piUrSnr As Short) As Short
        Const klUnterProgrammID As Integer = klModulID + 52
        Dim klsFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = klUnterProgrammID

        Dim ilInd, ilIndB, ilBS1felds, ilTemp, ilash, ilMaxAnzPunkte As Short
        Dim blTermEck As Boolean = True
        Dim blDurgangZuk As Boolean
        Dim rlFelMxAx, rlFelMyAy As Single
        Dim slTypKurs As String = String.Empty

        ' Bestimmung des Mittelpunktes der 1. Seite
        If BSurfelds(piUrSnr).typ = "l" Then
            rlFelMxAx = (BSurfelds(piUrSnr).aussen.ax + BSurfelds(piUrSnr).aussen.ex) / 2
            rlFelMyAy = (BSurfelds(piUrSnr).aussen.ay + BSurfelds(piUrSnr).aussen.ey) / 2
        Else
            'Mittelpunkt eines Bogens über Koordinaten
            Dim tlKoordinatenPunkt(1) As Koordinatenpunkt
            Initialize(tlKoordinatenPunkt)
            Dim llMpxF As Short

            'Berechnung des Halbkreises beim UND-Glas-Einleger
            Call ALLG_Bogenzerlegung("O", BSurfelds(piUrSnr).typ.ToString, BSbogen(BSurfelds(piUrSnr).ptr).mpx, BSbogen(BSurfelds(piUrSnr).ptr).mpy, BSurfelds(piUrSnr).aussen.ax, BSurfelds(piUrSnr).aussen.ay, BSurfelds(piUrSnr).aussen.ex, BSurfelds(piUrSnr).aussen.ey, BSurfelds(piUrSnr).aussen.ax, BSurfelds(piUrSnr).aussen.ay, 0, ilMaxAnzPunkte, tlKoordinatenPunkt)

            If ilMaxAnzPunkte Mod 2 = 0 Then
                'Gerade Anzahl
                llMpxF = ilMaxAnzPunkte \ 2
                rlFelMxAx = (tlKoordinatenPunkt(llMpxF).ePx + tlKoordinatenPunkt(llMpxF + 1).ePx) / 2
                rlFelMyAy = (tlKoordinatenPunkt(llMpxF).ePy + tlKoordinatenPunkt(llMpxF + 1).ePy) / 2
            Else
                'Ungerade
                llMpxF = (ilMaxAnzPunkte + 1) \ 2
                rlFelMxAx = tlKoordinatenPunkt(llMpxF).ePx
                rlFelMyAy = tlKoordinatenPunkt(llMpxF).ePy
            End If
        End If

        slTypKurs = BSurfelds(piUrSnr).kurs

        ' Bestimmung der Seite in der 1. Tür, weiter unten wird der Betrag des Updates angerechnet
        ' Wurde zuvor die Seite eingetragen, ist die ermittelte Linie in BS1felds, Urfeld nicht in der
        ' ermittelten Seite (Schnittlinie). FALLS Urfeld nicht in Schnittlinie ist Suche überflüssig.
        If BSurfelds(piUrSnr).snr > 1000 Then
            'Urfeld selber in Schnittlinie test auf Systemstulp
            ilIndB = BSurfelds(piUrSnr).snr - 1000
            ' Bit 4 of the BS2 PRS record marks a system stulp; only then does the search below
            ' run.
            If (Asc_C(BS2prs(ilIndB).kz) And &H4) = &H4 Then
                'Feld um Einstand- nach oben
                ilash = BSurfelds(piUrSnr).snr  'Systemstulp
            Else
                MBFL_ZuordnungSeiteAlu = BSurfelds(piUrSnr).snr
                csFehlerzeile = klsFehlerzeile  'ReDim-Preserve-Bug
                Exit Function
            End If
        Else
            ' With a UR snr of 0 or less, ilash stays 0 and the search compares against 0.
            If BSurfelds(piUrSnr).snr > 0 Then
                If BS1bld(BSurfelds(piUrSnr).snr).snr > 1000 Then
                    ilIndB = BS1bld(BSurfelds(piUrSnr).snr).snr - 1000
                    If (Asc_C(BS2prs(ilIndB).kz) And &H4) = &H4 Then
                        'Feld um Einstand- nach oben
                        ilash = BS1bld(BSurfelds(piUrSnr).snr).snr  'Systemstulp
                    Else
                        MBFL_ZuordnungSeiteAlu = BS1bld(BSurfelds(piUrSnr).snr).snr
                        csFehlerzeile = klsFehlerzeile  'ReDim-Preserve-Bug
                        Exit Function
                    End If
                Else
                    ilash = BS1bld(BSurfelds(piUrSnr).snr).snr
                    ' Frame side with UR bit 1 or 2: blTermEck is cleared, and any BS2bld side
                    ' with the frame number is accepted without the midpoint test.
                    If (Asc_C(BSurfelds(piUrSnr).kz) And &H3) > 0 Then       'in der Schnittlinie Einstand unnechster Rahmeneinsatz
                        blTermEck = False
                    End If
                End If
            End If
        End If

        'Test auf Durchgangskontur, wenn Urschildtyp bedingt und Einstand über Durchgangsfeldes

        blDurgangZuk = False

        For ilBS1felds = 1 To BS2z.bldueb
            ilTemp = BS2bldueb(ilBS1felds).ptr
            ilInd = ilTemp

            'Umstieglogik (Kopie) bei ungerader Linie nächster Teil der Linie
            If (Asc_C(BS2bld(ilInd).kz) And 1) = 1 Then
                ' A chain start with bit 1 is skipped in favour of its successor, which also
                ' becomes the stop point.
                ilInd = Nachfolgerbld(ilInd, 1, BS2bld)
                ilTemp = ilInd
            End If

            If ilTemp > 0 Then      'nur wenn Blendrahtmen in der zugew. Blendrahm.ansicht vorhanden ist

                Do      'Zyklus für die Linien der Kante des Vergleichsnummernkreises
                    If BS2bld(ilInd).snr = ilash Then
                        'Prüfen ob derselbe Bildtyp vorhanden ist = right bildschirmdurchgang nicht möglich
                        '(demzufolge auch keine Schnittlinie möglich)

                        If blTermEck Then
                            'Fall 1: bei gleichen die zusätzlich gleichen Typ und Kurswert prüfen
                            If BS2bld(ilInd).typ = "l" Then   'Gerade
                                ' Straight sides must match the UR course. kz bits &HA0 then
                                ' choose the inner contour for the midpoint test, otherwise the
                                ' outer; arcs use the same choice.
                                If slTypKurs = BS2bld(ilInd).kurs Then
                                    'Fall 2: Prüfen auf bezug zur Innenkonturhauptline/außerhalb Fenster
                                    If (Asc_C(BS2bld(ilInd).kz) And &HA0) > 0 Then

                                        If PunktinStrecke(BS2bld(ilInd).innen.ax, BS2bld(ilInd).innen.ay, BS2bld(ilInd).innen.ex, BS2bld(ilInd).innen.ey, rlFelMxAx, rlFelMyAy, False, 0, False) Then
                                            blDurgangZuk = True
                                        End If
                                        'Fall 3: Prüfen auf Teil der entsprechenden Hauptline, wenn Durchgangselement
                                        'feststellen welche Kontur der Durchgang betrifft, Innenkontur von UR-Felder
                                    Else
                                        If PunktinStrecke(BS2bld(ilInd).aussen.ax, BS2bld(ilInd).aussen.ay, BS2bld(ilInd).aussen.ex, BS2bld(ilInd).aussen.ey, rlFelMxAx, rlFelMyAy, False, 0, False) Then
                                            blDurgangZuk = True
                                        End If
                                    End If

                                End If
                            Else  'Bogen
                                If (Asc_C(BS2bld(ilInd).kz) And &HA0) > 0 Then

                                    If PunktinBogenNeu("O", BS2bld(ilInd).typ.ToString, BSbogen(BS2bld(ilInd).ptr).mpx, BSbogen(BS2bld(ilInd).ptr).mpy, BS2bld(ilInd).innen.ax, BS2bld(ilInd).innen.ay, BS2bld(ilInd).innen.ex, BS2bld(ilInd).innen.ey, rlFelMxAx, rlFelMyAy) Then
                                        blDurgangZuk = True
                                    End If

                                Else
                                    If PunktinBogenNeu("O", BS2bld(ilInd).typ.ToString, BSbogen(BS2bld(ilInd).ptr).mpx, BSbogen(BS2bld(ilInd).ptr).mpy, BS2bld(ilInd).aussen.ax, BS2bld(ilInd).aussen.ay, BS2bld(ilInd).aussen.ex, BS2bld(ilInd).aussen.ey, rlFelMxAx, rlFelMyAy) Then
                                        blDurgangZuk = True
                                    End If

                                End If

                            End If

                        Else
                            'Durchgangs-rechtkeckig füllung gelich
                            blDurgangZuk = True
                        End If

                        If blDurgangZuk = True Then
                            MBFL_ZuordnungSeiteAlu = ilInd
                            csFehlerzeile = klsFehlerzeile  'ReDim-Preserve-Bug
                            Exit Function
                        End If
                    End If

                    'Umstieglogik (Kopie) bei ungerader Linie, nächster Teil der Linie
                    ilInd = Nachfolgerbld(ilInd, 1, BS2bld)
                Loop Until ilInd = ilTemp

            End If

        Next

        csFehlerzeile = klsFehlerzeile  'ReDim-Preserve-Bug
    End Function

    ''' <summary>
    ''' Finds the update for a field: first an entry with the same level and rank, then one whose
    ''' four sIdNr/sIdWo pairs all equal the field's. piIdx receives the index on success. On
    ''' failure it is 0 when the last candidate mismatched, or unchanged when piKopiez is 0.
    ''' </summary>
    Function MBFL_ZuordnungUpdate(ByVal piFeldNr As Short, ByRef piIdx As Short, ByVal piKopiez As Short, ByRef ptKopieUpd() As Tfeldupdate) As Boolean
        Const klUnterprogrammID As Integer = klModulID + 54
        Dim klsFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = klUnterprogrammID
        Dim ilIdx As Short
        Dim ils As Short

        For ilIdx = 1 To piKopiez
            If ptKopieUpd(ilIdx).ebene = BSfeldueb(piFeldNr).ebene And ptKopieUpd(ilIdx).rang = BSfeldueb(piFeldNr).rang Then
                piIdx = ilIdx
                MBFL_ZuordnungUpdate = True
                csFehlerzeile = klsFehlerzeile  'ReDim-Preserve-Bug
                Exit Function
            End If
        Next

        For ilIdx = 1 To piKopiez
            piIdx = ilIdx

            For ils = 1 To 4
                If BSfeldueb(piFeldNr).sIdNr(ils) <> ptKopieUpd(ilIdx).sIdNr(ils) Or BSfeldueb(piFeldNr).sIdWo(ils) <> ptKopieUpd(ilIdx).sIdWo(ils) Then
                    piIdx = 0
                    Exit For
                End If
            Next

            If piIdx > 0 Then
                MBFL_ZuordnungUpdate = True
                csFehlerzeile = klsFehlerzeile  'ReDim-Preserve-Bug
                Exit Function
            End If

        Next

        MBFL_ZuordnungUpdate = False
        csFehlerzeile = klsFehlerzeile  'ReDim-Preserve-Bug
    End Function

    ''' <summary>
    ''' Aluminium counterpart of MBFL_BreiteEinleger on BS2 data. Sums the widths of inserts on the
    ''' side (same key, number and corners, kz bits 1 and 8 clear) and subtracts eKpEkoppl for each
    ''' one with a standard pointer. peEinstAlu gets the Einstand of the last such insert: its own
    ''' eSoAlu when iChange bit 16 is set, else the FIB or normal fold value depending on hz bit
    ''' &amp;H40.
    ''' </summary>
    Function MBFL_BreiteEinlegerAlu(ByVal piFeldNr As Short, ByVal piIdx As Short, ByRef peEinstAlu As Single) As Single
        Const klUnterProgrammID As Integer = klModulID + 56
        Dim klsFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = klUnterProgrammID
        Dim ilIdx As Short
        Dim ilVZnr As Short
        Dim blFlggrefer As Boolean
        Dim slEbAb As String = String.Empty
        Dim slZuord As String = String.Empty

        MBFL_BreiteEinlegerAlu = 0

        blFlggrefer = ((Asc_C(BSfeldueb(piFeldNr).hz) And &H40) = &H40)

        slEbAb = BSfeldueb(piFeldNr).ebene & BSfeldueb(piFeldNr).rang
        slZuord = BS2felds(piIdx).anfecke & BS2felds(piIdx).endecke

        If BSurfelds(BS2felds(piIdx).snr).snr > 0 Then
            If BSurfelds(BS2felds(piIdx).snr).snr > 1000 Then
                ilVZnr = BSurfelds(BS2felds(piIdx).snr).snr
            Else 'Ausgehend von Schnittlinie-Feld Blendrahmennummer in UR ermitteln
                ilVZnr = BS1bld(BSurfelds(BS2felds(piIdx).snr).snr).snr
            End If
        End If

        With BS2fz
            For ilIdx = 1 To .einlf
                If BS2einlf(ilIdx) > 0 Then
                    If (Asc_C(BS2einl(BS2einlf(ilIdx)).kz) And 9) = 0 Then
                        If slEbAb = BS2einl(BS2einlf(ilIdx)).ebene & BS2einl(BS2einlf(ilIdx)).rang Then
                            If BS2einl(BS2einlf(ilIdx)).zwnr = ilVZnr Then
                                If (BS2einl(BS2einlf(ilIdx)).anfecke & BS2einl(BS2einlf(ilIdx)).endecke) = slZuord Then
                                    MBFL_BreiteEinlegerAlu += BS2einl(BS2einlf(ilIdx)).breite

                                    If BS2einl(BS2einlf(ilIdx)).stdptr > 0 Then
                                        MBFL_BreiteEinlegerAlu -= SSKhpfakz(SSKhp(SSKhpv(BS2einl(BS2einlf(ilIdx)).stdptr).iPtrHP).iPtrFalzKz(2)).eKpEkoppl

                                        'Koppeleinstand ist Alu-keinen Einstand berücksichtigt nur Falzeinsand! Bei Holz mit original Kämpfer
                                        If (BS2einl(BS2einlf(ilIdx)).iChange And 16) > 0 Then
                                            peEinstAlu = BS2einl(BS2einlf(ilIdx)).eSoAlu
                                            'Einstand soll auch bei Holz verwendet werden können
                                        ElseIf blFlggrefer Then
                                            peEinstAlu = SSKhpfakz(SSKhp(SSKhpv(BS2einl(BS2einlf(ilIdx)).stdptr).iPtrHP).iPtrFalzKz(1)).eSoAluFib
                                            'Einstand Feldeinleger Original Alu-Design Glasleiste??
                                        Else
                                            peEinstAlu = SSKhpfakz(SSKhp(SSKhpv(BS2einl(BS2einlf(ilIdx)).stdptr).iPtrHP).iPtrFalzKz(1)).eSoAlu
                                        End If

                                    End If

                                End If
                            End If
                        End If
                    End If
                End If
            Next
        End With

        csFehlerzeile = klsFehlerzeile  'ReDim-Preserve-Bug
    End Function 'Flügel

    'Überprüfung Einleger, Blendrahmen ((für untere Proc: Kasten- und Schiebetür))
    'Hier wird tatsächlich nur auf Plus-Eckenelemente geprüft
    Sub MBFL_BldEinlgPruefen(ByVal piAnzind As Short, ByRef piFlgIndex() As Short, ByVal piKopieZ As Short, ByRef ptKopieUpd() As Tfeldupdate, ByRef BS0fz As Tfzaehler, ByRef BS0einlf() As Short, ByRef BS0einl() As Teinleger, ByRef BS0iverb() As Tiverbindung, ByRef BS0bldfeldsteil() As Tbldfeldseiteteil, ByRef piAnzEinl As Short, ByRef ptBldEinl() As Teinleger)
        ' AluPlus insert check. For each listed field with a system change, the field is
        ' collected, and for stulp groups so are the neighbours reached through fflg(1) and
        ' fflg(2). Their frame-side records give the UR sides to compare. Every kind-1 insert of
        ' those fields lying on such a side loses its connections, remark and index slot. Copies
        ' of removed inserts go to ptBldEinl, but a side with a modified insert (kz &H20 or
        ' iChange bit 2) is flagged and gets no copies from then on. The index list is then
        ' compacted.
        Const klUnterProgrammID As Integer = klModulID + 58
        Dim klsFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = klUnterProgrammID
        Dim ilIndAND, ilInd, ilFlgNr, ilind_FlgFeldnr, ilAnzBldSe, ilInd_Vgl, ilIndEin As Short
        Dim slVglFeld As String = String.Empty
        Dim ilsichtanschlagsbl(1) As Short
        ' blAndesbl is indexed by frame side number and marks sides that had a modified insert.
        Dim blAndesbl(BS0fz.iBldfelds) As Boolean
        Dim tlVglBld(1) As VglSeitenBldEinlegerLoeschung
        Initialize(tlVglBld)

        'Übergabe/Rückgabe
        piAnzEinl = 0
        ReDim ptBldEinl(1)
        Initialize(ptBldEinl)

        For ilIndAND = 1 To piAnzind
            ilFlgNr = piFlgIndex(ilIndAND)          'Flügelnummer aus Flg-Index
            slVglFeld = BSfeldueb(ilFlgNr).ebene & BSfeldueb(ilFlgNr).rang

            If MBFL_FluegelsystemAenderung(slVglFeld, piKopieZ, ptKopieUpd) Then

                'Aufnehmen des Sichtanschlagsfeldes
                Call MBFL_BldEinlgPruefen_FeldAufnehmen(ilFlgNr, ilind_FlgFeldnr, ilsichtanschlagsbl)

                'Falls Flügelelement einer Gruppe von Kastenelementen angehört, betroffene Elemente aufnehmen
                If (Asc_C(BSfeldueb(ilFlgNr).hz) And 3) > 0 Then
                    'Vorgaenger aus Gruppe von Feldern aufnehmen
                    ilInd = ilFlgNr

                    ' fflg holds a neighbouring field number as a character code; the walk
                    ' continues until it reads code 0.
                    Do While Asc_C(BSfeldueb(ilInd).fflg(1)) > 0
                        ilInd = Asc_C(BSfeldueb(ilInd).fflg(1))
                        Call MBFL_BldEinlgPruefen_FeldAufnehmen(ilInd, ilind_FlgFeldnr, ilsichtanschlagsbl)
                    Loop

                    ilInd = ilFlgNr

                    Do While Asc_C(BSfeldueb(ilInd).fflg(2)) > 0
                        ilInd = Asc_C(BSfeldueb(ilInd).fflg(2))
                        Call MBFL_BldEinlgPruefen_FeldAufnehmen(ilInd, ilind_FlgFeldnr, ilsichtanschlagsbl)
                    Loop

                End If

            End If
        Next

        ' Flügeleinleger löschen
        If ilind_FlgFeldnr > 0 Then
            'Bestimmung alle Flügel im Einzugsbereich der Schnittlinie
            For ilIndEin = 1 To BS0fz.iBldfeldsteil
                ' Each frame-side record of a collected field contributes its UR side once.
                For ilInd = 1 To ilind_FlgFeldnr
                    If (BS0bldfeldsteil(ilIndEin).iFeldNr = ilsichtanschlagsbl(ilInd)) Then
                        Call MBFL_BldEinlgPruefen_VglSeiteAufnehmen(ilIndEin, ilAnzBldSe, tlVglBld, BS0bldfeldsteil)
                    End If
                Next
            Next

            For ilIndEin = 1 To BS0fz.einlf 'Alle Einleger
                If BS0einlf(ilIndEin) > 0 Then
                    If (Asc_C(BS0einl(BS0einlf(ilIndEin)).kz) And 1) > 0 Then
                        If MBFL_BldEinlgPruefen_FeldZutreffend(BS0einlf(ilIndEin), ilind_FlgFeldnr, ilsichtanschlagsbl, BS0einl) Then
                            'dann Einleger, falls nötig, löschen
                            ilInd_Vgl = MBFL_BldEinlgPruefen_ZutreffendeSeite(BS0einlf(ilIndEin), ilAnzBldSe, tlVglBld, BS0einl)

                            If ilInd_Vgl > 0 Then

                                'Bereich von Bildern prüfen, falls etwas gelöscht wird!
                                If blAndesbl(tlVglBld(ilInd_Vgl).iBldSeite) = False Then
                                    ' Once a side is flagged, later inserts of that side are still
                                    ' deleted but not copied.
                                    If (Asc_C(BS0einl(BS0einlf(ilIndEin)).kz) And &H20) > 0 OrElse (BS0einl(BS0einlf(ilIndEin)).iChange And 2) > 0 Then
                                        blAndesbl(tlVglBld(ilInd_Vgl).iBldSeite) = True
                                    Else
                                        piAnzEinl += 1
                                        ReDim Preserve ptBldEinl(piAnzEinl)
                                        Initialize(ptBldEinl)
                                        ptBldEinl(piAnzEinl) = BS0einl(BS0einlf(ilIndEin)).Clone
                                    End If
                                End If

                                'Vorhandene Verbindungen löschen
                                For ilInd = 1 To 2
                                    If BS0einl(BS0einlf(ilIndEin)).vbptr(ilInd) > 0 Then
                                        BS0iverb(BS0einl(BS0einlf(ilIndEin)).vbptr(ilInd)).kz = "F"
                                        BS0einl(BS0einlf(ilIndEin)).vbptr(ilInd) = 0
                                    End If
                                Next

                                'bemerkung
                                If BS0einl(BS0einlf(ilIndEin)).tptr > 0 Then
                                    BSbemerkung(BS0einl(BS0einlf(ilIndEin)).tptr).kz = "F"
                                    BS0einl(BS0einlf(ilIndEin)).tptr = 0
                                End If

                                'Einleger löschen
                                BS0einl(BS0einlf(ilIndEin)).kz = "F"
                                BS0einlf(ilIndEin) = 0

                            End If

                        End If
                    End If
                End If
            Next

            ' Alle Ungleich null einfach aufrücken von Anfang des Arrays
            ilInd = 0

            ' Same order-preserving compaction as in MBFL_EinlgPtrAufheben; the count shrinks to
            ' the kept entries.
            For ilIndEin = 1 To BS0fz.einlf
                If BS0einlf(ilIndEin) <> 0 Then
                    ilInd += 1
                    BS0einlf(ilInd) = BS0einlf(ilIndEin)
                End If
            Next

            BS0fz.einlf = ilInd
        End If

        csFehlerzeile = klsFehlerzeile  'ReDim-Preserve-Bug
    End Sub

    ' Feldnummern nach oben rutschen, checkt ob flgnr bereits im feld, wenn nicht wird diese am ende des arrays gesetzt
    Sub MBFL_BldEinlgPruefen_FeldAufnehmen(ByVal piFlgNr As Short, ByRef piAnz As Short, ByRef piFeldNr() As Short)
        ' Appends piFlgNr unless already present; e.g. list [3, 7] stays unchanged for 7 and
        ' becomes [3, 7, 9] with piAnz 3 for 9.
        Const klUnterProgrammID As Integer = klModulID + 60
        Dim klsFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = klUnterProgrammID
        Dim ilaind As Short
        Dim blaufnehmen As Boolean = True

        For ilaind = 1 To piAnz
            If piFeldNr(ilaind) = piFlgNr Then
                blaufnehmen = False
                Exit For
            End If
        Next

        If blaufnehmen = True Then
            piAnz += 1
            ReDim Preserve piFeldNr(piAnz)
            piFeldNr(piAnz) = piFlgNr
        End If

        csFehlerzeile = klsFehlerzeile  'ReDim-Preserve-Bug
    End Sub

    ''' <summary>
    ''' Adds the UR side of frame-side record piIdx once, together with its frame side and its
    ''' comparison number (the UR snr above 1000, otherwise resolved through BS1bld).
    ''' </summary>
    Sub MBFL_BldEinlgPruefen_VglSeiteAufnehmen(ByVal piIdx As Short, ByRef piAnz As Short, ByRef ptVglSeite() As VglSeitenBldEinlegerLoeschung, ByRef BS0bldfeldsteil() As Tbldfeldseiteteil)
        ' Idx: Index der UR Schnitt, aus dem der BLD-Schnitt bestimmt wird und in die Vgl.seite mit aufgenommen wird
        Const klUnterProgrammID As Integer = klModulID + 62
        Dim klsFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = klUnterProgrammID
        Dim ilaind As Short
        Dim blaufnehmen As Boolean = True

        For ilaind = 1 To piAnz
            If ptVglSeite(ilaind).iUrSeite = BS0bldfeldsteil(piIdx).iIdxUrfelds Then
                blaufnehmen = False
                Exit For
            End If
        Next

        If blaufnehmen = True Then
            piAnz += 1
            ReDim Preserve ptVglSeite(piAnz)
            Initialize(ptVglSeite)
            ptVglSeite(piAnz).iUrSeite = BS0bldfeldsteil(piIdx).iIdxUrfelds             'Urseite, Ausganseite für die Aufnahme

            ptVglSeite(piAnz).iBldSeite = BS0bldfeldsteil(piIdx).iIdxBldSeite           'Ergebnis, Schnitt des Ur.schnittes in die Seite

            ' Zuordnung der Vgl. schnittlinie
            If BSurfelds(ptVglSeite(piAnz).iUrSeite).snr > 1000 Then   'Urfeld=Schnittlinie
                ptVglSeite(piAnz).iZwNr = BSurfelds(ptVglSeite(piAnz).iUrSeite).snr
            Else            'Ausgehend von Schnittlinie-Feld Blendrahmennummer in UR ermitteln
                ptVglSeite(piAnz).iZwNr = BS1bld(BSurfelds(ptVglSeite(piAnz).iUrSeite).snr).snr
            End If

        End If

        csFehlerzeile = klsFehlerzeile  'ReDim-Preserve-Bug
    End Sub

    ''' <summary>
    ''' True when insert piIdx carries the level/rank key of any collected field.
    ''' </summary>
    Function MBFL_BldEinlgPruefen_FeldZutreffend(ByVal piIdx As Short, ByVal piAnz As Short, ByRef piFeldNr() As Short, ByRef BS0einl() As Teinleger) As Boolean
        Const klUnterProgrammID As Integer = klModulID + 64
        Dim klsFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = klUnterProgrammID
        Dim ilIndAnz As Short

        'Test ob einleger im Falzbereich
        MBFL_BldEinlgPruefen_FeldZutreffend = False

        For ilIndAnz = 1 To piAnz

            If BSfeldueb(piFeldNr(ilIndAnz)).ebene & BSfeldueb(piFeldNr(ilIndAnz)).rang = BS0einl(piIdx).ebene & BS0einl(piIdx).rang Then           'Abseite = Ebene/Rang zuordnen zum Flügel
                MBFL_BldEinlgPruefen_FeldZutreffend = True
                Exit For
            End If

        Next

        csFehlerzeile = klsFehlerzeile  'ReDim-Preserve-Bug
    End Function

    ''' <summary>
    ''' Returns the first comparison side with the insert's number and the same start and end
    ''' corners as that side's UR record, or 0 if none matches.
    ''' </summary>
    Function MBFL_BldEinlgPruefen_ZutreffendeSeite(ByVal piIdx As Short, ByVal piAnz As Short, ByRef ptVglSeite() As VglSeitenBldEinlegerLoeschung, ByRef BS0einl() As Teinleger) As Short
        'piIdx = Index was geprüft wird
        'piAnz = Anzahl der Prüflinien der Vergleichsseite
        'ptVglSeite = Seite, die gefunden werden soll
        Const klUnterProgrammID As Integer = klModulID + 66
        Dim klsFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = klUnterProgrammID
        Dim ilIndVgl As Short

        MBFL_BldEinlgPruefen_ZutreffendeSeite = 0

        For ilIndVgl = 1 To piAnz

            'Vergleich Einleger mit schnittlinie nach Anf-+Endecke,Zuordnungsnummer
            If BS0einl(piIdx).zwnr = ptVglSeite(ilIndVgl).iZwNr Then
                If BS0einl(piIdx).anfecke = BSurfelds(ptVglSeite(ilIndVgl).iUrSeite).anfecke Then
                    If BS0einl(piIdx).endecke = BSurfelds(ptVglSeite(ilIndVgl).iUrSeite).endecke Then
                        MBFL_BldEinlgPruefen_ZutreffendeSeite = ilIndVgl
                        Exit For
                    End If
                End If
            End If
        Next

        csFehlerzeile = klsFehlerzeile  'ReDim-Preserve-Bug
    End Function

    ''' <summary>
    ''' Classifies a side for stulp handling: 0 unless piStulpfluegel is non-zero and the UR side
    ''' has bit 128. Courses 1 and 3 return 1 when bit 1 or 4 is set, courses 5 and 7 when bit 1 or
    ''' 8 is set, else 2; other courses return 0. E.g. piStulpfluegel 8 gives 2 for course 3 and 1
    ''' for course 7.
    ''' </summary>
    Function MBFL_Feldbestimmen_Stulpseite(ByVal piStulpfluegel As Short, ByVal piIdx As Short) As Short
        'Feststellung der Sichtbarkeit der Seite
        Const klUnterprogrammID As Integer = klModulID + 68
        Dim klsFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = klUnterprogrammID
        MBFL_Feldbestimmen_Stulpseite = 0

        If piStulpfluegel > 0 AndAlso (Asc_C(BSurfelds(piIdx).kz) And 128) = 128 Then       'Abruf, wenn Vorlage sind
            'Seitenabruf ansonsten immer!!!
            Select Case BSurfelds(piIdx).kurs
                Case "1"c, "3"c

                    If (piStulpfluegel And 5) > 0 Then
                        MBFL_Feldbestimmen_Stulpseite = 1
                    Else
                        MBFL_Feldbestimmen_Stulpseite = 2
                    End If

                Case "5"c, "7"c

                    If (piStulpfluegel And 9) > 0 Then
                        MBFL_Feldbestimmen_Stulpseite = 1
                    Else
                        MBFL_Feldbestimmen_Stulpseite = 2
                    End If
            End Select
        End If

        csFehlerzeile = klsFehlerzeile  'ReDim-Preserve-Bug
    End Function

    ''' <summary>
    ''' Deletes the BSvstprof rows belonging to a field. Kinds 6 and 9 go when iId(0) and iId(1)
    ''' equal the field's level and rank codes. Kinds 5, 13 and 15 go when iId(0) is the PRS number
    ''' of one of the field's stulp sides, collected only for fields with hz bit 1 or 2. Kinds 7 and
    ''' 8 are kept. Remaining rows move to the front in order, and the count is updated.
    ''' </summary>
    Sub MBFL_AufbauNrLoeschen(ByVal piFeldNr As Short)
        Const klUnterprogrammID As Integer = klModulID + 70
        Dim klsFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = klUnterprogrammID
        Dim ilind, ilIdx, ilSeiten, ilebene, ilrang, ilAnzBlz, ilvorgaengerpointer As Short
        Dim ilblz(1) As Short
        Dim blZeileloeschen(BSz.iVstProf) As Boolean

        'Alle VST-Zeilen mit der gleichen Ab-Nivpo löschen
        ilebene = Asc_C(BSfeldueb(piFeldNr).ebene)
        ilrang = Asc_C(BSfeldueb(piFeldNr).rang)

        If (Asc_C(BSfeldueb(piFeldNr).hz) And 3) > 0 Then            'Flag geschlossene Kontur
            'Ausgehend von der geschlossenen Kontur alle möglichen Seiten BSurfelds(piFeldNr).snr
            ilvorgaengerpointer = BSfeldueb(piFeldNr).urptr

            If ilvorgaengerpointer > 0 Then
                ilind = ilvorgaengerpointer

                Do
                    'Schild = nicht nur Flügelkennung sondern auch die Rahmenseite der
                    If (Asc_C(BSurfelds(ilind).kz) And &H80) > 0 Then
                        ilAnzBlz += 1

                        ReDim Preserve ilblz(ilAnzBlz)
                        ' PRS number = UR snr - 1000, e.g. 1004 gives 4.
                        ilblz(ilAnzBlz) = BSurfelds(ilind).snr - 1000
                    End If

                    ilind = BSurfelds(ilind).wptr
                Loop Until ilind = ilvorgaengerpointer

            End If

        End If

        ' Alle Nummern in kzGespeichert haben, die im Feld .nummer übereinstimmen
        ' vst-Schlüssel aus Flag-Überblick löschen
        For ilind = 1 To BSz.iVstProf
            Select Case BSvstprof(ilind).iWas
                Case 7 'Rahmen
                Case 8 'Stulp
                Case 6, 9
                    'Schild-Schlüssel
                    If BSvstprof(ilind).iId(0) = ilebene And BSvstprof(ilind).iId(1) = ilrang Then
                        blZeileloeschen(ilind) = True
                    End If

                Case 5, 13, 15
                    For ilIdx = 1 To ilAnzBlz
                        'Seiten-PRS für den Vergleich
                        If BSvstprof(ilind).iId(0) = ilblz(ilIdx) Then
                            blZeileloeschen(ilind) = True
                            Exit For
                        End If

                    Next
            End Select

        Next

        'Umkopieren ohne die gelöschten Zeilen
        ilSeiten = 0

        For ilind = 1 To BSz.iVstProf
            If Not blZeileloeschen(ilind) Then
                ilSeiten += 1
                BSvstprof(ilSeiten) = BSvstprof(ilind).Clone
            End If
        Next

        BSz.iVstProf = ilSeiten
        csFehlerzeile = klsFehlerzeile  'ReDim-Preserve-Bug
    End Sub

    ''' <summary>
    ''' Equalises the Einstand corrections of sash sides that lie in line. Phase one links each
    ''' frame side to sides of later fields accepted by MBFL_aussen_Flucht_Ok and stores the leader
    ''' in a1Kfar. Phase two treats each leader's group: if any member has a manual Einstand, each
    ''' member gets eKorrEinstStd = largest manual value - own value and eKorrEinstBes 0. Otherwise
    ''' all members get the group's largest existing correction, in the field chosen by
    ''' piAngleichenFlg. E.g. manual 12 and 8 give 0 and 4; corrections 0, 3 and 1 all become 3.
    ''' </summary>
    Sub MBFL_aussen_Flucht(ByVal piAngleichenFlg As Short)
        Const klUnterprogrammID As Integer = klModulID + 72
        Dim klsFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = klUnterprogrammID
        Dim r, ilR, ils, ilJ, ilr71, ilm, ilAnzahl As Short
        Dim blFHS As Boolean
        Dim rlEinstand, rlMaxEinstand, rlREinstand As Single
        Dim a1VergleichFeld(1) As Short
        Dim a1Einstand(1) As Single
        Dim a1Kfar(BS1fz.fseite) As Short
        Dim a1Vglfeldgefunden(BS1fz.fseite) As Boolean

        For r = 1 To BSz.feldueb                    'für jedes Feld in der Feldübersicht
            ' Start of the field's first chain; a marked start is skipped and ilr71 becomes the
            ' stop point.
            ilr71 = BSfeldueb(r).fptr(1)      'Schnittpunkt zuordnen
            ilR = ilr71

            If (Asc_C(BS1felds(ilR).kz) And &H4) = 4 Then
                ilR = Nachfolgerflg(ilR, 4, BS1felds, False)   ' am Nachfolger weitermachen

                ilr71 = ilR
            End If

            Do

                ' Sides already claimed by an earlier leader do not lead a group themselves.
                If Not a1Vglfeldgefunden(ilR) Then                       'VG-Feld neu?

                    ' GG-Feld löschen und Kämpfer kommt in eigenes System nicht berücksichtigen
                    If (Asc_C(BSurfelds(BS1felds(ilR).snr).kz) And &H80) = 0 Then               'Rahmen
                        ' A frame side leads its own group. Only fields after r are compared, so
                        ' sides of the same field never group together.
                        a1Kfar(ilR) = ilR

                        'für jedes Feld den Vergleich durchlaufen
                        For ils = (r + 1) To BSz.feldueb
                            ilm = BSfeldueb(ils).fptr(1)        'Schnittpunkt zuordnen (Anfang)
                            ilJ = ilm

                            If (Asc_C(BS1felds(ilJ).kz) And &H4) = 4 Then
                                ilJ = Nachfolgerflg(ilJ, 4, BS1felds, False)   ' am Nachfolger weitermachen

                                ilm = ilJ
                            End If

                            Do
                                If Not a1Vglfeldgefunden(ilJ) Then                       'Auslassen gefundener Felder
                                    If MBFL_aussen_Flucht_Ok(ilR, ilJ) Then
                                        a1Kfar(ilJ) = ilR
                                        a1Vglfeldgefunden(ilJ) = True                       'Verhindern unn. Verlinkungen
                                    End If
                                End If

                                ilJ = Nachfolgerflg(ilJ, 4, BS1felds, False)

                            Loop Until ilJ = ilm

                        Next
                    Else
                        ' Stulp sides are marked found and keep a1Kfar 0, so they take part in no
                        ' group.
                        a1Vglfeldgefunden(ilR) = True
                    End If
                End If       'Nächstes Element (Netzwerkalgorithmus)

                ilR = Nachfolgerflg(ilR, 4, BS1felds, False)

            Loop Until ilR = ilr71

        Next

        'Einstand********************************
        ReDim a1Vglfeldgefunden(BS1fz.fseite)

        ' The found flags are recreated empty and reused so no member is handled twice; only
        ' leaders (a1Kfar equal to their own index) start a group.
        For r = 1 To BS1fz.fseite                       'Einstandestest für alle vorhandenen Kfar
            If (a1Vglfeldgefunden(r) = False) Then                'Selbstreferenz aussortieren
                If (a1Kfar(r) = r) Then                        'Selbstreferenz aussortieren  (Abbruchkriterium)

                    blFHS = False
                    rlMaxEinstand = 0

                    If piAngleichenFlg = 1 Then
                        rlEinstand = BS1felds(r).eKorrEinstBes
                    Else
                        rlEinstand = BS1felds(r).eKorrEinstStd
                    End If

                    ' The leader is entry 1 of the group. Its Einstand is the manual value when
                    ' STDK_EinstandFluegel_Manuell supplies one, else STDK_EinstandFluegel without
                    ' width addition.
                    ilAnzahl = 1
                    ReDim a1VergleichFeld(ilAnzahl)

                    a1VergleichFeld(ilAnzahl) = r
                    ReDim a1Einstand(ilAnzahl)

                    ' Einstand als Basis des Flügels ermitteln
                    If STDK_EinstandFluegel_Manuell(r, rlREinstand) Then
                        blFHS = True

                        a1Einstand(ilAnzahl) = rlREinstand
                        rlMaxEinstand = rlREinstand
                    Else        ' Einstand ohne Breitenaddtion
                        a1Einstand(ilAnzahl) = STDK_EinstandFluegel(r, False, False, False, False)
                    End If

                    a1Vglfeldgefunden(r) = True

                    'Einstand vergleichen  MAXEinstand und Markierung für Vergleichfeld
                    For ils = 1 To BS1fz.fseite
                        If ils <> r Then
                            If Not a1Vglfeldgefunden(ils) Then                'Gefundenen Flügel auslassen
                                If a1Kfar(ils) = r Then
                                    ilAnzahl += 1
                                    ReDim Preserve a1VergleichFeld(ilAnzahl)

                                    a1VergleichFeld(ilAnzahl) = ils
                                    ReDim Preserve a1Einstand(ilAnzahl)

                                    If STDK_EinstandFluegel_Manuell(ils, rlREinstand) Then        'Vergleich Flügel und zugeordneter Flügel
                                        blFHS = True

                                        a1Einstand(ilAnzahl) = rlREinstand

                                        If rlREinstand > rlMaxEinstand Then
                                            rlMaxEinstand = rlREinstand
                                        End If
                                    Else
                                        a1Einstand(ilAnzahl) = STDK_EinstandFluegel(ils, False, False, False, False)
                                    End If

                                    a1Vglfeldgefunden(ils) = True

                                    If piAngleichenFlg = 1 Then
                                        If BS1felds(ils).eKorrEinstBes > rlEinstand Then
                                            rlEinstand = BS1felds(ils).eKorrEinstBes
                                        End If
                                    Else
                                        If BS1felds(ils).eKorrEinstStd > rlEinstand Then
                                            rlEinstand = BS1felds(ils).eKorrEinstStd
                                        End If

                                    End If

                                End If
                            End If
                        End If
                    Next

                    ' Element durchgehen und den korrigierten Einstand eintragen
                    For ils = 1 To ilAnzahl
                        ' rlMaxEinstand starts at 0 and takes only manual values. Each member's
                        ' standard correction is that maximum minus its own Einstand, and
                        ' VTMF_KorrekturEinstFlg is called for both correction kinds.
                        If blFHS Then
                            BS1felds(a1VergleichFeld(ils)).eKorrEinstBes = 0
                            VTMF_KorrekturEinstFlg(a1VergleichFeld(ils), 1)
                            BS1felds(a1VergleichFeld(ils)).eKorrEinstStd = rlMaxEinstand - a1Einstand(ils)
                            VTMF_KorrekturEinstFlg(a1VergleichFeld(ils), 2)
                        Else
                            If piAngleichenFlg = 1 Then
                                BS1felds(a1VergleichFeld(ils)).eKorrEinstBes = rlEinstand
                            Else
                                BS1felds(a1VergleichFeld(ils)).eKorrEinstStd = rlEinstand
                            End If

                            VTMF_KorrekturEinstFlg(a1VergleichFeld(ils), piAngleichenFlg)
                        End If
                    Next
                End If
            End If

        Next r

        csFehlerzeile = klsFehlerzeile  'ReDim-Preserve-Bug
    End Sub

    ''' <summary>
    ''' True when side piM is a frame side in line with piJ. For a straight piJ, both sides need the
    ''' same course and Schnittlinielinie must return -1 for their outer lines. For arcs, both must
    ''' come from the same UR arc record, with radii differing by less than 0.001.
    ''' </summary>
    Function MBFL_aussen_Flucht_Ok(ByVal piJ As Short, ByVal piM As Short) As Boolean
        Const klUnterProgrammID As Integer = klModulID + 74
        Dim klsFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = klUnterProgrammID
        Dim rlax, rlay As Single

        MBFL_aussen_Flucht_Ok = False

        If (Asc_C(BSurfelds(BS1felds(piM).snr).kz) And &H80) = 0 Then
            If BS1felds(piJ).typ = "l" Then
                If BS1felds(piJ).kurs = BS1felds(piM).kurs Then
                    ' Schnittpunktberechnung von Koordinaten('Anfecken)
                    If Schnittlinielinie(BS1felds(piJ).aussen.ax, BS1felds(piJ).aussen.ay, BS1felds(piJ).aussen.ex, BS1felds(piJ).aussen.ey, BS1felds(piM).aussen.ax, BS1felds(piM).aussen.ay, BS1felds(piM).aussen.ex, BS1felds(piM).aussen.ey, rlax, rlay, False) = -1 Then      '-1 =Schnittpunkt
                        MBFL_aussen_Flucht_Ok = True
                    End If
                End If
            Else    'Bogen
                If BSurfelds(BS1felds(piJ).snr).ptr = BSurfelds(BS1felds(piM).snr).ptr Then
                    If Abs(BSbogen(BS1felds(piJ).ptr).radius - BSbogen(BS1felds(piM).ptr).radius) < 0.001 Then
                        MBFL_aussen_Flucht_Ok = True
                    End If
                End If
            End If
        End If

        csFehlerzeile = klsFehlerzeile  'ReDim-Preserve-Bug
    End Function

End Module
