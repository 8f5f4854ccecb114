' Computes surface measures for profile pieces that are bounded by adjacent fields.
' UfWertProfil_SchnitteKreis fetches and orients the cut segments of the neighbouring fields,
' using UfWertProfil_BestimmeSchnitte_SchnittOk to find them. UfWertProfil_Qm_Teil or
' UfWertProfil_Qm_Kreis then clips a side outline with those segments, and
' UfWertProfil_Qm_ErmittleFlaeche turns an outline into an area divided by 1,000,000. Outlines are
' 1-based UmrissSeite arrays in which each side stores only its end point and reaches its start
' point through yVorg, so both outline builders pass the new outline to UMRI_ALLG_VorgKurs.
' UfWertProfil_StulpGegenseite and UfWertProfil_2PktBock look up field numbers in the shared
' module tables. Each routine that sets csFehlerzeile to its own code restores the caller's saved
' value before returning.
Imports System.Math

Partial Public Module erfz27
    '27.11.2000 Abgebaute Seiten als Umriss zusammenfassen
    'REFERENCE: UfWert Qm prüfen
    'OUTPUT: piAnz, Umriss

    Public Sub UfWertProfil_Qm_Teil(piLage As Short, ByRef pbSchnittAE() As Boolean, ByRef ptSchnittAE() As Types.echtkoord, ByRef piAnz As Short, ByRef ptUmriss() As Types.UmrissSeite, ByRef piAnzGes As Short, ByRef ptUmrissGes() As Types.UmrissSeite)

        Dim lngTmp As Integer
        lngTmp = csFehlerzeile
        csFehlerzeile = 6217138

        Dim i, j, iZei, iSnrKreis As Short
        Dim aSchnitte(1) As Boolean
        Dim aSchnitteAE(1) As Boolean
        Dim sxs(2) As Single
        Dim sys(2) As Single
        Dim sxSchnitt(1) As Single
        Dim sySchnitt(1) As Single
        Dim sxSchnittAE(1) As Single
        Dim sySchnittAE(1) As Single

        ' iSnrKreis is the second side, found by UMRI_ALLG_IndexRechteSeite, that a cut segment
        ' must also cross. Together with side 1 it decides where the outline is split in the
        ' partial cases below.
        iSnrKreis = erfb00g.UMRI_ALLG_IndexRechteSeite(piAnzGes, ptUmrissGes, 1)
        ' Handles the two cut segments. aSchnitte(i) stays False when pbSchnittAE(i) is False or
        ' when either of the two crossings below is not found.
        For i = 0 To 1

            'Teil anliegende Fenster
            If pbSchnittAE(i) Then
                aSchnitteAE(0) = False
                If ptUmrissGes(1).sTyp <> "l" Then
                    ' iZei holds the number of circle crossings, and only 1 or 2 is used. Each
                    ' candidate is kept only if PunktinBogenNeu places it on the arc between the
                    ' predecessor's end point and side 1's end point. The first candidate that
                    ' passes wins.
                    iZei = erfz13.Schnittkreislinie(ptSchnittAE(i).ax, ptSchnittAE(i).ay, ptSchnittAE(i).ex, ptSchnittAE(i).ey, ptUmrissGes(1).eMpx, ptUmrissGes(1).eMpy, ptUmrissGes(1).eRad, sxs(1), sys(1), sxs(2), sys(2), 1, 0, 0, 0, 0, False, 0.01F)
                    If iZei = 1 OrElse iZei = 2 Then
                        For j = 1 To 2
                            If erfz22.PunktinBogenNeu("O", ptUmrissGes(1).sTyp, ptUmrissGes(1).eMpx, ptUmrissGes(1).eMpy, ptUmrissGes(ptUmrissGes(1).yVorg).ePx, ptUmrissGes(ptUmrissGes(1).yVorg).ePy, ptUmrissGes(1).ePx, ptUmrissGes(1).ePy, sxs(j), sys(j)) Then
                                aSchnitteAE(0) = True
                                sxSchnittAE(i) = sxs(j)
                                sySchnittAE(i) = sys(j)
                                Exit For
                            End If
                        Next
                    End If
                Else
                    ' For a straight side, the line intersection is accepted only if
                    ' PunktinStrecke places it between the predecessor's end point and side 1's
                    ' end point.
                    erfz13.Schnittlinielinie(ptSchnittAE(i).ax, ptSchnittAE(i).ay, ptSchnittAE(i).ex, ptSchnittAE(i).ey, ptUmrissGes(ptUmrissGes(1).yVorg).ePx, ptUmrissGes(ptUmrissGes(1).yVorg).ePy, ptUmrissGes(1).ePx, ptUmrissGes(1).ePy, sxs(1), sys(1), False)
                    If erfz01.PunktinStrecke(ptUmrissGes(ptUmrissGes(1).yVorg).ePx, ptUmrissGes(ptUmrissGes(1).yVorg).ePy, ptUmrissGes(1).ePx, ptUmrissGes(1).ePy, sxs(1), sys(1), False, 0, False) Then
                        aSchnitteAE(0) = True
                        sxSchnittAE(i) = sxs(1)
                        sySchnittAE(i) = sys(1)
                    End If
                End If
                ' Repeats the same test against side iSnrKreis. The hit goes into
                ' sxSchnitt/sySchnitt instead of the AE arrays.
                aSchnitteAE(1) = False
                If ptUmrissGes(iSnrKreis).sTyp <> "l" Then
                    iZei = erfz13.Schnittkreislinie(ptSchnittAE(i).ax, ptSchnittAE(i).ay, ptSchnittAE(i).ex, ptSchnittAE(i).ey, ptUmrissGes(iSnrKreis).eMpx, ptUmrissGes(iSnrKreis).eMpy, ptUmrissGes(iSnrKreis).eRad, sxs(1), sys(1), sxs(2), sys(2), 1, 0, 0, 0, 0, False, 0.01F)
                    If iZei = 1 OrElse iZei = 2 Then
                        For j = 1 To 2
                            If erfz22.PunktinBogenNeu("O", ptUmrissGes(iSnrKreis).sTyp, ptUmrissGes(iSnrKreis).eMpx, ptUmrissGes(iSnrKreis).eMpy, ptUmrissGes(ptUmrissGes(iSnrKreis).yVorg).ePx, ptUmrissGes(ptUmrissGes(iSnrKreis).yVorg).ePy, ptUmrissGes(iSnrKreis).ePx, ptUmrissGes(iSnrKreis).ePy, sxs(j), sys(j)) Then
                                aSchnitteAE(1) = True
                                sxSchnitt(i) = sxs(j)
                                sySchnitt(i) = sys(j)
                                Exit For
                            End If
                        Next
                    End If
                Else
                    erfz13.Schnittlinielinie(ptSchnittAE(i).ax, ptSchnittAE(i).ay, ptSchnittAE(i).ex, ptSchnittAE(i).ey, ptUmrissGes(ptUmrissGes(iSnrKreis).yVorg).ePx, ptUmrissGes(ptUmrissGes(iSnrKreis).yVorg).ePy, ptUmrissGes(iSnrKreis).ePx, ptUmrissGes(iSnrKreis).ePy, sxs(1), sys(1), False)
                    If erfz01.PunktinStrecke(ptUmrissGes(ptUmrissGes(iSnrKreis).yVorg).ePx, ptUmrissGes(ptUmrissGes(iSnrKreis).yVorg).ePy, ptUmrissGes(iSnrKreis).ePx, ptUmrissGes(iSnrKreis).ePy, sxs(1), sys(1), False, 0, False) Then
                        aSchnitteAE(1) = True
                        sxSchnitt(i) = sxs(1)
                        sySchnitt(i) = sys(1)
                    End If
                End If
                ' A segment counts as a full cut only when it crosses both side 1 and side
                ' iSnrKreis.
                If aSchnitteAE(0) AndAlso aSchnitteAE(1) Then
                    aSchnitte(i) = True
                End If
            End If

        Next

        ' piLage picks which cut starts the outline: cut 0 in case 1 and cut 1 in case 2. For any
        ' other value, ptUmriss and piAnz are left as the caller passed them.
        Select Case piLage
            Case 1
                If aSchnitte(0) AndAlso aSchnitte(1) Then
                    ' With both cuts, the piece is a quadrilateral. Side 1 is shortened to the
                    ' first cut, a line runs to side iSnrKreis, that side is shortened to the
                    ' second cut, and a closing line returns.
                    piAnz = 4
                    ReDim ptUmriss(4)
                    Utility.Initialize(ptUmriss)
                    ptUmriss(1) = ptUmrissGes(1).Clone
                    ptUmriss(1).ePx = sxSchnittAE(0)
                    ptUmriss(1).ePy = sySchnittAE(0)
                    ' Sides 2 and 4 get only an end point and type "l". Their start points come
                    ' from the previous side, and all other fields keep what Utility.Initialize
                    ' set.
                    ptUmriss(2).ePx = sxSchnitt(0)
                    ptUmriss(2).ePy = sySchnitt(0)
                    ptUmriss(2).sTyp = "l"
                    ptUmriss(3) = ptUmrissGes(iSnrKreis).Clone
                    ptUmriss(3).ePx = sxSchnitt(1)
                    ptUmriss(3).ePy = sySchnitt(1)
                    ptUmriss(4).ePx = sxSchnittAE(1)
                    ptUmriss(4).ePy = sySchnittAE(1)
                    ptUmriss(4).sTyp = "l"
                ElseIf aSchnitte(0) Then
                    ' Keeps shortened side 1, the cut line, and sides iSnrKreis through piAnzGes
                    ' unchanged. For example, piAnzGes 6 and iSnrKreis 4 give 5 sides, with sides
                    ' 4, 5 and 6 copied into slots 3, 4 and 5.
                    piAnz = piAnzGes - iSnrKreis + 3
                    ReDim ptUmriss(piAnz)
                    Utility.Initialize(ptUmriss)
                    ptUmriss(1) = ptUmrissGes(1).Clone
                    ptUmriss(1).ePx = sxSchnittAE(0)
                    ptUmriss(1).ePy = sySchnittAE(0)
                    ptUmriss(2).ePx = sxSchnitt(0)
                    ptUmriss(2).ePy = sySchnitt(0)
                    ptUmriss(2).sTyp = "l"
                    j = 2
                    For i = iSnrKreis To piAnzGes
                        j = j + 1
                        ptUmriss(j) = ptUmrissGes(i).Clone
                    Next
                ElseIf aSchnitte(1) Then
                    ' Keeps sides 1 through iSnrKreis and adds one closing line. For example,
                    ' iSnrKreis 4 gives 5 sides, and side 4's end is moved to the cut.
                    piAnz = iSnrKreis + 1
                    ReDim ptUmriss(piAnz)
                    Utility.Initialize(ptUmriss)
                    For i = 1 To iSnrKreis
                        ptUmriss(i) = ptUmrissGes(i).Clone
                    Next
                    ' Overwrites the end point of the last copied side, so that side now stops at
                    ' the crossing on side iSnrKreis.
                    ptUmriss(iSnrKreis).ePx = sxSchnitt(1)
                    ptUmriss(iSnrKreis).ePy = sySchnitt(1)
                    ptUmriss(piAnz).ePx = sxSchnittAE(1)
                    ptUmriss(piAnz).ePy = sySchnittAE(1)
                    ptUmriss(piAnz).sTyp = "l"
                Else
                    ' Without a cut, the whole outline is copied unchanged.
                    piAnz = piAnzGes
                    ptUmriss = AllgClassCopy(ptUmrissGes)
                End If
            ' Mirrors case 1 with the roles of cut 0 and cut 1 swapped, so the same shapes come
            ' out in the opposite order.
            Case 2
                If aSchnitte(0) AndAlso aSchnitte(1) Then
                    piAnz = 4
                    ReDim ptUmriss(4)
                    Utility.Initialize(ptUmriss)
                    ptUmriss(1) = ptUmrissGes(1).Clone
                    ptUmriss(1).ePx = sxSchnittAE(1)
                    ptUmriss(1).ePy = sySchnittAE(1)
                    ptUmriss(2).ePx = sxSchnitt(1)
                    ptUmriss(2).ePy = sySchnitt(1)
                    ptUmriss(2).sTyp = "l"
                    ptUmriss(3) = ptUmrissGes(iSnrKreis).Clone
                    ptUmriss(3).ePx = sxSchnitt(0)
                    ptUmriss(3).ePy = sySchnitt(0)
                    ptUmriss(4).ePx = sxSchnittAE(0)
                    ptUmriss(4).ePy = sySchnittAE(0)
                    ptUmriss(4).sTyp = "l"
                ElseIf aSchnitte(0) Then
                    piAnz = iSnrKreis + 1
                    ReDim ptUmriss(piAnz)
                    Utility.Initialize(ptUmriss)
                    For i = 1 To iSnrKreis
                        ptUmriss(i) = ptUmrissGes(i).Clone
                    Next
                    ptUmriss(iSnrKreis).ePx = sxSchnitt(0)
                    ptUmriss(iSnrKreis).ePy = sySchnitt(0)
                    ptUmriss(piAnz).ePx = sxSchnittAE(0)
                    ptUmriss(piAnz).ePy = sySchnittAE(0)
                    ptUmriss(piAnz).sTyp = "l"
                ElseIf aSchnitte(1) Then
                    piAnz = piAnzGes - iSnrKreis + 3
                    ReDim ptUmriss(piAnz)
                    Utility.Initialize(ptUmriss)
                    ptUmriss(1) = ptUmrissGes(1).Clone
                    ptUmriss(1).ePx = sxSchnittAE(1)
                    ptUmriss(1).ePy = sySchnittAE(1)
                    ptUmriss(2).ePx = sxSchnitt(1)
                    ptUmriss(2).ePy = sySchnitt(1)
                    ptUmriss(2).sTyp = "l"
                    j = 2
                    For i = iSnrKreis To piAnzGes
                        j = j + 1
                        ptUmriss(j) = ptUmrissGes(i).Clone
                    Next
                Else
                    piAnz = piAnzGes
                    ptUmriss = AllgClassCopy(ptUmrissGes)
                End If
        End Select

        ' Runs once on whichever outline the chosen branch produced, including the plain copy.
        UMRI_ALLG_VorgKurs(False, piAnz, ptUmriss)

        csFehlerzeile = lngTmp

    End Sub

    '08.07.2004 QM-Berechnung aus erf802 umgelagert fuer != Fall
    'REFERENCE: UfWert Qm Ermittle Fläche
    'INPUT: piAnz, ptUmriss
    'RETURN: Flächenmaß

    Public Function UfWertProfil_Qm_ErmittleFlaeche(piAnz As Short, ByRef ptUmriss() As Types.UmrissSeite) As Single

        ' Returns before csFehlerzeile is touched, so an empty outline yields 0 without any save
        ' or restore.
        If piAnz = 0 Then
            Return 0
        End If

        Dim lngTmp As Integer
        lngTmp = csFehlerzeile
        csFehlerzeile = 6217140

        Dim i As Short
        Dim sFl As Single
        Dim sStKZChk, sStKursChk As String
        Dim Bereich() As Types.berechnungbildgrenzen

        sStKZChk = String.Empty
        sStKursChk = String.Empty
        ' Bereich is 1-based like ptUmriss, and slot 0 stays unused.
        ReDim Bereich(piAnz)
        Utility.Initialize(Bereich)

        'Bildbereich allg.
        For i = 1 To piAnz
            Bereich(i).typ = ptUmriss(i).sTyp
            Bereich(i).kurs = ptUmriss(i).sKurs
            sStKZChk = sStKZChk & Bereich(i).typ
            sStKursChk = sStKursChk & Bereich(i).kurs
            Bereich(i).abzug = 0
            ' Each side's start point is the end point of its predecessor yVorg, so the yVorg
            ' links must already be valid.
            Bereich(i).koord.ax = ptUmriss(ptUmriss(i).yVorg).ePx
            Bereich(i).koord.ay = ptUmriss(ptUmriss(i).yVorg).ePy
            Bereich(i).koord.ex = ptUmriss(i).ePx
            Bereich(i).koord.ey = ptUmriss(i).ePy
            ' Centre and radius are copied only for non-line sides. Line entries keep the
            ' initialized values.
            If ptUmriss(i).sTyp <> "l" Then
                Bereich(i).mpx = ptUmriss(i).eMpx
                Bereich(i).mpy = ptUmriss(i).eMpy
                Bereich(i).radius = ptUmriss(i).eRad
            End If
        Next

        'viereck auf= flächenberechnung
        Dim sFlTmp As Single
        ' Four lines whose single-character courses form a rotation of 1357 (1357, 3571, 5713 or
        ' 7135, all substrings of "1357135") are treated as an axis-aligned rectangle.
        If sStKZChk = "llll" AndAlso InStr("1357135", sStKursChk) > 0 Then
            ' If the first course is 1 or 5, the area is side 1's height times side 2's width.
            ' Otherwise it is side 1's width times side 2's height. For example, with courses
            ' "3571", side 1 from x 0 to 2000 and side 2 from y 0 to 1500, the result is
            ' 3,000,000.
            If (InStr("15", Left(sStKursChk, 1)) > 0) Then
                sFlTmp = Abs(Bereich(1).koord.ey - Bereich(1).koord.ay) * Abs(Bereich(2).koord.ex - Bereich(2).koord.ax)
            Else
                sFlTmp = Abs(Bereich(1).koord.ex - Bereich(1).koord.ax) * Abs(Bereich(2).koord.ey - Bereich(2).koord.ay)
            End If
        Else
            ' Every other shape goes to QUAM_berechnung, which fills sFlTmp by reference.
            Call erf802.QUAM_berechnung(piAnz, Bereich, sFlTmp)
        End If
        ' The raw area is divided by 1,000,000. For example, 3,000,000 becomes 3.0.
        sFl = sFlTmp / 1000000

        csFehlerzeile = lngTmp

        Return sFl

    End Function

    '12.03.2001 Gegebenenfalls neuen Aels-Pkt ermitteln
    'RETURN: Gegenseiten iFeldNr

    Public Function UfWertProfil_StulpGegenseite(piFeldNr As Short, piPnr As Short) As Short

        Dim lngTmp As Integer
        lngTmp = csFehlerzeile
        csFehlerzeile = 6217142

        Dim iFeldSei, iTmp, iKante As Short

        iFeldSei = 0
        ' The search starts at the field's first side pointer. If that side has bit 2 of kz set,
        ' its successor becomes both the start and the stop mark.
        iKante = BSfeldueb(piFeldNr).fptr(1)
        iTmp = iKante
        If (Asc_C(BS1felds(iTmp).kz) And 2) = 2 Then
            iTmp = Nachfolgerflg(iTmp, 2, BS1felds, False)
            iKante = iTmp
        End If
        ' Walks the successor chain (mode 2) until it returns to iKante. The first side whose
        ' BSurfelds record has bit 128 set and whose snr equals piPnr is taken.
        Do
            If (Asc_C(BSurfelds(BS1felds(iTmp).snr).kz) And 128) > 0 Then
                If BSurfelds(BS1felds(iTmp).snr).snr = piPnr Then
                    iFeldSei = iTmp
                    Exit Do
                End If
            End If
            iTmp = Nachfolgerflg(iTmp, 2, BS1felds, False)
        Loop Until iTmp = iKante

        csFehlerzeile = lngTmp

        ' Returns 0 when no side in the ring matches.
        Return iFeldSei

    End Function

    'REFERENCE: UfWert Profil Bestimme Schnitte, Function SchnittOK
    'INPUT: piIdx, IO piPnr

    Public Function UfWertProfil_BestimmeSchnitte_SchnittOk(piIdx As Short, ByRef piPnr As Short) As Boolean

        Dim lngTmp As Integer
        lngTmp = csFehlerzeile
        csFehlerzeile = 6217144

        Dim bTmp As Boolean

        bTmp = False
        ' piPnr is always reset, so a failed lookup returns False together with 0.
        piPnr = 0
        ' snr values above 1000 encode a profile number directly. For example, 1003 gives piPnr 3.
        If BSurfelds(BS1felds(piIdx).snr).snr > 1000 Then
            piPnr = BSurfelds(BS1felds(piIdx).snr).snr - 1000
        ElseIf BSurfelds(BS1felds(piIdx).snr).snr > 0 Then
            ' For smaller positive values, snr indexes BS1bld, and that entry's snr is decoded the
            ' same way.
            If BS1bld(BSurfelds(BS1felds(piIdx).snr).snr).snr > 1000 Then
                piPnr = BS1bld(BSurfelds(BS1felds(piIdx).snr).snr).snr - 1000
            End If
        End If
        If piPnr > 0 Then
            bTmp = True
        End If

        csFehlerzeile = lngTmp

        Return bTmp
    End Function
    'REFERENCE: UfWert 2 Pkt Bei Kreis, Teile Schnitte mit Ael-Felder ermitteln
    Public Sub UfWertProfil_SchnitteKreis(ByRef ptIdxAnlf As Types.IndexAnliegendeFelderErf, piIdx As Short, ByRef pbSchnittAE() As Boolean, ByRef ptSchnittAE() As Types.echtkoord, ByRef ptAnlf() As Types.AnliegendeFelderErf)

        Dim lngTmp As Integer
        lngTmp = csFehlerzeile
        csFehlerzeile = 6217146

        Dim iTmpFx, piPnr As Short

        pbSchnittAE(0) = False
        pbSchnittAE(1) = False
        ' Neighbours are read only when there is more than one adjacent field. Otherwise both
        ' flags stay False and ptSchnittAE is left as passed in.
        If ptIdxAnlf.iAnzFeld > 1 Then
            ' Takes the previous field side (mode 4) before the given field side.
            iTmpFx = Vorgaengerflg(ptAnlf(piIdx).iFeldSeite, 4, BS1felds)
            If UfWertProfil_BestimmeSchnitte_SchnittOk(iTmpFx, piPnr) Then
                pbSchnittAE(0) = True
                ptSchnittAE(0) = BS1prs(piPnr).koord.Clone
                ' Orients the copied segment so that its a point is the end nearer to the
                ' predecessor's outer end point. UfWertProfil_Qm_Kreis relies on this when it
                ' picks the crossing nearest to the a point.
                If erfz01.AbstandAnachB(BS1prs(piPnr).koord.ex, BS1prs(piPnr).koord.ey, BS1felds(iTmpFx).aussen.ex, BS1felds(iTmpFx).aussen.ey) < erfz01.AbstandAnachB(BS1prs(piPnr).koord.ax, BS1prs(piPnr).koord.ay, BS1felds(iTmpFx).aussen.ex, BS1felds(iTmpFx).aussen.ey) Then
                    Swap(ptSchnittAE(0).ax, ptSchnittAE(0).ex)
                    Swap(ptSchnittAE(0).ay, ptSchnittAE(0).ey)
                End If
            End If

            ' For the following field side, the segment is oriented toward that side's outer start
            ' point (aussen.ax/ay) instead.
            iTmpFx = Nachfolgerflg(ptAnlf(piIdx).iFeldSeite, 4, BS1felds, False)
            If UfWertProfil_BestimmeSchnitte_SchnittOk(iTmpFx, piPnr) Then
                pbSchnittAE(1) = True
                ptSchnittAE(1) = BS1prs(piPnr).koord.Clone
                If erfz01.AbstandAnachB(BS1prs(piPnr).koord.ex, BS1prs(piPnr).koord.ey, BS1felds(iTmpFx).aussen.ax, BS1felds(iTmpFx).aussen.ay) < erfz01.AbstandAnachB(BS1prs(piPnr).koord.ax, BS1prs(piPnr).koord.ay, BS1felds(iTmpFx).aussen.ax, BS1felds(iTmpFx).aussen.ay) Then
                    Swap(ptSchnittAE(1).ax, ptSchnittAE(1).ex)
                    Swap(ptSchnittAE(1).ay, ptSchnittAE(1).ey)
                End If
            End If
        End If

        csFehlerzeile = lngTmp

    End Sub
    '12.05.2003 QM-Berechnung bei einem Uebergang auf Kreisbildgrenze
    Public Function UfWertProfil_Qm_Kreis(ByRef pbSchnittAE() As Boolean, ByRef ptSchnittAE() As Types.echtkoord, ByRef piAnz As Short, ByRef ptUmriss() As Types.UmrissSeite, ByRef piAnzGes As Short, ByRef ptUmrissGes() As Types.UmrissSeite) As Single

        Dim lngTmp As Integer
        lngTmp = csFehlerzeile
        csFehlerzeile = 6217148

        Dim i, iZei As Short
        Dim sFl As Single
        Dim sxs(2) As Single
        Dim sys(2) As Single
        Dim sxSchnitt(1) As Single
        Dim sySchnitt(1) As Single
        Dim sxSchnittAE(1) As Single
        Dim sySchnittAE(1) As Single

        ' The piece is clipped only when both neighbouring cuts exist. Otherwise the full ring
        ' area is used.
        If pbSchnittAE(0) AndAlso pbSchnittAE(1) Then
            'Schnitt Bildbereich (außen)
            For i = 0 To 1
                ' Of the two crossings with the outer circle (side 1), the one nearer to the
                ' segment's a point is kept. If iZei is neither 1 nor 2, the cut point stays at
                ' its initial 0.
                iZei = erfz13.Schnittkreislinie(ptSchnittAE(i).ax, ptSchnittAE(i).ay, ptSchnittAE(i).ex, ptSchnittAE(i).ey, ptUmrissGes(1).eMpx, ptUmrissGes(1).eMpy, ptUmrissGes(1).eRad, sxs(1), sys(1), sxs(2), sys(2), 1, 0, 0, 0, 0, False, 0.01F)
                If iZei = 1 OrElse iZei = 2 Then
                    If erfz01.AbstandAnachB(ptSchnittAE(i).ax, ptSchnittAE(i).ay, sxs(1), sys(1)) < erfz01.AbstandAnachB(ptSchnittAE(i).ax, ptSchnittAE(i).ay, sxs(2), sys(2)) Then
                        sxSchnittAE(i) = sxs(1)
                        sySchnittAE(i) = sys(1)
                    Else
                        sxSchnittAE(i) = sxs(2)
                        sySchnittAE(i) = sys(2)
                    End If
                End If
                'Teil anliegende Fenster
                iZei = erfz13.Schnittkreislinie(ptSchnittAE(i).ax, ptSchnittAE(i).ay, ptSchnittAE(i).ex, ptSchnittAE(i).ey, ptUmrissGes(2).eMpx, ptUmrissGes(2).eMpy, ptUmrissGes(2).eRad, sxs(1), sys(1), sxs(2), sys(2), 1, 0, 0, 0, 0, False, 0.01F)
                If iZei = 1 OrElse iZei = 2 Then
                    If erfz01.AbstandAnachB(ptSchnittAE(i).ax, ptSchnittAE(i).ay, sxs(1), sys(1)) < erfz01.AbstandAnachB(ptSchnittAE(i).ax, ptSchnittAE(i).ay, sxs(2), sys(2)) Then
                        sxSchnitt(i) = sxs(1)
                        sySchnitt(i) = sys(1)
                    Else
                        sxSchnitt(i) = sxs(2)
                        sySchnitt(i) = sys(2)
                    End If
                End If
            Next
            ' Builds a four-sided piece: outer arc to cut 1, line inward, inner arc back to cut 0,
            ' and a line outward.
            piAnz = 4
            ReDim ptUmriss(4)
            Utility.Initialize(ptUmriss)
            ptUmriss(1) = ptUmrissGes(1).Clone
            ptUmriss(1).ePx = sxSchnittAE(1)
            ptUmriss(1).ePy = sySchnittAE(1)
            ' The arc types are set here instead of copied. Because neither is "l",
            ' ErmittleFlaeche keeps their centre and radius.
            ptUmriss(1).sTyp = "i"
            ptUmriss(2).ePx = sxSchnitt(1)
            ptUmriss(2).ePy = sySchnitt(1)
            ptUmriss(2).sTyp = "l"
            ptUmriss(3) = ptUmrissGes(2).Clone
            ptUmriss(3).sTyp = "a"
            ptUmriss(3).ePx = sxSchnitt(0)
            ptUmriss(3).ePy = sySchnitt(0)
            ptUmriss(4).ePx = sxSchnittAE(0)
            ptUmriss(4).ePy = sySchnittAE(0)
            ptUmriss(4).sTyp = "l"

            UMRI_ALLG_VorgKurs(False, piAnz, ptUmriss)
            sFl = UfWertProfil_Qm_ErmittleFlaeche(piAnz, ptUmriss)
        Else
            ' Full ring area π(R1² − R2²)/1,000,000 with π as 3.141593. For example, R1 1000 and
            ' R2 500 give about 2.356.
            sFl = ((3.141593 * (ptUmrissGes(1).eRad ^ 2)) - (3.141593 * (ptUmrissGes(2).eRad ^ 2))) / 1000000
        End If

        csFehlerzeile = lngTmp

        Return sFl

    End Function
    'REFERENCE: UfWert 2 Pkt Bock, Index 0 - 1 Pfosten
    Public Sub UfWertProfil_2PktBock(piPnr As Short, ByRef pt2PktBock() As Types.UfWertErmittlung2PktBock)

        Dim lngTmp As Integer
        lngTmp = csFehlerzeile
        csFehlerzeile = 6217150

        Dim iZei, iKante, i, iBld, j, iPf, iPfos, iPs As Short
        Dim iPs2PktBock(2) As Short
        Dim sLR, sZei As String

        sLR = String.Empty
        sZei = String.Empty
        ' Bit 8 of the profile's kz marks the left variant. It selects slot 2 of the post's
        ' adjacency pair, while the right variant uses slot 1.
        If (Asc_C(BS1prs(piPnr).kz) And 8) > 0 Then
            sLR = "L"
            iPs = 2
        Else
            sLR = "R"
            iPs = 1
        End If
        ' The two corner numbers of the profile are examined in turn, and corner 1 or 2 fills post
        ' slot 0 or 1 of pt2PktBock(0).
        iPs2PktBock(1) = prstab(piPnr).nr1
        iPs2PktBock(2) = prstab(piPnr).nr2

        For iZei = 1 To 2
            iPfos = iZei - 1
            sZei = iZei.ToString
            ' Looks for the corner entry that refers to this profile ("P") with sitz "M". Only the
            ' first such entry is used, because of the Exit For after it.
            For i = 1 To eckentab(iPs2PktBock(iZei)).anz
                If eckentab(iPs2PktBock(iZei)).zutr(i).kenn = "P" AndAlso eckentab(iPs2PktBock(iZei)).zutr(i).nr = piPnr AndAlso eckentab(iPs2PktBock(iZei)).zutr(i).sitz = "M" Then
                    pt2PktBock(0).bAktiv(iPfos) = True
                    ' Side and corner together decide which neighbouring entry is the edge and
                    ' which goes to iZwNr. "L1" and "R2" take entry 1 as the edge, while "L2" and
                    ' "R1" take entry 2.
                    Select Case sLR & sZei
                        Case "L1", "R2"
                            iKante = eckentab(iPs2PktBock(iZei)).zutr(1).nr
                            pt2PktBock(0).iZwNr(iPfos) = eckentab(iPs2PktBock(iZei)).zutr(2).nr
                        Case "L2", "R1"
                            iKante = eckentab(iPs2PktBock(iZei)).zutr(2).nr
                            pt2PktBock(0).iZwNr(iPfos) = eckentab(iPs2PktBock(iZei)).zutr(1).nr
                    End Select
                    ' Finds the first non-"F" BS1bld entry on that edge that belongs to this
                    ' profile through i2PktNr.
                    For iBld = 1 To BS1z.bld
                        If BS1bld(iBld).fz <> "F" AndAlso BS1bld(iBld).snr = iKante AndAlso BS1bld(iBld).i2PktNr = piPnr Then
                            For j = 1 To BS1AnlfIdxBld(iBld).iAnzFeld
                                ' The post's adjacency slot is (piPnr − 1) * 2 + iPs. For example,
                                ' profile 3 gives 6 for left and 5 for right.
                                For iPf = 1 To BS1AnlfIdxPf((piPnr - 1) * 2 + iPs).iAnzFeld
                                    ' iPtrDaten is the start offset into the shared adjacency
                                    ' lists, and j − 1 and iPf − 1 step through the entries. The
                                    ' first field common to the edge and the post is stored, and
                                    ' GoTo moves on to the next post.
                                    If BS1AnlfBld(BS1AnlfIdxBld(iBld).iPtrDaten + j - 1).iFeldNr = BS1AnlfPf(BS1AnlfIdxPf((piPnr - 1) * 2 + iPs).iPtrDaten + iPf - 1).iFeldNr Then
                                        pt2PktBock(0).iFeldNr(iPfos) = BS1AnlfBld(BS1AnlfIdxBld(iBld).iPtrDaten + j - 1).iFeldNr
                                        GoTo NaechsterPfosten
                                    End If
                                Next
                            Next
                            ' Only the first matching BS1bld entry is tried. If it shares no
                            ' field, iFeldNr for this post keeps its previous value.
                            Exit For
                        End If
                    Next
                    Exit For
                End If
            Next
NaechsterPfosten:
        Next

        csFehlerzeile = lngTmp

    End Sub

End Module
