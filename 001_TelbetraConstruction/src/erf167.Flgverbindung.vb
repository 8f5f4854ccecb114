' Draws parts of a sectional sketch: sash connections, fillings, coupled frames, bars and vents.
' Each routine reads the shared tables (BSfeldueb, BSglas, BSspr, BSvent and others) and turns
' them into start/end coordinates, with an arc record where needed. It passes them to
' SKO_LinieBogenKreis or SKO_schraffur, together with an element offset that mostly depends on the
' pass number piDurchlauf. Arc slots come from BOG_zeigerholen, are filled before drawing and are
' marked kz "F" after the draw call. Every routine saves the global csFehlerzeile, sets its own
' code and puts the saved value back before each exit.
Imports Telbetra.Construction.Types
Imports Telbetra.Construction.Utility

Partial Public Module erf167
    '***********************************************************************
    Public Sub SKO_flgverbindung(ByRef piInd As Short, ByVal psKz As String, ByRef piFeldNr As Short, ByRef ptGesamt As Types.echtkoord, ByRef peUmdreh As Single, ByRef ptPkopf As Types.pufferheader, ByRef BS0felds() As Types.Tfeldseite, ByRef BS0averb() As Types.Taverbindung, ByRef BS0akverb() As Types.Takverbindung)
        '***********************************************************************
        'Function....: Einzelne Verbindungen der Ansicht der fl.aussen einzeichnen
        'Beschreibung: 
        'Aufrufliste : SKO_Skizze()
        '
        'Rückgabe...:
        'Änderungen.:
        '***********************************************************************
        Dim i, j, s2 As Short
        Dim bflgaussensichtbar As Boolean

        '---------------------------------------------------Beginn der Prozedur
        Dim iFehlerzeile As Integer = csFehlerzeile
        ' The caller's csFehlerzeile is kept in iFehlerzeile and restored at the end, so the
        ' routine's code is only active while it runs.
        csFehlerzeile = 6050032

        ' The visibility flag is computed once for the field and then handed unchanged to every
        ' SKO_flgeinzelverb call in the walk below.
        bflgaussensichtbar = erf010.IAANS_FluegelAussenSichtbar(piFeldNr)

        '------------------------------------------------Erstes Feld ermitteln
        s2 = BSfeldueb(piFeldNr).fptr(piInd)
        ' The walk starts at the side that fptr(piInd) names and records it in s2. Each pass draws
        ' at most one connection: the standing one from vbptr(2) of side i, otherwise the lying
        ' one from vbptr(1) of its successor j. It also passes bit 16 or bit 8 of the matching kz.
        ' The loop stops only when the successor chain comes back to s2.
        i = s2

        ' With bit 2 of kz set, the start moves one successor further. s2 is moved with it, so the
        ' walk still ends after exactly one circuit from the new start.
        If (Asc_C(BS0felds(i).kz) And 2) = 2 Then
            'Einzelfeldrahmen
            'DP-476 Bei Einzelfeld wird auf das Feld weitergesprungen, da der Zwischenrahmen sonst nicht gefunden wird
            i = Nachfolgerflg(i, 2, BS0felds, False)   'Nachfolgefeld mit Spiegelflg suchen
            s2 = i                              'Rücksprungpunkt festlegen
        End If

        '----------------------------------------------------Flügel Element aufnehmen
        Do
            '------------------------------------------------Nachfolgefeld suchen
            j = Nachfolgerflg(i, 2, BS0felds, False)
            '------------------------------------------------Vorzeichen ermitteln
            If BS0felds(i).vbptr(2) > 0 Then
                'Stehende Verbindung 
                SKO_flgeinzelverb(bflgaussensichtbar, piInd, psKz, i, j, "0", BS0felds(i).vbptr(2), Asc_C(BS0felds(i).kz) And 16, ptGesamt, peUmdreh, ptPkopf, BS0felds, BS0averb, BS0akverb)
            ElseIf BS0felds(j).vbptr(1) > 0 Then
                'Liegende Verbindung
                SKO_flgeinzelverb(bflgaussensichtbar, piInd, psKz, i, j, "0", BS0felds(j).vbptr(1), Asc_C(BS0felds(j).kz) And 8, ptGesamt, peUmdreh, ptPkopf, BS0felds, BS0averb, BS0akverb)
            End If

            'j := Vorgänger hat eine Verbindung
            'Nächstes Element suchen
            i = j
        Loop Until (i = s2)

        ' Restores the caller's error-line code; the early Exit paths in the other routines do the
        ' same before leaving.
        csFehlerzeile = iFehlerzeile
    End Sub

    '+++++ Änderungen 2009
    '***********************************************************************
    Public Sub SKO_fuellung(ByRef pbVerbund As Boolean, ByRef piFeldNr As Short, ByRef ptGesamt As Types.echtkoord, ByRef peUmdreh As Single, ByRef ptPkopf As Types.pufferheader)
        '***********************************************************************
        'Function....: Falls ein Verbund vorliegt die Füllung einmalig zeichnen
        'Beschreibung: 
        'Aufrufliste : SKO_uebers
        '
        'Rückgabe...:
        'Änderungen.: 04.06.2002
        '***********************************************************************
        Dim iGr, i, flgkz As Short
        Dim sSkizze As String

        '---------------------------------------------------Beginn der Prozedur
        Dim iFehlerzeile As Integer = csFehlerzeile
        ' Own error-line code for this routine, replaced again at the end.
        csFehlerzeile = 6050034

        ' Start from an empty sketch text; it is overwritten for each valid filling before it is
        ' tested.
        sSkizze = String.Empty
        ' The compound case reads the second fill list of the field and draws under group 23400.
        ' The single case reads the first list under group 3400.
        If pbVerbund Then
            flgkz = 2
            iGr = 23400
        Else
            flgkz = 1
            iGr = 3400
        End If

        '-------------------------------------------------------Füllungen suchen
        i = BSfeldueb(piFeldNr).gptr(flgkz)

        ' A gptr of zero means the field has no fillings, so nothing is drawn.
        If i > 0 Then
            Dim h As Short
            ' h keeps the entry point. The wptr links are followed until they return to h, so each
            ' filling in the ring is visited once.
            h = i
            Do
                ' Only fuptr values from 1 to BSz.fuell are looked up. Other entries are skipped,
                ' but the walk still moves on through wptr.
                If BSglasupd(i).fuptr > 0 And BSglasupd(i).fuptr <= BSz.fuell Then
                    'Füllung/Scheibe vorhanden
                    If (Asc_C(CSaftmerk.merkmal5) And 32) = 32 Then

                        '++++++++++++++++++++++Flügelfüllung (innen hohl gerahmt)
                        'oder Flügelschraffur
                        sSkizze = FLLG_HoleGlasSkizze(1, BSglasupd(i).fuptr)
                    Else
                        '++++++++++++++++++++++++Flügelscheibe
                        sSkizze = FLLG_HoleGlasSkizze(2, BSglasupd(i).fuptr)
                    End If

                    ' Plain string comparison against a run of spaces of the same length. Text
                    ' that sorts above it is drawn; an empty or all-blank sketch is not.
                    If sSkizze > Space(Len(sSkizze)) Then
                        ' The hatch fills the klick region of the same glass entry, under the
                        ' group number chosen above.
                        SKO_schraffur(ptGesamt, peUmdreh, iGr, BSglas(i).klick, sSkizze, ptPkopf)
                    End If
                End If
                'naechste Füllung suchen

                i = BSglas(i).wptr
            Loop Until i = h
        End If

        ' Restore the caller's error-line code.
        csFehlerzeile = iFehlerzeile
    End Sub
    '****************

    '***********************************************************************
    Public Sub SKO_IAANS_Flgverbindung(ByRef pbFluegelSichtbar As Boolean, ByRef pbHolz As Boolean, ByRef piFall As Short, ByRef piSchnNr As Short, ByVal psTyp As String, ByRef piBogPtr As Short, ByRef ptKoord As Types.echtkoord, ByRef peBreite As Single, ByRef piAktion As Short, ByRef piElement As Short, ByRef ptGesamt As Types.echtkoord, ByRef peUmdreh As Single, ByRef ptPkopf As Types.pufferheader, ByRef BS0felds() As Types.Tfeldseite)
        '***********************************************************************
        'Function....: Absetzung des Fluegels wegen flgverbindung berechnen
        'Beschreibung: 
        'Aufrufliste : SKO_Skizze()
        '
        'Rückgabe...:
        'Änderungen.: 06.04.2004
        '                        Nach neunmal Kundenkontakt
        '***********************************************************************
        Dim k(2) As Short
        Dim i, s3 As Short
        Dim ibo, iModus As Short

        Dim einstand As Single
        Dim sta_ende_flg, sta_ende_rahmen As Single

        Dim u2(2), v2(2), t, t5(2), t6(2), s5(2), s6(2) As Single
        Dim lt, lt5(2), lt6(2) As Short
        Dim x, y, st As Short

        '---------------------------------------------------Beginn der Prozedur
        Dim iFehlerzeile As Integer = csFehlerzeile
        ' Own error-line code; it is restored both on the early exit and at the end.
        csFehlerzeile = 6050036

        '//DP-467
        If piAktion = 14 And xiProgramm = 1 And (Asc_C(CSaftmerk.merkmal5) And 8) = 8 Then
            ' For action 14 in program 1, with bit 8 of merkmal5 set, nothing is drawn; the
            ' error-line code is restored before leaving.
            csFehlerzeile = iFehlerzeile
            Exit Sub
        End If

        ' When the sash is visible, the outline is drawn directly with the original arc and width
        ' peBreite. Otherwise an offset edge is built first and drawn with width 0.
        If pbFluegelSichtbar Then
            SKO_LinieBogenKreis(ptGesamt, peUmdreh, piAktion, piElement, 0, psTyp & "Q", piBogPtr, ptKoord, peBreite, ptPkopf, 0)
        Else

            '-------------------------------------------------Bogen für Absetzung
            If piBogPtr > 0 Then
                ' Mode -1 is passed to BOG_zeigerholen to obtain the arc slot that will hold the
                ' offset arc.
                iModus = -1
                ibo = BOG_zeigerholen(iModus)
                ' The new slot starts as a Clone of the arc at piBogPtr. Only its radius is
                ' changed below.
                BSbogen(ibo) = BSbogen(piBogPtr).Clone
                ' Type "a" widens the radius by peBreite and every other type narrows it. For
                ' example, radius 500 with width 60 gives 560 for "a" and 440 otherwise.
                If psTyp = "a" Then
                    BSbogen(ibo).radius = BSbogen(piBogPtr).radius + peBreite
                Else
                    BSbogen(ibo).radius = BSbogen(piBogPtr).radius - peBreite
                End If
            Else

                ' Arc index 0 makes the offset edge a straight line.
                ibo = 0
            End If

            '---------------------------------------------Linie für Absetzung bzw.
            '                                              Schnittkante nach aussen
            '-----------------------------------------------Einstand Fluegel holen
            If pbHolz Then
                ' The sash inset for side piSchnNr comes from the wood variant when pbHolz is set,
                ' otherwise from STDK_EinstandFluegel.
                einstand = STDH_EinstandFluegel(piSchnNr)
            Else
                einstand = STDK_EinstandFluegel(piSchnNr, False, False, False, False)
            End If

            ' Both cases call Verschiebungsschnitt with the same data in swapped order. In case 1
            ' the field side (shifted by einstand) comes first and the current edge second; in the
            ' other case the current edge comes first.
            If piFall = 1 Then
                '-----------------------------Fall 1 : Verbindung unterhalb aktiv
                If Verschiebungsschnitt(" ", BS0felds(piSchnNr).typ, BS0felds(piSchnNr).kurs, BS0felds(piSchnNr).aussen, BS0felds(piSchnNr).ptr, einstand, psTyp, "1", ptKoord, ibo, 0, 0, u2, v2, st, k) = 1 Then
                    'LK wird nur als Boolean genutzt u2=ex v2=ey
                    ptKoord.ex = u2(1)
                    ' Only on a result of 1 is the end point replaced by the first intersection in
                    ' u2/v2. The start point always stays as passed in.
                    ptKoord.ey = v2(1)
                End If

            Else

                '--------------------------------------Fall 2 : Verbindung aktiv
                If Verschiebungsschnitt(" ", psTyp, "1", ptKoord, ibo, 0, BS0felds(piSchnNr).typ, BS0felds(piSchnNr).kurs, BS0felds(piSchnNr).aussen, BS0felds(piSchnNr).ptr, einstand, 0, u2, v2, st, k) = 1 Then
                    'LK wird nur als Boolean genutzt u2=ex v2=ey
                    ptKoord.ex = u2(1)
                    ' Same end-point update as in case 1, applied when the swapped call returns 1.
                    ptKoord.ey = v2(1)
                End If
            End If
            ' Width 0 is passed because the offset is already contained in the arc radius and the
            ' trimmed end point.
            SKO_LinieBogenKreis(ptGesamt, peUmdreh, piAktion, piElement, 0, psTyp & "Q", ibo, ptKoord, 0, ptPkopf, 0)
            If ibo > 0 Then
                ' The temporary arc slot is marked "F" once it has been drawn.
                BSbogen(ibo).kz = "F"c
            End If

        End If


        ' Restore the caller's error-line code.
        csFehlerzeile = iFehlerzeile
    End Sub

    '+++++ Änderungen 2009
    '***********************************************************************
    Public Sub SKO_Kopplung(ByRef piDurchlauf As Short, ByRef ptGesamt As Types.echtkoord, ByRef peUmdreh As Single, ByRef ptPkopf As Types.pufferheader, ByRef BS0kzkpu As Short, ByRef BS0koppueb() As Types.Tkopplungueberblick, ByRef BS0koppteil() As Types.Tkopplungteil, ByRef BS0koppkoord() As Types.Tkopplungkoordinaten)
        '***********************************************************************
        'Function....: Verbreiterungsskizze der gekoppelten Rahmen zeichnen
        'Beschreibung: 
        '   Aufrufliste : SKO_skizze()
        '
        'Rückgabe...:
        'Änderungen.:
        '***********************************************************************
        '--------------------------------------------------------Dim 
        Dim iz, ik, idz As Short
        Dim Offset As Short

        '---------------------------------------------------Beginn der Prozedur
        Dim iFehlerzeile As Integer = csFehlerzeile
        ' Own error-line code for this routine.
        csFehlerzeile = 6050038

        ' The offset is computed in Int32 and then narrowed to Short. Pass 1 gives 6001 and pass 2
        ' gives 7001.
        Offset = CType((CType(piDurchlauf, Int32) - 1) * 1000 + 6001, Short)
        ' Visits coupling overview entries 1 to BS0kzkpu.
        For ik = 1 To BS0kzkpu
            ' Parts of coupling ik occupy indices tptr to tptr+anzt-1. Only tptr+2 to tptr+anzt-2
            ' are drawn. For example, tptr 10 and anzt 5 draw parts 12 and 13, and anzt 4 draws
            ' part 12 only.
            If BS0koppueb(ik).anzt > 3 Then
                'Es sind Teile in der Kopplung vorhanden
                For iz = BS0koppueb(ik).tptr + 2 To BS0koppueb(ik).tptr + BS0koppueb(ik).anzt - 2
                    ' Each part draws the straight line stored in lkoord of its kptr coordinate
                    ' record.
                    SKO_LinieBogenKreis(ptGesamt, peUmdreh, 1, Offset, 0, "l", 0, BS0koppkoord(BS0koppteil(iz).kptr).lkoord, 0, ptPkopf, 0)
                Next
            End If
        Next

        ' Restore the caller's error-line code.
        csFehlerzeile = iFehlerzeile
    End Sub
    '+++++ Änderungen 2009
    '***********************************************************************
    Public Sub SKO_KopplungUmr(ByRef piDurchlauf As Short, ByRef ptGesamt As Types.echtkoord, ByRef peUmdreh As Single, ByRef ptPkopf As Types.pufferheader, ByRef BS0z As Types.Tzaehler, ByRef BS0zwbld() As Types.Tzwblendrahmen, ByRef BS0bldupd() As Types.Trahmenupdate, ByRef BS0kz As Types.Tkpzaehler, ByRef BS0koppueb() As Types.Tkopplungueberblick, ByRef BS0koppteil() As Types.Tkopplungteil, ByRef BS0koppkoord() As Types.Tkopplungkoordinaten, ByRef BS0koppfeld() As Types.Tkopplungfeld)
        '***********************************************************************
        'Function....: Verbreiterungsskizze der gekoppelten Rahmen zeichnen
        'Beschreibung: 
        '   Aufrufliste : SKO_skizze()
        '
        'Rückgabe...:
        'Änderungen.:30.12.2008 falsche Teilelage bei Durchlauf=2
        '***********************************************************************
        '--------------------------------------------------------Dim 
        Dim bUmrissSeite() As Types.UmrissSeite
        Dim ik, ia, idz, ibo, iz, iger, Offset As Short
        Dim sta As Types.echtkoord
        Dim bg As Short
        Dim sta_ende As Single


        '---------------------------------------------------Beginn der Prozedur
        Dim iFehlerzeile As Integer = csFehlerzeile
        ' Own error-line code for this routine.
        csFehlerzeile = 6050040

        ReDim bUmrissSeite(1)
        Initialize(bUmrissSeite)

        ' Same pass-dependent offset as SKO_Kopplung: 6001 for pass 1 and 7001 for pass 2.
        Offset = CType((CType(piDurchlauf, Int32) - 1) * 1000 + 6001, Short)
        For ik = 1 To BS0kz.kpu
            ' This variant draws parts tptr+1 to tptr+anzt-2. For example, tptr 10 and anzt 4
            ' gives parts 11 and 12.
            If BS0koppueb(ik).anzt > 2 Then
                'Es sind Teile in der Kopplung vorhanden
                For iz = BS0koppueb(ik).tptr + 1 To BS0koppueb(ik).tptr + BS0koppueb(ik).anzt - 2
                    ' bg is cleared so that it holds only the side count that UMRI_Kopplung
                    ' reports for this part.
                    bg = 0

                    ' The side array is rebuilt for every part, so sides from the previous part
                    ' cannot be drawn again.
                    ReDim bUmrissSeite(1)
                    Initialize(bUmrissSeite)

                    UMRI_Kopplung(1, piDurchlauf, ik, iz, BS0z, BS0zwbld, BS0bldupd, BS0koppueb, BS0koppteil, BS0koppkoord, BS0koppfeld, bg, bUmrissSeite)

                    ' Each side runs from the end point of its predecessor yVorg to its own end
                    ' point.
                    For idz = 1 To bg
                        sta.ax = bUmrissSeite(bUmrissSeite(idz).yVorg).ePx
                        sta.ay = bUmrissSeite(bUmrissSeite(idz).yVorg).ePy
                        sta.ex = bUmrissSeite(idz).ePx
                        sta.ey = bUmrissSeite(idz).ePy

                        'Bogen
                        If bUmrissSeite(idz).sTyp <> "l" Then
                            ' Any side not of type "l" gets a fresh arc slot filled with the
                            ' centre and radius of that side.
                            ibo = BOG_zeigerholen(0)
                            BSbogen(ibo).mpx = bUmrissSeite(idz).eMpx
                            BSbogen(ibo).mpy = bUmrissSeite(idz).eMpy
                            BSbogen(ibo).radius = bUmrissSeite(idz).eRad
                        Else
                            ' Line sides use arc index 0.
                            ibo = 0
                        End If

                        ' The side type is drawn with the "Q" suffix, as for the sash offset
                        ' edges.
                        SKO_LinieBogenKreis(ptGesamt, peUmdreh, 1, Offset, 0, bUmrissSeite(idz).sTyp.ToString & "Q", ibo, sta, 0, ptPkopf, 0)
                        If ibo > 0 Then
                            ' Mark the used arc slot "F" after drawing.
                            BSbogen(ibo).kz = "F"c
                        End If
                    Next idz

                Next
            End If
        Next

        ' Restore the caller's error-line code.
        csFehlerzeile = iFehlerzeile
    End Sub
    '**************


    '***********************************************************************
    Public Function SKO_rechtesFeld(ByRef piFeldNr As Short) As Boolean
        '***********************************************************************
        'Function....: 
        'Beschreibung: Feld wird mit maximalen Rang im jeweiligen Horizontalschnitt
        '              geprüft und auf gleichen Rang durchsucht. True, wenn es 
        '              kein Feld mit mehr als den gleichen Rang gibt
        'Aufrufliste : SKO_skizze() SKO_sprosse SKO_Vents
        '
        'Rückgabe...:
        'Änderungen.: 01.12.2008 Programmschleife oben entfernt
        '***********************************************************************

        '--------------------------------------------------------Dim 
        Dim if1, maxrang As Short
        Dim bterminate As Boolean

        '---------------------------------------------------Beginn der Prozedur
        Dim iFehlerzeile As Integer = csFehlerzeile
        ' Own error-line code; the early exit below restores it as well.
        csFehlerzeile = 6050042
        ' A field of rank 1 returns False at once.
        If (Asc_C(BSfeldueb(piFeldNr).rang)) = 1 Then
            SKO_rechtesFeld = False
            csFehlerzeile = iFehlerzeile
            Exit Function
        End If

        ' maxrang starts at 1, so with no other field on the same level any rank of 2 or more
        ' returns True.
        maxrang = 1
        ' All other fields with the same ebene value are scanned for their highest rang.
        For if1 = 1 To BSz.feldueb  'im gleichen horizontalschnitt
            If piFeldNr <> if1 Then
                If BSfeldueb(if1).ebene = BSfeldueb(piFeldNr).ebene Then
                    If Asc_C(BSfeldueb(if1).rang) > maxrang Then
                        maxrang = Asc_C(BSfeldueb(if1).rang)
                    End If
                End If
            End If
        Next
        ' Ranks are compared as Asc_C values. For example, if the others have 2 and 3, own rank 3
        ' gives True and own rank 2 leaves the default False.
        If (Asc_C(BSfeldueb(piFeldNr).rang) >= maxrang) Then
            SKO_rechtesFeld = True
        End If
        ' Restore the caller's error-line code.
        csFehlerzeile = iFehlerzeile
    End Function
    '++++++++++++++++++++
    '***********************************************************************
    Public Sub SKO_sprosse(ByRef psKz As String, ByRef piDurchlauf As Short, ByRef pbVerbund As Boolean, ByRef piFeldNr As Short, ByRef ptGesamt As Types.echtkoord, ByRef peUmdreh As Single, ByRef ptPkopf As Types.pufferheader)
        '***********************************************************************
        'Function....: Sprosse in der sektionalen Ansicht zeichnen
        'Beschreibung: 
        'Aufrufliste : SKO_Skizze()
        '
        'Rückgabe...:
        'Änderungen.: 03.02.2011 Dp-254
        '             22.01.2009 DP-372, Skizzen der Pakete, wo kein Rahmen im 
        '             Horizont liegt.
        '***********************************************************************
        '-----------------------------------------------------------------------Dim
        Dim isp, i, itout, ioff, isk, radioff, isub, ibo, SprNr, drueck As Short
        Dim Offset, addign As Short
        Dim sprosse_licht, sprosse_innen As Single
        Dim verb_begin, verb_ende, rahmen_begin, rahmen_ende, einstand As Single
        Dim prhl As Short

        Dim klKoord As Types.echtkoord

        '-----------------
        Dim asUmrissSeiten() As Types.UmrissSeite
        Dim AnzahlLinks As Short
        Dim addALR As Short     'Neu Segeln bei Bogen
        Dim ialr As Short     'Neu Segeln bei Bogen
        Dim xpos As Short     'Neu Segeln bei Bogen
        '-----------------

        '---------------------------------------------------Beginn der Prozedur
        Dim iFehlerzeile As Integer = csFehlerzeile
        ' Own error-line code for this routine.
        csFehlerzeile = 6050044

        ReDim asUmrissSeiten(1)
        Initialize(asUmrissSeiten)

        ' The compound case selects bars with bit 32 of kz set and offset 20000. Otherwise bars
        ' with that bit clear are selected, with offset 0 for pass 1 and 10000 for pass 2.
        If pbVerbund = True Then
            prhl = 32
            Offset = 20000
        Else
            prhl = 0
            Offset = CType((CType(piDurchlauf, Int32) - 1) * 10000, Short)
        End If

        For isp = 1 To BSz.sprosse
            'Offset=20000, wenn Verbund, ansonsten Offset=Flügel,
            If BSspr(isp).kz <> "F" And (Asc_C(BSspr(isp).kztyp) And 64) = 0 AndAlso Asc_C(Left(BSspr(isp).feldnr.ToString(), 1)) = piFeldNr AndAlso (Asc_C(BSspr(isp).kz) And 32) = prhl Then
                SprNr = ALLG_SprossenTyp(isp)
                ' psKz "M" draws every bar type. "O" leaves out types 3 and 6. Any other psKz
                ' draws none.
                If psKz = "M" Or (psKz = "O" And SprNr <> 3 And SprNr <> 6) Then
                    ' The sub-offset depends on the bar type. Type 3 uses 4201 and type 6 uses
                    ' 3201. Others use 1201 when bit 64 of the field's hz is set, otherwise 2201.
                    Select Case SprNr
                        Case 3
                            'DK
                            radioff = 4201
                        Case 6
                            'Quersprosse
                            radioff = 3201
                        Case Else
                            If (Asc_C(BSfeldueb(piFeldNr).hz) And 64) = 64 Then
                                'Oberlicht DP-315 bei M und Oberlicht unterschiedliche Asicht
                                radioff = 1201
                            Else
                                radioff = 2201
                            End If
                    End Select

                    ' For example, type 6 in pass 2 without compound gives 10000+3201 = 13201.
                    ' Type 3 in the compound case gives 24201.
                    ioff = Offset + radioff
                    ' Pass 2 uses the stored outline in gtSprUmr when the bar has one, and
                    ' otherwise its two stored sides.
                    If piDurchlauf = 2 Then
                        '-----------------------------------------------------Sprosse im Profil
                        AnzahlLinks = BSspr(isp).iAnzAlu
                        If AnzahlLinks > 0 Then
                            ' The array is sized to the side count. The sides are copied from
                            ' gtSprUmr starting at iPtrAlu.
                            ReDim asUmrissSeiten(AnzahlLinks)
                            Initialize(asUmrissSeiten)
                            For i = 1 To AnzahlLinks
                                asUmrissSeiten(i) = gtSprUmr(BSspr(isp).iPtrAlu + i - 1)
                            Next
                            'abfrage auf bogen aussenlinien
                            '13.11.2008 abfrage auf i>1 I=1 wird nicht segeln
                            If AnzahlLinks > 0 Then
                                ' From side 2 onward, each long side takes the opposite of side
                                ' 1's type: "a" becomes "i" and "i" becomes "a". Other types are
                                ' left unchanged.
                                For i = 1 To AnzahlLinks
                                    If i > 1 Then
                                        If asUmrissSeiten(i).bLaengsSeite Then
                                            If asUmrissSeiten(1).sTyp = "a"c Then
                                                asUmrissSeiten(i).sTyp = "i"c
                                            ElseIf asUmrissSeiten(1).sTyp = "i"c Then
                                                asUmrissSeiten(i).sTyp = "a"c
                                            End If
                                        End If
                                    End If
                                Next
                            End If


                            For i = 1 To AnzahlLinks
                                ' Each side runs from its predecessor's end point (yVorg) to its
                                ' own end point.
                                klKoord.ax = asUmrissSeiten(asUmrissSeiten(i).yVorg).ePx
                                klKoord.ay = asUmrissSeiten(asUmrissSeiten(i).yVorg).ePy
                                klKoord.ex = asUmrissSeiten(i).ePx
                                klKoord.ey = asUmrissSeiten(i).ePy
                                If asUmrissSeiten(i).sTyp <> "l" Then
                                    ' Non-line sides get a fresh arc slot with the centre and
                                    ' radius of that side.
                                    ibo = BOG_zeigerholen(0)
                                    BSbogen(ibo).mpx = asUmrissSeiten(i).eMpx
                                    BSbogen(ibo).mpy = asUmrissSeiten(i).eMpy
                                    BSbogen(ibo).radius = asUmrissSeiten(i).eRad
                                End If
                                ' Unlike the frame outlines, the side type is passed without the
                                ' "Q" suffix.
                                SKO_LinieBogenKreis(ptGesamt, peUmdreh, 1, ioff, 0, asUmrissSeiten(i).sTyp & "", ibo, klKoord, 0, ptPkopf, 0)
                                If ibo > 0 Then
                                    BSbogen(ibo).kz = "F"c
                                End If
                            Next
                        Else
                            ' Without a stored outline, the bar's two sides are drawn from typ,
                            ' ptrbogen and seiteLiRe at index 1 and 2.
                            SKO_LinieBogenKreis(ptGesamt, peUmdreh, 1, ioff, 0, BSspr(isp).typ(1).Value, BSspr(isp).ptrbogen(1), BSspr(isp).seiteLiRe(1), 0, ptPkopf, 0)
                            SKO_LinieBogenKreis(ptGesamt, peUmdreh, 1, ioff, 0, BSspr(isp).typ(2).Value, BSspr(isp).ptrbogen(2), BSspr(isp).seiteLiRe(2), 0, ptPkopf, 0)
                        End If
                    Else
                        ' In other passes, bars with bit 16 or 32 of kztyp set get their outline
                        ' from UMRI_Sprosse. Each side is drawn as a straight line, even where it
                        ' came from an arc.
                        If (Asc_C(BSspr(isp).kztyp) And 48) > 0 Then
                            '-----------------------------------------------Sprosse mit Bogen
                            AnzahlLinks = 0
                            ReDim asUmrissSeiten(1)
                            Initialize(asUmrissSeiten)
                            ' UMRI_Sprosse fills the side array and sets AnzahlLinks. With a count
                            ' of 0 the loop below draws nothing.
                            UMRI_Sprosse(isp, AnzahlLinks, asUmrissSeiten, False, 0, False)

                            For i = 1 To AnzahlLinks
                                klKoord.ax = asUmrissSeiten(asUmrissSeiten(i).yVorg).ePx
                                klKoord.ay = asUmrissSeiten(asUmrissSeiten(i).yVorg).ePy
                                klKoord.ex = asUmrissSeiten(i).ePx
                                klKoord.ey = asUmrissSeiten(i).ePy
                                SKO_LinieBogenKreis(ptGesamt, peUmdreh, 1, ioff, 0, "l", 0, klKoord, 0, ptPkopf, 0)
                            Next
                        Else
                            'Seiten oben und unten bei Sprosse im Flügel
                            SKO_LinieBogenKreis(ptGesamt, peUmdreh, 1, ioff, 0, BSspr(isp).typ(1).Value, BSspr(isp).ptrbogen(1), BSspr(isp).seiteLiRe(1), 0, ptPkopf, 0)
                            SKO_LinieBogenKreis(ptGesamt, peUmdreh, 1, ioff, 0, BSspr(isp).typ(2).Value, BSspr(isp).ptrbogen(2), BSspr(isp).seiteLiRe(2), 0, ptPkopf, 0)
                        End If
                    End If
                End If
            End If
        Next isp

        ' Restore the caller's error-line code.
        csFehlerzeile = iFehlerzeile
    End Sub

    '***********************************************************************
    Public Sub SKO_Vents(ByVal piDurchlauf As Short, ByRef ptGesamt As Types.echtkoord, ByRef peUmdreh As Single, ByRef ptPkopf As Types.pufferheader)
        '***********************************************************************
        'Function....: Vents der sektionalen Ansicht zeichnen
        'Beschreibung: 
        'Aufrufliste : SKO_Skizze()
        '
        'Rückgabe...:
        'Änderungen.:
        '***********************************************************************
        '-----------------------------------------------------------------------Dim
        Dim ive, Offset, i, ite, ik As Short
        Dim bGeschlossen As Boolean
        Dim kl, ka As Types.echtkoord

        '+++++ Umrissdaten
        Dim bUmrissSeite() As Types.UmrissSeite
        Dim AnzahlLinks As Short
        '****************

        '---------------------------------------------------Beginn der Prozedur
        Dim iFehlerzeile As Integer = csFehlerzeile
        ' Own error-line code for this routine.
        csFehlerzeile = 6050046

        For i = 1 To BSz.iVent
            ' The offset depends on iWas and the pass. Values 4 and 5 give 1001 or 11001; 8 and 9
            ' give 1002 or 11002; 15 gives 2002 or 12002. Any other iWas keeps the offset from the
            ' previous vent.
            Select Case BSvent(i).iWas
                Case 4, 5
                    Offset = CType((CType(piDurchlauf, Int32) - 1) * 10000 + 1001, Short)
                Case 8, 9
                    Offset = CType((CType(piDurchlauf, Int32) - 1) * 10000 + 1002, Short)
                Case 15
                    '+++++ immer Zarge
                    Offset = CType((CType(piDurchlauf, Int32) - 1) * 10000 + 2002, Short)
                    '****************
            End Select

            ' A fresh side array with counter ite at 0 is used for every vent.
            ReDim bUmrissSeite(1)
            ite = 0

            ' The four corner points tPunkt(0) to tPunkt(3) are appended as straight sides.
            ' UMRI_ALLG_VorgKurs is called before yVorg and sKurs are read below.
            For ik = 0 To 3
                UMRI_SeiteAufnehmen(BSvent(i).tPunkt(ik).ePx, BSvent(i).tPunkt(ik).ePy, False, "l", 0, ite, bUmrissSeite, 0, 0, False, False)
            Next ik
            UMRI_ALLG_VorgKurs(False, ite, bUmrissSeite)


            'Alle Kurse überprüfen, geschlossen nur ohne Kurs 0, 2, 4 oder 6
            bGeschlossen = True
            ' Any side whose sKurs appears in "0246" clears bGeschlossen. Every side is still
            ' drawn from its predecessor's end point to its own.
            For ik = 1 To 4
                If InStr("0246", bUmrissSeite(ik).sKurs) > 0 Then
                    bGeschlossen = False
                End If
                kl.ax = bUmrissSeite(bUmrissSeite(ik).yVorg).ePx
                kl.ay = bUmrissSeite(bUmrissSeite(ik).yVorg).ePy
                kl.ex = bUmrissSeite(ik).ePx
                kl.ey = bUmrissSeite(ik).ePy
                SKO_LinieBogenKreis(ptGesamt, peUmdreh, 1, Offset, 0, "l", 0, kl, 0, ptPkopf, 0)

                ' ka collects a bounding box: side 1 sets it, and later sides lower the start
                ' values and raise the end values. For example, sides with ax 10 and 4 leave ka.ax
                ' at 4.
                If ik = 1 Then
                    ka.ax = kl.ax
                    ka.ex = kl.ex
                    ka.ay = kl.ay
                    ka.ey = kl.ey
                Else
                    ka.ax = Minimum(kl.ax, ka.ax)
                    ka.ay = Minimum(kl.ay, ka.ay)
                    ka.ex = Maximum(kl.ex, ka.ex)
                    ka.ey = Maximum(kl.ey, ka.ey)
                End If
            Next

            ' Hatching needs a closed outline and a non-empty sketch text. It uses offset 1400,
            ' and that value carries into the next vent if that vent's iWas matches no case.
            If bGeschlossen And SSvent(BSvent(i).iPtrVent).sSkizze > "" Then
                '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
                'mit schraffur
                Offset = 1400
                ' The hatch is clipped to the bounding box ka collected from the four sides.
                SKO_schraffur(ptGesamt, peUmdreh, Offset, ka, SSvent(BSvent(i).iPtrVent).sSkizze, ptPkopf)
                '******************************
            End If
        Next

        ' Restore the caller's error-line code.
        csFehlerzeile = iFehlerzeile
    End Sub
End Module
