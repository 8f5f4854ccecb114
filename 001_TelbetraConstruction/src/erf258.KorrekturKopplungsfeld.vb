' Computes the geometry of coupled frame groups by adjusting outer edges and coupling fields for
' the effective coupling width and deriving the division lines between coupling parts.
' MBRA_korrekturaussen walks each closed frame ring and uses MBRA_korrekturaussenrechnen to
' decide, segment by segment, whether an outer edge is shifted, then re-intersects it with its
' neighbours. MBRA_KorrekturKopplungsfeld moves the two edge fields of every coupling group by
' signed deductions, records the edge fields and their cyclic neighbours in piLsnr/piRsnr, and
' hands offset four-field groups to MBRA_KorrekturKopplungsfeld_Bock. MBRA_Kopplungslinien reads
' rows in that same piLsnr/piRsnr layout together with the field coordinates, builds parallel
' lines for the inner parts, trims them with MBRA_koppteilbestimmen and stores them in
' BS0koppkoord. All arrays are passed by reference and changed in place, and each routine saves
' Public50.csFehlerzeile on entry and restores it on every exit.
Option Strict Off
Option Explicit On

Partial Public Module erf258

    ''' <summary>
    ''' For each group with more than two parts, every inner part gets a left and a right line. Both
    ''' lines come from the group's left edge, shifted in parallel by a running offset built from
    ''' part widths and coupling sides. A shifted line is then cut to the group outline by
    ''' MBRA_koppteilbestimmen. Column 1 of an lfsnr/rfsnr row is read as the edge field and columns
    ''' 0 and 2 as its neighbours, the layout MBRA_KorrekturKopplungsfeld writes into piLsnr and
    ''' piRsnr.
    ''' </summary>
    Public Sub MBRA_Kopplungslinien(ByRef lfsnr As Short(,), _
                                    ByRef rfsnr As Short(,), _
                                    ByRef BS0kz As Types.Tkpzaehler, _
                                    ByRef BS0zwbld() As Types.Tzwblendrahmen, _
                                    ByRef BS0koppueb() As Types.Tkopplungueberblick, _
                                    ByRef BS0koppteil() As Types.Tkopplungteil, _
                                    ByRef BS0koppkoord() As Types.Tkopplungkoordinaten, _
                                    ByRef BS0koppfeld() As Types.Tkopplungfeld)


        '************************************************************************************
        '* MBRA_Kopplungslinien                                                             *
        '************************************************************************************
        '*                                                                                  *
        '* Beschreibung      Die Teilungslinien der Schablonenblendrahmen werden in der     *
        '*                   Blendrahmenliste BS0koppkoord gespeichert.                     *
        '*                   Der Pfostenteil wird wie ein Zwischenblendrahmen behandelt     *
        '*                                                                                  *
        '* Parameterübergabe lfsnr(.,.)   : Liste der Linkskopplungsfelder                  *
        '*                   rfsnr(.,.)   : Liste der Rechtskopplungsfelder                 *
        '*                   BS0kz        : alle anzupassenden Zähler                       *
        '*                   BS0zwbld()   : Array, das alle Teilungen enthält              *
        '*                                                                                  *
        '* Parameterrückgabe BS0koppkoord() : Liste, die die Teilungslinien einer Kopplung  *
        '*                                     enthält                                      *
        '*                                                                                  *
        '* Dateiaufrufe      BS0...                                                         *
        '*                                                                                  *
        '* Programmaufrufe   MBRA_koppteilbestimmen, MBRA_Kopplungslinien_PruefeStirnseiten *
        '*                                                                                  *
        '* erstellt am       22.12.1994                                                     *
        '* geändert am       20.09.1999 - Fehlerbehandlung angepasst                        *
        '*                   25.02.2014 - Vollständige Umstellung auf Millimeter           *
        '************************************************************************************

        Dim BS0trlk As Types.echtkoord
        Dim BS0trlo As Types.echtkoord
        Dim BS0trpar As Types.echtkoord
        Dim BS0trro As Types.echtkoord
        ' Only indices 1 and 2 of these arrays are read or written, both here and in
        ' MBRA_koppteilbestimmen. They hold the snr of the start point and the end point of the
        ' current left or right line.
        Dim lKoppSNr(2) As Short
        Dim rKoppSNr(2) As Short
        ' pfJkorrv and hilfwi receive the x and y displacement from erfz05.ParallelPunkt for the
        ' current offset. Both are added to both end points of the reference line.
        Dim pfJkorrv As Single
        ' waagv is the running offset from the left edge. It is reset to zero for each group and
        ' alternately raised by a part width and lowered by the two facing coupling sides.
        Dim waagv As Single
        Dim hilfwi As Single
        Dim p As Short, k As Short, u As Short
        Dim rtg As String
        Dim iAlteFehlerzeile As Integer

        ' The previous value is restored before the routine ends, so a caller's own value survives
        ' this call.
        iAlteFehlerzeile = Public50.csFehlerzeile
        Public50.csFehlerzeile = 6088038

        BS0trlk = New Types.echtkoord
        BS0trpar = New Types.echtkoord
        BS0trlo = New Types.echtkoord
        BS0trro = New Types.echtkoord

        ' Groups are numbered 1 to BS0kz.kpu. With kpu equal to zero nothing is written and
        ' BS0kz.kpd stays unchanged.
        For p = 1 To BS0kz.kpu
            ' With anzt of two or less the inner loop range below would be empty. The check also
            ' skips computing the left reference line for such groups.
            If BS0koppueb(p).anzt > 2 Then
                waagv = 0

                'linke Kante bestimmen
                BS0trlo = BS0koppfeld(lfsnr(p, 1)).koord.Clone
                rtg = erfz22.Richtung(BS0trlo.ax, BS0trlo.ay, BS0trlo.ex, BS0trlo.ey, 0)

                ' The range leaves out the group's first and last part (tptr and tptr+anzt-1), so
                ' only inner parts get lines. Example: tptr 10 and anzt 4 give k = 11 and 12.
                For k = BS0koppueb(p).tptr + 1 To BS0koppueb(p).tptr + BS0koppueb(p).anzt - 2
                    ' For the first inner part no shift is needed: its left line is the left edge
                    ' field itself. The snrs of its ends come from the neighbour fields before and
                    ' after that edge (columns 0 and 2).
                    If k = BS0koppueb(p).tptr + 1 Then
                        BS0trlk = BS0koppfeld(lfsnr(p, 1)).koord.Clone
                        lKoppSNr(1) = BS0koppfeld(lfsnr(p, 0)).snr
                        lKoppSNr(2) = BS0koppfeld(lfsnr(p, 2)).snr
                    Else
                        ' Going from the previous part's right line to this part's left line
                        ' removes both facing coupling sides. Example: breite 60 for part 11 puts
                        ' its right line at 60. With ekoppr 2 on part 11 and eKoppl 3 on part 12,
                        ' the left line of part 12 lies at 60 - 2 - 3 = 55. A breite of 40 then
                        ' puts its right line at 95.
                        waagv = waagv - BS0koppteil(k - 1).ekoppr - BS0koppteil(k).eKoppl
                        ' Both ends of BS0trlo are moved by the same vector, so the shifted line
                        ' keeps direction rtg and only changes position.
                        erfz05.ParallelPunkt(rtg, BS0trlo, waagv, pfJkorrv, hilfwi, False)
                        BS0trpar.ax = BS0trlo.ax + pfJkorrv
                        BS0trpar.ay = BS0trlo.ay + hilfwi
                        BS0trpar.ex = BS0trlo.ex + pfJkorrv
                        BS0trpar.ey = BS0trlo.ey + hilfwi
                        ' The shifted line is handed over to be cut to the outline of the group's
                        ' fields. The trimmed result and its end snrs come back in BS0trlk and
                        ' lKoppSNr.
                        MBRA_koppteilbestimmen(rtg, BS0trpar, lfsnr(p, 1), rfsnr(p, 1), BS0trlk, lKoppSNr, BS0zwbld, BS0koppueb(p), BS0koppfeld)
                    End If

                    ' For the last inner part the right line is the right edge field itself, taken
                    ' in reverse so its start is the field's end. The two snrs are therefore read
                    ' from columns 2 and 0 in swapped order to match that reversal.
                    If k = BS0koppueb(p).tptr + BS0koppueb(p).anzt - 2 Then
                        BS0trro.ax = BS0koppfeld(rfsnr(p, 1)).koord.ex
                        BS0trro.ay = BS0koppfeld(rfsnr(p, 1)).koord.ey
                        BS0trro.ex = BS0koppfeld(rfsnr(p, 1)).koord.ax
                        BS0trro.ey = BS0koppfeld(rfsnr(p, 1)).koord.ay
                        rKoppSNr(1) = BS0koppfeld(rfsnr(p, 2)).snr
                        rKoppSNr(2) = BS0koppfeld(rfsnr(p, 0)).snr
                    Else
                        ' The right line of a part lies one part width beyond its left line.
                        waagv = waagv + BS0koppteil(k).breite
                        erfz05.ParallelPunkt(rtg, BS0trlo, waagv, pfJkorrv, hilfwi, False)
                        BS0trpar.ax = BS0trlo.ax + pfJkorrv
                        BS0trpar.ay = BS0trlo.ay + hilfwi
                        BS0trpar.ex = BS0trlo.ex + pfJkorrv
                        BS0trpar.ey = BS0trlo.ey + hilfwi
                        MBRA_koppteilbestimmen(rtg, BS0trpar, lfsnr(p, 1), rfsnr(p, 1), BS0trro, rKoppSNr, BS0zwbld, BS0koppueb(p), BS0koppfeld)
                    End If

                    ' A kptr of zero means this part has no BS0koppkoord entry yet. The new index
                    ' is stored back in the part, so a later run overwrites the same entry instead
                    ' of appending another one.
                    If BS0koppteil(k).kptr = 0 Then
                        BS0kz.kpd = BS0kz.kpd + 1
                        ' BS0kz.kpd is the highest used index. It is raised first and the array is
                        ' grown to exactly that bound.
                        ReDim Preserve BS0koppkoord(BS0kz.kpd)
                        Utility.Initialize(BS0koppkoord)
                        BS0koppteil(k).kptr = BS0kz.kpd
                    End If

                    ' Both lines and all four snrs are written before the end-face check, so that
                    ' call sees a complete entry.
                    BS0koppkoord(BS0koppteil(k).kptr).lkoord = BS0trlk.Clone
                    BS0koppkoord(BS0koppteil(k).kptr).rkoord = BS0trro.Clone

                    For u = 1 To 2
                        BS0koppkoord(BS0koppteil(k).kptr).lsnr(u) = lKoppSNr(u)
                        BS0koppkoord(BS0koppteil(k).kptr).rsnr(u) = rKoppSNr(u)
                    Next u

                    MBRA_Kopplungslinien_PruefeStirnseiten(BS0koppteil(k).kptr, BS0zwbld, BS0koppkoord)
                Next k
            End If
        Next p

        Public50.csFehlerzeile = iAlteFehlerzeile

    End Sub

    ''' <summary>
    ''' Collects candidate points from every field of the group except the two edge fields lsnr and
    ''' rsnr. Each such field is offered with its start ("A") and end ("E") to
    ''' MBRA_hilfteilausKoppfeld together with the shifted line akoord. The collected points are
    ''' sorted along the main axis given by ra, and the first and last point become the start and
    ''' end of koord, with their snr values in snr(1) and snr(2).
    ''' </summary>
    Public Sub MBRA_koppteilbestimmen(ByRef ra As String, _
                                      ByRef akoord As Types.echtkoord, _
                                      ByRef lsnr As Short, _
                                      ByRef rsnr As Short, _
                                      ByRef koord As Types.echtkoord, _
                                      ByRef snr() As Short, _
                                      ByRef BS0zwbld() As Types.Tzwblendrahmen, _
                                      ByRef BS0koppueb As Types.Tkopplungueberblick, _
                                      ByRef BS0koppfeld() As Types.Tkopplungfeld)

        '*===========================================================================================
        '* Name       : MBRA_koppteilbestimmen
        '*-------------------------------------------------------------------------------------------
        '* Parameter  : ra            Richtung
        '*            : akoord        Koppkoordinaten
        '*            : lsnr, rsnr    linkes und rechtes Kopplungsfeld
        '*            : koord         BS0koppkoord(BS0kz.kpd).lkoord,
        '*            :               BS0koppkoord(BS0kz.kpd).rkoord
        '*            : snr()         Snr der Randpunkte
        '*-------------------------------------------------------------------------------------------
        '* Aufrufe    : MBRA_hilfteilausKoppfeld
        '*-------------------------------------------------------------------------------------------
        '* erstellt am: 04.04.1995
        '*===========================================================================================

        Dim k As Short
        Dim j As Short
        Dim hptr As Short
        Dim anzh As Short
        Dim blszk As String
        Dim stdkoord As Types.echtkoord
        ' Entries are read from index 1 up to anzh. Index 0 is not used by the sort or by the
        ' result assignment.
        Dim hilfl(1) As Types.hilfteil
        Dim iAlteFehlerzeile As Integer

        iAlteFehlerzeile = Public50.csFehlerzeile
        Public50.csFehlerzeile = 6088040

        stdkoord = New Types.echtkoord

        Utility.Initialize(hilfl)

        ' The loop index is an absolute field index, so it can be compared directly with lsnr and
        ' rsnr, which are absolute indices as well.
        For k = BS0koppueb.fptr To BS0koppueb.fptr + BS0koppueb.anzf - 1
            If Not (k = lsnr) And Not (k = rsnr) Then
                stdkoord = BS0koppfeld(k).koord.Clone
                ' A field snr below 1000 refers to a BS0zwbld entry, which supplies hptr and the
                ' type. An snr of 1000 or more is passed on as a plain line with hptr 0.
                If BS0koppfeld(k).snr < 1000 Then
                    hptr = BS0zwbld(BS0koppfeld(k).snr).ptr
                    blszk = BS0zwbld(BS0koppfeld(k).snr).typ.ToString
                Else
                    hptr = 0
                    blszk = "l"
                End If

                ' anzh starts at zero and hilfl starts initialised. Both are passed by reference
                ' and read after the loop as the collected point list and its count.
                MBRA_hilfteilausKoppfeld("A", BS0koppfeld(k).snr, stdkoord, hptr, blszk, akoord, anzh, hilfl)
                MBRA_hilfteilausKoppfeld("E", BS0koppfeld(k).snr, stdkoord, hptr, blszk, akoord, anzh, hilfl)
            End If
        Next k

        ' For direction "1" or "5" the points are ordered by y, for every other direction by x.
        ' Example: direction "3" with x values 120, 40 and 85 sorts to 40, 85, 120, so the line
        ' runs from x 40 to x 120.
        If ra <> "1" And ra <> "5" Then
            ' This pairwise exchange sort leaves the smallest key at index 1 and the largest at
            ' index anzh. Equal keys are not swapped.
            For k = 1 To anzh - 1
                For j = k + 1 To anzh
                    If hilfl(j).x < hilfl(k).x Then
                        erfz25.Swap(hilfl(k), hilfl(j))
                    End If
                Next j
            Next k
        Else
            For k = 1 To anzh - 1
                For j = k + 1 To anzh
                    If hilfl(j).y < hilfl(k).y Then
                        erfz25.Swap(hilfl(k), hilfl(j))
                    End If
                Next j
            Next k
        End If

        ' Only the two extreme points are kept, which cuts the shifted line at the outermost
        ' crossings with the group outline.
        koord.ax = hilfl(1).x
        koord.ay = hilfl(1).y
        snr(1) = hilfl(1).snr
        koord.ex = hilfl(anzh).x
        koord.ey = hilfl(anzh).y
        snr(2) = hilfl(anzh).snr

        Public50.csFehlerzeile = iAlteFehlerzeile

    End Sub

    ''' <summary>
    ''' Walks every closed ring of frame segments. When MBRA_korrekturaussenrechnen reports a
    ''' deduction for a segment, its outer edge is shifted by minus that value. Two new corners are
    ''' then intersected, one with the unshifted predecessor edge and one with the successor edge.
    ''' The corners are written into the segment and into the touching ends of both neighbours.
    ''' </summary>
    Public Sub MBRA_korrekturaussen(ByRef piDurchlauf As Short, ByRef BS0z As Types.Tzaehler, ByRef BS0bld() As Types.Tblendrahmen, ByRef BS0bldueb() As Types.Tbldueberblick, ByRef BS0prs() As Types.Tprs, ByRef BS0kz As Types.Tkpzaehler, ByRef BS0koppueb() As Types.Tkopplungueberblick, ByRef BS0koppteil() As Types.Tkopplungteil)
        '************************************************************************************
        '*                                                                                  *
        '* Beschreibung      Anpassung der Aussenkante an die effektive Kopplungsbreite     *
        '*                                                                                  *
        '* Parameterübergabe piDurchlauf      : Durchlauf                                   *
        '*                   BS0Z             : Zähler                                      *
        '*                   BS0BLD()         : Blendrahmenliste                            *
        '*                   BS0PRS()         : Profilsätze                                 *
        '*                                                                                  *
        '* Parameterrückgabe -                                                              *
        '*                                                                                  *
        '* Dateiaufrufe BS0...                                                              *
        '*                                                                                  *
        '* Programmaufrufe MBRA_KorrekturAussenRechnen                                      *
        '*                 erfz05.VerschiebungsSchnitt                                      *
        '*                                                                                  *
        '* Datum        24.3.1997 erstellt                                                  *
        '*              26.02.2014 Millimeterumstellung                                     *
        '************************************************************************************

        Dim i As Short
        Dim j As Short
        Dim akt As Short
        Dim pfAnf As Short
        Dim vorg As Short
        Dim schsnr(2) As Short
        Dim pfJkorrv As Single
        Dim bRechIntH As Boolean
        Dim wsx(3) As Single
        Dim wsy(3) As Single
        Dim neuekoord As Types.echtkoord
        Dim iAlteFehlerzeile As Integer

        iAlteFehlerzeile = Public50.csFehlerzeile
        Public50.csFehlerzeile = 6088042
        neuekoord = New Types.echtkoord

        'kein Korrektur vornehmen, wenn BS0z.bld==1 ist, da der Rahmen geschlossen ist
        If BS0z.bld = 1 Then
            Public50.csFehlerzeile = iAlteFehlerzeile
            Exit Sub
        End If

        ' Rechenintern werden im ersten Durchlauf Holz und Holz-Alu als Holzbauart betrachtet
        If piDurchlauf = 1 And (CSaftmerk.material.IsWoodOrWoodAluminum) Then
            bRechIntH = True
        Else
            bRechIntH = False
        End If

        ' Rings are numbered 1 to BS0z.bldueb. Each ring is entered at its start segment
        ' BS0bldueb(i).ptr.
        For i = 1 To BS0z.bldueb

            pfAnf = BS0bldueb(i).ptr
            akt = pfAnf

            ' The body runs at least once. pfAnf is reused as the successor pointer, and the walk
            ' ends when the wptr chain leads back to the ring's start segment.
            Do
                pfAnf = BS0bld(akt).wptr
                '------------------------------------------------------------------
                'erst die linke Kante anpassen, falls an einem WSS kopplung ansteht
                '  wg. der Scheibenaufteilung

                If MBRA_korrekturaussenrechnen(bRechIntH, _
                                      BS0bld(akt).kurs.ToString, _
                                      BS0bld(akt).snr, _
                                      BS0bld(akt).stdptr, _
                                      pfJkorrv, _
                                      BS0prs, _
                                      BS0kz.kpu, _
                                      BS0koppueb, _
                                      BS0koppteil) Then
                    'Nachbarnlinie aus Sicht des Nachbarn bestimmen
                    With BS0bld(akt)
                        ' zptr is the predecessor in the ring, the counterpart to wptr.
                        vorg = .zptr
                        ' The new start corner is the crossing of the predecessor's outer edge (no
                        ' shift) with the current edge shifted by -pfJkorrv. Only a return value
                        ' of 1 is accepted, and the corner is taken from wsx(1)/wsy(1).
                        If erfz05.Verschiebungsschnitt(" ", _
                                                       BS0bld(vorg).typ, _
                                                       BS0bld(vorg).kurs, _
                                                       BS0bld(vorg).aussen, _
                                                       BS0bld(vorg).ptr, _
                                                       0, _
                                                       BS0bld(akt).typ, _
                                                       BS0bld(akt).kurs, _
                                                       BS0bld(akt).aussen, _
                                                       BS0bld(akt).ptr, _
                                                       -pfJkorrv, _
                                                       0, _
                                                       wsx, _
                                                       wsy, _
                                                       j, _
                                                       schsnr) = 1 Then

                            neuekoord.ax = erfz22.ALLG_Runden(wsx(1), 3)
                            neuekoord.ay = erfz22.ALLG_Runden(wsy(1), 3)
                        Else
                            ' A failed intersection records an error and stops the whole walk.
                            ' Segments already corrected keep their new edges, and later ones stay
                            ' unchanged.
                            Erfz28.ALLG_FEHL_aufnehmen(2, 400, 0, "", 208, False)
                            Public50.csFehlerzeile = iAlteFehlerzeile
                            Exit Sub
                        End If

                        ' The new end corner is the crossing of the shifted current edge with the
                        ' successor's outer edge (no shift).
                        If erfz05.Verschiebungsschnitt(" ", _
                                                       BS0bld(akt).typ, _
                                                       BS0bld(akt).kurs, _
                                                       BS0bld(akt).aussen, _
                                                       BS0bld(akt).ptr, _
                                                       -pfJkorrv, _
                                                       BS0bld(pfAnf).typ, _
                                                       BS0bld(pfAnf).kurs, _
                                                       BS0bld(pfAnf).aussen, _
                                                       BS0bld(pfAnf).ptr, _
                                                       0, _
                                                       0, _
                                                       wsx, _
                                                       wsy, _
                                                       j, _
                                                       schsnr) = 1 Then

                            neuekoord.ex = erfz22.ALLG_Runden(wsx(1), 3)
                            neuekoord.ey = erfz22.ALLG_Runden(wsy(1), 3)
                        Else
                            Erfz28.ALLG_FEHL_aufnehmen(2, 400, 0, "", 208, False)
                            Public50.csFehlerzeile = iAlteFehlerzeile
                            Exit Sub
                        End If
                        ' The shared corners are copied into the predecessor's end and the
                        ' successor's start so the ring stays connected. When the successor is
                        ' processed next, its own start intersection already uses this moved edge.
                        .aussen = neuekoord.Clone
                        BS0bld(vorg).aussen.ex = .aussen.ax
                        BS0bld(vorg).aussen.ey = .aussen.ay
                        BS0bld(pfAnf).aussen.ax = .aussen.ex
                        BS0bld(pfAnf).aussen.ay = .aussen.ey
                    End With
                End If

                akt = pfAnf
            Loop While akt <> BS0bldueb(i).ptr
        Next i

        Public50.csFehlerzeile = iAlteFehlerzeile

    End Sub

    ''' <summary>
    ''' Decides whether the outer edge of frame part piSnr needs a deduction and returns it in
    ''' peAbzug. Only parts with snr above 1000 qualify, and only when their direction is among the
    ''' visible directions of the profile set. The value comes from the first two-part coupling
    ''' group of that profile set whose deduction is positive.
    ''' </summary>
    Public Function MBRA_korrekturaussenrechnen(ByRef pbHolz As Boolean, _
                                                ByVal psKurs As String, _
                                                ByRef piSnr As Short, _
                                                ByRef piStdPtr As Short, _
                                                ByRef peAbzug As Single, _
                                                ByRef BS0prs() As Types.Tprs, _
                                                ByRef BS0kzkpu As Short, _
                                                ByRef BS0koppueb() As Types.Tkopplungueberblick, _
                                                ByRef BS0koppteil() As Types.Tkopplungteil) As Boolean
        '************************************************************************************
        '*                                                                                  *
        '* Beschreibung      Bestimmung des Abzugs zur Anpassung der Aussenkante an        *
        '*                   die effektive Kopplungsbreite                                  *
        '*                                                                                  *
        '* Parameterübergabe psKurs   Kurs                                                  *
        '*                   piSnr     Identmerkmal Blendrahmen                             *
        '*                   piStdPtr  Identmerkmal Standardprofil                          *
        '*                   BS0prs    Profilsätze                                          *
        '*                   BS0kzkpu  Zähler der Anzahl der Kopplungsgruppen               *
        '*                   BS0koppueb() Kopplungsüberblicksdaten                          *
        '*                   BS0koppteil() Kopplungsteile (Rahmensegmente)                  *
        '*                                                                                  *
        '* Parameterrückgabe MBRA_KorrekturAussenRechnen                                    *
        '*                   Abzugswert in der Ebene des Blendrahmens                       *
        '*                   peAbzug     reeller Wert                                       *
        '*                                                                                  *
        '* Dateiaufrufe BS0...                                                              *
        '*                                                                                  *
        '* Programmaufrufe --                                                               *
        '*                                                                                  *
        '* Datum        25.03.1997                                                          *
        '************************************************************************************
        Dim d As Short
        Dim k As Short
        Dim StdProfF As String
        Dim iAlteFehlerzeile As Integer

        iAlteFehlerzeile = Public50.csFehlerzeile
        Public50.csFehlerzeile = 6088044

        'Init
        MBRA_korrekturaussenrechnen = False
        StdProfF = String.Empty

        ' d is the profile-set index. Example: piSnr 1012 gives d = 12, and an snr of exactly 1000
        ' does not pass this test.
        If piSnr > 1000 Then

            'zugehörigen Profilsatz bestimmen über Fensterprofilsatz
            d = piSnr - 1000
            StdProfF = "1234"
            ' Bit value 8 in the character code of kz switches the allowed directions from "1234"
            ' to "0567".
            If (Asc_C(BS0prs(d).kz) And 8) = 8 Then
                StdProfF = "0567"
            End If

            ' ist Sichtkante durch Kurs vorgegeben 1234 bzw 0567
            If InStr(StdProfF, psKurs) > 0 Then

                For k = 1 To BS0kzkpu
                    ' Only groups that belong to this profile set and consist of exactly two parts
                    ' are considered.
                    If BS0koppueb(k).pnr = d AndAlso BS0koppueb(k).anzt = 2 Then
                        ' In the wood branch, and in the non-wood case with bit 8 set, the
                        ' deduction is the sum of the two facing coupling sides. Example: ekoppr 4
                        ' on the first part and eKoppl 6 on the second give 10. The remaining case
                        ' reads eKpEkoppl through the table chain that starts at piStdPtr.
                        If Not pbHolz Then
                            ' Alu u.a.
                            If (Asc_C(BS0prs(d).kz) And 8) = 8 Then
                                ' Pfosten
                                peAbzug = BS0koppteil(BS0koppueb(k).tptr).ekoppr + BS0koppteil(BS0koppueb(k).tptr + 1).eKoppl
                            Else
                                ' Sprossen
                                peAbzug = SSKhpfakz(SSKhp(SSKhpv(piStdPtr).iPtrHP).iPtrFalzKz(2)).eKpEkoppl
                            End If
                        Else
                            ' Holz und Holz-Alu
                            peAbzug = BS0koppteil(BS0koppueb(k).tptr).ekoppr + BS0koppteil(BS0koppueb(k).tptr + 1).eKoppl
                        End If
                        ' A deduction of zero or less does not end the search, so a later group
                        ' with the same pnr can still supply a positive value.
                        If peAbzug > 0 Then
                            MBRA_korrekturaussenrechnen = True
                            Exit For
                        End If
                    End If
                Next k
            End If
        End If

        Public50.csFehlerzeile = iAlteFehlerzeile

    End Function


    ''' <summary>
    ''' Shifts the left and right edge field of each coupling group by a signed deduction and
    ''' recomputes both corners of that edge with its neighbour fields. Neighbours that are
    ''' intermediate frames use their BS0zwbld outer edge. Neighbours that are coupling fields of
    ''' another post get their own deduction from that post's group and from peAbzug. The edge field
    ''' indices and their cyclic neighbours are stored per group in piLsnr/piRsnr.
    ''' </summary>
    Public Sub MBRA_KorrekturKopplungsfeld(ByRef peAbzug() As Single, ByRef piLsnr(,) As Short, ByRef piRsnr(,) As Short, ByRef BS0zwbld() As Types.Tzwblendrahmen, ByRef BS0kz As Types.Tkpzaehler, ByRef BS0koppueb() As Types.Tkopplungueberblick, ByRef BS0koppteil() As Types.Tkopplungteil, ByRef BS0koppfeld() As Types.Tkopplungfeld, ByRef BS0koppkopie() As Types.Tkopplungkopie, ByRef BS0prs() As Types.Tprs)
        '************************************************************************************
        '*                                                                                  *
        '* Beschreibung      Korrektur des Kopplungsfeldes um den Abzug von den den         *
        '*                   links und rechts anliegenden Kopplungsteilen.                  *
        '*                   Hierdurch wird der Zwischenrahmen in Holzbauarten zum Teil     *
        '*                   nach innen geschoben.                                          *
        '*                   Die Koppfeldkoordinaten werden neu festgelegt und in der       *
        '*                   BS0koppfeld-Blendrahmen verarbeitet.                           *
        '*                                                                                  *
        '* Parameterübergabe peAbzug() : Koppteilbreiten-Abzug                              *
        '*                   piLsnr(,) : linksseitige Kopplungsteile                        *
        '*                   piRsnr(,) : rechtsseitige Kopplungsteile                       *
        '*                   BS0kz     : alle anzupassenden Zähler                          *
        '*                                   BS0kz.kpu : Anzahl Kopplungsguppen           *
        '*                   BS0Koppueb() : Kopplungsüberblick                              *
        '*                                  je Gruppe Anzahl & Index der Elemente           *
        '*                   BS0Koppteil() : Kopplungsteile                                 *
        '*                                  je Gruppe Anzahl  & Index & Breite & Kopplung   *
        '*                                  in BS0Koppfeld() gespeichert                    *
        '*                   BS0Koppfeld() : Kopplungsfeld                                  *
        '*                                   Koordinaten, Stdptr, Aussen- & Innenkanten     *
        '*                   BS0prs() : Profil-Satz - nur für Pfosten gebraucht             *
        '*                                                                                  *
        '* Parameterrückgabe BS0koppfeld() : korrigierte Aussenkante                        *
        '*                   piLsnr(,), piRsnr(,)                                           *
        '*                                                                                  *
        '* Dateiaufrufe BS0...   BS0KoppTeil()                                              *
        '*                       BS0zwbld()                                                 *
        '*                       BS0koppfeld()                                              *
        '*                                                                                  *
        '* Programmaufrufe erfz05.VerschiebungsSchnitt, MBRA_KorrekturKopplungsfeld_Bock    *
        '*                                                                                  *
        '* Datum        30.10.1997                                                          *
        '*              04.06.2014 - Sortierbereich gemäß Beschreibung geändert            *
        '************************************************************************************

        Dim Sei As Short
        Dim K As Short
        Dim aktuell As Short
        Dim KFeldPtr As Short
        Dim iSnr As Short
        Dim typ As Short
        Dim bKeinZwiRahmen As Boolean
        Dim steigungWerte As Single
        Dim wsx(3) As Single
        Dim wsy(3) As Single
        Dim kfsnr(2) As Short         ' KoppFeldSnr der aktuellen Kante
        Dim schsnr(2) As Short
        Dim berechseiten(2) As Types.BerechSeite
        Dim KoppFeldSicher() As Types.Tkopplungfeld
        Dim iKParentSnr As Short
        Dim iAlteFehlerzeile As Integer

        iAlteFehlerzeile = Public50.csFehlerzeile
        Public50.csFehlerzeile = 6088046

        Utility.Initialize(berechseiten)
        ' KoppFeldSicher is taken before any field is changed. It supplies the input lines for the
        ' edge and for coupling-field neighbours, while results are written into BS0koppfeld. A
        ' corner moved for the left side therefore does not feed the right side or later groups.
        KoppFeldSicher = AllgClassCopy(BS0koppfeld)


        'Für jedes angegebene Kopplungsfeld
        For aktuell = 1 To BS0kz.kpu

            ' Groups with fptr of zero have no fields and are skipped entirely, so their
            ' piLsnr/piRsnr rows are not written.
            If BS0koppueb(aktuell).fptr > 0 Then

                ' The flag stays True unless a neighbour on either side is a BS0zwbld entry with
                ' ptr above zero. It is one of the conditions for the offset handling after both
                ' sides.
                bKeinZwiRahmen = True
                'diese Routine wird zweimal durchgeführt, zuerst Konversion von der
                ' linken Kante zur nächsten Kopplungsgruppe
                ' dann von der rechten Kante zur nächsten Kopplungsgruppe
                'in der Schleife wird erst die linke Kante und dann die rechte Kante
                'abgearbeitet, Sei zeigt an, ob links oder rechts ist
                For Sei = 1 To 2


                    If Sei = 1 Then

                        'linke Kante Kopplungsfeld herausfinden
                        For K = 0 To (BS0koppueb(aktuell).anzf - 1)
                            ' K is the index relative to fptr. The left edge is the field whose
                            ' snr equals pnr + 1000, for example snr 1012 for pnr 12.
                            KFeldPtr = BS0koppueb(aktuell).fptr + K
                            'erstes(einziges) Feld mit Parent2Snr aufsuchen
                            'In den normalen Profilen ist die Parent1Snr identisch mit dem teilenden Pfosten
                            'jedoch in Rahmenholzprofilen könnte die Parent1Snr das teilende Verstärkungsprofil sein.
                            'Daher wird hier nach der Parent2Snr (= teilender, nicht verstärkender Pfosten) gesucht.
                            If BS0koppfeld(KFeldPtr).snr = BS0koppueb(aktuell).pnr + 1000 Then
                                kfsnr(1) = K
                                Exit For
                            End If
                        Next K

                        'Koordinaten des Kopplungsfeldes links holen
                        'Abzugswerte zur Aussenkante des Kopplungsfeldes bestimmen
                        'Kopplungsfeldabzug hinzurechnen
                        berechseiten(1).abzug = -(BS0koppteil(BS0koppueb(aktuell).tptr).ekoppr + BS0koppteil(BS0koppueb(aktuell).tptr + 1).eKoppl)
                        berechseiten(1).abzug = berechseiten(1).abzug + peAbzug(BS0koppueb(aktuell).pnr)


                    Else

                        'rechte Kante Kopplungsfeld herausfinden
                        For K = 0 To (BS0koppueb(aktuell).anzf - 1)
                            KFeldPtr = BS0koppueb(aktuell).fptr + K
                            'Originalfeld zum Kopplungsfeld bestimmen
                            If BS0koppfeld(KFeldPtr).snr = MBRA_kopplungskopie(BS0koppueb(aktuell).pnr, BS0kz.kpk, BS0koppkopie) Then
                                kfsnr(1) = K
                                Exit For
                            End If
                        Next K


                        'Koordinaten des Kopplungsfeldes rechts holen
                        'Abzugswerte zur Aussenkante des Kopplungsfeldes bestimmen
                        'minus dem Originalfeldabzug
                        berechseiten(1).abzug = -(BS0koppteil(BS0koppueb(aktuell).tptr + BS0koppueb(aktuell).anzt - 1).eKoppl + _
                                                BS0koppteil(BS0koppueb(aktuell).tptr + BS0koppueb(aktuell).anzt - 2).ekoppr)
                        berechseiten(1).abzug = berechseiten(1).abzug - peAbzug(BS0koppueb(aktuell).pnr)

                    End If

                    ' The neighbour indices wrap around the group's anzf fields. Example with anzf
                    ' 4: edge 3 gives (2, 3, 0), and edge 0 gives (3, 0, 1).
                    kfsnr(2) = kfsnr(1) + 1
                    If kfsnr(1) = BS0koppueb(aktuell).anzf - 1 Then
                        kfsnr(2) = 0
                    End If

                    kfsnr(0) = kfsnr(1) - 1
                    If kfsnr(1) = 0 Then
                        kfsnr(0) = BS0koppueb(aktuell).anzf - 1
                    End If

                    ' Absolute field indices are stored with column 1 as the edge and columns 0
                    ' and 2 as the neighbours before and after it.
                    If Sei = 1 Then
                        ' linke Seite
                        For K = 0 To 2
                            piLsnr(aktuell, K) = BS0koppueb(aktuell).fptr + kfsnr(K)
                        Next K
                    Else
                        ' rechte Seite
                        For K = 0 To 2
                            piRsnr(aktuell, K) = BS0koppueb(aktuell).fptr + kfsnr(K)
                        Next K
                    End If

                    'Zwischenrahmen vor anpassen
                    berechseiten(1).typ = "l"c   'wird immer als Linie betrachtet
                    ' The edge line comes from the unchanged copy, so a second pass over the same
                    ' group starts from the original position.
                    berechseiten(1).koord = KoppFeldSicher(BS0koppueb(aktuell).fptr + kfsnr(1)).koord.Clone
                    berechseiten(1).kurs = erfz22.Richtung(berechseiten(1).koord.ax, berechseiten(1).koord.ay, berechseiten(1).koord.ex, berechseiten(1).koord.ey, 0)
                    berechseiten(1).ptr = 0

                    'Nachbarfelder davor und danach
                    For K = 0 To 2 Step 2
                        berechseiten(K).abzug = 0
                        ' An snr below 1000 means the neighbour is an intermediate frame or
                        ' position. Its own edge, type and ptr are used and its abzug stays zero.
                        If BS0koppfeld(BS0koppueb(aktuell).fptr + kfsnr(K)).snr < 1000 Then
                            'Zwischenrahmen oder Zwischenposition nutzen
                            iSnr = BS0koppfeld(BS0koppueb(aktuell).fptr + kfsnr(K)).snr
                            berechseiten(K).typ = BS0zwbld(iSnr).typ
                            berechseiten(K).koord = BS0zwbld(iSnr).aussen.Clone
                            berechseiten(K).kurs = erfz22.Richtung(berechseiten(K).koord.ax, berechseiten(K).koord.ay, berechseiten(K).koord.ex, berechseiten(K).koord.ey, 0)
                            berechseiten(K).ptr = BS0zwbld(iSnr).ptr
                            'wenn #StdProPtr <>0 dann liegt ein Zwischenrahmen vor
                            If berechseiten(K).ptr > 0 Then
                                bKeinZwiRahmen = False
                            End If
                        Else
                            'Kopplungsfeld nutzen, dies entspricht den Parametern eines Punktes
                            berechseiten(K).typ = "l"c   'wird als Linie betrachtet
                            berechseiten(K).koord = KoppFeldSicher(BS0koppueb(aktuell).fptr + kfsnr(K)).koord.Clone
                            berechseiten(K).kurs = erfz22.Richtung(berechseiten(K).koord.ax, berechseiten(K).koord.ay, berechseiten(K).koord.ex, berechseiten(K).koord.ey, 0)
                            berechseiten(K).ptr = 0                                         '#STDptr

                            '23.06.07, die Aufweitung ist nur bei Festsprossenhalteleistensystemen
                            '          interessant. Dort sind die "Teiler-Profile" genau definiert,
                            '          deshalb werden hier auch keine verschiedenen Sprossen angesetzt
                            '          siehe Vorsichtskommentar im Versionslog vom 23.06.2007

                            ' Da Aussenbreiten = Innenbreiten, wird hier vereinfacht und keine 2. Ebene der
                            ' Kopplungsteilung ausgegeben.
                            iKParentSnr = BS0koppfeld(BS0koppueb(aktuell).fptr + kfsnr(K)).snr - 1000
                            iKParentSnr = MBPF_pfostenausKopie(iKParentSnr, BS0kz.kpk, BS0koppkopie)
                            For KFeldPtr = 1 To BS0kz.kpu
                                If BS0koppueb(KFeldPtr).pnr = iKParentSnr Then
                                    'nur im Parallelen zur Fensterebene wird der Korrekturabzug berücksichtigt
                                    If Not ((Asc_C(BS0prs(iKParentSnr).kz) And 24) <> 0 OrElse BS0koppueb(KFeldPtr).anzt > 2 OrElse InStr("1234", berechseiten(K).kurs) <= 0) Then
                                        berechseiten(K).abzug = -BS0koppteil(BS0koppueb(KFeldPtr).tptr + BS0koppueb(KFeldPtr).anzt - 1).eKoppl - BS0koppteil(BS0koppueb(KFeldPtr).tptr).ekoppr
                                    End If
                                    Exit For
                                End If
                            Next KFeldPtr
                            ' A non-zero peAbzug for the parent post is added on top. Directions
                            ' "1" to "3" add it and "5" to "7" subtract it, and the GoTo then ends
                            ' this neighbour's iteration without reaching the slope test.
                            If peAbzug(iKParentSnr) <> 0 Then

                                'die Entscheidung, ob der Korrekturabzug beim Abtrag der Kopplungsbreite aufgebracht
                                'wird, erfolgt nur in den Parallel-Blickrichtungen
                                Select Case berechseiten(K).kurs
                                    Case "1"c, "2"c, "3"c
                                        berechseiten(K).abzug = berechseiten(K).abzug + peAbzug(iKParentSnr)
                                        GoTo verarbfehlerNEUER_KORREKTUR
                                    Case "5"c, "6"c, "7"c
                                        berechseiten(K).abzug = berechseiten(K).abzug - peAbzug(iKParentSnr)
                                        GoTo verarbfehlerNEUER_KORREKTUR
                                End Select

                                'sonst entscheidet die Steigung über das Vorzeichen des Abzugs
                                steigungWerte = Math.Abs(((berechseiten(K).koord.ey - berechseiten(K).koord.ay) / (berechseiten(K).koord.ex - berechseiten(K).koord.ax)))
                                Select Case berechseiten(K).kurs
                                    Case "0"   'horizontal
                                        If steigungWerte < 1 Then
                                            berechseiten(K).abzug = berechseiten(K).abzug - peAbzug(iKParentSnr)
                                        Else
                                            berechseiten(K).abzug = berechseiten(K).abzug + peAbzug(iKParentSnr)
                                        End If
                                    Case Else  'winkelig
                                        If steigungWerte < 1 Then
                                            berechseiten(K).abzug = berechseiten(K).abzug + peAbzug(iKParentSnr)
                                        Else
                                            berechseiten(K).abzug = berechseiten(K).abzug - peAbzug(iKParentSnr)
                                        End If
                                End Select

                            End If
                        End If
' This label is reached both by the GoTo above and by normal flow, and it ends the current
' neighbour iteration.
verarbfehlerNEUER_KORREKTUR:
                    Next K

                    'Linie bestimmen
                    For K = 1 To 2

                        'Schnittpunkt der benachbarten Kanten bestimmen
                        If erfz05.Verschiebungsschnitt(" ", _
                                                       berechseiten(K - 1).typ, _
                                                       berechseiten(K - 1).kurs, _
                                                       berechseiten(K - 1).koord, _
                                                       berechseiten(K - 1).ptr, _
                                                       berechseiten(K - 1).abzug, _
                                                       berechseiten(K).typ, _
                                                       berechseiten(K).kurs, _
                                                       berechseiten(K).koord, _
                                                       berechseiten(K).ptr, _
                                                       berechseiten(K).abzug, _
                                                       0, _
                                                       wsx, _
                                                       wsy, _
                                                       typ, _
                                                       schsnr) = 1 Then

                            ' The start of the following field is copied from the rounded end just
                            ' written, so both fields share exactly the same corner.
                            BS0koppfeld(BS0koppueb(aktuell).fptr + kfsnr(K - 1)).koord.ex = erfz22.ALLG_Runden(wsx(1), 3)
                            BS0koppfeld(BS0koppueb(aktuell).fptr + kfsnr(K - 1)).koord.ey = erfz22.ALLG_Runden(wsy(1), 3)
                            BS0koppfeld(BS0koppueb(aktuell).fptr + kfsnr(K)).koord.ax = BS0koppfeld(BS0koppueb(aktuell).fptr + kfsnr(K - 1)).koord.ex
                            BS0koppfeld(BS0koppueb(aktuell).fptr + kfsnr(K)).koord.ay = BS0koppfeld(BS0koppueb(aktuell).fptr + kfsnr(K - 1)).koord.ey
                        Else
                            ' A failed intersection records an error and leaves the routine.
                            ' Earlier groups keep their corrections, later groups stay unchanged,
                            ' and this group's piLsnr/piRsnr row may already be written.
                            Erfz28.ALLG_FEHL_aufnehmen(2, 400, 0, "", 1000, False)
                            Public50.csFehlerzeile = iAlteFehlerzeile
                            Exit Sub
                        End If
                    Next K
                Next Sei

                'eine Bockversetzung liegt vor, wenn alle 4 Glieder von einem Typ sind und
                'als Zwischen-Position ausgeführt sind,
                'als Bockseite gilt entweder Kopfteil oder Fussteil
                If BS0koppueb(aktuell).anzf = 4 And bKeinZwiRahmen And erfz27.ALLG_PruefeBockVersetzt(BS0koppueb(aktuell).pnr) Then
                    ' kz And 24 passes 0, 8, 16 or 24 as piBockseite, and the called routine tests
                    ' only for 8.
                    MBRA_KorrekturKopplungsfeld_Bock(Asc_C(BS0prs(BS0koppueb(aktuell).pnr).kz) And 24, _
                                                 aktuell, _
                                                 BS0koppueb, _
                                                 BS0koppfeld, _
                                                 BS0kz.kpk, _
                                                 BS0koppkopie, _
                                                 BS0zwbld)
                End If

            End If
        Next aktuell

        Public50.csFehlerzeile = iAlteFehlerzeile

    End Sub


    ''' <summary>
    ''' Handles a four-field group with an offset arrangement. Field i carries the post's copy snr
    ''' and field j the snr from MBRA_kopplungskopie. The field between them is laid onto the outer
    ''' edge of a BS0zwbld entry that is reached from that field's snr by two successive neighbour
    ''' steps, and its ends are set to the crossings of that edge with fields i and j.
    ''' </summary>
    Public Sub MBRA_KorrekturKopplungsfeld_Bock(ByVal piBockseite As Integer, _
                                                ByRef piIdx As Short, _
                                                ByRef BS0koppueb() As Types.Tkopplungueberblick, _
                                                ByRef BS0koppfeld() As Types.Tkopplungfeld, _
                                                ByRef BS0kzkpk As Short, _
                                                ByRef BS0koppkopie() As Types.Tkopplungkopie, _
                                                ByRef BS0zwbld() As Types.Tzwblendrahmen)
        '************************************************************************************
        '*                                                                                  *
        '* Beschreibung      Korrektur der Koordinaten von zwei aufeinanderfolgenden        *
        '*                   Koppfeldern bei Kopplungsgruppen, die versetzt angeordnet sind.*
        '*                   Hierzu werden die Koordinaten des Gegenrahmens herangezogen    *
        '*                                                                                  *
        '* Parameterübergabe piBockseite : Kennung aus dem Profilsatz, 8 = Kopfteil,       *
        '*                                 sonst Fussteil                                   *
        '*                   piIdx        : betrachtete Kopplungsgruppe                     *
        '*                   BS0koppueb() : Überblicksinformationen zum Kopplungsfeld       *
        '*                            .fptr,.anzf,.pnr                                      *
        '*                   BS0koppfeld():Koordinaten + Kopplungsfeldtyp                   *
        '*                            .designat,.snr,.koord,.ptr,.aussen,.innen             *
        '*                   BS0kzkpk     : Anzahl der Originalkopplungsrahmen              *
        '*                   BS0koppkopie() : Liste der Kopplungsrahmen                     *
        '*                   BS0zwbld()   : Merkmale der Schablonen-Vorrahmen               *
        '*                       .ptr.snr.kurs.aussen/.typ.kanz.aanfz.eanfz/.pmerker        *
        '*                                                                                  *
        '* Parameterrückgabe BS0koppfeld():Koordinaten und Snr der Koppfelder               *
        '*                                                                                  *
        '* Dateiaufrufe BS0...                                                              *
        '*                                                                                  *
        '* Programmaufrufe MBRA_Kopplungsfeld_Bock_Index, MBRA_kopplungskopie               *
        '*                 Nachfolgerzwbld, Vorgaengerzwbld                                 *
        '*                 erfz13.Schnittlinielinie                                          *
        '*                                                                                  *
        '* Datum        31.3.99                                                             *
        '************************************************************************************

        Dim lIdx As Short
        Dim GIdx As Short

        Dim i As Short
        Dim j As Short
        Dim KFjnr(2) As Single
        Dim uvf(2) As Single
        Dim KF0P As Types.echtkoord
        Dim iKParentSnr As Short
        Dim KOrigSnr As Short
        Dim iZwSnr As Short
        Dim iAlteFehlerzeile As Integer

        iAlteFehlerzeile = Public50.csFehlerzeile
        Public50.csFehlerzeile = 6088048

        KF0P = New Types.echtkoord

        'Pfosten-Kopierten-Snr bestimmen
        lIdx = BS0koppueb(piIdx).pnr + 1000
        'Originalsnr bestimmen
        'Vorsicht, BS0Koppueb() bezieht sich auf die Original-Snr, während
        'BS0koppfeld() immer die kopierte Snr trägt, deshalb Umrechnung
        GIdx = MBRA_kopplungskopie(BS0koppueb(piIdx).pnr, BS0kzkpk, BS0koppkopie)
        i = MBRA_Kopplungsfeld_Bock_Index(lIdx, piIdx, BS0koppueb, BS0koppfeld)
        j = MBRA_Kopplungsfeld_Bock_Index(GIdx, piIdx, BS0koppueb, BS0koppfeld)

        'stimmt das Feld i mit dem letzten Kopplungsfeld der Gruppe überein,
        ' dann ist das erste Kopplungsfeld das Zwischenfeld,
        ' sonst das Feld nach i
        If i = BS0koppueb(piIdx).fptr + BS0koppueb(piIdx).anzf - 1 Then
            ' i is compared with the group's last field index. When they are equal, the group's
            ' first field is the middle field; otherwise it is the field right after i.
            iKParentSnr = BS0koppueb(piIdx).fptr
        Else
            ' Example with fptr 20 and anzf 4: for i = 23 the middle field is 20, and for i = 21
            ' it is 22.
            iKParentSnr = i + 1
        End If

        ' The middle field's current snr is the starting point for the walk through BS0zwbld.
        KOrigSnr = BS0koppfeld(iKParentSnr).snr

        'Kopfteil: zweiter Nachfolger, sonst zweiter Vorgänger als Schnittliniengrundlage
        If piBockseite = 8 Then
            iZwSnr = Nachfolgerzwbld(KOrigSnr, 2, BS0zwbld)
            iZwSnr = Nachfolgerzwbld(iZwSnr, 2, BS0zwbld)
        Else
            iZwSnr = Vorgaengerzwbld(KOrigSnr, 2, BS0zwbld)
            iZwSnr = Vorgaengerzwbld(iZwSnr, 2, BS0zwbld)
        End If

        'Schnitt des Feldes i mit dem Zwischenrahmen
        KF0P = BS0koppfeld(i).koord.Clone
        erfz13.Schnittlinielinie(BS0zwbld(iZwSnr).aussen.ax, _
                          BS0zwbld(iZwSnr).aussen.ay, _
                          BS0zwbld(iZwSnr).aussen.ex, _
                          BS0zwbld(iZwSnr).aussen.ey, _
                          KF0P.ax, _
                          KF0P.ay, _
                          KF0P.ex, _
                          KF0P.ey, _
                          KFjnr(1), _
                          uvf(1), _
                          False)

        'Schnitt des Feldes j mit dem Zwischenrahmen
        KF0P = BS0koppfeld(j).koord.Clone
        erfz13.Schnittlinielinie(BS0zwbld(iZwSnr).aussen.ax, _
                          BS0zwbld(iZwSnr).aussen.ay, _
                          BS0zwbld(iZwSnr).aussen.ex, _
                          BS0zwbld(iZwSnr).aussen.ey, _
                          KF0P.ax, _
                          KF0P.ay, _
                          KF0P.ex, _
                          KF0P.ey, _
                          KFjnr(2), _
                          uvf(2), _
                          False)

        'Koordinaten neu bestimmen
        BS0koppfeld(i).koord.ex = KFjnr(1)
        BS0koppfeld(i).koord.ey = uvf(1)
        BS0koppfeld(iKParentSnr).koord.ax = KFjnr(1)
        BS0koppfeld(iKParentSnr).koord.ay = uvf(1)
        BS0koppfeld(iKParentSnr).koord.ex = KFjnr(2)
        BS0koppfeld(iKParentSnr).koord.ey = uvf(2)

        'Snr anpassen
        BS0koppfeld(iKParentSnr).snr = iZwSnr

        BS0koppfeld(j).koord.ax = KFjnr(2)
        BS0koppfeld(j).koord.ay = uvf(2)

        Public50.csFehlerzeile = iAlteFehlerzeile

    End Sub

    ''' <summary>
    ''' Searches the copy list entries 1 to kpk for the first entry whose knr equals snr and returns
    ''' 1000 + pnr. Example: an entry with knr 57 and pnr 12 gives 1012 for snr 57. Without a match
    ''' the function result is never assigned, so it returns 0, the default value of Short.
    ''' </summary>
    Public Function MBRA_OriginalzurKopie(ByRef snr As Short, _
                                          ByRef BS0kz As Types.Tkpzaehler, _
                                          ByRef BS0koppkopie() As Types.Tkopplungkopie) As Short
        '************************************************************************************
        '*                                                                                  *
        '* Beschreibung      Bestimmung der Original-Snr zur Kopie-Snr in der Blendrahmen-  *
        '*                   liste.                                                         *
        '*                                                                                  *
        '* Parameterübergabe snr               : Kopie-Snr                                  *
        '*                   BS0kz.kpk         : Anz. der Kopplungsglieder                  *
        '*                   BS0koppkopie()    : Anzfeld                                    *
        '*                                    .().knr       : Kopie-Snr                     *
        '*                                    .Pnr          : Pnr                           *
        '*                                                                                  *
        '* Parameterrückgabe MBRA_OriginalzurKopie  : Original-Snr                          *
        '*                                                                                  *
        '* Dateiaufrufe BS0KoppKopie                                                        *
        '*                                                                                  *
        '* Programmaufrufe -                                                                *
        '*                                                                                  *
        '* Datum        4.5.99                                                              *
        '************************************************************************************

        Dim i As Short
        Dim iAlteFehlerzeile As Integer

        iAlteFehlerzeile = Public50.csFehlerzeile
        Public50.csFehlerzeile = 6088050

        'Originalkopie-Snr (K) aufsuchen
        For i = 1 To BS0kz.kpk
            If BS0koppkopie(i).knr = snr Then
                MBRA_OriginalzurKopie = 1000 + BS0koppkopie(i).pnr
                Exit For
            End If
        Next i

        Public50.csFehlerzeile = iAlteFehlerzeile

    End Function

End Module
