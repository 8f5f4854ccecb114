' Computes the start and end coordinates of profile bars so that each end reaches the outer line
' of a frame part or of a connecting profile, and stores them in the profile records and, for
' coupled profiles, in connection records. MBPF_AnfangundEnde runs the passes and asks
' MBPF_endkoordinaten for each end. MBPF_endkoordinaten collects candidate crossing points through
' MBPF_mitteaussen, MBPF_hilfpfnrausPR and MBPF_hilfpfnrausBLD into a 1-based HilfstabellePfnr
' list grown by MBPF_hilfpfnrfuellen, sorts the list along the profile and picks one point. A
' profile candidate carries the profile number plus 1000 and a frame candidate the plain frame
' number, and later tests tell the two apart by that split. Each routine saves the shared marker
' csFehlerzeile, sets it to the module ID plus its own offset and restores it on every exit, while
' xiFehlanz and xsAllgVerw let a pass stop early.
Imports Telbetra.Construction.Types
Imports Telbetra.Construction.Text

Public Module erf257
#Region " Declarations "
    ''' <summary>
    ''' Module number. Multiplied by 1000 it gives the base 6087000, and each routine adds its own
    ''' even offset to it (2 here, 4, 6, up to 28) when it marks csFehlerzeile on entry.
    ''' </summary>
    Private Const klModul As Short = 6087
    Private Const klModulID As Integer = klModul * 1000
#End Region
#Region "MBPF_AnfangundEnde"
    Public Sub MBPF_AnfangundEnde(ByRef piDurchlauf As Short, _
                                  ByRef BS0z As Tzaehler, _
                                  ByRef BS0zwbld() As Tzwblendrahmen, _
                                  ByRef BS0prs() As Tprs, _
                                  ByRef BS0iverb() As Tiverbindung, _
                                  ByRef BS0kz As Tkpzaehler, _
                                  ByRef BS0koppueb() As Tkopplungueberblick, _
                                  ByRef BS0koppteil() As Tkopplungteil, _
                                  ByRef BS0koppkopie() As Tkopplungkopie)
        '---------------------------------------------------------------------------------------------
        Const flModulID As Integer = klModulID
        ' Keep the caller's marker and mark this routine as 6087000 + 2 = 6087002. Every Exit Sub
        ' below first writes the saved value back, so nested routines unwind the marker in order.
        Dim mlMerkerror As Integer = csFehlerzeile : csFehlerzeile = flModulID + 2
        '--------------------------------------------------------------------------------------------- Programmbeschreibung
        'Das Unterprogramm verlängert Profilstäbe, bei denen der Anfangs- und/oder Endpunkt
        'nicht auf einer Außenlinie liegt auf die Außenlinie. Wobei in der neuen Version auch 
        'die Profile die mit Verbindung gezeichnet werden, sollen überprüft werden.
        '--------------------------------------------------------------------------------------------- Funktions-Deklaration
        'Subroutine MBPF_endkoordinaten
        'Function MBPF_keinePFverbindung
        'Function MBPF_keinSonderfall
        '---------------------------------------------------------------------------------------------
        Dim mri(2) As Short
        ' Slots 1 to 4 receive the coupling side-and-end suffixes set further down, and the last
        ' pass reads them. Slot 0 stays empty.
        Dim mrj(4) As String
        Utility.Initialize(mrj, String.Empty)
        Dim lmm As String = String.Empty
        Dim lmmf As String
        Dim lmmp As String
        Dim mw21 As String
        Dim mxr, myr As Single
        Dim xkoord, ykoord As Single
        Dim linie As New echtkoord
        Dim ised, j, mrd, mynr, nt As Short
        Dim mbfy, mbfp, mnr1f, mnr2f As Short
        Dim flh, flag As Short
        Dim richt, anf As Short
        Dim i, a, mri1, mri2 As Short

        'Dimensionalisieren
        Dim linierichtung(BS0z.PRS) As Boolean

        ' The last pass indexes these with j = (mri1 - 1) * 2 + mri2 and prefixes them with "K".
        ' The result, for example "KRA", is a three-letter code that MBPF_endkoordinaten and
        ' MBPF_mitteaussen split into mode K, side R and end A.
        mrj(1) = "LA" : mrj(2) = "LE" : mrj(3) = "RA" : mrj(4) = "RE"

        ' First pass. It runs on the second run, or when CSanzschr is zero, and computes both ends
        ' of every profile whose kz bit 1 is clear. Profiles with bit 1 set are skipped here and
        ' in every later pass.
        If piDurchlauf = 2 Or CSanzschr = 0 Then 'Endkoordinaten ausrechnen
            For a = 1 To BS0z.PRS
                With BS0prs(a)
                    'MMMMMMMMMMMMM Anfang und Ende ermitteln MMMMMMMMMMMMMMMMMMM
                    If (Asc_C(.kz) And 1) <> 1 Then
                        'Eckennummern ohne Verbindung
                        mbfy = a
                        ' By default both ends connect to the profile itself (kind "P", number a)
                        ' at its prstab corners nr1 and nr2. The first BSidpe entry whose pnr is a
                        ' overrides the segment number, corner number and kind of both ends, and
                        ' any further entries for a are ignored.
                        mnr1f = prstab(a).nr1
                        lmmf = "P"
                        mbfp = a
                        mnr2f = prstab(a).nr2
                        lmmp = "P"
                        For i = 1 To BSiz.idpe
                            If BSidpe(i).pnr = a Then
                                mbfy = BSidpe(i).snr1
                                mnr1f = BSidpe(i).enr1
                                lmmf = CStr(BSidpe(i).typ1)
                                mbfp = BSidpe(i).snr2
                                mnr2f = BSidpe(i).enr2
                                lmmp = CStr(BSidpe(i).typ2)
                                Exit For
                            End If
                        Next i
                        'Endkoordinaten festlegen Anfang
                        MBPF_endkoordinaten(linierichtung, a, eckentab(mnr1f), lmmf, mbfy, _
                                            "A", mxr, myr, mynr, BS0z, BS0zwbld, BS0prs, _
                                            BS0kz, BS0koppueb, BS0koppteil)
                        ' Coordinates are rounded to 3 decimals. aptr receives the snr of the
                        ' chosen candidate, so an aptr above 1000 means the start meets profile
                        ' aptr - 1000, and a smaller value means a frame part.
                        .koord.ax = ALLG_Runden(mxr, 3) : .koord.ay = ALLG_Runden(myr, 3)
                        .aptr = mynr
                        'Endkoordinaten festlegen Ende
                        MBPF_endkoordinaten(linierichtung, a, eckentab(mnr2f), lmmp, mbfp, _
                                            "E", mxr, myr, mynr, BS0z, BS0zwbld, BS0prs, _
                                            BS0kz, BS0koppueb, BS0koppteil)
                        ' The end point is computed the same way, from corner mnr2f with kind lmmp
                        ' and segment mbfp. Its candidate number goes into eptr.
                        .koord.ex = ALLG_Runden(mxr, 3) : .koord.ey = ALLG_Runden(myr, 3)
                        .eptr = mynr
                    End If
                End With
            Next a
            ' If the first pass logged any error, for example 218 from MBPF_endkoordinaten when an
            ' end has no candidate, the routine stops here after restoring the marker.
            If xiFehlanz > 0 Then
                csFehlerzeile = mlMerkerror : Exit Sub
            End If
        End If

        'MMMMMMMMMMMMMMM Richtung überprüfen   MMMMMMMMMMMMMMMMMMMM
        'Wenn Richtung falsch, dann Fehler aufnehmen.
        For a = 1 To BS0z.PRS
            With BS0prs(a)
                If (Asc_C(.kz) And 1) = 1 Then GoTo nachbarr
                ' The prstab line is compared with y mirrored as 400 - y, so a prstab ay of 120
                ' becomes 280 in linie.
                linie.ax = prstab(a).ax : linie.ay = 400 - prstab(a).ay
                linie.ex = prstab(a).ex : linie.ey = 400 - prstab(a).ey

                ' The first kept profile whose computed direction is reported as reversed against
                ' that line logs error 216 and ends the routine. Profiles after it are not
                ' checked.
                If Richtungumgekehrt(linie, .koord, 1) Then
                    Call ALLG_FEHL_aufnehmen(2, 400, 0, String.Empty, 216, False)
                    csFehlerzeile = mlMerkerror : Exit Sub
                End If
            End With
nachbarr:
        Next a

        'MMMMMMMMMMMMM DUMMEREI beseitigen MMMMMMMMMMMMMMMMMMMMMMMMMMMMMMMM
        'Dummerei besagt, daß ein Profilstab, der genau auf den Anfang 
        'eines anderen einmündet, trotzdem die Verlängerung dieses Profils,
        'die die Profil hätte ergeben sollen, übernommen hat.
        'Nun muß die ursprüngliche Verlängerung real gemacht werden.

        For a = 1 To BS0z.PRS
            With BS0prs(a)
                ' Profiles that were replaced (kz bit 1) and profiles whose iz has bit 4 set keep
                ' their ends as computed in the first pass.
                If (Asc_C(.kz) And 1) = 1 Then GoTo neuedeters
                If (Asc_C(.iz) And 4) <> 0 Then GoTo neuedeters

                'NEUE DETERSACHE
                'MMMMMMMMMMMM Anfang bzw Ende zum ganzen Rahmen verlängert MMMMMM
                'Wenn der Profil in dieser Zeichenrichtung mehr als der Profil der
                'Anschlußstelle nach außen geht, dann wird a erst vom Profil selbst verlängert
                'Da der Profil nicht gleichzeitig als Anschlußstelle für andere Profile sein
                'kann, kann er nichts an sich selbst anhängen. Also muß auf a als Anschluß für
                'die Gleichen erstmal verzichtet werden bis b ergänzt worden ist.
                'Hierbei muß man jedoch die Bogendurchlinie berücksichtigen.
                If .aptr > 1000 Then
                    ' An aptr above 1000 means the start rests on another profile, and mri(2) is
                    ' that partner's index. The partner counts as vertical when its x values
                    ' differ by less than 1, for example (100,0) to (100.5,300), and it is then
                    ' compared by y. Otherwise it is compared by x.
                    mri(2) = .aptr - 1000
                    If Math.Abs(BS0prs(mri(2)).koord.ax - BS0prs(mri(2)).koord.ex) < 1 Then
                        ' If the start lies before the partner's start, it is recomputed toward
                        ' the partner's first corner nr1. The second test then uses the possibly
                        ' updated start, and if the start lies beyond the partner's end, it is
                        ' recomputed toward nr2. Each recomputation also replaces aptr.
                        If .koord.ay < BS0prs(mri(2)).koord.ay Then
                            'Anfangspunkt nach oben verlängern
                            lmm = "P"
                            MBPF_endkoordinaten(linierichtung, a, _
                                                eckentab(prstab(mri(2)).nr1), lmm, _
                                                mri(2), "A", mxr, myr, mynr, BS0z, _
                                                BS0zwbld, BS0prs, BS0kz, BS0koppueb, BS0koppteil)
                            .koord.ax = ALLG_Runden(mxr, 3) : .koord.ay = ALLG_Runden(myr, 3)
                            .aptr = mynr
                        End If
                        If .koord.ay > BS0prs(mri(2)).koord.ey Then
                            'Anfangspunkt nach unten verlängern
                            lmm = "P"
                            MBPF_endkoordinaten(linierichtung, a, _
                                                eckentab(prstab(mri(2)).nr2), "P", _
                                                mri(2), "A", mxr, myr, mynr, BS0z, _
                                                BS0zwbld, BS0prs, BS0kz, BS0koppueb, BS0koppteil)
                            .koord.ax = ALLG_Runden(mxr, 3) : .koord.ay = ALLG_Runden(myr, 3)
                            .aptr = mynr
                        End If
                    Else
                        ' The same two tests are made on x for a non-vertical partner: before the
                        ' partner's ax means corner nr1, beyond its ex means corner nr2.
                        If .koord.ax < BS0prs(mri(2)).koord.ax Then
                            'Anfangspunkt nach links verlängern
                            lmm = "P"
                            MBPF_endkoordinaten(linierichtung, a, _
                                               eckentab(prstab(mri(2)).nr1), lmm, _
                                               mri(2), "A", mxr, myr, mynr, BS0z, _
                                               BS0zwbld, BS0prs, BS0kz, BS0koppueb, BS0koppteil)
                            .koord.ax = ALLG_Runden(mxr, 3) : .koord.ay = ALLG_Runden(myr, 3)
                            .aptr = mynr
                        End If
                        If .koord.ax > BS0prs(mri(2)).koord.ex Then
                            'Anfangspunkt nach rechts verlängern
                            lmm = "P"
                            MBPF_endkoordinaten(linierichtung, a, _
                                                eckentab(prstab(mri(2)).nr2), lmm, _
                                                mri(2), "A", mxr, myr, mynr, BS0z, _
                                                BS0zwbld, BS0prs, BS0kz, BS0koppueb, BS0koppteil)
                            .koord.ax = ALLG_Runden(mxr, 3) : .koord.ay = ALLG_Runden(myr, 3)
                            .aptr = mynr
                        End If
                    End If
                End If

                ' The end point gets the same treatment when eptr names a partner profile. The end
                ' code "E" is passed, so MBPF_endkoordinaten selects for an end rather than a
                ' start.
                If .eptr > 1000 Then
                    mri(2) = .eptr - 1000
                    If Math.Abs(BS0prs(mri(2)).koord.ax - BS0prs(mri(2)).koord.ex) < 1 Then
                        If .koord.ey < BS0prs(mri(2)).koord.ay Then
                            'Endpunkt nach oben verlängern
                            lmm = "P"
                            MBPF_endkoordinaten(linierichtung, a, _
                                                eckentab(prstab(mri(2)).nr1), lmm, _
                                                mri(2), "E", mxr, myr, mynr, BS0z, _
                                                BS0zwbld, BS0prs, BS0kz, BS0koppueb, BS0koppteil)
                            .koord.ex = ALLG_Runden(mxr, 3) : .koord.ey = ALLG_Runden(myr, 3)
                            .eptr = mynr
                        End If
                        If .koord.ey > BS0prs(mri(2)).koord.ey Then
                            'endpunkt nach unten verlängern
                            lmm = "P"
                            MBPF_endkoordinaten(linierichtung, a, _
                                                eckentab(prstab(mri(2)).nr2), lmm, _
                                                mri(2), "E", mxr, myr, mynr, BS0z, _
                                                BS0zwbld, BS0prs, BS0kz, BS0koppueb, BS0koppteil)
                            .koord.ex = ALLG_Runden(mxr, 3) : .koord.ey = ALLG_Runden(myr, 3)
                            .eptr = mynr
                        End If
                    Else
                        If .koord.ex < BS0prs(mri(2)).koord.ax Then
                            'Endpunkt nach links verlängern
                            lmm = "P"
                            MBPF_endkoordinaten(linierichtung, a, _
                                                eckentab(prstab(mri(2)).nr1), lmm, _
                                                mri(2), "E", mxr, myr, mynr, BS0z, _
                                                BS0zwbld, BS0prs, BS0kz, BS0koppueb, BS0koppteil)
                            .koord.ex = ALLG_Runden(mxr, 3) : .koord.ey = ALLG_Runden(myr, 3)
                            .eptr = mynr
                        End If
                        If .koord.ex > BS0prs(mri(2)).koord.ex Then
                            'endpunkt nach rechts verlängern
                            lmm = "P"
                            MBPF_endkoordinaten(linierichtung, a, _
                                                eckentab(prstab(mri(2)).nr2), lmm, _
                                                mri(2), "E", mxr, myr, mynr, BS0z, _
                                                BS0zwbld, BS0prs, BS0kz, BS0koppueb, BS0koppteil)
                            .koord.ex = ALLG_Runden(mxr, 3) : .koord.ey = ALLG_Runden(myr, 3)
                            .eptr = mynr
                        End If
                    End If
                End If
                'ENDE NEUE DETERSACHE
neuedeters:
            End With
        Next a

        ' The marker is restored and the routine stops if the range corrections above, or anything
        ' earlier, logged an error.
        If xiFehlanz > 0 Then
            csFehlerzeile = mlMerkerror : Exit Sub
        End If

        'MMMMMMMMMMMMM DUMMEREI beseitigen II MMMMMMMMMMMMMMMMMMMMM
        'Ist keine Dummerei mehr beseitigt worden gibt es immer noch nicht
        'parallele Profilstäbe. Diese müssen beseitigt werden.
        For a = 1 To BS0z.PRS
            With BS0prs(a)
                If (Asc_C(.kz) And 1) = 1 Then GoTo circleda
                'nicht parallele pfs gibt es nicht mehr. Da die richtung überprüft wurde.
                'Suchen ob es noch parallele profile durch gerade/ gerade Anschluß ohne Wandteil
                'ineinander gibt.
                richt = 3
                If Math.Abs(.koord.ax - .koord.ex) < 1 Then
                    'Vertikale Richtung
                    richt = 1
                ElseIf Math.Abs(.koord.ay - .koord.ey) < 1 Then
                    richt = 2
                End If
                For i = 1 To BS0z.PRS
                    With BS0prs(i)
                        ' Only kept profiles other than a are compared, and only when neither
                        ' profile's start or end pointer names the other, as decided by
                        ' MBPF_keinePFverbindung.
                        If (Asc_C(.kz) And 1) <> 1 And i <> a And MBPF_keinePFverbindung(a, i, BS0prs) Then
                            anf = 4
                            If Math.Abs(.koord.ax - .koord.ex) < 1 Then
                                'Vertikale Richtung
                                anf = 1
                            ElseIf Math.Abs(.koord.ay - .koord.ey) < 1 Then
                                anf = 2
                            End If

                            If richt <> anf Then
                                'Überprüfung ob es sich bei den beiden, die Richtungen von 
                                'anfang zu anfang und ende zu ende haben, um parallele geht.
                                flh = Vonrechtsoderlinks("O", 10, BS0prs(a).koord.ax, BS0prs(a).koord.ay, _
                                                      BS0prs(a).koord.ex, BS0prs(a).koord.ey, _
                                                      BS0prs(i).koord.ax, BS0prs(i).koord.ay)
                                ised = Vonrechtsoderlinks("O", 10, BS0prs(a).koord.ax, BS0prs(a).koord.ay, _
                                                     BS0prs(a).koord.ex, BS0prs(a).koord.ey, _
                                                     BS0prs(i).koord.ex, BS0prs(i).koord.ey)
                                If flh + ised = 0 Then
                                    flag = Vonrechtsoderlinks("O", 10, BS0prs(i).koord.ax, BS0prs(i).koord.ay, _
                                                          BS0prs(i).koord.ex, BS0prs(i).koord.ey, _
                                                          BS0prs(a).koord.ax, BS0prs(a).koord.ay)
                                    ised = Vonrechtsoderlinks("O", 10, BS0prs(i).koord.ax, BS0prs(i).koord.ay, _
                                                         BS0prs(i).koord.ex, BS0prs(i).koord.ey, _
                                                         BS0prs(a).koord.ex, BS0prs(a).koord.ey)
                                    If flag + ised > 0 Then GoTo bevorkopp Else GoTo bevorkopp
                                End If
                            End If
                            'Dann handelt es sich um eine andere Sache.
                        End If
                    End With
bevorkopp:
                Next i
circleda:
            End With
        Next a
        '###################### Kopplungsberücksichtigungen######################
        'MMMMMMMMMMMMMM Anschluß, Verbindung eintragen MMMMMMMMMMMMMM
        'Nur bei der Kopplung, da dort schon ermittelt wurde, daß
        'an den Anschluß der Verbindung anschließt und da der Profil
        'von dem Anschluß aus aufgezeichnet wird kein Problem hat den(der)
        'Verbindungsreferenzen zu begeben.
        For a = 1 To BS0z.PRS
            With BS0prs(a)
                ' The coupling pass handles only kept profiles whose kz has bit 4 set. Each of
                ' these needs two BS0iverb records, one for the start (vbptr(1)) and one for the
                ' end (vbptr(2)).
                If (Asc_C(.kz) And 1) = 1 Then GoTo nex
                If (Asc_C(.kz) And 4) <> 4 Then GoTo nex
                'Anschlusspunkte adressieren
                If .vbptr(1) = 0 Then
                    'Anfang
                    .vbptr(1) = SuchinType_BSiverb(BS0iverb, BS0z.iverb)
                    ' If the lookup returns 0, the counter iverb is raised, the array is extended
                    ' with ReDim Preserve, and the new last index becomes the start pointer.
                    ' Otherwise the returned record is reset with TypeInit and reused.
                    If .vbptr(1) = 0 Then
                        'Also neuen auf die jetzt nächste Nummer stellen 
                        BS0z.iverb += 1
                        ReDim Preserve BS0iverb(BS0z.iverb)
                        Utility.Initialize(BS0iverb)
                        .vbptr(1) = BS0z.iverb
                    Else
                        'Adresse gefunden.
                        TypeInit(Of Tiverbindung)(.vbptr(1), BS0iverb)
                    End If
                End If
                ' The end record is obtained the same way. Because iverb may have grown for the
                ' start, a new end record gets the next higher index.
                If .vbptr(2) = 0 Then
                    'Ende
                    .vbptr(2) = SuchinType_BSiverb(BS0iverb, BS0z.iverb)
                    If .vbptr(2) = 0 Then
                        'Also neuen auf die jetzt nächste Nummer stellen
                        BS0z.iverb += 1
                        ReDim Preserve BS0iverb(BS0z.iverb)
                        Utility.Initialize(BS0iverb)
                        .vbptr(2) = BS0z.iverb
                    Else
                        'Adresse gefunden.
                        TypeInit(Of Tiverbindung)(.vbptr(2), BS0iverb)
                    End If
                End If

                'MMMMMMMMMMMMMMMM Anzahl Teile feststellen MMMMMMMMMMMMMMM
                For i = 1 To BS0kz.kpu
                    ' nt receives the part count of the first coupling overview entry for profile
                    ' a. nt is not cleared between profiles, so if no entry matches, the count
                    ' from the previous coupled profile stays in place.
                    With BS0koppueb(i)
                        If .pnr = a Then
                            nt = .anzt
                            Exit For
                        End If
                    End With
                Next i

                'MMMMMMMMMMMMM Anfang : Anschlußprofil feststellen MMMMMMMMMMMMMMMMMMMM
                mbfy = a
                ' The connection data is resolved exactly as in the first pass: the profile's own
                ' corners first, replaced by the first matching BSidpe entry.
                mnr1f = prstab(a).nr1
                lmmf = "P"
                mbfp = a
                mnr2f = prstab(a).nr2
                lmmp = "P"
                For i = 1 To BSiz.idpe
                    If BSidpe(i).pnr = a Then
                        mbfy = BSidpe(i).snr1
                        mnr1f = BSidpe(i).enr1
                        lmmf = CStr(BSidpe(i).typ1)
                        mbfp = BSidpe(i).snr2
                        mnr2f = BSidpe(i).enr2
                        lmmp = CStr(BSidpe(i).typ2)
                        Exit For
                    End If
                Next i

                'Endkoordinaten feststellen
                MBPF_endkoordinaten(linierichtung, a, eckentab(mnr1f), lmmf, mbfy, "KLA", _
                                    mxr, myr, mynr, BS0z, BS0zwbld, BS0prs, BS0kz, _
                                    BS0koppueb, BS0koppteil)
                ' The left-side coupling points ("KLA" for the start, "KLE" for the end) go into
                ' slot 1 of the start and end records. x and y are rounded to 3 decimals, and tnr
                ' holds the candidate number, above 1000 for a profile.
                BS0iverb(BS0prs(a).vbptr(1)).x(1) = ALLG_Runden(mxr, 3)
                BS0iverb(BS0prs(a).vbptr(1)).y(1) = ALLG_Runden(myr, 3)
                BS0iverb(BS0prs(a).vbptr(1)).tnr(1) = mynr
                MBPF_endkoordinaten(linierichtung, a, eckentab(mnr2f), lmmp, mbfp, "KLE", _
                                    mxr, myr, mynr, BS0z, BS0zwbld, BS0prs, BS0kz, BS0koppueb, _
                                    BS0koppteil)
                BS0iverb(BS0prs(a).vbptr(2)).x(1) = ALLG_Runden(mxr, 3)
                BS0iverb(BS0prs(a).vbptr(2)).y(1) = ALLG_Runden(myr, 3)
                BS0iverb(BS0prs(a).vbptr(2)).tnr(1) = mynr
                'Mehr als zwei Teile und Modus achsmaß ausgeschaltet
                If nt > 2 And CSaftmerk.achsmass = 0 Then
                    'Das Bauteil wird geklappt
                    ALLG_SetzeBit(.kz, 128, 1)
                    ' With more than two parts and axis mode off, kz bit 128 is set and a copy
                    ' entry is appended. The copy's knr continues after the profile numbers, so
                    ' with PRS = 12 and this as the third copy, knr = 15. The right side
                    ' ("KRA"/"KRE") then fills slot 2.
                    BS0kz.kpk += 1
                    ReDim Preserve BS0koppkopie(BS0kz.kpk)
                    Utility.Initialize(BS0koppkopie)
                    BS0koppkopie(BS0kz.kpk).pnr = a
                    BS0koppkopie(BS0kz.kpk).knr = BS0z.PRS + BS0kz.kpk
                    MBPF_endkoordinaten(linierichtung, a, eckentab(mnr1f), lmmf, mbfy, "KRA", _
                                        mxr, myr, mynr, BS0z, BS0zwbld, BS0prs, BS0kz, _
                                        BS0koppueb, BS0koppteil)
                    BS0iverb(BS0prs(a).vbptr(1)).x(2) = ALLG_Runden(mxr, 3)
                    BS0iverb(BS0prs(a).vbptr(1)).y(2) = ALLG_Runden(myr, 3)
                    BS0iverb(BS0prs(a).vbptr(1)).tnr(2) = mynr
                    MBPF_endkoordinaten(linierichtung, a, eckentab(mnr2f), lmmp, mbfp, "KRE", _
                                        mxr, myr, mynr, BS0z, BS0zwbld, BS0prs, BS0kz, _
                                        BS0koppueb, BS0koppteil)
                    BS0iverb(BS0prs(a).vbptr(2)).x(2) = ALLG_Runden(mxr, 3)
                    BS0iverb(BS0prs(a).vbptr(2)).y(2) = ALLG_Runden(myr, 3)
                    BS0iverb(BS0prs(a).vbptr(2)).tnr(2) = mynr
                Else
                    'Das bauteil wird nicht geklappt
                    BS0iverb(BS0prs(a).vbptr(1)).x(2) = BS0iverb(BS0prs(a).vbptr(1)).x(1)
                    ' With two parts or fewer, or with axis mode on, slot 2 repeats slot 1. The
                    ' last pass reads both slots and therefore sees the same point for either
                    ' side.
                    BS0iverb(BS0prs(a).vbptr(1)).y(2) = BS0iverb(BS0prs(a).vbptr(1)).y(1)
                    BS0iverb(BS0prs(a).vbptr(1)).tnr(2) = BS0iverb(BS0prs(a).vbptr(1)).tnr(1)
                    BS0iverb(BS0prs(a).vbptr(2)).x(2) = BS0iverb(BS0prs(a).vbptr(2)).x(1)
                    BS0iverb(BS0prs(a).vbptr(2)).y(2) = BS0iverb(BS0prs(a).vbptr(2)).y(1)
                    BS0iverb(BS0prs(a).vbptr(2)).tnr(2) = BS0iverb(BS0prs(a).vbptr(2)).tnr(1)
                End If
            End With
nex:

        Next a

        '#### Kopplung beachtet #####

        If xiFehlanz > 0 Then
            ' Errors logged while computing coupling points end the routine before the final
            ' corrections.
            csFehlerzeile = mlMerkerror : Exit Sub
        End If

        For a = 1 To BS0z.PRS
            With BS0prs(a)
                ' Final pass. It takes kept, coupled profiles that are not listed in BSsondprs,
                ' and checks each of their four coupling points against the partner profile that
                ' the point ended on.
                If (Asc_C(.kz) And 1) <> 1 And MBPF_keinSonderfall(a) AndAlso (Asc_C(.kz) And 4) = 4 Then
                    'Hier Annahme, daß anfang und ende auf der Bogenlinie liegen kann.
                    For mri1 = 1 To 2
                        ' j numbers the four points: (1,1) gives 1 "LA", (1,2) gives 2 "LE", (2,1)
                        ' gives 3 "RA" and (2,2) gives 4 "RE". mw21 turns the suffix into the code
                        ' K + side + end for MBPF_endkoordinaten.
                        For mri2 = 1 To 2
                            'Richtung feststellen
                            j = (mri1 - 1) * 2 + mri2
                            'Gegenstück
                            mw21 = "K" & mrj(j)
                            ' Points whose tnr is 1000 or less lie on a frame part and are left as
                            ' they are. Otherwise mrd is the partner profile, which must also not
                            ' be listed as a special case.
                            If BS0iverb(BS0prs(a).vbptr(mri2)).tnr(mri1) > 1000 Then
                                'wenn nicht dann ignorieren.
                                mrd = BS0iverb(BS0prs(a).vbptr(mri2)).tnr(mri1) - 1000

                                'Hier muß berücksichtigt werden, daß der Anfang/ Ende nur 
                                'verschoben wird  anhand der Situation so z.B. benachbarter
                                'Profil aufhört oder wo.
                                'Es sollte also geprüft werden, ob ein Profil der in diese Richtung geht,
                                'höher oder niedriger liegt als der Endpunkt des Profils in frage.
                                If MBPF_keinSonderfall(mrd) Then
                                    ' Odd j takes the profile's end point as the reference and
                                    ' even j its start. The side of partner mrd on which that
                                    ' reference lies chooses the partner's slot: a result of -1
                                    ' selects slot 1, and any other result selects slot 2.
                                    If (j Mod 2) = 1 Then
                                        ' Anschluß ans ende
                                        xkoord = .koord.ex : ykoord = .koord.ey
                                    Else
                                        'Anschuß an den Anfang
                                        xkoord = .koord.ax : ykoord = .koord.ay
                                    End If
                                    'vergleichoberunten feststellen
                                    flag = Vonrechtsoderlinks("O", 10, BS0prs(mrd).koord.ax, BS0prs(mrd).koord.ay, _
                                                              BS0prs(mrd).koord.ex, BS0prs(mrd).koord.ey, _
                                                              xkoord, ykoord)

                                    If flag = -1 Then
                                        ised = 1
                                    Else
                                        ised = 2
                                    End If

                                    ' The partner counts as vertical when its start and end
                                    ' records differ by less than 1 in x in the chosen slot. The
                                    ' point's y is then compared with the partner's start y and
                                    ' end y. For example, with partner y from 50 to 400 and a
                                    ' point at y = 30, the point is recomputed toward the
                                    ' partner's corner nr1.
                                    If Math.Abs(BS0iverb(BS0prs(mrd).vbptr(1)).x(ised) - BS0iverb(BS0prs(mrd).vbptr(2)).x(ised)) < 1 Then
                                        'Vertikale Richtung
                                        'obere Grenze unterschritten
                                        If BS0iverb(BS0prs(a).vbptr(mri2)).y(mri1) < BS0iverb(BS0prs(mrd).vbptr(1)).y(ised) Then
                                            'Anfangspunkt nach oben verlängern
                                            lmm = "P"
                                            MBPF_endkoordinaten(linierichtung, a, eckentab(prstab(mrd).nr1), lmm, mrd, mw21, _
                                                                mxr, myr, mynr, BS0z, BS0zwbld, BS0prs, BS0kz, BS0koppueb, BS0koppteil)
                                            ' The recomputed point overwrites this slot of the
                                            ' record, and its new tnr is the candidate found for
                                            ' the partner's corner.
                                            BS0iverb(BS0prs(a).vbptr(mri2)).x(mri1) = ALLG_Runden(mxr, 3)
                                            BS0iverb(BS0prs(a).vbptr(mri2)).y(mri1) = ALLG_Runden(myr, 3)
                                            BS0iverb(BS0prs(a).vbptr(mri2)).tnr(mri1) = mynr
                                        End If
                                        If BS0iverb(BS0prs(a).vbptr(mri2)).y(mri1) > BS0iverb(BS0prs(mrd).vbptr(2)).y(ised) Then
                                            'untere Grenze überschritten.
                                            'anfangspunkt nach unten verlängern
                                            lmm = "P"
                                            MBPF_endkoordinaten(linierichtung, a, eckentab(prstab(mrd).nr2), lmm, mrd, mw21, _
                                                                mxr, myr, mynr, BS0z, BS0zwbld, BS0prs, BS0kz, BS0koppueb, BS0koppteil)
                                            BS0iverb(BS0prs(a).vbptr(mri2)).x(mri1) = ALLG_Runden(mxr, 3)
                                            BS0iverb(BS0prs(a).vbptr(mri2)).y(mri1) = ALLG_Runden(myr, 3)
                                            BS0iverb(BS0prs(a).vbptr(mri2)).tnr(mri1) = mynr
                                        End If
                                    Else
                                        ' For a partner that is not vertical, x is tested instead.
                                        ' A point left of the partner's start x is recomputed
                                        ' toward corner nr1, and one right of its end x toward
                                        ' nr2. The second test sees the result of the first.
                                        If BS0iverb(BS0prs(a).vbptr(mri2)).x(mri1) < BS0iverb(BS0prs(mrd).vbptr(1)).x(ised) Then
                                            'linke grenze unterschritten
                                            'angfangspunkt nach links verlängern
                                            lmm = "P"
                                            MBPF_endkoordinaten(linierichtung, a, eckentab(prstab(mrd).nr1), lmm, mrd, mw21, _
                                                                mxr, myr, mynr, BS0z, BS0zwbld, BS0prs, BS0kz, BS0koppueb, BS0koppteil)
                                            BS0iverb(BS0prs(a).vbptr(mri2)).x(mri1) = ALLG_Runden(mxr, 3)
                                            BS0iverb(BS0prs(a).vbptr(mri2)).y(mri1) = ALLG_Runden(myr, 3)
                                            BS0iverb(BS0prs(a).vbptr(mri2)).tnr(mri1) = mynr
                                        End If
                                        If BS0iverb(BS0prs(a).vbptr(mri2)).x(mri1) > BS0iverb(BS0prs(mrd).vbptr(2)).x(ised) Then
                                            'rechte grenze überschritten
                                            'anfangspunkt nach rechts verlängern
                                            lmm = "P"
                                            MBPF_endkoordinaten(linierichtung, a, eckentab(prstab(mrd).nr2), lmm, mrd, mw21, _
                                                                mxr, myr, mynr, BS0z, BS0zwbld, BS0prs, BS0kz, BS0koppueb, BS0koppteil)
                                            BS0iverb(BS0prs(a).vbptr(mri2)).x(mri1) = ALLG_Runden(mxr, 3)
                                            BS0iverb(BS0prs(a).vbptr(mri2)).y(mri1) = ALLG_Runden(myr, 3)
                                            BS0iverb(BS0prs(a).vbptr(mri2)).tnr(mri1) = mynr
                                        End If
                                    End If
                                End If
                            End If
                        Next mri2
                    Next mri1
                End If
            End With
        Next a
        csFehlerzeile = mlMerkerror
    End Sub
#End Region
#Region "MBPF_Bockkoppbreiten"
    ''' <summary>
    ''' Splits the coupling width of profile pnr into a left width brl and a right width brr, chosen
    ''' by z. With total 120, first part 40 and last part 30: z "1" gives brr 30 and brl 90, z "2"
    ''' gives brl 40 and brr 80, and any other z gives brl 120 and leaves brr as passed in. Axis
    ''' mode sets both to 0.
    ''' </summary>
    Public Sub MBPF_Bockkoppbreiten(ByRef pnr As Short, _
                                    ByRef brl As Single, _
                                    ByRef brr As Single, _
                                    ByRef z As String, _
                                    ByRef BS0kz As Tkpzaehler, _
                                    ByRef BS0koppueb() As Tkopplungueberblick, _
                                    ByRef BS0koppteil() As Tkopplungteil)
        '-------------------------------------------------------------------------------
        Const flModulID As Integer = klModulID
        Dim mlMerkerror As Integer = csFehlerzeile : csFehlerzeile = flModulID + 4
        '-------------------------------------------------------------------------------
        Dim mptr, i, mnt As Short
        'Kopplungsposition feststellen, um Abmessungen richtig zu bekommen.
        For i = 1 To BS0kz.kpu
            ' mptr is the index of the coupling's first part in BS0koppteil and mnt its part
            ' count, so mptr + mnt - 1 is the last part. The loop exits with i still on the
            ' matching overview entry, which the reads below rely on.
            If BS0koppueb(i).pnr = pnr Then
                mptr = BS0koppueb(i).tptr
                mnt = BS0koppueb(i).anzt
                Exit For
            End If
        Next i

        If z = "1" Then
            brr = BS0koppteil(mptr + mnt - 1).breite
            brl = BS0koppueb(i).breite - brr
        ElseIf z = "2" Then
            brl = BS0koppteil(mptr).breite
            brr = BS0koppueb(i).breite - brl
        Else
            brl = BS0koppueb(i).breite
        End If
        'Achsmaß angeklickt = keine Kopplung berücksichtigen
        If CSaftmerk.achsmass <> 0 Then brr = 0 : brl = 0

        csFehlerzeile = mlMerkerror
    End Sub
#End Region
#Region "MBPF_differenzkopplung"
    ''' <summary>
    ''' Returns, for profile pfnr, its coupling part count and the distances dmml and dmmr from the
    ''' coupling to the profile edges. fehler starts at 215 and is cleared only when an overview
    ''' entry for pfnr exists. Without such an entry, anzt, dmml and dmmr keep their incoming
    ''' values, apart from the axis-mode reset at the end.
    ''' </summary>
    Public Sub MBPF_differenzkopplung(ByRef pfnr As Short, _
                                      ByRef anzt As Short, _
                                      ByRef dmml As Single, _
                                      ByRef dmmr As Single, _
                                      ByRef fehler As Short, _
                                      ByRef BS0prs() As Tprs, _
                                      ByRef BS0kz As Tkpzaehler, _
                                      ByRef BS0koppueb() As Tkopplungueberblick, _
                                      ByRef BS0koppteil() As Tkopplungteil)
        '-----------------------------------------------------------------------------------
        Const flModulID As Integer = klModulID
        Dim mlMerkerror As Integer = csFehlerzeile : csFehlerzeile = flModulID + 6
        '----------------------------------------------------------------------------------- Pogrammbeschreibung
        'Diese Unterroutine ermittelt die Abstände der Kopplung zur Profilkante
        '-----------------------------------------------------------------------------------
        Dim a As Short

        'Fehler vorbelegen, falls keine Kopplung gefunden wird
        fehler = 215

        For a = 1 To BS0kz.kpu
            With BS0koppueb(a)
                If .pnr = pfnr Then
                    'kopplung gefunden

                    anzt = .anzt
                    ' kz bit 8 is tested before bit 16, so a profile with both bits set puts the
                    ' leftover width on the left. Without either bit, the distances stored in the
                    ' overview entry are returned.
                    If Asc_C(BS0prs(pfnr).kz) And 8 Then
                        ' The leftover is the total width minus the first and last part widths,
                        ' never below 0. Total 150 with parts of 40 and 50 gives 60, and total 80
                        ' with the same parts gives 0.
                        dmml = Maximum(0, .breite - BS0koppteil(.tptr).breite - _
                         BS0koppteil(.tptr + .anzt - 1).breite)
                        dmmr = 0
                    ElseIf Asc_C(BS0prs(pfnr).kz) And 16 Then
                        dmml = 0
                        dmmr = Maximum(0, .breite - BS0koppteil(.tptr).breite - _
                             BS0koppteil(.tptr + .anzt - 1).breite)
                    Else
                        dmml = .dmml
                        dmmr = .dmmr
                    End If
                    fehler = 0
                    Exit For
                End If

            End With
        Next a
        'Achsmaß angeklickt : dmml und dmmr = 0 setzen.
        If CSaftmerk.achsmass <> 0 Then dmml = 0 : dmmr = 0
        csFehlerzeile = mlMerkerror
    End Sub

#End Region
#Region "MBPF_endkoordinaten"
    ''' <summary>
    ''' Finds one end point for profile piPfNr at corner ptEcke. It collects candidates where the
    ''' profile line, or its shifted coupling edge, crosses frame parts or other profiles, orders
    ''' them along the profile and chooses one through a fixed cascade of cases. The result goes to
    ''' peXkoord, peYkoord and piAnsNr. If there is no candidate, error 218 is logged and the
    ''' outputs are left unchanged.
    ''' </summary>
    Public Sub MBPF_endkoordinaten(ByRef pbNochNichtRichtung As Boolean(), _
                                   ByRef piPfNr As Short, _
                                   ByRef ptEcke As ecksatz, _
                                   ByRef psVt As String, _
                                   ByRef piVsnr As Short, _
                                   ByRef psLm As String, _
                                   ByRef peXkoord As Single, _
                                   ByRef peYkoord As Single, _
                                   ByRef piAnsNr As Short, _
                                   ByRef BS0z As Tzaehler, _
                                   ByRef BS0zwbld() As Tzwblendrahmen, _
                                   ByRef BS0prs() As Tprs, _
                                   ByRef BS0kz As Tkpzaehler, _
                                   ByRef BS0koppueb() As Tkopplungueberblick, _
                                   ByRef BS0koppteil() As Tkopplungteil)

        '------------------------------------------------------------------------------------
        Const flModulID As Integer = klModulID
        Dim mlMerkerror As Integer = csFehlerzeile : csFehlerzeile = flModulID + 8
        '------------------------------------------------------------------------------------ Programmbeschreibung
        'Dieses Programm, sucht die Endkoordinaten für den Profil ax/ay, ex/ey.
        'Dabei geht es von der Außen an den Profil heran.
        '------------------------------------------------------------------------------------ Übergabeparameter
        'piPfNr = profilnummer
        'psVt = Verbindungstyp
        'piVsnr = Verbindungsnummer oder Kopplungnummer
        'psLm = Anfang/ Ende, bei Kopplung mit Seite
        '-------------------------------------------------------------------------------------

        Dim mri2(2) As Short        'Positionen der Zwischenverbindungen
        Dim korra(4) As Short       'Anschlüsse an der Ecke
        Dim korre(2) As Short       'Anschlüsse bei geklappter Kopplung
        Dim mrHilfpfnr() As HilfstabellePfnr
        Dim mw As String = String.Empty
        Dim mnrlml As String = String.Empty    'Kopiekanteck
        Dim mlm As String = String.Empty    'Anfang/ Ende
        Dim mw3 As String = String.Empty
        Dim mw1 As String
        Dim ised, i, j, mpnr, mrd, mnr, mhh, anz, mnr2e, mljman As Short
        Dim result1, result2, flag, flam, mbBldSuche As Boolean

        ' result2 records that two intermediate connections were searched. Such a search changes
        ' how two candidates are chosen further down.
        result2 = False
        'Anfang/ Ende herausfinden
        If Len(psLm) = 1 Then
            ' psLm of length 1 is "A" or "E". Length 3, as in "KLA", gives end "A" and side "L".
            ' Any other length leaves mlm empty, and the code below then treats the point as an
            ' end.
            mlm = psLm
        ElseIf Len(psLm) = 3 Then
            mlm = Right(psLm, 1) : mnrlml = Mid(psLm, 2, 1)
        End If

        'Gibt es Verbindungen oder Kopplungen in andere Richtungen
        result1 = True : flag = True

        'MMMMMMMMMMMMMMMM Anschluss, Verbindung feststellen MMMMMMMMMMMMMMMMMMMMMMMMMMM
        For ised = 1 To ptEcke.anz
            ' Looks for the corner slot of this connection, of kind psVt with number piVsnr. A
            ' matching slot above 2, or a "P" slot met before the match, clears result1. If
            ' nothing matches, mrd keeps its initial 0.
            If ptEcke.zutr(ised).kenn = psVt And _
                ptEcke.zutr(ised).nr = piVsnr Then
                'MMMMMMMMMMMM Verwendete Linienposition feststellen MMMMMMMMMMMMMMM
                mrd = ised
                'Nichtmittelverbindung
                If mrd > 2 Then result1 = False
                Exit For
            Else
                If ptEcke.zutr(ised).kenn = "P" Then
                    result1 = False
                End If
            End If
        Next ised

        ' anz counts the candidates. The list starts with one element and grows by one for each
        ' candidate, so the entries used are 1..anz.
        anz = 0
        ReDim mrHilfpfnr(1)
        Utility.Initialize(mrHilfpfnr)
        ' mljman is the hz bit tested for this end: 64 for the start, 128 for anything else.
        If mlm = "A" Then
            mljman = 64
        Else
            mljman = 128
        End If

        '*********************************************************************************************
        'Einlenken, welcher Teil, wo liegt, denn es sind 3 Teile der Profils zu unterscheiden:
        'Linker Überhang, Mittelteil und Rechter überhang. In Abhängigkeit davon, was vorhanden ist 
        '(WBLS) muss der Anschlusspunkt andres abgehandelt werden.
        '*********************************************************************************************
        If mrd = 1 And (((Asc_C(BS0prs(piPfNr).kz) And 2) = 0) Or _
            ((Asc_C(BS0prs(piPfNr).kz) And 2) = 2 And (Asc_C(BS0prs(piPfNr).hz) And mljman) > 0)) Then
            'Dann ist eine normale Mittelverbindung, d.h. eine Verbindung die den Rahmen zusammmenhält
            'Dabei wird Anfang/ Ende nicht berücksichtigt. Es wird aussen --> bis zum Anfang/ Ende gerechnet.
            mnr = ptEcke.zutr(2).nr
            ' Slot 1 counts as a plain middle connection when kz bit 2 is clear, or when bit 2 is
            ' set and the end's hz bit is set. Only the partner in slot 2 is searched, in mode
            ' "E".
            mw3 = ptEcke.zutr(2).kenn.ToString
            mw = "E"
            MBPF_mitteaussen(pbNochNichtRichtung, psLm, piPfNr, mw3, (mnr), anz, mrHilfpfnr, _
                                        mw, BS0z, BS0zwbld, BS0prs, BS0kz, BS0koppueb, BS0koppteil)
        ElseIf result1 Then
            ' When every slot up to the match is a middle connection, all frame parts are scanned
            ' along the profile's own line or coupling edge. This uses kind "B", number 0 and mode
            ' "A".
            mw = "A" : mw1 = "B"
            'Pfkoordinaten über die Bauteilgrenze nach außen feststellen.
            MBPF_mitteaussen(pbNochNichtRichtung, psLm, piPfNr, mw1, 0, anz, mrHilfpfnr, _
                                        mw, BS0z, BS0zwbld, BS0prs, BS0kz, BS0koppueb, BS0koppteil)
        Else
            'Aussenkante benutzen.
            'Verbindungsrichtung wird übernommen.
            flag = False
            ' Otherwise the outer edge is used. flag becomes False, which reverses the fallback
            ' choice at the end, and the sitz code of the matched slot selects the case.
            mw3 = ptEcke.zutr(mrd).sitz.ToString
            mw = "E"
            'auf die Bezeichnung der Ecke selektieren
            Select Case mw3
                ' Codes from character 1 to 15 store two slot indexes in zwischen as tens and
                ' units, so 23 means slots 2 and 3. Both slots are searched with the same mode
                ' variable mw.
                Case StringTools.Chr(1) To StringTools.Chr(15)
                    'Hier kann es den Fall geben, dass oben wbl und unt bdr oder so
                    'In diesem Fall müssen zwei Unterportale untersucht werden, da ja nicht klar ist, wo der 
                    'eigentliche Rahmen verlauft.
                    mri2(1) = Asc_C(ptEcke.zutr(mrd).zwischen) \ 10
                    mri2(2) = Asc_C(ptEcke.zutr(mrd).zwischen) Mod 10
                    For ised = 1 To 2
                        MBPF_mitteaussen(pbNochNichtRichtung, psLm, piPfNr, ptEcke.zutr(mri2(ised)).kenn.ToString, (ptEcke.zutr(mri2(ised)).nr), anz, mrHilfpfnr, _
                                            mw, BS0z, BS0zwbld, BS0prs, BS0kz, BS0koppueb, BS0koppteil)
                    Next ised
                    result2 = True
                ' Every slot before the matched one is searched. mw is passed by reference, so if
                ' MBPF_mitteaussen switches it to "K", the remaining calls in this loop skip the
                ' frame scan.
                Case Else
                    'Zwischenkanten und Lücken sowie Öffnungsprofile rechts gibt es
                    'nicht (Sie sind höchstens oben), da sie sich sonst überschneiden würden
                    For ised = 1 To mrd - 1
                        MBPF_mitteaussen(pbNochNichtRichtung, psLm, piPfNr, ptEcke.zutr(ised).kenn.ToString, (ptEcke.zutr(ised).nr), anz, mrHilfpfnr, _
                                            mw, BS0z, BS0zwbld, BS0prs, BS0kz, BS0koppueb, BS0koppteil)
                    Next ised
            End Select
        End If

        'Falls vorzeitige Verweilen festgestellt worden ist.
        If xsAllgVerw.Value = "FF" Then
            ' "FF" set by MBPF_hilfpfnrausPR aborts the search with no result and without logging
            ' an error.
            csFehlerzeile = mlMerkerror : Exit Sub
        End If

        'Gibt es keine infragekommenden Pfkoordinaten
        If anz = 0 Then
            'keine infrage kommenden Pfkoordinaten gefunden                                    218
            Call ALLG_FEHL_aufnehmen(2, 400, 0, String.Empty, 218, False)
            ' No candidate at all is logged as error 218. The outputs keep whatever the caller
            ' passed in.
            csFehlerzeile = mlMerkerror : Exit Sub
        End If

        'MMMMMMMMMMMMMM sortieren nach x bei horizontalen und y ... bei vert. MMMMMMMMMMMMMMMMMMMMMMMMMMMMMMMMMMMMMM
        'Die bis zur äußeren Grenze des Bauteils infrage kommenden Pfkoordinaten werden geordnet.
        If prstab(piPfNr).kode Mod 2 = 0 Or prstab(piPfNr).kode = 7 Then
            ' -mmm-mmm- x-Richtung
            For i = 1 To anz - 1
                ' An exchange sort orders the candidates ascending by x when the prstab kode is
                ' even or equal to 7, and by y otherwise. For example, x values 50, 10, 30 become
                ' 10, 30, 50, so index 1 holds the smallest coordinate.
                For j = i + 1 To anz
                    If mrHilfpfnr(j).x < mrHilfpfnr(i).x Then
                        Swap(Of HilfstabellePfnr)(mrHilfpfnr(i), mrHilfpfnr(j))
                    End If
                Next j
            Next i
        Else
            ' -mmm-mmm- y-Richtung
            For i = 1 To anz - 1
                For j = i + 1 To anz
                    If mrHilfpfnr(j).y < mrHilfpfnr(i).y Then
                        Swap(Of HilfstabellePfnr)(mrHilfpfnr(i), mrHilfpfnr(j))
                    End If
                Next j
            Next i
        End If

        'MMMMMMMMMMMMM Zwei Zwischenverbindungen: den passenden Wert nehmen MMMMMMMMMMMMMMMMMMM
        If result2 And anz = 2 Then
            ' After a search over two slots with exactly two candidates, the start takes the
            ' larger (second) candidate and the end the smaller (first). With mlm neither "A" nor
            ' "E", the routine still returns here without setting any output.
            If mlm = "A" Then
                peXkoord = mrHilfpfnr(2).x : peYkoord = mrHilfpfnr(2).y : piAnsNr = mrHilfpfnr(2).snr
            ElseIf mlm = "E" Then
                peXkoord = mrHilfpfnr(1).x : peYkoord = mrHilfpfnr(1).y : piAnsNr = mrHilfpfnr(1).snr
            End If
            csFehlerzeile = mlMerkerror : Exit Sub
        End If

        If anz > 1 Then
            ' With more than one candidate, korra(1) and korra(2) collect the corner's frame parts
            ' (plain numbers) and other profiles (+1000), and korra(3) and korra(4) collect
            ' neighbouring frame parts. korre does the same for the profile's own corner when its
            ' coupling has more than two parts.
            korra(1) = 0 : korra(2) = 0
            korre(1) = 0 : korre(2) = 0

            'Außenkoordinate des Endpunkts aufsuchen
            If mlm = "A" Then
                mnr2e = prstab(piPfNr).nr1
            Else
                mnr2e = prstab(piPfNr).nr2
            End If
            ' Only the first BSidpe entry for this profile is used. korre is filled from the
            ' prstab corner before mnr2e is replaced by the connection's corner. Without an entry,
            ' mnr2e stays on the prstab corner.
            For ised = 1 To BSiz.idpe
                If BSidpe(ised).pnr = piPfNr Then
                    flam = False
                    'MMMMMMMMMMMMM festzustellen ob Kopplung mit mehr als zwei Teilen MMMMMMMMMMMMMMMMMMMM
                    If (Asc_C(BS0prs(piPfNr).kz) And 4) = 4 Then
                        For i = 1 To BS0kz.kpu
                            If BS0koppueb(i).pnr = piPfNr Then
                                If BS0koppueb(i).anzt > 2 Then flam = True
                                Exit For
                            End If
                        Next i
                    End If
                    If flam Then
                        For i = 1 To 2
                            If eckentab(mnr2e).zutr(i).kenn = "B" Then
                                korre(i) = eckentab(mnr2e).zutr(i).nr
                            ElseIf eckentab(mnr2e).zutr(i).kenn = "P" Then
                                If eckentab(mnr2e).zutr(i).nr <> piPfNr Then
                                    korre(i) = eckentab(mnr2e).zutr(i).nr + 1000
                                End If
                            End If
                        Next i
                    End If
                    'Endegefunden
                    If mlm = "A" Then
                        mnr2e = BSidpe(ised).enr1
                    Else
                        mnr2e = BSidpe(ised).enr2
                    End If

                    Exit For
                End If
            Next ised
            mbBldSuche = False
            ' Frame slots of a type other than "l", on a profile without a many-part coupling,
            ' also record the predecessor frame part (at the start) or successor (otherwise) in
            ' korra(3) or korra(4). They also enable the neighbour-aware pick in
            ' MBPF_BldNrGefunden.
            For ised = 1 To 2
                If eckentab(mnr2e).zutr(ised).kenn = "B" Then
                    korra(ised) = eckentab(mnr2e).zutr(ised).nr
                    If (BS0zwbld(korra(ised)).typ <> "l") And (Not flam) Then
                        mbBldSuche = True
                        If mlm = "A" Then
                            korra(ised + 2) = Vorgaengerzwbld(korra(ised), 1, BS0zwbld)
                        Else
                            korra(ised + 2) = Nachfolgerzwbld(korra(ised), 1, BS0zwbld)
                        End If
                    End If

                ElseIf eckentab(mnr2e).zutr(ised).kenn = "P" Then
                    ' A "P" slot naming another profile is stored with the +1000 offset, the same
                    ' form candidates carry. A slot naming this profile stays 0.
                    If eckentab(mnr2e).zutr(ised).nr <> piPfNr Then
                        korra(ised) = eckentab(mnr2e).zutr(ised).nr + 1000
                    End If

                End If
            Next ised

            'MMMMMMM ein Rahmen und ein Profil als Anschlußstelle MMMMMMMMMMMMM
            If anz = 2 Then
                ' A frame part in slot 1 and a profile in slot 2, with exactly two candidates,
                ' follow the same rule as the two-slot case: the start takes the second candidate
                ' and the end the first.
                If korra(1) > 0 And korra(1) < 1000 And korra(2) > 1000 Then
                    If mlm = "A" Then
                        peXkoord = mrHilfpfnr(2).x : peYkoord = mrHilfpfnr(2).y : piAnsNr = mrHilfpfnr(2).snr
                    ElseIf mlm = "E" Then
                        peXkoord = mrHilfpfnr(1).x : peYkoord = mrHilfpfnr(1).y : piAnsNr = mrHilfpfnr(1).snr
                    End If
                    csFehlerzeile = mlMerkerror : Exit Sub
                End If
            End If

            'MMMMMMMMMMMMMMM Anschluss an einen Rahmen suchen MMMMMMMMMMMMMMMMMMMMMMMM
            For ised = 1 To anz
                ' The frame search below runs only if no candidate is a profile whose kz bit 2 is
                ' clear. The loop ends with ised = anz + 1 exactly when it found none.
                If mrHilfpfnr(ised).snr > 1000 Then
                    If (Asc_C(BS0prs(mrHilfpfnr(ised).snr - 1000).kz) And 2) = 0 Then Exit For
                End If
            Next ised
            If ised = anz + 1 Then
                For ised = 1 To anz
                    If mrHilfpfnr(ised).snr > 1000 Then
                        mpnr = mrHilfpfnr(ised).snr - 1000
                        ' A profile candidate that is not marked "A" and has kz bit 2 set is
                        ' accepted if a BSidbp entry ties that profile to one of the corner's two
                        ' frame parts.
                        If mrHilfpfnr(ised).kz <> "A" And (Asc_C(BS0prs(mpnr).kz) And 2) = 2 Then
                            'Einspringender Profilstab auch:
                            For i = 1 To BSiz.idbp
                                If BSidbp(i).pnr = mpnr And _
                                    (BSidbp(i).bldnr = korra(1) Or BSidbp(i).bldnr = korra(2)) Then
                                    peXkoord = mrHilfpfnr(ised).x : peYkoord = mrHilfpfnr(ised).y
                                    piAnsNr = mrHilfpfnr(ised).snr
                                    csFehlerzeile = mlMerkerror : Exit Sub
                                End If
                            Next i
                        End If
                    Else
                        ' For a frame candidate, the neighbour-aware pick is tried first, then a
                        ' direct match with the corner's frame parts in korra, then with the
                        ' own-corner entries in korre. The first hit returns.
                        If mbBldSuche AndAlso MBPF_BldNrGefunden(mhh, piPfNr, mlm, korra, anz, mrHilfpfnr, BS0zwbld, BS0prs) Then
                            peXkoord = mrHilfpfnr(mhh).x : peYkoord = mrHilfpfnr(mhh).y : piAnsNr = mrHilfpfnr(mhh).snr
                            csFehlerzeile = mlMerkerror : Exit Sub
                        End If
                        If mrHilfpfnr(ised).snr = korra(1) Or mrHilfpfnr(ised).snr = korra(2) Then
                            peXkoord = mrHilfpfnr(ised).x : peYkoord = mrHilfpfnr(ised).y
                            piAnsNr = mrHilfpfnr(ised).snr
                            csFehlerzeile = mlMerkerror : Exit Sub
                        End If
                        If mrHilfpfnr(ised).snr = korre(1) Or mrHilfpfnr(ised).snr = _
                            korre(2) Then
                            peXkoord = mrHilfpfnr(ised).x : peYkoord = mrHilfpfnr(ised).y
                            piAnsNr = mrHilfpfnr(ised).snr
                            csFehlerzeile = mlMerkerror : Exit Sub
                        End If
                    End If
                Next ised
            End If
        End If

        'MMMMMMMMMMMM zwei Profile als Anschluß, ein äußerer und ein innerer MMMMMMMMMMMMMMMMMMMMMMMMM
        If anz = 2 Then
            ' With two profile candidates, one inside ("I") and one outside ("A"), the inside one
            ' is taken whatever its position in the sorted list.
            If mrHilfpfnr(1).snr > 1000 And mrHilfpfnr(2).snr > 1000 Then
                If (mrHilfpfnr(1).kz = "I" And mrHilfpfnr(2).kz = "A") Then
                    peXkoord = mrHilfpfnr(1).x : peYkoord = mrHilfpfnr(1).y : piAnsNr = mrHilfpfnr(1).snr
                    csFehlerzeile = mlMerkerror : Exit Sub
                ElseIf (mrHilfpfnr(1).kz = "A" And mrHilfpfnr(2).kz = "I") Then
                    peXkoord = mrHilfpfnr(2).x : peYkoord = mrHilfpfnr(2).y : piAnsNr = mrHilfpfnr(2).snr
                    csFehlerzeile = mlMerkerror : Exit Sub
                End If
            End If
        End If

        'MMMMMMMMMMMMMMMMMMMMMMMMMMMMMMMMMMMMMMMMMMMMMMMMMMMMMMMMMMMMMMMMMMM
        If mlm = "A" And flag Or _
            mlm = "E" And Not flag Then
            ' Fallback. And binds tighter than Or, so the first candidate (smallest coordinate) is
            ' taken for a start when flag is True or for an end when flag is False. Every other
            ' combination takes the last candidate.
            peXkoord = mrHilfpfnr(1).x : peYkoord = mrHilfpfnr(1).y : piAnsNr = mrHilfpfnr(1).snr
        Else
            peXkoord = mrHilfpfnr(anz).x : peYkoord = mrHilfpfnr(anz).y : piAnsNr = mrHilfpfnr(anz).snr
        End If

        csFehlerzeile = mlMerkerror

    End Sub

#End Region

#Region "MBPF_gerade"
    '-------------------------------------------------------------------------------------------------
    Public Sub MBPF_gerade(ByRef m As String, _
                           ByRef pfnr As Short, _
                           ByRef ax As Single, _
                           ByRef ay As Single, _
                           ByRef ex As Single, _
                           ByRef ey As Single, _
                           ByRef piFehler As Short, _
                           ByRef BS0prs() As Tprs, _
                           ByRef BS0kz As Tkpzaehler, _
                           ByRef BS0koppueb() As Tkopplungueberblick, _
                           ByRef BS0koppteil() As Tkopplungteil)
        '-------------------------------------------------------------------------------------------------
        Const flModulID As Integer = klModulID
        Dim mlMerkerror As Integer = csFehlerzeile : csFehlerzeile = flModulID + 10
        '-------------------------------------------------------------------------------------------------
        Dim icheinezeichnuingssen As Boolean
        Dim flmm As String = String.Empty
        Dim anz As Short
        Dim mxr, myr As Single
        Dim mds As Single
        Dim mrichtung As String = String.Empty    'Richtung des Profils
        Dim mbreit As String = String.Empty
        Dim dmml, dmmr As Single
        Dim mdmml, mdmmr As Single

        'Dem allgemeinen Aufruf entsprechend die sache gestalten:
        flmm = Left(m, 1) : m = Right(m, 1)
        ' m has two characters: the first becomes the mode flmm ("K" from the coupling path) and
        ' the last, the side "L" or "R", overwrites m. The caller's variable therefore changes.
        ' mrichtung is the profile's direction, which ParallelPunkt uses.
        mrichtung = CStr(Richtung(BS0prs(pfnr).koord.ax, BS0prs(pfnr).koord.ay, BS0prs(pfnr).koord.ex, BS0prs(pfnr).koord.ey, 0))
        mbreit = " "
        ' The width code is " " by default, "1" when kz bit 8 is set and "2" when only bit 16 is
        ' set. Together with side and mode it forms the case key.
        If (Asc_C(BS0prs(pfnr).kz) And 8) = 8 Then
            mbreit = "1"
        ElseIf (Asc_C(BS0prs(pfnr).kz) And 16) = 16 Then
            mbreit = "2"
        End If
        'Gibt es eine Kopplung beim bestimmten Profil
        icheinezeichnuingssen = False
        ' A coupled profile outside mode K takes its left and right widths from
        ' MBPF_Bockkoppbreiten. In mode K, dmml and dmmr stay 0.
        If (Asc_C(BS0prs(pfnr).kz) And 4) = 4 And flmm <> "K" Then
            'Kopplung. Neue Breitenmaße ermitteln
            icheinezeichnuingssen = True
            MBPF_Bockkoppbreiten(pfnr, dmml, dmmr, mbreit, BS0kz, BS0koppueb, BS0koppteil)
        End If

        ' The key joins side, width code and mode. "L2A" with breite 60 gives an offset of -60 and
        ' "R1A" gives +60, while "L1A" and "R2A" give 0 unless coupling widths apply. The sign
        ' chooses the side for ParallelPunkt.
        Select Case m & mbreit & flmm
            Case "L1A"     'Anfang linke Seite
                mds = 0
                If icheinezeichnuingssen Then mds = -dmml
            Case "L2A"     'Anfang linke Seite
                'Linke Aussenkante zur Anfangslinie
                mds = -BS0prs(pfnr).breite
                If icheinezeichnuingssen Then mds = -dmml
            Case "R1A"     'Anfang rechte Seite
                'Rechte Aussenkante zur Anfangslinie
                mds = BS0prs(pfnr).breite
                If icheinezeichnuingssen Then mds = dmmr
            Case "R2A"     'Anfang rechte Seite
                mds = 0
                If icheinezeichnuingssen Then mds = dmmr
            Case Else
                ' Mode K reads the coupling distances. A missing coupling (error 215) returns at
                ' once without changing ax..ey. With more than two parts the left side shifts by
                ' -dmml and the right by +dmmr, and otherwise both shift by -dmml.
                If flmm = "K" Then
                    MBPF_differenzkopplung(pfnr, anz, mdmml, mdmmr, piFehler, BS0prs, BS0kz, BS0koppueb, BS0koppteil)
                    If piFehler > 0 Then
                        csFehlerzeile = mlMerkerror : Exit Sub
                    End If
                    'Gibt es die Kopplung mit mehr als zwei Teilen
                    If anz > 2 Then
                        If m = "L" Then
                            mds = -mdmml
                        Else
                            mds = mdmmr
                        End If
                    Else
                        mds = -mdmml
                    End If

                Else
                    ' For any other key the shift is half the width to the chosen side, so breite
                    ' 60 gives -30 or +30. A coupled profile uses half of dmml for either side.
                    If m = "L" Then
                        If icheinezeichnuingssen Then
                            mds = -dmml / 2
                        Else
                            mds = -BS0prs(pfnr).breite / 2
                        End If
                    Else
                        If icheinezeichnuingssen Then
                            mds = dmml / 2
                        Else
                            mds = BS0prs(pfnr).breite / 2
                        End If
                    End If
                End If
        End Select
        ' With mds of 0, mxr and myr keep their initial 0, so the returned line is the profile
        ' itself.
        If mds <> 0 Then ParallelPunkt(mrichtung, BS0prs(pfnr).koord, mds, mxr, myr, False)

        'Funktionswerte übergeben
        ax = BS0prs(pfnr).koord.ax + mxr : ay = BS0prs(pfnr).koord.ay + myr
        ex = BS0prs(pfnr).koord.ex + mxr : ey = BS0prs(pfnr).koord.ey + myr
        csFehlerzeile = mlMerkerror
    End Sub

#End Region

#Region "MBPF_hilfpfnrausBLD"
    ''' <summary>
    ''' Adds at most one candidate, kind "I", where the line from (vAx,vAy) to (vEx,vEy) meets the
    ''' outer edge of frame part k. A straight part ("l") uses a line intersection limited to the
    ''' edge's range. An arc uses the circle through BSbogen's centre and radius, filtered by
    ''' PunktinBogen.
    ''' </summary>
    Public Sub MBPF_hilfpfnrausBLD(ByRef m As String, _
                                   ByRef k As Short, _
                                   ByRef vAx As Single, _
                                   ByRef vAy As Single, _
                                   ByRef vEx As Single, _
                                   ByRef vEy As Single, _
                                   ByRef anz As Short, _
                                   ByRef ptHilfpfnr() As HilfstabellePfnr, _
                                   ByRef BS0zwbld() As Tzwblendrahmen)
        '------------------------------------------------------------------------------------------------
        Const flModulID As Integer = klModulID
        Dim mlMerkerror As Integer = csFehlerzeile : csFehlerzeile = flModulID + 12
        '------------------------------------------------------------------------------------------------
        Dim my, mx, rx, ry As Single
        Dim mx2, my2, mx3, my3 As Single
        Dim bx, by, br2 As Single
        Dim mxme, mvage As Single
        Dim nulldrei As String = String.Empty
        Dim x1 As String = String.Empty
        Dim mh1 As Short

        rx = BS0zwbld(k).aussen.ax : ry = BS0zwbld(k).aussen.ay
        mx = BS0zwbld(k).aussen.ex : my = BS0zwbld(k).aussen.ey

        'MMMMMMMMMMMM Gerade abhandeln MMMMMMMMMMMMMMMMMMMMMMMMMM
        If BS0zwbld(k).typ = "l" Then
            mh1 = Schnittlinielinie(vAx, vAy, vEx, vEy, _
                                    rx, ry, mx, my, _
                                    mx2, my2, False)
            ' Only a result of 1 from the line intersection is used. The point must then lie
            ' within the edge's y range if the edge is vertical, otherwise within its x range.
            If mh1 = 1 Then

                'Profil nicht über die gesamte Bauteilgrenze geht.

                If rx = mx Then
                    ' The range check allows 0.001 of slack, so for an edge from y 100 to 200 a
                    ' point at 200.0005 is accepted and one at 200.002 is not.
                    If (Minimum(ry, my) - 0.001 <= my2 And _
                        my2 <= (Maximum(ry, my) + 0.001)) Then
                        'Wenn Punkt im Bereich y liegt.
                        MBPF_hilfpfnrfuellen(anz, ptHilfpfnr, mx2, my2, k, "I")
                    End If
                Else
                    If (Minimum(rx, mx) - 0.001 <= mx2 And _
                        mx2 <= (Maximum(rx, mx) + 0.001)) Then
                        'Wenn Punkt im Bereich x liegt.
                        MBPF_hilfpfnrfuellen(anz, ptHilfpfnr, mx2, my2, k, "I")
                    End If
                End If
            End If
        Else
            'Bogen: Schnittpunkte der Profillinie mit dem Kreis suchen
            bx = BSbogen(BS0zwbld(k).ptr).mpx : by = BSbogen(BS0zwbld(k).ptr).mpy : br2 = BSbogen(BS0zwbld(k).ptr).radius
            mh1 = Schnittkreislinie(vAx, vAy, vEx, vEy, _
                                    bx, by, br2, _
                                    mx2, my2, mx3, my3, 1, 0, 0, 0, 0, False, 0.01)
            ' Case 1 keeps the single circle point if it lies on the arc. Case 2 has two points:
            ' for type "k" both count, and for other types each is tested with PunktinBogen and
            ' recorded as a "1" in its flag string.
            Select Case mh1
                Case 1
                    If PunktinBogen("O", BS0zwbld(k).typ.ToString, _
                                    bx, by, rx, ry, mx, my, _
                                    mx2, my2) Then
                        MBPF_hilfpfnrfuellen(anz, ptHilfpfnr, mx2, my2, k, "I")
                    End If
                Case 2
                    nulldrei = "0"
                    x1 = "0"
                    If BS0zwbld(k).typ <> "k" Then
                        If PunktinBogen("O", BS0zwbld(k).typ.ToString, bx, by, rx, ry, mx, my, _
                                mx2, my2) Then
                            nulldrei = "1"
                        End If
                        If PunktinBogen("O", BS0zwbld(k).typ.ToString, bx, by, rx, ry, mx, my, _
                            mx3, my3) Then
                            x1 = "1"
                        End If
                    End If
                    ' When both points are valid, the outer one is chosen by end and arc type. For
                    ' a vertical line, the start on type "a" or the end on other types takes the
                    ' larger y, otherwise the smaller. With my2 = 120, my3 = 180, m "A" and type
                    ' "a", y 180 is taken. Horizontal lines compare x in the same way.
                    If BS0zwbld(k).typ = "k" Or (nulldrei & x1 = "11") Then
                        'Wenn gerade, dann P1 ist richtig, da A, E geordnet
                        mxme = mx2 : mvage = my2
                        If vAx = vEx Then
                            'Vertikale Richtung
                            If (m = "A" And BS0zwbld(k).typ = "a") Or (m = "E" And BS0zwbld(k).typ <> "a") Then
                                'größes y ist außen
                                If my3 > my2 Then mxme = mx3 : mvage = my3
                            ElseIf (m = "A" And BS0zwbld(k).typ <> "a") Or (m = "E" And BS0zwbld(k).typ = "a") Then
                                'kleinere y ist außen
                                If my3 < my2 Then mxme = mx3 : mvage = my3
                            End If
                        Else
                            'horizontale Richtung
                            If (m = "A" And BS0zwbld(k).typ = "a") Or (m = "E" And BS0zwbld(k).typ <> "a") Then
                                'Größeres x ist außen
                                If mx3 > mx2 Then mxme = mx3 : mvage = my3
                            ElseIf (m = "A" And BS0zwbld(k).typ <> "a") Or (m = "E" And BS0zwbld(k).typ = "a") Then
                                'Kleineres x ist außen
                                If mx3 < mx2 Then mxme = mx3 : mvage = my3
                            End If
                        End If


                        MBPF_hilfpfnrfuellen(anz, ptHilfpfnr, mxme, mvage, k, "I")
                    ElseIf nulldrei & x1 = "10" Then
                        'Punkt P1
                        MBPF_hilfpfnrfuellen(anz, ptHilfpfnr, mx2, my2, k, "I")

                    ElseIf nulldrei & x1 = "01" Then
                        'Punkt P2
                        MBPF_hilfpfnrfuellen(anz, ptHilfpfnr, mx3, my3, k, "I")
                    End If
            End Select
        End If
        csFehlerzeile = mlMerkerror
    End Sub
#End Region
#Region "MBPF_hilfpfnrausPR"
    ''' <summary>
    ''' Adds one candidate where the line (peVax..peVey) crosses profile piVbsnr. In mode "A" the
    ''' partner's centre line is used. Otherwise its edge comes from MBPF_gerade, on the side given
    ''' by where this profile's opposite end lies. The candidate gets snr 1000 + piVbsnr and kz "I"
    ''' inside the partner's extent, or "A" outside it.
    ''' </summary>
    Public Sub MBPF_hilfpfnrausPR(ByRef pbNochNichtRichtung As Boolean(), _
                                  ByRef psWas As String, _
                                  ByRef piPfNr As Short, _
                                  ByRef piVbsnr As Short, _
                                  ByRef peVax As Single, _
                                  ByRef peVay As Single, _
                                  ByRef peVex As Single, _
                                  ByRef peVey As Single, _
                                  ByRef piAnz As Short, _
                                  ByRef ptHilfpfnr() As HilfstabellePfnr, _
                                  ByRef BS0prs() As Tprs, _
                                  ByRef BS0kz As Tkpzaehler, _
                                  ByRef BS0koppueb() As Tkopplungueberblick, _
                                  ByRef BS0koppteil() As Tkopplungteil, _
                                  ByRef BS0zwbld() As Tzwblendrahmen)
        '-------------------------------------------------------------------------------------------------
        Const flModulID As Integer = klModulID
        Dim mlMerkerror As Integer = csFehlerzeile : csFehlerzeile = flModulID + 14
        '------------------------------------------------------------------------------------------------
        Dim fehler As Short
        Dim kz2 As String = String.Empty
        Dim kz As String = String.Empty
        Dim mg1 As String = String.Empty
        Dim my, mx, rx, ry As Single
        Dim mxp, myp As Single
        Dim mx2, my2 As Single
        Dim mh1 As Short
        Dim rkj As String

        'Checken, ob der Prpf, evtl schon ausgerichtet worden ist
        If pbNochNichtRichtung(piVbsnr) Then
            xsAllgVerw = "FF"
            csFehlerzeile = mlMerkerror : Exit Sub
        End If

        kz = Left(psWas, 1)

        If kz = "A" Then
            'Verbindung vom Anfang aus gemacht, d.h., Bauteil muss von 1 bis 2 angeschrieben,
            'dann eine der Richtung entsprechende Anfangskoordinate bis zur Bauteilgrenze.
            rx = BS0prs(piVbsnr).koord.ax : ry = BS0prs(piVbsnr).koord.ay
            mx = BS0prs(piVbsnr).koord.ex : my = BS0prs(piVbsnr).koord.ey
        Else
            'MMMMMMMMMMMMMMMM Verbindung ab der Wand MMMMMMMMMMMMMMMMMMMMMMMMMMMMMMM
            If Right(psWas, 1) = "A" Then
                ' The reference is the opposite end: for an "A" end the profile's end point,
                ' otherwise its start. Its side relative to the partner decides which partner edge
                ' is used.
                mxp = BS0prs(piPfNr).koord.ex : myp = BS0prs(piPfNr).koord.ey
            Else
                mxp = BS0prs(piPfNr).koord.ax : myp = BS0prs(piPfNr).koord.ay
            End If

            ' The side code from Vonrechtsoderlinks becomes a character, and kz + kz2 forms the
            ' mode-and-side argument of MBPF_gerade. A MBPF_gerade error leaves no candidate.
            kz2 = CStr(StringTools.Chr(CByte(Vonrechtsoderlinks("O", 32, BS0prs(piVbsnr).koord.ax, _
                              BS0prs(piVbsnr).koord.ay, BS0prs(piVbsnr).koord.ex, _
                              BS0prs(piVbsnr).koord.ey, mxp, myp))))

            rkj = kz & kz2
            MBPF_gerade(rkj, piVbsnr, rx, ry, mx, my, fehler, BS0prs, BS0kz, BS0koppueb, BS0koppteil)
            If fehler > 0 Then
                csFehlerzeile = mlMerkerror : Exit Sub
            End If
        End If

        mh1 = Schnittlinielinie(peVax, peVay, peVex, peVey, _
                                rx, ry, mx, my, _
                                mx2, my2, False)

        If mh1 = 1 Then

            'Profil nicht über die gesamte Bauteilgrenze geht.
            mg1 = "A"
            ' Unlike MBPF_hilfpfnrausBLD this range check has no tolerance, so a point just past
            ' the partner's end is marked "A".
            If rx = mx Then
                If Minimum(ry, my) <= my2 And my2 <= Maximum(ry, my) Then
                    'Wenn Punkt im Bereich y liegt.
                    mg1 = "I"
                End If
            Else
                If Minimum(rx, mx) <= mx2 And _
                        mx2 <= Maximum(rx, mx) Then
                    'Wenn Punkt im Bereich x liegt.
                    mg1 = "I"
                End If
            End If

            'übereinstimmungsform
            If piVbsnr > piPfNr Then
                ' Only partners numbered higher than the own profile are checked against their
                ' tied frame parts. A point outside them is downgraded to "A".
                If Not MBPF_PruefungBockOk(piVbsnr, my2, mx2, BS0zwbld) Then
                    mg1 = "A"
                End If
            End If
            'hier wird der Pfnr 1000 aufgeschlagen. Dieser wird erst später beim
            'speichern wieder geändert.
            MBPF_hilfpfnrfuellen(piAnz, ptHilfpfnr, mx2, my2, 1000 + piVbsnr, mg1)
        End If

        csFehlerzeile = mlMerkerror
    End Sub
#End Region
#Region "MBPF_hilfpfnrfuellen"
    ''' <summary>
    ''' Appends one candidate. It raises piAnz, grows the array to that index and stores the first
    ''' character of psKz, which must not be empty, together with snr, x and y. Index 0 stays
    ''' unused, so entries run 1..piAnz.
    ''' </summary>
    Public Sub MBPF_hilfpfnrfuellen(ByRef piAnz As Short, _
                                    ByRef ptHilfpfnr() As HilfstabellePfnr, _
                                    ByRef peX As Single, _
                                    ByRef peY As Single, _
                                    ByRef piSnr As Short, _
                                    ByRef psKz As String)
        '-------------------------------------------------------------------------------------------------
        Const flModulID As Integer = klModulID
        Dim mlMerkerror As Integer = csFehlerzeile : csFehlerzeile = flModulID + 16
        '-------------------------------------------------------------------------------------------------
        piAnz += 1
        ReDim Preserve ptHilfpfnr(piAnz)
        Utility.Initialize(ptHilfpfnr)
        With ptHilfpfnr(piAnz)
            .kz = psKz(0)
            .snr = piSnr
            .x = peX
            .y = peY
        End With
        csFehlerzeile = mlMerkerror
    End Sub
#End Region
#Region "MBPF_keinePFverbindung"
    ''' <summary>
    ''' Returns True unless either profile's start or end pointer names the other in the +1000 form.
    ''' For example, profile 3 with aptr 1007 is linked to profile 7, so the result is False in both
    ''' argument orders.
    ''' </summary>
    Public Function MBPF_keinePFverbindung(ByRef piPnr1 As Short, _
                                           ByRef piPnr2 As Short, _
                                           ByRef BS0prs() As Tprs) As Boolean
        '-------------------------------------------------------------------------------------------------
        Const flModulID As Integer = klModulID
        Dim mlMerkerror As Integer = csFehlerzeile : csFehlerzeile = flModulID + 18
        '-------------------------------------------------------------------------------------------------
        MBPF_keinePFverbindung = True
        If BS0prs(piPnr1).aptr = 1000 + piPnr2 Or _
            BS0prs(piPnr1).eptr = 1000 + piPnr2 Then
            MBPF_keinePFverbindung = False
            csFehlerzeile = mlMerkerror
        ElseIf BS0prs(piPnr2).aptr = 1000 + piPnr1 Or _
            BS0prs(piPnr2).eptr = 1000 + piPnr1 Then
            MBPF_keinePFverbindung = False
            csFehlerzeile = mlMerkerror
        Else
            csFehlerzeile = mlMerkerror
        End If

    End Function
#End Region
#Region "MBPF_keinSonderfall"
    ''' <summary>
    ''' Returns False when piPnr appears as the first or second pnr of any entry 1..BSzsondprs, and
    ''' True otherwise, including when that count is 0.
    ''' </summary>
    Public Function MBPF_keinSonderfall(ByRef piPnr As Short) As Boolean
        '-------------------------------------------------------------------------------------------------
        Const flModulID As Integer = klModulID
        Dim mlMerkerror As Integer = csFehlerzeile : csFehlerzeile = flModulID + 20
        '-------------------------------------------------------------------------------------------------
        Dim lauf As Short
        For lauf = 1 To BSzsondprs
            If BSsondprs(lauf).pnr(1) = piPnr Or _
                BSsondprs(lauf).pnr(2) = piPnr Then
                MBPF_keinSonderfall = False
                csFehlerzeile = mlMerkerror
                Exit Function
            End If
        Next lauf
        MBPF_keinSonderfall = True
        csFehlerzeile = mlMerkerror
    End Function
#End Region
#Region "MBPF_mitteaussen"
    ''' <summary>
    ''' Collects candidates for one end. It builds the reference line, which is the profile itself
    ''' for a one-letter lm or its shifted coupling edge from MBPF_gerade for a three-letter lm. For
    ''' vt "P" it then asks that profile; otherwise it scans frame parts, unless bldrmod is "K".
    ''' </summary>
    Public Sub MBPF_mitteaussen(ByRef nochnichtrichtung As Boolean(), _
                                ByRef lm As String, _
                                ByRef pfnr As Short, _
                                ByRef vt As String, _
                                ByRef vsnr As Short, _
                                ByRef anz As Short, _
                                ByRef ptHilfpfnr() As HilfstabellePfnr, _
                                ByRef bldrmod As String, _
                                ByRef BS0z As Tzaehler, _
                                ByRef BS0zwbld() As Tzwblendrahmen, _
                                ByRef BS0prs() As Tprs, _
                                ByRef BS0kz As Tkpzaehler, _
                                ByRef BS0koppueb() As Tkopplungueberblick, _
                                ByRef BS0koppteil() As Tkopplungteil)
        '-----------------------------------------------------------------------------------
        Const flModulID As Integer = klModulID
        Dim mlMerkerror As Integer = csFehlerzeile : csFehlerzeile = flModulID + 22
        '----------------------------------------------------------------------------------- Programmbeschreibung
        'Dieses Programm, sucht den Startpunkt für den Anschluß auf der Aussenkante des Rahmen
        'Startpunkt von der Aussenkante entlang der Profilrichtung. (x-Gerade, y-Gerade)
        'Ergebnis: infrage kommende Koordinaten, Anzahl = anz
        '-----------------------------------------------------------------------------------

        Dim ised, i, lauf, lastz, flhfpf, fehler As Short
        Dim mnrlml As String = String.Empty    'Kopiekanteck
        Dim mlm As String = String.Empty    'Seite (Links/ rechts)
        Dim mseite As String = String.Empty    'Aufrufart
        Dim rx, ry, mx, my As Single

        'Die entsprechende Richtung feststellen
        If Len(lm) = 1 Then
            ' flhfpf is 2 for the plain case and 1 for the coupling case. Frame parts whose kz
            ' carries that bit are skipped in the scan below.
            mlm = lm : mseite = "A"
        ElseIf Len(lm) = 3 Then
            mlm = Right(lm, 1) : mnrlml = Mid(lm, 2, 1) : mseite = "K"
        End If

        'MMMMMMMM Bauteilgrenzlinie herausfinden. Koordinaten MMMMMMMMMMMMMMM
        If mseite = "A" Then
            rx = BS0prs(pfnr).koord.ax : ry = BS0prs(pfnr).koord.ay
            mx = BS0prs(pfnr).koord.ex : my = BS0prs(pfnr).koord.ey : flhfpf = 2
        Else
            ' An error in MBPF_gerade, for a coupling lookup that finds no entry, ends this search
            ' without any candidate.
            MBPF_gerade(mseite & mnrlml, pfnr, rx, ry, mx, my, fehler, BS0prs, BS0kz, BS0koppueb, BS0koppteil)
            If fehler <> 0 Then
                csFehlerzeile = mlMerkerror : Exit Sub
            End If

            flhfpf = 1
        End If

        If vt = "P" Then
            'Ist der Profil ein beseitigter Fehler, dann den Ersatzprofil nehmen
            If (Asc_C(BS0prs(vsnr).kz) And 1) = 1 Then
                For ised = 1 To BSiz.idpp
                    If BSidpp(ised).pnr1 = vsnr Then
                        vsnr = BSidpp(ised).pnr2
                        Exit For
                    End If
                Next ised
            End If

            'Pfuebergehen.
            MBPF_hilfpfnrausPR(nochnichtrichtung, mseite & mlm, pfnr, vsnr, rx, ry, mx, my, anz, ptHilfpfnr, _
                BS0prs, BS0kz, BS0koppueb, BS0koppteil, BS0zwbld)

            'Falls vorzeitige Verweilen festgestellt worden ist.
            If xsAllgVerw.Value = "FF" Then
                csFehlerzeile = mlMerkerror : Exit Sub
            End If

        ElseIf bldrmod <> "K" Then
            'Nicht Pfuebergehen, also wbl suchen.
            lauf = 1 : lastz = BS0z.zwbld
            'MMMMMMMMMMMMMMMMMMMMMMMMMMMMMMMMMMMMMMMMMMMMMMMMM
            If bldrmod = "E" Then
                ' Mode "E" limits the scan to frame part vsnr when that part lacks the flhfpf bit.
                ' If it has the bit, bldrmod becomes "K" and the loop still scans 1..zwbld.
                ' Because bldrmod is ByRef, the caller's variable keeps "K".
                If (Asc_C(BS0zwbld(vsnr).kz) And flhfpf) <> flhfpf Then
                    lauf = vsnr : lastz = vsnr
                Else
                    bldrmod = "K"
                End If
            End If
            'MMMMMMMMMMMMMMMMMMMMMMMMMMMMMMMMMMMMMMMMMMMMMMMMM
            For i = lauf To lastz
                If (Asc_C(BS0zwbld(i).kz) And flhfpf) <> flhfpf Then
                    ' Frame parts with kz bit 16 defer to the profile tied to them in BSidbp. With
                    ' no tie (vsnr 0) the frame part itself is used, and a tie to the own profile
                    ' adds nothing.
                    If (Asc_C(BS0zwbld(i).kz) And 16) = 16 Then
                        'MMMMMMMMMMMMMMMMMMMMMM Rahmenverbindung feststellen. MMMMMMMMMMMMMM
                        For ised = 1 To BSiz.idbp
                            If BSidbp(ised).bldnr = i Then
                                vsnr = BSidbp(ised).pnr : Exit For
                            End If
                        Next ised
                        'Es kann vorkommen, daß es keine Rahmenverbindung gibt.
                        'Wenn also Vsnr=0 ist, dann wird der Rahmen selbst genommen.
                        If vsnr = 0 Then
                            MBPF_hilfpfnrausBLD(mlm, i, rx, ry, mx, my, anz, ptHilfpfnr, BS0zwbld)
                        ElseIf vsnr <> pfnr Then
                            MBPF_hilfpfnrausPR(nochnichtrichtung, mseite & mlm, _
                                                pfnr, vsnr, rx, ry, mx, my, anz, _
                                                ptHilfpfnr, BS0prs, BS0kz, BS0koppueb, BS0koppteil, BS0zwbld)
                            If xsAllgVerw.Value = "FF" Then
                                csFehlerzeile = mlMerkerror : Exit Sub
                            End If
                        End If
                    Else
                        MBPF_hilfpfnrausBLD(mlm, i, rx, ry, mx, my, anz, ptHilfpfnr, BS0zwbld)
                    End If
                End If
            Next i
        End If
        csFehlerzeile = mlMerkerror
    End Sub
#End Region
#Region "MBPF_PruefungBockOk"
    ''' <summary>
    ''' Returns True when BSidbp ties no frame part to profile piPfNr. Otherwise each tied part's
    ''' outer edge is checked, by y range if the edge is vertical and by x range if not, with both
    ''' bounds inclusive. The first part the point falls outside of returns False.
    ''' </summary>
    Public Function MBPF_PruefungBockOk(ByRef piPfNr As Short, _
                                         ByRef peY As Single, _
                                         ByRef peX As Single, _
                                         ByRef BS0zwbld() As Tzwblendrahmen) As Boolean
        '-------------------------------------------------------------------------------
        Const flModulID As Integer = klModulID
        Dim mlMerkerror As Integer = csFehlerzeile : csFehlerzeile = flModulID + 24
        '----------------------------------------------------------------------------------- Programmbeschreibung
        'Bestimmen ob die bestimmte Anschlußkoordinate innerhalb des Anschlußrahmen gelegen ist.
        '-----------------------------------------------------------------------------------
        Dim mblds(1) As Short
        Dim i, mazf As Short
        Dim mrAussen As New echtkoord

        For i = 1 To BSiz.idbp
            If BSidbp(i).pnr = piPfNr Then
                mazf += 1
                ReDim Preserve mblds(mazf)
                mblds(mazf) = BSidbp(i).bldnr
            End If
        Next i

        MBPF_PruefungBockOk = True
        If mazf = 0 Then
            csFehlerzeile = mlMerkerror : Exit Function
        Else
            For i = 1 To mazf
                mrAussen = BS0zwbld(mblds(i)).aussen
                If mrAussen.ax = mrAussen.ex Then
                    If (Minimum(mrAussen.ay, mrAussen.ey) > peY Or peY > Maximum(mrAussen.ay, mrAussen.ey)) Then
                        MBPF_PruefungBockOk = False : Exit For
                    End If
                Else
                    If (Minimum(mrAussen.ax, mrAussen.ex) > peX Or peX > Maximum(mrAussen.ax, mrAussen.ex)) Then
                        MBPF_PruefungBockOk = False : Exit For
                    End If
                End If
            Next i
        End If

        csFehlerzeile = mlMerkerror
    End Function
#End Region
#Region "MBPF_BldNrGefunden"
    ''' <summary>
    ''' Counts candidates whose snr equals any of the four numbers in piBldrNr, and a candidate
    ''' equal to two entries counts twice. One hit returns its index. With two or more hits only the
    ''' first two are compared: for "A" the smaller y (vertical profile) or x wins, otherwise the
    ''' larger. No hit returns False with piIdx 0.
    ''' </summary>
    Public Function MBPF_BldNrGefunden(ByRef piIdx As Short, _
                                       ByVal piPnr As Short, _
                                       ByVal psLage As String, _
                                       ByRef piBldrNr() As Short, _
                                       ByVal piAnz As Short, _
                                       ByRef ptHilfpfnr() As HilfstabellePfnr, _
                                       ByRef BS0zwbld() As Tzwblendrahmen, _
                                       ByRef BS0prs() As Tprs) As Boolean
        '-----------------------------------------------------------------------------------
        Const flModulID As Integer = klModulID
        Dim mlMerkerror As Integer = csFehlerzeile : csFehlerzeile = flModulID + 28
        '-----------------------------------------------------------------------------------
        Dim i, mk, anzgef As Short
        Dim mgefidx(1) As Short
        Dim result As Boolean

        'Welche Rahmen-Nummern sind in Frage?
        result = False : piIdx = 0

        anzgef = 0
        For mk = 1 To piAnz
            For i = 1 To 4
                If ptHilfpfnr(mk).snr = piBldrNr(i) Then
                    anzgef += 1
                    ReDim Preserve mgefidx(anzgef)
                    mgefidx(anzgef) = mk
                End If
            Next i
        Next mk
        If anzgef > 0 Then
            result = True
            If anzgef = 1 Then
                piIdx = mgefidx(1)
            ElseIf (anzgef >= 2) Then
                If BS0prs(piPnr).koord.ax = BS0prs(piPnr).koord.ex Then
                    'Senkrechtes stück.
                    If (psLage = "A") Then
                        If (ptHilfpfnr(mgefidx(1)).y < ptHilfpfnr(mgefidx(2)).y) Then
                            piIdx = mgefidx(1)
                        Else
                            piIdx = mgefidx(2)
                        End If
                    Else
                        If ptHilfpfnr(mgefidx(1)).y > ptHilfpfnr(mgefidx(2)).y Then
                            piIdx = mgefidx(1)
                        Else
                            piIdx = mgefidx(2)
                        End If
                    End If
                Else
                    'Waagerechtes stück
                    If (psLage = "A") Then
                        If ptHilfpfnr(mgefidx(1)).x < ptHilfpfnr(mgefidx(2)).x Then
                            piIdx = mgefidx(1)
                        Else
                            piIdx = mgefidx(2)
                        End If
                    Else
                        If ptHilfpfnr(mgefidx(1)).x > ptHilfpfnr(mgefidx(2)).x Then
                            piIdx = mgefidx(1)
                        Else
                            piIdx = mgefidx(2)
                        End If
                    End If
                End If
            End If
        End If

        csFehlerzeile = mlMerkerror
        Return result
    End Function
#End Region

End Module
