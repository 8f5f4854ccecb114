' Derives and checks the inner coordinates of closed element rings held in BS0bld, where each
' element links to the next through wptr and each ring starts at BS0bldueb(n).ptr for n from 1 to
' BS0z.bldueb. MBRA_bldinnen intersects every pair of neighbouring elements after offsetting them
' by a width, and writes the point as the end of one element's innen and the start of the next.
' MBRA_bldinnenkorrektur then finds elements whose innen runs against their aussen and bridges
' them by intersecting their predecessor with their successor. The two smaller helpers look up a
' corner number for an element joint, intersect a line with a line or an arc, and search a ring
' for an element's outer coordinates. Each routine saves the global csFehlerzeile, puts its own id
' there while it runs and restores the saved value on every exit path, so calls can nest.
Option Explicit On
Option Strict On
Imports Telbetra.Construction.Text
Partial Module erf258

#Region "Methoden"

    '########################################################################################
    '#######             Bestimme Eckennummer für Beginn-/Endecke                      #######
    '#######                                                                           #######
    '#######                                                                14.08.95   #######
    '#######                                                                           #######
    '########################################################################################
    Public Sub MBRA_bestimmeIdentEckNr(ByRef piK As Int16, _
            ByRef BS0bld() As Tblendrahmen)

        ' Id stored in the global csFehlerzeile while this routine runs; the caller's value is put
        ' back before returning.
        Const csThisSub As Int32 = 6088004
        Dim csSaveErrLine As Integer = csFehlerzeile
        csFehlerzeile = csThisSub
        Dim i As Int16
        Dim k As Int16
        Dim piGruppe As String
        Dim piAbsatz As Int16
        Dim j As Int16
        Dim ecke As String = String.Empty
        ' i is the element that follows piK in its ring; the corner found here is the joint
        ' between piK's end and i's start.
        i = BS0bld(piK).wptr
        ' The four cases depend on which of the two elements has snr of 1000 or more, with snr -
        ' 1000 giving the Absatz number passed to MBRA_ecknr.
        If (BS0bld(piK).snr < 1000) Then
            If (BS0bld(i).snr < 1000) Then
                ' Neither element is at or above 1000, so no corner is looked up and the marker
                ' Chr(255) is used.
                ecke = Chr(255)
            Else
                piGruppe = "w"
                piAbsatz = CType(BS0bld(i).snr - 1000, Int16)
                ' Only the successor is at or above 1000, so its "w" corner is used, looked up
                ' with the successor's kurs.
                ecke = Chr(MBRA_ecknr(piGruppe, piAbsatz, BS0bld(i).kurs.ToString))
            End If
        Else
            If BS0bld(i).snr < 1000 Then
                piGruppe = "k"
                piAbsatz = CType(BS0bld(piK).snr - 1000, Int16)
                ecke = Chr(MBRA_ecknr(piGruppe, piAbsatz, BS0bld(piK).kurs.ToString))
            Else
                piGruppe = "w"
                piAbsatz = CType(BS0bld(i).snr - 1000, Int16)
                ' Both are at or above 1000: the successor's "w" corner j is kept only if one of
                ' its anz entries in eckentab(j).zutr names piK's Absatz with kenn "P" and vb "D".
                ' Example: piK.snr 1003 and successor snr 1005 look up w/5 and then search its
                ' entries for nr 3.
                j = MBRA_ecknr(piGruppe, piAbsatz, BS0bld(i).kurs.ToString)
                piAbsatz = eckentab(j).anz
                k = 1
                ' The scan runs from 1 to anz and leaves k at anz + 1 when no entry matches, which
                ' the test below uses to detect the miss.
                Do While k <= piAbsatz
                    If eckentab(j).zutr(k).kenn = "P" And _
                            eckentab(j).zutr(k).nr = BS0bld(piK).snr - 1000 AndAlso _
                            eckentab(j).zutr(k).vb = "D" Then
                        ecke = Chr(j)
                        Exit Do
                    End If
                    k += 1S
                Loop
                ' No matching entry was found, so the corner falls back to piK's own "k" corner.
                If k > eckentab(j).anz Then
                    piGruppe = "k"
                    piAbsatz = CType(BS0bld(piK).snr - 1000, Int16)
                    ecke = Chr(MBRA_ecknr(piGruppe, piAbsatz, BS0bld(piK).kurs.ToString))
                End If
            End If
        End If

        ' The same corner code is written as piK's end corner and as its successor's start corner.
        BS0bld(piK).endecke = ecke.Chars(0)
        BS0bld(i).anfecke = ecke.Chars(0)
        ' For the Chr(255) marker the successor's start corner is Chr(0), while piK's end corner
        ' keeps Chr(255).
        If ecke = Chr(255) Then
            BS0bld(i).anfecke = Chr(0)
        End If

        csFehlerzeile = csSaveErrLine

    End Sub

    '########################################################################################
    '#######             Bestimme Schnittpunkt von Schnittline und Linie               #######
    '#######                                                                           #######
    '#######                                                                14.08.95   #######
    '#######                                                                           #######
    '########################################################################################
    Public Sub MBRA_bestimmeSchnitt(ByRef xs As Single, ByRef ys As Single, _
        ByRef koord As echtkoord, ByRef ztyp As String, _
        ByRef zptr As Int16, ByRef zkoord As echtkoord)

        Const csThisSub As Int32 = 6088006
        Dim csSaveErrLine As Integer = csFehlerzeile
        csFehlerzeile = csThisSub
        Dim x1 As Single
        Dim y1 As Single
        Dim r1 As Single
        Dim x2 As Single
        Dim y2 As Single
        Dim rs As Single
        Dim schfehl As Int16
        Dim a As Single
        Dim b As Single
        Dim faktor As Single = 1
        Dim dist1 As Single
        Dim dist2 As Single
        Dim enswch As Boolean
        ' ztyp "l" intersects the line koord with the line zkoord; any other value intersects
        ' koord with the arc BSbogen(zptr), given by its centre and radius.
        If ztyp = "l" Then
            schfehl = Schnittlinielinie(koord.ax, koord.ay, _
                koord.ex, koord.ey, zkoord.ax, zkoord.ay, zkoord.ex, zkoord.ey, _
                xs, ys, False)
            ' Any result other than 1 records error 200, and xs, ys are then rounded from whatever
            ' values they hold.
            If (schfehl <> 1) Then
                ALLG_FEHL_aufnehmen(2, 400, 0, String.Empty, 200, False)
            End If

        Else
            x1 = BSbogen(zptr).mpx
            y1 = BSbogen(zptr).mpy
            r1 = BSbogen(zptr).radius
            ' Up to two intersection points come back, in (a, b) and (x2, y2), with 0.01 as the
            ' tolerance argument.
            schfehl = Schnittkreislinie(koord.ax, koord.ay, _
            koord.ex, koord.ey, x1, y1, r1, a, b, x2, y2, faktor, _
            0, 0, 0, 0, enswch, 0.01F)
            Select Case schfehl
                Case 1
                    xs = a
                    ys = b
                ' With two hits the incoming xs, ys act as a reference point, and the nearer point
                ' replaces them. Example: from (0, 0), hits at (1, 0) and (5, 0) give dist1 1 and
                ' dist2 5, so (1, 0) is chosen.
                Case 2
                    dist1 = AbstandAnachB(xs, ys, a, b)
                    dist2 = AbstandAnachB(xs, ys, x2, y2)
                    If dist1 < dist2 Then
                        xs = a
                        ys = b
                    Else
                        xs = x2
                        ys = y2
                    End If
                Case Else
                    ALLG_FEHL_aufnehmen(2, 400, 0, String.Empty, 200, False)
            End Select
        End If
        ' Every path rounds the result to three decimals before returning.
        xs = CType(ALLG_Runden(xs, 3), Single)
        ys = CType(ALLG_Runden(ys, 3), Single)
        csFehlerzeile = csSaveErrLine

    End Sub

    '########################################################################################
    '#######         Bestimme Seite anhand von Aussen- und Innenkoordinaten            #######
    '#######                                                                           #######
    '#######                                                                14.08.95   #######
    '#######                                                                           #######
    '########################################################################################
    Public Sub MBRA_bestimmeSchnittseite(ByRef pnr As Int16, _
        ByRef snr As Int16, ByRef koord As echtkoord, _
        ByRef BS0z As Tzaehler, ByRef BS0bldueb() As Tbldueberblick, _
        ByRef BS0bld() As Tblendrahmen)

        Const csThisSub As Int32 = 6088008
        Dim csSaveErrLine As Integer = csFehlerzeile
        csFehlerzeile = csThisSub
        Dim j As Int16
        Dim k As Int16
        Dim l As Int16
        Dim anr As Int16
        Dim a As Int16
        ' For each ring, a first walk checks whether the ring holds an element with snr = pnr.
        For j = 1 To BS0z.bldueb
            anr = BS0bldueb(j).ptr
            a = anr
            Do
                ' When the ring holds pnr, the same ring is walked again from its start to find an
                ' element with snr = snr.
                If (BS0bld(a).snr = pnr) Then
                    l = BS0bldueb(j).ptr
                    k = l
                    Do
                        ' The first match hands a clone of its aussen back in koord and leaves the
                        ' routine; if no ring matches, koord is left as passed in.
                        If BS0bld(k).snr = snr Then
                            koord = BS0bld(k).aussen.Clone
                            csFehlerzeile = csSaveErrLine
                            Exit Sub
                        End If
                        k = BS0bld(k).wptr
                    Loop While k <> l
                End If
                a = BS0bld(a).wptr
            Loop While a <> anr
        Next j

        csFehlerzeile = csSaveErrLine

    End Sub

    '########################################################################################
    '#######          Bestimme die Blendrahmeninnenkoordinaten                         #######
    '#######                                                                           #######
    '#######                                                                14.08.95   #######
    '#######                                                                           #######
    '########################################################################################
    Public Sub MBRA_bldinnen(ByVal piDurchlauf As Int16, ByRef BS0z As Tzaehler, _
            ByRef BS0zwbld() As Tzwblendrahmen, ByRef BS0bld() As Tblendrahmen, _
            ByRef BS0bldueb() As Tbldueberblick, ByRef BS0prs() As Tprs, _
            ByRef BS0bldupd() As Trahmenupdate)

        ' pirc is used twice: as the result of STPK_Wechselgebilde_Vergleichswerte and, later, as
        ' the error code that is recorded.
        Dim pirc As Int16
        Dim pivrc As Int16
        Const csThisSub As Int32 = 6088010
        Dim csSaveErrLine As Integer = csFehlerzeile
        csFehlerzeile = csThisSub
        Dim i As Int16
        Dim isv As Int16
        Dim isn As Int16
        Dim ia As Int16
        Dim ie As Int16
        Dim j As Int16
        Dim k As Int16
        Dim l As Int16
        Dim z As Int16
        Dim pranfpos(2) As Int16
        Dim prendpos(1) As Int16
        Dim anpruef As Boolean
        Dim abvam As Single
        Dim abvam1 As Single
        Dim schxAr(3) As Single
        Dim schyAr(3) As Single
        ' When BS0z.bld is 1, nothing is calculated and all innen coordinates stay as they are.
        If BS0z.bld = 1 Then
            csFehlerzeile = csSaveErrLine
            Exit Sub
        End If

        For i = 1 To BS0z.bldueb
            Do
                ' anpruef stays True only if a whole pass over the ring finishes; a pass that
                ' marks an element sets it False and the ring is calculated again from its start.
                anpruef = True
                isv = BS0bldueb(i).ptr
                isn = isv
                ' If the ring head has bit 1 set in kz, the walk starts and stops at its successor
                ' instead.
                If (Asc_C(BS0bld(isn).kz) And 1) = 1 Then
                    z = 1
                    isn = Nachfolgerbld(isn, z, BS0bld)
                    isv = isn
                End If
                Do
                    z = 1
                    ia = Nachfolgerbld(isn, z, BS0bld)
                    ' abvam is the offset width for the current element isn and abvam1 the width
                    ' for its successor ia; both default to eBreiteER.
                    abvam = BS0bld(isn).eBreiteER
                    ' l is computed from isn only and is also used in the MBRA_zverbindung test
                    ' for ia below.
                    l = ALLG_ZwNrausBlendrahmen(isn, BS0zwbld, BS0bld, BS0prs)
                    ' For elements with bit 64 in kz, snr - 1000 indexes BS0prs. The width is 0
                    ' when MBRA_zverbindung reports true; otherwise it is the BSpfaustlg width
                    ' when STPK_Wechselgebilde_Vergleichswerte returns pirc > 0, or the BS0prs
                    ' width if not.
                    If (Asc_C(BS0bld(isn).kz) And 64) = 64 Then
                        j = CType(BS0bld(isn).snr - 1000, Int16)
                        If MBRA_zverbindung(j, l) Then
                            abvam = 0
                        Else
                            STPK_Wechselgebilde_Vergleichswerte(j, pirc, prendpos)
                            If pirc > 0 Then
                                abvam = BSpfaustlg(prendpos(1)).breite
                            Else
                                abvam = BS0prs(j).breite
                            End If
                        End If
                    End If
                    ' Same width rule as above, applied to the successor ia.
                    abvam1 = BS0bld(ia).eBreiteER
                    If (Asc_C(BS0bld(ia).kz) And 64) = 64 Then
                        j = CType(BS0bld(ia).snr - 1000, Int16)
                        If MBRA_zverbindung(j, l) Then
                            abvam1 = 0
                        Else
                            STPK_Wechselgebilde_Vergleichswerte(j, pirc, prendpos)
                            If pirc > 0 Then
                                abvam1 = BSpfaustlg(prendpos(1)).breite
                            Else
                                abvam1 = BS0prs(j).breite
                            End If
                        End If
                    End If
                    ' Verschiebungsschnitt intersects both elements after offsetting them by abvam
                    ' and abvam1 from their tAussenER geometry; only the first point in schxAr(1),
                    ' schyAr(1) is used, and it is rounded below.
                    ie = Verschiebungsschnitt(" ", BS0bld(isn).sTypER, BS0bld(isn).kurs, _
                        BS0bld(isn).tAussenER, BS0bld(isn).ptr, abvam, _
                        BS0bld(ia).sTypER, BS0bld(ia).kurs, BS0bld(ia).tAussenER, _
                        BS0bld(ia).ptr, abvam1, 0, schxAr, schyAr, pivrc, pranfpos)
                    'Für die weitere Ausgabe gerundete Koordinaten bestimmen
                    schxAr(1) = CType(ALLG_Runden(schxAr(1), 3), Single)
                    schyAr(1) = CType(ALLG_Runden(schyAr(1), 3), Single)

                    ' Result -1 makes the inner corner equal to the outer corner, result 1 uses
                    ' the intersection point, and any other result is a failure.
                    Select Case ie
                        Case -1
                            BS0bld(isn).innen.ex = BS0bld(isn).aussen.ex
                            BS0bld(isn).innen.ey = BS0bld(isn).aussen.ey
                            BS0bld(ia).innen.ax = BS0bld(ia).aussen.ax
                            BS0bld(ia).innen.ay = BS0bld(ia).aussen.ay
                        ' The shared point ends isn's innen and starts ia's innen, so neighbouring
                        ' inner edges meet exactly.
                        Case 1
                            BS0bld(isn).innen.ex = schxAr(1)
                            BS0bld(isn).innen.ey = schyAr(1)
                            BS0bld(ia).innen.ax = schxAr(1)
                            BS0bld(ia).innen.ay = schyAr(1)
                        Case Else
                            ' If either element has bit 1 set in fz, that element gets bit 1 in kz
                            ' and the ring is calculated again instead of raising an error.
                            If (Asc_C(BS0bld(isn).fz) And 1) > 0 Then
                                anpruef = False
                                ALLG_SetzeBit(BS0bld(isn).kz, 1, 1)
                                Exit Do
                            End If
                            If (Asc_C(BS0bld(ia).fz) And 1) > 0 Then
                                anpruef = False
                                ALLG_SetzeBit(BS0bld(ia).kz, 1, 1)
                                Exit Do
                            End If
                            ' The error code is 208 when both elements are straight lines;
                            ' otherwise MBRA_PRteiltRahmen supplies the code.
                            If (BS0bld(isn).sTypER <> "l" Or BS0bld(ia).sTypER <> "l") Then
                                pirc = MBRA_PRteiltRahmen(piDurchlauf, isn, ia, BS0z, BS0bld, _
                                    BS0prs, BS0bldupd)
                            Else
                                pirc = 208
                            End If
                            ' The failure is recorded and the routine stops, so the rings after
                            ' this one keep their earlier innen values.
                            ALLG_FEHL_aufnehmen(2, 400, 0, String.Empty, pirc, False)
                            csFehlerzeile = csSaveErrLine
                            Exit Sub
                    End Select
                    ' The walk moves on by Nachfolgerbld and stops when it returns to the element
                    ' it started from.
                    isn = ia
                Loop While isn <> isv
            Loop While Not anpruef
        Next i
        csFehlerzeile = csSaveErrLine

    End Sub

    ''' <summary>
    ''' Walks each ring with BS0bld(...).wptr, looking for elements that have neither bit 1 nor bit
    ''' 64 set in kz and whose innen runs against their aussen. Such an element gets bit 1, and the
    ''' corner between its predecessor and its successor is recalculated so the two meet across it.
    ''' After each hit the ring is walked again from its head until a whole pass finds no reversed
    ''' element. Result -1 makes that corner equal to the outer corner, 1 uses the rounded
    ''' intersection, and any other result records error 209 and stops the routine.
    ''' </summary>
    Public Sub MBRA_bldinnenkorrektur(ByRef BS0z As Tzaehler, _
            ByRef BS0zwbld() As Tzwblendrahmen, ByRef BS0bld() As Tblendrahmen, _
            ByRef BS0bldueb() As Tbldueberblick, ByRef BS0prs() As Tprs)
        ' Korrigiert die Innenkoordinaten bei EckenRichtungsumkehr und prueft,
        ' ob eine Verschneidung / Richtungsumkehr nicht möglich ist
        Const csThisSub As Int32 = 6088012
        Dim csSaveErrLine As Integer = csFehlerzeile
        csFehlerzeile = csThisSub
        Dim i As Int16
        Dim isv As Int16
        Dim isn As Int16
        Dim ia As Int16
        Dim bldptr As Int16
        Dim j As Int16
        Dim k As Int16
        Dim pirc As Int16
        Dim pivrc As Int16
        Dim l As Int16
        Dim anpruef As Boolean
        Dim schxAr(3) As Single
        Dim schyAr(3) As Single
        Dim pranfpos(2) As Int16
        Dim abvam As Single
        Dim abvam1 As Single
        Dim schnitt As New echtkoord
        Dim schnitt1 As New echtkoord
        ' When BS0z.bld is 1, there is nothing to correct and the routine returns at once.
        If BS0z.bld = 1 Then
            csFehlerzeile = csSaveErrLine
            Exit Sub
        End If
        For i = 1 To BS0z.bldueb
            bldptr = BS0bldueb(i).ptr
            Do
                anpruef = True
                j = bldptr
                Do
                    ' Mask 65 is bit 1 plus bit 64, so elements that are already marked or carry
                    ' bit 64 are never tested.
                    If (Asc_C(BS0bld(j).kz) And 65) = 0 Then
                        If Richtungumgekehrt(BS0bld(j).aussen, BS0bld(j).innen, 1) Then
                            ' neuberechnung Innenkoordinaten falls innenrichtung geaendert
                            anpruef = False
                            ALLG_SetzeBit(BS0bld(j).kz, 1, 1)
                            isn = 1
                            ' isn is only a step count of 1 here; the successor ia is the far side
                            ' of the corner to be rebuilt.
                            ia = Nachfolgerbld(j, isn, BS0bld)
                            abvam1 = 0.0F
                            schnitt1 = CType(BS0bld(ia).innen.Clone, echtkoord)
                            If (Asc_C(BS0bld(ia).kz) And 64) = 64 Then
                                schnitt1 = CType(BS0bld(ia).aussen.Clone, echtkoord)
                                k = ALLG_ZwNrausBlendrahmen(ia, BS0zwbld, BS0bld, BS0prs)
                                ' For the successor, the number passed to MBRA_zverbindung is one
                                ' below ALLG_ZwNrausBlendrahmen's result and wraps from 0 to
                                ' anzeck; the predecessor below uses the result unchanged.
                                l = CType(k - 1, Int16)
                                If (l = 0) Then
                                    l = anzeck
                                End If
                                isn = CType(BS0bld(ia).snr - 1000, Int16)
                                If (MBRA_zverbindung(isn, l)) Then
                                    abvam1 = 0.0F
                                Else
                                    abvam1 = BS0prs((BS0bld(ia).snr - 1000)).breite
                                End If
                            Else
                                ' Straight-line successors ("l") keep width 0 and are intersected
                                ' along their innen; other types are offset by breite.
                                If BS0bld(ia).typ <> "l" Then
                                    abvam1 = BS0bld(ia).breite
                                End If
                            End If
                            isn = 1
                            ' The predecessor isv is intersected with ia, so the reversed element
                            ' j lies between the two sides of the new corner.
                            isv = Vorgaengerbld(j, isn, BS0bld)
                            abvam = 0.0F
                            schnitt = BS0bld(isv).innen.Clone
                            If (Asc_C(BS0bld(isv).kz) And 64) = 64 Then
                                schnitt = CType(BS0bld(isv).aussen.Clone, echtkoord)
                                k = ALLG_ZwNrausBlendrahmen(isv, BS0zwbld, BS0bld, BS0prs)
                                isn = CType(BS0bld(isv).snr - 1000, Int16)
                                If (MBRA_zverbindung(isn, k)) Then
                                    abvam = 0.0F
                                Else
                                    abvam = BS0prs((BS0bld(isv).snr - 1000)).breite
                                End If
                            Else
                                ' Same width rule for the predecessor: bit 64 elements use the
                                ' BS0prs width or 0, straight lines keep 0, and other types use
                                ' breite.
                                If BS0bld(isv).typ <> "l" Then
                                    abvam = BS0bld(isv).breite
                                End If
                            End If
                            ' Korrektur gesamter Blendrahmen 1 Durchlauf notwendig
                            pirc = Verschiebungsschnitt(" ", BS0bld(isv).typ, BS0bld(isv).kurs, _
                                schnitt, BS0bld(isv).ptr, abvam, BS0bld(ia).typ, BS0bld(ia).kurs, _
                                schnitt1, BS0bld(ia).ptr, abvam1, 0, schxAr, schyAr, pivrc, pranfpos)
                            'Für die weitere Ausgabe gerundete Koordinaten bestimmen
                            Select Case pirc
                                ' Result -1 puts the corner on the outer coordinates of the
                                ' predecessor's end and the successor's start.
                                Case -1
                                    BS0bld(isv).innen.ex = BS0bld(isv).aussen.ex
                                    BS0bld(isv).innen.ey = BS0bld(isv).aussen.ey
                                    BS0bld(ia).innen.ax = BS0bld(ia).aussen.ax
                                    BS0bld(ia).innen.ay = BS0bld(ia).aussen.ay
                                ' The rounded intersection becomes the predecessor's inner end,
                                ' and the successor's inner start is copied from it.
                                Case 1
                                    BS0bld(isv).innen.ex = CType(ALLG_Runden(schxAr(1), 3), Single)
                                    BS0bld(isv).innen.ey = CType(ALLG_Runden(schyAr(1), 3), Single)
                                    BS0bld(ia).innen.ax = BS0bld(isv).innen.ex
                                    BS0bld(ia).innen.ay = BS0bld(isv).innen.ey
                                Case Else
                                    ' Any other result records error 209 and ends the correction
                                    ' for all remaining rings.
                                    ALLG_FEHL_aufnehmen(2, 400, 0, String.Empty, 209, False)
                                    csFehlerzeile = csSaveErrLine
                                    Exit Sub
                            End Select
                            ' The walk stops after one correction; because anpruef is False, the
                            ' ring is walked again from bldptr, and the element just marked with
                            ' bit 1 is skipped by the mask test.
                            Exit Do
                        End If
                    End If
                    j = BS0bld(j).wptr
                Loop While j <> bldptr
            Loop While Not anpruef
        Next
        csFehlerzeile = csSaveErrLine
    End Sub

#End Region

End Module
