' Prepares profile lists for the Ix and Iy calculations, copies stored build numbers onto the
' current profiles, and checks a group diagram's mullion profiles. The two _Hinzu routines each
' append one entry to an array the caller owns, raising the count and the highest stage passed by
' reference, and flag whether more build variants follow in the standard's list.
' VSTI_UpdateVstAufbauNr builds an eight-slot key for every profile and looks it up in BSvstprof.
' It adopts the stored build number only if the profile's standard still offers it; otherwise it
' records an error and removes that link. Each routine saves csFehlerzeile, sets its own marker
' and restores the old value on a normal exit, so the caller's marker is back in place after the
' call.
Imports Telbetra.Construction.PublicGateway
Imports Telbetra.Construction.Utility
Imports Telbetra.Construction.Types
Imports System.Drawing.Point ' X, Y
Imports System.Drawing.SizeF ' Width, Height
Imports System.Math
Imports System.Drawing
Imports System.Drawing.Pen

Partial Module erf290

    ''' <summary>
    ''' VSTI_IxBerechnung_HoleProfile_Hinzu()
    ''' '******************************************************************************
    ''' ' Unterfunktion zu "VSTI_IxBerechnung_HoleProfile"
    ''' '******************************************************************************
    ''' </summary>
    Public Sub VSTI_IxBerechnung_HoleProfile_Hinzu(ByVal piIdx As Short, ByVal piVstNr As Short,
                                                   ByRef piAnz As Short, ByRef ptIxProf() As VstIxIyErmittlung,
                                                   ByRef piMaxStufe As Short)
        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        Dim idx As Short
        Dim i As Short

        csFehlerzeile = 6037150

        ' The count is raised before ReDim Preserve, so when the caller starts with piAnz at 0 the
        ' entries sit at 1 to piAnz and slot 0 stays unused; e.g. piAnz 0 on entry gives bounds
        ' 0..1 with the new entry at 1.
        piAnz = piAnz + 1
        ReDim Preserve ptIxProf(piAnz)
        Utility.Initialize(Of VstIxIyErmittlung)(ptIxProf)
        ptIxProf(piAnz).iWas = VSTprofIx(piIdx).iWas
        ptIxProf(piAnz).iIdx = VSTprofIx(piIdx).iIdxWas
        ptIxProf(piAnz).iStufe = VSTprofIx(piIdx).iStufe
        ' piMaxStufe only ever rises, so across a series of calls it ends as the highest stage
        ' added.
        If VSTprofIx(piIdx).iStufe > piMaxStufe Then piMaxStufe = VSTprofIx(piIdx).iStufe
        ' Turns the kind/index pair taken from VSTprofIx into an index into VSTprofile for this
        ' frame number; all lookups below go through it.
        ptIxProf(piAnz).iIdxProf = VSTI_HoleIdxBerechnung(ptIxProf(piAnz).iWas, ptIxProf(piAnz).iIdx, piVstNr)
        ' For AluPlus material this routine sets neither the build number nor bWeiterSuchen.
        If (Not csaftmerk.material.IsAluPlus) Then
            ptIxProf(piAnz).iAufbauNr = VSTprofile(ptIxProf(piAnz).iIdxProf).iAufbauNr
            idx = VSTprofile(ptIxProf(piAnz).iIdxProf).iStdPtr
            ' Scans the build-variant block of the profile's main standard, reached through
            ' iStdPtr into SSKhpv and then iPtrHP into SSKhp; the block starts at iVptr and holds
            ' iVanz entries.
            For i = SSKhp(SSKhpv(idx).iPtrHP).iVptr To SSKhp(SSKhpv(idx).iPtrHP).iVptr + SSKhp(SSKhpv(idx).iPtrHP).iVanz - 1
                If SSKhpvstaufbau(i).iNr = ptIxProf(piAnz).iAufbauNr Then
                    ' bWeiterSuchen is True when the matching variant is not the block's last
                    ' entry, so later variants remain to try; e.g. iVptr 10 and iVanz 3 scan
                    ' 10..12, and a match at 12 gives False. If nothing matches, the flag is not
                    ' set here.
                    If i = SSKhp(SSKhpv(idx).iPtrHP).iVptr + SSKhp(SSKhpv(idx).iPtrHP).iVanz - 1 Then
                        ptIxProf(piAnz).bWeiterSuchen = False
                    Else
                        ptIxProf(piAnz).bWeiterSuchen = True
                    End If
                    Exit For
                End If
            Next i
        End If

        csFehlerzeile = iFehlerzeileAlt
    End Sub

    ''' <summary>
    ''' VSTI_IyBerechnung_HoleProfile_Hinzu()
    ''' '******************************************************************************
    ''' ' Unterfunktion zu "VSTI_IxBerechnung_HoleProfile"
    ''' '******************************************************************************
    ''' </summary>
    Public Sub VSTI_IyBerechnung_HoleProfile_Hinzu(ByVal piIdx As Short, ByVal piVstNr As Short,
                                                   ByRef piAnz As Short, ByRef ptIyProf() As VstIxIyErmittlung,
                                                   ByRef piMaxStufe As Short)
        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        Dim idx As Short
        Dim i As Short

        csFehlerzeile = 6037152

        ' Same steps as the Ix routine above, but the source entry is read from VSTprofIy instead
        ' of VSTprofIx.
        piAnz = piAnz + 1
        ReDim Preserve ptIyProf(piAnz)
        Utility.Initialize(Of VstIxIyErmittlung)(ptIyProf)
        ptIyProf(piAnz).iWas = VSTprofIy(piIdx).iWas
        ptIyProf(piAnz).iIdx = VSTprofIy(piIdx).iIdxWas
        ptIyProf(piAnz).iStufe = VSTprofIy(piIdx).iStufe
        If VSTprofIy(piIdx).iStufe > piMaxStufe Then piMaxStufe = VSTprofIy(piIdx).iStufe
        ptIyProf(piAnz).iIdxProf = VSTI_HoleIdxBerechnung(ptIyProf(piAnz).iWas, ptIyProf(piAnz).iIdx, piVstNr)
        If (Not csaftmerk.material.IsAluPlus) Then
            ptIyProf(piAnz).iAufbauNr = VSTprofile(ptIyProf(piAnz).iIdxProf).iAufbauNr
            idx = VSTprofile(ptIyProf(piAnz).iIdxProf).iStdPtr
            For i = SSKhp(SSKhpv(idx).iPtrHP).iVptr To SSKhp(SSKhpv(idx).iPtrHP).iVptr + SSKhp(SSKhpv(idx).iPtrHP).iVanz - 1
                If SSKhpvstaufbau(i).iNr = ptIyProf(piAnz).iAufbauNr Then
                    If i = SSKhp(SSKhpv(idx).iPtrHP).iVptr + SSKhp(SSKhpv(idx).iPtrHP).iVanz - 1 Then
                        ptIyProf(piAnz).bWeiterSuchen = False
                    Else
                        ptIyProf(piAnz).bWeiterSuchen = True
                    End If
                    Exit For
                End If
            Next i
        End If

        csFehlerzeile = iFehlerzeileAlt
    End Sub

    ''' <summary>
    ''' VSTI_UpdateVstAufbauNr()
    ''' '******************************************************************************
    ''' ' Sucht die für die VSTI_AufbauNr passende BSvstprof-Verknüpfung
    ''' ' und richtet die jeweilige Profilnummer und Zusatznummer nach
    ''' '******************************************************************************
    ''' </summary>
    Public Sub VSTI_UpdateVstAufbauNr()
        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        Dim idx, idx1, i, j, k, m As Short
        Dim id(7) As Short
        Dim vorhv, aufbauvorh As Boolean
        Dim sTmp As String = String.Empty

        csFehlerzeile = 6037154

        ' vorhv records whether any stored build number was rejected, so the collected errors are
        ' evaluated once after the loop.
        vorhv = False
        For idx = 1 To VSTz.iProfile
            '--- Alte Id bereitstellen ---
            For j = 0 To 7
                ' The key is cleared on each pass because each iWas case fills only some slots,
                ' and slots 0 to 6 are all compared against the stored entries below.
                id(j) = 0
            Next j
            ' Builds the profile's identity key from its source record; which table and fields
            ' fill the slots depends on iWas, and character fields enter as their Asc_C codes.
            Select Case VSTprofile(idx).iWas
                Case 8
                    id(0) = BS1aufd(VSTprofile(idx).iIdx).snr
                    id(1) = BS1aufd(VSTprofile(idx).iIdx).iSchicht
                Case 12
                    id(0) = BS1zusaufd(VSTprofile(idx).iIdx).snr
                    id(1) = BS1zusaufd(VSTprofile(idx).iIdx).iEckNr(1)
                    id(2) = BS1zusaufd(VSTprofile(idx).iIdx).iEckNr(2)
                    id(3) = BS1zusaufd(VSTprofile(idx).iIdx).iSchicht
                Case 10
                    ' Slot 1 is the position of the profile within the transfer's member block,
                    ' counting from 2 at the entry after tptr and leaving out the first and last
                    ' member; e.g. tptr 20 and anzt 5 scan 21..23, and index 22 gives 3. No match
                    ' leaves slot 1 at 0.
                    id(0) = BS1koppueb(VSTprofile(idx).iUeb).pnr
                    k = 1
                    For j = BS1koppueb(VSTprofile(idx).iUeb).tptr + 1 To BS1koppueb(VSTprofile(idx).iUeb).tptr + BS1koppueb(VSTprofile(idx).iUeb).anzt - 2
                        k = k + 1
                        If VSTprofile(idx).iIdx = j Then
                            id(1) = k
                            Exit For
                        End If
                    Next j
                Case 2
                    id(0) = BS1bld(VSTprofile(idx).iIdx).snr
                    If VSTprofile(idx).iZus > 0 Then
                        id(1) = Asc_C(BSblaustlg(VSTprofile(idx).iZus).anfecke)
                        id(2) = Asc_C(BSblaustlg(VSTprofile(idx).iZus).endecke)
                    Else
                        id(1) = Asc_C(BS1bld(VSTprofile(idx).iIdx).anfecke)
                        id(2) = Asc_C(BS1bld(VSTprofile(idx).iIdx).endecke)
                    End If
                Case 4
                    id(0) = VSTprofile(idx).iIdx
                    If VSTprofile(idx).iZus > 0 Then
                        id(1) = BSpfaustlg(VSTprofile(idx).iZus).aptr
                        id(2) = BSpfaustlg(VSTprofile(idx).iZus).eptr
                    End If
                Case 11
                    id(0) = BS1pfueb(VSTprofile(idx).iUeb).pnr
                    ' Here the count starts at 1 for tptr itself and covers all anzt members; no
                    ' match leaves slot 1 at 0.
                    k = 0
                    For j = BS1pfueb(VSTprofile(idx).iUeb).tptr To BS1pfueb(VSTprofile(idx).iUeb).tptr + BS1pfueb(VSTprofile(idx).iUeb).anzt - 1
                        k = k + 1
                        If VSTprofile(idx).iIdx = j Then
                            id(1) = k
                            Exit For
                        End If
                    Next j
                Case 6
                    id(0) = Asc_C(BSfeldueb(VSTprofile(idx).iUeb).ebene)
                    id(1) = Asc_C(BSfeldueb(VSTprofile(idx).iUeb).rang)
                    ' Numbers above 1000 go into slot 2 directly; lower ones index BS1bld, and
                    ' that record's snr is used instead.
                    If BSurfelds(BS1felds(VSTprofile(idx).iIdx).snr).snr > 1000 Then
                        id(2) = BSurfelds(BS1felds(VSTprofile(idx).iIdx).snr).snr
                    Else
                        id(2) = BS1bld(BSurfelds(BS1felds(VSTprofile(idx).iIdx).snr).snr).snr
                    End If
                    id(3) = Asc_C(BS1felds(VSTprofile(idx).iIdx).anfecke)
                    id(4) = Asc_C(BS1felds(VSTprofile(idx).iIdx).endecke)
                    If VSTprofile(idx).iZus = 2 Then id(6) = 1
                Case 5
                    id(0) = VSTprofile(idx).iIdx
                Case 13
                    id(0) = VSTprofile(idx).iIdx
                    id(1) = 1
                Case 9
                    ' The kz bit test chooses the key layout: one branch resolves a field index m
                    ' in two steps and puts that field's level and rank into slots 3 and 4; the
                    ' other uses the piece's own corner codes and a flag bit in slot 6.
                    If (Asc_C(BS1einl(VSTprofile(idx).iIdx).kz) And 9) = 1 Then
                        id(0) = Asc_C(BS1einl(VSTprofile(idx).iIdx).ebene)
                        id(1) = Asc_C(BS1einl(VSTprofile(idx).iIdx).rang)
                        id(2) = BS1einl(VSTprofile(idx).iIdx).zwnr
                        m = ALLG_FeldAusEbeneRang(BS1einl(VSTprofile(idx).iIdx).ebene, BS1einl(VSTprofile(idx).iIdx).rang)
                        m = ZPPR_ZuordnungIndex_Einl_Gegenfeld(1, BS1einl(VSTprofile(idx).iIdx).zwnr, m, BS1felds)
                        id(3) = Asc_C(BSfeldueb(m).ebene)
                        id(4) = Asc_C(BSfeldueb(m).rang)
                        id(5) = BS1einl(VSTprofile(idx).iIdx).iSchicht
                    Else
                        id(0) = Asc_C(BS1einl(VSTprofile(idx).iIdx).ebene)
                        id(1) = Asc_C(BS1einl(VSTprofile(idx).iIdx).rang)
                        id(2) = BS1einl(VSTprofile(idx).iIdx).zwnr
                        id(3) = Asc_C(BS1einl(VSTprofile(idx).iIdx).anfecke)
                        id(4) = Asc_C(BS1einl(VSTprofile(idx).iIdx).endecke)
                        id(5) = BS1einl(VSTprofile(idx).iIdx).iSchicht
                        If (Asc_C(BS1einl(VSTprofile(idx).iIdx).kz) And 128) > 0 Then id(6) = 1
                    End If
                Case 15
                    id(0) = Asc_C(BS1zuseinl(VSTprofile(idx).iIdx).ebene)
                    id(1) = Asc_C(BS1zuseinl(VSTprofile(idx).iIdx).rang)
                    id(2) = BS1zuseinl(VSTprofile(idx).iIdx).zwnr
                    id(3) = BS1zuseinl(VSTprofile(idx).iIdx).iEckNr(1)
                    id(4) = BS1zuseinl(VSTprofile(idx).iIdx).iEckNr(2)
                    id(5) = BS1zuseinl(VSTprofile(idx).iIdx).iSchicht
                    If (Asc_C(BS1zuseinl(VSTprofile(idx).iIdx).kz) And 128) > 0 Then id(6) = 1
                Case 7
                    For j = 1 To 5
                        ' Slots 0 to 4 take the codes of the first five characters of feldnr.
                        id(j - 1) = Asc_C(Mid(BSspr(VSTprofile(idx).iIdx).feldnr.Value, j, 1))
                    Next j
                    ' Slot 5 is the occurrence number of this feldnr among entries 1 up to this
                    ' one; e.g. if entries 2 and 5 share it, entry 5 gets 2.
                    k = 0
                    For j = 1 To VSTprofile(idx).iIdx
                        If BSspr(j).feldnr = BSspr(VSTprofile(idx).iIdx).feldnr Then k = k + 1
                    Next j
                    id(5) = k
                    If (Asc_C(BSspr(VSTprofile(idx).iIdx).kz) And 32) > 0 Then id(6) = 1
                Case 14
                    id(0) = Asc_C(BSvssprfeld(VSTprofile(idx).iZus).ebene)
                    id(1) = Asc_C(BSvssprfeld(VSTprofile(idx).iZus).rang)
                    id(2) = BSvssprfeld(VSTprofile(idx).iZus).rnr
                    id(3) = VSTprofile(idx).iIdx
            End Select
            '--- bei Profilbulk zusätzlich die Gruppennr. behandeln ---
            idx1 = 0
            ' Standard pointers of 5000 and above skip the SSKhpv lookups and take the plain
            ' search below.
            If VSTprofile(idx).iStdPtr < 5000 AndAlso SSKhpv(VSTprofile(idx).iStdPtr).bIstProfilBgrp Then
                j = 0
                For i = 1 To SSKhpv(VSTprofile(idx).iStdPtr).iBpanz
                    m = SSKhpv(VSTprofile(idx).iStdPtr).iBpptr + i - 1
                    ' Each main-profile entry of the bulk group gets its running number in id(7);
                    ' the candidate test below, however, checks slot 7 against iBgrpNr and checks
                    ' only slots 0 to 6 against id.
                    If SSKbp(m).sProfArt = "H" Then '--- Hauptprofil
                        j = j + 1
                        id(7) = j
                        '--- Details zum Bulkprofil in BSvstprof suchen ---
                        For k = 1 To BSz.iVstProf
                            ' A candidate needs the same iWas and a slot 7 equal to iBgrpNr; it is
                            ' then kept only if slots 0 to 6 all equal the key, and the first such
                            ' entry ends the search.
                            If BSvstprof(k).iWas = VSTprofile(idx).iWas AndAlso BSvstprof(k).iId(7) = VSTprofile(idx).iBgrpNr Then
                                idx1 = k
                                For m = 0 To 6
                                    If BSvstprof(k).iId(m) <> id(m) Then
                                        idx1 = 0
                                        Exit For
                                    End If
                                Next m
                                If idx1 > 0 Then Exit For
                            End If
                        Next k
                    End If
                Next i
            Else
                ' Same first-match search, used for profiles without a bulk group.
                For k = 1 To BSz.iVstProf
                    If BSvstprof(k).iWas = VSTprofile(idx).iWas AndAlso BSvstprof(k).iId(7) = VSTprofile(idx).iBgrpNr Then
                        idx1 = k
                        For m = 0 To 6
                            If BSvstprof(k).iId(m) <> id(m) Then
                                idx1 = 0
                                Exit For
                            End If
                        Next m
                        If idx1 > 0 Then Exit For
                    End If
                Next k
            End If

            '--- Profilstandard suchen ---
            If VSTprofile(idx).iStdPtr < 5000 AndAlso idx1 > 0 AndAlso BSvstprof(idx1).iAufbauNr > 0 Then
                aufbauvorh = False
                ' Checks that the standard's variant block still contains the stored number.
                For j = SSKhp(SSKhpv(VSTprofile(idx).iStdPtr).iPtrHP).iVptr To SSKhp(SSKhpv(VSTprofile(idx).iStdPtr).iPtrHP).iVptr + SSKhp(SSKhpv(VSTprofile(idx).iStdPtr).iPtrHP).iVanz - 1
                    If SSKhpvstaufbau(j).iNr = BSvstprof(idx1).iAufbauNr Then
                        aufbauvorh = True
                        Exit For
                    End If
                Next j

                '--- VstAufbauNr in Bestsaniprofilen updaten ---
                If aufbauvorh Then
                    ' bAufbauNrChange marks the profile as having taken its build number from the
                    ' stored link.
                    VSTprofile(idx).iAufbauNr = BSvstprof(idx1).iAufbauNr
                    VSTprofile(idx).bAufbauNrChange = True
                Else
                    ' The message text joins the standard's sKbez and the rejected number with a
                    ' slash.
                    sTmp = SSKhp(SSKhpv(VSTprofile(idx).iStdPtr).iPtrHP).sKbez & "/" & BSvstprof(idx1).iAufbauNr.ToString
                    ALLG_FEHL_aufnehmen(2, 550, 0, sTmp, 8027, False)
                    vorhv = True
                    ' Removes the rejected entry by moving every later entry down one place with
                    ' Clone and shrinking the count; e.g. with 4 entries and idx1 2, entries 3 and
                    ' 4 move to 2 and 3 and the count becomes 3. The old last slot keeps its
                    ' contents but lies outside the count.
                    j = 0
                    For k = 1 To BSz.iVstProf
                        If k <> idx1 Then
                            j = j + 1
                            BSvstprof(j) = BSvstprof(k).Clone
                        End If
                    Next k
                    BSz.iVstProf = j
                End If
            End If
        Next idx

        '--- Aufbaunummer Ungueltig ---
        If vorhv Then
            ' Errors collected with ALLG_FEHL_aufnehmen are evaluated only once, after all
            ' profiles are done.
            Call ALLG_FEHL_auswerten(0)
        End If

        csFehlerzeile = iFehlerzeileAlt
    End Sub

    ''' <summary>
    ''' VSTI_FlgGrDiagrammCheckOK_UngueltigesStulpprofil()
    ''' optimiert, Verschachtelte Schleife durch direkten Vergleich ersetzt
    ''' '******************************************************************************
    ''' ' Es nach einem evtl. ungültigen Stulpprofil
    ''' ' Es wird folgender Fehler gemeldet:
    ''' ' "Die Gruppierung kann nicht durchgeführt werden,
    ''' '  da das Stulpprofil abweichend ist."
    ''' '******************************************************************************
    ''' </summary>
    Public Function VSTI_FlgGrDiagrammCheckOK_UngueltigesStulpprofil(ByVal piIdx As Short, ByVal piFeldNr As Short) As Boolean
        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        Dim idx As Short
        Dim snr As Short
        Dim vflg As Boolean
        Dim sKbez As String = String.Empty

        csFehlerzeile = 6037156

        vflg = False
        ' When the hz bits are clear the result is False at once. Otherwise it starts as True and
        ' turns False only if a flagged profile in the field ring has an sKbez listed for this
        ' diagram.
        If (Asc_C(BSfeldueb(piFeldNr).hz) And 3) > 0 Then
            vflg = True
            idx = BSfeldueb(piFeldNr).fptr(1)
            Do
                If (Asc_C(BSurfelds(BS1felds(idx).snr).kz) And 128) > 0 Then
                    ' Subtracting 1000 turns the stored number into an index into BS1prs, whose
                    ' stdptr leads to the standard's sKbez.
                    snr = BSurfelds(BS1felds(idx).snr).snr - 1000
                    sKbez = SSKhpv(BS1prs(snr).stdptr).sKbez

                    '--- check nur noch auf Gleichheit ---
                    For j As Short = SSKflgdialz(piIdx).iSptr To SSKflgdialz(piIdx).iSptr + SSKflgdialz(piIdx).iSanz - 1
                        ' Compares against the diagram's list of iSanz names starting at iSptr;
                        ' one match sets the result to False and ends the whole ring walk through
                        ' Exit Do.
                        If SSKflgdialzstulp(j) = sKbez Then
                            vflg = False
                            Exit Do
                        End If
                    Next

                End If
                ' Moves along the wptr chain; the walk stops on reaching fptr(1) again, so the
                ' chain has to lead back to it.
                idx = BS1felds(idx).wptr
            Loop Until idx = BSfeldueb(piFeldNr).fptr(1)
        End If
        ' The result is True only when the hz bits are set and no flagged profile in the ring had
        ' an sKbez on the diagram's list.
        VSTI_FlgGrDiagrammCheckOK_UngueltigesStulpprofil = vflg

        csFehlerzeile = iFehlerzeileAlt
    End Function

End Module
