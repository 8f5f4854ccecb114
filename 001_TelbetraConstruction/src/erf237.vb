' Derives drilling identities and tangential-transition data from shared module-level tables
' (eckentab, prstab, bldraster, bogentab, mal) and writes the results back into them and into the
' BSiz counters with their BSid* arrays. PRS_identitaet gathers profile-point drillings and sub
' drillings from the corner table, merges sub drillings that share a bldnr, and builds one overlap
' record per profile from corner points sorted by x or y. UMR_tangentialerUebergang marks each
' element whose transition to its successor qualifies with bit 64 of vorrang, groups consecutive
' marked elements, and then calls UMR_TgUebSperrenBogentab, which locks arcs until nothing changes
' and marks unlocked arcs that carry input, as judged by UMR_EingabeBogentab.
' UMR_RechteckInLinienUmsetzen stands apart and splits a single rectangle action into four line
' actions. Each routine keeps the caller's csFehlerzeile, sets its own value and puts the saved
' value back on its normal exit paths.
Imports Telbetra.Construction.Utility
Imports Telbetra.Construction.Text
Imports Telbetra.Construction.Types

Public Module erf237

#Region "Konstanten    ------------------------------------------------------------------"
    Private Const klModul As Short = 6069
    Private Const klModulID As Integer = 6069000
#End Region

#Region "PRIVATE Sub PRS_identitaet(piDummy)  2005-08-04  -----------------------------"
    '--------------------------------------------------------------------------------
    '   Bestimmen der Bohrer Identitaet  
    '
    '
    Public Sub PRS_identitaet(ByRef piDummy As Short)
        Dim ilFz As Integer
        Dim iEcke As Short
        Dim impnr As Integer            '   akt. Profil_Pos
        Dim impnr2 As Integer            '   akt. Profil_Pos
        Dim i As Short
        Dim k As Integer
        Dim li As Integer
        Dim lh As Integer
        Dim j As Integer
        Dim ibldnr As Integer
        Dim ipnr As Integer
        Dim inach As Integer
        Dim ivor As Integer
        Dim ifehler As Short
        Dim lifehler As Integer
        Dim iei As Integer
        Dim ipl As Short
        Dim ifl As Integer
        Dim icont As Boolean
        Dim iPnrEck As Short
        Dim rx As Single
        Dim ry As Single
        Dim iEcklage2 As Short
        Dim iZutr() As Short
        Dim hpe() As hidentpe

        ' The previous csFehlerzeile is held in lifehler and restored on both the early exit and
        ' the final exit below.
        lifehler = csFehlerzeile
        csFehlerzeile = 6069002

        '------------------------ Arbeitsfelder loeschen
        BSiz.idbp = 0
        ' All four counters start at zero and each array is reset to one slot; entries are then
        ' filled from index 1 upward, with each counter holding the highest used index.
        BSiz.idpp = 0
        BSiz.idps = 0
        BSiz.idpe = 0
        ReDim BSidbp(1)
        Initialize(BSidbp)
        ReDim BSidpp(1)
        Initialize(BSidpp)
        ReDim BSidps(1)
        Initialize(BSidps)
        ReDim BSidpe(1)
        Initialize(BSidpe)

        '------------------------ Profile_Punkt_Bohrer ermitteln
        For ilFz = 1 To anzeck
            ' Only zutr entries whose sitz is "F" are handled. If the corner's first two entries
            ' both have kenn "P", a profile-point drilling is recorded in BSidps; otherwise a sub
            ' drilling is recorded in BSidbp.
            For iei = 1 To eckentab(ilFz).anz
                If eckentab(ilFz).zutr(iei).sitz = "F" Then                             '   Zuturkenn: Profilpunktbohrung

                    '------------------------ Passung?
                    If eckentab(ilFz).zutr(1).kenn = "P" AndAlso eckentab(ilFz).zutr(2).kenn = "P" Then

                        '------------------------ aktuelle Profilpunktbohrung bearbeiten
                        BSiz.idps = BSiz.idps + 1
                        ReDim Preserve BSidps(BSiz.idps)
                        Initialize(BSidps)
                        ' bProfileUebernehmen starts True and is cleared only by the search over
                        ' the later entries of this corner further down.
                        BSidps(BSiz.idps).bProfileUebernehmen = True

                        '------------------------  Welcher Profilpunkt aus der Passung?
                        If prstab(eckentab(ilFz).zutr(1).nr).kode Mod 2 = prstab(eckentab(ilFz).zutr(iei).nr).kode Mod 2 Then
                            ' Whichever of zutr(1) and zutr(2) has the same kode parity as the
                            ' current entry's profile becomes impnr, the other becomes impnr2, and
                            ' iPnrEck holds the other one's index; e.g. kodes 3 and 4 with a
                            ' current kode of 5 choose zutr(1), since 3 Mod 2 = 5 Mod 2 = 1.
                            impnr = eckentab(ilFz).zutr(1).nr           '   PNr Profil  
                            impnr2 = eckentab(ilFz).zutr(2).nr          '   PNr LR-Profil
                            iPnrEck = 2                                 '   Index Krit. Punkt (in eckentab)
                            ' erster Punkt ist Profilpunkt
                            BSidps(BSiz.idps).pnr1 = eckentab(ilFz).zutr(1).nr

                            ' iLage1, like iLage2 further down, encodes vb "A" as 1 and any other
                            ' value as 2.
                            If eckentab(ilFz).zutr(1).vb = "A" Then
                                BSidps(BSiz.idps).iLage1 = 1                '   Lage Profilpunkt: A = 1  I = 2
                            Else
                                BSidps(BSiz.idps).iLage1 = 2                '   Lage Profilpunkt: A = 1  I = 2
                            End If
                        Else
                            impnr = eckentab(ilFz).zutr(2).nr           '   PNr Profil
                            impnr2 = eckentab(ilFz).zutr(1).nr          '   PNr LR-Profil
                            iPnrEck = 1                                 '   Index krit. Punkt (in eckentab)
                            ' zweiter Punkt ist Profilpunkt
                            BSidps(BSiz.idps).pnr1 = eckentab(ilFz).zutr(2).nr

                            If eckentab(ilFz).zutr(2).vb = "A" Then
                                BSidps(BSiz.idps).iLage1 = 1                '   Lage Profilpunkt: A = 1  I = 2
                            Else
                                BSidps(BSiz.idps).iLage1 = 2                '   Lage Profilpunkt: A = 1  I = 2
                            End If
                        End If

                        '------------------------ Rechts- oder Linkslage
                        ' von kritischer Ecke durch Profil
                        ' Siehe: Function Vonrechtsoderlinks
                        If eckentab(ilFz).zutr(iPnrEck).vb = "A" Then
                            ' The test point is the other profile's end point when its vb is "A"
                            ' and its start point otherwise. It is judged against the directed
                            ' line from impnr's start (ax, ay) to its end (ex, ey).
                            rx = prstab(impnr2).ex
                            ry = prstab(impnr2).ey
                        Else
                            rx = prstab(impnr2).ax
                            ry = prstab(impnr2).ay
                        End If

                        ' Only a result of -1 is singled out below: it gives iLageDurchLR = 2, and
                        ' every other result gives 1.
                        iEcklage2 = Vonrechtsoderlinks( _
                          "P", 0, _
                          prstab(impnr).ax, prstab(impnr).ay, _
                          prstab(impnr).ex, prstab(impnr).ey, _
                          rx, ry)

                        '------------------------ iLageDurchLR := Lagebez d. Profilpnkt bez auf krit Eck
                        ' == 2  'L'
                        ' != 1  'R'
                        If iEcklage2 = -1 Then    '   Obermass
                            BSidps(BSiz.idps).iLageDurchLR = 2
                        Else
                            BSidps(BSiz.idps).iLageDurchLR = 1
                        End If


                        '------------------------ Lage zweiter Punkt
                        BSidps(BSiz.idps).pnr2 = eckentab(ilFz).zutr(iei).nr             ' Profil 2
                        If eckentab(ilFz).zutr(iei).vb = "A" Then
                            BSidps(BSiz.idps).iLage2 = 1                '   Lage Profilpunkt: A = 1  I = 2
                        Else
                            BSidps(BSiz.idps).iLage2 = 2                '   Lage Profilpunkt: A = 1  I = 2
                        End If

                        '------------------------ weitere Suche nach moeglichen anderen Fertigteilkanten mit
                        ' gleicher Lagebeziehung

                        For j = iei + 1 To eckentab(ilFz).anz
                            ' Each later zutr entry of the same corner is tested against the same
                            ' impnr line, with the end or start point again chosen from that
                            ' entry's own vb.
                            impnr2 = eckentab(ilFz).zutr(j).nr

                            If eckentab(ilFz).zutr(j).vb = "A" Then
                                rx = prstab(impnr2).ex
                                ry = prstab(impnr2).ey
                            Else
                                rx = prstab(impnr2).ax
                                ry = prstab(impnr2).ay
                            End If
                            iEcklage2 = Vonrechtsoderlinks( _
                              "P", 0, _
                              prstab(impnr).ax, prstab(impnr).ay, _
                              prstab(impnr).ex, prstab(impnr).ey, _
                              rx, ry)
                            ' ipl uses the reverse mapping of iLageDurchLR (-1 gives 1 here but 2
                            ' above), so the two are equal exactly when this entry's result and
                            ' the first result differ in being -1 or not. For example, a first
                            ' result of -1 (iLageDurchLR 2) and a result of 1 here (ipl 2) match.
                            ' A match clears bProfileUebernehmen and ends the search.
                            If iEcklage2 = -1 Then
                                ipl = 1
                            Else
                                ipl = 2
                            End If
                            If ipl = BSidps(BSiz.idps).iLageDurchLR Then
                                BSidps(BSiz.idps).bProfileUebernehmen = False
                                Exit For    ' gleiche Seite
                            End If
                        Next

                    Else    '------------------------ Unter_Bohrung
                        '------------------------ aktuelle Unterbohrung bearbeiten
                        i = Asc_C(eckentab(ilFz).zutr(iei).zwischen) \ 10
                        ' The value Asc_C returns for zwischen, integer-divided by 10, selects the
                        ' zutr entry whose nr becomes bldnr; a value of 52 selects zutr(5). The
                        ' current entry's own nr becomes pnr.
                        BSiz.idbp = BSiz.idbp + 1
                        ReDim Preserve BSidbp(BSiz.idbp)
                        Initialize(BSidbp)
                        BSidbp(BSiz.idbp).bldnr = eckentab(ilFz).zutr(i).nr
                        BSidbp(BSiz.idbp).pnr = eckentab(ilFz).zutr(iei).nr

                    End If
                End If
            Next iei
        Next ilFz

        ' With no sub drilling there is nothing to merge or group, so the routine returns with
        ' idpp and idpe still zero, while BSidps keeps what was found above.
        If BSiz.idbp = 0 Then
            csFehlerzeile = lifehler : Exit Sub
        End If


        '------------------------ PRS-Bohrungen (Passung) umspeichern
        For i = 1 To BSiz.idbp
            ' Every pair of sub drillings with the same bldnr yields a BSidpp link from the
            ' earlier entry's pnr to the later entry's pnr; three drillings on one bldnr give
            ' three links.
            For li = i + 1 To BSiz.idbp
                If i <> li And BSidbp(i).bldnr = BSidbp(li).bldnr Then
                    BSiz.idpp = BSiz.idpp + 1
                    ReDim Preserve BSidpp(BSiz.idpp)
                    Initialize(BSidpp)
                    BSidpp(BSiz.idpp).pnr1 = BSidbp(i).pnr
                    BSidpp(BSiz.idpp).pnr2 = BSidbp(li).pnr
                End If
            Next li
        Next i
        For i = 1 To BSiz.idpp
            ' Each link's pnr2 is followed through links whose pnr1 equals it until none matches,
            ' so links (A,B) and (B,C) end as (A,C) and (B,C). The inner For leaves li at idpp + 1
            ' when no link matches, and that ends the Do loop.
            ivor = BSidpp(i).pnr2

            Do
                For li = 1 To BSiz.idpp
                    If BSidpp(li).pnr1 = ivor Then
                        ivor = BSidpp(li).pnr2
                        Exit For
                    End If
                Next li
            Loop While li <= BSiz.idpp

            BSidpp(i).pnr2 = ivor
        Next i

        ' Each sub drilling whose pnr starts a link is moved to that link's resolved end; with
        ' links (A,C) and (B,C), drillings on A and B both end up on C.
        For i = 1 To BSiz.idbp
            For li = 1 To BSiz.idpp
                If BSidpp(li).pnr1 = BSidbp(i).pnr Then
                    BSidbp(i).pnr = BSidpp(li).pnr2
                    Exit For
                End If
            Next li
        Next i

        ' An exchange sort by ascending bldnr, followed by a pass that keeps only the first entry
        ' of each run of equal bldnr. For example, bldnr values 3, 3 and 5 leave the entries for 3
        ' and 5, and idbp becomes 2.
        For i = 1 To BSiz.idbp - 1
            For li = i + 1 To BSiz.idbp
                If BSidbp(li).bldnr < BSidbp(i).bldnr Then
                    Swap(BSidbp(li), BSidbp(i))
                End If
            Next li
        Next i
        i = 1
        For li = 2 To BSiz.idbp
            If BSidbp(li).bldnr <> BSidbp(li - 1).bldnr Then
                i = i + 1
                BSidbp(i) = BSidbp(li).Clone
            End If
        Next li
        ' Entries above the new idbp stay in the array but are no longer counted.
        BSiz.idbp = i

        For i = 1 To BSiz.idpp
            ' Each profile that starts a link has ALLG_SetzeBit applied to its ident with
            ' arguments 1 and 1.
            ALLG_SetzeBit(prstab(BSidpp(i).pnr1).ident, 1, 1)
        Next i

        '------------------------ 09.10.02
        ReDim iZutr(1)
        If BSiz.idbp > 0 Then
            ReDim iZutr(BSiz.idbp)
        End If
        ' iZutr(i) stays 0 until sub drilling i has been placed in an overlap record. Each pass
        ' takes the first unplaced drilling, builds one record for its profile and restarts. That
        ' drilling is itself matched and flagged in the inner loop, so every pass places at least
        ' one drilling, and the loop ends on the first pass that finds none left.
        Do
            icont = True
            ReDim hpe(1)
            Initialize(hpe)
            ipl = 0
            For i = 1 To BSiz.idbp
                If iZutr(i) = 0 Then
                    icont = False
                    ipnr = BSidbp(i).pnr
                    ipl = ipl + 2
                    ReDim Preserve hpe(ipl)
                    Initialize(hpe)
                    ' hpe collects pairs of points. These first two are the profile's corners nr1
                    ' and nr2, tagged with snr = 1000 + profile number so they can be told apart
                    ' from drilling entries; profile 7 gives snr 1007.
                    hpe(ipl - 1).snr = 1000 + ipnr
                    hpe(ipl - 1).enr = prstab(ipnr).nr1
                    hpe(ipl - 1).x = eckentab(prstab(ipnr).nr1).ax
                    hpe(ipl - 1).y = eckentab(prstab(ipnr).nr1).ay
                    hpe(ipl).snr = 1000 + ipnr
                    hpe(ipl).enr = prstab(ipnr).nr2
                    hpe(ipl).x = eckentab(prstab(ipnr).nr2).ax
                    hpe(ipl).y = eckentab(prstab(ipnr).nr2).ay

                    '------------------------ bohrpunkt in die ueberlappung einfuegen
                    For li = 1 To BSiz.idbp
                        If iZutr(li) = 0 Then
                            If BSidbp(li).pnr = ipnr Then
                                ipl = ipl + 2
                                ReDim Preserve hpe(ipl)
                                Initialize(hpe)
                                hpe(ipl - 1).snr = BSidbp(li).bldnr
                                ' Each unplaced drilling on this profile adds the corner before
                                ' its bldnr and the corner at its bldnr, wrapping bldnr 1 to
                                ' corner btz; bldnr 4 adds corners 3 and 4.
                                ifl = BSidbp(li).bldnr - 1
                                If BSidbp(li).bldnr = 1 Then ifl = btz
                                hpe(ipl - 1).enr = ifl
                                hpe(ipl - 1).x = eckentab(ifl).ax
                                hpe(ipl - 1).y = eckentab(ifl).ay
                                ifl = BSidbp(li).bldnr
                                hpe(ipl).snr = BSidbp(li).bldnr
                                hpe(ipl).enr = ifl
                                hpe(ipl).x = eckentab(ifl).ax
                                hpe(ipl).y = eckentab(ifl).ay
                                iZutr(li) = 1
                            End If
                        End If
                    Next li

                    '------------------------ Bohrpunkte falls erforderlich in Ueberlappung einfuegen

                    For li = 1 To BSiz.idpp
                        ' Profiles whose resolved links end on this profile also add their two
                        ' corners, again tagged with 1000 plus their number.
                        If BSidpp(li).pnr2 = ipnr Then
                            ipl = ipl + 2
                            ReDim Preserve hpe(ipl)
                            Initialize(hpe)
                            ifl = BSidpp(li).pnr1
                            hpe(ipl - 1).snr = 1000 + ifl
                            hpe(ipl - 1).enr = prstab(ifl).nr1
                            hpe(ipl - 1).x = eckentab(prstab(ifl).nr1).ax
                            hpe(ipl - 1).y = eckentab(prstab(ifl).nr1).ay
                            hpe(ipl).snr = 1000 + ifl
                            hpe(ipl).enr = prstab(ifl).nr2
                            hpe(ipl).x = eckentab(prstab(ifl).nr2).ax
                            hpe(ipl).y = eckentab(prstab(ifl).nr2).ay
                        End If
                    Next li

                    '------------------------ Ueberlappungen sortieren
                    If (prstab(ipnr).kode Mod 2 = 1) And (prstab(ipnr).kode < 6) Then
                        ' For an odd kode below 6 (1, 3 or 5) the points are exchange-sorted by
                        ' descending y, and every other kode sorts them by ascending x, so hpe(1)
                        ' and hpe(ipl) are the extreme points along that axis.
                        For li = 1 To ipl - 1
                            For lh = li + 1 To ipl
                                If hpe(lh).y > hpe(li).y Then
                                    Swap(hpe(li), hpe(lh))
                                End If
                            Next lh
                        Next li
                    Else
                        For li = 1 To ipl - 1
                            For lh = li + 1 To ipl
                                If hpe(lh).x < hpe(li).x Then
                                    Swap(hpe(li), hpe(lh))
                                End If
                            Next lh
                        Next li
                    End If

                    '------------------------   die Ueberlappungselemente eintragen
                    BSiz.idpe = BSiz.idpe + 1
                    ReDim Preserve BSidpe(BSiz.idpe)
                    Initialize(BSidpe)
                    BSidpe(BSiz.idpe).pnr = ipnr
                    ' Only the first and last sorted points go into the record. An snr above 1000
                    ' marks a profile ("P", with the number recovered by subtracting 1000); any
                    ' other snr is a drilling bldnr ("B").
                    BSidpe(BSiz.idpe).enr1 = hpe(1).enr
                    '------------------------ entweder PNr = pnr+1000
                    If hpe(1).snr > 1000 Then
                        BSidpe(BSiz.idpe).typ1 = "P"c
                        BSidpe(BSiz.idpe).snr1 = hpe(1).snr - 1000
                    Else
                        BSidpe(BSiz.idpe).typ1 = "B"c
                        BSidpe(BSiz.idpe).snr1 = hpe(1).snr
                    End If
                    BSidpe(BSiz.idpe).enr2 = hpe(ipl).enr
                    If hpe(ipl).snr > 1000 Then
                        BSidpe(BSiz.idpe).typ2 = "P"c
                        BSidpe(BSiz.idpe).snr2 = hpe(ipl).snr - 1000
                    Else
                        BSidpe(BSiz.idpe).typ2 = "B"c
                        BSidpe(BSiz.idpe).snr2 = hpe(ipl).snr
                    End If
                    Exit For
                End If
            Next i
        Loop While Not icont

        csFehlerzeile = lifehler
    End Sub

#End Region

#Region "PUBLIC Sub UMR_tangentialerUebergang()  2007-08-28  --------------------------"
    '-------------------------------------------------------------------------------
    '   Bohrplanuebergang tangential klassifizieren
    '   und setzen von bit in bld
    '
    Public Sub UMR_tangentialerUebergang()
        Dim k As Short, pl As Short
        Dim bl As Boolean, bnach As Boolean, gr As Boolean, blfl As Boolean
        Dim kvor As String = ""
        Dim knach As String = ""
        Dim hzfl(2) As String
        Dim ipl1 As Short
        Dim ipl2 As Short
        Dim ng As Short
        Dim igr As Short
        Dim lifehler As Integer
        Dim ifB As Short
        Dim ifV As Short
        Dim ifN As Short
        Dim txt As String
        Dim m As Boolean

        lifehler = csFehlerzeile
        csFehlerzeile = 6069004
        Initialize(hzfl, "")

        For ifB = 1 To btz
            ' iIdxBogen takes the first bogentab entry whose bldrnr is this element; when no arc
            ' matches, it keeps whatever value it already had.
            For k = 1 To CSanzb
                If bogentab(k).bldrnr = ifB Then
                    bldraster(ifB).iIdxBogen = k
                    Exit For
                End If
            Next k
            bl = False

            ' The pair (ifB, ifN), with ifN taken from Nachfolgerbldraster, is the transition
            ' being classified.
            ifN = Nachfolgerbldraster(ifB)
            pl = 1
            ' Each side contributes a letter (kvor, knach) and a digit to hzfl. A set bit 1 in
            ' vorrang gives "l"; then, when the low three bits equal 5, the last ken digit is
            ' rounded up to even, with 7 wrapping to 0 ("3" gives "4"); otherwise the digit is
            ' "o". A ken from the i1…a7 list gives "l" and two alternative digits with pl = 2. Any
            ' other ken gives its first letter and its last digit.
            If (Asc_C(bldraster(ifB).vorrang) And 1) > 0 Then
                kvor = "l"
                If (Asc_C(bldraster(ifB).vorrang) And 7) = 5 Then
                    Select Case Right(bldraster(ifB).ken.ToString(), 1)
                        Case "1", "2" : hzfl(1) = "2"
                        Case "3", "4" : hzfl(1) = "4"
                        Case "5", "6" : hzfl(1) = "6"
                        Case "7", "0" : hzfl(1) = "0"
                    End Select
                Else
                    hzfl(1) = "o"
                End If
                hzfl(2) = hzfl(1)

            ElseIf InStr("i1,a1,i3,a3,i5,a5,i7,a7", bldraster(ifB).ken.ToString()) > 0 Then
                kvor = "l"
                pl = 2

                Select Case bldraster(ifB).ken
                    Case "i1" : hzfl(1) = "2" : hzfl(2) = "3"
                    Case "a1" : hzfl(1) = "7" : hzfl(2) = "0"
                    Case "i3" : hzfl(1) = "4" : hzfl(2) = "5"
                    Case "a3" : hzfl(1) = "1" : hzfl(2) = "2"
                    Case "i5" : hzfl(1) = "6" : hzfl(2) = "7"
                    Case "a5" : hzfl(1) = "3" : hzfl(2) = "4"
                    Case "i7" : hzfl(1) = "0" : hzfl(2) = "1"
                    Case "a7" : hzfl(1) = "5" : hzfl(2) = "6"
                End Select
            Else
                kvor = Left(bldraster(ifB).ken.ToString(), 1)
                hzfl(1) = Right(bldraster(ifB).ken.ToString(), 1)
                hzfl(2) = hzfl(1)
            End If
            ' The letter derived here is the same one the successor derivation yields for this
            ' element, so the later overwrite of sTypTgUeb for ifN stays consistent.
            bldraster(ifB).sTypTgUeb = StringTools.GetChar(kvor)

            If (Asc_C(bldraster(ifN).vorrang) And 1) > 0 Then
                knach = "l"
                ' For the successor, the low three bits must equal 3, and its last ken digit is
                ' rounded down to even ("3" gives "2"); hzfl(2) gets the same appended digit.
                If (Asc_C(bldraster(ifN).vorrang) And 7) = 3 Then
                    Select Case Right(bldraster(ifN).ken.ToString(), 1)
                        Case "0", "1" : hzfl(1) = hzfl(1) & "0"
                        Case "2", "3" : hzfl(1) = hzfl(1) & "2"
                        Case "4", "5" : hzfl(1) = hzfl(1) & "4"
                        Case "6", "7" : hzfl(1) = hzfl(1) & "6"
                    End Select
                Else
                    hzfl(1) = hzfl(1) & "o"
                End If
                hzfl(2) = hzfl(2) & Right(hzfl(1), 1)

            ElseIf InStr("i1,a1,i3,a3,i5,a5,i7,a7", _
              bldraster(ifN).ken.ToString()) > 0 Then
                knach = "l"
                pl = 2
                Select Case bldraster(ifN).ken
                    ' The list case appends a different digit to each alternative, so hzfl(1) and
                    ' hzfl(2) can differ.
                    Case "i1" : hzfl(1) = hzfl(1) & "7" : hzfl(2) = hzfl(2) & "0"
                    Case "a1" : hzfl(1) = hzfl(1) & "2" : hzfl(2) = hzfl(2) & "3"
                    Case "i3" : hzfl(1) = hzfl(1) & "1" : hzfl(2) = hzfl(2) & "2"
                    Case "a3" : hzfl(1) = hzfl(1) & "4" : hzfl(2) = hzfl(2) & "5"
                    Case "i5" : hzfl(1) = hzfl(1) & "3" : hzfl(2) = hzfl(2) & "4"
                    Case "a5" : hzfl(1) = hzfl(1) & "6" : hzfl(2) = hzfl(2) & "7"
                    Case "i7" : hzfl(1) = hzfl(1) & "5" : hzfl(2) = hzfl(2) & "6"
                    Case "a7" : hzfl(1) = hzfl(1) & "0" : hzfl(2) = hzfl(2) & "1"
                End Select
            Else
                knach = Left(bldraster(ifN).ken.ToString(), 1)
                hzfl(1) = hzfl(1) & Right(bldraster(ifN).ken.ToString(), 1)
                hzfl(2) = hzfl(2) & Right(bldraster(ifN).ken.ToString(), 1)
            End If
            bldraster(ifN).sTypTgUeb = StringTools.GetChar(knach)

            ' kvor becomes the two-letter transition type that selects which table of digit pairs
            ' is searched; InStr finds a pair as a substring of the comma list.
            kvor = kvor & knach

            ' Example: ken "i2" with bit 1 clear gives "i" and digit "2"; a successor ken "i3"
            ' gives "l" with pl = 2, so hzfl holds "21" and "22" and kvor is "il". "21" is not in
            ' the "il" list but "22" is, so bit 64 is set on this element's vorrang. Combinations
            ' not listed, such as "ll", never set it.
            For ipl1 = 1 To pl
                Select Case kvor
                    Case "li", "il"
                        If InStr("12,13,22,23,34,35,44,45,56,57,66,67,70,71,00,01", hzfl(ipl1)) > 0 Then bl = True

                    Case "ii"
                        If InStr("12,13,22,23,24,34,35,44,45,46,56,57,66,67,60,70,71,00,01,02", hzfl(ipl1)) > 0 Then bl = True

                    Case "la", "al", "aa"
                        If InStr("17,10,20,21,31,32,43,42,53,54,65,64,75,76,07,06", hzfl(ipl1)) > 0 Then bl = True

                    Case "ia"
                        If InStr("11,12,22,21,33,34,44,43,55,56,66,65,77,70,00,07", hzfl(ipl1)) > 0 Then bl = True

                    Case "ai"
                        If InStr("11,10,22,23,33,32,44,45,55,54,66,67,77,76,00,01", hzfl(ipl1)) > 0 Then bl = True
                End Select

                If bl Then
                    ALLG_SetzeBit(bldraster(ifB).vorrang, 64, 1)
                    Exit For
                End If
            Next ipl1
        Next ifB

        '------------------------ Startelement suchen
        ng = 0
        ' The walk below starts at the first element whose predecessor lacks bit 64, so it never
        ' begins in the middle of a marked run. If every predecessor has the bit, no start exists
        ' and every element gets group 1.
        For ifB = 1 To btz
            ifV = Vorgaengerbldraster(ifB)

            If (Asc_C(bldraster(ifV).vorrang) And 64) = 0 Then
                ng = ifB
                Exit For
            End If
        Next ifB

        '------------------------ kein Startelement vorhanden
        If ng = 0 Then
            For ifB = 1 To btz
                bldraster(ifB).iTgUebGrp = 1
            Next ifB
            '------------------------ Startelement vorhanden
        Else
            ' One full circular pass from ng. An element with bit 64 opens a new group when none
            ' is open. While a group is open, each following element that has an arc joins it; an
            ' element without bit 64 closes the group after joining, and an element without an arc
            ' closes it first. Example: btz = 4, ng = 1, bit 64 on elements 2 and 3, arcs
            ' everywhere: elements 2, 3 and 4 get group 1, and element 1 is left unchanged.
            igr = 0
            blfl = False
            ifB = ng
            Do
                If bldraster(ifB).iIdxBogen = 0 Then
                    blfl = False
                ElseIf blfl And bldraster(ifB).iIdxBogen > 0 Then
                    bldraster(ifB).iTgUebGrp = igr
                End If

                If (Asc_C(bldraster(ifB).vorrang) And 64) > 0 Then
                    If Not blfl Then
                        igr = igr + 1
                        blfl = True
                        bldraster(ifB).iTgUebGrp = igr
                    End If
                Else
                    blfl = False
                End If

                ifB = ifB + 1
                ' Wraps from btz back to 1; the loop ends on returning to ng.
                If ifB > btz Then ifB = 1
            Loop Until ifB = ng
        End If

        ' Locking reads the bit 64 marks and sTypTgUeb letters set above, so it has to run after
        ' them.
        UMR_TgUebSperrenBogentab()

        csFehlerzeile = lifehler
    End Sub
#End Region

    ''' <summary>
    ''' Passes repeat until none locks a new arc, because a lock on one arc can enable a lock on its
    ''' neighbour. Locks are never cleared inside the loop, so each repeated pass adds at least one
    ''' lock and the loop ends.
    ''' </summary>
    Public Sub UMR_TgUebSperrenBogentab()
        'Cb: Sperren von Tangentialen von und zu Kreisboegen
        '   Wenn eine Tangentiale von einem Kreisbogen zum naechsten geht, werden
        '   diese in "Bogentab" gesperrt.
        Dim lifehler As Integer
        Dim li As Short
        Dim ifB As Short
        Dim ifV As Short
        Dim ifN As Short
        Dim braus1 As Boolean
        Dim braus2 As Boolean
        Dim bunver As Boolean

        lifehler = csFehlerzeile
        csFehlerzeile = 6069006

        '------------------------ sperre zuruecknehmen
        For li = 1 To CSanzb
            ' Every lock starts as a blank, so "S" and "E" marks from a previous run do not carry
            ' over.
            bogentab(li).sSperre = " "c
        Next

        Do
            bunver = False
            For ifB = 1 To btz

                If bldraster(ifB).iIdxBogen > 0 Then
                    If CStr(bogentab(bldraster(ifB).iIdxBogen).sSperre) <> "S" Then
                        ifV = Vorgaengerbldraster(ifB)
                        braus1 = False
                        If bldraster(ifV).iIdxBogen > 0 Then
                            If CStr(bogentab(bldraster(ifV).iIdxBogen).sSperre) = "S" Then
                                braus1 = True
                            End If
                        End If
                        ifN = Nachfolgerbldraster(ifB)
                        braus2 = False
                        If bldraster(ifN).iIdxBogen > 0 Then
                            If CStr(bogentab(bldraster(ifN).iIdxBogen).sSperre) = "S" Then
                                braus2 = True
                            End If
                        End If
                        ' An arc is locked when the predecessor's vorrang has both bits 64 and 128
                        ' (mask 192) and the predecessor's letter is "l" or its arc is locked.
                        ' Failing that, it is locked when its own vorrang has both bits and the
                        ' successor's letter is "l" or the successor's arc is locked.
                        If (Asc_C(bldraster(ifV).vorrang) And 192) = 192 _
                          And _
                          (CStr(bldraster(ifV).sTypTgUeb) = "l" _
                            Or braus1 = True) Then
                            bunver = True
                            bogentab(bldraster(ifB).iIdxBogen).sSperre = "S"c
                        ElseIf (Asc_C(bldraster(ifB).vorrang) And 192) = 192 _
                          And _
                          (CStr(bldraster(ifN).sTypTgUeb) = "l" _
                            Or braus2 = True) Then
                            bunver = True
                            bogentab(bldraster(ifB).iIdxBogen).sSperre = "S"c
                        End If
                    End If
                End If

            Next ifB
            '------------------------ solange noch etwas gesperrt wurde
        Loop While bunver

        ' Arcs that stay unlocked are marked "E" when UMR_EingabeBogentab reports input for them;
        ' the others keep the blank.
        For li = 1 To CSanzb
            If CStr(bogentab(li).sSperre) <> "S" Then
                If UMR_EingabeBogentab(li) Then
                    bogentab(li).sSperre = "E"c
                End If
            End If
        Next

        csFehlerzeile = lifehler
    End Sub

#Region "PUBLIC Function UMR_EingabeBogentab(impnr, iepos)  2003-09-10  ---------------"
    '-------------------------------------------------------------------------------
    '   Prueft, ob fuer den Bogen Eingaben vorliegen
    '
    Public Function UMR_EingabeBogentab(ByRef piIdx As Short) As Boolean
        Dim lifehler As Integer
        Dim blbogenok As Boolean
        Dim bl_k3p As Boolean
        Dim sLen As String = ""

        lifehler = csFehlerzeile
        csFehlerzeile = 6069008

        UMR_EingabeBogentab = True
        bl_k3p = False
        blbogenok = False

        ' An exception while reading radius.y is treated the same as a blank or zero radius.
        Try
            ALLG_ByteInString(False, False, sLen, 2, 4, bogentab(piIdx).radius.y)
            If sLen = Space(4) Then
                blbogenok = True
            Else
                If ALLG_ByteInSingle(2, bogentab(piIdx).radius.y) = 0 Then
                    blbogenok = True
                End If
            End If
        Catch ex As Exception
            blbogenok = True
        End Try

        ' Because of Or, one all-space entry is enough; an empty entry also qualifies, since
        ' Space(0) is an empty string.
        If bogentab(piIdx).k3p(1) = Space(bogentab(piIdx).k3p(1).Length) _
          Or bogentab(piIdx).k3p(2) = Space(bogentab(piIdx).k3p(2).Length) Then
            bl_k3p = True
        End If

        ' False is returned only when radius.y reads as four spaces or zero, stich evaluates to 0
        ' through StringTools.Val, and at least one k3p entry is blank; every other combination
        ' returns True.
        If (blbogenok = True) _
          And (StringTools.Val(bogentab(piIdx).stich) = 0) _
          And bl_k3p Then
            UMR_EingabeBogentab = False
        Else
            UMR_EingabeBogentab = True
        End If

        csFehlerzeile = lifehler
    End Function

#End Region

#Region "PUBLIC Sub UMR_RechteckInLinienUmsetzen() 2007-06-20"
    '-------------------------------------------------------------------------------
    '   Falls Rechteck gefahren wird, in vier Linien umsetzen
    '
    Public Sub UMR_RechteckInLinienUmsetzen()
        Dim MALA() As malaktion
        Dim pos As Short
        Dim i As Short
        Dim li As Integer
        Dim lihl As Integer

        li = csFehlerzeile
        csFehlerzeile = 6069010

        ' Acts only when mal holds exactly one action and that action has aktion 1; otherwise mal
        ' is left as it is.
        If anzmal = 1 Then
            If mal(1).aktion = 1 Then

                '------------------------ auf Linie fahren:
                ReDim MALA(1)
                Initialize(MALA)
                ' The single action is cloned into MALA first because ReDim mal(4) without
                ' Preserve discards the old contents before they are read.
                MALA(1) = mal(1).Clone
                anzmal = 4
                ReDim mal(4)
                Initialize(mal)
                For i = 1 To 4
                    mal(i).aktion = 2
                Next i

                ' koord(1) and koord(3) serve as one axis and koord(2) and koord(4) as the other,
                ' giving four edges (1,2)→(1,4)→(3,4)→(3,2)→(1,2) that close the loop. For
                ' example, koord 0, 0, 10, 5 gives (0,0)-(0,5), (0,5)-(10,5), (10,5)-(10,0) and
                ' (10,0)-(0,0). raster follows the same index pattern.
                mal(1).koord(1) = MALA(1).koord(1)
                mal(1).koord(2) = MALA(1).koord(2)
                mal(1).koord(3) = MALA(1).koord(1)
                mal(1).koord(4) = MALA(1).koord(4)
                mal(1).raster(1) = MALA(1).raster(1)
                mal(1).raster(2) = MALA(1).raster(2)
                mal(1).raster(3) = MALA(1).raster(1)
                mal(1).raster(4) = MALA(1).raster(4)

                mal(2).koord(1) = MALA(1).koord(1)
                mal(2).koord(2) = MALA(1).koord(4)
                mal(2).koord(3) = MALA(1).koord(3)
                mal(2).koord(4) = MALA(1).koord(4)
                mal(2).raster(1) = MALA(1).raster(1)
                mal(2).raster(2) = MALA(1).raster(4)
                mal(2).raster(3) = MALA(1).raster(3)
                mal(2).raster(4) = MALA(1).raster(4)

                mal(3).koord(1) = MALA(1).koord(3)
                mal(3).koord(2) = MALA(1).koord(4)
                mal(3).koord(3) = MALA(1).koord(3)
                mal(3).koord(4) = MALA(1).koord(2)
                mal(3).raster(1) = MALA(1).raster(3)
                mal(3).raster(2) = MALA(1).raster(4)
                mal(3).raster(3) = MALA(1).raster(3)
                mal(3).raster(4) = MALA(1).raster(2)

                mal(4).koord(1) = MALA(1).koord(3)
                mal(4).koord(2) = MALA(1).koord(2)
                mal(4).koord(3) = MALA(1).koord(1)
                mal(4).koord(4) = MALA(1).koord(2)
                mal(4).raster(1) = MALA(1).raster(3)
                mal(4).raster(2) = MALA(1).raster(2)
                mal(4).raster(3) = MALA(1).raster(1)
                mal(4).raster(4) = MALA(1).raster(2)

            End If
        End If

        csFehlerzeile = li
    End Sub

#End Region


End Module
