Imports Telbetra.Construction.Types
Imports Telbetra.Construction.Text
Imports Telbetra.Construction.Utility
Partial Module erf259
    Const klModul As Int16 = 6089
    Const klModulID As Int32 = 6089000

    ''' <summary>
    ''' Builds the corners of the outer contour in the order block sides, coupling posts, wall
    ''' lines. Every table grows through ReDim Preserve, and its counter (anztab, kbe, kbes, iKr,
    ''' anznorm) is the last valid index.
    ''' </summary>
    Public Sub MBPF_eckenausKopplung(ByRef BS0z As Tzaehler, _
                                    ByRef BS0zwbld As Tzwblendrahmen(), _
                                    ByRef BS0prs As Tprs(), _
                                    ByRef BS0iverb As Tiverbindung(), _
                                    ByRef BS0kz As Tkpzaehler, _
                                    ByRef BS0koppkopie As Tkopplungkopie(), _
                                    ByRef BS0kopprep As TkopplungReparatur(), _
                                    ByRef kbe As Int16, _
                                    ByRef kbecke As tEcke(), _
                                    ByRef kbes As Int16, _
                                    ByRef kbeckseite As Teckseite(), _
                                    ByRef anzbld As Int16, ByRef anztab As Int16, ByRef seitentab() As Int16, _
                                    ByRef ptAussendat() As aussendat, _
                                    ByRef anznorm As Int16, ByRef normY() As Single)

        'über kbecke und kbeckseite werden die Ecken, die an Seiten und Pfosten
        'liegen, ermittelt

        Dim iFehlerzeileAlt As Int32 = csFehlerzeile
        ' Own error line code for this routine (klModulID + 2). The caller's value is put back at
        ' the end, but only on a normal exit.
        csFehlerzeile = 6089002

        Dim ptEcheteilung As New echtkoord

        Dim dblBloeck As Single

        Dim sEckZeile As String = String.Empty
        Dim pf As Int16, e As Int16, zz As Int16
        Dim n As Int16, i As Int16, i0 As Int16, j As Int16, k As Int16, t1 As Int16, t2 As Int16
        Dim x1 As Single, xd As Single, xw As Single, y1 As Single, dx As Single, fin As Boolean
        Dim iSeite As Int16 = 0
        Dim iBloeck As Int16 = 0
        Dim iPfosten As Int16 = 0
        Dim idind As Int16 = 0
        Dim nnn As Int16

        'Abarbeitung der Außendaten----------------------------------------------
        '   Verlauf
        '       1.) Außenseiten der Blöcke
        '       2.) Kopplungsseiten
        '       3.) WandPfosten----------------
        '           Absatz 7.2.95
        '       4.) Dreiecke-------------------
        '           Absatz 29.9.95
        '
        '       Abarbeitung schrittweise je Seite aber parallel
        '           --> 1. Außenseitendaten
        '               2. kopplungsseite
        '               3. WandPfeiler
        'Diese Reihenfolge der Sortierung muß vom Server in die Kette einsortiert
        'werden, 1,2,3....3,2,1
        '          1,2,3...2,1

        '1.) Suche nach den Außenseiten von Blöcken-------------------------'

        For iSeite = 1 To BS0z.zwbld
            ' Block sides with flag bit &H2 in kz are left out of the outer side table.
            If (Asc_C(BS0zwbld(iSeite).kz) And (&H2)) <> &H2 Then
                anztab = anztab + 1
                'dynamische Anpassung der Aussendatentabelle
                ReDim Preserve seitentab(0 To anztab)
                seitentab(anztab) = iSeite
                'dynamische Anpassung der Aussendatentabelle
                ReDim Preserve ptAussendat(0 To anztab)
                Initialize(Of aussendat)(ptAussendat)
                ptAussendat(anztab).typ = "l"c
                ptAussendat(anztab).typ = BS0zwbld(iSeite).typ
                ptAussendat(anztab).ptr = BS0zwbld(iSeite).ptr
                ptAussendat(anztab).koord = BS0zwbld(iSeite).aussen.Clone()
            End If
        Next

        'Übergang und DreieckeBehandeln - 29.9.95
        anzbld = anztab


        '3.1.Vergabe von Wandpfosten-Seiten ein-----------------------------'
        'dazu müssen die Grenzen des wandes auch in den ecken ausgegeben werden.
        '(bei 3-Ecken verschaerfen)
        'Grund: die Blöcke müssen, da die Aussenseiten grenzen voreinander stehen,
        'weiter eingerückt werden als die Abgebildeten im Plan


        If anzbld > 1 Then
            For n = 1 To anztab
                'nach links
                i = n + 1
                ' Wraps around so that the last block side meets the first and the ring is closed.
                ' With anztab = 3, side 3 is paired with side 1.
                If (i > anztab) Then i = 1
                '1 neue Ecke in kbecke ablegen
                kbe = kbe + 1
                'dynamische Anpassung der Ecken-Tabelle
                ReDim Preserve kbecke(0 To kbe)
                Initialize(Of tEcke)(kbecke)
                ' Definition der Ecke
                kbecke(kbe).x = BS0zwbld(seitentab(n)).aussen.ex
                kbecke(kbe).y = BS0zwbld(seitentab(n)).aussen.ey
                kbecke(kbe).anz = 2
                '2 Seiten an die neue Ecke legen
                kbes = kbes + 2
                'dynamische Anpassung der Eckseiten-Tabelle
                ReDim Preserve kbeckseite(0 To kbes)
                Initialize(Of Teckseite)(kbeckseite)
                ' The corner lies at the end point of side n, so n joins it as its end ("E") and
                ' the next side i as its start ("A").
                kbeckseite(kbes - 1).enr = kbe
                kbeckseite(kbes - 1).snr = n
                kbeckseite(kbes - 1).vb = "E"
                kbeckseite(kbes).enr = kbe
                kbeckseite(kbes).snr = i
                kbeckseite(kbes).vb = "A"

            Next

        End If


        '2.) Kopplungsseiten-Außenendpunkte verarbeiten---------------------'

        For iBloeck = 1 To BS0z.PRS

            'hier wird auch die Pfosten ausgegeben, die zwischen den ECken eine
            'Wand-Pfosten stehe
            '5.2.1996

            ' Prüfen, ob die Pfosten angezeigt werden soll.
            ' Wenn ja, dann die nötigen Werte in die seitentab eintragen
            ' B: wird nicht erkannt, da die dinger auf der linken sind
            If (Asc_C(BS0prs(iBloeck).kz) And (&H4)) = (&H4) Then


                anztab = anztab + 1
                'dynamische Anpassung der SeitenTabelle
                ReDim Preserve seitentab(0 To anztab)
                ' Post entries are stored as 1000 + post number. Values below 1000 are block side
                ' numbers, and the check on k further down depends on that split.
                seitentab(anztab) = 1000 + iBloeck
                'dynamische Anpassung der AussendatenTabelle
                ReDim Preserve ptAussendat(0 To anztab)
                Initialize(Of aussendat)(ptAussendat)
                ptAussendat(anztab).typ = "l"   ' mit Linien aufgebaut
                ptAussendat(anztab).ptr = 0
                'Pfosten in den Aussendaten eintragen
                ptAussendat(anztab).koord.ax = BS0iverb(BS0prs(iBloeck).vbptr(1)).x(1)
                ptAussendat(anztab).koord.ay = BS0iverb(BS0prs(iBloeck).vbptr(1)).y(1)
                ptAussendat(anztab).koord.ex = BS0iverb(BS0prs(iBloeck).vbptr(2)).x(1)
                ptAussendat(anztab).koord.ey = BS0iverb(BS0prs(iBloeck).vbptr(2)).y(1)

                fin = True
                If Vonrechtsoderlinks("O", 0, BS0iverb(BS0prs(iBloeck).vbptr(1)).x(1), _
                    BS0iverb(BS0prs(iBloeck).vbptr(1)).y(1), _
                    BS0iverb(BS0prs(iBloeck).vbptr(2)).x(1), _
                    BS0iverb(BS0prs(iBloeck).vbptr(2)).y(1), _
                    BS0iverb(BS0prs(iBloeck).vbptr(1)).x(2), _
                    BS0iverb(BS0prs(iBloeck).vbptr(1)).y(2)) = -1 Then
                    ' Pfosten links liegend
                    fin = False
                End If

                'Test auf Kopplung oder Elemente des Hauptblocks
                If (Asc_C(BS0prs(iBloeck).kz) And (&H80)) = (&H80) Then
                    ' wenn mit Pfosten Paarung, dann irgendwo in der Tabelle entsprechende Punkte raussuchen
                    If fin Then
                        ' Only a result of 0 adds a second side from the x(2)/y(2) points. Any
                        ' other result puts the post into the repair table instead.
                        If Schnittlinielinie(BS0iverb(BS0prs(iBloeck).vbptr(1)).x(1), _
                                        BS0iverb(BS0prs(iBloeck).vbptr(1)).y(1), _
                                         BS0iverb(BS0prs(iBloeck).vbptr(2)).x(1), _
                                         BS0iverb(BS0prs(iBloeck).vbptr(2)).y(1), _
                                         BS0iverb(BS0prs(iBloeck).vbptr(1)).x(2), _
                                         BS0iverb(BS0prs(iBloeck).vbptr(1)).y(2), _
                                         BS0iverb(BS0prs(iBloeck).vbptr(2)).x(2), _
                                         BS0iverb(BS0prs(iBloeck).vbptr(2)).y(2), _
                                         xd, xw, False) = 0 Then

                            'ist der Pfosten eine KopplungsSeite, dann anlegen in Tab
                            anztab = anztab + 1
                            'dynamische Erweiterung der SeitenTabelle
                            ReDim Preserve seitentab(0 To anztab)
                            seitentab(anztab) = 1000 + MBPF_kopplungskopie(iBloeck, BS0kz.kpk, BS0koppkopie)
                            'dynamische Erweiterung der AussendatenTabelle
                            ReDim Preserve ptAussendat(0 To anztab)
                            Initialize(Of aussendat)(ptAussendat)
                            ptAussendat(anztab).typ = "l" ' mit Linien aufgebaut
                            ' ptr = -1 marks a coupling side. The loop at zz recognises it, maps
                            ' the copy number back to the post and resets ptr to 0 afterwards.
                            ptAussendat(anztab).ptr = -1  ' Kopplung
                            'Pfosten in die Aussendaten eintragen
                            ptAussendat(anztab).koord.ax = BS0iverb(BS0prs(iBloeck).vbptr(1)).x(2)
                            ptAussendat(anztab).koord.ay = BS0iverb(BS0prs(iBloeck).vbptr(1)).y(2)
                            ptAussendat(anztab).koord.ex = BS0iverb(BS0prs(iBloeck).vbptr(2)).x(2)
                            ptAussendat(anztab).koord.ey = BS0iverb(BS0prs(iBloeck).vbptr(2)).y(2)
                        Else
                            'Koppelpfosten am Defektplatz (Winkelkopplung)
                            'Absatz 7.2.95
                            BS0kz.iKr = BS0kz.iKr + 1
                            'dynamische Anpassung der Defekttabelle
                            ReDim Preserve BS0kopprep(0 To BS0kz.iKr)
                            Initialize(Of TkopplungReparatur)(BS0kopprep)
                            BS0kopprep(BS0kz.iKr).iPnr = iBloeck
                            ' anztab was not raised in this branch, so ptAussendat(anztab) is
                            ' still the wall post entry made for this iBloeck above, with its
                            ' first end points.
                            BS0kopprep(BS0kz.iKr).tKoord = ptAussendat(anztab).koord.Clone()

                            BS0kopprep(BS0kz.iKr).iSnr(0) = BS0iverb(BS0prs(iBloeck).vbptr(1)).tnr(1)
                            BS0kopprep(BS0kz.iKr).iSnr(1) = BS0iverb(BS0prs(iBloeck).vbptr(2)).tnr(1)

                        End If
                    End If
                End If
            End If
        Next

        'die Seitentabelle weiterverarbeiten
        'der linke Pfosten einer Verrundung muß herausgesucht und verarbeitet werden.
        'Nach DBS3.detabk sind die entsprechenden Punkte über die gleichen
        ' blocknummern, die anstatt bei 998 (vor Kopie) bei 1000 abzulegen sind
        i0 = anztab
        ' i0 fixes the upper bound so that entries added later, at the wall lines, are never taken
        ' as posts here. Only ptr = 0 entries hold 1000 + post number, so the subtraction below is
        ' valid only for them.
        For n = (anzbld + 1) To i0
            ' aussenrechnung erfolgte bei der blocksuche, also hier nicht doppelt
            ' übergang und Dreieckeintragen 
            'Absatz 29.9.95


            If ptAussendat(n).ptr = 0 Then
                pf = seitentab(n) - 1000
                'Suche nach den Pfosten und ECKEN in der Normierung
                If BS0prs(pf).koord.ay = BS0prs(pf).koord.ey Then
                    'Realtest
                    For e = 1 To anznorm
                        ' Exact Single comparison, so a height that differs only by rounding gets
                        ' its own entry.
                        If normY(e) = BS0prs(pf).koord.ay Then Exit For
                    Next
                    'neue Normierung wenn sie noch nicht vorhanden ist
                    If e > anznorm Then
                        anznorm = anznorm + 1
                        ReDim Preserve normY(0 To anznorm)
                        normY(anznorm) = BS0prs(pf).koord.ay
                    End If

                End If
            End If
        Next n


        For e = 1 To anznorm
            ' The +50 shift applies to every entry from 1 to anznorm, including those that were
            ' already in normY on entry.
            normY(e) = normY(e) + 50
        Next e


        '3.2 Wdps.cla Außendaten
        For zz = (anzbld + 1) To i0

            'Aufzeichnung der Kopplungspfeiler
            pf = seitentab(zz) - 1000
            If ptAussendat(zz).ptr = -1 Then   ' Wandkoppel-Dat
                ' Coupling entries hold 1000 + copy number, so the copy is mapped back to its
                ' post, and the second end points (tnr(2)) are used instead of tnr(1).
                pf = MBPF_pfostenausKopie(pf, BS0kz.kpk, BS0koppkopie)
                t1 = BS0iverb(BS0prs(pf).vbptr(1)).tnr(2)
                t2 = BS0iverb(BS0prs(pf).vbptr(2)).tnr(2)

                ptAussendat(zz).ptr = 0
            Else
                t1 = BS0iverb(BS0prs(pf).vbptr(1)).tnr(1)
                t2 = BS0iverb(BS0prs(pf).vbptr(2)).tnr(1)
            End If
            'suche und anfügen der punkte
            k = MBPF_kopplungssatznr("A", pf, t1, BS0prs, BS0kz.kpk, BS0koppkopie)
            idind = ALLG_indexausSeitentab(k, anztab, seitentab)
            ' Fallback: look up t1 itself, but only when it is a post number (above 1000) and
            ' differs from k, since otherwise the same lookup would repeat.
            If idind = 0 Then
                ' Same fallback for the end side, with t2.
                If t1 > 1000 And k <> t1 Then idind = ALLG_indexausSeitentab(t1, anztab, seitentab)
            End If
            ALLG_EckeausInnenteil("A", zz, _
                                   kbe, kbecke, kbes, kbeckseite, _
                                   idind, _
                                   ptAussendat(zz).koord.ax, ptAussendat(zz).koord.ay)
            'eckenpunkt suchen
            k = MBPF_kopplungssatznr("E", pf, t2, BS0prs, BS0kz.kpk, BS0koppkopie)
            idind = ALLG_indexausSeitentab(k, anztab, seitentab)
            If idind = 0 Then
                If t2 > 1000 And k <> t2 Then idind = ALLG_indexausSeitentab(t2, anztab, seitentab)
            End If
            ALLG_EckeausInnenteil("E", zz, _
                                    kbe, kbecke, kbes, kbeckseite, _
                                    idind, _
                                    ptAussendat(zz).koord.ex, ptAussendat(zz).koord.ey)
        Next

        'etnr nicht vorhandener Punkte ersetzen, wenn die Blöcke nicht vom Hauptblock
        'abstehen, desgleichen soll die Kopie bei Identität
        For j = 1 To kbes
            k = seitentab(kbeckseite(j).snr)
            If k < 1000 Then
                e = MBPF_identischeSeite(k, BS0prs, BS0kz, BS0koppkopie, BS0kopprep)
                If e > 0 Then
                    For i = 1 To kbes
                        If kbeckseite(i).enr = kbeckseite(j).enr And seitentab(kbeckseite(i).snr) = e Then
                            ' The identical side already sits at this corner, so this side is cut
                            ' loose from it (enr = 0) instead of being listed twice.
                            kbeckseite(j).enr = 0
                            Exit For
                        End If

                    Next
                    ' i is kbes + 1 only when the search found no match. The side is then moved to
                    ' the table index of the identical post entry and marked "D".
                    If i > kbes Then
                        kbeckseite(j).snr = ALLG_indexausSeitentab(e, anztab, seitentab)
                        kbeckseite(j).vb = "D"
                    End If
                End If
            End If
        Next j
        'Absatz 19.3.96 - an die Wand Linie bilden

        For iBloeck = 1 To BS0z.zwbld

            'bei version 1.0 wurden die Kopplungsseiten von
            'M01 veschluckt, das war falsch

            If (Asc_C(BS0zwbld(iBloeck).kz) And &H80) > 0 Then
                ' The For bound is read once in VB, so side entries that ALLG_EckeausInnenteil
                ' adds further down are not visited in this pass.
                For nnn = 1 To kbes
                    If kbeckseite(nnn).snr = iBloeck And kbeckseite(nnn).vb = "E" Then
                        'Setzen der zu testenden Seite s auf blocknummer, des angrenzenden BPRS
                        iPfosten = eckentab(iBloeck).zutr(3).nr

                        ' With flag &H1 the post is replaced by its paired post pnr2, if BSidpp
                        ' lists one.
                        If (Asc_C(BS0prs(iPfosten).kz) And &H1) = &H1 Then
                            'Prüfung ob dieser Block ein Verland (Absatz 22.3.96) ist muß her
                            For idind = 1 To BSiz.idpp
                                If BSidpp(idind).pnr1 = iPfosten Then
                                    iPfosten = BSidpp(idind).pnr2
                                    Exit For
                                End If
                            Next
                        End If

                        ' Exit For leaves the nnn loop, so the remaining "E" sides of this block
                        ' are skipped when the post lacks flag &H4.
                        If (Asc_C(BS0prs(iPfosten).kz) And (&H4)) = 0 Then Exit For
                        'erst mal nur pfosten , Absatz 19.3.96



                        'rechne die beteiligte Seite in kompatibles Format um
                        If StringTools.Chr(Vonrechtsoderlinks("O", Asc(" "), BS0prs(iPfosten).koord.ax, BS0prs(iPfosten).koord.ay, _
                                        BS0prs(iPfosten).koord.ex, BS0prs(iPfosten).koord.ey, _
                                        BS0zwbld(iBloeck).aussen.ex, BS0zwbld(iBloeck).aussen.ey)) = "R" Then
                            ' If the block end point lies right of the post, the coupling copy of
                            ' the post is used instead.
                            iPfosten = MBPF_kopplungskopie(iPfosten, BS0kz.kpk, BS0koppkopie)
                        End If

                        'Bestimme die letzte Ecke 
                        x1 = kbecke(kbeckseite(nnn).enr).x
                        y1 = kbecke(kbeckseite(nnn).enr).y

                        'suche die parallele linie

                        'arbeite auf der Index-ebene, einfacher Index von XXstab nach ptseite(n) holen
                        'rücksuchen
                        idind = ALLG_indexausSeitentab(1000 + iPfosten, anztab, seitentab)
                        ' Vertical post line: the foot keeps the post x and the corner y.
                        If ptAussendat(idind).koord.ax = ptAussendat(idind).koord.ex Then
                            dblBloeck = ptAussendat(idind).koord.ax
                            xd = y1
                        Else
                            ' Horizontal post line: the foot keeps the corner x and the post y.
                            If ptAussendat(idind).koord.ay = ptAussendat(idind).koord.ey Then
                                dblBloeck = x1
                                xd = ptAussendat(idind).koord.ay
                            Else
                                ' Both axis-parallel cases are caught above, so dx here is finite
                                ' and never zero, and the divisions by dx and by the x difference
                                ' are defined.
                                dx = (ptAussendat(idind).koord.ay - ptAussendat(idind).koord.ey) / (ptAussendat(idind).koord.ax - ptAussendat(idind).koord.ex)
                                ' Foot of the perpendicular from the last corner (x1, y1) onto the
                                ' post line with slope dx. With a line from (0,0) to (2,2) and the
                                ' corner at (0,2), dx = 1, so dblBloeck = (0 + 0 + 2 - 0) / 2 = 1
                                ' and xd = 1, which gives the foot (1,1).
                                dblBloeck = (dx * ptAussendat(idind).koord.ax + x1 / _
                                           dx + y1 - ptAussendat(idind).koord.ay) / (dx + 1 / dx)
                                xd = dx * (dblBloeck - ptAussendat(idind).koord.ax) + ptAussendat(idind).koord.ay
                            End If
                        End If

                        'erstelle die ecken und die Eckseiten

                        'anlegen der Eckpunkte auf der Blockseite
                        'Absatz 19.3.96
                        anztab = anztab + 1
                        'dynamische Anpassung der SeitenTabelle
                        ReDim Preserve seitentab(0 To anztab)
                        ' Block sides start at 1 and posts at 1001, so 0 never matches a lookup by
                        ' side or post number.
                        seitentab(anztab) = 0        'kann nie einen gleichen Wert haben
                        ALLG_EckeausInnenteil("A", anztab, _
                                              kbe, kbecke, kbes, kbeckseite, _
                                              iBloeck, _
                                              x1, y1)
                        ' "A" corner at the block end point and "ES" corner at the foot point on
                        ' the post line, both tied to the new table entry.
                        ALLG_EckeausInnenteil("ES", anztab, _
                                              kbe, kbecke, kbes, kbeckseite, _
                                              idind, _
                                              dblBloeck, xd)

                        'Anlegen der Linie
                        'Absatz 19.3.96

                        'erweitere die infos über die linien im Absatz 19.3.96
                        'dynamische Erweiterung der AussendatenTabelle
                        ReDim Preserve ptAussendat(0 To anztab)
                        Initialize(Of aussendat)(ptAussendat)
                        ptAussendat(anztab).typ = "l"   ' mit Linien aufgebaut
                        ptAussendat(anztab).ptr = 0


                    End If

                Next
            End If
        Next

        csFehlerzeile = iFehlerzeileAlt
    End Sub
    ''' <summary>
    ''' Aufgabe: suche den identischen Punktsatz im originaldatensatz wenn er existiert
    '''          nur die altdaten nehmen.
    '''          Schaltet den Koordinatentransfer frei
    '''          Absatz 19.1.96
    '''          wird nur für die Wandpfosten verwendet 
    ''' </summary>
    ''' <param name="snr">Punktnummer</param>
    ''' <remarks> Sprung von erf259 MBPF_eckenausKopplung</remarks>
    Function MBPF_identischeSeite(ByRef snr As Int16, ByRef BS0prs As Tprs(), ByRef BS0kz As Tkpzaehler, ByRef BS0koppkopie As Tkopplungkopie(), BS0kopprep() As TkopplungReparatur) As Int16

        Dim iFehlerzeileAlt As Int32 = csFehlerzeile
        csFehlerzeile = 6089004
        Dim b As Int16
        Dim gltnr As Boolean
        Dim k As Int16

        ' Returns 0 when no BSidbp entry has bldnr = snr, or when its post lacks flag &H4.
        MBPF_identischeSeite = 0
        gltnr = False
        For b = 1 To BSiz.idbp
            'Identität prüfen

            If BSidbp(b).bldnr = snr Then
                'Türnnummer muss stimmen
                If (Asc_C(BS0prs(BSidbp(b).pnr).kz) And (&H4)) > 0 Then

                    'kann auch auf verrutschter tnr basieren
                    'Kontrolle zur Reportmeldung 8346 03.09.1997
                    For k = 1 To BS0kz.iKr
                        If BS0kopprep(k).iPnr = BSidbp(b).pnr Then
                            gltnr = True
                            Exit For
                        End If
                    Next k
                    ' Posts listed in the repair table keep their own number. Otherwise, with flag
                    ' &H8, the coupling copy is returned.
                    If (Asc_C(BS0prs(BSidbp(b).pnr).kz) And (&H8)) = &H8 AndAlso Not gltnr Then
                        MBPF_identischeSeite = 1000 + MBPF_kopplungskopie(BSidbp(b).pnr, BS0kz.kpk, BS0koppkopie)
                    Else
                        MBPF_identischeSeite = 1000 + BSidbp(b).pnr
                    End If
                End If
                ' Only the first entry with a matching bldnr is ever checked.
                Exit For
            End If

        Next b

        csFehlerzeile = iFehlerzeileAlt
    End Function
    ''' <summary>
    ''' Suche nach Kopie eines Blocks, die bei der Reparatur entstanden ist
    ''' </summary>
    ''' <remarks>
    ''' Absatz 19.1.96 Sprung von MBPF_eckenausKopplung, Absatz 11.6.96
    ''' </remarks>
    Function MBPF_kopplungskopie(ByRef pnr As Int16, _
                                ByRef BS0kzkpk As Int16, _
                               ByRef BS0koppkopie As Tkopplungkopie()) As Int16

        Dim iFehlerzeileAlt As Int32 = csFehlerzeile
        csFehlerzeile = 6089006
        Dim k As Int16

        ' Returns pnr unchanged when no copy exists, and the first matching entry wins. With an
        ' entry pnr = 5, knr = 12, 5 gives 12 and 7 gives 7.
        MBPF_kopplungskopie = pnr

        For k = 1 To BS0kzkpk
            If BS0koppkopie(k).pnr = pnr Then MBPF_kopplungskopie = BS0koppkopie(k).knr : Exit For
        Next k

        csFehlerzeile = iFehlerzeileAlt
    End Function
    ''' <summary>
    ''' Returns snr unchanged unless snr is a post number (above 1000) whose post has flag &amp;H80
    ''' and the relevant point of pfnr lies right of it. In that case 1000 + copy number is
    ''' returned.
    ''' </summary>
    Function MBPF_kopplungssatznr(ByRef m As String, _
                                    ByRef pfnr As Int16, _
                                    ByRef snr As Int16, _
                                    ByRef BS0prs As Tprs(), _
                                    ByRef BS0kzkpk As Int16, _
                                    ByRef BS0koppkopie As Tkopplungkopie()) As Int16

        'publik

        'Absatz 19.1.96

        Dim iFehlerzeileAlt As Int32 = csFehlerzeile
        csFehlerzeile = 6089008

        Dim x, y As Single
        Dim sn As Int16
        MBPF_kopplungssatznr = snr

        If snr > 1000 Then
            'etwas genauer suchen, nach dem Pfosten
            sn = snr - 1000
            If (Asc_C(BS0prs(sn).kz) And &H80) = &H80 Then
                'kann auf Pfosten zugegriffen werden, es exisiteren zwei, wir brauchen den der
                'für uns wichtig ist., der andere ist uns egal
                If m = "A" Then
                    'rechtsPunkt- unrelevant
                    x = BS0prs(pfnr).koord.ex
                    y = BS0prs(pfnr).koord.ey
                Else
                    'linksPunkt- unrelevant
                    x = BS0prs(pfnr).koord.ax
                    y = BS0prs(pfnr).koord.ay
                End If

                If StringTools.Chr(Vonrechtsoderlinks("O", Asc(" "), BS0prs(sn).koord.ax, BS0prs(sn).koord.ay, _
                                        BS0prs(sn).koord.ex, BS0prs(sn).koord.ey, x, y)) = "R" Then
                    MBPF_kopplungssatznr = 1000 + MBPF_kopplungskopie(sn, BS0kzkpk, BS0koppkopie)

                End If

            End If

        End If

        csFehlerzeile = iFehlerzeileAlt
    End Function
    Function MBPF_pfostenausKopie(ByRef knr As Int16, _
                                  ByRef BS0kzkpk As Int16, _
                                    ByRef BS0koppkopie As Tkopplungkopie()) As Int16

        Dim iFehlerzeileAlt As Int32 = csFehlerzeile
        csFehlerzeile = 6089010
        Dim k As Int16

        'publik --------------------------------------------------
        'Absatz 19.1.96
        'keine Testung, nur durchreichen

        MBPF_pfostenausKopie = knr
        ' Reverse of MBPF_kopplungskopie: copy number to post. With pnr = 5, knr = 12, 12 gives 5.
        For k = 1 To BS0kzkpk
            If BS0koppkopie(k).knr = knr Then MBPF_pfostenausKopie = BS0koppkopie(k).pnr : Exit For
        Next k

        csFehlerzeile = iFehlerzeileAlt
    End Function


End Module
