' Builds the inner view of a window construction: handle symbols on sash sides, frame inner lines,
' frame connection lines and mullion sight lines, each clipped to the parts no sash covers. The
' two handle routines take a position along a left/right or top/bottom side, find the frame side
' holding it, offset a crossing line into that side and build the handle rectangles from the hit
' point. The drawing routines ask IAANS_FluegelSuchen for the stretches left visible and pass each
' one to SKO_LinieBogenKreis into ptPkopf, on layer (pass-1)*10000+1002 where a pass number is
' given. SKO_IAANS_Bldinnen hands exchange parts to SKO_IAANS_Bldinnen_Wteile, and
' SKO_IAANS_Bldverbindung trims its line through SKO_IAANS_Bldverbindung_SchnittFluegel before
' drawing. Every routine saves the global csFehlerzeile, sets its own code and puts the saved
' value back before each return.
Imports Telbetra.Construction.Types
Imports Telbetra.Construction.Types.Beschlaege
Imports Telbetra.Construction.XSPC.Types
Imports Telbetra.Construction.Types.Hauptprofiltypen
Imports Telbetra.Construction.Types.Glastypen
Partial Public Module erf166

    '******************************************************************************
    ' * Function / Sub : SKO_Griffsitz_Daten_LR                        Datum: 01.11.07
    '******************************************************************************
    Public Sub SKO_Griffsitz_Daten_LR(ByRef ptMinmax As echtkoord, ByRef psGrifflage As String, ByRef pbFluegelAussenSichtbar As Boolean, ByRef peGriffsitz As Single, ByRef piAnz As Short, ByVal ptHilf As IEnumerable(Of Griffhilfseite), ByRef ptRecht1 As echtkoord, ByRef ptRecht2 As echtkoord, Optional ByRef pbNurGriffsitz As Boolean = False)

        ' This code stays in csFehlerzeile while the sub runs, and csFehlr puts the caller's value
        ' back on both exit paths.
        Const NSUB As Integer = 6049014

        Dim m As Short
        Dim mf As Short
        Dim x As Short
        Dim xs As Short
        Dim schx(2) As Short
        Dim zx(3) As Single
        Dim zy(3) As Single
        Dim links As Single
        Dim mitte As Single
        Dim verschieb As Single
        Dim ptGriffMitte As New echtkoord

        Dim csFehlr As Integer = csFehlerzeile
        csFehlerzeile = NSUB
        '-------------------------------------------------------------------------------

        If piAnz > 0 Then
            '.... Sitz nachverfolgen
            If peGriffsitz = 0.0 Then
                ' With no position given, the handle sits at half the span from the first entry's
                ' lower bound to the last entry's upper bound, made whole by CShort; eLU 100 and
                ' eRO 1300 give 600.
                peGriffsitz = CShort((ptHilf(piAnz).eRO - ptHilf(1).eLU) / 2)
                ' The early return happens only when the position had to be derived here; a
                ' caller-given position always leads on to the full computation.
                If pbNurGriffsitz Then
                    csFehlerzeile = csFehlr
                    Exit Sub
                End If
            End If
            ' The position is relative to the first entry's lower bound, so it becomes an absolute
            ' coordinate along the side: 100 + 600 = 700. Left/right sides run vertically, so this
            ' is a y value.
            links = ptHilf(1).eLU + peGriffsitz

            '.... Blendrahmen suchen
            mf = 0
            ' The first entry whose closed range holds the position wins, so a point on a shared
            ' boundary goes to the earlier entry. If none matches, mf stays 0 and ptRecht1 and
            ' ptRecht2 are left as passed in.
            For m = 1 To piAnz
                If ptHilf(m).eLU <= links And links <= ptHilf(m).eRO Then
                    mf = ptHilf(m).iIdx
                    Exit For
                End If
            Next m

            '.... Suchen
            If mf > 0 Then
                ' A horizontal crossing line at the handle height, over the whole x range of
                ' ptMinmax.
                ptGriffMitte.ax = ptMinmax.ax : ptGriffMitte.ex = ptMinmax.ex
                ptGriffMitte.ay = links : ptGriffMitte.ey = links

                ' For a side that is not a straight line and has an arc, the crossing line is
                ' shortened against that arc's circle.
                If BS1felds(mf).typ <> "l" And BS1felds(mf).ptr > 0 Then
                    x = Schnittkreislinie(ptGriffMitte.ax, ptGriffMitte.ay, ptGriffMitte.ex, ptGriffMitte.ey,
                                           BSbogen(BS1felds(mf).ptr).mpx, BSbogen(BS1felds(mf).ptr).mpy, BSbogen(BS1felds(mf).ptr).radius,
                                           zx(1), zy(1), zx(2), zy(2), 1.0F, 0.0, 0.0, 0.0, 0.0, False, 0.01F)
                    If x = 2 Then
                        ' Only with two hits. Grifflage "3" sets ax to the leftmost hit and swaps
                        ' it into ex, so the line runs from the old right end to that hit. Any
                        ' other value keeps the left end and ends at the rightmost hit. With
                        ' 0..2000 and hits 300 and 1700, "3" gives 2000→300 and otherwise 0→1700.
                        If psGrifflage = "3" Then ptGriffMitte.ax = Minimum(zx(1), zx(2)) : Swap(ptGriffMitte.ax, ptGriffMitte.ex) Else ptGriffMitte.ex = Maximum(zx(1), zx(2))
                    End If
                End If

                ' Offset distance into the side: half the side width when the sash is visible from
                ' outside, else width minus 17. Width 68 gives 34 or 51.
                If pbFluegelAussenSichtbar Then mitte = BS1felds(mf).breite / 2 Else mitte = BS1felds(mf).breite - 17
                ' Offsets the crossing line by mitte inside the side, with direction code "3", and
                ' returns the number of hits in zx/zy. Only exactly one hit is used.
                x = Verschiebungsschnitt(" ", "l", "3", ptGriffMitte, 0, 0.0,
                                          BS1felds(mf).typ, BS1felds(mf).kurs, BS1felds(mf).aussen, BS1felds(mf).ptr,
                                          mitte, 0, zx, zy, xs, schx)

                If x = 1 Then
                    ' After rounding to three places, links holds the x of the handle centre and
                    ' verschieb its y.
                    links = ALLG_Runden(zx(1), 3)
                    verschieb = ALLG_Runden(zy(1), 3)
                Else
                    ' With no hit or several, the sub returns and leaves the rectangles unchanged.
                    csFehlerzeile = csFehlr
                    Exit Sub
                End If

                ' Handle body: ±17 in x and ±40 in y around the centre, giving 34 by 80, with ay
                ' as the top edge.
                ptRecht1.ax = links - 17 : ptRecht1.ay = verschieb + 40 : ptRecht1.ex = links + 17 : ptRecht1.ey = verschieb - 40
                If gtSchalter.bKlickbereich Then
                    ' The click area has the body's x range and runs from the body's top edge down
                    ' to 70 below the centre, so it also covers the lever.
                    gtKlick.ax = ptRecht1.ax : gtKlick.ex = ptRecht1.ex
                    gtKlick.ey = ptRecht1.ay : gtKlick.ay = verschieb - 70
                End If

                ' Lever: 14 wide, from 5 above the centre to 70 below it.
                ptRecht2.ax = links - 7 : ptRecht2.ay = verschieb + 5 : ptRecht2.ex = links + 7 : ptRecht2.ey = verschieb - 70
            End If

        End If

        '---
        csFehlerzeile = csFehlr

    End Sub


    '******************************************************************************
    ' * Function / Sub : SKO_Griffsitz_Daten_OU                        Datum: 01.11.07
    '******************************************************************************
    Public Sub SKO_Griffsitz_Daten_OU(ByRef ptMinmax As echtkoord, ByRef psGrifflage As String, ByRef pbFluegelAussenSichtbar As Boolean, ByRef peGriffsitz As Single, ByRef piAnz As Short, ByVal ptHilf As IEnumerable(Of Griffhilfseite), ByRef ptRecht1 As echtkoord, ByRef ptRecht2 As echtkoord, Optional ByRef pbNurGriffsitz As Boolean = False)

        ' Same save-and-restore of csFehlerzeile as the left/right variant, with its own code.
        Const NSUB As Integer = 6049016

        Dim m As Short
        Dim mf As Short
        Dim x As Short
        Dim xs As Short
        Dim schx(2) As Short
        Dim zx(3) As Single
        Dim zy(3) As Single
        Dim oben As Single
        Dim mitte As Single
        Dim verschieb As Single
        Dim ptGriffMitte As New echtkoord

        Dim csFehlr As Integer = csFehlerzeile
        csFehlerzeile = NSUB
        '-------------------------------------------------------------------------------

        If piAnz > 0 Then
            '.... Sitz nachverfolgen
            If peGriffsitz = 0.0 Then
                ' Same default as the left/right variant: half of the total span, made whole.
                peGriffsitz = CShort((ptHilf(piAnz).eRO - ptHilf(1).eLU) / 2)
                If pbNurGriffsitz Then
                    csFehlerzeile = csFehlr
                    Exit Sub
                End If
            End If
            ' Here the position is counted down from the last entry's upper bound. eRO 1000 with a
            ' position of 400 gives 600. Top/bottom sides run horizontally, so this is an x value.
            oben = ptHilf(piAnz).eRO - peGriffsitz

            '.... Blendrahmen suchen
            mf = 0
            ' First entry whose closed range holds the position; if none does, nothing is built.
            For m = 1 To piAnz
                If ptHilf(m).eLU <= oben And oben <= ptHilf(m).eRO Then
                    mf = ptHilf(m).iIdx
                    Exit For
                End If
            Next m

            '.... Suchen
            If mf > 0 Then
                ' A vertical crossing line at x = oben, over the whole y range of ptMinmax.
                ptGriffMitte.ax = oben : ptGriffMitte.ex = oben
                ptGriffMitte.ay = ptMinmax.ay : ptGriffMitte.ey = ptMinmax.ey

                If BS1felds(mf).typ <> "l" And BS1felds(mf).ptr > 0 Then
                    x = Schnittkreislinie(ptGriffMitte.ax, ptGriffMitte.ay, ptGriffMitte.ex, ptGriffMitte.ey,
                                           BSbogen(BS1felds(mf).ptr).mpx, BSbogen(BS1felds(mf).ptr).mpy, BSbogen(BS1felds(mf).ptr).radius,
                                           zx(1), zy(1), zx(2), zy(2), 1.0F, 0.0, 0.0, 0.0, 0.0, False, 0.01F)
                    If x = 2 Then
                        ' Grifflage "2" sets ay to the lowest hit and swaps it into ey, so the
                        ' line runs from the old ey down to that hit. Otherwise ay stays and ey
                        ' moves to the highest hit.
                        If psGrifflage = "2" Then ptGriffMitte.ay = Minimum(zy(1), zy(2)) : Swap(ptGriffMitte.ay, ptGriffMitte.ey) Else ptGriffMitte.ey = Maximum(zy(1), zy(2))
                    End If
                End If

                If pbFluegelAussenSichtbar Then mitte = BS1felds(mf).breite / 2 Else mitte = BS1felds(mf).breite - 17
                ' Same offset cut as the left/right variant, but with direction code "1". A result
                ' other than one hit returns early.
                x = Verschiebungsschnitt(" ", "l", "1", ptGriffMitte, 0, 0.0,
                                          BS1felds(mf).typ, BS1felds(mf).kurs, BS1felds(mf).aussen, BS1felds(mf).ptr,
                                          mitte, 0, zx, zy, xs, schx)

                If x = 1 Then
                    oben = ALLG_Runden(zx(1), 3)
                    verschieb = ALLG_Runden(zy(1), 3)
                Else
                    csFehlerzeile = csFehlr
                    Exit Sub
                End If

                ' The body lies on its side: ±40 in x and ±17 in y, giving 80 by 34.
                ptRecht1.ax = oben - 40 : ptRecht1.ay = verschieb + 17 : ptRecht1.ex = oben + 40 : ptRecht1.ey = verschieb - 17

                If gtSchalter.bKlickbereich Then
                    ' The click area spans from the body's left edge to 70 right of the centre,
                    ' over the body's y range.
                    gtKlick.ax = ptRecht1.ax : gtKlick.ex = oben + 70
                    gtKlick.ay = ptRecht1.ey : gtKlick.ey = ptRecht1.ay
                End If

                ' Lever: from 70 right of the centre back to 5 left of it, 14 high. Here ax is
                ' larger than ex.
                ptRecht2.ax = oben + 70 : ptRecht2.ay = verschieb + 7 : ptRecht2.ex = oben - 5 : ptRecht2.ey = verschieb - 7
            End If

        End If

        '---
        csFehlerzeile = csFehlr

    End Sub

    '******************************************************************************
    ' * Function / Sub : SKO_IAANS_Bldinnen                       Datum: 04.12.07
    ' *
    ' * Beschreibung   : Subroutine zum Speichern der Ansicht des Ausgewählten
    ' *                  Blendrahmens
    ' *
    ' *
    '******************************************************************************
    Public Sub SKO_IAANS_Bldinnen(ByRef piDurchlauf As Short,
                                   ByRef piIdx As Short,
                                   ByRef ptGesamt As echtkoord,
                                   ByRef peUmdreh As Single,
                                   ByRef ptPkopf As pufferheader,
                                   ByRef BS0bld() As Tblendrahmen,
                                   ByRef BS0felds() As Tfeldseite)
        ' Draws the inner line of frame piIdx, with optional outline and exchange parts, on layer
        ' laa. laa is 1002 in pass 1 and 11002 in pass 2.
        Const NSUB As Integer = 6049018

        Dim i As Short
        Dim zv As Short
        Dim zn As Short
        Dim zd As Short
        Dim zw As Short
        Dim zi As Short
        Dim zk As Short
        Dim zm As Short
        Dim laa As Short
        Dim verb As Boolean
        Dim vtyp As String = String.Empty
        Dim ptGriff As New echtkoord
        Dim ptUmriss(1) As UmrissSeite
        Dim csFehlr As Integer = csFehlerzeile
        csFehlerzeile = NSUB

        '-------------------------------------------------------------------------------
        '--- Init

        Utility.Initialize(ptUmriss)

        ' verb records that IAANS_FluegelSuchen found no sash. zi counts the visible stretches it
        ' writes to schnitt.
        verb = False
        zi = 0
        Dim schnitt(1) As echtkoord
        Utility.Initialize(schnitt)
        Dim wTeil(1) As Short

        '----------------
        '--- Wendeteile vorhanden...
        laa = ((piDurchlauf - 1) * 10000) + 1002

        If BS0bld(piIdx).kurs = "9" Then
            ' Direction "9" turns the line into a single point, at aussen.ax plus the width on the
            ' outer y.
            ptGriff.ax = BS0bld(piIdx).aussen.ax + BS0bld(piIdx).breite : ptGriff.ay = BS0bld(piIdx).aussen.ay
            ptGriff.ex = ptGriff.ax : ptGriff.ey = ptGriff.ay
        Else
            ptGriff = BS0bld(piIdx).innen.Clone()

            ' When this frame's jz character has its low bit clear and
            ' ALLG_RolladenMuellersFaehig() is true, each line end is pulled back to the exchange
            ' parts of a neighbouring frame whose jz low bit is set.
            If (Asc_C(BS0bld(piIdx).jz) And 1) = 0 And ALLG_RolladenMuellersFaehig() Then
                zv = Vorgaengerbld(piIdx, 1, BS1bld)
                If (Asc_C(BS0bld(zv).jz) And 1) = 1 Then
                    ' STDK_Wechselteile sets zk to the part count. The predecessor's last part,
                    ' wTeil(zk), moves the line start.
                    zk = 0
                    STDK_Wechselteile(zv, zk, wTeil, BSstpz(1).iAnzTbl, BSteiltbl)
                    ' Directions 1 and 5 move y and 3 and 7 move x, adding or subtracting the part
                    ' width. A part at outer y 200 with width 60 gives 260 for "1" and 140 for
                    ' "5".
                    Select Case BS0bld(piIdx).kurs
                        Case "1" : ptGriff.ay = BSblaustlg(wTeil(zk)).aussen.ay + BSblaustlg(wTeil(zk)).breite 'NACH DEN ROLLLADENBLENDRAHMEN
                        Case "3" : ptGriff.ax = BSblaustlg(wTeil(zk)).aussen.ax + BSblaustlg(wTeil(zk)).breite 'vlnr damit die breite berechnet werden kann
                        Case "5" : ptGriff.ay = BSblaustlg(wTeil(zk)).aussen.ay - BSblaustlg(wTeil(zk)).breite
                        Case "7" : ptGriff.ax = BSblaustlg(wTeil(zk)).aussen.ax - BSblaustlg(wTeil(zk)).breite
                    End Select
                End If

                zn = Nachfolgerbld(piIdx, 1, BS1bld)
                If (Asc_C(BS0bld(zn).jz) And 1) = 1 Then
                    zk = 0
                    ' wTeil is cleared so no part left from the predecessor is used. The
                    ' successor's first part moves the line end.
                    ReDim wTeil(1)
                    STDK_Wechselteile(zn, zk, wTeil, BSstpz(1).iAnzTbl, BSteiltbl)
                    Select Case BS0bld(piIdx).kurs
                        Case "1" : ptGriff.ey = BSblaustlg(wTeil(1)).aussen.ay - BSblaustlg(wTeil(1)).breite 'NACH DEN ROLLLADENBLENDRAHMEN aber von UNTEN!
                        Case "3" : ptGriff.ex = BSblaustlg(wTeil(1)).aussen.ax - BSblaustlg(wTeil(1)).breite 'vlnr damit die breite berechnet werden kann
                        Case "5" : ptGriff.ey = BSblaustlg(wTeil(1)).aussen.ay + BSblaustlg(wTeil(1)).breite
                        Case "7" : ptGriff.ex = BSblaustlg(wTeil(1)).aussen.ax + BSblaustlg(wTeil(1)).breite
                    End Select
                End If
            End If

            ' LgZugabeBld returns the adjusted inner line and fills zm outline points. When zd >
            ' 0, SKO_Umriss draws that outline on the same layer.
            zm = 0
            ReDim ptUmriss(1)
            Utility.Initialize(ptUmriss)

            ptGriff = LgZugabeBld("I", piIdx, ptGriff, zm, ptUmriss, zd)

            If zd > 0 Then
                SKO_Umriss(zm, ptUmriss, laa, ptGesamt, peUmdreh, ptPkopf)
            End If
        End If

        '----------------------------
        '--- Fluegel vorhanden...
        IAANS_FluegelSuchen(piDurchlauf, BS0bld(piIdx).bldueb, "B", piIdx, ptGriff, BS0bld(piIdx).sTypER, BS0bld(piIdx).ptr, BS0bld(piIdx).kurs, BS0bld(piIdx).kurs, zi, schnitt, BS0bld, BS0felds, True)

        ' -1 means no sash covers the frame, and schnitt(1) holds the whole line. It is drawn as
        ' one stretch, and verb remembers the case for the "9" type choice.
        If zi = -1 Then
            zi = 1
            verb = True
        End If

        ' Frames whose jz low bit is set draw the segments of their own exchange parts that meet
        ' the visible stretches, as straight lines. All other frames draw each stretch with the
        ' frame type.
        If (Asc_C(BS0bld(piIdx).jz) And 1) > 0 And ALLG_RolladenMuellersFaehig() Then
            '--- Sockel ausgeben?

            Dim neueSchnitte(1) As echtkoord
            Utility.Initialize(neueSchnitte)

            SKO_IAANS_Bldinnen_Wteile(piIdx, zi, schnitt, zw, neueSchnitte)
            For i = 1 To zw
                SKO_LinieBogenKreis(ptGesamt, peUmdreh, 1, laa, 0, "l", 0, neueSchnitte(i), 0.0, ptPkopf, 0.0)
            Next i
        Else
            For i = 1 To zi
                ' A "9" frame that has a sash in front is drawn with type "i". Otherwise the type
                ' is sTypER followed by the direction, drawn with the frame's arc and eBreiteER.
                If BS0bld(piIdx).kurs = "9" And Not verb Then
                    vtyp = "i"
                Else
                    vtyp = BS0bld(piIdx).sTypER & BS0bld(piIdx).kurs
                End If
                SKO_LinieBogenKreis(ptGesamt, peUmdreh, 1, laa, 0, vtyp, BS0bld(piIdx).ptr, schnitt(i), BS0bld(piIdx).eBreiteER, ptPkopf, 0.0)
            Next i
        End If

        '---
        csFehlerzeile = csFehlr
    End Sub

    Public Sub SKO_IAANS_Bldinnen_Wteile(ByRef piIdx As Short, ByRef piAnzSicht As Short, ByRef ptSicht() As echtkoord, ByRef piAnz As Short, ByRef ptAusgabe() As echtkoord)

        ' Collects the outline segments of frame piIdx's exchange parts that meet any visible
        ' stretch in ptSicht(1..piAnzSicht), and returns them in ptAusgabe(1..piAnz).
        Const NSUB As Integer = 6049020

        Dim x As Short
        Dim i As Short
        Dim m As Short
        Dim n As Short
        Dim anzWT As Short
        Dim anfang As Short
        Dim ende As Short
        Dim ptWTei As New echtkoord
        Dim ptSchnitt As New echtkoord
        Dim ptUmriss(1) As UmrissSeite

        Dim csFehlr As Integer = csFehlerzeile
        csFehlerzeile = NSUB

        Utility.Initialize(ptUmriss)

        ' Output starts empty. With piAnzSicht 0, no segment is added.
        piAnz = 0
        ReDim ptAusgabe(1)
        Utility.Initialize(ptAusgabe)

        '--- Wendeteile holen
        Dim wTeil(1) As Short
        ' anzWT is the number of exchange parts. wTeil holds their indexes into BSblaustlg.
        STDK_Wechselteile(piIdx, anzWT, wTeil, BSstpz(1).iAnzTbl, BSteiltbl)

        ' The global flag is set while the part outlines are built and cleared after the loop.
        Publicg.gtSchalter.bWechselProfil = True

        For i = 1 To anzWT
            n = 0
            ReDim ptUmriss(1)
            Utility.Initialize(ptUmriss)
            ' Fills ptUmriss(1..n) with the outline points of part wTeil(i).
            UMRI_Blendrahmen(1, 1, wTeil(i), BSblaustlg, BS1prs, BS1averb, BS1akverb, BS1zverb, n, ptUmriss, True, False, False, False, False)
            ' The first part skips its last segment (n-1→n) and the last part skips its first
            ' (1→2). Middle parts keep all segments, and a single part follows the first rule.
            ' With n = 5, the first part uses segment ends 2..4 and the last part uses 3..5.
            If i = 1 Then
                anfang = 2 : ende = n - 1
            ElseIf i = anzWT Then
                anfang = 3 : ende = n
            Else
                anfang = 2 : ende = n
            End If

            For x = anfang To ende
                ptWTei.ax = ptUmriss(x - 1).ePx : ptWTei.ay = ptUmriss(x - 1).ePy
                ptWTei.ex = ptUmriss(x).ePx : ptWTei.ey = ptUmriss(x).ePy

                ' Segments are turned so that ay/ax is the lower end and ey/ex the upper one. The
                ' overlap tests below depend on this.
                If ptWTei.ax = ptWTei.ex Then
                    'senkrechte Linie
                    If ptWTei.ey < ptWTei.ay Then
                        Swap(ptWTei.ax, ptWTei.ex) : Swap(ptWTei.ay, ptWTei.ey)
                    End If
                Else
                    'waagrechte line
                    If ptWTei.ex < ptWTei.ax Then
                        Swap(ptWTei.ax, ptWTei.ex) : Swap(ptWTei.ay, ptWTei.ey)
                    End If
                End If

                If piAnzSicht > 0 Then
                    ' The first visible stretch decides, for all stretches, whether overlap is
                    ' checked in y (vertical) or in x.
                    If ptSicht(1).ax = ptSicht(1).ex Then
                        'Teilungslinie vertikal 
                        For m = 1 To piAnzSicht
                            ptSchnitt = ptWTei.Clone()
                            ' A segment is added whole, not trimmed, when its y range meets the
                            ' stretch's: y 100..300 against 250..600 is kept. A segment that meets
                            ' several stretches is added once for each.
                            If ptWTei.ay <= Maximum(ptSicht(m).ay, ptSicht(m).ey) Then
                                ptSchnitt.ay = ptWTei.ay
                                If ptWTei.ey >= Minimum(ptSicht(m).ay, ptSicht(m).ey) Then
                                    ptSchnitt.ey = ptWTei.ey
                                    piAnz = piAnz + 1
                                    ReDim Preserve ptAusgabe(piAnz)
                                    Utility.Initialize(ptAusgabe)
                                    ptAusgabe(piAnz) = ptSchnitt.Clone()
                                End If
                            End If
                        Next m
                    Else
                        'Teilungslinie horizontal
                        For m = 1 To piAnzSicht
                            ptSchnitt = ptWTei.Clone()
                            ' Same overlap rule in x for horizontal stretches.
                            If ptWTei.ax <= Maximum(ptSicht(m).ax, ptSicht(m).ex) Then
                                ptSchnitt.ax = ptWTei.ax
                                If ptWTei.ex >= Minimum(ptSicht(m).ax, ptSicht(m).ex) Then
                                    ptSchnitt.ex = ptWTei.ex
                                    piAnz = piAnz + 1
                                    ReDim Preserve ptAusgabe(piAnz)
                                    Utility.Initialize(ptAusgabe)
                                    ptAusgabe(piAnz) = ptSchnitt.Clone()
                                End If
                            End If
                        Next m
                    End If
                End If
            Next x
        Next i
        Publicg.gtSchalter.bWechselProfil = False

        '--- zurück
        csFehlerzeile = csFehlr
    End Sub

    Public Sub SKO_IAANS_Bldverbindung(ByRef piAp As Short, ByRef piAktion As Short, ByRef piElement As Short, ByRef piDurchlauf As Short, ByRef psBldUeb As String, ByRef piAnzNr As Short, ByRef piZwNr() As Short, ByRef psTyp As String, ByRef piBogPtr As Short, ByRef ptKoord As echtkoord, ByRef peBreite As Single, ByRef ptGesamt As echtkoord, ByRef peUmdreh As Single, ByRef ptPkopf As pufferheader, ByRef BS0bld() As Tblendrahmen, ByRef BS0felds() As Tfeldseite, Optional ByVal pbMitSchnittFluegel As Boolean = True)

        ' Draws one frame connection line, optionally trimmed by sashes, on layer piElement with
        ' action piAktion.
        Const NSUB As Integer = 6049022

        Dim bogptr As Short
        Dim bogobptr As Short
        Dim verbtyp As String = String.Empty

        Dim csFehlr As Integer = csFehlerzeile
        csFehlerzeile = NSUB


        ' Action 14 in program 1 with bit 8 of merkmal5 set draws nothing.
        If piAktion = 14 And xiProgramm = 1 And (Asc_C(CSaftmerk.merkmal5) And 8) = 8 Then
            csFehlerzeile = csFehlr
            Exit Sub
        End If

        '----------------
        '--- Bogen aktiv?
        If piBogPtr > 0 Then
            ' A new arc slot from BOG_zeigerholen takes a copy of arc piBogPtr, with the radius
            ' shifted by peBreite: outward for type "a", inward otherwise. Radius 500 and width 60
            ' give 560 or 440. Without an arc, bogptr stays 0 and the line is drawn straight.
            bogobptr = -1
            bogptr = BOG_zeigerholen(bogobptr)
            BSbogen(bogptr) = BSbogen(piBogPtr).Clone()
            If psTyp = "a" Then
                BSbogen(bogptr).radius = BSbogen(piBogPtr).radius + peBreite
            Else
                BSbogen(bogptr).radius = BSbogen(piBogPtr).radius - peBreite
            End If
        End If

        ' The copy goes into the ByRef parameter, so no reassignment there reaches the psTyp used
        ' for drawing.
        verbtyp = psTyp

        '--- Fluegel suchen...
        If pbMitSchnittFluegel Then
            ' May shorten ptKoord in place, down to a single point when sashes cover it fully.
            SKO_IAANS_Bldverbindung_SchnittFluegel(piAp, piDurchlauf, psBldUeb, bogptr, verbtyp, ptKoord, piAnzNr, piZwNr, BS0bld, BS0felds)
        End If

        ' The type code gets a "Q" suffix, and the new arc, if any, is drawn.
        SKO_LinieBogenKreis(ptGesamt, peUmdreh, piAktion, piElement, 0, psTyp & "Q", bogptr, ptKoord, 0.0, ptPkopf, 0.0)

        ' The copied arc is flagged "F" once it has been drawn.
        If bogptr > 0 Then BSbogen(bogptr).kz = "F"c

        '---
        csFehlerzeile = csFehlr
    End Sub

    '******************************************************************************
    ' * SKO_IAANS_Bldverbindung_SchnittFluegel
    ' * Cuts a frame connection line (ptKoord, type psTyp with arc piBogPtr) back to the part
    ' * that no visible sash covers. The sashes are searched as for the frame inner line
    ' * (IAANS_FluegelSuchen) on each frame piZwNr(1..piAnzNr). The longest visible stretch is
    ' * left in ptKoord; if the sashes cover the whole line, ptKoord shrinks to its start point
    ' * so nothing visible is drawn. piAp (connection point) is not needed for the cut.
    '******************************************************************************
    Public Sub SKO_IAANS_Bldverbindung_SchnittFluegel(ByRef piAp As Short, ByRef piDurchlauf As Short, _
                                                      ByRef psBldUeb As String, ByRef piBogPtr As Short, _
                                                      ByRef psTyp As String, ByRef ptKoord As echtkoord, _
                                                      ByRef piAnzNr As Short, ByRef piZwNr() As Short, _
                                                      ByRef BS0bld() As Tblendrahmen, ByRef BS0felds() As Tfeldseite)
        Const NSUB As Integer = 6049024
        Dim csFehlr As Integer = csFehlerzeile
        csFehlerzeile = NSUB

        Dim j As Short, k As Short
        Dim anz As Short
        Dim kurs As String
        Dim kz As String
        Dim laenge As Single, besteLaenge As Single
        ' aktuell holds the line as trimmed so far, so each later entry searches only what the
        ' earlier ones left.
        Dim aktuell As echtkoord = ptKoord.Clone()

        For j = 1 To piAnzNr
            ' The loop stops at the first index past the array's end, even if piAnzNr is larger.
            If piZwNr Is Nothing OrElse j > UBound(piZwNr) Then Exit For
            If piZwNr(j) <= 0 Then Continue For
            Dim sicht(1) As echtkoord
            Utility.Initialize(sicht)
            anz = 0
            ' Numbers above 1000 stand for mullions (1000 + profile number, as SKO_IAANS_Pfosten
            ' builds them) and are searched in all four directions. Frames are searched in their
            ' own direction.
            If piZwNr(j) > 1000 Then
                kz = "P"
                kurs = "1357"
            Else
                kz = "B"
                kurs = BS0bld(piZwNr(j)).kurs.ToString()
            End If
            IAANS_FluegelSuchen(piDurchlauf, psBldUeb, kz, piZwNr(j), aktuell, psTyp, piBogPtr, _
                                kurs, kurs, anz, sicht, BS0bld, BS0felds, True)
            If anz = -1 Then Continue For ' no sash in front of this frame
            If anz = 0 Then
                ' completely covered
                aktuell.ex = aktuell.ax : aktuell.ey = aktuell.ay
                Exit For
            End If
            ' Strict > keeps the first of equal lengths. Stretches 120, 340 and 340 leave the
            ' second.
            besteLaenge = -1.0F
            For k = 1 To anz
                laenge = AbstandAnachB(sicht(k).ax, sicht(k).ay, sicht(k).ex, sicht(k).ey)
                If laenge > besteLaenge Then
                    besteLaenge = laenge
                    aktuell = sicht(k).Clone()
                End If
            Next k
        Next j

        ' With piAnzNr 0, or no sash in front of any entry, ptKoord returns unchanged.
        ptKoord = aktuell
        csFehlerzeile = csFehlr
    End Sub

    '******************************************************************************
    ' * SKO_IAANS_Pfosten
    ' * Inner view of a mullion/meeting stile: the two sight lines ptPrsSx(1) (left) and
    ' * ptPrsSx(2) (right) of profile piPrsNr are drawn where no visible sash covers them,
    ' * on the inner-view layer of the pass (as SKO_IAANS_Bldinnen).
    '******************************************************************************
    Public Sub SKO_IAANS_Pfosten(ByRef piDurchlauf As Short, ByRef piPrsNr As Short, _
                                 ByRef ptPrsSx() As echtkoord, ByRef ptGesamt As echtkoord, _
                                 ByRef peUmdreh As Single, ByRef ptPkopf As pufferheader, _
                                 ByRef BS0bld() As Tblendrahmen, ByRef BS0prs() As Tprs, _
                                 ByRef BS0felds() As Tfeldseite)
        Const NSUB As Integer = 6049026
        Dim csFehlr As Integer = csFehlerzeile
        csFehlerzeile = NSUB

        Dim k As Short, m As Short
        Dim anz As Short
        ' 1000 + profile number marks a mullion for IAANS_FluegelSuchen, the same rule
        ' SKO_IAANS_Bldverbindung_SchnittFluegel tests with > 1000.
        Dim zwNr As Short = CShort(1000 + piPrsNr)
        ' Same layer formula as SKO_IAANS_Bldinnen: 1002 in pass 1.
        Dim laa As Short = CShort(((piDurchlauf - 1) * 10000) + 1002)
        Dim bldueb As String = CStr(BS0prs(piPrsNr).bldueb)

        ' At most two sight lines, fewer if ptPrsSx is shorter.
        For k = 1 To 2
            If k > UBound(ptPrsSx) Then Exit For
            Dim sicht(1) As echtkoord
            Utility.Initialize(sicht)
            anz = 0
            ' "P1" or "P2" tells the search which sight line this is. The line is straight, has no
            ' arc and is checked in all four directions.
            IAANS_FluegelSuchen(piDurchlauf, bldueb, "P" & CStr(k), zwNr, ptPrsSx(k), "l", 0S, _
                                "1357", "", anz, sicht, BS0bld, BS0felds, True)
            ' anz 0 (fully covered) skips the loop, so nothing is drawn for that line.
            If anz = -1 Then anz = 1 ' no sash: slot 1 holds the whole line
            For m = 1 To anz
                SKO_LinieBogenKreis(ptGesamt, peUmdreh, 1, laa, 0, "l", 0, sicht(m), 0.0, ptPkopf, 0.0)
            Next m
        Next k

        csFehlerzeile = csFehlr
    End Sub

End Module
