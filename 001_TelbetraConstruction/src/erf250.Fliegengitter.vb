' Builds the region tables BSbereichF and BSbereichJ, either from the pending input entries
' (BSeinF, BSeinJ) or from defaults taken over the frame fields and fields.
' Fliegengitter_EingabeAuswerten and Jalousie_EingabeAuswerten first clear their table. They then
' pick a matcher for each entry by its iVermBasis, derive an outline, and hand index, id numbers
' and outline to the record step. Afterwards they set the entry count to zero, so the inputs are
' consumed once. Fliegengitter_Aufnehmen is the record step for BSbereichF and also derives its
' correction values; the default walkers call it with entry index 0, so settings come from
' BSallgF(0). Jalousie_Auswerten chooses between a full re-evaluation and Jalousie_UmrissUpdaten,
' and every routine stores its own code in the shared csFehlerzeile and restores the caller's
' value before returning.
Imports Telbetra.Construction.Text
Imports Telbetra.Construction.Types

Partial Public Module erf250


    ''' <summary>
    ''' Writes one region into BSbereichF and returns nothing. The correction sums come from the
    ''' system variant: eKorrStdBrHo(1) is eKorrMass(0)+eKorrMass(1), and eKorrStdBrHo(0) is
    ''' eKorrMass(2)+eKorrMass(3) plus SSFbed(iBedArt).eKorrMassBedienSeite. For example, eKorrMass
    ''' 10, 12, 5, 5 with an eKorrMassBedienSeite of 3 gives (1)=22 and (0)=13. piIdNr must hold at
    ''' least four elements.
    ''' </summary>
    Public Sub Fliegengitter_Aufnehmen(ByRef piIdxEin As Short, ByRef piIdx As Short, ByRef piIdNr As Short(), ByRef ptUmriss As echtkoord, Optional ByRef piSysAusf As Short = 0, Optional ByRef piCopyIdx As Short = 0)

        Const CS1_ROUT As Integer = 6080036
        ' Keeps the caller's csFehlerzeile so it can be restored at the end, while this routine's
        ' own code marks it as active.
        Dim iFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = CS1_ROUT

        Dim i As Short
        Dim iSysAusf As Short
        Dim iBedArt As Short
        Dim iBedSeite As Short
        Dim iLieferArt As Short
        ' An entry index above zero takes all four settings from that entry. Otherwise piSysAusf
        ' and piCopyIdx, when nonzero, override the general defaults in BSallgF(0).
        If piIdxEin > 0 Then
            iSysAusf = BSeinF(piIdxEin).iSysAusf
            iBedArt = BSeinF(piIdxEin).iBedArt
            iBedSeite = BSeinF(piIdxEin).iBedSeite
            iLieferArt = BSeinF(piIdxEin).iLieferArt
        Else
            If piSysAusf > 0 Then
                iSysAusf = piSysAusf
            Else
                iSysAusf = BSallgF(0).iSysAusf
            End If
            If piCopyIdx > 0 Then
                iBedArt = BSbereichF(piCopyIdx).iBedArt
                iBedSeite = BSbereichF(piCopyIdx).iBedSeite
                iLieferArt = BSbereichF(piCopyIdx).iLieferArt
            Else
                iBedArt = BSallgF(0).iBedArt
                iBedSeite = BSallgF(0).iBedSeite
                ' Without a copy source, the delivery type is read from CSaftmerk slot 11 rather
                ' than from BSallgF(0).
                iLieferArt = CSaftmerk.iLieferArt(11)
            End If
        End If
        ' A zero result means no existing slot can be reused, so the table grows by one and
        ' BSallgF(0).iBer both counts the regions and names the new last index.
        Dim idx As Short = SuchinType_BSbereichJF(BSbereichF, BSallgF(0).iBer)
        If idx = 0 Then
            BSallgF(0).iBer = BSallgF(0).iBer + 1
            ReDim Preserve BSbereichF(BSallgF(0).iBer)
            Utility.Initialize(BSbereichF)
            idx = BSallgF(0).iBer
        Else
            ' A reused slot is reset to its initial state before it is filled, so no field of the
            ' earlier region remains.
            TypeInit(Of TJFbereich)(idx, BSbereichF)
        End If
        BSbereichF(idx).sKz = String.Empty
        BSbereichF(idx).iIdx = piIdx
        BSbereichF(idx).tUmriss = ptUmriss.Clone
        BSbereichF(idx).iSysAusf = iSysAusf
        BSbereichF(idx).iBedArt = iBedArt
        BSbereichF(idx).iBedSeite = iBedSeite
        BSbereichF(idx).iLieferArt = iLieferArt
        ' iVermBasis is copied from the system variant, not from the entry, and it later picks how
        ' eKorrBrHo is filled.
        BSbereichF(idx).iVermBasis = SSFsysausf(iSysAusf).iVermBasis
        For i = 0 To 3
            BSbereichF(idx).iIdNr(i) = piIdNr(i)
        Next
        ' Korrekturmass ermitteln und in Bereichstatus uebergeben
        ' Folgend Einstellungen fuer beide Bezugsmasse
        ' 1. Seiten
        BSbereichF(idx).eKorrStdBrHo(1) = SSFsysausf(iSysAusf).eKorrMass(0) + SSFsysausf(iSysAusf).eKorrMass(1)
        ' 2. Richtungen
        ' Standard
        BSbereichF(idx).eKorrStdBrHo(0) = SSFsysausf(iSysAusf).eKorrMass(2) + SSFsysausf(iSysAusf).eKorrMass(3)
        ' Bedienart berücksichtigen 
        BSbereichF(idx).eKorrStdBrHo(0) = BSbereichF(idx).eKorrStdBrHo(0) + SSFbed(iBedArt).eKorrMassBedienSeite
        ' 3. Massbezug
        If piIdxEin > 0 Then ' Vorbelegung durch laufende Eingabe
            ' When an entry is being evaluated, its own width and height values are taken over
            ' unchanged.
            BSbereichF(idx).eKorrBrHo(0) = BSeinF(piIdxEin).eKorrBrHo(0)
            BSbereichF(idx).eKorrBrHo(1) = BSeinF(piIdxEin).eKorrBrHo(1)
        Else
            ' With basis 2, width and height are the outline extents; an outline from ax=0 to
            ' ex=1200 gives eKorrBrHo(0)=1200.
            If SSFsysausf(iSysAusf).iVermBasis = 2 Then ' 2-dimensional
                BSbereichF(idx).eKorrBrHo(0) = ptUmriss.ex - ptUmriss.ax
                BSbereichF(idx).eKorrBrHo(1) = ptUmriss.ey - ptUmriss.ay
            Else ' VermBasis = 1 ! 1-dimensional
                ' With any other basis, the values come from the copy source region if one is
                ' given, or else they are zero.
                If piCopyIdx > 0 Then
                    BSbereichF(idx).eKorrBrHo(0) = BSbereichF(piCopyIdx).eKorrBrHo(0)
                    BSbereichF(idx).eKorrBrHo(1) = BSbereichF(piCopyIdx).eKorrBrHo(1)
                Else
                    BSbereichF(idx).eKorrBrHo(0) = 0
                    BSbereichF(idx).eKorrBrHo(1) = 0
                End If
            End If
        End If

        ' Restores the caller's value, so the innermost running routine's code stays in
        ' csFehlerzeile.
        csFehlerzeile = iFehlerzeile

    End Sub

    ''' <summary>
    ''' Records a default region for each active frame field whose ring passes
    ''' ALLG_BldFeld_Rechteck. It passes entry index 0 and no overrides, so all settings come from
    ''' BSallgF(0).
    ''' </summary>
    Public Sub Fliegengitter_DefaultAuswerten_BldOhneStulp()

        Const CS1_ROUT As Integer = 6080038
        Dim iFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = CS1_ROUT

        Dim j As Short
        Dim Idnr(3) As Short
        Dim tu As New echtkoord

        For j = 1 To BSz.iBldfeld
            ' Activity is checked with the frame field's field number, while the region stores the
            ' frame-field index j.
            If JF_DefaultAuswerten_FeldAktiv(2, BSbldfeld(j).iFeldNr) Then
                If ALLG_BldFeld_Rechteck(j, 1) Then
                    ' Der Beplankungsring ist ein Rechteckring.
                    Call Fliegengitter_IdNr_BldFeld(j, Idnr)
                    ' Fetches the inner outline of the frame field's first side pointer into tu,
                    ' which Fliegengitter_Aufnehmen then stores.
                    Call GRZ_bldfeld("I", BSbldfeld(j).iPtrSeite(1), tu, BS1bldfelds, " ", 0, 0, 0, False)
                    Call Fliegengitter_Aufnehmen(0, j, Idnr, tu, 0, 0) ' Jede Aussenwand soweit behandeln wie die Eingabe.
                End If
            End If
        Next

        csFehlerzeile = iFehlerzeile

    End Sub

    ''' <summary>
    ''' Records a default region for each active rectangular field. The field number itself is both
    ''' the activity key and the region index, and the id numbers carry only ebene and rang.
    ''' </summary>
    Public Sub Fliegengitter_DefaultAuswerten_BldMitStulp()

        Const CS1_ROUT As Integer = 6080040
        Dim iFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = CS1_ROUT

        Dim j As Short
        Dim Idnr(3) As Short
        Dim tu As New echtkoord
        Dim OK As Boolean

        For j = 1 To BSz.feldueb
            If JF_DefaultAuswerten_FeldAktiv(2, j) Then
                If ALLG_Feld_Rechteck(j, 4) Then
                    ' Das Feld ist ein Rechteckfeld.
                    Call JF_IdNr_Feld(j, Idnr)
                    ' OK stays False when no frame field belongs to the field, and such a field is
                    ' skipped.
                    Call Fliegengitter_BldStulpFeld(OK, j, tu)
                    If OK Then
                        Call Fliegengitter_Aufnehmen(0, j, Idnr, tu, 0, 0) ' Jede Aussenwand soweit behandeln wie die Eingabe.
                    End If
                End If
            End If
        Next

        csFehlerzeile = iFehlerzeile

    End Sub

    ''' <summary>
    ''' Walks the course ring of a field once to find the course named psKurs. When that course's
    ''' source record carries flag bit 128, it returns the start coordinate of the linked BS1prs
    ''' entry. Otherwise it returns peWert unchanged, so callers pass the current outline value as
    ''' the fallback.
    ''' </summary>
    Public Function Fliegengitter_BldStulpFeld_Achse(ByRef psKurs As String, ByRef piFeldNr As Short, _
            ByRef peWert As Single) As Single

        Const CS1_ROUT As Integer = 6080042
        Dim iFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = CS1_ROUT

        ' Preset result: a field with no first pointer, or a ring without the course, returns the
        ' passed value.
        Fliegengitter_BldStulpFeld_Achse = peWert
        Dim k As Short
        Dim t As Short
        ' Ersten Kurs im Feld finden.
        If BSfeldueb(piFeldNr).fptr(1) > 0 Then
            k = BSfeldueb(piFeldNr).fptr(1)
            ' If bit 4 is set on the first element, the walk starts one successor further on, and
            ' that element becomes the stop mark t.
            If (Asc_C(BS1felds(k).kz) And 4) = 4 Then
                ' Es gibt eine FB.
                k = Nachfolgerflg(k, 4, BS1felds, False)
                ' Nun steht k auf Kurs 1 der Feldbegrenzung. Setzen wir den ersten Kurs.
                t = k
            Else
                ' Kurs 1 der Überfüllung ist Feldanfang (Ersatz für leere Feldanfänge).
                t = BSfeldueb(piFeldNr).fptr(1)
            End If
            ' The loop ends after the first course whose name matches, even when bit 128 is
            ' missing. It also ends once the successor chain returns to t.
            Do
                ' Suchen des Kurses psKurs auf Kurs 1 der Ansichtsseite.
                If BS1felds(k).kurs = psKurs Then
                    ' Es handelt sich um Kurs 1a: Überfüllung zwischen Kurs 9 und 1a.
                    If (Asc_C(BSurfelds(BS1felds(k).snr).kz) And 128) > 0 Then
                        ' The source number minus 1000 is the BS1prs index; a source number of
                        ' 1003 points to BS1prs(3).
                        Dim k1 As Short = BSurfelds(BS1felds(k).snr).snr - 1000
                        ' Courses "1" and "5" give an x start value, and "3" and "7" a y start
                        ' value; any other name keeps peWert.
                        Select Case psKurs
                            Case "1", "5"
                                Fliegengitter_BldStulpFeld_Achse = BS1prs(k1).koord.ax
                            Case "3", "7"
                                Fliegengitter_BldStulpFeld_Achse = BS1prs(k1).koord.ay
                        End Select
                    End If
                    Exit Do
                End If
                k = Nachfolgerflg(k, 4, BS1felds, False)
            Loop While k <> t ' So lange Feldrand durchlaufen, bis alle Kurse einmal abgearbeitet.
        End If

        csFehlerzeile = iFehlerzeile

    End Function

    ''' <summary>
    ''' Records a single region whose outline runs from the origin to the two values in vbldrutab(1)
    ''' and vbldrutab(2). Its index is 0 and all id numbers are zero, because a new Short array
    ''' starts at zero.
    ''' </summary>
    Public Sub Fliegengitter_DefaultAuswerten_Mass(Optional ByRef piSysAusf As Short = 0)

        Const CS1_ROUT As Integer = 6080044
        Dim iFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = CS1_ROUT

        Dim Idnr(3) As Short
        Dim tu As New echtkoord

        tu.ax = 0
        tu.ex = vbldrutab(1).wert
        tu.ay = 0
        tu.ey = vbldrutab(2).wert

        ' A piSysAusf of 0 lets Fliegengitter_Aufnehmen fall back to BSallgF(0).iSysAusf.
        Call Fliegengitter_Aufnehmen(0, 0, Idnr, tu, piSysAusf, 0)

        csFehlerzeile = iFehlerzeile

    End Sub

    ''' <summary>
    ''' Rebuilds BSbereichF from scratch. It uses either the default evaluation, when the first
    ''' entry names a default, or every pending entry, and then it discards the entries.
    ''' </summary>
    Public Sub Fliegengitter_EingabeAuswerten()

        Const CS1_ROUT As Integer = 6080046
        Dim iFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = CS1_ROUT

        Dim i As Short
        Dim j As Short
        Dim OK As Boolean
        Dim tu As New echtkoord

        ' Bereiche loeschen
        BSallgF(0).iBer = 0
        ' Clearing the count together with the array makes Fliegengitter_Aufnehmen append regions
        ' again from index 1.
        ReDim BSbereichF(1)
        Utility.Initialize(BSbereichF)

        If BSeinF(1).iDefault > 0 Then ' Default-String
            ' The default number is set on the current system only during the default evaluation
            ' and is reset to 0 right after it.
            SSFsys(BSallgF(0).iSys).iDefaultAusEingabe = BSeinF(1).iDefault
            Call Fliegengitter_DefaultAuswerten()
            SSFsys(BSallgF(0).iSys).iDefaultAusEingabe = 0
        Else
            ' laufende Eingabe
            For j = 1 To BSallgF(0).iEin
                ' The matchers only ever set their flag to True, so it has to be reset for each
                ' entry; otherwise a match for one entry would carry over to the next.
                OK = False
                ' An iVermBasis outside 0 to 2 leaves OK False, and the entry is skipped.
                Select Case BSeinF(j).iVermBasis
                    Case 0 ' Bezug auf Blendrahmen ohne Stulp
                        Call Fliegengitter_EingabeAuswerten_BldOhneStulp(j, i, OK)
                        If OK Then
                            Call GRZ_bldfeld("I", BSbldfeld(i).iPtrSeite(1), tu, BS1bldfelds, " ", 0, 0, 0, False)
                        End If

                    Case 1 ' Bezug auf Stulpfeld (mit oder ohne)
                        Call Fliegengitter_EingabeAuswerten_BldMitStulp(j, i, OK)
                        If OK Then
                            ' The same flag is passed on, so a field without an owning frame field
                            ' drops the entry even after a successful match.
                            Call Fliegengitter_BldStulpFeld(OK, i, tu)
                        End If

                    Case 2 ' Bezug auf ohnePfeiler
                        OK = True
                        tu.ax = 0
                        tu.ex = BSeinF(j).eKorrBrHo(0)
                        tu.ay = 0
                        tu.ey = BSeinF(j).eKorrBrHo(1)
                        ' Basis 2 has no element behind it, so its region index is 0 and the
                        ' outline comes straight from the entry's width and height.
                        i = 0

                End Select

                If OK Then
                    With BSeinF(j)
                        ' Passing j as the entry index makes the region take its settings and
                        ' eKorrBrHo from this entry.
                        Call Fliegengitter_Aufnehmen(j, i, .iIdNr, tu, 0, 0)
                    End With

                End If
            Next
        End If

        ' Eingaben geloescht
        BSallgF(0).iEin = 0

        csFehlerzeile = iFehlerzeile

    End Sub

    ''' <summary>
    ''' Searches the frame fields for the first one whose four id numbers equal the entry's and
    ''' which passes ALLG_BldFeld_Rechteck. A matching field that fails that check does not stop the
    ''' search. On no match, piIdx and pbAufnehmen are left as the caller set them.
    ''' </summary>
    Public Sub Fliegengitter_EingabeAuswerten_BldOhneStulp(ByRef piIdxEin As Short, ByRef piIdx As Short, _
            ByRef pbAufnehmen As Boolean)

        Const CS1_ROUT As Integer = 6080048
        Dim iFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = CS1_ROUT

        Dim i As Short
        Dim j As Short
        Dim idnr(3) As Short
        Dim iden As Boolean

        For i = 1 To BSz.iBldfeld
            Call Fliegengitter_IdNr_BldFeld(i, idnr)
            iden = True
            For j = 0 To 3
                If BSeinF(piIdxEin).iIdNr(j) <> idnr(j) Then
                    iden = False
                    Exit For
                End If
            Next
            If iden Then
                If ALLG_BldFeld_Rechteck(i, 1) Then
                    ' Ja, ist ein Rechteckfeld.
                    pbAufnehmen = True
                    piIdx = i
                    Exit For
                End If
            End If
        Next

        csFehlerzeile = iFehlerzeile

    End Sub

    ''' <summary>
    ''' Works like the frame-field search but over fields. JF_IdNr_Feld sets id numbers 2 and 3 to
    ''' zero, so only entries with zeros there can match.
    ''' </summary>
    Public Sub Fliegengitter_EingabeAuswerten_BldMitStulp(ByRef piIdxEin As Short, ByRef piIdx As Short, _
            ByRef pbAufnehmen As Boolean)

        Const CS1_ROUT As Integer = 6080050
        Dim iFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = CS1_ROUT

        Dim i As Short
        Dim j As Short
        Dim idnr(3) As Short
        Dim iden As Boolean

        For i = 1 To BSz.feldueb
            Call JF_IdNr_Feld(i, idnr)
            iden = True
            For j = 0 To 3
                If BSeinF(piIdxEin).iIdNr(j) <> idnr(j) Then
                    iden = False
                    Exit For
                End If
            Next
            If iden Then
                If ALLG_Feld_Rechteck(i, 4) Then
                    ' Ja, ist ein Rechteckfeld.
                    pbAufnehmen = True
                    piIdx = i
                    Exit For
                End If
            End If
        Next

        csFehlerzeile = iFehlerzeile

    End Sub

    ''' <summary>
    ''' Fills four id numbers for a frame field. The first two come from its own field's ebene and
    ''' rang. For a field with hz bit 1 or 2 set, the last two come from the field reached by
    ''' following fflg(2) until it is zero; otherwise they repeat the first two.
    ''' </summary>
    Public Sub Fliegengitter_IdNr_BldFeld(ByRef piIdx As Short, ByRef piIdNr As Short())

        Const CS1_ROUT As Integer = 6080052
        Dim iFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = CS1_ROUT

        Dim Fnr As Short = BSbldfeld(piIdx).iFeldNr
        piIdNr(0) = Asc_C(BSfeldueb(Fnr).ebene) ' Ebene.
        piIdNr(1) = Asc_C(BSfeldueb(Fnr).rang)  ' Rang.
        ' For example, field 5 with fflg(2) pointing to field 7, and field 7 with none, gives id
        ' numbers 2 and 3 from field 7.
        If (Asc_C(BSfeldueb(Fnr).hz) And 3) > 0 Then
            Do
                If Asc_C(BSfeldueb(Fnr).fflg(2)) > 0 Then
                    Fnr = Asc_C(BSfeldueb(Fnr).fflg(2))
                Else
                    Exit Do
                End If
            Loop
        End If
        piIdNr(2) = Asc_C(BSfeldueb(Fnr).ebene) ' Ebene.
        piIdNr(3) = Asc_C(BSfeldueb(Fnr).rang)  ' Rang.

        csFehlerzeile = iFehlerzeile

    End Sub

    ''' <summary>
    ''' Fills the id numbers for a field from its ebene and rang alone, with the two trailing slots
    ''' set to zero.
    ''' </summary>
    Public Sub JF_IdNr_Feld(ByRef piFeldNr As Short, ByRef piIdNr As Short())

        Const CS1_ROUT As Integer = 6080054
        Dim iFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = CS1_ROUT

        piIdNr(0) = Asc_C(BSfeldueb(piFeldNr).ebene) ' Ebene.
        piIdNr(1) = Asc_C(BSfeldueb(piFeldNr).rang)  ' Rang.
        piIdNr(2) = 0
        piIdNr(3) = 0

        csFehlerzeile = iFehlerzeile

    End Sub

    ''' <summary>
    ''' Derives the outline for a field from the frame field that owns it, and sets pbAufnehmen only
    ''' if such a frame field exists. For a field with hz bit 1 or 2 set, it widens the outline on
    ''' the sides where neighbouring fields exist.
    ''' </summary>
    Public Sub Fliegengitter_BldStulpFeld(ByRef pbAufnehmen As Boolean, ByRef piFeldNr As Short, ByRef ptUmriss As echtkoord)

        Const CS1_ROUT As Integer = 6080056
        Dim iFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = CS1_ROUT

        pbAufnehmen = False

        Dim k1 As Short = piFeldNr
        Dim k2 As Short = piFeldNr
        Dim lIstZeiger As Boolean
        ' Only fields with hz bit 1 or 2 set follow the fflg chains to their first and last
        ' members. For other fields k1 and k2 stay at piFeldNr.
        If (Asc_C(BSfeldueb(k1).hz) And 3) > 0 Then
            ' Das Feld ist ein Stulp- oder Kämpferfeld.
            lIstZeiger = (Asc_C(BSfeldueb(k1).hz) And 4) > 0
            ' Erster Pfeilerkopf im Feld
            Do
                If Asc_C(BSfeldueb(k1).fflg(1)) > 0 Then
                    k1 = Asc_C(BSfeldueb(k1).fflg(1))
                Else
                    Exit Do
                End If
            Loop
            ' Letzter Pfeilerkopf im Feld
            Do
                If Asc_C(BSfeldueb(k2).fflg(2)) > 0 Then
                    k2 = Asc_C(BSfeldueb(k2).fflg(2))
                Else
                    Exit Do
                End If
            Loop
        End If

        Dim i As Short
        Dim j1 As Short = 0
        For i = 1 To BSz.iBldfeld
            ' The first frame field tied to either end of the chain is taken, in frame-field
            ' order.
            If BSbldfeld(i).iFeldNr = k1 Or BSbldfeld(i).iFeldNr = k2 Then
                j1 = i
                Exit For
            End If
        Next
        ' Default je nach Pfeilerart.
        If j1 > 0 Then
            ' OK ist ein unser Blendrahmen-Feld.
            pbAufnehmen = True
            Call GRZ_bldfeld("I", BSbldfeld(j1).iPtrSeite(1), ptUmriss, BS1bldfelds, " ", 0, 0, 0, False)
            ' Bei Stulp- und Kämpferfeldern kann der Umriss noch an der 
            ' (x,y)-Achse in Einbaurichtung auf Rechteck erweitert werden.
            If (Asc_C(BSfeldueb(piFeldNr).hz) And 3) > 0 Then
                If Asc_C(BSfeldueb(piFeldNr).fflg(1)) > 0 Then
                    ' Abschnitte zwischen Pfeiler- und Feldbegrenzung durchsuchen.
                    If lIstZeiger Then
                        ptUmriss.ey = Fliegengitter_BldStulpFeld_Achse("3", piFeldNr, ptUmriss.ey)
                    Else
                        ptUmriss.ax = Fliegengitter_BldStulpFeld_Achse("1", piFeldNr, ptUmriss.ax)
                    End If
                End If
                If Asc_C(BSfeldueb(piFeldNr).fflg(2)) > 0 Then
                    ' Abschnitte zwischen Pfeiler- und Feldbegrenzung durchsuchen.
                    If lIstZeiger Then
                        ptUmriss.ay = Fliegengitter_BldStulpFeld_Achse("7", piFeldNr, ptUmriss.ay)
                    Else
                        ptUmriss.ex = Fliegengitter_BldStulpFeld_Achse("5", piFeldNr, ptUmriss.ex)
                    End If
                End If
            End If
        End If

        csFehlerzeile = iFehlerzeile

    End Sub

    ''' <summary>
    ''' Rebuilds BSbereichJ. It uses either the default evaluation, when the first entry names a
    ''' default, or every pending entry, with four bases: glass extents, the field's outer outline,
    ''' its inner outline, or the entry's own width and height.
    ''' </summary>
    Public Sub Jalousie_EingabeAuswerten()

        Const CS1_ROUT As Integer = 6080058
        Dim iFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = CS1_ROUT

        Dim i As Short
        Dim j As Short
        Dim OK As Boolean
        Dim tu As New echtkoord

        ' Bereiche loeschen
        BSallgJ(0).iBer = 0
        ReDim BSbereichJ(1)
        Utility.Initialize(BSbereichJ)

        If BSeinJ(1).iDefault > 0 Then ' Default-String
            SSJsys(BSallgJ(0).iSys).iDefaultAusEingabe = BSeinJ(1).iDefault
            Call Jalousie_DefaultAuswerten()
            SSJsys(BSallgJ(0).iSys).iDefaultAusEingabe = 0
        Else
            ' laufende Eingabe
            For j = 1 To BSallgJ(0).iEin
                ' The matchers used here set their flag to False themselves, and the reset before
                ' the Select also covers basis values outside 0 to 3.
                OK = False
                Select Case BSeinJ(j).iVermBasis
                    Case 0 ' Bezug auf Glas
                        Call Jalousie_EingabeAuswerten_Glas(j, i, OK)
                        If OK Then
                            tu = Jalousie_Glas_Minmax(i)
                        End If

                    Case 1 ' Bezug auf Flaechenelement ohne Glas
                        Call Jalousie_EingabeAuswerten_FlgAussen(j, i, OK)
                        If OK Then
                            ' Bases 1 and 2 read the same field pointer and differ only in the
                            ' side letter, "A" or "I", passed to GRZ_feld.
                            Call GRZ_feld(BSfeldueb(i).fptr(1), tu, BS1felds, "A", " ", 0, 0, 0, False)
                        End If

                    Case 2 ' Bezug auf Flaechenelement mit Glas
                        Call Jalousie_EingabeAuswerten_FlgInnen(j, i, OK)
                        If OK Then
                            Call GRZ_feld(BSfeldueb(i).fptr(1), tu, BS1felds, "I", " ", 0, 0, 0, False)
                        End If
                    Case 3 ' Bezug auf ohnePfeiler
                        OK = True ' Keine Vorauswertung notwendig
                        tu.ax = 0
                        tu.ex = BSeinJ(j).eKorrBrHo(0)
                        tu.ay = 0
                        tu.ey = BSeinJ(j).eKorrBrHo(1)
                        ' Like basis 2 for the other table, basis 3 has no element behind it, so
                        ' its region index is 0.
                        i = 0

                End Select

                If OK Then
                    With BSeinJ(j)
                        Call Jalousie_Aufnehmen(j, i, .iIdNr, tu, 0, 0)
                    End With

                End If
            Next

        End If

        ' Eingaben geloescht
        BSallgJ(0).iEin = 0

        csFehlerzeile = iFehlerzeile

    End Sub

    ''' <summary>
    ''' Finds the field by ebene and rang, then counts along its glass ring from gptr(1) via wptr
    ''' until the count equals id number 2. That glass is accepted only if its kz has bit 128 set.
    ''' </summary>
    Public Sub Jalousie_EingabeAuswerten_Glas(ByRef piIdxEin As Short, ByRef piIdx As Short, ByRef pbAufnehmen As Boolean)

        Const CS1_ROUT As Integer = 6080060
        Dim iFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = CS1_ROUT

        pbAufnehmen = False

        ' Schauen, ob es das Feld gibt.
        Dim i As Short = ALLG_FeldAusEbeneRang(StringTools.Chr(BSeinJ(piIdxEin).iIdNr(0)), StringTools.Chr(BSeinJ(piIdxEin).iIdNr(1)))
        If i > 0 Then
            ' Feld gefunden. Den Zaehler nachziehen und das Glas in der Kette des Feldes suchen, bis Zaehler passt.
            Dim j1 As Short = 0
            Dim k As Short = BSfeldueb(i).gptr(1)
            Dim k1 As Short = k
            If k1 > 0 Then
                Do
                    ' Counting starts at 1, so an id number 2 of 3 picks the third glass. A value
                    ' of 0, or one larger than the ring, never matches and the walk stops back at
                    ' the start.
                    j1 = j1 + 1
                    If j1 = BSeinJ(piIdxEin).iIdNr(2) Then
                        ' Glaszaehler passt.
                        If (Asc_C(BSglas(k1).kz) And 128) > 0 Then
                            ' Nun ist es ein richtiges Glas.
                            pbAufnehmen = True
                            piIdx = k1
                        End If
                        Exit Do
                    End If
                    k1 = BSglas(k1).wptr
                Loop While k1 <> k
            End If
        End If

        csFehlerzeile = iFehlerzeile

    End Sub

    ''' <summary>
    ''' Accepts the field named by id numbers 0 and 1 only when ALLG_Feld_Rechteck with argument 4
    ''' succeeds. Its index then serves as the region's element.
    ''' </summary>
    Public Sub Jalousie_EingabeAuswerten_FlgAussen(ByRef piIdxEin As Short, ByRef piIdx As Short, ByRef pbAufnehmen As Boolean)

        Const CS1_ROUT As Integer = 6080062
        Dim iFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = CS1_ROUT

        pbAufnehmen = False

        ' Schauen, ob es das Feld gibt.
        Dim i As Short = ALLG_FeldAusEbeneRang(StringTools.Chr(BSeinJ(piIdxEin).iIdNr(0)), StringTools.Chr(BSeinJ(piIdxEin).iIdNr(1)))
        If i > 0 Then
            If ALLG_Feld_Rechteck(i, 4) Then
                ' Ist ein Rechteckfeld.
                piIdx = i
                pbAufnehmen = True
            End If
        End If

        csFehlerzeile = iFehlerzeile

    End Sub

    ''' <summary>
    ''' Same as the previous check, except that ALLG_Feld_Rechteck is called with argument 1.
    ''' </summary>
    Public Sub Jalousie_EingabeAuswerten_FlgInnen(ByRef piIdxEin As Short, ByRef piIdx As Short, ByRef pbAufnehmen As Boolean)

        Const CS1_ROUT As Integer = 6080064
        Dim iFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = CS1_ROUT

        pbAufnehmen = False

        ' Schauen, ob es das Feld gibt.
        Dim i As Short = ALLG_FeldAusEbeneRang(StringTools.Chr(BSeinJ(piIdxEin).iIdNr(0)), StringTools.Chr(BSeinJ(piIdxEin).iIdNr(1)))
        If i > 0 Then
            If ALLG_Feld_Rechteck(i, 1) Then
                ' Ist ein Rechteckfeld.
                piIdx = i
                pbAufnehmen = True
            End If
        End If

        csFehlerzeile = iFehlerzeile

    End Sub

    ''' <summary>
    ''' Decides how BSbereichJ is brought up to date. Existing regions not built as defaults only
    ''' get their outlines refreshed; otherwise pending entries are evaluated, or the defaults when
    ''' there are none.
    ''' </summary>
    Public Sub Jalousie_Auswerten()

        Const CS1_ROUT As Integer = 6080066
        Dim iFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = CS1_ROUT

        If BSallgJ(0).iBer > 0 And Not BSallgJ(0).bDefault Then
            ' Im Defaultfall immer neu auswerten, weil Bereiche von Eingabe zu Eingabe veraendert werden koennen.
            ' Bereits ausgewertet. Nur Umriss anpassen.
            Call Jalousie_UmrissUpdaten()
        Else
            ' Neu auswerten, weil Eingabe vorliegt oder Default angefordert.
            If BSallgJ(0).iEin > 0 Then
                Call Jalousie_EingabeAuswerten()
            Else
                Call Jalousie_DefaultAuswerten()
            End If
        End If

        csFehlerzeile = iFehlerzeile

    End Sub

    ''' <summary>
    ''' Makes two passes over the regions. The first marks with "F" every region whose glass or
    ''' field index lies beyond its array, or whose glass itself carries "F". The second recomputes
    ''' the outline of each unmarked region in the same way the input evaluation derives it.
    ''' </summary>
    Public Sub Jalousie_UmrissUpdaten()

        Const CS1_ROUT As Integer = 6080068
        Dim iFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = CS1_ROUT

        Dim j As Short

        For j = 1 To BSallgJ(0).iBer
            If BSbereichJ(j).sKz <> "F" Then
                Select Case BSbereichJ(j).iVermBasis
                    Case 3 ' Bezug auf ohnePfeiler
                        Continue For

                    Case 0 ' Bezug auf Glas
                        ' The bounds check comes first, so the glass marker is read only for
                        ' indices that still exist.
                        If BSbereichJ(j).iIdx > UBound(BSglas) Then
                            BSbereichJ(j).sKz = "F"
                        Else
                            If BSglas(BSbereichJ(j).iIdx).kz <> "F" Then
                                ' Das alte Glas lebt noch.
                            Else
                                BSbereichJ(j).sKz = "F"
                            End If
                        End If
                    ' Field-based regions are checked only against the array bound, and a field
                    ' that still exists keeps its region.
                    Case 1, 2 ' Bezug auf Flaechenelement mit oder ohne Glas
                        If BSbereichJ(j).iIdx > UBound(BSfeldueb) Then
                            BSbereichJ(j).sKz = "F"
                        Else
                            ' Nichts veraendert.
                        End If
                End Select
            End If
        Next

        ' Because the marking pass runs first, no outline is fetched through an index that now
        ' lies beyond the bound of BSglas or BSfeldueb.
        For j = 1 To BSallgJ(0).iBer
            ' alle jalousiebereiche
            If BSbereichJ(j).sKz <> "F" Then
                Select Case BSbereichJ(j).iVermBasis
                    Case 3 ' Bezug auf ohnePfeiler
                        Continue For

                    Case 0 ' Bezug auf Glas
                        ' Glass regions take the extents from Jalousie_Glas_Minmax again, while
                        ' basis 3 regions keep the outline they were given.
                        BSbereichJ(j).tUmriss = Jalousie_Glas_Minmax(BSbereichJ(j).iIdx)
                    Case 1 ' Bezug auf Flaechenelement ohne Glas
                        Call GRZ_feld(BSfeldueb(BSbereichJ(j).iIdx).fptr(1), BSbereichJ(j).tUmriss, BS1felds, "A", " ", 0, 0, 0, False)
                    Case 2 ' Bezug auf Flaechenelement mit Glas
                        Call GRZ_feld(BSfeldueb(BSbereichJ(j).iIdx).fptr(1), BSbereichJ(j).tUmriss, BS1felds, "I", " ", 0, 0, 0, False)
                End Select
            End If
        Next

        csFehlerzeile = iFehlerzeile

    End Sub

End Module
