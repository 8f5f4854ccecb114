' Places a new bar into a field and works out where it meets the bars already stored in BSspr for
' that field. Each side of a bar is either a line or an arc. SPR_B_SetzeEinzelSprosse drives the
' flow: it finds the field-edge cuts for both sides, aligns their direction, optionally tests for
' overlap and records the bar. Then, for each earlier bar of the field, it rebuilds a small
' schnitte array from the placed bar's ends, adds the crossings through SPR_B_SchnittSprosse,
' rejects unusable sets with SPR_B_schnittepruefen, orders the rest by position or angle and hands
' them on. All routines read and write the shared tables BSspr, BSsprfeld, BSz, BSbogen and
' BS1felds, and each one saves csFehlerzeile, writes its own code and puts the saved value back
' before every return. Results are Short codes: callers in this module stop and pass on any
' positive code, while 0 lets them continue.
Option Strict Off
Option Explicit On

Imports Telbetra.Construction.Text
Imports Telbetra.Construction.Types
Imports System.Math

Module erf613
    ''' <summary>
    ''' klModulID works out to 6167 * 1000 = 6167000; the literal codes the routines below write
    ''' into csFehlerzeile (6167002, 6167004 and so on) are that base plus a per-routine number.
    ''' </summary>
    Const klModul As Short = 6167
    Const klModulID As Integer = klModul * 1000
    ''' <summary>
    ''' Returns 64 when the new straight bar, whose side-1 cuts are ptSchnitte(1) and ptSchnitte(2),
    ''' meets an earlier bar of the same field in a way the code rejects, otherwise 0. Only psTyp
    ''' "l" is examined, so for any other type the loop changes nothing and the result is 0.
    ''' </summary>
    Public Function SPR_B_PruefeUeberschneidung(ByRef piSprFeldNr As Short, ByRef psTyp As String, ByRef ptSchnitte() As schnitte) As Short
        ' The caller's csFehlerzeile is kept in lAlt and written back before each Return, so the
        ' caller's code is current again once this routine leaves.
        Dim lAlt As Integer = csFehlerzeile
        csFehlerzeile = 6167002

        Dim y As Short
        Dim i As Short
        ' Both coordinate holders are created once and overwritten for every bar tested, so
        ' nothing from an earlier bar survives into the next comparison.
        Dim tptNeukoord As New echtkoord
        Dim tptNeukoordalt As New echtkoord
        Dim dbxmp, dbymp As Single
        Dim sref1, sref2, sref3, sref4 As String

        ' Bit 4 of the field's kz selects the group of bars to compare: i becomes 32 and only bars
        ' whose kz has bit 32 set take part, otherwise only bars with bit 32 clear. Example: if
        ' Asc_C yields 36 (bits 32 and 4), i = 32.
        If (Asc_C(BSsprfeld(piSprFeldNr).kz) And 4) = 4 Then
            i = 32
        Else
            i = 0
        End If

        ' A bar belongs to the field when the first five characters of its feldnr text equal those
        ' of the field's uf, and bars marked "F" are skipped. Example: feldnr 1234507 and uf
        ' 1234599 both start with "12345" and match.
        For y = 1 To BSz.sprosse
            '--->nur Sprosse vom Fall beachten
            If BSspr(y).kz <> "F" And Left$(BSspr(y).feldnr.ToString, 5) = Left$(BSsprfeld(piSprFeldNr).uf.ToString, 5) Then
                If (Asc_C(BSspr(y).kz) And 32) = i Then
                    If psTyp = "l" Then
                        ' The new bar's side 1 runs from ptSchnitte(1).seite(1) to
                        ' ptSchnitte(2).seite(1). The result against the earlier bar's side 1 is
                        ' compared only with 1, and every other result leads to the overlap tests
                        ' below.
                        If Schnittlinielinie(ptSchnitte(1).seite(1).xs, ptSchnitte(1).seite(1).ys,
                                             ptSchnitte(2).seite(1).xs, ptSchnitte(2).seite(1).ys,
                                             BSspr(y).seiteLiRe(1).ax, BSspr(y).seiteLiRe(1).ay,
                                             BSspr(y).seiteLiRe(1).ex, BSspr(y).seiteLiRe(1).ey,
                                             dbxmp, dbymp, False) <> 1 Then
                            ' With gbSprossenUeberlappung set, both bars are reduced to centre
                            ' lines by averaging the matching corners of side 1 and side 2. For
                            ' example, side ax values of 10 and 14 give a centre ax of 12. Only a
                            ' result of -1 between the two centre lines then counts as a clash.
                            If gbSprossenUeberlappung Then
                                'Halbierte Sprosse in neuem mehrteiligen Feld über die neue BSspr-Struktur übergibt
                                tptNeukoord.ax = (BSspr(y).seiteLiRe(1).ax + BSspr(y).seiteLiRe(2).ax) / 2
                                tptNeukoord.ay = (BSspr(y).seiteLiRe(1).ay + BSspr(y).seiteLiRe(2).ay) / 2
                                tptNeukoord.ex = (BSspr(y).seiteLiRe(1).ex + BSspr(y).seiteLiRe(2).ex) / 2
                                tptNeukoord.ey = (BSspr(y).seiteLiRe(1).ey + BSspr(y).seiteLiRe(2).ey) / 2
                                ' The new bar's centre line starts midway between the two sides of
                                ' cut 1 and ends midway between the two sides of cut 2.
                                tptNeukoordalt.ax = (ptSchnitte(1).seite(1).xs + ptSchnitte(1).seite(2).xs) / 2
                                tptNeukoordalt.ay = (ptSchnitte(1).seite(1).ys + ptSchnitte(1).seite(2).ys) / 2
                                tptNeukoordalt.ex = (ptSchnitte(2).seite(1).xs + ptSchnitte(2).seite(2).xs) / 2
                                tptNeukoordalt.ey = (ptSchnitte(2).seite(1).ys + ptSchnitte(2).seite(2).ys) / 2
                                If Schnittlinielinie(tptNeukoord.ax, tptNeukoord.ay,
                                                     tptNeukoord.ex, tptNeukoord.ey,
                                                     tptNeukoordalt.ax, tptNeukoordalt.ay,
                                                     tptNeukoordalt.ex, tptNeukoordalt.ey,
                                                     dbxmp, dbymp, False) = -1 Then
                                    csFehlerzeile = lAlt
                                    Return 64
                                End If
                            Else

                                ' Without the overlap option, the two side points of the new bar's
                                ' first cut are classified as lying left or right of the earlier
                                ' bar's side 1 (sref1, sref2) and of its side 2 (sref3, sref4).
                                sref1 = StringTools.Chr(Vonrechtsoderlinks("O", 32, BSspr(y).seiteLiRe(1).ax, BSspr(y).seiteLiRe(1).ay,
                                                   BSspr(y).seiteLiRe(1).ex, BSspr(y).seiteLiRe(1).ey,
                                                   ptSchnitte(1).seite(1).xs, ptSchnitte(1).seite(1).ys))
                                sref2 = StringTools.Chr(Vonrechtsoderlinks("O", 32, BSspr(y).seiteLiRe(1).ax, BSspr(y).seiteLiRe(1).ay,
                                                   BSspr(y).seiteLiRe(1).ex, BSspr(y).seiteLiRe(1).ey,
                                                   ptSchnitte(1).seite(2).xs, ptSchnitte(1).seite(2).ys))
                                sref3 = StringTools.Chr(Vonrechtsoderlinks("O", 32, BSspr(y).seiteLiRe(2).ax, BSspr(y).seiteLiRe(2).ay,
                                                   BSspr(y).seiteLiRe(2).ex, BSspr(y).seiteLiRe(2).ey,
                                                   ptSchnitte(1).seite(1).xs, ptSchnitte(1).seite(1).ys))
                                sref4 = StringTools.Chr(Vonrechtsoderlinks("O", 32, BSspr(y).seiteLiRe(2).ax, BSspr(y).seiteLiRe(2).ay,
                                                   BSspr(y).seiteLiRe(2).ex, BSspr(y).seiteLiRe(2).ey,
                                                   ptSchnitte(1).seite(2).xs, ptSchnitte(1).seite(2).ys))
                                ' Concatenation binds tighter than <> and And binds looser, so the
                                ' test reads (sref1 & sref2) <> "LL" And (sref3 & sref4) <> "RR".
                                ' The bar passes when both points lie left of side 1 or both lie
                                ' right of side 2. Example: "LR" with "RR" passes, while "LR" with
                                ' "LR" returns 64.
                                If sref1 & sref2 <> "LL" And sref3 & sref4 <> "RR" Then
                                    csFehlerzeile = lAlt
                                    Return 64
                                End If

                            End If
                        End If
                    End If
                End If
            End If
        Next y

        csFehlerzeile = lAlt
        Return 0
    End Function
    ''' <summary>
    ''' Returns True only when the side ring of field feldnr consists solely of straight sides whose
    ''' kurs values, read from fptr onward along wptr, spell one of the four rotations of "1357". A
    ''' side whose typ is not "l" ends the walk at once with False.
    ''' </summary>
    Public Function SPR_B_Rechteck(ByRef feldnr As Short) As Boolean
        Dim lAlt As Integer = csFehlerzeile
        csFehlerzeile = 6167004

        Dim s As Short
        Dim i As Short
        Dim sString As String = String.Empty

        SPR_B_Rechteck = False
        sString = String.Empty

        ' The first side's kurs is taken before its type is checked; when that side is not
        ' straight the function still leaves with False.
        s = BSsprfeld(feldnr).fptr
        sString += BSsprfeldseite(s).kurs.ToString
        If BSsprfeldseite(s).typ <> "l" Then
            csFehlerzeile = lAlt
            Exit Function
        End If
        ' The walk follows wptr from s and stops when it reaches s again, so the ring must be
        ' closed. Each side met on the way adds its kurs text in order.
        i = s
        Do
            i = BSsprfeldseite(i).wptr
            If i <> s Then
                sString += BSsprfeldseite(i).kurs.ToString
                If BSsprfeldseite(i).typ <> "l" Then
                    csFehlerzeile = lAlt
                    Exit Function
                End If
            End If
        Loop While s <> i
        '--->rechteck
        If sString = "1357" Or sString = "3571" Or sString = "5713" Or sString = "7135" Then
            ' Example: a ring read from the side with kurs 5 gives "5713" and counts. A ring with
            ' five sides, or one reading 1, 7, 5, 3, matches none of the four strings and stays
            ' False.
            SPR_B_Rechteck = True
        End If

        csFehlerzeile = lAlt
    End Function
    ''' <summary>
    ''' Returns True, which SPR_B_SetzeEinzelSprosse reports as 7, when the cut list is unusable.
    ''' Entries 1 and 2 hold the bar ends and are not examined. Entries 3 to piAnz are the crossings
    ''' added by SPR_B_SchnittSprosse and are checked first on side 1 and then on side 2.
    ''' </summary>
    Public Function SPR_B_schnittepruefen(ByRef piAnz As Short, ByRef ptSchnitte() As schnitte) As Boolean
        Dim lAlt As Integer = csFehlerzeile
        csFehlerzeile = 6167006

        Dim y As Short
        Dim anz As Short
        Dim anzg As Short

        SPR_B_schnittepruefen = False

        'anz = Anzahl der gesperrten Schnittpunkte, anzg = Anzahl der möglichen Schnittpunkte
        Dim lLaufvariable As Short
        anz = 0
        ' anzg counts every crossing on both sides: with piAnz = 6, entries 3 to 6 on two sides
        ' give (6 - 2) * 2 = 8.
        anzg = (piAnz - 2) * 2

        ' lLaufvariable selects the side, so the same pass runs once for seite(1) and once for
        ' seite(2), and anz keeps counting across both.
        lLaufvariable = 1
        Do
            '--->1=links 2=rechts
            For y = 3 To piAnz
                ' Entries are taken in pairs (3,4), (5,6) and so on, matching the order in which
                ' SPR_B_SchnittSprosse appends the cuts of one side line or one arc. An odd last
                ' entry without a partner is not paired but is still counted below.
                If y Mod 2 = 1 AndAlso y < piAnz Then
                    ' With the sperre values this module writes (0, 1 and -1), a pair sum of -1
                    ' means one cut is -1 and its partner 0. That mix ends the check with True at
                    ' once.
                    If CShort(ptSchnitte(y).seite(lLaufvariable).sperre + ptSchnitte(y + 1).seite(lLaufvariable).sperre) = -1 Then
                        SPR_B_schnittepruefen = True
                        csFehlerzeile = lAlt
                        Exit Function
                    End If
                End If
                ' Every cut with sperre 1 or -1 is counted. When all anzg cuts are counted, for
                ' example 8 of 8, no crossing is free and the result is True as well.
                If Abs(ptSchnitte(y).seite(lLaufvariable).sperre) = 1 Then
                    anz += 1
                End If
            Next y
            lLaufvariable = lLaufvariable + 1
        Loop While lLaufvariable <= 2

        If anz = anzg Then
            SPR_B_schnittepruefen = True
        End If


        csFehlerzeile = lAlt
    End Function
    ''' <summary>
    ''' Sorts entries 1 to anzschn of each side separately by xs and, for equal xs, by ys, both
    ''' ascending. The bar ends in entries 1 and 2 are sorted together with the crossings.
    ''' Afterwards entry k of side 1 and entry k of side 2 need not come from the same original
    ''' record.
    ''' </summary>
    Public Sub SPR_B_schnittesortieren(ByRef anzschn As Short, ByRef ptSchnitte() As schnitte)
        Dim lAlt As Integer = csFehlerzeile
        csFehlerzeile = 6167008

        Dim x, c, y As Short

        c = 1
        Do
            For x = 1 To anzschn - 1
                For y = x + 1 To anzschn
                    ' Example on one side: (5,2), (5,1), (3,9) becomes (3,9), (5,1), (5,2). The
                    ' exchange sort compares each pair once, which is anzschn * (anzschn - 1) / 2
                    ' comparisons per side.
                    If ptSchnitte(x).seite(c).xs > ptSchnitte(y).seite(c).xs Or
                    (ptSchnitte(x).seite(c).xs = ptSchnitte(y).seite(c).xs And
                    ptSchnitte(x).seite(c).ys > ptSchnitte(y).seite(c).ys) Then
                        ' Only seite(c) is exchanged, which is what lets the two sides end up in
                        ' different orders.
                        Swap(ptSchnitte(x).seite(c), ptSchnitte(y).seite(c))
                    End If
                Next y
            Next x
            c = c + 1
        Loop While c <= 2

        csFehlerzeile = lAlt
    End Sub
    ''' <summary>
    ''' For one side piLage of the new bar, given by ptNeuKoord, appends the crossings with both
    ''' sides of every matching bar from piVon to piAnzSpr behind the two reserved end entries and
    ''' marks each one through sperre. The mark is 0 when the point passed both position tests, 1
    ''' when a point was found but failed one, and -1 when the intersection routine returned no
    ''' positive count. piAnzSchn returns the last index used. The result is 0, 5, or a code from
    ''' SPR_B_SchnittSprosse_FehlerCheckGlasteilend.
    ''' </summary>
    Public Function SPR_B_SchnittSprosse(ByRef psKennung As String, ByRef piLage As Short, ByRef piFeldNr As Short, ByRef ptNeuKoord As neukoord, ByRef ptSchnitte() As schnitte, ByRef piVon As Short, ByRef piAnzSpr As Short, ByRef piAnzSchn As Short, ByRef piGlasTlg As Short, ByRef piVariante As Short) As Short
        Dim lAlt As Integer = csFehlerzeile
        csFehlerzeile = 6167009

        Dim i, x As Short
        Dim bGlob, bLoc, bOn As Boolean
        Dim wahl As Short
        Dim iFehler As Short

        Dim xex1, yex1, xex2, yex2 As Single
        Dim vorg1x, vorg1y, vorg1x1, vorg1y1, vorg1x2, vorg1y2, vorg1r As Single
        Dim vorg2x, vorg2y, vorg2x1, vorg2y1, vorg2x2, vorg2y2, vorg2r As Single
        Dim sKennung As String = String.Empty
        ' wahl picks the bar group exactly as i does in SPR_B_PruefeUeberschneidung: 32 when the
        ' field's kz has bit 4 set, otherwise 0.
        If (Asc_C(BSsprfeld(piFeldNr).kz) And 4) = 4 Then
            wahl = 32
        Else
            wahl = 0
        End If
        SPR_B_SchnittSprosse = 0
        ' Entries 1 and 2 are the new bar's end cuts set by the caller, so counting restarts at 2
        ' on every call and the crossings begin at index 3.
        piAnzSchn = 2
        For x = piVon To piAnzSpr
            ' Same field, "F" and bit-32 group filter as in SPR_B_PruefeUeberschneidung; bars
            ' failing it add no cuts.
            If BSspr(x).kz <> "F" And Left$(BSspr(x).feldnr.ToString, 5) = Left$(BSsprfeld(piFeldNr).uf.ToString, 5) And
                (Asc_C(BSspr(x).kz) And 32) = wahl Then
                '---> links und rechts der Sprosse
                SPR_B_holesprossenwerte(x, 1, vorg1x1, vorg1y1, vorg1x2, vorg1y2, vorg1r, vorg1y, vorg1x)
                ' Both outlines of bar x are fetched before any case runs. Their last three
                ' outputs fill the argument places that the new bar's mpx, mpy and radius take in
                ' the arc calls below.
                SPR_B_holesprossenwerte(x, 2, vorg2x1, vorg2y1, vorg2x2, vorg2y2, vorg2r, vorg2y, vorg2x)
                ' The case key joins the earlier bar's side-1 type with the new side's type; for
                ' example, "l" and "a" give "la". Keys with other letters match no Case, so bar x
                ' adds no cuts.
                sKennung = BSspr(x).typ(1).ToString & ptNeuKoord.typ.ToString
                Select Case sKennung
                    '---> Strecke / Strecke
                    Case "ll"
                        ' Line with line gives one cut per side line of bar x, so each bar adds
                        ' two entries. The coordinates are cleared first so that a call writing no
                        ' point leaves 0, 0 in the stored cut.
                        xex1 = 0 : yex1 = 0
                        i = Schnittlinielinie(ptNeuKoord.ax, ptNeuKoord.ay,
                                                                 ptNeuKoord.ex, ptNeuKoord.ey,
                                                                 vorg1x1, vorg1y1,
                                                                 vorg1x2, vorg1y2, xex1, yex1, False)
                        ' Outside the "K" side-1 case the array is not enlarged and must already
                        ' hold piAnzSchn entries. For the Sc(6) of SPR_B_SetzeEinzelSprosse that
                        ' leaves indices 3 to 6, enough for the crossings of one bar.
                        piAnzSchn += 1
                        If (psKennung = "K" And piLage = 1) Then
                            ' ReDim Preserve keeps the entries already written; Utility.Initialize
                            ' is then run over the whole array each time it grows.
                            ReDim Preserve ptSchnitte(piAnzSchn)
                            Utility.Initialize(ptSchnitte)
                        End If
                        ptSchnitte(piAnzSchn).seite(piLage).xs = xex1
                        ptSchnitte(piAnzSchn).seite(piLage).ys = yex1
                        ' vb tags the cut with 5000 plus the bar index, negative for side 1 of bar
                        ' x and positive for side 2; bar 7 gives -5007 here and 5007 below.
                        ' SPR_B_SetzeEinzelSprosse treats vb values below 5000 in magnitude
                        ' separately from these tags.
                        ptSchnitte(piAnzSchn).seite(piLage).vb = CShort(-(5000 + x))
                        ptSchnitte(piAnzSchn).seite(piLage).iVbNr = x
                        ptSchnitte(piAnzSchn).seite(piLage).iSprLage = 1
                        ' bGlob becomes True only for a positive result whose point lies within
                        ' bar x's side segment and, unless psKennung is "K", also within the new
                        ' side's segment. With "K" the test against the new side is not made.
                        bGlob = False
                        If i > 0 Then
                            bLoc = PunktinStrecke(vorg1x1, vorg1y1, vorg1x2, vorg1y2, xex1, yex1, False, 0, False)
                            If psKennung = "K" Then
                                bOn = True
                            Else
                                bOn = PunktinStrecke(ptNeuKoord.ax, ptNeuKoord.ay, ptNeuKoord.ex, ptNeuKoord.ey, xex1, yex1, False, 0, False)
                            End If
                            If bLoc And bOn Then
                                bGlob = True
                            End If
                        End If
                        'Abbruch bei Ermittelte Schnitt kein Echter-Schnitt
                        If SPR_B_SchnittSprosse_FehlerCheckSchnitte(1, i, bGlob, piLage, piAnzSchn, ptSchnitte, x, piGlasTlg, piVariante, iFehler) Then
                            ' Mode 1 makes SPR_B_SchnittSprosse_FehlerCheckSchnitte mark the
                            ' single entry just added. When it reports True, this routine returns
                            ' 5 rather than the code left in iFehler.
                            SPR_B_SchnittSprosse = 5
                            csFehlerzeile = lAlt
                            Exit Function
                        End If

                        ' The second side line of bar x is handled exactly like the first; only
                        ' the tag turns positive and iSprLage becomes 2.
                        xex1 = 0 : yex1 = 0
                        i = Schnittlinielinie(ptNeuKoord.ax, ptNeuKoord.ay,
                                                                 ptNeuKoord.ex, ptNeuKoord.ey,
                                                                 vorg2x1, vorg2y1,
                                                                 vorg2x2, vorg2y2, xex1, yex1, False)
                        piAnzSchn += 1
                        If (psKennung = "K" And piLage = 1) Then
                            ReDim Preserve ptSchnitte(piAnzSchn)
                            Utility.Initialize(ptSchnitte)
                        End If
                        ptSchnitte(piAnzSchn).seite(piLage).xs = xex1
                        ptSchnitte(piAnzSchn).seite(piLage).ys = yex1
                        ptSchnitte(piAnzSchn).seite(piLage).vb = CShort(5000 + x)
                        ptSchnitte(piAnzSchn).seite(piLage).iVbNr = x
                        ptSchnitte(piAnzSchn).seite(piLage).iSprLage = 2
                        bGlob = False
                        If i > 0 Then
                            bLoc = PunktinStrecke(vorg2x1, vorg2y1, vorg2x2, vorg2y2, xex1, yex1, False, 0, False)
                            If psKennung = "K" Then
                                bOn = True
                            Else
                                bOn = PunktinStrecke(ptNeuKoord.ax, ptNeuKoord.ay, ptNeuKoord.ex, ptNeuKoord.ey, xex1, yex1, False, 0, False)
                            End If
                            If bLoc And bOn Then
                                bGlob = True
                            End If
                        End If
                        'Abbruch bei Ermittelte Schnitt kein Echter-Schnitt
                        If SPR_B_SchnittSprosse_FehlerCheckSchnitte(1, i, bGlob, piLage, piAnzSchn, ptSchnitte, x, piGlasTlg, piVariante, iFehler) Then
                            SPR_B_SchnittSprosse = 5
                            csFehlerzeile = lAlt
                            Exit Function
                        End If

                    '---> Strecke / Bogen
                    Case "li", "la", "il", "al"
                        ' For line with arc, whichever of the two is the line is intersected with
                        ' the other's circle at tolerance 0.01, giving up to two points. Both are
                        ' always appended as a pair, so each side of bar x adds two entries, and
                        ' an unfound point keeps the 0 written here.
                        xex1 = 0 : yex1 = 0 : xex2 = 0 : yex2 = 0
                        If BSspr(x).typ(1) = "l" Then
                            ' When bar x is straight, its side-1 line meets the new side's circle;
                            ' otherwise the new line meets the circle built from bar x's values.
                            i = Schnittkreislinie(vorg1x1, vorg1y1, vorg1x2, vorg1y2, ptNeuKoord.mpx, ptNeuKoord.mpy, ptNeuKoord.radius, xex1, yex1, xex2, yex2, 1, 0, 0, 0, 0, False, 0.01F)
                        Else
                            i = Schnittkreislinie(ptNeuKoord.ax, ptNeuKoord.ay, ptNeuKoord.ex, ptNeuKoord.ey, vorg1r, vorg1y, vorg1x, xex1, yex1, xex2, yex2, 1, 0, 0, 0, 0, False, 0.01F)
                        End If

                        ' SPR_B_SchnittSprosse_Hinzu raises piAnzSchn by two and fills the
                        ' coordinates, iVbNr and iSprLage. vb is set on the next lines because the
                        ' helper does not write it.
                        SPR_B_SchnittSprosse_Hinzu(psKennung, x, 1, piLage, ptSchnitte, piAnzSchn, xex1, yex1, xex2, yex2)
                        ptSchnitte(piAnzSchn - 1).seite(piLage).vb = CShort(-(5000 + x))
                        ptSchnitte(piAnzSchn).seite(piLage).vb = CShort(-(5000 + x))
                        bGlob = False
                        ' The first point of the pair (index piAnzSchn - 1) is tested here. Mode 2
                        ' points SPR_B_SchnittSprosse_FehlerCheckSchnitte at that entry, and on a
                        ' failed intersection it sets both entries of the pair to -1.
                        If i > 0 Then
                            If BSspr(x).typ(1) = "l" Then
                                bLoc = PunktinStrecke(vorg1x1, vorg1y1,
                                                      vorg1x2, vorg1y2,
                                                      xex1, yex1, False, 0, False)
                            Else
                                ' For an arc side of bar x, containment is tested with
                                ' PunktinBogen, using the type letter of side 1 for both sides.
                                bLoc = PunktinBogen("O", BSspr(x).typ(1).Value, vorg1r, vorg1y, vorg1x1, vorg1y1, vorg1x2, vorg1y2, xex1, yex1)
                            End If
                            ' The new side is tested with the routine that matches its own type:
                            ' PunktinStrecke for "l", PunktinBogen otherwise.
                            If psKennung = "K" Then
                                bOn = True
                            ElseIf ptNeuKoord.typ = "l" Then
                                bOn = PunktinStrecke(ptNeuKoord.ax, ptNeuKoord.ay,
                                                     ptNeuKoord.ex, ptNeuKoord.ey,
                                                     xex1, yex1, False, 0, False)
                            Else
                                bOn = PunktinBogen("O", ptNeuKoord.typ, ptNeuKoord.mpx, ptNeuKoord.mpy,
                                                         ptNeuKoord.ax, ptNeuKoord.ay,
                                                         ptNeuKoord.ex, ptNeuKoord.ey,
                                                         xex1, yex1)
                            End If
                            If bLoc And bOn Then
                                bGlob = True
                            End If
                        End If
                        'Abbruch bei Ermittelter Schnitt kein Echter-Schnitt
                        If SPR_B_SchnittSprosse_FehlerCheckSchnitte(2, i, bGlob, piLage, piAnzSchn, ptSchnitte, x, piGlasTlg, piVariante, iFehler) Then
                            SPR_B_SchnittSprosse = 5
                            csFehlerzeile = lAlt
                            Exit Function
                        End If
                        ' Only with two points is the second entry classified. Its glass check
                        ' returns iFehler directly, and its sperre becomes 0 when it passed both
                        ' tests, otherwise 1. With exactly one point, this block does not write
                        ' the second entry's sperre.
                        If i = 2 Then
                            bGlob = False
                            If BSspr(x).typ(1) = "l" Then
                                bLoc = PunktinStrecke(vorg1x1, vorg1y1,
                                                         vorg1x2, vorg1y2,
                                                         xex2, yex2, False, 0, False)
                            Else
                                bLoc = PunktinBogen("O", BSspr(x).typ(1).Value, vorg1r, vorg1y, vorg1x1, vorg1y1, vorg1x2, vorg1y2, xex2, yex2)
                            End If
                            If psKennung = "K" Then
                                bOn = True
                            ElseIf ptNeuKoord.typ = "l" Then
                                bOn = PunktinStrecke(ptNeuKoord.ax, ptNeuKoord.ay,
                                                         ptNeuKoord.ex, ptNeuKoord.ey,
                                                         xex2, yex2, False, 0, False)
                            Else
                                bOn = PunktinBogen("O", ptNeuKoord.typ, ptNeuKoord.mpx, ptNeuKoord.mpy,
                                                         ptNeuKoord.ax, ptNeuKoord.ay,
                                                         ptNeuKoord.ex, ptNeuKoord.ey,
                                                         xex2, yex2)
                            End If
                            If bLoc And bOn Then
                                bGlob = True
                            End If
                            '---> doppelten setzen
                            If bGlob Then
                                'Abbruch bei Ermittelter Schnitt kein Echter-Schnitt
                                If SPR_B_SchnittSprosse_FehlerCheckGlasteilend(x, piGlasTlg, piVariante, iFehler) Then
                                    ' Unlike the paired check above, this direct glass check
                                    ' returns whatever code it produced, for example one from
                                    ' SPR_NichtDurchAufDurch.
                                    SPR_B_SchnittSprosse = iFehler
                                    csFehlerzeile = lAlt
                                    Exit Function
                                End If
                                ptSchnitte(piAnzSchn).seite(piLage).sperre = 0
                            Else
                                ptSchnitte(piAnzSchn).seite(piLage).sperre = 1
                            End If
                        End If
                        ' Side 2 of bar x repeats the same steps with positive tags.
                        xex1 = 0 : yex1 = 0 : xex2 = 0 : yex2 = 0
                        If BSspr(x).typ(1) = "l" Then
                            i = Schnittkreislinie(vorg2x1, vorg2y1, vorg2x2, vorg2y2, ptNeuKoord.mpx, ptNeuKoord.mpy, ptNeuKoord.radius, xex1, yex1, xex2, yex2, 1, 0, 0, 0, 0, False, 0.01F)
                        Else
                            i = Schnittkreislinie(ptNeuKoord.ax, ptNeuKoord.ay, ptNeuKoord.ex, ptNeuKoord.ey, vorg2r, vorg2y, vorg2x, xex1, yex1, xex2, yex2, 1, 0, 0, 0, 0, False, 0.01F)
                        End If

                        SPR_B_SchnittSprosse_Hinzu(psKennung, x, 2, piLage, ptSchnitte, piAnzSchn, xex1, yex1, xex2, yex2)
                        ' Only the first entry of the new pair is tagged before the check; the
                        ' second entry gets its tag after the check, further down.
                        ptSchnitte(piAnzSchn - 1).seite(piLage).vb = CShort(5000 + x)
                        bGlob = False
                        If i > 0 Then
                            If BSspr(x).typ(1) = "l" Then
                                bLoc = PunktinStrecke(vorg2x1, vorg2y1, vorg2x2, vorg2y2, xex1, yex1, False, 0, False)
                            Else
                                bLoc = PunktinBogen("O", BSspr(x).typ(1).Value, vorg2r, vorg2y, vorg2x1, vorg2y1, vorg2x2, vorg2y2, xex1, yex1)
                            End If
                            If psKennung = "K" Then
                                bOn = True
                            ElseIf ptNeuKoord.typ = "l" Then
                                bOn = PunktinStrecke(ptNeuKoord.ax, ptNeuKoord.ay, ptNeuKoord.ex, ptNeuKoord.ey, xex1, yex1, False, 0, False)
                            Else
                                bOn = PunktinBogen("O", ptNeuKoord.typ, ptNeuKoord.mpx, ptNeuKoord.mpy, ptNeuKoord.ax, ptNeuKoord.ay, ptNeuKoord.ex, ptNeuKoord.ey, xex1, yex1)
                            End If

                            If bLoc And bOn Then
                                bGlob = True
                            End If
                        End If

                        'Abbruch bei Ermittelter Schnitt kein Echter-Schnitt
                        If SPR_B_SchnittSprosse_FehlerCheckSchnitte(2, i, bGlob, piLage, piAnzSchn, ptSchnitte, x, piGlasTlg, piVariante, iFehler) Then
                            SPR_B_SchnittSprosse = 5
                            csFehlerzeile = lAlt
                            Exit Function
                        End If

                        ' The second entry's positive tag is written after the check. The Continue
                        ' For then skips the second-point test when fewer than two points were
                        ' found, which finishes bar x.
                        ptSchnitte(piAnzSchn).seite(piLage).vb = CShort(5000 + x)
                        If i <> 2 Then
                            Continue For
                        End If
                        bGlob = False
                        If BSspr(x).typ(1) = "l" Then
                            bLoc = PunktinStrecke(vorg2x1, vorg2y1,
                                                              vorg2x2, vorg2y2,
                                                              xex2, yex2, False, 0, False)
                        Else
                            bLoc = PunktinBogen("O", BSspr(x).typ(1).Value, vorg2r, vorg2y, vorg2x1, vorg2y1, vorg2x2, vorg2y2, xex2, yex2)
                        End If
                        If psKennung = "K" Then
                            bOn = True
                        ElseIf ptNeuKoord.typ = "l" Then
                            bOn = PunktinStrecke(ptNeuKoord.ax, ptNeuKoord.ay,
                                                               ptNeuKoord.ex, ptNeuKoord.ey,
                                                               xex2, yex2, False, 0, False)
                        Else
                            bOn = PunktinBogen("O", ptNeuKoord.typ, ptNeuKoord.mpx, ptNeuKoord.mpy,
                                                          ptNeuKoord.ax, ptNeuKoord.ay,
                                                          ptNeuKoord.ex, ptNeuKoord.ey,
                                                          xex2, yex2)
                        End If
                        If bLoc And bOn Then
                            bGlob = True
                        End If
                        If bGlob Then
                            'Fehlermeldung :5 beim Glasteilend kein Durch-Schnitt
                            If SPR_B_SchnittSprosse_FehlerCheckGlasteilend(x, piGlasTlg, piVariante, iFehler) Then
                                SPR_B_SchnittSprosse = iFehler
                                csFehlerzeile = lAlt
                                Exit Function
                            End If
                            ptSchnitte(piAnzSchn).seite(piLage).sperre = 0
                        Else
                            ptSchnitte(piAnzSchn).seite(piLage).sperre = 1
                        End If

                    '---> Kreis / Kreis
                    Case "ii", "ia", "ai", "aa"
                        ' For arc with arc, both circles are intersected at tolerance 0.5. The
                        ' steps mirror the line-with-arc case, except that every containment test
                        ' uses PunktinBogen.
                        xex1 = 0 : yex1 = 0 : xex2 = 0 : yex2 = 0
                        ' The earlier bar's circle comes first and the new side's mpx, mpy and
                        ' radius second. Up to two points come back in xex1/yex1 and xex2/yex2.
                        i = Schnittkreiskreis(vorg1r, vorg1y, vorg1x, ptNeuKoord.mpx, ptNeuKoord.mpy, ptNeuKoord.radius, xex1, yex1, xex2, yex2, 1, False, 0.5)
                        SPR_B_SchnittSprosse_Hinzu(psKennung, x, 1, piLage, ptSchnitte, piAnzSchn, xex1, yex1, xex2, yex2)
                        ptSchnitte(piAnzSchn - 1).seite(piLage).vb = CShort(-(5000 + x))
                        ptSchnitte(piAnzSchn).seite(piLage).vb = CShort(-(5000 + x))

                        bGlob = False
                        If i > 0 Then
                            bLoc = PunktinBogen("O", BSspr(x).typ(1).Value, vorg1r, vorg1y, vorg1x1, vorg1y1, vorg1x2, vorg1y2, xex1, yex1)
                            If psKennung = "K" Then
                                bOn = True
                            Else
                                bOn = PunktinBogen("O", ptNeuKoord.typ, ptNeuKoord.mpx, ptNeuKoord.mpy, ptNeuKoord.ax, ptNeuKoord.ay, ptNeuKoord.ex, ptNeuKoord.ey, xex1, yex1)
                            End If
                            If bLoc And bOn Then
                                bGlob = True
                            End If
                        End If
                        'Abbruch bei Ermittelter Schnitt kein Echter-Schnitt
                        If SPR_B_SchnittSprosse_FehlerCheckSchnitte(2, i, bGlob, piLage, piAnzSchn, ptSchnitte, x, piGlasTlg, piVariante, iFehler) Then
                            SPR_B_SchnittSprosse = 5
                            csFehlerzeile = lAlt
                            Exit Function
                        End If
                        If i = 2 Then
                            bGlob = False
                            bLoc = PunktinBogen("O", BSspr(x).typ(1).Value, vorg1r, vorg1y, vorg1x1, vorg1y1, vorg1x2, vorg1y2, xex2, yex2)
                            If psKennung = "K" Then
                                bOn = True
                            Else
                                bOn = PunktinBogen("O", ptNeuKoord.typ, ptNeuKoord.mpx, ptNeuKoord.mpy, ptNeuKoord.ax, ptNeuKoord.ay, ptNeuKoord.ex, ptNeuKoord.ey, xex2, yex2)
                            End If
                            If bLoc And bOn Then
                                bGlob = True
                            End If
                            '---> doppelten setzen
                            If bGlob Then
                                'Abbruch bei Ermittelter Schnitt kein Echter-Schnitt
                                If SPR_B_SchnittSprosse_FehlerCheckGlasteilend(x, piGlasTlg, piVariante, iFehler) Then
                                    SPR_B_SchnittSprosse = iFehler
                                    csFehlerzeile = lAlt
                                    Exit Function
                                End If
                                ptSchnitte(piAnzSchn).seite(piLage).sperre = 0
                            Else
                                ptSchnitte(piAnzSchn).seite(piLage).sperre = 1
                            End If
                        End If
                        xex1 = 0 : yex1 = 0 : xex2 = 0 : yex2 = 0
                        ' Side 2 of bar x: both entries of this pair are tagged positive before
                        ' their checks run.
                        i = Schnittkreiskreis(vorg2r, vorg2y, vorg2x, ptNeuKoord.mpx, ptNeuKoord.mpy, ptNeuKoord.radius, xex1, yex1, xex2, yex2, 1, False, 0.5)
                        SPR_B_SchnittSprosse_Hinzu(psKennung, x, 2, piLage, ptSchnitte, piAnzSchn, xex1, yex1, xex2, yex2)
                        ptSchnitte(piAnzSchn - 1).seite(piLage).vb = CShort(5000 + x)
                        ptSchnitte(piAnzSchn).seite(piLage).vb = CShort(5000 + x)
                        bGlob = False
                        If i > 0 Then
                            bLoc = PunktinBogen("O", BSspr(x).typ(1).Value, vorg2r, vorg2y, vorg2x1, vorg2y1, vorg2x2, vorg2y2, xex1, yex1)
                            If psKennung = "K" Then
                                bOn = True
                            Else
                                bOn = PunktinBogen("O", ptNeuKoord.typ, ptNeuKoord.mpx, ptNeuKoord.mpy, ptNeuKoord.ax, ptNeuKoord.ay, ptNeuKoord.ex, ptNeuKoord.ey, xex1, yex1)
                            End If
                            If bLoc And bOn Then
                                bGlob = True
                            End If
                        End If
                        'Abbruch bei Ermittelter Schnitt kein Echter-Schnitt
                        If SPR_B_SchnittSprosse_FehlerCheckSchnitte(2, i, bGlob, piLage, piAnzSchn, ptSchnitte, x, piGlasTlg, piVariante, iFehler) Then
                            SPR_B_SchnittSprosse = 5
                            csFehlerzeile = lAlt
                            Exit Function
                        End If

                        If i = 2 Then
                            bGlob = False
                            bLoc = PunktinBogen("O", BSspr(x).typ(1).Value, vorg2r, vorg2y, vorg2x1, vorg2y1, vorg2x2, vorg2y2, xex2, yex2)
                            If psKennung = "K" Then
                                bOn = True
                            Else
                                bOn = PunktinBogen("O", ptNeuKoord.typ, ptNeuKoord.mpx, ptNeuKoord.mpy, ptNeuKoord.ax, ptNeuKoord.ay, ptNeuKoord.ex, ptNeuKoord.ey, xex2, yex2)
                            End If
                            If bLoc And bOn Then
                                bGlob = True
                            End If
                            '---> doppelten setzen
                            If bGlob Then
                                'Abbruch bei Ermittelter Schnitt kein Echter-Schnitt
                                If SPR_B_SchnittSprosse_FehlerCheckGlasteilend(x, piGlasTlg, piVariante, iFehler) Then
                                    SPR_B_SchnittSprosse = iFehler
                                    csFehlerzeile = lAlt
                                    Exit Function
                                End If
                                ptSchnitte(piAnzSchn).seite(piLage).sperre = 0
                            Else
                                ptSchnitte(piAnzSchn).seite(piLage).sperre = 1
                            End If
                        End If

                End Select
            End If
        Next x

        ' Reaching the end means no check failed, so the 0 set at the start stays the result.
        csFehlerzeile = lAlt
    End Function
    ''' <summary>
    ''' Sets piFehler and returns True when a crossing that passed both position tests cannot be
    ''' accepted. With a variant (piVariante &gt; 0), the code comes from SPR_NichtDurchAufDurch;
    ''' otherwise 5 is set only when bar piIdx has bit 8 of kz clear and piGlasTlg is 1.
    ''' </summary>
    Public Function SPR_B_SchnittSprosse_FehlerCheckGlasteilend(ByRef piIdx As Short, ByRef piGlasTlg As Short, ByRef piVariante As Short, ByRef piFehler As Short) As Boolean
        Dim lAlt As Integer = csFehlerzeile
        csFehlerzeile = 6167010

        If piVariante > 0 Then
            piFehler = SPR_NichtDurchAufDurch(piIdx, piVariante)
        ElseIf (Asc_C(BSspr(piIdx).kz) And 8) = 0 And piGlasTlg = 1 Then
            piFehler = 5
        End If

        ' piFehler is not cleared on entry. When neither branch applies, the result depends on the
        ' value passed in; callers in this module pass a local that starts at 0.
        SPR_B_SchnittSprosse_FehlerCheckGlasteilend = piFehler > 0

        csFehlerzeile = lAlt
    End Function
    ''' <summary>
    ''' Sets the sperre of the cut just stored on side piLage from the intersection count piErg and
    ''' the position result pbRes. It returns True only when the glass check fails. piWas 1
    ''' addresses the last entry (one cut added), and piWas 2 the first entry of the last pair; for
    ''' example, piAnzSchn 6 with piWas 2 gives i = 5.
    ''' </summary>
    Public Function SPR_B_SchnittSprosse_FehlerCheckSchnitte(ByRef piWas As Short, ByRef piErg As Short, ByRef pbRes As Boolean,
                                                       ByRef piLage As Short, ByRef piAnzSchn As Short, ByRef ptSchnitte() As schnitte,
                                                      ByRef piIdx As Short, ByRef piGlasTlg As Short, ByRef piVariante As Short, ByRef piFehler As Short) As Boolean
        Dim lAlt As Integer = csFehlerzeile
        csFehlerzeile = 6167011

        Dim i As Short
        If piWas = 1 Then
            i = piAnzSchn
        Else
            i = piAnzSchn - 1
        End If
        ' A positive piErg with pbRes True clears the lock (0) after the glass check; with pbRes
        ' False it sets 1.
        If piErg > 0 Then
            If pbRes Then
                '---> Erg>0 heisst:vier Schnittpunkte. Jetzt liegt die Linie entweder auf der
                '     Sprosse oder der Kopie davon auf.Liegt die Kopie darauf, dann ist wieder ein
                '    Vierfachschnitt(Sprosse Anfang und Endpunkt und jetzt Kopie Anfang-u. Endp.)
                '     entstanden. Die Sprosse muß als Doppelter angelegt werden. Dann wird auch
                '     die Option 520 nicht ausgeführt.

                'Fehlermeldung :5 beim Glasteilend kein Durch-Schnitt
                If SPR_B_SchnittSprosse_FehlerCheckGlasteilend(piIdx, piGlasTlg, piVariante, piFehler) Then
                    SPR_B_SchnittSprosse_FehlerCheckSchnitte = True
                    csFehlerzeile = lAlt
                    Exit Function
                End If
                ptSchnitte(i).seite(piLage).sperre = 0
            Else
                '--->schnittpunkt ausserhalb(kann nur der zweite sein)
                ptSchnitte(i).seite(piLage).sperre = 1
            End If

        Else
            ' When the count is zero or below, every entry just added becomes -1: the last one
            ' and, in mode 2, the one before it. These -1 marks are what SPR_B_schnittepruefen
            ' later looks for.
            If piWas = 2 Then
                '---> 1. Kreis schneidet hinter uns und 2. vor uns;vorherigen aufheben
                ptSchnitte(piAnzSchn - 1).seite(piLage).sperre = -1
            End If
            ptSchnitte(piAnzSchn).seite(piLage).sperre = -1
        End If
        ' False is also returned when the count was zero or below; such cuts are never treated as
        ' a failure here.
        SPR_B_SchnittSprosse_FehlerCheckSchnitte = False

        csFehlerzeile = lAlt
    End Function
    ''' <summary>
    ''' Appends two cuts for side piSprLage of bar piSprNr at indices piAnzSchn - 1 and piAnzSchn.
    ''' The array grows only for psKennung "K" on side 1, so in other calls both indices must
    ''' already exist. vb and sperre are not written and are set by the caller.
    ''' </summary>
    Public Sub SPR_B_SchnittSprosse_Hinzu(ByRef psKennung As String, ByVal piSprNr As Short, ByVal piSprLage As Short, ByRef piLage As Short, ByRef ptSchnitte() As schnitte, ByRef piAnzSchn As Short, ByRef peX1 As Single, ByRef peY1 As Single, ByRef peX2 As Single, ByRef peY2 As Single)
        Dim lAlt As Integer = csFehlerzeile
        csFehlerzeile = 6167012

        ' The count is raised before anything is stored, so the pair always lands in the two slots
        ' right after the previous last entry.
        piAnzSchn += 2
        If psKennung = "K" And piLage = 1 Then
            ReDim Preserve ptSchnitte(piAnzSchn)
            Utility.Initialize(ptSchnitte)
        End If
        ptSchnitte(piAnzSchn - 1).seite(piLage).xs = peX1
        ptSchnitte(piAnzSchn - 1).seite(piLage).ys = peY1
        ptSchnitte(piAnzSchn - 1).seite(piLage).iVbNr = piSprNr
        ptSchnitte(piAnzSchn - 1).seite(piLage).iSprLage = piSprLage

        ptSchnitte(piAnzSchn).seite(piLage).xs = peX2
        ptSchnitte(piAnzSchn).seite(piLage).ys = peY2
        ptSchnitte(piAnzSchn).seite(piLage).iVbNr = piSprNr
        ptSchnitte(piAnzSchn).seite(piLage).iSprLage = piSprLage

        csFehlerzeile = lAlt
    End Sub
    ''' <summary>
    ''' Places a new single bar in field piFeldNr and, unless bit 1 of ptEingabe.kz is set, adjusts
    ''' the earlier bars it crosses. Returns 0 on success or the first positive code met: 32, values
    ''' of 29 and above from SPR_B_istsprossevorhanden, 31, codes from the helpers, 7, or the
    ''' SPR_B_Felder result less 900.
    ''' </summary>
    Public Function SPR_B_SetzeEinzelSprosse(ByRef piFeldNr As Short, ByRef ptEingabe As SprossenEingabe, ByRef ptKoord() As neukoord, ByRef ptVorgabe As echtkoord, ByRef piGlastl As Short, ByRef piSprNr As Short) As Short
        Dim lAlt As Integer = csFehlerzeile
        csFehlerzeile = 6167013

        Dim i As Short
        Dim y As Short
        Dim x As Short
        Dim z As Short
        Dim c As Short
        Dim anz As Short
        Dim vorhdn As Short
        Dim trennnr As Short
        Dim d As Short
        Dim SperrMerk As Boolean
        Dim SperrMerk2 As Boolean
        Dim bGesperrt1 As Boolean
        Dim bGesperrt2 As Boolean
        Dim wahl As Short
        Dim Rsu1 As Short
        Dim iNeueSprosse As Short
        Dim iFelderErg As Short
        Dim anzanf1 As Short
        ' SprNr lists the bars to compare with the earlier bars: the placed bar first, then every
        ' bar SPR_B_AufnehmenNichtDurch creates. Slot 0 is never used.
        Dim SprNr(1) As Short
        Dim points As New echtkoord
        Dim Sc3 As New echtkoord
        Dim tSprNdl As String
        Dim itSprz As Short
        ' Sc has indices 0 to 6. Entries 1 and 2 are the bar ends and 3 to 6 leave room for the
        ' crossings of one earlier bar, because SPR_B_SchnittSprosse is called with an empty
        ' psKennung and never enlarges it.
        Dim Sc(6) As schnitte
        Utility.Initialize(Sc)

        Dim wunsch As Boolean

        ' Same bit-4 choice of bar group as in the other routines.
        If (Asc_C(BSsprfeld(piFeldNr).kz) And 4) = 4 Then
            wahl = 32
        Else
            wahl = 0
        End If

        SPR_B_SetzeEinzelSprosse = 0

        ' anz is the bar count before anything is added. On a later failure every bar from anz + 1
        ' onward is marked "F", which the field filters skip, and the crossing loop below visits
        ' only bars up to anz.
        anz = BSz.sprosse

        'Wichtig für ticks
        Dim bbogen As Boolean = False

        'Sprosse soll glasteilend sein und Feld ist nicht glasteilend
        If piGlastl = 1 Then
            If SPR_nichtglasteilend(piFeldNr) Then
                SPR_B_SetzeEinzelSprosse = 32
                csFehlerzeile = lAlt
                Exit Function
            End If
        End If
        '---> pruefen, ob bereits eine Sprosse am Feld vorhanden ist
        vorhdn = SPR_B_istsprossevorhanden(BSsprfeld(piFeldNr).uf.ToString, piFeldNr)
        '@ -->Fehlerverteilung
        If vorhdn >= 29 Then
            SPR_B_SetzeEinzelSprosse = vorhdn
            csFehlerzeile = lAlt
            Exit Function
        End If
        ' With bit 4 of the input's kz set, any positive result from the same existence check,
        ' even one below 29, rejects the bar with 31.
        If (Asc_C(ptEingabe.kz) And 4) = 4 Then
            vorhdn = SPR_B_istsprossevorhanden(BSsprfeld(piFeldNr).uf.ToString, piFeldNr)
            If vorhdn > 0 Then
                SPR_B_SetzeEinzelSprosse = 31
                csFehlerzeile = lAlt
                Exit Function
            End If
        End If

        ' Input types 90 to 92 mark an arc bar, for example 91 sets bbogen. The flag is passed to
        ' SPR_B_SchnittFeldseite and enables the two-cut reduction below.
        If ptEingabe.typeingabe >= 90 And ptEingabe.typeingabe <= 92 Then
            bbogen = True
        End If

        '---> schnitt(e) am/den Bogen links und rechts finden
        '---> Feldgrenze beachten

        For i = 1 To 2
            wunsch = True

            ' For side i, SPR_B_SchnittFeldseite writes the field-edge cuts into Sc and their
            ' count into d; any positive result aborts.
            vorhdn = SPR_B_SchnittFeldseite(bbogen, wunsch, ptEingabe.ezlage.seite1, ptEingabe.ezlage.seite2, i, piFeldNr, ptKoord(i), Sc, piGlastl, d, ptEingabe.variante(1))

            If vorhdn > 0 Then
                SPR_B_SetzeEinzelSprosse = vorhdn
                csFehlerzeile = lAlt
                Exit Function
            End If

            '--->  (Problem: bei Bogen Schnitt in der Mitte; neues Prozedur)
            If bbogen Then
                ' An arc can meet the field edge more than twice. SPR_B_SucheSchnittbeiBogen keeps
                ' the two cuts nearest ptVorgabe's start and end on side i.
                vorhdn = SPR_B_SucheSchnittbeiBogen(d, i, Sc, ptVorgabe)
                If vorhdn > 0 Then
                    SPR_B_SetzeEinzelSprosse = vorhdn
                    csFehlerzeile = lAlt
                    Exit Function
                End If
            End If
        Next i

        '---> Schnittpunkte auf Richtung pruefen;vielleicht umdrehen
        points.ax = Sc(1).seite(1).xs
        points.ay = Sc(1).seite(1).ys
        points.ex = Sc(2).seite(1).xs
        points.ey = Sc(2).seite(1).ys

        Sc3.ax = Sc(1).seite(2).xs
        Sc3.ay = Sc(1).seite(2).ys
        Sc3.ex = Sc(2).seite(2).xs
        Sc3.ey = Sc(2).seite(2).ys

        ' points and Sc3 hold the side-1 and side-2 runs from cut 1 to cut 2. When
        ' Richtungumgekehrt reports them as opposed, only side 2's ends are exchanged, so both
        ' sides start at the same end.
        If Richtungumgekehrt(points, Sc3, 1) Then
            Swap(Sc(1).seite(2), Sc(2).seite(2))
        End If

        For i = 1 To 2
            ' This applies to an end whose two sides carry different vb values, both below 5000 in
            ' magnitude, so bar tags from SPR_B_SchnittSprosse are left out.
            If Sc(i).seite(1).vb <> Sc(i).seite(2).vb Then
                If Abs(Sc(i).seite(1).vb) < 5000 And
                    Abs(Sc(i).seite(2).vb) < 5000 Then
                    ' If the side-1 point lies within 0.1 of the inner start or end of BS1felds(vb
                    ' of side 1), side 1 takes side 2's vb. Example: side 1 at distance 0.05 from
                    ' innen.ax/ay copies side 2's vb.
                    If AbstandAnachB(Sc(i).seite(1).xs, Sc(i).seite(1).ys, BS1felds(Sc(i).seite(1).vb).innen.ax,
                                        BS1felds(Sc(i).seite(1).vb).innen.ay) < 0.1 Or
                                        AbstandAnachB(Sc(i).seite(1).xs, Sc(i).seite(1).ys, BS1felds(Sc(i).seite(1).vb).innen.ex,
                                        BS1felds(Sc(i).seite(1).vb).innen.ey) < 0.1 Then
                        ' Exit For stops after the first end that is adjusted, so at most one end
                        ' changes.
                        Sc(i).seite(1).vb = Sc(i).seite(2).vb
                        Exit For
                    ElseIf AbstandAnachB(Sc(i).seite(2).xs, Sc(i).seite(2).ys, BS1felds(Sc(i).seite(1).vb).innen.ax,
                                        BS1felds(Sc(i).seite(1).vb).innen.ay) < 0.1 Or
                                        AbstandAnachB(Sc(i).seite(2).xs, Sc(i).seite(2).ys, BS1felds(Sc(i).seite(1).vb).innen.ex,
                                        BS1felds(Sc(i).seite(1).vb).innen.ey) < 0.1 Then
                        ' The side-2 point is measured against the same BS1felds entry, the one
                        ' named by side 1; a match copies side 1's vb to side 2.
                        Sc(i).seite(2).vb = Sc(i).seite(1).vb
                        Exit For
                    End If
                End If
            End If
        Next i

        ' The overlap test runs only when xiProgramm is 1; it receives the new bar's side-1 type
        ' as text.
        If xiProgramm = 1 Then
            '---> neuer 26.06.98
            vorhdn = SPR_B_PruefeUeberschneidung(piFeldNr, ptKoord(1).typ.ToString, Sc)
            If vorhdn > 0 Then
                SPR_B_SetzeEinzelSprosse = vorhdn
                csFehlerzeile = lAlt
                Exit Function
            End If
        End If

        'Vorhandene Sprossen links und rechts aufnehmen und startet Bildaufteilung
        SPR_B_AufnehmenDurch(piFeldNr, ptKoord, 1, ptEingabe, Sc, piSprNr, 0)

        '--->SprossenNr abspeichern für glasteilende
        'Generalzähler abspeichern von der Variante
        itSprz = 1
        'Varianten 1 auf der 1. Stelle der Sprossenmerk
        SprNr(1) = piSprNr

        '---> wenn nur, nicht glasteilend, dann Sprossen anpassen
        If (Asc_C(ptEingabe.kz) And 1) = 0 Then
            '--->schleifen über die Anzahlen der vorhandenen Sprossen am Feld
            '     (anz) schleife für die vorhandenen Sprossen (1)verschieben oder doppelt, (2)weg, (3)als "F" markiert
            For y = 1 To anz
                ' Only bars that existed before this call are visited, with the same field and "F"
                ' filters as the other routines.
                If BSspr(y).kz <> "F" And Left$(BSspr(y).feldnr.ToString, 5) = Left$(BSsprfeld(piFeldNr).uf.ToString, 5) Then
                    '---> Sollte sich nicht um eine Sprossen handeln, die schon an die
                    '     Partnersprosse übgeben wurde (deshalb nicht, weil in den Schnitten
                    '     gekennzeichnet ist)
                    If (Asc_C(BSspr(y).kz) And 32) = wahl Then
                        ' A bar whose kz has bit 16 set is not processed, and the same bit on a
                        ' bar in SprNr skips that bar at the next test.
                        If (Asc_C(BSspr(y).kz) And 16) = 0 Then
                            'anzahl der vielfachen
                            For z = 1 To itSprz
                                ' The upper limit itSprz is read once when the For starts. Bars
                                ' appended to SprNr during this pass are therefore compared only
                                ' with later bars y.
                                If (Asc_C(BSspr(SprNr(z)).kz) And 16) = 0 Then
                                    '---> Syntax Schnitt C1 C2 C3
                                    '     C1:Schnitt:Sprosse:Bild nach(y)
                                    '     C2:Schnitt:NeuSprosse:Bild vor(y)
                                    '     C3:Schnitt:NeuSprosse:Bild vor(y) vielfach
                                    '---> Koordinaten für die verschiedene Varianten(Einzella/Vielfach, Durch/Nichtdurch) einsetzen
                                    '---> 1. Koordinaten der Sprossen links und rechts einsetzen
                                    For x = 1 To 2

                                        ' ptKoord(x) is refilled from side x of the bar being
                                        ' placed.
                                        ptKoord(x).ax = BSspr(SprNr(z)).seiteLiRe(x).ax
                                        ptKoord(x).ex = BSspr(SprNr(z)).seiteLiRe(x).ex
                                        ptKoord(x).ay = BSspr(SprNr(z)).seiteLiRe(x).ay
                                        ptKoord(x).ey = BSspr(SprNr(z)).seiteLiRe(x).ey
                                        ptKoord(x).typ = StringTools.GetChar(BSspr(SprNr(z)).typ(x))

                                        ' Arc centre and radius are copied only when ptrbogen
                                        ' points into BSbogen; otherwise the values already in
                                        ' ptKoord(x) remain.
                                        Rsu1 = BSspr(SprNr(z)).ptrbogen(x)
                                        If Rsu1 > 0 Then
                                            ptKoord(x).mpx = BSbogen(Rsu1).mpx
                                            ptKoord(x).mpy = BSbogen(Rsu1).mpy
                                            ptKoord(x).radius = BSbogen(Rsu1).radius
                                        End If

                                        '---> für Glasteilende Schnitt links + rechts mit Feldgrenze bestimmen
                                        '---> durch/nicht weitersetzen

                                        Sc(1).seite(x).xs = BSspr(SprNr(z)).seiteLiRe(x).ax
                                        ' Entries 1 and 2 of Sc are rebuilt as that bar's start
                                        ' and end on each side, so each bar y starts from the same
                                        ' two ends.
                                        Sc(1).seite(x).ys = BSspr(SprNr(z)).seiteLiRe(x).ay
                                        '--->obere feldnr;richtung links geht ja bei der alten obere wieder unten los
                                        Sc(1).seite(x).vb = BSspr(SprNr(z)).verbindung(x, 1)
                                        Sc(1).seite(x).sperre = 0
                                        ' The end entries carry iVbNr -10000 for the start and
                                        ' 10000 for the end. SPR_B_SchnittSprosse stores the bar
                                        ' index there instead.
                                        Sc(1).seite(x).iVbNr = -10000
                                        ' iSprLage records whether the end point lies left of both
                                        ' sides of bar y (1), right of both (2), or neither (0).
                                        Sc(1).seite(x).iSprLage = SPR_B_SetzeEinzelSprosse_LageLR(BSspr(SprNr(z)).seiteLiRe(x).ax, BSspr(SprNr(z)).seiteLiRe(x).ay, y)

                                        Sc(2).seite(x).xs = BSspr(SprNr(z)).seiteLiRe(x).ex
                                        Sc(2).seite(x).ys = BSspr(SprNr(z)).seiteLiRe(x).ey
                                        Sc(2).seite(x).vb = BSspr(SprNr(z)).verbindung(x, 2)
                                        Sc(2).seite(x).sperre = 0
                                        '---> oberer Feldverweis;oben geht es bei der alten Sprosse wieder los
                                        Sc(2).seite(x).iVbNr = 10000
                                        Sc(2).seite(x).iSprLage = SPR_B_SetzeEinzelSprosse_LageLR(BSspr(SprNr(z)).seiteLiRe(x).ex, BSspr(SprNr(z)).seiteLiRe(x).ey, y)
                                    Next x

                                    ' InStr returns the position of the kurs text in "15" or "37",
                                    ' and Option Strict Off turns any nonzero position into True.
                                    ' Kurs 5 in "15" gives 2, hence True, while kurs 3 gives 0,
                                    ' hence False.
                                    bGesperrt1 = InStr("15", BSspr(y).kurs.ToString)
                                    bGesperrt2 = InStr("15", BSspr(SprNr(z)).kurs.ToString)
                                    SperrMerk = InStr("37", BSspr(y).kurs.ToString)
                                    SperrMerk2 = InStr("37", BSspr(SprNr(z)).kurs.ToString)
                                    ' Two straight bars whose kurs values both come from "15", or
                                    ' both from "37", get no crossing work. Exit For also skips
                                    ' the remaining SprNr entries for this bar y.
                                    If BSspr(y).typ(1) = "l" And BSspr(SprNr(z)).typ(1) = "l" And
                                        ((bGesperrt1 And bGesperrt2) Or (SperrMerk And SperrMerk2)) Then
                                        '---> Hier springen die bereits gesetzten Sprossen in einem Vielfach raus
                                        Exit For
                                    Else
                                        '---> Hier liegen noch nicht gesetzte Sprossen vor
                                        '----> Bildaufteilung
                                        For x = 1 To 2
                                            '---> Fix am 20.07.99
                                            tSprNdl = String.Empty
                                            ' Side x of the bar being placed is intersected only
                                            ' with bar y, because piVon and piAnzSpr are both y.
                                            ' trennnr comes back as the highest filled Sc index: 4
                                            ' for line with line, 6 when arcs are involved.
                                            anzanf1 = SPR_B_SchnittSprosse(tSprNdl, x, piFeldNr, ptKoord(x), Sc, y, y, trennnr, piGlastl, ptEingabe.variante(1))

                                            If anzanf1 > 0 Then
                                                ' Bars added since the snapshot anz are marked "F"
                                                ' before the error code is returned, so a failed
                                                ' placement leaves no usable new bars behind.
                                                For c = anz + 1 To BSz.sprosse
                                                    BSspr(c).kz = "F"
                                                Next c
                                                SPR_B_SetzeEinzelSprosse = anzanf1
                                                csFehlerzeile = lAlt
                                                Exit Function
                                            End If
                                        Next x

                                        '<---- Sonderlösung am 8.7.99
                                        '      fehler durch eine Schere wie bei: Kreis berührt Strecke 1x;nicht über Rechteckgrenze.
                                        If SPR_B_schnittepruefen(trennnr, Sc) Then
                                            ' A set rejected by SPR_B_schnittepruefen is undone
                                            ' the same way and reported as 7.
                                            For c = anz + 1 To BSz.sprosse
                                                BSspr(c).kz = "F"
                                            Next c
                                            SPR_B_SetzeEinzelSprosse = 7
                                            csFehlerzeile = lAlt
                                            Exit Function
                                        End If

                                        ' Straight bars are ordered by coordinates, and arc bars
                                        ' by angle around the centre held in ptKoord(1).
                                        If ptKoord(1).typ = "l" Then
                                            SPR_B_schnittesortieren(trennnr, Sc)
                                        Else
                                            SPR_B_schnittsortBogen(SprNr(z), trennnr, Sc, ptKoord(1))
                                        End If

                                        '---> im folgenden wird das Fehlersystem nach erz25 fehlertyp 1-19 benutzt
                                        '@Diese Funktion wird nur bei der Einzellänge benutzt. In der Erz13 Einzellänge kann man sich
                                        'die Sprosse nicht aus der Oberfläche reinziehen.

                                        SPR_B_AufnehmenNichtDurch(piFeldNr, 1, ptEingabe, Sc, trennnr, ptKoord, SprNr(z), iNeueSprosse)
                                        ' A bar created by SPR_B_AufnehmenNichtDurch is added to
                                        ' SprNr, which grows by one through ReDim Preserve, so
                                        ' later bars y are compared with it too.
                                        If iNeueSprosse > 0 Then
                                            itSprz += 1
                                            ReDim Preserve SprNr(itSprz)
                                            SprNr(itSprz) = iNeueSprosse
                                        End If
                                        '---> Im vorhergehenden wird das Fehlersystem nach erz25 fehlertyp 1-19 benutzt

                                    End If '<--- vorhandene sprossen rauslöschen
                                End If
                            Next z
                        End If
                    End If
                End If
            Next y
        End If
        ' With bit 4 of the input's kz set, SPR_B_Felder examines the neighbouring fields.
        If (Asc_C(ptEingabe.kz) And 4) = 4 Then
            '--->überschneidung links nebenliegende Rechtecke testen
            SPR_B_Felder(piFeldNr, iFelderErg, True)
            If iFelderErg > 0 Then
                ' A positive result has 900 subtracted, for example 905 is returned as 5, and
                ' replaces the 0 that would otherwise be returned.
                SPR_B_SetzeEinzelSprosse = iFelderErg - 900
            End If
        End If

        csFehlerzeile = lAlt
    End Function
    ''' <summary>
    ''' Reduces the anz cuts on side idx to two. Slot 1 gets the cut nearest vorgabe's start (ax,
    ''' ay), and slot 2 the nearest remaining cut to vorgabe's end (ex, ey). anz is set to 2, the
    ''' other side is not touched, and the result is always 0.
    ''' </summary>
    Public Function SPR_B_SucheSchnittbeiBogen(ByRef anz As Short, ByRef idx As Short, ByRef ptSchnitte() As schnitte, ByRef vorgabe As echtkoord) As Short
        Dim lAlt As Integer = csFehlerzeile
        csFehlerzeile = 6167014

        Dim i, a, b As Short
        Dim x, y, dbabstand As Single
        Dim dblschnittS1 As New schnitte1

        SPR_B_SucheSchnittbeiBogen = 0
        '---> grundsaetzlich zwei Schnitte (einmal rechts, einmal links)
        If anz = 2 Then
            ' With exactly two cuts nothing is chosen and the order stays as found.
            csFehlerzeile = lAlt
            Exit Function
        End If
        '---> ermitteln, welcher Schnitt dem Punkt 1 vorgabe am nahesten ist
        x = 1000000
        ' 1000000 is the starting minimum for both searches, so only a cut closer than that can be
        ' picked. The strict < keeps the lower index when two distances tie.
        y = 1000000
        ' Example: distances 40, 5 and 12 to the start point select a = 2.
        For i = 1 To anz
            dbabstand = AbstandAnachB(ptSchnitte(i).seite(idx).xs, ptSchnitte(i).seite(idx).ys, vorgabe.ax, vorgabe.ay)
            If dbabstand < x Then
                x = dbabstand
                a = i
            End If
        Next i
        '---> ermitteln, welcher Schnitt dem Punkt 2 vorgabe am nahesten ist
        For i = 1 To anz
            ' Excluding a stops slot 2 from repeating the start cut even when one point is closest
            ' to both ends.
            If i <> a Then
                dbabstand = AbstandAnachB(ptSchnitte(i).seite(idx).xs, ptSchnitte(i).seite(idx).ys, vorgabe.ex, vorgabe.ey)
                If dbabstand < y Then
                    y = dbabstand
                    b = i
                End If
            End If
        Next i

        ' b's record is cloned before slot 1 is written because b may be 1. With a = 3 and b = 1,
        ' writing slot 1 first would otherwise put cut 3 into both slots.
        dblschnittS1 = ptSchnitte(b).seite(idx).Clone


        ptSchnitte(1).seite(idx) = ptSchnitte(a).seite(idx).Clone
        ptSchnitte(2).seite(idx) = dblschnittS1.Clone
        ' anz is ByRef, so the caller's count drops to 2 and later steps see only the two chosen
        ' cuts.
        anz = 2

        csFehlerzeile = lAlt
    End Function
    ''' <summary>
    ''' Classifies the point (peX, peY) against both side lines of bar piIdx with
    ''' Vonrechtsoderlinks. It returns 1 when the point is left of both, 2 when it is right of both,
    ''' and 0 for any mix such as "LR".
    ''' </summary>
    Public Function SPR_B_SetzeEinzelSprosse_LageLR(ByVal peX As Single, ByVal peY As Single, ByVal piIdx As Short) As Short
        Dim lAlt As Integer = csFehlerzeile
        csFehlerzeile = 6167016

        'Erg bestand früher aus 4 Buchstaben z.B "LLRR" das soll jetzt angepasst werden auf 2 Buchstaben
        Dim sLage1, sLage2 As String
        sLage1 = String.Empty
        sLage2 = String.Empty

        '---> es kann nur einen Schnitt geben;Feld geht quer oder laengs

        '----->1
        sLage1 = StringTools.Chr(Vonrechtsoderlinks("O", 32, BSspr(piIdx).seiteLiRe(1).ax, BSspr(piIdx).seiteLiRe(1).ay,
                                        BSspr(piIdx).seiteLiRe(1).ex, BSspr(piIdx).seiteLiRe(1).ey,
                                        peX, peY))

        '----->2
        sLage2 = StringTools.Chr(Vonrechtsoderlinks("O", 32, BSspr(piIdx).seiteLiRe(2).ax, BSspr(piIdx).seiteLiRe(2).ay,
                                        BSspr(piIdx).seiteLiRe(2).ex, BSspr(piIdx).seiteLiRe(2).ey,
                                        peX, peY))
        ' sLage1 comes from side 1 and sLage2 from side 2, so "LL" and "RR" are the only pairs
        ' that name a position; any other letter pair falls to Case Else.
        Dim L As String = sLage1 & sLage2
        Select Case L
            Case "LL"
                SPR_B_SetzeEinzelSprosse_LageLR = 1
            Case "RR"
                SPR_B_SetzeEinzelSprosse_LageLR = 2
            Case Else
                SPR_B_SetzeEinzelSprosse_LageLR = 0

        End Select

        csFehlerzeile = lAlt
    End Function
    ''' <summary>
    ''' Arc counterpart of SPR_B_schnittesortieren: on each side c (1, 2) the cuts of the new arc
    ''' bar are sorted by their angle around the arc centre (ptKoord.mpx/mpy) and the cyclic list
    ''' is turned so that the cut that stood first (the start of bar piSprNr) leads again, as
    ''' SPR_B_schnittesortbogenglas does for glass.
    ''' </summary>
    Public Sub SPR_B_schnittsortBogen(ByVal piSprNr As Short, ByRef anzschn As Short, ByRef ptSchnitte() As schnitte, ByVal ptKoord As neukoord)
        Dim lAlt As Integer = csFehlerzeile
        csFehlerzeile = 6167018

        Dim c, x, y As Short
        ' winkel has indices 0 to anzschn and is filled anew for each side; entry 0 is never used.
        Dim winkel(anzschn) As Single
        Dim start As Single
        ' Sides 1 and 2 are ordered separately, so afterwards entry k of side 1 and entry k of
        ' side 2 need not belong together.
        For c = 1 To 2
            For x = 1 To anzschn
                ' Each angle is measured at the arc centre, from a reference point 100 units to
                ' its right (mpx + 100, mpy) to the cut on side c. The last argument is passed to
                ' ALLG_Winkel unchanged.
                winkel(x) = ALLG_Winkel("O", ptKoord.mpx, ptKoord.mpy, ptKoord.mpx + 100.0F, ptKoord.mpy, ptSchnitte(x).seite(c).xs, ptSchnitte(x).seite(c).ys, 3.141593)
            Next x
            ' start keeps the angle of the first entry before sorting. The later exact equality
            ' test works because the values are only copied, never recalculated, within this side.
            start = winkel(1)
            For x = 1 To anzschn - 1
                For y = x + 1 To anzschn
                    ' Angles and cuts are swapped together so that winkel(k) always belongs to
                    ' ptSchnitte(k).seite(c).
                    If winkel(x) > winkel(y) Then
                        Swap(ptSchnitte(x).seite(c), ptSchnitte(y).seite(c))
                        Swap(winkel(x), winkel(y))
                    End If
                Next y
            Next x
            ' turn the list until the start cut is in front again
            For y = 1 To anzschn
                ' Each pass moves every entry one place forward and puts the first at the end, for
                ' at most anzschn passes. Example: angles 200, 30, 100 give start 200, sort to 30,
                ' 100, 200, and two turns yield 200, 30, 100.
                If winkel(1) = start Then Exit For
                ' erst and w1 hold the first entry while the rest shift down, and both go back in
                ' at the last place so that cuts and angles stay paired.
                Dim erst = ptSchnitte(1).seite(c)
                Dim w1 As Single = winkel(1)
                For x = 2 To anzschn
                    ptSchnitte(x - 1).seite(c) = ptSchnitte(x).seite(c)
                    winkel(x - 1) = winkel(x)
                Next x
                ptSchnitte(anzschn).seite(c) = erst
                winkel(anzschn) = w1
            Next y
        Next c

        csFehlerzeile = lAlt
    End Sub
End Module
