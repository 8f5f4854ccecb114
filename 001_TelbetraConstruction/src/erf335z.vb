' Rebuilds two lists of change connections held in shared module state: BSwvB for BS1bld elements
' and BSwvP for BS1prs elements. Each list first flags the connections its old entries point at
' with kz "F" and is then emptied. Elements that STDK_Wechselteile splits into parts, and some "l"
' elements, then get a cloned copy of each end connection in a free or appended slot of BS1averb,
' BS1zverb or BS1iverb, with its points recomputed from the end part and the partner element. Each
' list entry stores the original pointer, the copy's pointer and the parts involved, using offsets
' 2000 and 3000 to mark part indices.
Partial Module erf335

    ''' <summary>
    ''' Takes no arguments and returns nothing; it reads and writes module-level arrays and counters
    ''' (BS1z, BSstpz(1), the BS1* and BS* part arrays). BS1bld, BS1prs, their connection arrays and
    ''' the part tables must already be filled, because every pointer taken from them is used as an
    ''' array index without a range check.
    ''' </summary>
    Public Sub STPK_WechselVerbindung()
        Dim S1zgef(), S2zgef() As Short
        ' k1ptr and k2 are filled by STDK_Wechselteile and then used as the last valid index into
        ' S1zgef and S2zgef, so S1zgef(k1ptr) is the part at the end side and S1zgef(1) the part
        ' at the start side. k2ptr holds whichever partner element index is current in each block.
        Dim k1ptr, k2ptr, v, i, k1, k2, iptr, ni, k1grd, k2seite As Short
        ' k1seite holds the two side masks tested against BS1prs hz in the profile loop. x1, y1,
        ' k1 and para only receive output from Verschiebungsschnitt, and only x1(1), y1(1) are
        ' read.
        Dim k1gef(1), k1seite(2), para(2) As Short
        Dim _csFehlerzeile As Integer
        ' stpzF means skip this profile side entirely. stpzH means create the copy and its axis
        ' points but skip the partner-based adjustment.
        Dim stpzF, stpzH As Boolean
        Dim S1w, S2w As Single
        Dim x1(3), y1(3) As Single
        Dim einsatzm As String

        ' The current csFehlerzeile is kept in a local and restored at the end, so the caller sees
        ' its own value again after a normal return; in between it holds this routine's own marker
        ' value.
        _csFehlerzeile = csFehlerzeile
        csFehlerzeile = 6114020

        ' Before rebuilding, every connection copy made by an earlier run is flagged kz "F".
        ' iVbArt 1 entries point into BS1averb and all others into BS1zverb. The UBound checks
        ' skip pointers that no longer fit the array, for example after the arrays were shrunk.
        For v = 1 To BSstpz(1).iAnzWvB
            If BSwvB(v).iVbPtr > 0 Then
                If BSwvB(v).iVbArt = 1 Then
                    If BSwvB(v).iVbPtr <= UBound(BS1averb) Then BS1averb(BSwvB(v).iVbPtr).kz = "F"
                Else
                    '^Wechselverbindung zu schweissender Pf
                    If BSwvB(v).iVbPtr <= UBound(BS1zverb) Then BS1zverb(BSwvB(v).iVbPtr).kz = "F"
                End If
            End If
        Next v
        ' With the count back at zero and BSwvB resized to one slot, every new entry below is
        ' appended at index BSstpz(1).iAnzWvB, which always equals the last array index.
        BSstpz(1).iAnzWvB = 0
        ReDim BSwvB(1)
        Utility.Initialize(BSwvB)

        ' ReDim without Preserve clears both part lists, so no part index from an earlier run can
        ' leak into the first call.
        ReDim S1zgef(1), S2zgef(1)

        ' Main pass over BS1bld. Each element whose jz value has bit 1 set gets two entries, one
        ' for each end connection (vbptr(1) and vbptr(2)). Others can get entries only through the
        ' "l" line branch further down.
        For v = 1 To BS1z.bld
            If (Asc_C(BS1bld(v).jz) And 1) > 0 Then
                ' Fills S1zgef with the element's part indices into BSblaustlg and sets k1ptr,
                ' which is read below as the index of the last part. For example, three parts give
                ' S1zgef(1..3) and k1ptr = 3.
                Call STDK_Wechselteile(v, k1ptr, S1zgef, BSstpz(1).iAnzTbl, BSteiltbl)

                '^Wechselverbindung für S1
                BSstpz(1).iAnzWvB += 1
                ' The entry array grows by one, and the new last slot is the one filled in the
                ' following steps; Utility.Initialize is run on the array after each resize,
                ' before any field of the new slot is written.
                ReDim Preserve BSwvB(BSstpz(1).iAnzWvB)
                Utility.Initialize(BSwvB)
                ' iUrVbPtr keeps the original connection index so the copy can be traced back to
                ' it. The same vbptr value indexes BS1averb or BS1zverb, depending on the kz test
                ' that follows.
                BSwvB(BSstpz(1).iAnzWvB).iUrVbPtr = BS1bld(v).vbptr(1)
                ' If Asc_C of kz has neither bit value 2 nor 4 set (And 6 gives 0), the start
                ' connection is taken from BS1averb; otherwise it is taken from BS1zverb.
                If (Asc_C(BS1bld(v).kz) And 6) = 0 Then
                    'Verbindung zu einem Bleirohr
                    iptr = SuchinType_BSaverb(BS1averb, BS1z.averb)
                    ' A result of 0 from the search means no reusable slot, so BS1averb grows by
                    ' one and the new slot is used. Any other result is a reusable slot, which
                    ' TypeInit resets first.
                    If iptr = 0 Then
                        'neue Verbindung aufnehmen
                        BS1z.averb += 1
                        ReDim Preserve BS1averb(BS1z.averb)
                        Utility.Initialize(BS1averb)
                        iptr = BS1z.averb
                    Else
                        TypeInit(iptr, BS1averb)
                    End If
                    ' The clone is taken after the possible ReDim Preserve, so the source index
                    ' BS1bld(v).vbptr(1) still points at the unchanged original. The copy starts
                    ' with all the original's fields, and only the points computed below are
                    ' overwritten.
                    BS1averb(iptr) = BS1averb(BS1bld(v).vbptr(1)).Clone
                    ' iVbArt 1 marks this entry as pointing into BS1averb, which is how the
                    ' flagging loop above finds the right array on the next run.
                    BSwvB(BSstpz(1).iAnzWvB).iVbArt = 1
                    BSwvB(BSstpz(1).iAnzWvB).iVbPtr = iptr

                    ' Part indices are stored plus 2000 so they can be told from raw BS1bld
                    ' indices in the same field. For example, S1zgef(1) = 7 is stored as 2007 and
                    ' later decoded as BSblaustlg(7). For the test to tell the two apart, raw
                    ' indices must stay at or below 2000.
                    BSwvB(BSstpz(1).iAnzWvB).iTeil(2) = S1zgef(1) + 2000
                    'Wechselteil für S2
                    k2ptr = Vorgaengerbld(v, 1, BS1bld)
                    ' The predecessor element's own first-side part is used only if its jz value
                    ' also has bit 1 set. For it the part at index k2 (its last part) is taken,
                    ' because that is the part touching this element's start.
                    If (Asc_C(BS1bld(k2ptr).jz) And 1) > 0 Then
                        Call STDK_Wechselteile(k2ptr, k2, S2zgef, BSstpz(1).iAnzTbl, BSteiltbl)
                        BSwvB(BSstpz(1).iAnzWvB).iTeil(1) = S2zgef(k2) + 2000
                    Else
                        ' If the predecessor has no parts, the raw BS1bld index is stored without
                        ' offset, and the width comes from BS1bld itself.
                        BSwvB(BSstpz(1).iAnzWvB).iTeil(1) = k2ptr
                    End If
                    ' Decodes iTeil(1): values above 2000 are BSblaustlg part indices, and
                    ' anything else is a BS1bld index. The matching breite becomes S2w.
                    If BSwvB(BSstpz(1).iAnzWvB).iTeil(1) > 2000 Then
                        S2w = BSblaustlg(BSwvB(BSstpz(1).iAnzWvB).iTeil(1) - 2000).breite
                    Else
                        S2w = BS1bld(BSwvB(BSstpz(1).iAnzWvB).iTeil(1)).breite
                    End If
                    ' S1w is the width of this element's first part. Both widths feed the first
                    ' Verschiebungsschnitt call.
                    S1w = BSblaustlg(S1zgef(1)).breite
                    ' einsatzm is set to a single blank before each of the three calls, so every
                    ' call starts from the same value.
                    einsatzm = " "
                    'Anbindungspunkt bestimmen
                    If Verschiebungsschnitt(einsatzm, BS1bld(k2ptr).typ, BS1bld(k2ptr).kurs, BS1bld(k2ptr).aussen, BS1bld(k2ptr).ptr, S2w, BS1bld(v).typ, BS1bld(v).kurs, BS1bld(v).aussen, BS1bld(v).ptr, S1w, 0, _
                        x1, y1, k1, para) = 1 Then
                        ' Point 1 is the intersection with both widths applied. It is stored only
                        ' when Verschiebungsschnitt returns 1; otherwise the cloned coordinate
                        ' from the original connection stays.
                        BS1averb(iptr).x(1) = ALLG_Runden(x1(1), 3)
                        BS1averb(iptr).y(1) = ALLG_Runden(y1(1), 3)
                    End If

                    ' Second call with this element's width set to zero and the predecessor width
                    ' kept. Its result goes to point 4 for this start side; the end-side block
                    ' below stores the same variant in point 3.
                    S1w = 0
                    'Anbindungspunkt bestimmen
                    einsatzm = " "
                    If Verschiebungsschnitt(einsatzm, BS1bld(k2ptr).typ, BS1bld(k2ptr).kurs, BS1bld(k2ptr).aussen, BS1bld(k2ptr).ptr, S2w, BS1bld(v).typ, BS1bld(v).kurs, BS1bld(v).aussen, BS1bld(v).ptr, S1w, 0, _
                        x1, y1, k1, para) = 1 Then
                        BS1averb(iptr).x(4) = ALLG_Runden(x1(1), 3)
                        BS1averb(iptr).y(4) = ALLG_Runden(y1(1), 3)
                    End If

                    ' Third call with the predecessor width set to zero and this element's width
                    ' restored. Its result goes to point 3 here.
                    S2w = 0
                    S1w = BSblaustlg(S1zgef(1)).breite
                    'Anbindungspunkt bestimmen
                    einsatzm = " "
                    If Verschiebungsschnitt(einsatzm, BS1bld(k2ptr).typ, BS1bld(k2ptr).kurs, BS1bld(k2ptr).aussen, BS1bld(k2ptr).ptr, S2w, BS1bld(v).typ, BS1bld(v).kurs, BS1bld(v).aussen, BS1bld(v).ptr, S1w, 0, _
                        x1, y1, k1, para) = 1 Then
                        BS1averb(iptr).x(3) = ALLG_Runden(x1(1), 3)
                        BS1averb(iptr).y(3) = ALLG_Runden(y1(1), 3)
                    End If


                Else
                    'Verbindung zu einem schweissendem Pf
                    iptr = SuchinType_BSzverb(BS1zverb, BS1z.zverb)
                    ' Same find-or-append step as for BS1averb, here on BS1zverb with its own
                    ' counter BS1z.zverb.
                    If iptr = 0 Then
                        'neue Verbindung aufnehmen
                        BS1z.zverb += 1
                        ReDim Preserve BS1zverb(BS1z.zverb)
                        Utility.Initialize(BS1zverb)
                        iptr = BS1z.zverb
                    Else
                        TypeInit(iptr, BS1zverb)
                    End If
                    ' Clone of the original BS1zverb entry, taken after the possible resize, so
                    ' the source index is still valid.
                    BS1zverb(iptr) = BS1zverb(BS1bld(v).vbptr(1)).Clone()
                    ' iVbArt 3 marks a BS1zverb copy. The flagging loop treats every value other
                    ' than 1 as BS1zverb.
                    BSwvB(BSstpz(1).iAnzWvB).iVbArt = 3
                    BSwvB(BSstpz(1).iAnzWvB).iVbPtr = iptr

                    ' In this BS1zverb case this element's first part goes into iTeil(1) and the
                    ' partner into iTeil(2), the reverse of the BS1averb start case above.
                    BSwvB(BSstpz(1).iAnzWvB).iTeil(1) = S1zgef(1) + 2000
                    'Wechselteil für S2
                    k2ptr = Math.Abs(BS1zverb(BS1bld(v).vbptr(1)).snr)
                    ' snr may be negative and may carry a 1000 offset; both are removed to get a
                    ' BS1prs index. For example, snr = -1004 gives 1004 and then 4, so BS1prs(4)
                    ' is the partner.
                    If k2ptr > 1000 Then k2ptr = k2ptr - 1000
                    ' The partner profile is split into parts only when its jz value has bit 2
                    ' set; BSteiltpf and iAnzTpf are passed so the indices come from BSpfaustlg.
                    If (Asc_C(BS1prs(k2ptr).jz) And 2) > 0 Then
                        ReDim S2zgef(1)
                        Call STDK_Wechselteile(k2ptr, k2, S2zgef, BSstpz(1).iAnzTpf, BSteiltpf)
                        ' For course "1" or "7" the partner's first part is used, for "3" or "5"
                        ' its last part (index k2). Parts are stored plus 3000. Any other course
                        ' leaves iTeil(2) at whatever value the new slot holds after
                        ' initialization.
                        Select Case BS1bld(v).kurs
                            Case "1", "7"
                                BSwvB(BSstpz(1).iAnzWvB).iTeil(2) = S2zgef(1) + 3000
                            Case "3", "5"
                                BSwvB(BSstpz(1).iAnzWvB).iTeil(2) = S2zgef(k2) + 3000
                        End Select
                    Else
                        ' A profile without parts is stored as its raw BS1prs index, which the
                        ' tests against 3000 below read as BS1prs.
                        BSwvB(BSstpz(1).iAnzWvB).iTeil(2) = k2ptr
                    End If


                    ' The course value decides which coordinate comes from this element's part
                    ' (offset by its breite from aussen) and which from the partner's centreline.
                    ' For example, course "1" with aussen.ax = 500 and breite = 12 gives x(1) =
                    ' 512.
                    Select Case BS1bld(v).kurs
                        Case "1"
                            'Verbindungspunkte bestimmen
                            BS1zverb(iptr).x(1) = BSblaustlg(S1zgef(1)).aussen.ax + BSblaustlg(S1zgef(1)).breite
                            ' If the partner profile's kz value has bit 8 or 16 set (And 24), the
                            ' partner coordinate is not recomputed; y(1) and y(2) keep the cloned
                            ' values and only x(1) is changed.
                            If (Asc_C(BS1prs(k2ptr).kz) And 3 * 8) <> 0 Then Exit Select

                            ' Above 3000 means a BSpfaustlg part, otherwise a BS1prs index. The
                            ' centreline is ay plus half the breite; for example ay = 200 and
                            ' breite = 10 gives y(1) = 205.
                            If BSwvB(BSstpz(1).iAnzWvB).iTeil(2) > 3000 Then
                                BS1zverb(iptr).y(1) = BSpfaustlg(BSwvB(BSstpz(1).iAnzWvB).iTeil(2) - 3000).koord.ay + BSpfaustlg(BSwvB(BSstpz(1).iAnzWvB).iTeil(2) - 3000).breite / 2
                            Else
                                BS1zverb(iptr).y(1) = BS1prs(BSwvB(BSstpz(1).iAnzWvB).iTeil(2)).koord.ay + BS1prs(BSwvB(BSstpz(1).iAnzWvB).iTeil(2)).breite / 2
                            End If
                            ' Both points share the partner coordinate, so the connection line
                            ' runs along the partner centreline.
                            BS1zverb(iptr).y(2) = BS1zverb(iptr).y(1)
                        ' Course "3" swaps the axes: y comes from this part's aussen.ay minus
                        ' breite, and x from the partner's centreline, koord.ax plus half its
                        ' breite.
                        Case "3"
                            'Verbindungspunkte bestimmen
                            BS1zverb(iptr).y(1) = BSblaustlg(S1zgef(1)).aussen.ay - BSblaustlg(S1zgef(1)).breite
                            If (Asc_C(BS1prs(k2ptr).kz) And 3 * 8) <> 0 Then Exit Select

                            If BSwvB(BSstpz(1).iAnzWvB).iTeil(2) > 3000 Then
                                BS1zverb(iptr).x(1) = BSpfaustlg(BSwvB(BSstpz(1).iAnzWvB).iTeil(2) - 3000).koord.ax + BSpfaustlg(BSwvB(BSstpz(1).iAnzWvB).iTeil(2) - 3000).breite / 2
                            Else
                                BS1zverb(iptr).x(1) = BS1prs(BSwvB(BSstpz(1).iAnzWvB).iTeil(2)).koord.ax + BS1prs(BSwvB(BSstpz(1).iAnzWvB).iTeil(2)).breite / 2
                            End If
                            BS1zverb(iptr).x(2) = BS1zverb(iptr).x(1)
                        ' Course "5" mirrors course "1": x is aussen.ax minus breite, and the
                        ' partner y is koord.ay minus half its breite.
                        Case "5"
                            'Verbindungspunkte bestimmen
                            BS1zverb(iptr).x(1) = BSblaustlg(S1zgef(1)).aussen.ax - BSblaustlg(S1zgef(1)).breite
                            If (Asc_C(BS1prs(k2ptr).kz) And 3 * 8) <> 0 Then Exit Select

                            If BSwvB(BSstpz(1).iAnzWvB).iTeil(2) > 3000 Then
                                BS1zverb(iptr).y(1) = BSpfaustlg(BSwvB(BSstpz(1).iAnzWvB).iTeil(2) - 3000).koord.ay - BSpfaustlg(BSwvB(BSstpz(1).iAnzWvB).iTeil(2) - 3000).breite / 2
                            Else
                                BS1zverb(iptr).y(1) = BS1prs(BSwvB(BSstpz(1).iAnzWvB).iTeil(2)).koord.ay - BS1prs(BSwvB(BSstpz(1).iAnzWvB).iTeil(2)).breite / 2
                            End If
                            BS1zverb(iptr).y(2) = BS1zverb(iptr).y(1)
                        ' Course "7" mirrors course "3": y is aussen.ay plus breite, and the
                        ' partner x is koord.ax minus half its breite.
                        Case "7"
                            'Verbindungspunkte bestimmen
                            BS1zverb(iptr).y(1) = BSblaustlg(S1zgef(1)).aussen.ay + BSblaustlg(S1zgef(1)).breite
                            If (Asc_C(BS1prs(k2ptr).kz) And 3 * 8) <> 0 Then Exit Select

                            If BSwvB(BSstpz(1).iAnzWvB).iTeil(2) > 3000 Then
                                BS1zverb(iptr).x(1) = BSpfaustlg(BSwvB(BSstpz(1).iAnzWvB).iTeil(2) - 3000).koord.ax - BSpfaustlg(BSwvB(BSstpz(1).iAnzWvB).iTeil(2) - 3000).breite / 2
                            Else
                                BS1zverb(iptr).x(1) = BS1prs(BSwvB(BSstpz(1).iAnzWvB).iTeil(2)).koord.ax - BS1prs(BSwvB(BSstpz(1).iAnzWvB).iTeil(2)).breite / 2
                            End If
                            BS1zverb(iptr).x(2) = BS1zverb(iptr).x(1)
                    End Select

                End If
                ' Second entry of the same element, for its end connection vbptr(2). It is
                ' appended right after the start entry, so a split element always adds two
                ' consecutive entries.
                BSstpz(1).iAnzWvB += 1
                ReDim Preserve BSwvB(BSstpz(1).iAnzWvB)
                Utility.Initialize(BSwvB)
                BSwvB(BSstpz(1).iAnzWvB).iUrVbPtr = BS1bld(v).vbptr(2)
                ' The end side uses mask 6 * 4 = 24 (bit values 8 and 16) where the start side
                ' used 6. If neither is set, the end connection comes from BS1averb.
                If (Asc_C(BS1bld(v).kz) And 6 * 4) = 0 Then
                    'Verbindung zu einem Bleirohr
                    iptr = SuchinType_BSaverb(BS1averb, BS1z.averb)
                    If iptr = 0 Then
                        'neue Verbindung aufnehmen
                        BS1z.averb += 1
                        ReDim Preserve BS1averb(BS1z.averb)
                        Utility.Initialize(BS1averb)
                        iptr = BS1z.averb
                    Else
                        TypeInit(iptr, BS1averb)
                    End If
                    ' Clone of the end connection. Apart from using vbptr(2), the slot handling
                    ' matches the start side.
                    BS1averb(iptr) = BS1averb(BS1bld(v).vbptr(2)).Clone()
                    BSwvB(BSstpz(1).iAnzWvB).iVbArt = 1
                    BSwvB(BSstpz(1).iAnzWvB).iVbPtr = iptr

                    ' Here this element's last part, S1zgef(k1ptr), goes into iTeil(1) and the
                    ' successor goes into iTeil(2), the reverse slot order of the start-side
                    ' BS1averb entry.
                    BSwvB(BSstpz(1).iAnzWvB).iTeil(1) = S1zgef(k1ptr) + 2000
                    'Wechselteil für S1
                    k2ptr = Nachfolgerbld(v, 1, BS1bld)
                    ' The successor's first part is taken, since that part touches this element's
                    ' end. S2zgef is cleared before the call so no stale start-side indices
                    ' remain.
                    If (Asc_C(BS1bld(k2ptr).jz) And 1) > 0 Then
                        ReDim S2zgef(1)
                        Call STDK_Wechselteile(k2ptr, k2, S2zgef, BSstpz(1).iAnzTbl, BSteiltbl)
                        BSwvB(BSstpz(1).iAnzWvB).iTeil(2) = S2zgef(1) + 2000
                    Else
                        BSwvB(BSstpz(1).iAnzWvB).iTeil(2) = k2ptr
                    End If
                    ' S1w now uses the width of the last part, because the end of the element is
                    ' being connected.
                    S1w = BSblaustlg(S1zgef(k1ptr)).breite
                    If BSwvB(BSstpz(1).iAnzWvB).iTeil(2) > 2000 Then
                        S2w = BSblaustlg(BSwvB(BSstpz(1).iAnzWvB).iTeil(2) - 2000).breite
                    Else
                        S2w = BS1bld(BSwvB(BSstpz(1).iAnzWvB).iTeil(2)).breite
                    End If
                    'Anbindungspunkt bestimmen
                    einsatzm = " "
                    ' In the end-side calls this element is the first argument group and the
                    ' successor the second; the start side passed the predecessor first. Point 1
                    ' again uses both widths.
                    If Verschiebungsschnitt(einsatzm, BS1bld(v).typ, BS1bld(v).kurs, BS1bld(v).aussen, BS1bld(v).ptr, S1w, BS1bld(k2ptr).typ, BS1bld(k2ptr).kurs, BS1bld(k2ptr).aussen, BS1bld(k2ptr).ptr, S2w, _
                        0, x1, y1, k1, para) = 1 Then
                        BS1averb(iptr).x(1) = ALLG_Runden(x1(1), 3)
                        BS1averb(iptr).y(1) = ALLG_Runden(y1(1), 3)
                    End If

                    ' This element's width is zeroed; the result goes to point 3 here, where the
                    ' start side stored it in point 4.
                    S1w = 0
                    'Anbindungspunkt bestimmen
                    einsatzm = " "
                    If Verschiebungsschnitt(einsatzm, BS1bld(v).typ, BS1bld(v).kurs, BS1bld(v).aussen, BS1bld(v).ptr, S1w, BS1bld(k2ptr).typ, BS1bld(k2ptr).kurs, BS1bld(k2ptr).aussen, BS1bld(k2ptr).ptr, S2w, _
                        0, x1, y1, k1, para) = 1 Then
                        BS1averb(iptr).x(3) = ALLG_Runden(x1(1), 3)
                        BS1averb(iptr).y(3) = ALLG_Runden(y1(1), 3)
                    End If

                    ' The last part's width is restored and the successor's width zeroed; the
                    ' result is stored in point 4.
                    S1w = BSblaustlg(S1zgef(k1ptr)).breite
                    S2w = 0
                    'Anbindungspunkt bestimmen
                    einsatzm = " "
                    If Verschiebungsschnitt(einsatzm, BS1bld(v).typ, BS1bld(v).kurs, BS1bld(v).aussen, BS1bld(v).ptr, S1w, BS1bld(k2ptr).typ, BS1bld(k2ptr).kurs, BS1bld(k2ptr).aussen, BS1bld(k2ptr).ptr, S2w, _
                        0, x1, y1, k1, para) = 1 Then
                        BS1averb(iptr).x(4) = ALLG_Runden(x1(1), 3)
                        BS1averb(iptr).y(4) = ALLG_Runden(y1(1), 3)
                    End If

                Else
                    'Verbindung zu einem schweissendem Pf
                    iptr = SuchinType_BSzverb(BS1zverb, BS1z.zverb)
                    If iptr = 0 Then
                        'neue Verbindung aufnehmen
                        BS1z.zverb += 1
                        ReDim Preserve BS1zverb(BS1z.zverb)
                        Utility.Initialize(BS1zverb)
                        iptr = BS1z.zverb
                    Else
                        TypeInit(iptr, BS1zverb)
                    End If
                    ' End-side BS1zverb copy, built from vbptr(2) the same way as on the start
                    ' side.
                    BS1zverb(iptr) = BS1zverb(BS1bld(v).vbptr(2)).Clone()
                    BSwvB(BSstpz(1).iAnzWvB).iVbArt = 3
                    BSwvB(BSstpz(1).iAnzWvB).iVbPtr = iptr

                    ' The last part of this element is stored plus 2000 in iTeil(1).
                    BSwvB(BSstpz(1).iAnzWvB).iTeil(1) = S1zgef(k1ptr) + 2000
                    'Wechselteil für S1
                    k2ptr = Math.Abs(BS1zverb(BS1bld(v).vbptr(2)).snr)
                    ' Same snr decoding as on the start side: absolute value, then the 1000 offset
                    ' removed.
                    If k2ptr > 1000 Then k2ptr = k2ptr - 1000
                    If (Asc_C(BS1prs(k2ptr).jz) And 2) > 0 Then
                        ReDim S2zgef(1)
                        Call STDK_Wechselteile(k2ptr, k2, S2zgef, BSstpz(1).iAnzTpf, BSteiltpf)
                        ' Part choice by course is the same as on the start side: first part for
                        ' "1"/"7", last part for "3"/"5".
                        Select Case BS1bld(v).kurs
                            Case "1", "7"
                                BSwvB(BSstpz(1).iAnzWvB).iTeil(2) = S2zgef(1) + 3000
                            Case "3", "5"
                                BSwvB(BSstpz(1).iAnzWvB).iTeil(2) = S2zgef(k2) + 3000
                        End Select
                    Else
                        BSwvB(BSstpz(1).iAnzWvB).iTeil(2) = k2ptr
                    End If

                    ' Compared with the start side, this element's coordinate uses the last part
                    ' and the same sign per course, but the partner half-width is applied with the
                    ' opposite sign, so the point lies on the other side of the partner part's
                    ' koord edge.
                    Select Case BS1bld(v).kurs
                        Case "1"
                            'Verbindungspunkte bestimmen
                            BS1zverb(iptr).x(1) = BSblaustlg(S1zgef(k1ptr)).aussen.ax + BSblaustlg(S1zgef(k1ptr)).breite
                            ' As on the start side, partner kz bits 8 or 16 stop the partner
                            ' coordinate from being recomputed.
                            If (Asc_C(BS1prs(k2ptr).kz) And 3 * 8) <> 0 Then Exit Select

                            If BSwvB(BSstpz(1).iAnzWvB).iTeil(2) > 3000 Then
                                BS1zverb(iptr).y(1) = BSpfaustlg(BSwvB(BSstpz(1).iAnzWvB).iTeil(2) - 3000).koord.ay - BSpfaustlg(BSwvB(BSstpz(1).iAnzWvB).iTeil(2) - 3000).breite / 2
                            Else
                                BS1zverb(iptr).y(1) = BS1prs(BSwvB(BSstpz(1).iAnzWvB).iTeil(2)).koord.ay - BS1prs(BSwvB(BSstpz(1).iAnzWvB).iTeil(2)).breite / 2
                            End If
                            BS1zverb(iptr).y(2) = BS1zverb(iptr).y(1)
                        Case "3"
                            'Verbindungspunkte bestimmen
                            BS1zverb(iptr).y(1) = BSblaustlg(S1zgef(k1ptr)).aussen.ay - BSblaustlg(S1zgef(k1ptr)).breite
                            If (Asc_C(BS1prs(k2ptr).kz) And 3 * 8) <> 0 Then Exit Select

                            If BSwvB(BSstpz(1).iAnzWvB).iTeil(2) > 3000 Then
                                BS1zverb(iptr).x(1) = BSpfaustlg(BSwvB(BSstpz(1).iAnzWvB).iTeil(2) - 3000).koord.ax - BSpfaustlg(BSwvB(BSstpz(1).iAnzWvB).iTeil(2) - 3000).breite / 2
                            Else
                                BS1zverb(iptr).x(1) = BS1prs(BSwvB(BSstpz(1).iAnzWvB).iTeil(2)).koord.ax - BS1prs(BSwvB(BSstpz(1).iAnzWvB).iTeil(2)).breite / 2
                            End If
                            BS1zverb(iptr).x(2) = BS1zverb(iptr).x(1)
                        Case "5"
                            'Verbindungspunkte bestimmen
                            BS1zverb(iptr).x(1) = BSblaustlg(S1zgef(k1ptr)).aussen.ax - BSblaustlg(S1zgef(k1ptr)).breite
                            If (Asc_C(BS1prs(k2ptr).kz) And 3 * 8) <> 0 Then Exit Select

                            If BSwvB(BSstpz(1).iAnzWvB).iTeil(2) > 3000 Then
                                BS1zverb(iptr).y(1) = BSpfaustlg(BSwvB(BSstpz(1).iAnzWvB).iTeil(2) - 3000).koord.ay + BSpfaustlg(BSwvB(BSstpz(1).iAnzWvB).iTeil(2) - 3000).breite / 2
                            Else
                                BS1zverb(iptr).y(1) = BS1prs(BSwvB(BSstpz(1).iAnzWvB).iTeil(2)).koord.ay + BS1prs(BSwvB(BSstpz(1).iAnzWvB).iTeil(2)).breite / 2
                            End If
                            BS1zverb(iptr).y(2) = BS1zverb(iptr).y(1)
                        Case "7"
                            'Verbindungspunkte bestimmen
                            BS1zverb(iptr).y(1) = BSblaustlg(S1zgef(k1ptr)).aussen.ay + BSblaustlg(S1zgef(k1ptr)).breite
                            If (Asc_C(BS1prs(k2ptr).kz) And 3 * 8) <> 0 Then Exit Select

                            If BSwvB(BSstpz(1).iAnzWvB).iTeil(2) > 3000 Then
                                BS1zverb(iptr).x(1) = BSpfaustlg(BSwvB(BSstpz(1).iAnzWvB).iTeil(2) - 3000).koord.ax + BSpfaustlg(BSwvB(BSstpz(1).iAnzWvB).iTeil(2) - 3000).breite / 2
                            Else
                                BS1zverb(iptr).x(1) = BS1prs(BSwvB(BSstpz(1).iAnzWvB).iTeil(2)).koord.ax + BS1prs(BSwvB(BSstpz(1).iAnzWvB).iTeil(2)).breite / 2
                            End If
                            BS1zverb(iptr).x(2) = BS1zverb(iptr).x(1)
                    End Select

                End If
            Else
                ' Elements without parts get an entry only if kz has both bit values 2 and 4 set,
                ' typ is "l", and the cloned zverb has iNr 0. Because And and AndAlso share
                ' precedence and run left to right, BS1zverb is read only after the first two
                ' tests pass.
                If (Asc_C(BS1bld(v).kz) And 6) = 6 And BS1bld(v).typ = "l" AndAlso BS1zverb(BS1bld(v).vbptr(1)).iNr = 0 Then
                    '^Wechselverbindung zwischen Linie und Bauteil
                    BSstpz(1).iAnzWvB += 1
                    ReDim Preserve BSwvB(BSstpz(1).iAnzWvB)
                    Utility.Initialize(BSwvB)
                    ' Only a BS1zverb copy is made in this branch; no BS1averb case exists for "l"
                    ' elements.
                    BSwvB(BSstpz(1).iAnzWvB).iUrVbPtr = BS1bld(v).vbptr(1)
                    'Verbindung zu einem schweissendem Pf
                    iptr = SuchinType_BSzverb(BS1zverb, BS1z.zverb)
                    If iptr = 0 Then
                        'neue Verbindung aufnehmen
                        BS1z.zverb += 1
                        ReDim Preserve BS1zverb(BS1z.zverb)
                        Utility.Initialize(BS1zverb)
                        iptr = BS1z.zverb
                    Else
                        TypeInit(iptr, BS1zverb)
                    End If
                    BS1zverb(iptr) = BS1zverb(BS1bld(v).vbptr(1)).Clone()
                    BSwvB(BSstpz(1).iAnzWvB).iVbArt = 3
                    BSwvB(BSstpz(1).iAnzWvB).iVbPtr = iptr

                    ' iTeil(1) holds the raw BS1bld index v without offset, since the element is
                    ' not split into parts.
                    BSwvB(BSstpz(1).iAnzWvB).iTeil(1) = v
                    'Wechselteil für PF1
                    k2ptr = Math.Abs(BS1zverb(BS1bld(v).vbptr(1)).snr)
                    If k2ptr > 1000 Then k2ptr = k2ptr - 1000
                    If (Asc_C(BS1prs(k2ptr).jz) And 2) > 0 Then
                        ReDim S2zgef(1)
                        Call STDK_Wechselteile(k2ptr, k2, S2zgef, BSstpz(1).iAnzTpf, BSteiltpf)
                        Select Case BS1bld(v).kurs
                            Case "1", "7"
                                BSwvB(BSstpz(1).iAnzWvB).iTeil(2) = S2zgef(1) + 3000
                            Case "3", "5"
                                BSwvB(BSstpz(1).iAnzWvB).iTeil(2) = S2zgef(k2) + 3000
                        End Select
                    Else
                        BSwvB(BSstpz(1).iAnzWvB).iTeil(2) = k2ptr
                    End If

                    ' Same course rules as the split case, but this element's coordinate comes
                    ' from BS1bld(v).aussen and breite instead of from one of its parts.
                    Select Case BS1bld(v).kurs
                        Case "1"
                            'Verbindungspunkte bestimmen
                            BS1zverb(iptr).x(1) = BS1bld(v).aussen.ax + BS1bld(v).breite
                            ' Partner kz bits 8 or 16 again leave the partner coordinate as
                            ' cloned.
                            If (Asc_C(BS1prs(k2ptr).kz) And 3 * 8) <> 0 Then Exit Select

                            If BSwvB(BSstpz(1).iAnzWvB).iTeil(2) > 3000 Then
                                BS1zverb(iptr).y(1) = BSpfaustlg(BSwvB(BSstpz(1).iAnzWvB).iTeil(2) - 3000).koord.ay + BSpfaustlg(BSwvB(BSstpz(1).iAnzWvB).iTeil(2) - 3000).breite / 2
                            Else
                                BS1zverb(iptr).y(1) = BS1prs(BSwvB(BSstpz(1).iAnzWvB).iTeil(2)).koord.ay + BS1prs(BSwvB(BSstpz(1).iAnzWvB).iTeil(2)).breite / 2
                            End If
                            BS1zverb(iptr).y(2) = BS1zverb(iptr).y(1)
                        Case "3"
                            'Verbindungspunkte bestimmen
                            BS1zverb(iptr).y(1) = BS1bld(v).aussen.ay - BS1bld(v).breite
                            If (Asc_C(BS1prs(k2ptr).kz) And 3 * 8) <> 0 Then Exit Select

                            If BSwvB(BSstpz(1).iAnzWvB).iTeil(2) > 3000 Then
                                BS1zverb(iptr).x(1) = BSpfaustlg(BSwvB(BSstpz(1).iAnzWvB).iTeil(2) - 3000).koord.ax + BSpfaustlg(BSwvB(BSstpz(1).iAnzWvB).iTeil(2) - 3000).breite / 2
                            Else
                                BS1zverb(iptr).x(1) = BS1prs(BSwvB(BSstpz(1).iAnzWvB).iTeil(2)).koord.ax + BS1prs(BSwvB(BSstpz(1).iAnzWvB).iTeil(2)).breite / 2
                            End If
                            BS1zverb(iptr).x(2) = BS1zverb(iptr).x(1)
                        Case "5"
                            'Verbindungspunkte bestimmen
                            BS1zverb(iptr).x(1) = BS1bld(v).aussen.ax - BS1bld(v).breite
                            If (Asc_C(BS1prs(k2ptr).kz) And 3 * 8) <> 0 Then Exit Select

                            If BSwvB(BSstpz(1).iAnzWvB).iTeil(2) > 3000 Then
                                BS1zverb(iptr).y(1) = BSpfaustlg(BSwvB(BSstpz(1).iAnzWvB).iTeil(2) - 3000).koord.ay - BSpfaustlg(BSwvB(BSstpz(1).iAnzWvB).iTeil(2) - 3000).breite / 2
                            Else
                                BS1zverb(iptr).y(1) = BS1prs(BSwvB(BSstpz(1).iAnzWvB).iTeil(2)).koord.ay - BS1prs(BSwvB(BSstpz(1).iAnzWvB).iTeil(2)).breite / 2
                            End If
                            BS1zverb(iptr).y(2) = BS1zverb(iptr).y(1)
                        Case "7"
                            'Verbindungspunkte bestimmen
                            BS1zverb(iptr).y(1) = BS1bld(v).aussen.ay + BS1bld(v).breite
                            If (Asc_C(BS1prs(k2ptr).kz) And 3 * 8) <> 0 Then Exit Select

                            If BSwvB(BSstpz(1).iAnzWvB).iTeil(2) > 3000 Then
                                BS1zverb(iptr).x(1) = BSpfaustlg(BSwvB(BSstpz(1).iAnzWvB).iTeil(2) - 3000).koord.ax - BSpfaustlg(BSwvB(BSstpz(1).iAnzWvB).iTeil(2) - 3000).breite / 2
                            Else
                                BS1zverb(iptr).x(1) = BS1prs(BSwvB(BSstpz(1).iAnzWvB).iTeil(2)).koord.ax - BS1prs(BSwvB(BSstpz(1).iAnzWvB).iTeil(2)).breite / 2
                            End If
                            BS1zverb(iptr).x(2) = BS1zverb(iptr).x(1)
                    End Select
                End If
                ' End-side counterpart for "l" elements: kz must have both bit values 8 and 16
                ' (the value 24), and the BS1zverb entry at vbptr(2) must have iNr 0.
                If (Asc_C(BS1bld(v).kz) And 6 * 4) = 6 * 4 And BS1bld(v).typ = "l" AndAlso BS1zverb(BS1bld(v).vbptr(2)).iNr = 0 Then
                    '^Wechselverbindung zwischen Linie und Bauteil
                    BSstpz(1).iAnzWvB += 1
                    ReDim Preserve BSwvB(BSstpz(1).iAnzWvB)
                    Utility.Initialize(BSwvB)
                    BSwvB(BSstpz(1).iAnzWvB).iUrVbPtr = BS1bld(v).vbptr(2)
                    'Verbindung zu einem schweissendem Pf
                    iptr = SuchinType_BSzverb(BS1zverb, BS1z.zverb)
                    If iptr = 0 Then
                        'neue Verbindung aufnehmen
                        BS1z.zverb += 1
                        ReDim Preserve BS1zverb(BS1z.zverb)
                        Utility.Initialize(BS1zverb)
                        iptr = BS1z.zverb
                    Else
                        TypeInit(iptr, BS1zverb)
                    End If
                    BS1zverb(iptr) = BS1zverb(BS1bld(v).vbptr(2)).Clone()
                    BSwvB(BSstpz(1).iAnzWvB).iVbArt = 3
                    BSwvB(BSstpz(1).iAnzWvB).iVbPtr = iptr

                    ' As on the start side, the element itself, not a part, is recorded in
                    ' iTeil(1).
                    BSwvB(BSstpz(1).iAnzWvB).iTeil(1) = v
                    'Wechselteil für PF2
                    k2ptr = Math.Abs(BS1zverb(BS1bld(v).vbptr(2)).snr)
                    If k2ptr > 1000 Then k2ptr = k2ptr - 1000
                    If (Asc_C(BS1prs(k2ptr).jz) And 2) > 0 Then
                        ReDim S2zgef(1)
                        Call STDK_Wechselteile(k2ptr, k2, S2zgef, BSstpz(1).iAnzTpf, BSteiltpf)
                        Select Case BS1bld(v).kurs
                            Case "1", "7"
                                BSwvB(BSstpz(1).iAnzWvB).iTeil(2) = S2zgef(1) + 3000
                            Case "3", "5"
                                BSwvB(BSstpz(1).iAnzWvB).iTeil(2) = S2zgef(k2) + 3000
                        End Select
                    Else
                        BSwvB(BSstpz(1).iAnzWvB).iTeil(2) = k2ptr
                    End If

                    ' Partner half-widths use the opposite signs from the start side, matching the
                    ' end-side rule of the split case.
                    Select Case BS1bld(v).kurs
                        Case "1"
                            'Verbindungspunkte bestimmen
                            BS1zverb(iptr).x(1) = BS1bld(v).aussen.ax + BS1bld(v).breite
                            If (Asc_C(BS1prs(k2ptr).kz) And 3 * 8) <> 0 Then Exit Select

                            If BSwvB(BSstpz(1).iAnzWvB).iTeil(2) > 3000 Then
                                BS1zverb(iptr).y(1) = BSpfaustlg(BSwvB(BSstpz(1).iAnzWvB).iTeil(2) - 3000).koord.ay - BSpfaustlg(BSwvB(BSstpz(1).iAnzWvB).iTeil(2) - 3000).breite / 2
                            Else
                                BS1zverb(iptr).y(1) = BS1prs(BSwvB(BSstpz(1).iAnzWvB).iTeil(2)).koord.ay - BS1prs(BSwvB(BSstpz(1).iAnzWvB).iTeil(2)).breite / 2
                            End If
                            BS1zverb(iptr).y(2) = BS1zverb(iptr).y(1)
                        Case "3"
                            'Verbindungspunkte bestimmen
                            BS1zverb(iptr).y(1) = BS1bld(v).aussen.ay - BS1bld(v).breite
                            If (Asc_C(BS1prs(k2ptr).kz) And 3 * 8) <> 0 Then Exit Select

                            If BSwvB(BSstpz(1).iAnzWvB).iTeil(2) > 3000 Then
                                BS1zverb(iptr).x(1) = BSpfaustlg(BSwvB(BSstpz(1).iAnzWvB).iTeil(2) - 3000).koord.ax - BSpfaustlg(BSwvB(BSstpz(1).iAnzWvB).iTeil(2) - 3000).breite / 2
                            Else
                                BS1zverb(iptr).x(1) = BS1prs(BSwvB(BSstpz(1).iAnzWvB).iTeil(2)).koord.ax - BS1prs(BSwvB(BSstpz(1).iAnzWvB).iTeil(2)).breite / 2
                            End If
                            BS1zverb(iptr).x(2) = BS1zverb(iptr).x(1)
                        Case "5"
                            'Verbindungspunkte bestimmen
                            BS1zverb(iptr).x(1) = BS1bld(v).aussen.ax - BS1bld(v).breite
                            If (Asc_C(BS1prs(k2ptr).kz) And 3 * 8) <> 0 Then Exit Select

                            If BSwvB(BSstpz(1).iAnzWvB).iTeil(2) > 3000 Then
                                BS1zverb(iptr).y(1) = BSpfaustlg(BSwvB(BSstpz(1).iAnzWvB).iTeil(2) - 3000).koord.ay + BSpfaustlg(BSwvB(BSstpz(1).iAnzWvB).iTeil(2) - 3000).breite / 2
                            Else
                                BS1zverb(iptr).y(1) = BS1prs(BSwvB(BSstpz(1).iAnzWvB).iTeil(2)).koord.ay + BS1prs(BSwvB(BSstpz(1).iAnzWvB).iTeil(2)).breite / 2
                            End If
                            BS1zverb(iptr).y(2) = BS1zverb(iptr).y(1)
                        Case "7"
                            'Verbindungspunkte bestimmen
                            BS1zverb(iptr).y(1) = BS1bld(v).aussen.ay + BS1bld(v).breite
                            If (Asc_C(BS1prs(k2ptr).kz) And 3 * 8) <> 0 Then Exit Select

                            If BSwvB(BSstpz(1).iAnzWvB).iTeil(2) > 3000 Then
                                BS1zverb(iptr).x(1) = BSpfaustlg(BSwvB(BSstpz(1).iAnzWvB).iTeil(2) - 3000).koord.ax + BSpfaustlg(BSwvB(BSstpz(1).iAnzWvB).iTeil(2) - 3000).breite / 2
                            Else
                                BS1zverb(iptr).x(1) = BS1prs(BSwvB(BSstpz(1).iAnzWvB).iTeil(2)).koord.ax + BS1prs(BSwvB(BSstpz(1).iAnzWvB).iTeil(2)).breite / 2
                            End If
                            BS1zverb(iptr).x(2) = BS1zverb(iptr).x(1)
                    End Select
                End If
            End If

        Next v

        ' Second list: copies made earlier for BS1prs connections are flagged kz "F" in BS1iverb,
        ' with the pointer checked against both zero and the array bound.
        For v = 1 To BSstpz(1).iAnzWvP
            If BSwvP(v).iVbPtr > 0 And BSwvP(v).iVbPtr <= UBound(BS1iverb) Then BS1iverb(BSwvP(v).iVbPtr).kz = "F"
        Next v
        ' BSwvP is emptied the same way as BSwvB, so its count always equals its last index while
        ' appending.
        BSstpz(1).iAnzWvP = 0
        ReDim BSwvP(1)
        Utility.Initialize(BSwvP)

        ' Side masks for the hz test: 3 checks bit values 1 and 2 for side 1, and 3 * 4 = 12
        ' checks bit values 4 and 8 for side 2.
        k1seite(1) = 3
        k1seite(2) = 3 * 4
        For v = 1 To BS1z.PRS
            ' Profiles whose kz value has bit 1 set are skipped completely.
            If (Asc_C(BS1prs(v).kz) And 1) <> 1 Then
                ' Split profiles (jz bit 2) take their geometry from BSpfaustlg parts; all others
                ' take it from BS1prs itself in the branch further down.
                If (Asc_C(BS1prs(v).jz) And 2) > 0 Then
                    ReDim S1zgef(1)
                    ' S1zgef is cleared first, since it still holds BSblaustlg indices from the
                    ' first pass; afterwards it holds BSpfaustlg indices and k1ptr the last index.
                    Call STDK_Wechselteile(v, k1ptr, S1zgef, BSstpz(1).iAnzTpf, BSteiltpf)

                    For i = 1 To 2
                        ' A side is skipped if any bit of its mask is set in hz. For example, hz
                        ' with bit value 2 skips side 1 only.
                        If (Asc_C(BS1prs(v).hz) And k1seite(i)) <> 0 Then Continue For

                        ' Side 1 uses the first part and side 2 the last part, so k2seite picks
                        ' the part touching that connection.
                        If i = 1 Then k2seite = 1 Else k2seite = k1ptr
                        ' Both flags are reset on each side so a decision from the other side
                        ' cannot carry over.
                        stpzF = False
                        stpzH = False
                        ' tnr(1) above 1000 marks a partner profile; any other value marks a
                        ' BS1bld partner. With a corner entry of sTyp "7", a profile partner
                        ' always skips the side (stpzF).
                        If BS1iverb(BS1prs(v).vbptr(i)).tnr(1) > 1000 Then
                            If BS1iverb(BS1prs(v).vbptr(i)).ptr > 0 Then
                                If SSKeckvb(BS1iverb(BS1prs(v).vbptr(i)).ptr).sTyp = "7" Then
                                    stpzF = True
                                End If
                            End If
                        Else
                            ' For a BS1bld partner with a corner entry of sTyp "7",
                            ' STDK_Eckverb_Get returning "WS" skips the side; any other value
                            ' still creates the copy but skips the partner adjustment (stpzH).
                            If BS1iverb(BS1prs(v).vbptr(i)).ptr > 0 Then
                                If SSKeckvb(BS1iverb(BS1prs(v).vbptr(i)).ptr).sTyp = "7" Then
                                    If STDK_Eckverb_Get(BS1iverb(BS1prs(v).vbptr(i)).ptr, 1) = "WS" Then
                                        stpzF = True
                                    Else
                                        stpzH = True
                                    End If
                                End If
                            End If
                        End If

                        ' Skipping here comes before any append, so a skipped side leaves neither
                        ' a BSwvP entry nor a BS1iverb copy.
                        If stpzF Then Continue For

                        ' Appends the entry for this side; the following find-or-append on
                        ' BS1iverb mirrors the BS1averb handling in the first pass.
                        BSstpz(1).iAnzWvP += 1
                        ReDim Preserve BSwvP(BSstpz(1).iAnzWvP)
                        Utility.Initialize(BSwvP)
                        BSwvP(BSstpz(1).iAnzWvP).iUrVbPtr = BS1prs(v).vbptr(i)

                        iptr = SuchinType_BSiverb(BS1iverb, BS1z.iverb)
                        If iptr = 0 Then
                            'neue Verbindung aufnehmen
                            BS1z.iverb += 1
                            ReDim Preserve BS1iverb(BS1z.iverb)
                            Utility.Initialize(BS1iverb)
                            iptr = BS1z.iverb
                        Else
                            TypeInit(iptr, BS1iverb)
                        End If
                        ' The copy starts from the original connection at vbptr(i); only the x or
                        ' y pair chosen below and, for some partners, the cross coordinate are
                        ' replaced.
                        BS1iverb(iptr) = BS1iverb(BS1prs(v).vbptr(i)).Clone()
                        BSwvP(BSstpz(1).iAnzWvP).iVbPtr = iptr
                        ' iIdx stores the part plus 3000, iAnr the partner number exactly as found
                        ' in tnr(1) (still with any 1000 offset), and iLage the side 1 or 2.
                        BSwvP(BSstpz(1).iAnzWvP).iIdx = 3000 + S1zgef(k2seite)
                        BSwvP(BSstpz(1).iAnzWvP).iAnr = BS1iverb(BS1prs(v).vbptr(i)).tnr(1)
                        BSwvP(BSstpz(1).iAnzWvP).iLage = i

                        'Verbindungspunkt auf der Profilachse eintragen
                        If (Asc_C(BS1prs(v).kz) And 3 * 8) > 0 Then
                            ' Comparison values k1grd and k1gef are only computed when kz has bit
                            ' 8 or 16. They are read only in the branches that test those same
                            ' bits, so they are always set before use there.
                            STPK_Wechselgebilde_Vergleichswerte(v, k1grd, k1gef)
                        End If

                        ' kode 1 or 5 sets the x pair and leaves y as cloned; any other kode sets
                        ' the y pair. So the connection spans the part's breite along one axis
                        ' only.
                        If prstab(v).kode = 1 Or prstab(v).kode = 5 Then
                            ' With kz bit 8, a part that passes TeilZutreffend spans from its own
                            ' koord.ax to ax + breite.
                            If (Asc_C(BS1prs(v).kz) And 8 * 1) > 0 Then
                                If STPK_Wechselgebilde_TeilZutreffend(S1zgef(k2seite), k1grd, k1gef) Then
                                    BS1iverb(iptr).x(1) = BSpfaustlg(S1zgef(k2seite)).koord.ax
                                    BS1iverb(iptr).x(2) = BSpfaustlg(S1zgef(k2seite)).koord.ax + BSpfaustlg(S1zgef(k2seite)).breite
                                Else
                                    ' Otherwise the span is aligned to the far edge of k1gef(1)
                                    ' and keeps this part's width. For example, k1gef(1) ax = 100
                                    ' and breite = 20 give x(2) = 120, and a part breite of 15
                                    ' gives x(1) = 105.
                                    BS1iverb(iptr).x(2) = BSpfaustlg(k1gef(1)).koord.ax + BSpfaustlg(k1gef(1)).breite
                                    BS1iverb(iptr).x(1) = BS1iverb(iptr).x(2) - BSpfaustlg(S1zgef(k2seite)).breite
                                End If
                            ElseIf (Asc_C(BS1prs(v).kz) And 2 * 8) > 0 Then
                                If STPK_Wechselgebilde_TeilZutreffend(S1zgef(k2seite), k1grd, k1gef) Then
                                    ' With kz bit 16 the span lies on the other side of koord.ax;
                                    ' the fallback aligns x(1) to k1gef(1)'s lower edge and adds
                                    ' this part's breite for x(2).
                                    BS1iverb(iptr).x(1) = BSpfaustlg(S1zgef(k2seite)).koord.ax - BSpfaustlg(S1zgef(k2seite)).breite
                                    BS1iverb(iptr).x(2) = BSpfaustlg(S1zgef(k2seite)).koord.ax
                                Else
                                    BS1iverb(iptr).x(1) = BSpfaustlg(k1gef(1)).koord.ax - BSpfaustlg(k1gef(1)).breite
                                    BS1iverb(iptr).x(2) = BS1iverb(iptr).x(1) + BSpfaustlg(S1zgef(k2seite)).breite
                                End If
                            Else
                                ' With neither bit the span is centred on koord.ax. For example,
                                ' ax = 50 and breite = 10 give 45 and 55.
                                BS1iverb(iptr).x(1) = BSpfaustlg(S1zgef(k2seite)).koord.ax - BSpfaustlg(S1zgef(k2seite)).breite / 2
                                BS1iverb(iptr).x(2) = BSpfaustlg(S1zgef(k2seite)).koord.ax + BSpfaustlg(S1zgef(k2seite)).breite / 2
                            End If
                        Else
                            ' For other kode values the y pair follows the same three cases, with
                            ' signs set so y(1) lies on the upper side and y(2) on the lower side.
                            If (Asc_C(BS1prs(v).kz) And 8 * 1) > 0 Then
                                If STPK_Wechselgebilde_TeilZutreffend(S1zgef(k2seite), k1grd, k1gef) Then
                                    BS1iverb(iptr).y(1) = BSpfaustlg(S1zgef(k2seite)).koord.ay
                                    BS1iverb(iptr).y(2) = BSpfaustlg(S1zgef(k2seite)).koord.ay - BSpfaustlg(S1zgef(k2seite)).breite
                                Else
                                    BS1iverb(iptr).y(2) = BSpfaustlg(k1gef(1)).koord.ay - BSpfaustlg(k1gef(1)).breite
                                    BS1iverb(iptr).y(1) = BS1iverb(iptr).y(2) + BSpfaustlg(S1zgef(k2seite)).breite
                                End If
                            ElseIf (Asc_C(BS1prs(v).kz) And 2 * 8) > 0 Then
                                If STPK_Wechselgebilde_TeilZutreffend(S1zgef(k2seite), k1grd, k1gef) Then
                                    BS1iverb(iptr).y(1) = BSpfaustlg(S1zgef(k2seite)).koord.ay + BSpfaustlg(S1zgef(k2seite)).breite
                                    BS1iverb(iptr).y(2) = BSpfaustlg(S1zgef(k2seite)).koord.ay
                                Else
                                    BS1iverb(iptr).y(1) = BSpfaustlg(k1gef(1)).koord.ay + BSpfaustlg(k1gef(1)).breite
                                    BS1iverb(iptr).y(2) = BS1iverb(iptr).y(1) - BSpfaustlg(S1zgef(k2seite)).breite
                                End If
                            Else
                                BS1iverb(iptr).y(1) = BSpfaustlg(S1zgef(k2seite)).koord.ay + BSpfaustlg(S1zgef(k2seite)).breite / 2
                                BS1iverb(iptr).y(2) = BSpfaustlg(S1zgef(k2seite)).koord.ay - BSpfaustlg(S1zgef(k2seite)).breite / 2
                            End If
                        End If

                        ' stpzH sides keep the axis points just computed and skip the partner
                        ' adjustment.
                        If stpzH Then Continue For

                        ' With a profile partner, the point is moved onto the partner part's
                        ' centreline, but only if the partner is split into parts.
                        If BS1iverb(BS1prs(v).vbptr(i)).tnr(1) > 1000 Then
                            'Verbindung zu einem Profil
                            k2ptr = BS1iverb(BS1prs(v).vbptr(i)).tnr(1) - 1000
                            If (Asc_C(BS1prs(k2ptr).jz) And 2) > 0 Then
                                ReDim S2zgef(1)
                                Call STDK_Wechselteile(k2ptr, k2, S2zgef, BSstpz(1).iAnzTpf, BSteiltpf)
                                ' Searches the partner's parts in order. The first part whose
                                ' koord segment contains (x(1), y(1)), as PunktinStrecke reports,
                                ' sets the cross coordinate, and Exit For stops after it. If no
                                ' part matches, the point stays unchanged.
                                For ni = 1 To k2
                                    If PunktinStrecke(BSpfaustlg(S2zgef(ni)).koord.ax, BSpfaustlg(S2zgef(ni)).koord.ay, BSpfaustlg(S2zgef(ni)).koord.ex, BSpfaustlg(S2zgef(ni)).koord.ey, BS1iverb(iptr).x(1), BS1iverb(iptr).y(1), False, 0, False) Then
                                        ' The kode of this profile (v), not the partner's, decides
                                        ' the axis: kode 1 or 5 moves y to koord.ay plus half the
                                        ' part's breite, and other kodes move x the same way.
                                        If prstab(v).kode = 1 Or prstab(v).kode = 5 Then
                                            BS1iverb(iptr).y(1) = BSpfaustlg(S2zgef(ni)).koord.ay + BSpfaustlg(S2zgef(ni)).breite / 2
                                            BS1iverb(iptr).y(2) = BS1iverb(iptr).y(1)
                                        Else
                                            BS1iverb(iptr).x(1) = BSpfaustlg(S2zgef(ni)).koord.ax + BSpfaustlg(S2zgef(ni)).breite / 2
                                            BS1iverb(iptr).x(2) = BS1iverb(iptr).x(1)
                                        End If
                                        Exit For
                                    End If
                                Next
                            End If
                        Else
                            'Verbindung zu einem Bleirohr
                            k2ptr = BS1iverb(BS1prs(v).vbptr(i)).tnr(1)
                            ' With a BS1bld partner, only a split partner (jz bit 1) is handled,
                            ' and its parts from BSteiltbl are searched.
                            If (Asc_C(BS1bld(k2ptr).jz) And 1) > 0 Then
                                ReDim S2zgef(1)
                                Call STDK_Wechselteile(k2ptr, k2, S2zgef, BSstpz(1).iAnzTbl, BSteiltbl)

                                For ni = 1 To k2
                                    ' The containment test here uses the part's innen segment,
                                    ' while the new coordinate is taken from aussen.
                                    If PunktinStrecke(BSblaustlg(S2zgef(ni)).innen.ax, BSblaustlg(S2zgef(ni)).innen.ay, BSblaustlg(S2zgef(ni)).innen.ex, BSblaustlg(S2zgef(ni)).innen.ey, BS1iverb(iptr).x(1), BS1iverb(iptr).y(1), False, 0, False) Then
                                        If prstab(v).kode = 1 Or prstab(v).kode = 5 Then
                                            ' Side 1 moves the coordinate to aussen plus breite
                                            ' and side 2 to aussen minus breite, and both points
                                            ' get the same value.
                                            If i = 1 Then
                                                BS1iverb(iptr).y(1) = BSblaustlg(S2zgef(ni)).aussen.ay + BSblaustlg(S2zgef(ni)).breite
                                            Else
                                                BS1iverb(iptr).y(1) = BSblaustlg(S2zgef(ni)).aussen.ay - BSblaustlg(S2zgef(ni)).breite
                                            End If
                                            BS1iverb(iptr).y(2) = BS1iverb(iptr).y(1)
                                        Else
                                            If i = 1 Then
                                                BS1iverb(iptr).x(1) = BSblaustlg(S2zgef(ni)).aussen.ax + BSblaustlg(S2zgef(ni)).breite
                                            Else
                                                BS1iverb(iptr).x(1) = BSblaustlg(S2zgef(ni)).aussen.ax - BSblaustlg(S2zgef(ni)).breite
                                            End If
                                            BS1iverb(iptr).x(2) = BS1iverb(iptr).x(1)
                                        End If
                                        Exit For
                                    End If
                                Next
                            End If
                        End If

                    Next i
                Else
                    ' ASD Version

                    For i = 1 To 2
                        ' Unsplit profiles follow the same side, skip and append rules as the
                        ' split case above. Only the source of the coordinates differs.
                        If (Asc_C(BS1prs(v).hz) And k1seite(i)) <> 0 Then Continue For

                        stpzF = False
                        stpzH = False
                        ' Same stpzF and stpzH decision as in the split case, based on tnr(1) and
                        ' the corner entry's sTyp.
                        If BS1iverb(BS1prs(v).vbptr(i)).tnr(1) > 1000 Then
                            If BS1iverb(BS1prs(v).vbptr(i)).ptr > 0 Then
                                If SSKeckvb(BS1iverb(BS1prs(v).vbptr(i)).ptr).sTyp = "7" Then
                                    stpzF = True
                                End If
                            End If
                        Else
                            If BS1iverb(BS1prs(v).vbptr(i)).ptr > 0 Then
                                If SSKeckvb(BS1iverb(BS1prs(v).vbptr(i)).ptr).sTyp = "7" Then
                                    If STDK_Eckverb_Get(BS1iverb(BS1prs(v).vbptr(i)).ptr, 1) = "WS" Then
                                        stpzF = True
                                    Else
                                        stpzH = True
                                    End If
                                End If
                            End If
                        End If

                        ' A skipped side adds nothing to BSwvP or BS1iverb here either.
                        If stpzF Then Continue For

                        BSstpz(1).iAnzWvP += 1
                        ReDim Preserve BSwvP(BSstpz(1).iAnzWvP)
                        Utility.Initialize(BSwvP)
                        BSwvP(BSstpz(1).iAnzWvP).iUrVbPtr = BS1prs(v).vbptr(i)

                        iptr = SuchinType_BSiverb(BS1iverb, BS1z.iverb)
                        If iptr = 0 Then
                            'neue Verbindung aufnehmen
                            BS1z.iverb += 1
                            ReDim Preserve BS1iverb(BS1z.iverb)
                            Utility.Initialize(BS1iverb)
                            iptr = BS1z.iverb
                        Else
                            TypeInit(iptr, BS1iverb)
                        End If
                        BS1iverb(iptr) = BS1iverb(BS1prs(v).vbptr(i)).Clone()
                        BSwvP(BSstpz(1).iAnzWvP).iVbPtr = iptr
                        ' iIdx holds the raw BS1prs index v with no 3000 offset, so readers can
                        ' tell this case from the split case.
                        BSwvP(BSstpz(1).iAnzWvP).iIdx = v
                        BSwvP(BSstpz(1).iAnzWvP).iAnr = BS1iverb(BS1prs(v).vbptr(i)).tnr(1)
                        BSwvP(BSstpz(1).iAnzWvP).iLage = i

                        'Verbindungspunkt auf der Profilachse eintragen
                        If prstab(v).kode = 1 OrElse prstab(v).kode = 5 Then

                            ' Edge-aligned spans are shifted by eVschM. For example, ax = 100,
                            ' breite = 20 and eVschM = 5 with bit 8 give x from 105 to 125.
                            If (Asc_C(BS1prs(v).kz) And 8 * 1) > 0 Then
                                BS1iverb(iptr).x(1) = BS1prs(v).koord.ax + BS1prs(v).eVschM
                                BS1iverb(iptr).x(2) = BS1prs(v).koord.ax + BS1prs(v).breite + BS1prs(v).eVschM
                            ElseIf (Asc_C(BS1prs(v).kz) And 2 * 8) > 0 Then
                                BS1iverb(iptr).x(1) = BS1prs(v).koord.ax - BS1prs(v).breite + BS1prs(v).eVschM
                                BS1iverb(iptr).x(2) = BS1prs(v).koord.ax + BS1prs(v).eVschM
                            Else
                                ' The centred span ignores eVschM and uses only koord.ax plus or
                                ' minus half the breite.
                                BS1iverb(iptr).x(1) = BS1prs(v).koord.ax - BS1prs(v).breite / 2
                                BS1iverb(iptr).x(2) = BS1prs(v).koord.ax + BS1prs(v).breite / 2
                            End If

                        Else
                            ' On the y axis eVschM is subtracted, where on the x axis it was
                            ' added, in both edge-aligned cases; the centred case again ignores
                            ' it.
                            If (Asc_C(BS1prs(v).kz) And 8 * 1) > 0 Then
                                BS1iverb(iptr).y(1) = BS1prs(v).koord.ay - BS1prs(v).eVschM
                                BS1iverb(iptr).y(2) = BS1prs(v).koord.ay - BS1prs(v).breite - BS1prs(v).eVschM
                            ElseIf (Asc_C(BS1prs(v).kz) And 2 * 8) > 0 Then
                                BS1iverb(iptr).y(1) = BS1prs(v).koord.ay + BS1prs(v).breite - BS1prs(v).eVschM
                                BS1iverb(iptr).y(2) = BS1prs(v).koord.ay - BS1prs(v).eVschM
                            Else
                                BS1iverb(iptr).y(1) = BS1prs(v).koord.ay + BS1prs(v).breite / 2
                                BS1iverb(iptr).y(2) = BS1prs(v).koord.ay - BS1prs(v).breite / 2
                            End If
                        End If

                        ' stpzH sides end here with only the axis points set.
                        If stpzH Then Continue For

                        If BS1iverb(BS1prs(v).vbptr(i)).tnr(1) > 1000 Then
                            'Verbindung zu einem Profil
                            k2ptr = BS1iverb(BS1prs(v).vbptr(i)).tnr(1) - 1000
                            ' Partner profile parts are searched as in the split case, but the new
                            ' coordinate depends on the side and on the matched part's own kz
                            ' bits.
                            If (Asc_C(BS1prs(k2ptr).jz) And 2) > 0 Then
                                ReDim S2zgef(1)
                                Call STDK_Wechselteile(k2ptr, k2, S2zgef, BSstpz(1).iAnzTpf, BSteiltpf)
                                For ni = 1 To k2
                                    If PunktinStrecke(BSpfaustlg(S2zgef(ni)).koord.ax, BSpfaustlg(S2zgef(ni)).koord.ay, BSpfaustlg(S2zgef(ni)).koord.ex, BSpfaustlg(S2zgef(ni)).koord.ey, BS1iverb(iptr).x(1), BS1iverb(iptr).y(1), False, 0, False) Then
                                        If prstab(v).kode = 1 Or prstab(v).kode = 5 Then
                                            ' Side 1: kz bit 8 takes koord.ay, bit 16 ay + breite,
                                            ' and neither ay + breite / 2. For example, ay = 200
                                            ' and breite = 10 give 200, 210 or 205.
                                            If i = 1 Then
                                                If (Asc_C(BSpfaustlg(S2zgef(ni)).kz) And 8 * 1) > 0 Then
                                                    BS1iverb(iptr).y(1) = BSpfaustlg(S2zgef(ni)).koord.ay
                                                ElseIf (Asc_C(BSpfaustlg(S2zgef(ni)).kz) And 2 * 8) > 0 Then
                                                    BS1iverb(iptr).y(1) = BSpfaustlg(S2zgef(ni)).koord.ay + BSpfaustlg(S2zgef(ni)).breite
                                                Else
                                                    BS1iverb(iptr).y(1) = BSpfaustlg(S2zgef(ni)).koord.ay + BSpfaustlg(S2zgef(ni)).breite / 2
                                                End If
                                            Else
                                                ' Side 2 shifts each case down by one breite: bit 8
                                                ' gives ay - breite, bit 16 gives ay, and neither
                                                ' gives ay - breite / 2.
                                                If (Asc_C(BSpfaustlg(S2zgef(ni)).kz) And 8 * 1) > 0 Then
                                                    BS1iverb(iptr).y(1) = BSpfaustlg(S2zgef(ni)).koord.ay - BSpfaustlg(S2zgef(ni)).breite
                                                ElseIf (Asc_C(BSpfaustlg(S2zgef(ni)).kz) And 2 * 8) > 0 Then
                                                    BS1iverb(iptr).y(1) = BSpfaustlg(S2zgef(ni)).koord.ay
                                                Else
                                                    BS1iverb(iptr).y(1) = BSpfaustlg(S2zgef(ni)).koord.ay - BSpfaustlg(S2zgef(ni)).breite / 2
                                                End If
                                            End If
                                            BS1iverb(iptr).y(2) = BS1iverb(iptr).y(1)
                                        Else
                                            ' On the x axis, side 1 gets bit 8 → ax + breite, bit
                                            ' 16 → ax, and neither → ax + breite / 2, so the bit
                                            ' cases are swapped compared with y.
                                            If i = 1 Then
                                                If (Asc_C(BSpfaustlg(S2zgef(ni)).kz) And 8 * 1) > 0 Then
                                                    BS1iverb(iptr).x(1) = BSpfaustlg(S2zgef(ni)).koord.ax + BSpfaustlg(S2zgef(ni)).breite
                                                ElseIf (Asc_C(BSpfaustlg(S2zgef(ni)).kz) And 2 * 8) > 0 Then
                                                    BS1iverb(iptr).x(1) = BSpfaustlg(S2zgef(ni)).koord.ax
                                                Else
                                                    BS1iverb(iptr).x(1) = BSpfaustlg(S2zgef(ni)).koord.ax + BSpfaustlg(S2zgef(ni)).breite / 2
                                                End If
                                            Else
                                                ' Side 2 on the x axis: bit 8 → ax, bit 16 → ax -
                                                ' breite, and neither → ax - breite / 2.
                                                If (Asc_C(BSpfaustlg(S2zgef(ni)).kz) And 8 * 1) > 0 Then
                                                    BS1iverb(iptr).x(1) = BSpfaustlg(S2zgef(ni)).koord.ax
                                                ElseIf (Asc_C(BSpfaustlg(S2zgef(ni)).kz) And 2 * 8) > 0 Then
                                                    BS1iverb(iptr).x(1) = BSpfaustlg(S2zgef(ni)).koord.ax - BSpfaustlg(S2zgef(ni)).breite
                                                Else
                                                    BS1iverb(iptr).x(1) = BSpfaustlg(S2zgef(ni)).koord.ax - BSpfaustlg(S2zgef(ni)).breite / 2
                                                End If
                                            End If
                                            BS1iverb(iptr).x(2) = BS1iverb(iptr).x(1)
                                        End If
                                        Exit For
                                    End If
                                Next
                            End If
                        Else
                            'Verbindung zu einem Bleirohr
                            k2ptr = BS1iverb(BS1prs(v).vbptr(i)).tnr(1)
                            ' The BS1bld partner case matches the split branch: innen segment
                            ' test, aussen plus or minus breite by side, first match only.
                            If (Asc_C(BS1bld(k2ptr).jz) And 1) > 0 Then
                                ReDim S2zgef(1)
                                Call STDK_Wechselteile(k2ptr, k2, S2zgef, BSstpz(1).iAnzTbl, BSteiltbl)

                                For ni = 1 To k2
                                    If PunktinStrecke(BSblaustlg(S2zgef(ni)).innen.ax, BSblaustlg(S2zgef(ni)).innen.ay, BSblaustlg(S2zgef(ni)).innen.ex, BSblaustlg(S2zgef(ni)).innen.ey, BS1iverb(iptr).x(1), BS1iverb(iptr).y(1), False, 0, False) Then
                                        If prstab(v).kode = 1 Or prstab(v).kode = 5 Then
                                            If i = 1 Then
                                                BS1iverb(iptr).y(1) = BSblaustlg(S2zgef(ni)).aussen.ay + BSblaustlg(S2zgef(ni)).breite
                                            Else
                                                BS1iverb(iptr).y(1) = BSblaustlg(S2zgef(ni)).aussen.ay - BSblaustlg(S2zgef(ni)).breite
                                            End If
                                            BS1iverb(iptr).y(2) = BS1iverb(iptr).y(1)
                                        Else
                                            If i = 1 Then
                                                BS1iverb(iptr).x(1) = BSblaustlg(S2zgef(ni)).aussen.ax + BSblaustlg(S2zgef(ni)).breite
                                            Else
                                                BS1iverb(iptr).x(1) = BSblaustlg(S2zgef(ni)).aussen.ax - BSblaustlg(S2zgef(ni)).breite
                                            End If
                                            BS1iverb(iptr).x(2) = BS1iverb(iptr).x(1)
                                        End If
                                        Exit For
                                    End If
                                Next
                            End If
                        End If

                    Next i
                End If
            End If
        Next

        ' Puts back the csFehlerzeile value saved at the start, after both lists are complete.
        csFehlerzeile = _csFehlerzeile
    End Sub


End Module
