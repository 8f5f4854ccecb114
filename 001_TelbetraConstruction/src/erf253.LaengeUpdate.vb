' Recomputes the two stored end points of doubling entries in the connection table BS0iverb
' whenever a frame length, allowance or corner changes. Each routine follows the same path:
' UMRI_Aufdopplung_DatenAusVerbindung loads the doubling's two data elements, a reference line is
' intersected with (or shifted against) the edge through point 1 and the edge through point 2, and
' the results are written reversed into x(1..2) and y(1..2) of the record at vbptr(lage). The Kurz
' and Lang routines only choose end, frame and line, then delegate to MBEV_Laenge_Update_BockAufd.
' MBEV_Laenge_Update_AufdZugabe uses MBEV_Laenge_Update_AufdZugabe_180 for one of its allowances.
' The two UrIdx functions are index lookups. Every routine saves csFehlerzeile on entry, sets its
' own value and restores the saved value before returning.
Imports Telbetra.Construction.Types
Imports Telbetra.Construction.Text

Partial Public Module erf253
    ''' <summary>
    ''' Walks the additional doublings 1..BS0z.iAufdZus and handles those that are not split and
    ''' have an end at corner piEckNr. For such an end, piLage and the end number choose ptKoord(1)
    ''' with piIdxEv(1) or ptKoord(2) with piIdxEv(2). The indices are stored on the doubling, and
    ''' the two intersections of the chosen line with the doubling edges are written to that end's
    ''' connection record.
    ''' </summary>
    Public Sub MBEV_Laenge_Update_AufdAussen(ByRef piIdxUeb As Short, ByRef piLage As Short, ByRef piEckNr As Short, ByRef piIdxEv() As Short, ByRef ptKoord() As echtkoord, ByRef BS0z As Tzaehler, ByRef BS0zusaufd() As Taufdopplung, ByRef BS0iverb() As Tiverbindung, ByRef BS0zkverb() As Tzkverbindung)

        ' The caller's csFehlerzeile is kept here and put back at the end, so the routine-specific
        ' value is only in effect while this routine runs.
        Dim VBFehlerzeileMerker As Integer = csFehlerzeile
        csFehlerzeile = 6083056
        ' Beschreibung:
        '  Laenge in Verbindungstabelle eintragen
        ' Parameter:
        '  piIdxUeb : (Ein-)Ausgabeparameter vom Typ Short
        '  piLage   : (Ein-)Ausgabeparameter vom Typ Short
        '  piEckNr  : (Ein-)Ausgabeparameter vom Typ Short
        '  piIdxEv  : (Ein-)Ausgabeparameter vom Typ Short[]
        '  ptKoord  : (Ein-)Ausgabeparameter vom Typ echtkoord[]
        '  BS0z     : (Ein-)Ausgabeparameter vom Typ Tzaehler
        '  BS0zusaufd : (Ein-)Ausgabeparameter vom Typ Taufdopplung[]
        '  BS0iverb : (Ein-)Ausgabeparameter vom Typ Tiverbindung[]
        '  BS0zkverb : (Ein-)Ausgabeparameter vom Typ Tzkverbindung[]
        Dim lnr As Short, lnr1 As Short, lnr2 As Short, ieckmit As Short
        ' pfEv receives the x and pfUe the y of the two intersection points; slot 0 is never used,
        ' because indexing is 1-based.
        Dim pfEv(2) As Single
        Dim pfUe(2) As Single
        Dim pA As New echtkoord
        ' Slots 1 and 2 receive the doubling's two data elements; each element holds two points
        ' (ePx/ePy index 1 and 2) that together define the two edges.
        Dim zabs As Aufdopplungsdaten() = New Aufdopplungsdaten(2) {}
        Utility.Initialize(zabs)
md253101:
        '-----------------------------
        For lnr = 1 To BS0z.iAufdZus
            ' Split doublings are skipped entirely, and their connection records stay as they
            ' were.
            If Not BS0zusaufd(lnr).bGeteilt Then
md253102:
                For lnr1 = 1 To 2
                    ' lnr1 is the end (1 or 2) of this doubling that sits at the requested corner.
                    If BS0zusaufd(lnr).iEckNr(lnr1) = piEckNr Then
md253103:
                        ' The concatenation yields a two-character string. For example, piLage 1
                        ' with end 2 gives "12", which selects the second line. If piLage is
                        ' neither 1 nor 2, no case matches, and pA and ieckmit keep the values
                        ' from an earlier match, or the initial new echtkoord and 0.
                        Select Case piLage & lnr1
                            Case "11", "22"
                                '-----------------------------
md253104:
                                pA = ptKoord(1).Clone()
                                ieckmit = piIdxEv(1)
                            Case "12", "21"
                                '-----------------------------
md253105:
                                pA = ptKoord(2).Clone()
                                ieckmit = piIdxEv(2)
                        End Select
                        ' CByte raises an overflow error for any index outside 0..255, including
                        ' negative ones.
                        BS0zusaufd(lnr).yEvIdx(lnr1) = CByte(ieckmit)
                        BS0zusaufd(lnr).yUebIdx(lnr1) = CByte(piIdxUeb)
md253106:
                        ' This call must come before the intersections, because they read zabs(1)
                        ' and zabs(2) as filled for doubling lnr.
                        Call UMRI_Aufdopplung_DatenAusVerbindung(True, lnr, zabs, BS0zusaufd, BS0iverb, BS0zkverb)
md253107:
                        ' This intersects line pA (ax,ay)-(ex,ey) with the edge from point 1 of
                        ' element 1 to point 1 of element 2. The result goes to pfEv(1)/pfUe(1).
                        Call Schnittlinielinie(pA.ax, pA.ay, pA.ex, pA.ey, zabs(1).ePx(1), zabs(1).ePy(1), zabs(2).ePx(1), zabs(2).ePy(1), pfEv(1), pfUe(1), False)
md253108:
                        ' The same intersection is done with the edge through the two points of
                        ' index 2.
                        Call Schnittlinielinie(pA.ax, pA.ay, pA.ex, pA.ey, zabs(1).ePx(2), zabs(1).ePy(2), zabs(2).ePx(2), zabs(2).ePy(2), pfEv(2), pfUe(2), False)
                        '-----------------------------
md253109:
                        For lnr2 = 1 To 2
                            ' The order is reversed: slot 1 of the record gets the second
                            ' intersection (3 - 1 = 2), and slot 2 gets the first.
                            BS0iverb(BS0zusaufd(lnr).vbptr(lnr1)).x(lnr2) = pfEv(3 - lnr2)
                            BS0iverb(BS0zusaufd(lnr).vbptr(lnr1)).y(lnr2) = pfUe(3 - lnr2)
                        Next lnr2
                        '-----------------------------
md253110:
                        ' Only the end loop is left here, so the outer loop goes on with the next
                        ' doubling. If both ends of a doubling lay at the corner, only end 1 would
                        ' be updated.
                        Exit For
                    End If
                Next lnr1
            End If
        Next lnr
        '-----------------------------
        csFehlerzeile = VBFehlerzeileMerker
    End Sub
    ''' <summary>
    ''' Corrects one end (piLage) of doubling piIdx, taken from BS0zusaufd when pbZusAufd is set and
    ''' from BS0aufd otherwise. It works only when that end's connection number iVerbSnr is
    ''' negative; then its absolute value names the frame. An allowance lZug is chosen, both
    ''' doubling edges are cut with Verschiebungsschnitt at distance -lZug, and the rounded cut
    ''' points are stored reversed in the end's connection record.
    ''' </summary>
    Public Sub MBEV_Laenge_Update_AufdZugabe(ByRef pbZusAufd As Boolean, ByRef peZugabe As Single, ByRef piLage As Short, ByRef piIdx As Short, ByRef piSuch As Short, ByRef BS0zwbld() As Tzwblendrahmen, ByRef BS0aufdf() As Short, ByRef BS0aufd() As Taufdopplung, ByRef BS0zusaufd() As Taufdopplung, ByRef BS0iverb() As Tiverbindung, ByRef BS0zkverb() As Tzkverbindung, ByRef BS0kz As Tkpzaehler, ByRef BS0koppueb() As Tkopplungueberblick, ByRef BS0koppteil() As Tkopplungteil)

        Dim VBFehlerzeileMerker As Integer = csFehlerzeile
        csFehlerzeile = 6083058
        ' Beschreibung:
        '  Laengen berichtigen
        ' Parameter:
        '  pbZusAufd : (Ein-)Ausgabeparameter vom Typ Boolean
        '  peZugabe : (Ein-)Ausgabeparameter vom Typ Single
        '  piLage   : (Ein-)Ausgabeparameter vom Typ Short
        '  piIdx    : (Ein-)Ausgabeparameter vom Typ Short
        '  piSuch   : (Ein-)Ausgabeparameter vom Typ Short
        '  BS0zwbld : (Ein-)Ausgabeparameter vom Typ Tzwblendrahmen[]
        '  BS0aufdf : (Ein-)Ausgabeparameter vom Typ Short[]
        '  BS0aufd  : (Ein-)Ausgabeparameter vom Typ Taufdopplung[]
        '  BS0zusaufd : (Ein-)Ausgabeparameter vom Typ Taufdopplung[]
        '  BS0iverb : (Ein-)Ausgabeparameter vom Typ Tiverbindung[]
        '  BS0zkverb : (Ein-)Ausgabeparameter vom Typ Tzkverbindung[]
        '  BS0kz    : (Ein-)Ausgabeparameter vom Typ Tkpzaehler
        '  BS0koppueb : (Ein-)Ausgabeparameter vom Typ Tkopplungueberblick[]
        '  BS0koppteil : (Ein-)Ausgabeparameter vom Typ Tkopplungteil[]
        Dim lnr As Short, lsnr As Short, lvnr As Short, licpz As Short, lidbp As Short, lxw As Short
        ' lAufdNr and laufdptr are passed to Verschiebungsschnitt; the code here does not read
        ' them afterwards.
        Dim lcpuzptr As Short, lAufdNr As Short
        Dim laufdptr(2) As Short
        Dim lx(2) As Single, ly(2) As Single, zx(3) As Single, zy(3) As Single
        Dim lZug As Single
        Dim lAx As String = ""
        ' lgrAbstand is set to a single blank before each Verschiebungsschnitt call and is passed
        ' in parentheses. Because of that, the callee gets a copy, and the variable itself never
        ' changes.
        Dim lgrAbstand As String = Nothing
        Dim lKoord As New echtkoord
        Dim Lz As Aufdopplungsdaten() = New Aufdopplungsdaten(2) {}
        ' Lz follows the same layout as in the routines above: slots 1 and 2, each with points of
        ' index 1 and 2.
        Utility.Initialize(Lz)
md253201:
        '-----------------------------
        If pbZusAufd Then
            ' The table that is read must match the one written at the end; both are chosen by
            ' pbZusAufd.
            Call UMRI_Aufdopplung_DatenAusVerbindung(True, piIdx, Lz, BS0zusaufd, BS0iverb, BS0zkverb)
        Else
            Call UMRI_Aufdopplung_DatenAusVerbindung(True, piIdx, Lz, BS0aufd, BS0iverb, BS0zkverb)
        End If
        '-----------------------------
        lsnr = BS0aufd(BS0aufdf(piSuch)).snr
        lvnr = Lz(piLage).iVerbSnr
        ' A zero or positive connection number leaves BS0iverb untouched. Otherwise the number is
        ' negated and used as the frame index lvnr.
        If lvnr < 0 Then
            '-----------------------------
            lvnr = CShort(-lvnr)
            ' The first edge is the line from point 1 of element 1 to point 1 of element 2. It is
            ' also the line that Richtung measures.
            lKoord.ax = Lz(1).ePx(1)
            lKoord.ay = Lz(1).ePy(1)
            lKoord.ex = Lz(2).ePx(1)
            lKoord.ey = Lz(2).ePy(1)
            lAx = Richtung(lKoord.ax, lKoord.ay, lKoord.ex, lKoord.ey, 0.0R)
            ' When Richtung returns "-1", the course of frame lsnr stands in for the edge
            ' direction.
            If lAx = "-1" Then lAx = BS0zwbld(lsnr).kurs
            ' bOfwGr180 of this end chooses the measured distance from
            ' MBEV_Laenge_Update_AufdZugabe_180. Otherwise the allowance is the frame's aufdbr
            ' plus peZugabe. For example, aufdbr 20 with peZugabe -20 gives 0, and that value
            ' sends the code into the coupling branch below.
            If BS0zwbld(lsnr).bOfwGr180(piLage) Then
md253202:
                lZug = MBEV_Laenge_Update_AufdZugabe_180(lvnr, piSuch, BS0zwbld, BS0aufdf, BS0aufd, BS0iverb, BS0zkverb)
            Else
md253203:
                lZug = BS0zwbld(lvnr).aufdbr + peZugabe
            End If
            '-----------------------------
            If lZug = 0.0 Then
md253204:
                ' Asc_C gives the character code of kz. Any nonzero result of the And with &H10
                ' counts as True, so the branch runs only when that bit is set.
                If Asc_C(BS0zwbld(lvnr).kz) And &H10 Then
                    '-----------------------------
md253205:
                    Dim BZug As Boolean = False
                    ' lxw is the corner to inspect. For end 1 it is the corner before frame lsnr,
                    ' and it wraps round to btz when lsnr is 1. For end 2 it is corner lsnr
                    ' itself.
                    If piLage = 1 Then
                        If lsnr = 1 Then
                            lxw = btz
                        Else
                            lxw = CShort(lsnr - 1)
                        End If
                    Else
                        lxw = lsnr
                    End If
                    ' The coupling allowance applies only when the corner has more than two
                    ' entries and the third entry's sitz is "F".
                    If eckentab(lxw).anz > 2 Then
                        If eckentab(lxw).zutr(3).sitz = "F" Then
                            BZug = True
                        End If
                    End If
                    '-----------------------------
                    If BZug Then
md253206:
                        ' The search runs from frame lvnr, through the BSidbp entry with that
                        ' bldnr, to its pnr, and then to the coupling overview with the same pnr.
                        For lnr = 1 To BSiz.idbp
md253207:
                            If BSidbp(lnr).bldnr = lvnr Then
md253208:
                                lidbp = BSidbp(lnr).pnr
md253209:
                                For licpz = 1 To BS0kz.kpu
md253210:
                                    If BS0koppueb(licpz).pnr = lidbp Then
                                        '-----------------------------
md253211:
                                        If BS0koppueb(licpz).anzt = 2 Then
md253212:
                                            ' With exactly two parts, the allowance is the
                                            ' negative absolute sum of dmml and dmmr. For example,
                                            ' 4 and 6 give -10.
                                            lZug = -System.Math.Abs(BS0koppueb(licpz).dmml + BS0koppueb(licpz).dmmr)
                                        ElseIf InStr("13", BS0zwbld(lvnr).kurs) > 0 Then
                                            '-----------------------------
                                            lcpuzptr = CShort(BS0koppueb(licpz).tptr + BS0koppueb(licpz).anzt - 1)
md253213:
                                            lZug = -(BS0koppteil(lcpuzptr).eKoppl + BS0koppteil(lcpuzptr - 1).ekoppr)
                                        Else
                                            '-----------------------------
                                            lcpuzptr = BS0koppueb(licpz).tptr
md253214:
                                            lZug = -(BS0koppteil(lcpuzptr).ekoppr + BS0koppteil(lcpuzptr + 1).eKoppl)
                                        End If
                                        '-----------------------------
md253215:
                                        ' The jump leaves both search loops at once, with lZug
                                        ' set, and goes straight to the cut.
                                        GoTo md253218
                                        '-----------------------------
                                    End If
                                    '-----------------------------
                                Next licpz
                                '-----------------------------
md253216:
                                ' Only the first BSidbp entry for the frame is examined. If none
                                ' of its couplings matches, lZug stays 0.
                                Exit For
                            End If
                        Next lnr
                    End If
                    '-----------------------------
                End If
            End If
            '-----------------------------
md253218:
            ' For end 1 the frame data comes first and the doubling edge ("l") second; end 2 uses
            ' the reverse order. When Verschiebungsschnitt returns 0, the code falls back to
            ' lKoord's start point for end 1 and to its end point for end 2.
            If piLage = 1 Then
md253219:
                lgrAbstand = " "
md253220:
                If Verschiebungsschnitt((lgrAbstand), BS0zwbld(lvnr).typ, (BS0zwbld(lvnr).kurs), BS0zwbld(lvnr).aussen,
                                        (BS0zwbld(lvnr).ptr), -lZug, ("l"), lAx, lKoord, 0, 0.0!, 0, zx, zy,
                                        lAufdNr, laufdptr) = 0 Then
md253221:
                    zx(1) = lKoord.ax
                    zy(1) = lKoord.ay
                End If
            Else
md253222:
                lgrAbstand = " "
md253223:
                If Verschiebungsschnitt((lgrAbstand), "l", lAx, lKoord, 0, 0.0!, BS0zwbld(lvnr).typ, (BS0zwbld(lvnr).kurs),
                                         BS0zwbld(lvnr).aussen, BS0zwbld(lvnr).ptr, -lZug, 0, zx, zy, lAufdNr,
                                         laufdptr) = 0 Then
md253224:
                    zx(1) = lKoord.ex
                    zy(1) = lKoord.ey
                End If
            End If
            '-----------------------------
md253225:
            ' Only slot 1 of zx/zy is read. It is rounded to 3 decimals before it is kept as the
            ' first end point.
            lx(1) = ALLG_Runden(zx(1), 3)
            ly(1) = ALLG_Runden(zy(1), 3)
            ' The same cut is repeated for the second edge, which runs through points of index 2.
            ' lKoord is overwritten here, so the first result has to be saved in lx(1)/ly(1)
            ' beforehand.
            lKoord.ax = Lz(1).ePx(2)
            lKoord.ay = Lz(1).ePy(2)
            lKoord.ex = Lz(2).ePx(2)
            lKoord.ey = Lz(2).ePy(2)
            If piLage = 1 Then
md253226:
                lgrAbstand = " "
md253227:
                If Verschiebungsschnitt((lgrAbstand), BS0zwbld(lvnr).typ, (BS0zwbld(lvnr).kurs), BS0zwbld(lvnr).aussen,
                                        (BS0zwbld(lvnr).ptr), -lZug, ("l"), lAx, lKoord, 0, 0.0!, 0, zx, zy,
                                        lAufdNr, laufdptr) = 0 Then
md253228:
                    zx(1) = lKoord.ax
                    zy(1) = lKoord.ay
                End If
            Else
md253229:
                lgrAbstand = " "
md253230:
                If Verschiebungsschnitt((lgrAbstand), "l", lAx, lKoord, 0, 0.0!, BS0zwbld(lvnr).typ, (BS0zwbld(lvnr).kurs),
                                        BS0zwbld(lvnr).aussen, BS0zwbld(lvnr).ptr, -lZug, 0, zx, zy, lAufdNr,
                                        laufdptr) = 0 Then
md253231:
                    zx(1) = lKoord.ex
                    zy(1) = lKoord.ey
                End If
            End If
            '-----------------------------
md253232:
            lx(2) = ALLG_Runden(zx(1), 3)
            ly(2) = ALLG_Runden(zy(1), 3)
            '-----------------------------
md253233:
            For lnr = 1 To 2
md253234:
                If pbZusAufd Then
                    ' As elsewhere, slot 1 of the record receives the second point and slot 2 the
                    ' first.
                    BS0iverb(BS0zusaufd(piIdx).vbptr(piLage)).x(lnr) = lx(3 - lnr)
                    BS0iverb(BS0zusaufd(piIdx).vbptr(piLage)).y(lnr) = ly(3 - lnr)
                Else
                    BS0iverb(BS0aufd(piIdx).vbptr(piLage)).x(lnr) = lx(3 - lnr)
                    BS0iverb(BS0aufd(piIdx).vbptr(piLage)).y(lnr) = ly(3 - lnr)
                End If
                '-----------------------------
            Next
        End If
        '-----------------------------
        csFehlerzeile = VBFehlerzeileMerker
    End Sub
    ''' <summary>
    ''' Searches BS0aufdf backwards from piSuch - 1 for the nearest active entry (pointer &gt; 0,
    ''' bit 8 of kz clear) that belongs to frame piZwNr. For that doubling it returns the distance
    ''' from point 1 of element 1 to the point Lot gives for the frame's outer line. If no entry
    ''' qualifies, or piSuch is 1 or less so the loop never runs, the result is 0.
    ''' </summary>
    Public Function MBEV_Laenge_Update_AufdZugabe_180(ByRef piZwNr As Short, ByRef piSuch As Short, ByRef BS0zwbld() As Tzwblendrahmen, ByRef BS0aufdf() As Short, ByRef BS0aufd() As Taufdopplung, ByRef BS0iverb() As Tiverbindung, ByRef BS0zkverb() As Tzkverbindung) As Single

        Dim VBFehlerzeileMerker As Integer = csFehlerzeile
        csFehlerzeile = 6083060
        ' Beschreibung:
        '  Laengen berichtigen
        ' Parameter:
        '  piZwNr   : (Ein-)Ausgabeparameter vom Typ Short
        '  piSuch   : (Ein-)Ausgabeparameter vom Typ Short
        '  BS0zwbld : (Ein-)Ausgabeparameter vom Typ Tzwblendrahmen[]
        '  BS0aufdf : (Ein-)Ausgabeparameter vom Typ Short[]
        '  BS0aufd  : (Ein-)Ausgabeparameter vom Typ Taufdopplung[]
        '  BS0iverb : (Ein-)Ausgabeparameter vom Typ Tiverbindung[]
        '  BS0zkverb : (Ein-)Ausgabeparameter vom Typ Tzkverbindung[]
        ' Rückgabewert:
        '  Single
        Dim lnr As Short
        ' lSuch stays 0 when nothing is found, and 0 is the no-match signal tested below.
        Dim lSuch As Short
        Dim lLotx As Single, lLoty As Single
        Dim lZug As Single
        Dim Lz As Aufdopplungsdaten() = New Aufdopplungsdaten(2) {}
        Utility.Initialize(Lz)
        '-----------------------------
md253301:
        lZug = 0.0
        '----------------------------
        For lnr = piSuch - 1 To 1 Step -1
            ' Empty slots (0 or negative) are skipped before they are used as an index into
            ' BS0aufd.
            If BS0aufdf(lnr) > 0 Then
                '----------------------------
                If (Asc_C(BS0aufd(BS0aufdf(lnr)).kz) And 8) = 0 Then
                    '----------------------------
                    If BS0aufd(BS0aufdf(lnr)).snr = piZwNr Then
                        lSuch = BS0aufdf(lnr)
                        ' Exit For stops at the nearest qualifying entry below piSuch, not at the
                        ' first one in the table.
                        Exit For
                    End If
                End If
            End If
        Next
        '----------------------------
        If lSuch > 0 Then
            '-----------------------------
md253302:
            Call UMRI_Aufdopplung_DatenAusVerbindung(True, lSuch, Lz, BS0aufd, BS0iverb, BS0zkverb)
            '-----------------------------
md253303:
            ' Lot is given the outer line of frame piZwNr and point 1 of element 1, and returns
            ' its point in lLotx/lLoty.
            Call Lot(BS0zwbld(piZwNr).aussen.ax, BS0zwbld(piZwNr).aussen.ay, BS0zwbld(piZwNr).aussen.ex, BS0zwbld(piZwNr).aussen.ey, Lz(1).ePx(1), Lz(1).ePy(1), lLotx, lLoty)
            '-----------------------------
md253304:
            ' The distance between the doubling point and that point is the allowance returned.
            lZug = AbstandAnachB(Lz(1).ePx(1), Lz(1).ePy(1), lLotx, lLoty)
            '-----------------------------
        End If
        '-----------------------------
        MBEV_Laenge_Update_AufdZugabe_180 = lZug
        '-----------------------------
        csFehlerzeile = VBFehlerzeileMerker
    End Function
    ''' <summary>
    ''' Rebuilds one end of doubling piIdx from the outer line of the frame it is connected to. The
    ''' frame comes from tnr(1) of that end's connection record. ParallelPunkt gives an offset for
    ''' distance -peZugabe, and the line is moved by that offset. The moved line is then intersected
    ''' with both doubling edges, and the points are stored reversed.
    ''' </summary>
    Public Sub MBEV_Laenge_Update_BldAussen(ByRef peZugabe As Single, ByRef piLage As Short, ByRef piIdx As Short, ByRef BS0zwbld() As Tzwblendrahmen, ByRef BS0aufd() As Taufdopplung, ByRef BS0iverb() As Tiverbindung, ByRef BS0zkverb() As Tzkverbindung)

        Dim VBFehlerzeileMerker As Integer = csFehlerzeile
        csFehlerzeile = 6083062
        ' Beschreibung:
        '  Laenge in Verbindungstabelle eintragen
        ' Parameter:
        '  peZugabe : (Ein-)Ausgabeparameter vom Typ Single
        '  piLage   : (Ein-)Ausgabeparameter vom Typ Short
        '  piIdx    : (Ein-)Ausgabeparameter vom Typ Short
        '  BS0zwbld : (Ein-)Ausgabeparameter vom Typ Tzwblendrahmen[]
        '  BS0aufd  : (Ein-)Ausgabeparameter vom Typ Taufdopplung[]
        '  BS0iverb : (Ein-)Ausgabeparameter vom Typ Tiverbindung[]
        '  BS0zkverb : (Ein-)Ausgabeparameter vom Typ Tzkverbindung[]
        Dim lnr As Short, lsnr As Short
        Dim lx(2) As Single, ly(2) As Single
        Dim lbx As Single, lby As Single
        Dim lKoord As New echtkoord
        Dim Lz As Aufdopplungsdaten() = New Aufdopplungsdaten(2) {}
        Utility.Initialize(Lz)
        '-----------------------------
md253401:
        ' tnr(1) has two forms. A positive value is a doubling index, and that doubling's snr
        ' gives the frame. A negative value is the frame number itself, so -4 gives frame 4.
        If BS0iverb(BS0aufd(piIdx).vbptr(piLage)).tnr(1) > 0 Then
md253402:
            lsnr = BS0aufd(BS0iverb(BS0aufd(piIdx).vbptr(piLage)).tnr(1)).snr
        Else
md253403:
            lsnr = CShort(System.Math.Abs(BS0iverb(BS0aufd(piIdx).vbptr(piLage)).tnr(1)))
        End If
        '-----------------------------
md253404:
        lKoord = BS0zwbld(lsnr).aussen.Clone()
        '-----------------------------
md253405:
        Call UMRI_Aufdopplung_DatenAusVerbindung(True, piIdx, Lz, BS0aufd, BS0iverb, BS0zkverb)
        '-----------------------------
md253406:
        ' lKoord is passed in parentheses, so ParallelPunkt works on a copy. Only the offset
        ' lbx/lby comes back, and it is added to both endpoints of the line below.
        Call ParallelPunkt(BS0zwbld(lsnr).kurs.ToString, (lKoord), -peZugabe, lbx, lby, False)
        '-----------------------------
md253407:
        ' Both intersections use the same moved line, which is cut once with the edge through
        ' points 1 and once with the edge through points 2.
        Call Schnittlinielinie(lKoord.ax + lbx, lKoord.ay + lby, lKoord.ex + lbx, lKoord.ey + lby, Lz(1).ePx(1), Lz(1).ePy(1), Lz(2).ePx(1), Lz(2).ePy(1), lx(1), ly(1), False)
        '-----------------------------
        Call Schnittlinielinie(lKoord.ax + lbx, lKoord.ay + lby, lKoord.ex + lbx, lKoord.ey + lby, Lz(1).ePx(2), Lz(1).ePy(2), Lz(2).ePx(2), Lz(2).ePy(2), lx(2), ly(2), False)
        '-----------------------------
        For lnr = 1 To 2
md253408:
            ' As in the other routines, the second intersection goes to slot 1 and the first to
            ' slot 2.
            BS0iverb(BS0aufd(piIdx).vbptr(piLage)).x(lnr) = lx(3 - lnr)
            BS0iverb(BS0aufd(piIdx).vbptr(piLage)).y(lnr) = ly(3 - lnr)
            '-----------------------------
        Next
        '-----------------------------
        csFehlerzeile = VBFehlerzeileMerker
    End Sub
    ''' <summary>
    ''' Works like MBEV_Laenge_Update_BldAussen, except that the connection record and the doubling
    ''' geometry come from the additional doublings in BS0zusaufd.
    ''' </summary>
    Public Sub MBEV_Laenge_Update_BldAussen_Zus(ByRef peZugabe As Single, ByRef piLage As Short, ByRef piIdx As Short, ByRef BS0zwbld() As Tzwblendrahmen, ByRef BS0zusaufd() As Taufdopplung, ByRef BS0aufd() As Taufdopplung, ByRef BS0iverb() As Tiverbindung, ByRef BS0zkverb() As Tzkverbindung)

        Dim VBFehlerzeileMerker As Integer = csFehlerzeile
        csFehlerzeile = 6083064
        ' Beschreibung:
        '  Laenge in Verbindungstabelle eintragen
        ' Parameter:
        '  peZugabe : (Ein-)Ausgabeparameter vom Typ Single
        '  piLage   : (Ein-)Ausgabeparameter vom Typ Short
        '  piIdx    : (Ein-)Ausgabeparameter vom Typ Short
        '  BS0zwbld : (Ein-)Ausgabeparameter vom Typ Tzwblendrahmen[]
        '  BS0zusaufd : (Ein-)Ausgabeparameter vom Typ Taufdopplung[]
        '  BS0aufd  : (Ein-)Ausgabeparameter vom Typ Taufdopplung[]
        '  BS0iverb : (Ein-)Ausgabeparameter vom Typ Tiverbindung[]
        '  BS0zkverb : (Ein-)Ausgabeparameter vom Typ Tzkverbindung[]
        Dim lnr As Short, lsnr As Short
        Dim lx(2) As Single, ly(2) As Single
        Dim lbx As Single, lby As Single
        Dim lKoord As New echtkoord
        Dim Lz As Aufdopplungsdaten() = New Aufdopplungsdaten(2) {}
        Utility.Initialize(Lz)
        '-----------------------------
md253501:
        If BS0iverb(BS0zusaufd(piIdx).vbptr(piLage)).tnr(1) > 0 Then
md253502:
            ' A positive tnr(1) is still looked up in BS0aufd, not in BS0zusaufd, to find the
            ' frame.
            lsnr = BS0aufd(BS0iverb(BS0zusaufd(piIdx).vbptr(piLage)).tnr(1)).snr
        Else
md253503:
            lsnr = CShort(System.Math.Abs(BS0iverb(BS0zusaufd(piIdx).vbptr(piLage)).tnr(1)))
        End If
        '-----------------------------
md253504:
        lKoord = BS0zwbld(lsnr).aussen.Clone()
        '-----------------------------
md253505:
        Call UMRI_Aufdopplung_DatenAusVerbindung(True, piIdx, Lz, BS0zusaufd, BS0iverb, BS0zkverb)
        '-----------------------------
md253506:
        Call ParallelPunkt(BS0zwbld(lsnr).kurs.ToString, (lKoord), -peZugabe, lbx, lby, False)
        '-----------------------------
md253507:
        Call Schnittlinielinie(lKoord.ax + lbx, lKoord.ay + lby, lKoord.ex + lbx, lKoord.ey + lby, Lz(1).ePx(1), Lz(1).ePy(1), Lz(2).ePx(1), Lz(2).ePy(1), lx(1), ly(1), False)
        '-----------------------------
        Call Schnittlinielinie(lKoord.ax + lbx, lKoord.ay + lby, lKoord.ex + lbx, lKoord.ey + lby, Lz(1).ePx(2), Lz(1).ePy(2), Lz(2).ePx(2), Lz(2).ePy(2), lx(2), ly(2), False)
        '-----------------------------
        For lnr = 1 To 2
md253508:
            BS0iverb(BS0zusaufd(piIdx).vbptr(piLage)).x(lnr) = lx(3 - lnr)
            BS0iverb(BS0zusaufd(piIdx).vbptr(piLage)).y(lnr) = ly(3 - lnr)
            '-----------------------------
        Next
        '-----------------------------
        csFehlerzeile = VBFehlerzeileMerker
    End Sub
    ''' <summary>
    ''' Handles every active doubling of frame piZwNr in the order of BS0aufdf, without stopping at
    ''' the first match. For each one it stores piTeilNr and piIdxUeb on end piLage and lets
    ''' Rahmenaenderungensuchen fill a frame-update record. M_SatzUpdaten then applies that record.
    ''' Finally the end's connection points are recomputed as intersections with ptKoord.
    ''' </summary>
    Public Sub MBEV_Laenge_Update_BockAufd(ByRef piIdxUeb As Short, ByRef piLage As Short, ByRef piZwNr As Short, ByRef piTeilNr As Short, ByRef ptKoord As echtkoord, ByRef BS0z As Tzaehler, ByRef BS0aufdf() As Short, ByRef BS0aufd() As Taufdopplung, ByRef BS0iverb() As Tiverbindung, ByRef BS0zkverb() As Tzkverbindung, ByRef BS0bldupd() As Trahmenupdate)

        Dim VBFehlerzeileMerker As Integer = csFehlerzeile
        csFehlerzeile = 6083066
        ' Beschreibung:
        '  Winkelaenderung in Aufd Dateien eintragen, Rahmenaesndrungen suchen
        ' Parameter:
        '  piIdxUeb : (Ein-)Ausgabeparameter vom Typ Short
        '  piLage   : (Ein-)Ausgabeparameter vom Typ Short
        '  piZwNr   : (Ein-)Ausgabeparameter vom Typ Short
        '  piTeilNr : (Ein-)Ausgabeparameter vom Typ Short
        '  ptKoord  : (Ein-)Ausgabeparameter vom Typ echtkoord
        '  BS0z     : (Ein-)Ausgabeparameter vom Typ Tzaehler
        '  BS0aufdf : (Ein-)Ausgabeparameter vom Typ Short[]
        '  BS0aufd  : (Ein-)Ausgabeparameter vom Typ Taufdopplung[]
        '  BS0iverb : (Ein-)Ausgabeparameter vom Typ Tiverbindung[]
        '  BS0zkverb : (Ein-)Ausgabeparameter vom Typ Tzkverbindung[]
        '  BS0bldupd : (Ein-)Ausgabeparameter vom Typ Trahmenupdate[]
        Dim lnr As Short, lnr1 As Short, liAufd As Short
        Dim pfEv(2) As Single
        Dim pfUe(2) As Single
        Dim lneukursu As String = Nothing
        Dim lneukurso As String = Nothing
        Dim zabs As Aufdopplungsdaten() = New Aufdopplungsdaten(2) {}
        Utility.Initialize(zabs)
md253601:
        '----------------------------
        For lnr = 1 To BS0z.aufdf
            If BS0aufdf(lnr) > 0 Then
                '----------------------------
                If (Asc_C(BS0aufd(BS0aufdf(lnr)).kz) And 8) = 0 Then
                    '----------------------------
                    If BS0aufd(BS0aufdf(lnr)).snr = piZwNr Then
                        '-----------------------------
md253602:
                        ' A fresh update record is created for each match, so values from an
                        ' earlier doubling cannot carry over into Rahmenaenderungensuchen.
                        Dim lBldUpd As New Datenausbldupdate
                        liAufd = BS0aufdf(lnr)
                        ' The same CByte rule applies as above: any value outside 0..255 raises an
                        ' overflow error.
                        BS0aufd(liAufd).yEvIdx(piLage) = CByte(piTeilNr)
                        BS0aufd(liAufd).yUebIdx(piLage) = CByte(piIdxUeb)
                        ' StringTools.Chr turns the layer number and the end number into
                        ' characters by their codes; they are not converted to digit text.
                        lneukursu = StringTools.Chr(BS0aufd(liAufd).iSchicht)
                        lneukurso = StringTools.Chr(piLage)
                        '-----------------------------
md253603:
                        ' The literal and both strings are passed in parentheses, so the callee
                        ' gets copies and cannot change them.
                        Call Rahmenaenderungensuchen(lBldUpd, 7, 3, -1, ("M"), piZwNr, (lneukursu), (lneukurso), 0, BS0z.rahmupd, BS0bldupd, False, False)
                        '-----------------------------
md253604:
                        ' This call has to follow Rahmenaenderungensuchen, because it reads
                        ' lBldUpd.ptr(1), which is filled there.
                        Call M_SatzUpdaten(piZwNr, BS0aufd(liAufd).iSchicht, piLage, lBldUpd.ptr(1), CSng(0), BS0z, BS0bldupd)
                        '-----------------------------
md253605:
                        Call UMRI_Aufdopplung_DatenAusVerbindung(True, liAufd, zabs, BS0aufd, BS0iverb, BS0zkverb)
                        '-----------------------------
                        Call Schnittlinielinie(ptKoord.ax, ptKoord.ay, ptKoord.ex, ptKoord.ey, zabs(1).ePx(1), zabs(1).ePy(1), zabs(2).ePx(1), zabs(2).ePy(1), pfEv(1), pfUe(1), False)
                        '-----------------------------
                        Call Schnittlinielinie(ptKoord.ax, ptKoord.ay, ptKoord.ex, ptKoord.ey, zabs(1).ePx(2), zabs(1).ePy(2), zabs(2).ePx(2), zabs(2).ePy(2), pfEv(2), pfUe(2), False)
                        '-----------------------------
                        For lnr1 = 1 To 2
md253606:
                            ' BS0aufdf(lnr) is the same index as liAufd, so the record written
                            ' belongs to the doubling that was just updated.
                            BS0iverb(BS0aufd(BS0aufdf(lnr)).vbptr(piLage)).x(lnr1) = pfEv(3 - lnr1)
                            BS0iverb(BS0aufd(BS0aufdf(lnr)).vbptr(piLage)).y(lnr1) = pfUe(3 - lnr1)
                        Next lnr1
                    End If
                    '-----------------------------
                End If
                '-----------------------------
            End If
        Next lnr
        '-----------------------------
        csFehlerzeile = VBFehlerzeileMerker
    End Sub
    ''' <summary>
    ''' Picks the end, the frame and the reference line for the short variant, then delegates to
    ''' MBEV_Laenge_Update_BockAufd.
    ''' </summary>
    Public Sub MBEV_Laenge_Update_BockAufdKurz(ByRef piIdxUeb As Short, ByRef piLageEv As Short, ByRef piPnr As Short, ByRef piEckNr As Short, ByRef piIdxEv() As Short, ByRef ptKoord() As echtkoord, ByRef BS0z As Tzaehler, ByRef BS0prs() As Tprs, ByRef BS0aufdf() As Short, ByRef BS0aufd() As Taufdopplung, ByRef BS0iverb() As Tiverbindung, ByRef BS0zkverb() As Tzkverbindung, ByRef BS0bldupd() As Trahmenupdate)

        Dim VBFehlerzeileMerker As Integer = csFehlerzeile
        csFehlerzeile = 6083068
        ' Beschreibung:
        '  Winkelaenderung in Aufd Dateien eintragen, Rahmenaesndrungen suchen, Kurzbock Kz
        ' Parameter:
        '  piIdxUeb : (Ein-)Ausgabeparameter vom Typ Short
        '  piLageEv : (Ein-)Ausgabeparameter vom Typ Short
        '  piPnr    : (Ein-)Ausgabeparameter vom Typ Short
        '  piEckNr  : (Ein-)Ausgabeparameter vom Typ Short
        '  piIdxEv  : (Ein-)Ausgabeparameter vom Typ Short[]
        '  ptKoord  : (Ein-)Ausgabeparameter vom Typ echtkoord[]
        '  BS0z     : (Ein-)Ausgabeparameter vom Typ Tzaehler
        '  BS0prs   : (Ein-)Ausgabeparameter vom Typ Tprs[]
        '  BS0aufdf : (Ein-)Ausgabeparameter vom Typ Short[]
        '  BS0aufd  : (Ein-)Ausgabeparameter vom Typ Taufdopplung[]
        '  BS0iverb : (Ein-)Ausgabeparameter vom Typ Tiverbindung[]
        '  BS0zkverb : (Ein-)Ausgabeparameter vom Typ Tzkverbindung[]
        '  BS0bldupd : (Ein-)Ausgabeparameter vom Typ Trahmenupdate[]
        Dim liLage As Short, liZwNr As Short
        Dim liEvIdx As Short
        Dim pA As New echtkoord
        Dim lieckwert As String = ""
        '-----------------------------
md253701:
        If Asc_C(BS0prs(piPnr).kz) And &H8 Then
md253702:
            lieckwert = "L"
            pA = ptKoord(1).Clone()
            liEvIdx = piIdxEv(1)
        Else
md253703:
            lieckwert = "R"
            pA = ptKoord(2).Clone()
            liEvIdx = piIdxEv(2)
        End If
        '-----------------------------
md253704:
        ' For example, "L" with piLageEv 2 gives "L2", which means end 2 and the frame in zutr(1)
        ' of the corner. If piLageEv is neither 1 nor 2, liLage and liZwNr stay 0 and are passed
        ' on as 0.
        Select Case lieckwert & piLageEv
            Case "L1", "R2"
md253705:
                liLage = 1
                liZwNr = eckentab(piEckNr).zutr(2).nr
            Case "L2", "R1"
md253706:
                liLage = 2
                liZwNr = eckentab(piEckNr).zutr(1).nr
        End Select
        '-----------------------------
        Call MBEV_Laenge_Update_BockAufd(piIdxUeb, liLage, liZwNr, liEvIdx, pA, BS0z, BS0aufdf, BS0aufd, BS0iverb, BS0zkverb, BS0bldupd)
        '-----------------------------
        csFehlerzeile = VBFehlerzeileMerker
    End Sub
    Public Sub MBEV_Laenge_Update_BockAufdLang(ByRef piIdxUeb As Short, ByRef piLageEv As Short, ByRef piPnr As Short, ByRef piEckNr As Short, ByRef piIdxEv() As Short, ByRef ptKoord() As echtkoord, ByRef BS0z As Tzaehler, ByRef BS0zwbld() As Tzwblendrahmen, ByRef BS0prs() As Tprs, ByRef BS0aufdf() As Short, ByRef BS0aufd() As Taufdopplung, ByRef BS0iverb() As Tiverbindung, ByRef BS0zkverb() As Tzkverbindung, ByRef BS0bldupd() As Trahmenupdate)

        Dim VBFehlerzeileMerker As Integer = csFehlerzeile
        csFehlerzeile = 6083070
        ' Beschreibung:
        '  Winkelaenderung in Aufd Dateien eintragen, Rahmenaesndrungen suchen, Langbock Kz
        ' Parameter:
        '  piIdxUeb : (Ein-)Ausgabeparameter vom Typ Short
        '  piLageEv : (Ein-)Ausgabeparameter vom Typ Short
        '  piPnr    : (Ein-)Ausgabeparameter vom Typ Short
        '  piEckNr  : (Ein-)Ausgabeparameter vom Typ Short
        '  piIdxEv  : (Ein-)Ausgabeparameter vom Typ Short[]
        '  ptKoord  : (Ein-)Ausgabeparameter vom Typ echtkoord[]
        '  BS0z     : (Ein-)Ausgabeparameter vom Typ Tzaehler
        '  BS0zwbld : (Ein-)Ausgabeparameter vom Typ Tzwblendrahmen[]
        '  BS0prs   : (Ein-)Ausgabeparameter vom Typ Tprs[]
        '  BS0aufdf : (Ein-)Ausgabeparameter vom Typ Short[]
        '  BS0aufd  : (Ein-)Ausgabeparameter vom Typ Taufdopplung[]
        '  BS0iverb : (Ein-)Ausgabeparameter vom Typ Tiverbindung[]
        '  BS0zkverb : (Ein-)Ausgabeparameter vom Typ Tzkverbindung[]
        '  BS0bldupd : (Ein-)Ausgabeparameter vom Typ Trahmenupdate[]
        Dim liLage As Short, liZwNr As Short
        Dim liEvIdx As Short
        Dim pA As New echtkoord
        Dim lieckwert As String = ""
        '-----------------------------
md253801:
        If Asc_C(BS0prs(piPnr).kz) And &H8 Then
md253802:
            lieckwert = "L"
            pA = ptKoord(2).Clone()
            liEvIdx = piIdxEv(2)
        Else
md253803:
            lieckwert = "R"
            pA = ptKoord(1).Clone()
            liEvIdx = piIdxEv(1)
        End If
        '-----------------------------
md253804:
        Select Case lieckwert & piLageEv
            Case "L1", "R2"
md253805:
                liLage = 2
                liZwNr = eckentab(piEckNr).zutr(1).nr
                ' The corner's frame is replaced by the value Vorgaengerzwbld returns, and that
                ' value is the frame passed to BockAufd.
                liZwNr = Vorgaengerzwbld(liZwNr, 2, BS0zwbld)
            Case "L2", "R1"
md253806:
                liLage = 1
                liZwNr = eckentab(piEckNr).zutr(2).nr
                liZwNr = Nachfolgerzwbld(liZwNr, 2, BS0zwbld)
        End Select
        '-----------------------------
        Call MBEV_Laenge_Update_BockAufd(piIdxUeb, liLage, liZwNr, liEvIdx, pA, BS0z, BS0aufdf, BS0aufd, BS0iverb, BS0zkverb, BS0bldupd)
        '-----------------------------
        csFehlerzeile = VBFehlerzeileMerker
    End Sub
    ''' <summary>
    ''' Follows a chain through BS0kpmaufd, starting from 1000 + piSuch. Whenever a record has the
    ''' current value in iAufd(1) or iAufd(2), the value becomes that record's iAufd(0). The walk
    ''' stops as soon as the value drops below 1000 or no record matches. For example, with piSuch 4
    ''' the start is 1004; a record with iAufd(2) = 1004 and iAufd(0) = 1002 leads on, and one with
    ''' iAufd(1) = 1002 and iAufd(0) = 7 returns 7. If nothing matches 1004, the function returns
    ''' 1004.
    ''' </summary>
    Public Function MBEV_Laenge_UrIdx(ByRef piSuch As Short, ByRef BS0z As Tzaehler, ByRef BS0kpmaufd() As TKopplungMachtAufdopplung) As Short

        Dim VBFehlerzeileMerker As Integer = csFehlerzeile
        csFehlerzeile = 6083072
        ' Beschreibung:
        '  Urspungsindex suchen
        ' Parameter:
        '  piSuch   : (Ein-)Ausgabeparameter vom Typ Short
        '  BS0z     : (Ein-)Ausgabeparameter vom Typ Tzaehler
        '  BS0kpmaufd : (Ein-)Ausgabeparameter vom Typ TKopplungMachtAufdopplung[]
        ' Rückgabewert:
        '  Short
        Dim lnr As Short, lnr2 As Short
        Dim lowert As Short = CShort(1000 + piSuch)
        Dim bEnde As Boolean
md253901:
        '----------------------------
        Do
            ' bEnde is reset on each pass and is set only after a match that yields a value of
            ' 1000 or more. A new pass then rescans from the first record.
            bEnde = False
            For lnr = 1 To BS0z.iKpmAufd
                For lnr2 = 1 To 2
                    '----------------------------
                    If BS0kpmaufd(lnr).iAufd(lnr2) = lowert Then
                        lowert = BS0kpmaufd(lnr).iAufd(0)
                        '----------------------------
                        If lowert < 1000 Then Exit Do
                        bEnde = True
                        Exit For
                    End If
                Next
                '----------------------------
                If bEnde Then Exit For
            Next
            '----------------------------
        Loop While bEnde
        '-----------------------------
        MBEV_Laenge_UrIdx = lowert
        '-----------------------------
        csFehlerzeile = VBFehlerzeileMerker
    End Function
    ''' <summary>
    ''' Does a reverse lookup in BS0aufdf. It returns the position 1..BS0z.aufdf whose pointer
    ''' equals piIdx, counting only entries whose doubling has bit 8 of kz clear. It returns 0 when
    ''' no such entry exists.
    ''' </summary>
    Public Function MBEV_Laenge_UrIdxf(ByRef piIdx As Short, ByRef BS0z As Tzaehler, ByRef BS0aufdf() As Short, ByRef BS0aufd() As Taufdopplung) As Short

        Dim VBFehlerzeileMerker As Integer = csFehlerzeile
        csFehlerzeile = 6083074
        ' Beschreibung:
        '  Urspungsindex suchen
        ' Parameter:
        '  piIdx    : (Ein-)Ausgabeparameter vom Typ Short
        '  BS0z     : (Ein-)Ausgabeparameter vom Typ Tzaehler
        '  BS0aufdf : (Ein-)Ausgabeparameter vom Typ Short[]
        '  BS0aufd  : (Ein-)Ausgabeparameter vom Typ Taufdopplung[]
        ' Rückgabewert:
        '  Short
        Dim lnr As Short, lSuch As Short
        '-----------------------------
md254001:
        lSuch = 0
        '----------------------------
        For lnr = 1 To BS0z.aufdf
            ' Requiring a positive pointer keeps empty slots from being used as an index into
            ' BS0aufd.
            If BS0aufdf(lnr) > 0 Then
                '----------------------------
                If (Asc_C(BS0aufd(BS0aufdf(lnr)).kz) And 8) = 0 Then
                    '----------------------------
                    If BS0aufdf(lnr) = piIdx Then
                        ' The value returned is the position lnr in BS0aufdf, not the doubling
                        ' index stored there.
                        lSuch = lnr
                        Exit For
                    End If
                    '----------------------------
                End If
            End If
        Next
        '-----------------------------
        MBEV_Laenge_UrIdxf = lSuch
        '-----------------------------
        csFehlerzeile = VBFehlerzeileMerker
    End Function
End Module
