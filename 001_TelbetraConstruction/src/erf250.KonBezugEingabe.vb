' Resolves, records and totals reference items held for each modus entry in the global BSfmodus
' and BSfitem tables. KonBezug_EingabeAuswerten_Idx turns a six-value id array piIdNr into an
' index into one of many global tables; the table is chosen by the entry's iBezugsArt and, for
' some kinds, by piWas. KonBezug_Lage maps a one-character direction code, or a line's slope, to
' one of the values 1, 2, 4 or 8. KonBezug_Aufnehmen stores an item in BSfitem and appends it to
' its modus entry's chain through iStartI/iEndeI and iWptr/iZptr. KonBezug_Wertberechnung walks
' those chains and adds the item values into each entry's eWert. Each routine saves the global
' csFehlerzeile, sets its own code and restores the saved value before it returns.
Imports Telbetra.Construction.Types
Imports Telbetra.Construction.Utility
Imports Telbetra.Construction.Text
Partial Public Module erf250

    ' Ermitteln der internen Fitem-Nummer des Bezug-Eingabe-Feldes
    Public Function KonBezug_EingabeAuswerten_Idx( _
        ByVal piIdxFM As Short, ByVal piWas As Short, ByRef piIdNr() As Short _
    ) As Short

        ' Saves the caller's error-location marker and sets this function's own. The saved value
        ' is written back just before the result is returned.
        Dim hiFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6080100

        Dim hiFitem As Short
        Dim hiAnzahl As Short
        Dim i As Short
        Dim hiWert As Short
        Dim hiIdNrBld(5) As Short
        Dim hiZerlLinieAnz As Short
        Dim hiZerlLinie(3) As Short
        Dim hiZerlLinieTyp(3) As Short
        Dim felderf As Short
        Dim gif As Short
        Dim hbool As Boolean
        Dim hiVerbund As Short
        Dim hsFeldNr As String = String.Empty
        ' 0 means "not found". Branches only overwrite it on a match, so an unlisted reference
        ' kind or a failed search returns 0.
        hiFitem = 0

        ' The reference kind of the modus entry decides which table is searched. For kinds 2/3 and
        ' 7/8 the nested Select on piWas picks the table.
        Dim bezart = BSfmodus(piIdxFM).iBezugsArt
        Select Case bezart
            Case 0
                '-----  Auftrag  ----------------------------
                hiFitem = piIdNr(0)  ' der nächste Abs-/Sprossenauftrag sorgt dafür
            Case 1
                '-----  Eröffnungsmaß  ----------------------------------------------------
                If piIdNr(0) > 0 Then
                    ' Searches entries 1..BS1z.bldueb for the first one whose four character
                    ' fields, converted by Asc_C, equal piIdNr(0..3). When piIdNr(0) is 0 the
                    ' search is skipped and 0 is returned.
                    hiAnzahl = BS1z.bldueb
                    i = 1
                    Do While i <= hiAnzahl
                        ' The inner And always evaluates both comparisons of a pair. AndAlso skips
                        ' the second pair when the first pair already fails.
                        If (piIdNr(0) = Asc_C(BS1bldueb(i).webvon) And _
                           piIdNr(1) = Asc_C(BS1bldueb(i).webbis)) AndAlso _
                           (piIdNr(2) = Asc_C(BS1bldueb(i).sebvon) And _
                           piIdNr(3) = Asc_C(BS1bldueb(i).sebbis)) Then
                            hiFitem = i
                            Exit Do
                        End If
                        i += 1
                    Loop
                End If
            Case 2, 3
                '-----  Aufmaß  ----------------------------------------------------
                Select Case piWas
                    Case 3    'Solltiefe
                        ' BS1aufdf is an indirection list into BS1aufd, and zero entries in it are
                        ' skipped. The value returned is the BS1aufd index, not the position in
                        ' BS1aufdf.
                        hiAnzahl = BS1z.aufdf
                        For i = 1 To hiAnzahl
                            If BS1aufdf(i) > 0 Then
                                ' Entries with bit 8 set in kz are excluded. A match needs both
                                ' snr and iSchicht to equal piIdNr(0) and piIdNr(1).
                                If ((Asc_C(BS1aufd(BS1aufdf(i)).kz) And 8) = 0) AndAlso _
                                   ((piIdNr(0) = BS1aufd(BS1aufdf(i)).snr) And (piIdNr(1) = BS1aufd(BS1aufdf(i)).iSchicht)) Then
                                    hiFitem = BS1aufdf(i)
                                    Exit For
                                End If
                            End If
                        Next i

                    Case 4    'Soll Blendrahmentiefe
                        '------  innerhalb eines Blendrahmens innere Bereiche überspringen  ----------------
                        hiAnzahl = BS1z.bld
                        For i = 1 To hiAnzahl
                            ' Skips entries whose fz is "F", whose kz has bit 1 or bit 64 set
                            ' (mask 65), whose jz has bit 1 set, or whose width is not positive.
                            ' Only the remaining entries are compared on snr and the two corner
                            ' codes.
                            If (BS1bld(i).fz <> "F") And _
                            ((Asc_C(BS1bld(i).kz) And 65) = 0) And _
                            ((Asc_C(BS1bld(i).jz) And 1) = 0) And _
                            (BS1bld(i).breite > 0.0) Then
                                If (piIdNr(0) = BS1bld(i).snr) And (piIdNr(1) = Asc_C(BS1bld(i).anfecke)) And _
                                   (piIdNr(2) = Asc_C(BS1bld(i).endecke)) Then
                                    hiFitem = i
                                    Exit For
                                End If
                            End If
                        Next i
                    Case 5    'Soll AusEinlage
                        ' The count comes from BSstpz(1) only, so entries of any other parts list
                        ' are never reached.
                        hiAnzahl = BSstpz(1).iAnzBl   'nur die Standardstückliste durchsuchen
                        For i = 1 To hiAnzahl
                            If ((Asc_C(BSblaustlg(i).jz) And 1) = 0) Then
                                '** BSblaustlg kann zu diesem Zeitpunkt noch nicht vorhanden sein denn Erstellung Auftragstückliste und damit BSblaustlg
                                '   wird nach KBF-Eingabe gemacht, somit Kontrolle ob das FM bereits gelöscht
                                If (piIdNr(0) = BSblaustlg(i).snr) And (piIdNr(1) = Asc_C(BSblaustlg(i).anfecke)) And _
                                   (piIdNr(2) = Asc_C(BSblaustlg(i).endecke)) Then
                                    hiFitem = i
                                    Exit For
                                End If
                            End If
                        Next i
                    Case 6, 8  'Soll Blend/Pfosten-Tiefe, Korrekturbereich usw.
                        ' For these piWas values the first id is returned as the item number as it
                        ' stands, with no table lookup.
                        hiFitem = piIdNr(0)
                    Case 7, 9  'Soll Bl-AusBl
                        hiAnzahl = BSstpz(1).iAnzPf   'nur die Standardstückliste durchsuchen
                        For i = 1 To hiAnzahl
                            ' Entries with bit 2 set in jz are excluded. A match needs ebene, aptr
                            ' and eptr to equal piIdNr(0..2).
                            If ((Asc_C(BSpfaustlg(i).jz) And 2) = 0) Then
                                '** BSpfaustlg kann zu diesem Zeitpunkt noch nicht vorhanden sein denn Erstellung Auftragstückliste und damit BSpfaustlg
                                '   wird nach KBF-Eingabe gemacht, somit Kontrolle ob das FM bereits gelöscht
                                If (piIdNr(0) = BSpfaustlg(i).ebene) And (piIdNr(1) = BSpfaustlg(i).aptr) And _
                                   (piIdNr(2) = BSpfaustlg(i).eptr) Then
                                    hiFitem = i
                                    Exit For
                                End If
                            End If
                        Next i

                    Case 10  'Soll Kopplung
                        ' Only the first coupling whose pnr equals piIdNr(0) is examined. The Exit
                        ' For further down leaves after it, whether or not a sub-position matched.
                        hiAnzahl = BS1kz.kpu
                        For i = 1 To hiAnzahl
                            If piIdNr(0) = BS1koppueb(i).pnr Then
                                If BS1koppueb(i).anzt > 2 Then
                                    hiWert = 0
                                    ' Counts the inner positions of the coupling, leaving out its
                                    ' first and last items. Example: tptr=10, anzt=5 visits
                                    ' felderf 11..13 as positions 1..3, so piIdNr(1)=2 returns 12.
                                    ' When anzt is 2 or less nothing is visited.
                                    For felderf = BS1koppueb(i).tptr + 1 To BS1koppueb(i).tptr + BS1koppueb(i).anzt - 2
                                        hiWert += 1
                                        If piIdNr(1) = hiWert Then
                                            hiFitem = felderf
                                            Exit For
                                        End If
                                    Next felderf
                                End If
                                Exit For
                            End If
                        Next i

                    Case 11  'Soll Malus
                        hiAnzahl = BS1fz.einlf
                        For i = 1 To hiAnzahl
                            If BS1einlf(i) > 0 Then
                                ' (kz And 9) = 1 means bit 1 must be set and bit 8 clear.
                                If ((Asc_C(BS1einl(BS1einlf(i)).kz) And 9) = 1) Then
                                    If (piIdNr(0) = Asc_C(BS1einl(BS1einlf(i)).ebene) And _
                                        piIdNr(1) = Asc_C(BS1einl(BS1einlf(i)).rang)) Then
                                        ' Besides the corner codes and zwnr, iSchicht must match,
                                        ' unless piIdNr(5) is 0, which accepts any layer.
                                        If (piIdNr(2) = BS1einl(BS1einlf(i)).zwnr) And (piIdNr(3) = Asc_C(BS1einl(BS1einlf(i)).anfecke)) And _
                                           (piIdNr(4) = Asc_C(BS1einl(BS1einlf(i)).endecke)) AndAlso _
                                           (piIdNr(5) = 0 Or piIdNr(5) = BS1einl(BS1einlf(i)).iSchicht) Then
                                            hiFitem = BS1einlf(i)
                                            Exit For
                                        End If
                                    End If
                                End If
                            End If
                        Next i

                End Select

            Case 5    'Soll Skizze
                ' For each field, Fliegengitter_IdNr_BldFeld fills hiIdNrBld with that field's
                ' ids. The field matches when ids 0..3 all equal piIdNr(0..3).
                hiAnzahl = BSz.iBldfeld
                For i = 1 To hiAnzahl
                    Call Fliegengitter_IdNr_BldFeld(i, hiIdNrBld)
                    hbool = True
                    For hiWert = 0 To 3   'Bldfelder in drei Teile zerlegt, beginnt bei 0-3
                        If piIdNr(hiWert) <> hiIdNrBld(hiWert) Then
                            hbool = False
                            Exit For
                        End If
                    Next hiWert
                    If hbool Then
                        hiFitem = i
                        Exit For
                    End If
                Next i
            Case 4    'Soll senkrechtes Fliegengitter
                hiAnzahl = BS1fz.iBldfelds
                For i = 1 To hiAnzahl
                    If ((Asc_C(BS1bldfelds(i).sKz) And 1) = 0) Then    'gelöschte Bereiche nicht berücksichtigen
                        ' iErfSeite of the entry points into BSurfelds, whose snr and corner codes
                        ' are compared. The value returned is the BS1bldfelds index i, not gif.
                        gif = BS1bldfelds(i).iErfSeite
                        If (piIdNr(0) = BSurfelds(gif).snr) And _
                        (piIdNr(1) = Asc_C(BSurfelds(gif).anfecke)) And _
                        (piIdNr(2) = Asc_C(BSurfelds(gif).endecke)) Then
                            hiFitem = i
                            Exit For
                        End If
                    End If
                Next i

            Case 6  'Feldbereiche
                ' ALLG_FeldAusEbeneRang turns the two character codes back into a field number,
                ' and that number is the result for this kind.
                hiFitem = ALLG_FeldAusEbeneRang(Chr(piIdNr(0)), Chr(piIdNr(1)))
            Case 7, 8 '7 = Glasleisten, 8 = Winkelhöhe
                Select Case piWas
                    Case 15 'KBF_Glasleiste_abs
                        felderf = ALLG_FeldAusEbeneRang(Chr(piIdNr(0)), Chr(piIdNr(1)))
                        If felderf > 0 Then
                            If (Asc_C(BSfeldueb(felderf).hz) And 64) = 0 Then   'kein Wechsel
                                Dim sFeldtptr As Short, fptr As Short
                                ' The walk starts at the field's Stand pointer in BS1felds. If
                                ' that entry has bit 2 or bit 4 of kz set, Nachfolgerflg with mask
                                ' 6 moves to the next entry, which then becomes the stop point.
                                sFeldtptr = BSfeldueb(felderf).fptr(Einbaulage.Stand)
                                fptr = sFeldtptr
                                If (Asc_C(BS1felds(fptr).kz) And 6) > 0 Then
                                    fptr = Nachfolgerflg(fptr, 6, BS1felds, False)
                                    sFeldtptr = fptr
                                End If
                                ' Walks the successor chain and compares the BSurfelds snr reached
                                ' through the entry's snr, plus both corner codes, with
                                ' piIdNr(2..4).
                                Do
                                    If (piIdNr(2) = BSurfelds(BS1felds(fptr).snr).snr) And _
                                       (piIdNr(3) = Asc_C(BS1felds(fptr).anfecke)) And _
                                       (piIdNr(4) = Asc_C(BS1felds(fptr).endecke)) Then
                                        hiFitem = fptr
                                        Exit Do
                                    Else
                                        fptr = Nachfolgerflg(fptr, 6, BS1felds, False)
                                    End If
                                    ' The loop ends only on a match or on returning to the start
                                    ' entry. It therefore relies on Nachfolgerflg leading back to
                                    ' sFeldtptr.
                                    If fptr = sFeldtptr Then Exit Do
                                Loop

                            End If
                        End If

                    Case 16 'Malus
                        hiAnzahl = BS1fz.einlf
                        For i = 1 To hiAnzahl
                            If BS1einlf(i) > 0 Then
                                ' Mask 137 is 128+8+1, so all three bits must be clear in kz.
                                ' Beyond that, only inserts whose field has bit 64 clear in hz are
                                ' considered.
                                If ((Asc_C(BS1einl(BS1einlf(i)).kz) And 137) = 0) Then
                                    felderf = ALLG_FeldAusEbeneRang(BS1einl(BS1einlf(i)).ebene, BS1einl(BS1einlf(i)).rang)
                                    ' Unlike piWas 11, all six ids must match here, and iSchicht
                                    ' must match exactly, with no wildcard.
                                    If (Asc_C(BSfeldueb(felderf).hz) And 64) = 0 Then    'Kein Wechsel
                                        If (piIdNr(0) = Asc_C(BS1einl(BS1einlf(i)).ebene)) And _
                                           (piIdNr(1) = Asc_C(BS1einl(BS1einlf(i)).rang)) Then
                                            If (piIdNr(2) = BS1einl(BS1einlf(i)).zwnr) And (piIdNr(3) = Asc_C(BS1einl(BS1einlf(i)).anfecke)) _
                                                And (piIdNr(4) = Asc_C(BS1einl(BS1einlf(i)).endecke)) _
                                                And (piIdNr(5) = BS1einl(BS1einlf(i)).iSchicht) Then
                                                hiFitem = BS1einlf(i)
                                                Exit For
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        Next i
                    ' Same search as piWas 16, except that only inserts whose field has bit 64 set
                    ' in hz are accepted.
                    Case 17 'Malus für Wechsel
                        hiAnzahl = BS1fz.einlf
                        For i = 1 To hiAnzahl
                            If BS1einlf(i) > 0 Then
                                If ((Asc_C(BS1einl(BS1einlf(i)).kz) And 137) = 0) Then
                                    felderf = ALLG_FeldAusEbeneRang(BS1einl(BS1einlf(i)).ebene, BS1einl(BS1einlf(i)).rang)
                                    If (Asc_C(BSfeldueb(felderf).hz) And 64) = 64 Then 'Wechsel
                                        If (piIdNr(0) = Asc_C(BS1einl(BS1einlf(i)).ebene)) And _
                                           (piIdNr(1) = Asc_C(BS1einl(BS1einlf(i)).rang)) Then
                                            If (piIdNr(2) = BS1einl(BS1einlf(i)).zwnr) And (piIdNr(3) = Asc_C(BS1einl(BS1einlf(i)).anfecke)) _
                                                And (piIdNr(4) = Asc_C(BS1einl(BS1einlf(i)).endecke)) _
                                                And (piIdNr(5) = BS1einl(BS1einlf(i)).iSchicht) Then
                                                hiFitem = BS1einlf(i)
                                                Exit For
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        Next i

                End Select


            Case 9, 10, 11 ' Scheiben abs/abl/anl
                ' Walks the circular pane chain of the field from gptr(Stand) through BSglas.wptr,
                ' counting from 1, and returns the piIdNr(2)-th pane. Example: piIdNr(2)=3 returns
                ' the pane reached after two wptr steps. If the chain is shorter, the walk comes
                ' back to the start and 0 is returned.
                felderf = ALLG_FeldAusEbeneRang(Chr(piIdNr(0)), Chr(piIdNr(1)))
                If felderf > 0 Then
                    hiWert = 0
                    Dim sFitem = BSfeldueb(felderf).gptr(Einbaulage.Stand)
                    gif = sFitem
                    ' A zero Stand pointer means the field has no panes, so the walk is skipped.
                    If gif > 0 Then
                        Do
                            hiWert = hiWert + 1
                            If hiWert = piIdNr(2) Then
                                hiFitem = gif
                                Exit Do
                            End If
                            gif = BSglas(gif).wptr
                        Loop While gif <> sFitem
                    End If
                End If
            Case 12, 13 'Sicken/Sprossen
                ' Rebuilds the field number string from the first five ids, one Chr per id,
                ' because BSspr.feldnr is compared as text.
                hsFeldNr = String.Empty
                For hiWert = 0 To 4
                    hsFeldNr += Chr(piIdNr(hiWert))
                Next

                ' hiWert now counts matching entries, in table order.
                hiWert = 0
                hiAnzahl = BSz.sprosse
                For i = 1 To hiAnzahl
                    If BSspr(i).kz <> "F" And (Asc_C(BSspr(i).kz) And 32) = 0 Then        'gelöschte Sprossen nicht berücksichtigen
                        'Auf Feldnummer vergleichen
                        If (BSspr(i).feldnr = hsFeldNr) Then
                            ' piIdNr(5) is the 1-based ordinal among the matching, non-deleted
                            ' entries of that field. Entries that are "F" or have bit 32 set are
                            ' not counted.
                            hiWert += 1
                            If hiWert = piIdNr(5) Then
                                hiFitem = i
                                Exit For

                            End If
                        End If
                    End If
                Next
            Case 14, 15      'Gleitlaufbegrenzer (Anschlagmaß, Schienen-Ri)
                '1. obere und unter Schiene getrennt nummeriert
                'Nummerierung auf Ursprung zurückrechnen,
                'bezogen auf die untere oder obere Schiene, wenn einteilig
                'bezogen auf die Helft, die einen Griff hat, wenn zweiteilig und anders

                hiZerlLinieTyp(1) = 1      '1: Am Anfang
                hiZerlLinieTyp(2) = 2      '2: Am Ende
                hiZerlLinieTyp(3) = 4      '4: Beide

                ' hiZerlLinie holds the sJz bits to test for each split type: 3 for type 1, 12 for
                ' type 2, 48 for type 4. Entries with any of those bits set are skipped. piIdNr(5)
                ' selects slot 1, 2 or 3 in both tables.
                hiZerlLinie(1) = 3
                hiZerlLinie(2) = 12
                hiZerlLinie(3) = 48

                ' Nothing is searched unless the two character ids resolve to a field.
                felderf = ALLG_FeldAusEbeneRang(Chr(piIdNr(0)), Chr(piIdNr(1)))
                If felderf > 0 Then
                    hiZerlLinieAnz = piIdNr(5)

                    For i = 1 To BSz.iGllfeld
                        ' Only entries that are not composite, do not have bit 1 of sKz set and
                        ' belong to the resolved field are considered.
                        If BSgllfeld(i).bVerbund = False Then
                            If (Asc_C(BSgllfeld(i).sKz) And 1) = 0 Then
                                If felderf = BSgllfeld(i).iFeldNr Then
                                    ' The running pane number inside the field and that of its
                                    ' partner pane (through giGllGlas) must equal piIdNr(2) and
                                    ' piIdNr(3).
                                    gif = KonBezug_DefaultAuswerten_Gll_LfNrGlas(felderf, BSgllfeld(i).iGlasNr)
                                    hiVerbund = KonBezug_DefaultAuswerten_Gll_LfNrGlas(felderf, giGllGlas(BSgllfeld(i).iGlasNr))
                                    If gif = piIdNr(2) And hiVerbund = piIdNr(3) Then

                                        '** Ersetzt die fehlerhafte Suche des Anfangs der Glasleiste im alten Verfahren
                                        Dim sAnfangSprosse = BSgllfeld(i).iPtrSeite
                                        hiWert = sAnfangSprosse
                                        ' If the starting entry carries the selected type bit, the
                                        ' walk moves one step on first, and that entry becomes the
                                        ' stop point.
                                        If (Asc_C(BSglasleiste(hiWert).sKz) And hiZerlLinieTyp(hiZerlLinieAnz)) > 0 Then
                                            hiWert = NachfolgerGlasleiste(hiWert, hiZerlLinieTyp(hiZerlLinieAnz))
                                            sAnfangSprosse = hiWert
                                        End If
                                        Do
                                            If ((Asc_C(BSglasleiste(hiWert).sJz) And hiZerlLinie(hiZerlLinieAnz)) = 0) Then
                                                If BSgllfelds(BSglasleiste(hiWert).iSnr).iUrSeite = piIdNr(4) Then
                                                    hiFitem = hiWert
                                                    ' Exit For leaves both the Do walk and the outer
                                                    ' loop at once, so the first matching entry is
                                                    ' returned.
                                                    Exit For
                                                End If
                                            End If
                                            hiWert = NachfolgerGlasleiste(hiWert, hiZerlLinieTyp(hiZerlLinieAnz))
                                            If hiWert = sAnfangSprosse Then Exit Do
                                        Loop
                                    End If
                                End If
                            End If
                        End If
                    Next i

                End If

            Case 16, 17, 18, 19, 20, 21 '16 = Sonstiges, 17 = Oberer Blendenlauf, 18 = Unterer Blendenlauf
                '19=Ausfachungsleisten Stulp oben, 20=Ausfachungsleisten Stulp unten, 21=Ausfachungsleisten Stulp links/rechts Zarge
                hiAnzahl = BSrollz(1).iAnzSonst
                For i = 1 To hiAnzahl
                    If BSrollsonst(i).sKz <> "F" Then
                        If (Asc_C(BSrollsonst(i).sKz) = piIdNr(0)) And (BSrollsonst(i).iId = piIdNr(1)) Then
                            hiFitem = i
                            Exit For
                        End If
                    End If
                Next i
            Case 22, 23    'Bereiche  (Kasten)
                Dim hiRollsL(1) As Short   'Linker Rolladen
                Dim hiRollbereich(1) As Kastenbereich    'Die beiden Fensterbereiche
                Dim hiRollNr As Short
                Dim hiAnzKasten As Short
                ' The area list is reset before use. It is filled only when BSrollallg(1) has a
                ' box pointer; otherwise 0 is returned.
                Call Initialize(hiRollbereich)
                If BSrollallg(1).iPtrKasten > 0 Then
                    ' The sort runs first because its results, hiRollNr and hiRollsL, are the
                    ' inputs for building the box areas. The value returned is the position in
                    ' that computed list, not an index into a stored table.
                    Call MBRO_SortierungRolladenbereiche(hiRollNr, hiRollsL)
                    Call MBRO_bestimmeKastenbereiche(hiRollNr, hiRollsL, hiAnzKasten, hiRollbereich, BS1prs, False)
                    hiAnzahl = hiAnzKasten
                    For i = 1 To hiAnzahl
                        If (hiRollbereich(i).iRollberVon = piIdNr(0)) And (hiRollbereich(i).iRollberBis = piIdNr(1)) Then

                            hiFitem = i
                            Exit For
                        End If
                    Next
                End If
            Case 24, 25    'kastenlose Führung
                hiAnzahl = BSrollz(1).iAnzBer
                For i = 1 To hiAnzahl
                    If (BSrollber(i).sKz <> "F") And ((Asc_C(BSrollber(i).sKz) And 2) = 0) Then
                        ' The search stops at the first entry whose left and right ids match. If
                        ' that entry has no iPtrPanzer, 0 is returned even though the ids matched.
                        If (BSrollber(i).iIdL = piIdNr(0)) And (BSrollber(i).iIdR = piIdNr(1)) Then
                            If BSrollber(i).iPtrPanzer > 0 Then
                                hiFitem = i
                            End If
                            Exit For
                        End If
                    End If
                Next i

            Case 26, 27 'Jalousette
                ' The area count is kept in element 0 of BSallgJ. A match needs the four ids to be
                ' equal, and then iVermBasis to equal piIdNr(4).
                hiAnzahl = BSallgJ(0).iBer
                For i = 1 To hiAnzahl
                    If BSbereichJ(i).sKz <> "F" Then
                        hbool = True
                        For hiWert = 0 To 3
                            If piIdNr(hiWert) <> BSbereichJ(i).iIdNr(hiWert) Then
                                hbool = False
                                Exit For
                            End If
                        Next
                        If hbool = True Then
                            If piIdNr(4) = BSbereichJ(i).iVermBasis Then
                                hiFitem = i
                                Exit For
                            End If
                        End If
                    End If
                Next

            Case 28, 29 'Festbereiche Jalousette
                ' Same rule as the previous branch, but applied to the fixed areas, whose count is
                ' kept in BSallgF(0).
                hiAnzahl = BSallgF(0).iBer
                For i = 1 To hiAnzahl
                    If BSbereichF(i).sKz <> "F" Then
                        hbool = True
                        For hiWert = 0 To 3
                            If piIdNr(hiWert) <> BSbereichF(i).iIdNr(hiWert) Then
                                hbool = False
                                Exit For
                            End If
                        Next
                        If hbool = True Then
                            If piIdNr(4) = BSbereichF(i).iVermBasis Then
                                hiFitem = i
                                Exit For
                            End If
                        End If
                    End If
                Next
        End Select

        ' Sets the result before the saved error-location marker is put back.
        KonBezug_EingabeAuswerten_Idx = hiFitem
        csFehlerzeile = hiFehlerzeile

    End Function

    ''' <summary>
    ''' Returns 8, 2, 4 or 1 straight away for codes "5", "7", "1" and "3"/"9". Codes "2", "4", "6"
    ''' and "0" choose between two values by the line's slope. Any other code returns 0.
    ''' </summary>
    Public Function KonBezug_Lage(ByVal psKurs As String, ByVal ptKoord As echtkoord) As Short

        Dim hiFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6080102

        Dim hiErg As Short
        Dim heLinienVergleich As Single

        Select Case psKurs
            Case "5" : hiErg = 8
            Case "7" : hiErg = 2
            Case "1" : hiErg = 4
            Case "3", "9" : hiErg = 1
            Case Else

                ' A horizontal span under 0.1 counts as vertical, and the slope is set to 10 to
                ' avoid dividing by nearly zero. This makes such lines take the steep branch.
                If System.Math.Abs(ptKoord.ex - ptKoord.ax) < 0.1 Then
                    heLinienVergleich = 10.0
                Else
                    heLinienVergleich = System.Math.Abs((ptKoord.ey - ptKoord.ay) / (ptKoord.ex - ptKoord.ax))
                    heLinienVergleich = ALLG_Runden(heLinienVergleich, 3)
                End If

                ' A slope below 1 picks the flatter value. Example: start (0,0), end (10,5) gives
                ' 0.5, so code "2" returns 1; the end (5,10) gives 2, so code "2" returns 4.
                Select Case psKurs
                    Case "2"
                        If heLinienVergleich < 1.0 Then
                            hiErg = 1
                        Else
                            hiErg = 4
                        End If

                    Case "4"
                        If heLinienVergleich < 1.0 Then
                            hiErg = 1
                        Else
                            hiErg = 8
                        End If

                    Case "6"
                        If heLinienVergleich < 1.0 Then
                            hiErg = 2
                        Else
                            hiErg = 8
                        End If

                    Case "0" 'Für Jalousettentrennleiste
                        If heLinienVergleich < 1.0 Then
                            hiErg = 2
                        Else
                            hiErg = 4
                        End If
                End Select
        End Select

        ' Sets the result before the saved error-location marker is put back.
        KonBezug_Lage = hiErg
        csFehlerzeile = hiFehlerzeile

    End Function

    ''' <summary>
    ''' Stores one reference item for modus entry piIdxFM. piIdx, piWas and piLage are kept as
    ''' given, and six ids are copied. The item is appended to the end of that entry's item chain.
    ''' </summary>
    Public Sub KonBezug_Aufnehmen(ByVal piIdxFM As Short, ByVal piWas As Short, ByVal piIdx As Short, ByVal piIdNr() As Short, Optional ByVal piLage As Short = 0)

        Dim hiFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6080104

        Dim items, i As Short

        ' A return of 0 means no free slot was found. BSfitem then grows by one element with ReDim
        ' Preserve, and the new last index is used.
        items = SuchinType_BSfitem()    'freien Eintrag in Bsfitem finden
        If items = 0 Then
            BSkbz.iItem = BSkbz.iItem + 1
            ReDim Preserve BSfitem(BSkbz.iItem)
            Call Initialize(BSfitem)
            items = BSkbz.iItem
        Else
            ' A reused slot is reset through TypeInit before it is filled.
            Call TypeInit(Of TKBFItem)(items, BSfitem)
        End If

        With BSfitem(items)
            .sKz = String.Empty
            .iIdx = piIdx
            .iWas = piWas
            .iLage = piLage

            ' Exactly six ids (indexes 0 to 5) are copied, so piIdNr needs at least six elements.
            For i = 0 To 5
                .iId(i) = piIdNr(i)   'anzahl ids kontrollieren
            Next

            ' iStartI = 0 means the entry has no items yet, so the new item becomes both head and
            ' tail.
            If BSfmodus(piIdxFM).iStartI = 0 Then
                BSfmodus(piIdxFM).iStartI = items
                BSfmodus(piIdxFM).iEndeI = items
            Else
                ' Links the new item after the current tail: the old tail's iWptr points to it,
                ' and its iZptr points back. Example: a chain 3→7 plus a new item 9 gives
                ' 7.iWptr=9, 9.iZptr=7 and iEndeI=9.
                Dim piEndeI As Short = BSfmodus(piIdxFM).iEndeI
                BSfmodus(piIdxFM).iEndeI = items
                BSfitem(piEndeI).iWptr = items
                .iZptr = piEndeI


            End If

        End With

        csFehlerzeile = hiFehlerzeile

    End Sub


    ''' <summary>
    ''' A positive piIdx recomputes only that modus entry. The default 0 recomputes entries
    ''' 1..BSkbz.iModus.
    ''' </summary>
    Public Sub KonBezug_Wertberechnung(Optional ByVal piIdx As Short = 0)

        'Ermitteln die Summe aller Aufmaßwerte pro Fitem
        'ggf. wird mit einem Faktor multipliziert
        'Diese Werte werden mit dem Sollwert verglichen

        Dim hiFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6080106

        Dim i, z, wertS, wertE As Short
        Dim hi2fach As Short

        If piIdx > 0 Then
            wertS = piIdx
            wertE = piIdx
        Else
            wertS = 1
            wertE = BSkbz.iModus
        End If

        For i = wertS To wertE
            ' The total is cleared first, because the loop below only adds to it.
            BSfmodus(i).eWert = 0.0
            If BSfmodus(i).iStartI > 0 Then
                z = BSfmodus(i).iStartI
                Do While z <> 0
                    ' Each item's value comes from KonBezug_Wertberechnung_Item, given the entry
                    ' and item index, the item's rectangle flag, width and height, and six zero
                    ' arguments. The result is also stored back on the item.
                    BSfitem(z).eWert = KonBezug_Wertberechnung_Item(i, z, BSfitem(z).bRechteck, BSfitem(z).eBreite, BSfitem(z).eHoehe, 0, 0, 0, 0, 0, 0)
                    hi2fach = 1     'normaler Multiplikator
                    ' For kinds 2 and 7, when iMassLinie has both bit 1 and bit 2 set, the
                    ' correction eKorrBrHo(0) is subtracted twice for every item.
                    Select Case BSfmodus(i).iBezugsArt
                        Case 2, 7
                            'Mit beiden Linien messen
                            If (((BSfmodus(i).iMassLinie And 1)) > 0 And ((BSfmodus(i).iMassLinie And 2)) > 0) Then
                                hi2fach = 2   '2-fachen Wert abziehen
                            End If
                    End Select
                    ' The correction is taken off once for each item, not once for the total.
                    ' Example: items 30 and 20 with correction 1.5 and both lines set give
                    ' (30−3)+(20−3)=44; with a single line they give 47.
                    BSfmodus(i).eWert = BSfmodus(i).eWert + BSfitem(z).eWert - (hi2fach * BSfmodus(i).eKorrBrHo(0))
                    ' Follows the forward links and stops at an iWptr of 0, which marks the end of
                    ' the chain.
                    z = BSfitem(z).iWptr
                Loop
            End If
        Next i

        csFehlerzeile = hiFehlerzeile

    End Sub

End Module
