' Finishes the frame computation for one pass and supplies helpers that work on the same shared
' arrays. MBRA_endblendrahmen runs a fixed sequence of steps and leaves early as soon as the
' shared error counter xiFehlanz is positive. Frame elements form closed rings that are walked
' through their wptr pointers from the ptr of each overview entry. Intersection points found for
' coupling fields are gathered into a growing hilfteil array. Each routine overwrites the shared
' csFehlerzeile with its own value and restores the caller's value on every exit path.
Imports System.Math
Imports Telbetra.Construction.Config
Imports Telbetra.Construction.CSErf
Imports Telbetra.Construction.Modules
Imports Telbetra.Construction.Utils
Imports Util = Telbetra.Construction.Utility
Imports ModDef = Telbetra.Construction.Modules.Definition
Imports Telbetra.Construction.Text
Imports Telbetra.Construction.Types

Partial Public Module erf258

    ''' <summary>
    ''' The steps must run in this order, because later ones read geometry written by earlier ones.
    ''' Each step that can record errors is followed by a check of xiFehlanz, which leaves before
    ''' any later status bits or flags are touched.
    ''' </summary>
    Public Sub MBRA_endblendrahmen(ByRef pbPfostenProfilWechsel As Boolean, ByRef durchlauf As Short, ByRef seitentab() As Short, ByRef fz As Short, ByRef ptFlaeche() As flaeche, ByRef uflaeche() As unterflaeche, ByRef BS0z As Tzaehler, ByRef BS0kz As Tkpzaehler, ByRef BS0zwbld() As Tzwblendrahmen, ByRef BS0prs() As Tprs, ByRef BS0bld() As Tblendrahmen, ByRef BS0bldueb() As Tbldueberblick, ByRef BS0koppueb() As Tkopplungueberblick, ByRef BS0koppteil() As Tkopplungteil, ByRef BS0koppkoord() As Tkopplungkoordinaten, ByRef BS0koppfeld() As Tkopplungfeld, ByRef BS0koppkopie() As Tkopplungkopie, ByRef BS0kopprep() As TkopplungReparatur, ByRef kbecke() As tEcke, ByRef BS0zwnb() As Tzwbldnachbld, ByRef BS0bldupd() As Trahmenupdate, ByRef BS0elemupd() As TElementUpdate)
        Const mcModulName As String = "MBRA_endblendrahmen"

        ' Called routines overwrite csFehlerzeile with their own values, so the caller's value is
        ' kept here and put back before each Exit Sub and at the end.
        Dim alt_csFehlerzeile = csFehlerzeile
        csFehlerzeile = 6088022
        Dim i As Short


        'damit Prüflauf bei Pfostenprofilwechsel auch nach Blendrahmengeometrie sucht
        Dim fPrsBreite(BS0z.PRS) As Single

        'Kz, ob durch Änderung eine Gurtnummerän des Blendrahmenplans geändert wurde und damit
        'irgentwo für Angebote nicht der richtige PLan stehen kann.
        '--> sonst, falsche Preisübertragung (Aufmaß)
        mbBldUpdate = False

        ' When BS0kz.kpu is zero, the frame data is taken over by MBRA_BldrausZWbld alone.
        ' Otherwise the areas are evaluated, the outer contour is corrected and the type
        ' conversion runs.
        If BS0kz.kpu = 0 Then
            'Preisübertragung
            Call MBRA_BldrausZWbld(durchlauf, BS0z, BS0zwbld, BS0bldueb, BS0bld, BS0bldupd, BS0elemupd, BS0kz, BS0koppueb)

        Else
            Call MBRA_auswertenFlaechen(durchlauf, seitentab, fz, ptFlaeche, uflaeche, BS0z, BS0kz, BS0zwbld, BS0prs, BS0bld, BS0bldueb, BS0koppueb, BS0koppteil, BS0koppfeld, BS0koppkopie, BS0kopprep, kbecke, BS0bldupd, BS0elemupd)
            ' With i running from 1 to 4, this clears bErsetze(4) through bErsetze(7), so those
            ' requests apply only to the evaluation just done.
            For i = 1 To 4
                gtDiAa(0).bErsetze(3 + i) = False     'Kz zurücksetzen
            Next i

            Call MBRA_korrekturaussen(durchlauf, BS0z, BS0bld, BS0bldueb, BS0prs, BS0kz, BS0koppueb, BS0koppteil)
            Call MBRA_umsetzenTypKreis(BS0z, BS0bld, BS0bldueb)

        End If

        ' Errors from either branch stop the run before the status bits of this pass are changed.
        If xiFehlanz > 0 Then
            csFehlerzeile = alt_csFehlerzeile
            Exit Sub
        End If

        ' Bit 8 of this pass's status is reset here and is set again only when MBRA_EckigRund
        ' records errors, so it marks a failure of that step.
        Call ALLG_SetzeBit(CSaftmerk.bldstatus(durchlauf), 8, 0)

        ' Only pass 1 rebuilds BSewdbsys, sized from the number of frame overview entries,
        ' BS0z.bldueb.
        If durchlauf = 1 Then
            Call MBRA_Entw_Duebelzuordnen(durchlauf, BS0z.bldueb)
        End If

        ' MBRA_EckigRund fills the ER fields of every element, so it has to run before the inner
        ' contour is built.
        MBRA_EckigRund(BS0z, BS0bld, BS0bldueb)
        If xiFehlanz > 0 Then
            Call ALLG_SetzeBit(CSaftmerk.bldstatus(durchlauf), 8, 1)
            csFehlerzeile = alt_csFehlerzeile
            Exit Sub
        End If

        ' Only pass 2 with at least one entry in BS2z.iAnzAnlfBld fills fPrsBreite here. In every
        ' other case the array keeps its initial values when it reaches
        ' MBRA_KorrekturKopplungsfeld.
        If durchlauf = 2 Then
            If BS2z.iAnzAnlfBld > 0 Then
                Call MBRA_AluAussenBzglHolzInnen(fPrsBreite)
                Call MBRA_ZwischenblendrahmenAnpassen()
            End If
        End If

        ' The inner contour is derived from the outer geometry that is final at this point, and
        ' MBRA_bldinnenkorrektur then adjusts that result.
        Call MBRA_bldinnen(durchlauf, BS0z, BS0zwbld, BS0bld, BS0bldueb, BS0prs, BS0bldupd)
        If xiFehlanz > 0 Then
            csFehlerzeile = alt_csFehlerzeile
            Exit Sub
        End If


        Call MBRA_bldinnenkorrektur(BS0z, BS0zwbld, BS0bld, BS0bldueb, BS0prs)

        If xiFehlanz > 0 Then
            csFehlerzeile = alt_csFehlerzeile
            Exit Sub
        End If

        ' Bit 16 is reset before the coupling stage, in the same way as bit 8 above.
        Call ALLG_SetzeBit(CSaftmerk.bldstatus(durchlauf), 16, 0)
        ' Coupling lines are computed only when couplings exist and CSaftmerk.achsmass is zero.
        If BS0kz.kpu > 0 And CSaftmerk.achsmass = 0 Then
            ' KAuslHg and KAusBr are filled by MBRA_KorrekturKopplungsfeld and then read by
            ' MBRA_Kopplungslinien, so the two calls must keep this order and share these arrays.
            Dim KAuslHg(BS0kz.kpu, 2) As Short 'Ausladung Kopplungsfeldhöhe die Kopplungslinie überschreitet.
            Dim KAusBr(BS0kz.kpu, 2) As Short 'Ausladung Kopplungsfeldbreite die Kopplungslinie überschreitet.
            Call MBRA_KorrekturKopplungsfeld(fPrsBreite, KAuslHg, KAusBr, BS0zwbld, BS0kz, BS0koppueb, BS0koppteil, BS0koppfeld, BS0koppkopie, BS0prs)
            Call MBRA_Kopplungslinien(KAuslHg, KAusBr, BS0kz, BS0zwbld, BS0koppueb, BS0koppteil, BS0koppkoord, BS0koppfeld)
        End If
        If xiFehlanz > 0 Then
            csFehlerzeile = alt_csFehlerzeile
            Exit Sub
        End If

        ' Bit 32 is reset before the subframe-to-frame mapping in MBRA_zwbldnachbld.
        Call ALLG_SetzeBit(CSaftmerk.bldstatus(durchlauf), 32, 0)
        Call MBRA_zwbldnachbld(BS0z, BS0bldueb, BS0bld, BS0zwnb)

        Dim blRestart As Boolean
        ' MBRA_AbgleichRahmensystemPR reports through blRestart whether the inner contour has to
        ' be computed again. If it is set, the same two inner steps and their error checks are
        ' repeated.
        Call MBRA_AbgleichRahmensystemPR(pbPfostenProfilWechsel, durchlauf, BS0z, BS0prs, BS0bld, BS0bldueb, BS0bldupd, blRestart)

        If blRestart Then
            Call MBRA_bldinnen(durchlauf, BS0z, BS0zwbld, BS0bld, BS0bldueb, BS0prs, BS0bldupd)
            If xiFehlanz > 0 Then
                csFehlerzeile = alt_csFehlerzeile
                Exit Sub
            End If

            Call MBRA_bldinnenkorrektur(BS0z, BS0zwbld, BS0bld, BS0bldueb, BS0prs)

            If xiFehlanz > 0 Then
                csFehlerzeile = alt_csFehlerzeile
                Exit Sub
            End If
        End If
        ' Kz 236 Neuberechnung Blendrahmenplan erfolgt
        ' > Kz muss zurückgesetzt werden falls bereits gesetzt > Kz Blendrahmenplanupdate erfolgt
        If (Asc_C(CSaftmerk.aktion1) And 128) = 0 Then
            ' mbBldUpdate was cleared at the start of the run and can only have been set by the
            ' steps above. If bit 128 of aktion1 is clear, a plan update is recorded in bit 1 of
            ' aktion3.
            If mbBldUpdate Then
                Call ALLG_SetzeBit(CSaftmerk.aktion3, 1, 1)
            End If
        Else
            ' If bit 128 of aktion1 was set, it is cleared instead, and no update is recorded for
            ' this run.
            Call ALLG_SetzeBit(CSaftmerk.aktion1, 128, 0)
        End If

        csFehlerzeile = alt_csFehlerzeile
    End Sub

    ''' <summary>
    ''' Copies typ, breite and aussen of every element into its ER fields, so those fields are valid
    ''' even when the feature is off or validation fails. If gtAeIr.yWoEckigRund is at least 1 and
    ''' both checks pass, each qualifying element is converted and the two joints with its
    ''' neighbours are recomputed.
    ''' </summary>
    Public Sub MBRA_EckigRund(ByRef BS0z As Tzaehler, ByRef BS0bld() As Tblendrahmen, ByRef BS0bldueb() As Tbldueberblick)
        Const mcModulName As String = "MBRA_EckigRund"

        Dim alt_csFehlerzeile = csFehlerzeile
        csFehlerzeile = 6088024
        Dim i As Short
        Dim j As Short
        Dim k As Short
        Dim l As Short
        Dim z As Short
        Dim zz As Short
        Dim t As Short
        Dim iFehlnr As Short
        Dim aussen(2) As Short
        Dim xE(3) As Single
        Dim yE(3) As Single
        'alte und neue Werte nach Aczent-Rundung
        '--------------------------------------------

        For i = 1 To BS0z.bldueb
            ' Each overview entry points to one element of a closed ring. The Do loop stops only
            ' when wptr leads back to that first element, so every ring must be closed.
            z = BS0bldueb(i).ptr
            j = z
            Do
                BS0bld(j).sTypER = BS0bld(j).typ
                BS0bld(j).eBreiteER = BS0bld(j).breite
                BS0bld(j).tAussenER = BS0bld(j).aussen.Clone
                j = BS0bld(j).wptr
            Loop Until j = z
        Next

        If gtAeIr.yWoEckigRund >= 1 Then
            ' A failed check records error 3026, or the number returned by EckigRundEingabeOk, and
            ' leaves with the ER fields still holding the plain copies.
            If Not ALLG_EckigRundFaehig("B", False, 0, -1) Then
                Call ALLG_FEHL_aufnehmen(2, 400, 0, "", 3026, False)
                csFehlerzeile = alt_csFehlerzeile
                Exit Sub
            End If
            If Not EckigRundEingabeOk("B", True, iFehlnr, False, 0, 0) Then
                Call ALLG_FEHL_aufnehmen(2, 400, 0, "", iFehlnr, False)
                csFehlerzeile = alt_csFehlerzeile
                Exit Sub
            End If
            For i = 1 To BS0z.bldueb
                z = BS0bldueb(i).ptr
                j = z
                Do
                    ' Only elements with kurs "3" and snr below 1000 are converted. Each gets type
                    ' "i", the width eBreiteBogen and the arc pointer from gtAeIr; ptr itself is
                    ' overwritten, not a separate ER field.
                    If BS0bld(j).kurs = "3" And BS0bld(j).snr < 1000 Then
                        BS0bld(j).sTypER = "i"
                        BS0bld(j).eBreiteER = gtAeIr.eBreiteBogen
                        BS0bld(j).ptr = gtAeIr.iBogPtrEckigRund

                        k = BS0bld(j).zptr
                        ' The predecessor (zptr) is intersected using its original typ, and the
                        ' element uses its new sTypER and ptr. That is why those values must be
                        ' assigned first.
                        Call Verschiebungsschnitt(" ", BS0bld(k).typ, BS0bld(k).kurs, BS0bld(k).aussen, BS0bld(k).ptr, 0, BS0bld(j).sTypER, BS0bld(j).kurs, BS0bld(j).aussen, BS0bld(j).ptr, 0, 0, xE, yE, t, aussen)
                        ' Rounding to 3 places makes the end point of the predecessor and the
                        ' start point of the element the very same value.
                        xE(1) = ALLG_Runden(xE(1), 3)
                        yE(1) = ALLG_Runden(yE(1), 3)
                        BS0bld(k).tAussenER.ex = xE(1)
                        BS0bld(k).tAussenER.ey = yE(1)
                        BS0bld(j).tAussenER.ax = xE(1)
                        BS0bld(j).tAussenER.ay = yE(1)

                        k = BS0bld(j).wptr
                        ' The second joint uses the successor (wptr) in the same way, writing the
                        ' element's end and the successor's start.
                        Call Verschiebungsschnitt(" ", BS0bld(j).sTypER, BS0bld(j).kurs, BS0bld(j).aussen, BS0bld(j).ptr, 0, BS0bld(k).typ, BS0bld(k).kurs, BS0bld(k).aussen, BS0bld(k).ptr, 0, 0, xE, yE, t, aussen)
                        xE(1) = ALLG_Runden(xE(1), 3)
                        yE(1) = ALLG_Runden(yE(1), 3)
                        BS0bld(j).tAussenER.ex = xE(1)
                        BS0bld(j).tAussenER.ey = yE(1)
                        BS0bld(k).tAussenER.ax = xE(1)
                        BS0bld(k).tAussenER.ay = yE(1)
                    End If
                    j = BS0bld(j).wptr
                Loop Until j = z
            Next
        End If

        csFehlerzeile = alt_csFehlerzeile
    End Sub

    ''' <summary>
    ''' Rebuilds BSewdbsys with piAnz+1 entries. For each entry, the two slots (sDuebel and
    ''' sEntwaesserung) are replaced by sNach, set to the default in CSaftmerk.sDuebEntw, or kept
    ''' from the old array. A replaced slot also gets a new remark text.
    ''' </summary>
    Public Sub MBRA_Entw_Duebelzuordnen(ByRef piDurchlauf As Short, ByRef piAnz As Short)
        Const mcModulName As String = "MBRA_Entw_Duebelzuordnen"

        Dim alt_csFehlerzeile = csFehlerzeile
        csFehlerzeile = 6088026
        Dim j, k, l As Short
        Dim sText As String = String.Empty

        Dim Ersetz(2) As Boolean
        Dim Ersetzt(2) As Boolean

        ' l keeps the old count, because BSzewdb is overwritten further down.
        l = BSzewdb

        ' The old entries are kept in _EWDSystem, since BSewdbsys is reallocated before they are
        ' read again.
        Dim _EWDSystem(BSzewdb) As TEntwaesserungDuebelsystem
        Util.Initialize(_EWDSystem)

        If BSzewdb > 0 Then
            For k = 1 To l
                _EWDSystem(k) = BSewdbsys(k).Clone
            Next
        End If

        ' Entries with an index above l are new, and both their slots always receive the defaults.
        BSzewdb = piAnz + 1
        ReDim BSewdbsys(BSzewdb)
        Util.Initialize(BSewdbsys)

        For k = 1 To BSzewdb
            For j = 1 To 2
                Ersetz(j) = False
                Ersetzt(j) = False
            Next
            If k <= l Then
                ' Slot 1 follows request 0. Bit 32 forces the replacement by sNach(0). A blank
                ' sVon(0) with bit 16 applies to any value, and a matching sVon(0) applies to that
                ' value only. In the last two cases, an sNach(0) equal to the default counts as
                ' Ersetz, otherwise as Ersetzt.
                If gtDiAa(0).bErsetze(0) Then
                    If (gtDiAa(0).iFlag(0) And 32) > 0 Then
                        Ersetzt(1) = True
                    ElseIf Trim(gtDiAa(0).sVon(0)) = "" AndAlso (gtDiAa(0).iFlag(0) And 16) > 0 Then
                        If gtDiAa(0).sNach(0) = CSaftmerk.sDuebEntw(1) Then
                            Ersetz(1) = True
                        Else
                            Ersetzt(1) = True
                        End If
                    ElseIf gtDiAa(0).sVon(0) = _EWDSystem(k).sDuebel Then
                        If gtDiAa(0).sNach(0) = CSaftmerk.sDuebEntw(1) Then
                            Ersetz(1) = True
                        Else
                            Ersetzt(1) = True
                        End If
                    End If
                End If
                ' Slot 2 follows request 1 under the same rules, compared against the old
                ' sEntwaesserung.
                If gtDiAa(0).bErsetze(1) Then
                    If (gtDiAa(0).iFlag(1) And 32) > 0 Then
                        Ersetzt(2) = True
                    ElseIf Trim(gtDiAa(0).sVon(1)) = "" AndAlso (gtDiAa(0).iFlag(1) And 16) > 0 Then
                        If gtDiAa(0).sNach(1) = CSaftmerk.sDuebEntw(2) Then
                            Ersetz(2) = True
                        Else
                            Ersetzt(2) = True
                        End If
                    ElseIf gtDiAa(0).sVon(1) = _EWDSystem(k).sEntwaesserung Then
                        If gtDiAa(0).sNach(1) = CSaftmerk.sDuebEntw(2) Then
                            Ersetz(2) = True
                        Else
                            Ersetzt(2) = True
                        End If
                    End If
                End If
            Else
                Ersetz(1) = True
                Ersetz(2) = True
            End If
            ' Ersetzt takes priority and stores sNach directly. Ersetz stores the default, and
            ' with neither set the old value is kept.
            If Ersetzt(1) Then
                BSewdbsys(k).sDuebel = gtDiAa(0).sNach(0)
            Else
                If Ersetz(1) Then
                    BSewdbsys(k).sDuebel = CSaftmerk.sDuebEntw(1)
                Else
                    BSewdbsys(k).sDuebel = _EWDSystem(k).sDuebel
                End If
            End If
            If Ersetzt(2) Then
                BSewdbsys(k).sEntwaesserung = gtDiAa(0).sNach(1)
            Else
                If Ersetz(2) Then
                    BSewdbsys(k).sEntwaesserung = CSaftmerk.sDuebEntw(2)
                Else
                    BSewdbsys(k).sEntwaesserung = _EWDSystem(k).sEntwaesserung
                End If
            End If

            ' Slot j keeps its text pointer in iPtr(3 - j), so slot 1 uses iPtr(2) and slot 2 uses
            ' iPtr(1).
            For j = 1 To 2
                If Ersetz(j) Or Ersetzt(j) Then
                    If Ersetz(j) Then
                        ' A default takes its text from CSaftmerk.sDuebEntwText. An explicit
                        ' replacement looks its text up by value, and bExist is not evaluated.
                        sText = CSaftmerk.sDuebEntwText(j)
                    Else
                        Dim bExist As Boolean = False
                        If j = 1 Then
                            sText = MBRA_HoleBezEntwDuebelsystem(0, BSewdbsys(k).sDuebel.Value, bExist)
                        Else
                            sText = MBRA_HoleBezEntwDuebelsystem(1, BSewdbsys(k).sEntwaesserung.Value, bExist)
                        End If
                    End If
                    ' The text is appended as a new remark only if it contains a character above a
                    ' blank. An empty or all-blank text leaves iPtr as set by Util.Initialize.
                    If sText > Space(Len(sText)) Then
                        BSztext = BSztext + 1
                        ReDim Preserve BSbemerkung(BSztext)
                        Util.Initialize(BSbemerkung)
                        BSbemerkung(BSztext).text = sText
                        BSewdbsys(k).iPtr(3 - j) = BSztext
                    End If
                Else
                    ' This branch is reached only for k <= l, because new entries always have both
                    ' Ersetz flags set, so _EWDSystem(k) exists here.
                    BSewdbsys(k).iPtr(3 - j) = _EWDSystem(k).iPtr(3 - j)
                End If
            Next
        Next
        ' Requests 0 and 1 are cleared here, so each replacement is applied in only one rebuild.
        gtDiAa(0).bErsetze(0) = False
        gtDiAa(0).bErsetze(1) = False
        csFehlerzeile = alt_csFehlerzeile
    End Sub

    ''' <summary>
    ''' Intersects the line vkoord with the element zkoord: a straight segment when ztyp is "l",
    ''' otherwise the arc BSbogen(zptr). An accepted point is appended to ptHilf with the number k,
    ''' and nothing is added when no point qualifies.
    ''' </summary>
    Public Sub MBRA_hilfteilausKoppfeld(ByRef m As String, ByRef k As Short, ByRef zkoord As echtkoord, ByRef zptr As Short, ByRef ztyp As String, ByRef vkoord As echtkoord, ByRef anz As Short, ByRef ptHilf() As hilfteil)
        Const mcModulName As String = "MBRA_hilfteilausKoppfeld"

        Dim alt_csFehlerzeile = csFehlerzeile
        Dim xv As Single
        Dim yv As Single
        Dim xn As Single
        Dim yn As Single
        Dim xr As Single
        Dim yr As Single
        Dim xrn As Single
        Dim yrn As Single
        Dim rn As Single
        Dim xrv As Single
        Dim yrv As Single
        Dim t As Short

        csFehlerzeile = 6088028
        Dim h1 As String = String.Empty
        Dim h2 As String = String.Empty
        If ztyp = "l" Then
            If Schnittlinielinie(vkoord.ax, vkoord.ay, vkoord.ex, vkoord.ey, zkoord.ax, zkoord.ay, zkoord.ex, zkoord.ey, xr, yr, False) = 1 Then
                ' For a vertical segment the x range is zero, so the y range is checked instead,
                ' with a tolerance of 0.01 on both ends.
                If zkoord.ax = zkoord.ex Then
                    If Minimum(zkoord.ay, zkoord.ey) <= yr + 0.01 And yr - 0.01 <= Maximum(zkoord.ay, zkoord.ey) Then
                        Call MBRA_hilfteilfuellen(anz, ptHilf, xr, yr, k)
                    End If
                Else
                    If Minimum(zkoord.ax, zkoord.ex) <= xr + 0.01 And xr - 0.01 <= Maximum(zkoord.ax, zkoord.ex) Then
                        Call MBRA_hilfteilfuellen(anz, ptHilf, xr, yr, k)
                    End If
                End If
            End If
        Else
            xrn = BSbogen(zptr).mpx
            yrn = BSbogen(zptr).mpy
            rn = BSbogen(zptr).radius
            ' t is the number of intersections with the full circle. The first point is returned
            ' in xr, yr and the second in xrv, yrv.
            t = Schnittkreislinie(vkoord.ax, vkoord.ay, vkoord.ex, vkoord.ey, xrn, yrn, rn, xr, yr, xrv, yrv, 1, 0, 0, 0, 0, False, 0.01F)
            If t = 1 Then
                ' A single intersection is kept only if PunktinBogen places it on the arc itself.
                If PunktinBogen("O", ztyp, xrn, yrn, zkoord.ax, zkoord.ay, zkoord.ex, zkoord.ey, xr, yr) Then
                    Call MBRA_hilfteilfuellen(anz, ptHilf, xr, yr, k)
                End If
            ElseIf t = 2 Then
                h1 = "0"
                h2 = "0"
                'Test, ob Simulationsbogen Verlängerung ist.
                If ztyp <> "k" Then
                    If PunktinBogen("O", ztyp, xrn, yrn, zkoord.ax, zkoord.ay, zkoord.ex, zkoord.ey, xr, yr) Then
                        h1 = "1"
                    End If
                    If PunktinBogen("O", ztyp, xrn, yrn, zkoord.ax, zkoord.ay, zkoord.ex, zkoord.ey, xrv, yrv) Then
                        h2 = "1"
                    End If
                End If
                ' When both points are used, m and ztyp pick one of them. On a vertical line with
                ' m "A", ztyp "a", yr 10 and yrv 20, the larger y (20) is taken; with m "E" the
                ' smaller is taken. Any other m keeps xr, yr.
                If ztyp = "k" Or (h1 & h2 = "11") Then 'Bogen muß als Verlängerung berücksichtigt werden.
                    xv = xr
                    yv = yr
                    If vkoord.ax = vkoord.ex Then
                        If (m = "A" And ztyp = "a") Or (m = "E" And ztyp <> "a") Then
                            If yrv > yr Then
                                xv = xrv
                                yv = yrv
                            End If
                        ElseIf (m = "A" And ztyp <> "a") Or (m = "E" And ztyp = "a") Then
                            If yrv < yr Then
                                xv = xrv
                                yv = yrv
                            End If
                        End If

                    Else
                        If (m = "A" And ztyp = "a") Or (m = "E" And ztyp <> "a") Then
                            If xrv > xr Then
                                xv = xrv
                                yv = yrv
                            End If
                        ElseIf (m = "A" And ztyp <> "a") Or (m = "E" And ztyp = "a") Then
                            If xrv < xr Then
                                xv = xrv
                                yv = yrv
                            End If
                        End If


                    End If
                    Call MBRA_hilfteilfuellen(anz, ptHilf, xv, yv, k)
                ElseIf (h1 & h2 = "10") Then
                    Call MBRA_hilfteilfuellen(anz, ptHilf, xr, yr, k)
                ElseIf (h1 & h2 = "01") Then
                    Call MBRA_hilfteilfuellen(anz, ptHilf, xrv, yrv, k)
                End If
            End If
        End If
        csFehlerzeile = alt_csFehlerzeile

    End Sub

    ''' <summary>
    ''' Increments the caller's anz and grows ptHilf to that size. Entries therefore start at index
    ''' 1, and coordinates are stored rounded to 3 places.
    ''' </summary>
    Public Sub MBRA_hilfteilfuellen(ByRef anz As Short, ByRef ptHilf() As hilfteil, ByRef x As Single, ByRef y As Single, ByRef snr As Short)
        Const mcModulName As String = "MBRA_hilfteilfuellen"

        Dim alt_csFehlerzeile = csFehlerzeile
        csFehlerzeile = 6088030
        anz = anz + 1
        ReDim Preserve ptHilf(anz)
        Util.Initialize(ptHilf)
        ptHilf(anz).snr = snr
        ptHilf(anz).x = ALLG_Runden(x, 3)
        ptHilf(anz).y = ALLG_Runden(y, 3)
        csFehlerzeile = alt_csFehlerzeile

    End Sub

    ''' <summary>
    ''' Returns 0 when no coupling field is found, -1 when more than one sub-area in the range
    ''' matches a copy, and otherwise the profile number. That profile is then blocked in sperre, so
    ''' later calls skip it.
    ''' </summary>
    Public Function MBRA_istKopplungsfeld(ByRef sperre() As Short, ByRef anz As Short, ByRef start As Short, ByRef seitentab() As Short, ByRef uflaeche() As unterflaeche, ByRef BS0z As Tzaehler, ByRef BS0kz As Tkpzaehler, ByRef BS0prs() As Tprs, ByRef BS0koppkopie() As Tkopplungkopie) As Short
        Const mcModulName As String = "MBRA_istKopplungsfeld"

        Dim alt_csFehlerzeile = csFehlerzeile
        csFehlerzeile = 6088032
        Dim i As Short
        Dim j As Short
        Dim k As Short
        Dim z As Short
        Dim zz As Short
        Dim zahl As Short
        Dim kzb As Short

        MBRA_istKopplungsfeld = 0
        For i = start To start + anz - 1
            ' A seitentab value from 1001 to 1000 + BS0z.PRS encodes a profile number, and the
            ' range check keeps z a valid index into BS0prs and sperre.
            If seitentab(uflaeche(i).nr) > 1000 And seitentab(uflaeche(i).nr) <= 1000 + BS0z.PRS Then
                z = seitentab(uflaeche(i).nr) - 1000
                ' Only profiles with bit 128 of kz set and not yet blocked are examined.
                If (Asc_C(BS0prs(z).kz) And 128) = 128 And sperre(z) = 0 Then
                    For j = 1 To BS0kz.kpk
                        If BS0koppkopie(j).pnr = z Then
                            For k = start To start + anz - 1
                                If seitentab(uflaeche(k).nr) = 1000 + BS0koppkopie(j).knr Then
                                    ' zahl counts matches across all profiles and copies in the
                                    ' range. A second match anywhere, for example two sub-areas
                                    ' that both reference copies, returns -1 at once.
                                    zahl = zahl + 1
                                    kzb = z
                                    If zahl > 1 Then
                                        MBRA_istKopplungsfeld = -1
                                        csFehlerzeile = alt_csFehlerzeile
                                        Exit Function
                                    End If
                                End If
                            Next
                        End If
                    Next
                End If
            End If
        Next

        If zahl = 1 Then
            MBRA_istKopplungsfeld = kzb
            sperre(kzb) = -1
        End If
        csFehlerzeile = alt_csFehlerzeile

    End Function

    ''' <summary>
    ''' The fields of coupling piIdx are anzf consecutive entries starting at fptr. Returns the
    ''' index of the first field with snr equal to piSuchNr, or 0 if none matches or anzf is zero.
    ''' </summary>
    Public Function MBRA_Kopplungsfeld_Bock_Index(ByRef piSuchNr As Short, ByRef piIdx As Short, ByRef BS0koppueb() As Tkopplungueberblick, ByRef BS0koppfeld() As Tkopplungfeld) As Short
        Const mcModulName As String = "MBRA_Kopplungsfeld_Bock_Index"

        Dim alt_csFehlerzeile = csFehlerzeile
        csFehlerzeile = 6088034
        Dim iI, [iF] As Short

        MBRA_Kopplungsfeld_Bock_Index = 0
        For iI = 0 To BS0koppueb(piIdx).anzf - 1
            [iF] = BS0koppueb(piIdx).fptr + iI
            If BS0koppfeld([iF]).snr = piSuchNr Then
                MBRA_Kopplungsfeld_Bock_Index = [iF]
                Exit For
            End If
        Next

        csFehlerzeile = alt_csFehlerzeile

    End Function

    ''' <summary>
    ''' Returns 1000 + knr of the first copy whose pnr matches, so pnr 5 with a copy numbered 7
    ''' yields 1007, the same encoding that MBRA_istKopplungsfeld compares against seitentab.
    ''' Without a match, pnr is returned unchanged.
    ''' </summary>
    Public Function MBRA_kopplungskopie(ByRef pnr As Short, ByRef BS0kzkpk As Short, ByRef BS0koppkopie() As Tkopplungkopie) As Short
        Const mcModulName As String = "MBRA_kopplungskopie"

        Dim alt_csFehlerzeile = csFehlerzeile
        csFehlerzeile = 6088036
        Dim i As Short

        MBRA_kopplungskopie = pnr
        For i = 1 To BS0kzkpk
            If BS0koppkopie(i).pnr = pnr Then
                MBRA_kopplungskopie = 1000 + BS0koppkopie(i).knr
                Exit For
            End If
        Next
        csFehlerzeile = alt_csFehlerzeile

    End Function

End Module
