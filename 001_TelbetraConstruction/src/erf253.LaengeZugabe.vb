Imports Telbetra.Construction.Types

Partial Public Module erf253

    Public Sub MBEV_Laenge_BldZugabe(ByVal piDurchlauf As Short, ByRef peZugabe As Single, ByRef piLage As Short, ByRef piIdx As Short, ByRef piPnr As Short, ByRef BS0koppteil() As Tkopplungteil, ByRef BS0koppkoord() As Tkopplungkoordinaten, ByRef BS0z As Tzaehler, ByRef BS0zwbld() As Tzwblendrahmen, ByRef BS0bldueb() As Tbldueberblick, ByRef BS0bld() As Tblendrahmen, ByRef BS0prs() As Tprs)
        'Bildet die Koordinaten einer gekoppelten Blendrahmen-Linie:
        'Koordinaten der Koppelleiste sind bereits berechnet
        'ACHTUNG: koppkoord.lkoord.alpha wird nicht definiert.

        Dim csTrace As Integer
        ' Keep the caller's trace value and set this routine's marker; it is put back before each
        ' exit.
        csTrace = csFehlerzeile
        csFehlerzeile = 6083040

        Dim iLsNr As Short
        Dim iKptr As Short
        Dim k As Short
        Dim iBlptr As Short
        Dim tPoint As New echtkoord
        Dim sS As String
        Dim sFSideTyp As String
        Dim sBlkurs As String
        Dim sTyp As String

        Dim pimmi As Short
        Dim piKind(2) As Short
        Dim pemmx(3) As Single
        Dim pemmy(3) As Single
        Dim ptLLeis As New echtkoord
        Dim ptRLeis As New echtkoord


        sS = String.Empty
        sFSideTyp = String.Empty
        Dim sSeite As String
        sSeite = String.Empty
        sBlkurs = String.Empty
        sTyp = String.Empty


        '1 ... ist dieser Block innenliegend?
        '=> So ja: dann keine Kürzung des Aussenrahmens durch Einfalzung des Innenrahmens
        '        => Blendlaenge wird in BLD_LaengeKreuzung festgelegt
        '2 ... ist dieser Block (eigentlich das "Bau"-Profil) gedreht?
        '=> So ja: dann Orientierung als M0, nach unten verlaufende Koppellinien
        '        => Blendlaenge wird in BLD_LaengeKreuzung festgelegt
        '3 ... ist es ein Leistenrahmen?
        '=> So ja: dann eine Verkürzung aber keine "Verlängerung!


        If (Asc_C(BS0prs(piPnr).kz) And 24) > 0 Then
            ' Mask 24 tests bits 8 and 16. Bit 8 gives L, bit 16 alone gives R, and with neither
            ' bit set the side is N.
            If (Asc_C(BS0prs(piPnr).kz) And 8) > 0 Then
                sSeite = "L"
            Else
                sSeite = "R"
            End If
        Else
            sSeite = "N"
        End If

        'Koppel-Tab-Ptr bilden:
        iKptr = BS0koppteil(piIdx).kptr

        '2010-03-12: erster Teil der krassen Änderungen - dies wird eine Instabilität geben, da
        ' weitere Routinen hiervon abhängig sind:
        ' Lsnr verwende ich nur noch dann, wenn sie < 1000 ist
        '

        'Block-Zwischen-Ptr lesen:
        iLsNr = BS0koppkoord(iKptr).lsnr(piLage)

        'Wenn rahmenseitige Aufdoppelung vorhanden ist, dann nix zu erledigen, iLsnr ist dann 0 oder 1000 + piPnr
        If iLsNr > 1000 Then
            ' The trace value is restored on this early exit as well; every exit path must do so.
            csFehlerzeile = csTrace
            Exit Sub
        End If


        '2015-09-29
        sTyp = BS0zwbld(iLsNr).typ
        ' iLsNr is used directly as an index into BS0zwbld; values above 1000 have already
        ' returned.
        sBlkurs = BS0zwbld(iLsNr).kurs
        iBlptr = BS0zwbld(iLsNr).ptr

        '2016-08-29: von hier zum BST fehlender Pendant:
        tPoint = BS0zwbld(iLsNr).aussen.Clone
        ' In the second pass, a frame found on the frame side replaces the type, course, pointer
        ' and outer point of the intermediate frame. When k is 0 the intermediate frame values
        ' stay.
        If piDurchlauf = 2 Then
            k = MBEV_AluAussenKopplungslinien_Rahmenseite(piLage, BS0koppkoord(iKptr).lsnr(piLage), 1000 + piPnr, iKptr, BS0z, BS0bldueb, BS0bld, BS0koppkoord)
            If k > 0 Then
                sTyp = BS0bld(k).typ
                sBlkurs = BS0bld(k).kurs
                iBlptr = BS0bld(k).ptr
                'vorher auskommentiert, nun doch nötig
                tPoint = BS0bld(k).aussen.Clone
            End If
        End If

        ' Both copies are taken before any write. The direction sS and the second call therefore
        ' still use the original strip coordinates after the first call has changed lkoord.
        ptLLeis = BS0koppkoord(iKptr).lkoord.Clone
        ptRLeis = BS0koppkoord(iKptr).rkoord.Clone
        sSeite = sSeite & CStr(piLage)
        ' The side letter plus the layer gives "L1" to "N2". A layer other than 1 or 2 matches no
        ' case and leaves the coordinates unchanged.
        Select Case sSeite

            Case "L1", "R1", "N1"
                'Neigungswinkel der Nebenkoppelleistenlinien bilden
                sS = Richtung(ptLLeis.ax, ptLLeis.ay, ptLLeis.ex, ptLLeis.ey)

                ' In layer 1 the frame data come first and the strip line second, and the result
                ' moves the start point. Layer 2 passes them in reverse order and moves the end
                ' point. Only index 1 of pemmx and pemmy is read.
                Call Verschiebungsschnitt(" ", sTyp, sBlkurs, tPoint, iBlptr, -peZugabe, "l", sS, ptLLeis, 0, 0, 0, pemmx, pemmy, pimmi, piKind)
                ' Results are rounded to three decimals before they are stored.
                pemmx(1) = ALLG_Runden(pemmx(1), 3)
                pemmy(1) = ALLG_Runden(pemmy(1), 3)
                BS0koppkoord(iKptr).lkoord.ax = pemmx(1)
                BS0koppkoord(iKptr).lkoord.ay = pemmy(1)

                Call Verschiebungsschnitt(" ", sTyp, sBlkurs, tPoint, iBlptr, -peZugabe, "l", sS, ptRLeis, 0, 0, 0, pemmx, pemmy, pimmi, piKind)
                pemmx(1) = ALLG_Runden(pemmx(1), 3)
                pemmy(1) = ALLG_Runden(pemmy(1), 3)
                BS0koppkoord(iKptr).rkoord.ax = pemmx(1)
                BS0koppkoord(iKptr).rkoord.ay = pemmy(1)

            Case "L2", "R2", "N2" 'Blendëberstand an der Koppelleistenlinie messen:
                sS = Richtung(ptLLeis.ax, ptLLeis.ay, ptLLeis.ex, ptLLeis.ey)

                Call Verschiebungsschnitt(" ", "l", sS, ptLLeis, 0, 0, sTyp, sBlkurs, tPoint, iBlptr, -peZugabe, 0, pemmx, pemmy, pimmi, piKind)
                pemmx(1) = ALLG_Runden(pemmx(1), 3)
                pemmy(1) = ALLG_Runden(pemmy(1), 3)
                BS0koppkoord(iKptr).lkoord.ex = pemmx(1)
                BS0koppkoord(iKptr).lkoord.ey = pemmy(1)

                Call Verschiebungsschnitt(" ", "l", sS, ptRLeis, 0, 0, sTyp, sBlkurs, tPoint, iBlptr, -peZugabe, 0, pemmx, pemmy, pimmi, piKind)
                pemmx(1) = ALLG_Runden(pemmx(1), 3)
                pemmy(1) = ALLG_Runden(pemmy(1), 3)
                BS0koppkoord(iKptr).rkoord.ex = pemmx(1)
                BS0koppkoord(iKptr).rkoord.ey = pemmy(1)

        End Select

        csFehlerzeile = csTrace
    End Sub

    Public Sub MBEV_Laenge_BockAufdKurz(ByRef peZugabe As Single, ByRef piLage As Short, ByRef piPnr As Short, ByRef piEckNr As Short, ByRef piIdx As Short, ByRef BS0koppteil() As Tkopplungteil, ByRef BS0koppkoord() As Tkopplungkoordinaten, ByRef BS0z As Tzaehler, ByRef BS0prs() As Tprs, ByRef BS0aufdf() As Short, ByRef BS0aufd() As Taufdopplung, ByRef BS0iverb() As Tiverbindung, ByRef BS0zkverb() As Tzkverbindung)
        'jetzt kommt der Bock, bzw. eine Aufdopplung aber genau zentrisch auf den Mittelbock

        Dim csTrace As Integer
        csTrace = csFehlerzeile
        csFehlerzeile = 6083042

        Dim psSeite As String
        Dim piBZPtr As Short
        Dim psLkb As String

        psSeite = String.Empty
        ' Unlike MBEV_Laenge_BldZugabe, only bit 8 is tested, so a profile without it counts as R.
        ' There is no N case.
        If (Asc_C(BS0prs(piPnr).kz) And 8) > 0 Then
            psSeite = "L"
        Else
            psSeite = "R"
        End If

        psLkb = psSeite & CStr(piLage)

        ' For a layer other than 1 or 2, piBZPtr stays 0 and is passed on as 0.
        Select Case psLkb

            'Fall 1: die Sicht liegt rechts der Aufdopplung ==> Profil ist beidseitig Sicht
            '       ==> man muss beim Sitz- UND dem Sichtrahmen ggfs. Einfalzungen bilden:
            Case "L1", "R2"
                ' This routine takes zutr(2) for L1 and R2 directly. MBEV_Laenge_BockAufdLang
                ' takes zutr(1) instead and steps to its predecessor.
                piBZPtr = eckentab(piEckNr).zutr(2).nr
                'Fall 2: der umgekehrte
            Case "L2", "R1"
                piBZPtr = eckentab(piEckNr).zutr(1).nr
        End Select

        '2015-01-26
        Call MBEV_Laenge_AufdAussen(peZugabe, piLage, piIdx, piBZPtr, BS0koppteil, BS0koppkoord, BS0z, BS0aufdf, BS0aufd, BS0iverb, BS0zkverb)

        csFehlerzeile = csTrace
    End Sub


    Public Sub MBEV_Laenge_BockAufdLang(ByRef peZugabe As Single, ByRef piLage As Short, ByRef piPnr As Short, ByRef piEckNr As Short, ByRef piIdx As Short, ByRef BS0koppteil() As Tkopplungteil, ByRef BS0koppkoord() As Tkopplungkoordinaten, ByRef BS0z As Tzaehler, ByRef BS0zwbld() As Tzwblendrahmen, ByRef BS0prs() As Tprs, ByRef BS0aufdf() As Short, ByRef BS0aufd() As Taufdopplung, ByRef BS0iverb() As Tiverbindung, ByRef BS0zkverb() As Tzkverbindung)
        'jetzt kommt der Bock, bzw. eine rahmenseitige Verbindung aber genau zentrisch auf den Mittelbock
        'die Sicht liegt rechts der Aufdopplung ==> Profil ist beidseitig Sicht
        ': Einfalzungen bilden:

        Dim csTrace As Integer
        csTrace = csFehlerzeile
        csFehlerzeile = 6083044

        Dim piBZPtr As Short
        Dim psLkb As String
        Dim psSeite As String

        psSeite = String.Empty
        If (Asc_C(BS0prs(piPnr).kz) And 8) > 0 Then
            psSeite = "L"
        Else
            psSeite = "R"
        End If

        psLkb = psSeite & CStr(piLage)
        Select Case psLkb
            Case "L1", "R2"
                ' The corner entry is only a starting point. The frame actually used is its
                ' predecessor (L1, R2) or its successor (L2, R1).
                piBZPtr = eckentab(piEckNr).zutr(1).nr
                piBZPtr = Vorgaengerzwbld(piBZPtr, 2, BS0zwbld)

            Case "L2", "R1"
                piBZPtr = eckentab(piEckNr).zutr(2).nr
                piBZPtr = Nachfolgerzwbld(piBZPtr, 2, BS0zwbld)

        End Select


        '2015-01-26:
        Call MBEV_Laenge_AufdAussen(peZugabe, piLage, piIdx, piBZPtr, BS0koppteil, BS0koppkoord, BS0z, BS0aufdf, BS0aufd, BS0iverb, BS0zkverb)


        csFehlerzeile = csTrace
    End Sub


    Public Sub MBEV_Laenge_BockBldLang(ByRef peZugabe As Single, ByRef piLage As Short, ByRef piPnr As Short, ByRef piEckNr As Short, ByRef piIdx As Short, ByRef BS0koppteil() As Tkopplungteil, ByRef BS0koppkoord() As Tkopplungkoordinaten, ByRef BS0zwbld() As Tzwblendrahmen, ByRef BS0prs() As Tprs)
        'jetzt kommt der Bock, bzw. eine rahmenseitige Verbindung aber genau zentrisch auf den Mittelbock
        'die Sicht liegt rechts der Aufdopplung ==> Profil ist beidseitig Sicht
        ': Einfalzungen bilden:

        Dim csTrace As Integer
        csTrace = csFehlerzeile
        csFehlerzeile = 6083046

        Dim iKptr As Short
        Dim psSeite As String
        Dim piBZPtr As Short
        Dim psKurs As String
        Dim ptLLeis As New echtkoord
        Dim ptRLeis As New echtkoord
        Dim pimmi As Short
        Dim piKind(2) As Short
        Dim pemmx(3) As Single
        Dim pemmy(3) As Single
        Dim psLkb As String

        psSeite = String.Empty
        psKurs = String.Empty
        psLkb = String.Empty

        'Koppel-Tab-Ptr bilden:
        iKptr = BS0koppteil(piIdx).kptr

        If (Asc_C(BS0prs(piPnr).kz) And 8) > 0 Then
            psSeite = "L"
        Else
            psSeite = "R"
        End If

        ptLLeis = BS0koppkoord(iKptr).lkoord.Clone
        ptRLeis = BS0koppkoord(iKptr).rkoord.Clone

        ' Only the local copies are reversed, so that Richtung gives R the same direction as L.
        ' The stored lkoord and rkoord keep their orientation until the results are written back
        ' below.
        If psSeite = "R" Then
            'Fall(R): Drehen!
            Swap(ptLLeis.ax, ptLLeis.ex)
            Swap(ptLLeis.ay, ptLLeis.ey)
            Swap(ptRLeis.ax, ptRLeis.ex)
            Swap(ptRLeis.ay, ptRLeis.ey)
            'Case(L): Schon so gepolt
        End If


        'Neigungswinkel der Linie bilden
        psKurs = Richtung(ptLLeis.ax, ptLLeis.ay, ptLLeis.ex, ptLLeis.ey)

        psLkb = psSeite & CStr(piLage)
        Select Case psLkb

            Case "L1", "R2" 'die Sicht liegt rechts der Aufdopplung ==> Bilden
                piBZPtr = eckentab(piEckNr).zutr(1).nr
                piBZPtr = Vorgaengerzwbld(piBZPtr, 2, BS0zwbld)
                ' Record which intermediate frame this layer was built against.
                BS0koppkoord(iKptr).iZwNr(piLage) = piBZPtr

                'Parallele Linie bilden...
                Call Verschiebungsschnitt(" ", BS0zwbld(piBZPtr).typ, BS0zwbld(piBZPtr).kurs, BS0zwbld(piBZPtr).aussen, BS0zwbld(piBZPtr).ptr, -peZugabe, "l", psKurs, ptLLeis, 0, 0, 0, pemmx, pemmy, pimmi, piKind)
                pemmx(1) = ALLG_Runden(pemmx(1), 3)
                pemmy(1) = ALLG_Runden(pemmy(1), 3)

                'Linke Koppelleistenpunkt-Koordinaten neu feststellen
                If psLkb = "R2" Then
                    BS0koppkoord(iKptr).lkoord.ex = pemmx(1)
                    BS0koppkoord(iKptr).lkoord.ey = pemmy(1)
                Else
                    BS0koppkoord(iKptr).lkoord.ax = pemmx(1)
                    BS0koppkoord(iKptr).lkoord.ay = pemmy(1)
                End If

                'Parallele Linie bilden...
                Call Verschiebungsschnitt(" ", BS0zwbld(piBZPtr).typ, BS0zwbld(piBZPtr).kurs, BS0zwbld(piBZPtr).aussen, BS0zwbld(piBZPtr).ptr, -peZugabe, "l", psKurs, ptRLeis, 0, 0, 0, pemmx, pemmy, pimmi, piKind)
                pemmx(1) = ALLG_Runden(pemmx(1), 3)
                pemmy(1) = ALLG_Runden(pemmy(1), 3)

                'Rechte Koppelleistenpunkt-Koordinaten neu feststellen
                If psLkb = "R2" Then
                    BS0koppkoord(iKptr).rkoord.ex = pemmx(1)
                    BS0koppkoord(iKptr).rkoord.ey = pemmy(1)
                Else
                    BS0koppkoord(iKptr).rkoord.ax = pemmx(1)
                    BS0koppkoord(iKptr).rkoord.ay = pemmy(1)
                End If


            Case "L2", "R1" 'die Sicht liegt links der Aufdopplung ==> Bilden
                piBZPtr = eckentab(piEckNr).zutr(2).nr
                piBZPtr = Nachfolgerzwbld(piBZPtr, 2, BS0zwbld)
                BS0koppkoord(iKptr).iZwNr(piLage) = piBZPtr

                'Parallele Linie bilden...
                Call Verschiebungsschnitt(" ", "l", psKurs, ptLLeis, 0, 0, BS0zwbld(piBZPtr).typ, BS0zwbld(piBZPtr).kurs, BS0zwbld(piBZPtr).aussen, BS0zwbld(piBZPtr).ptr, -peZugabe, 0, pemmx, pemmy, pimmi, piKind)
                pemmx(1) = ALLG_Runden(pemmx(1), 3)
                pemmy(1) = ALLG_Runden(pemmy(1), 3)

                'Linke Koppelleistenpunkt-Koordinaten neu feststellen
                If psLkb = "L2" Then
                    BS0koppkoord(iKptr).lkoord.ex = pemmx(1)
                    BS0koppkoord(iKptr).lkoord.ey = pemmy(1)
                Else
                    BS0koppkoord(iKptr).lkoord.ax = pemmx(1)
                    BS0koppkoord(iKptr).lkoord.ay = pemmy(1)
                End If

                'Parallele Linie bilden...
                Call Verschiebungsschnitt(" ", "l", psKurs, ptRLeis, 0, 0, BS0zwbld(piBZPtr).typ, BS0zwbld(piBZPtr).kurs, BS0zwbld(piBZPtr).aussen, BS0zwbld(piBZPtr).ptr, -peZugabe, 0, pemmx, pemmy, pimmi, piKind)
                pemmx(1) = ALLG_Runden(pemmx(1), 3)
                pemmy(1) = ALLG_Runden(pemmy(1), 3)

                'Rechte Koppelleistenpunkt-Koordinaten neu feststellen
                If psLkb = "L2" Then
                    BS0koppkoord(iKptr).rkoord.ex = pemmx(1)
                    BS0koppkoord(iKptr).rkoord.ey = pemmy(1)
                Else
                    BS0koppkoord(iKptr).rkoord.ax = pemmx(1)
                    BS0koppkoord(iKptr).rkoord.ay = pemmy(1)
                End If


        End Select


        csFehlerzeile = csTrace
    End Sub


    Public Sub MBEV_Laenge_KoordLR(ByRef piWas As Short, ByRef piIdxEv() As Short, ByRef ptKoord() As echtkoord, ByRef piIdxUeb As Short, ByRef piAnz As Short, ByRef piWasEinz() As Short, ByVal psKurs As String, ByRef BS0koppteil() As Tkopplungteil, ByRef BS0koppkoord() As Tkopplungkoordinaten, ByRef BS0koppueb() As Tkopplungueberblick)
        ' piWas       i:was?
        ' piIdxEv(0)  i: idx in Koppelteil (-ile/Abschl)
        ' piIdxEv(1)  i: idx in Koppelteil (li   /Aucob)         =>      o:  Koord. li
        ' piIdxEv(2)  i: idx in Koppelteil (  re /   Aobc)        =>      o:        koord.re
        ' piIdxUeb    i: idx in Koppeluebersicht
        ' piAnz:      i: # der eigenen Briefkastenteile
        ' piWasEinz:  i: Was sind welche? Aufzählung 1..4
        ' psKurs     i: Kurs der Profilleiste, die li und re Punkte bestimmen
        ' BS0koppteil() i: AbschlussElement oder geschnittenes Element ist zu unterteilen

        Dim csTrace As Integer
        csTrace = csFehlerzeile
        csFehlerzeile = 6083048

        Dim piIdxTemp As Short

        Dim pimask As Short
        Dim i As Short
        Dim pemm As Single
        Dim pemmx As Single
        Dim pemmy As Single

        Dim piBKTptr As Short

        'Vorbereitungen
        piBKTptr = BS0koppueb(piIdxUeb).tptr

        'Vorbereitungen: Index auf Briefkasten-Teil in Abhängigkeit von was suchen:

        '    Rahmen um den BK: li obren
        Select Case piWas
            ' A part matches when it shares any bit with the mask: 4 accepts kinds 4 or 8, and 16
            ' accepts 16, 32 or 64. Any other piWas leaves pimask at 0, so nothing matches and
            ' ptKoord and piIdxEv stay as passed in.
            Case 4
                pimask = 12

                '   Flächen-Elementeteil
            Case 8
                pimask = 8

                '   Aufdopplung
            Case 16
                pimask = 112

                '   Rahmenseitige Kopplung
            Case 64
                pimask = 64
        End Select


        'Ideen: die Koordinaten der günstigen Punkte bilden:

        '   linker Punkt EvZu
        For i = 1 To piAnz
            If (piWasEinz(i) And pimask) > 0 Then

                ' The code treats the parts of one overview entry as stored one after another
                ' after tptr. The neighbours at piIdxTemp - 1 and + 1 are read on that basis.
                piIdxTemp = piBKTptr + i
                'Ev.Zu um ............ am linken ende
                pemm = BS0koppteil(piIdxTemp).eKoppl
                ' The left point is shifted by the part's own left coupling plus the right
                ' coupling of the part before it, unless it is the first part. Example: eKoppl 5
                ' and a previous ekoppr of 3 give pemm 8.
                If BS0koppteil(piIdxTemp).lfdnr > 1 Then pemm = pemm + BS0koppteil(piIdxTemp - 1).ekoppr


                'wenn pemm <> 0
                If pemm <> 0 Then
                    ' With no shift, the stored line is taken as it is and ParallelPunkt is not
                    ' called.
                    Call ParallelPunkt(psKurs, BS0koppkoord(BS0koppteil(piIdxTemp).kptr).lkoord, pemm, pemmx, pemmy, False)

                    ptKoord(1).ax = BS0koppkoord(BS0koppteil(piIdxTemp).kptr).lkoord.ax + pemmx
                    ptKoord(1).ay = BS0koppkoord(BS0koppteil(piIdxTemp).kptr).lkoord.ay + pemmy
                    ptKoord(1).ex = BS0koppkoord(BS0koppteil(piIdxTemp).kptr).lkoord.ex + pemmx
                    ptKoord(1).ey = BS0koppkoord(BS0koppteil(piIdxTemp).kptr).lkoord.ey + pemmy
                Else
                    ptKoord(1) = BS0koppkoord(BS0koppteil(piIdxTemp).kptr).lkoord.Clone
                End If
                piIdxEv(1) = piIdxTemp
                Exit For
            End If
        Next


        'rechter Punkt EvZu
        For i = piAnz To 1 Step -1
            If (piWasEinz(i) And pimask) > 0 Then
                ' This loop searches from the right for the last matching part. When only one part
                ' matches, both loops pick the same part.
                piIdxTemp = piBKTptr + i
                'Ev.Zu um ............ am rechten ende
                pemm = -BS0koppteil(piIdxTemp).ekoppr
                ' The right shift is negative: the part's own right coupling plus the next part's
                ' left coupling, unless it is the last part. Example: ekoppr 4 and a next eKoppl
                ' of 2 give pemm -6.
                If BS0koppteil(piIdxTemp).lfdnr < BS0koppueb(piIdxUeb).anzt Then pemm = pemm - BS0koppteil(piIdxTemp + 1).eKoppl


                'wenn pemm <> 0
                If pemm <> 0 Then
                    Call ParallelPunkt(psKurs, BS0koppkoord(BS0koppteil(piIdxTemp).kptr).rkoord, pemm, pemmx, pemmy, False)

                    ptKoord(2).ax = BS0koppkoord(BS0koppteil(piIdxTemp).kptr).rkoord.ax + pemmx
                    ptKoord(2).ay = BS0koppkoord(BS0koppteil(piIdxTemp).kptr).rkoord.ay + pemmy
                    ptKoord(2).ex = BS0koppkoord(BS0koppteil(piIdxTemp).kptr).rkoord.ex + pemmx
                    ptKoord(2).ey = BS0koppkoord(BS0koppteil(piIdxTemp).kptr).rkoord.ey + pemmy
                Else
                    ptKoord(2) = BS0koppkoord(BS0koppteil(piIdxTemp).kptr).rkoord.Clone
                End If
                piIdxEv(2) = piIdxTemp
                Exit For
            End If
        Next

        csFehlerzeile = csTrace
    End Sub

    '-----------------------------------------------
    '
    '-----------------------------------------------
    Public Sub MBEV_Laenge_PruefeKasten_Aufd(ByRef piDurchlauf As Short, ByRef ptRdaten As Datenausbldupdate, ByRef piZwNr As Short, ByRef piSchicht As Short, ByRef piLage As Short, ByRef piIdx As Short, ByRef BS0z As Tzaehler, ByRef BS0zwbld() As Tzwblendrahmen, ByRef BS0bldupd() As Trahmenupdate, ByRef BS0aufd() As Taufdopplung, ByRef BS0iverb() As Tiverbindung, ByRef BS0zkverb() As Tzkverbindung)
        Dim csTrace As Integer
        csTrace = csFehlerzeile
        csFehlerzeile = 6083050

        ' With a box present, records are changed only when a roller shutter licence exists,
        ' merkmal5 has bit 4 set and a roller shutter system is chosen. Otherwise nothing changes.
        If BSrollallg(1).iPtrKasten > 0 Then
            If (LicenseData.Instance.RollerShutterDetailProfile _
                Or LicenseData.Instance.RollerShutter) _
                And (Asc_C(CSaftmerk.merkmal5) And 4) = 4 _
                And CSaftmerk.iPtrRolladensystem > 0 Then
                ' Der Kasten ist wichtig, da wir da eine Nut für das Rollladengummi fräsen.
                If ptRdaten.ptr(1) = 8 Then
                    'Falls der Aufdoppelung nicht ins Kastenrahmen passt, dann dürfen wir da keine Nut fräsen:
                    If Not MBEV_Laenge_PruefeKasten_Aufd_SitzOk(piDurchlauf, piIdx, piLage, BS0aufd, BS0iverb, BS0zkverb) Then
                        'Den Satz löschen:
                        M_SatzUpdaten(piZwNr, piSchicht, piLage, 0, 0, BS0z, BS0bldupd)
                        ' The local data are reset to match the cleared record, so the caller sees
                        ' the same state.
                        ptRdaten.ptr(1) = 0
                        ptRdaten.breite = 0
                    End If
                ElseIf ptRdaten.ptr(1) <> 8 And ptRdaten.breite <> 0 Then
                    ' Die Kastenbreite auf 0 setzen.
                    M_SatzUpdaten(piZwNr, piSchicht, piLage, ptRdaten.ptr(1), 0, BS0z, BS0bldupd)
                    ' The local width follows the record, and the type in ptr(1) is kept.
                    ptRdaten.breite = 0
                End If
            End If
        Else
            ' Falls gar kein Kasten für die Routine vorhanden ist.
            If ptRdaten.ptr(1) = 8 Then
                'Den Satz löschen:
                M_SatzUpdaten(piZwNr, piSchicht, piLage, 0, 0, BS0z, BS0bldupd)
                ' Without any box, a type-8 record is cleared whether or not a licence is present.
                ptRdaten.ptr(1) = 0
                ptRdaten.breite = 0
            End If
        End If

        csFehlerzeile = csTrace
    End Sub


    '-----------------------------------------------
    ' Idee:     Ist der zu bildende Aufdopplungsteil links oder rechts mit dem Kasten verbunden.
    '           Falls der Aufdoppelung nicht ins Kastenrahmen passt, dann dürfen wir da keine Nut fräsen.
    '           Dies wird hier geprüft.
    '           Diese Routine liefert true, falls man die Aufdoppelung auf dem Aussenrahmen fräsen kann.
    '
    '-----------------------------------------------
    Public Function MBEV_Laenge_PruefeKasten_Aufd_SitzOk(ByRef piDurchlauf As Short, ByRef piIdx As Short, ByRef piLage As Short, ByRef BS0aufd() As Taufdopplung, ByRef BS0iverb() As Tiverbindung, ByRef BS0zkverb() As Tzkverbindung) As Boolean
        Dim csTrace As Integer
        csTrace = csFehlerzeile
        csFehlerzeile = 6083052

        Dim iAnzKastenbereiche As Short
        Dim i As Short
        Dim pemm As Single
        Dim ausaufd(2) As Aufdopplungsdaten
        Utility.Initialize(ausaufd)

        Dim piaZn(1) As Short
        Dim ausbereich(1) As Kastenbereich
        Utility.Initialize(ausbereich)

        ' The result defaults to True. Only pass 1 checks the seat; every other pass accepts.
        MBEV_Laenge_PruefeKasten_Aufd_SitzOk = True
        If piDurchlauf = 1 Then

            'Die Anzahl der Kastenbereiche links und rechts bestimmen:
            Call MBRO_SortierungRolladenbereiche(iAnzKastenbereiche, piaZn)
            Call MBRO_bestimmeKastenbereiche(iAnzKastenbereiche, piaZn, i, ausbereich, BS1prs, True)

            'Die Aufdopplungs-Parameter lesen:
            Dim retoverb As Boolean = True
            Call UMRI_Aufdopplung_DatenAusVerbindung(retoverb, piIdx, ausaufd, BS0aufd, BS0iverb, BS0zkverb)
            If CSaftmerk.material.IsWoodOrWoodAluminum Then
                ' The allowance pemm comes from the SSHaufd tables for wood and wood-aluminium,
                ' and otherwise via SSKhpv, SSKhp and SSKhpfakz.
                pemm = SSHaufdi(SSHaufd(BS0aufd(piIdx).stdptr).iPtr).eKoppl
            Else
                pemm = SSKhpfakz(SSKhp(SSKhpv(BS0aufd(piIdx).stdptr).iPtrHP).iPtrFalzKz(1)).eKpEkoppl
            End If


            ' Layer 2 fails when the point minus the allowance lies beyond eFuehrX(1) of region 1.
            ' Other layers fail when the point plus the allowance lies before eFuehrX(2) of region
            ' i, as i is left by the region call. Example: ePx(2) 100, pemm 10 and eFuehrX(1) 85
            ' give 90 > 85, so the result is False.
            If piLage = 2 Then
                If ausaufd(1).ePx(2) - pemm > ausbereich(1).eFuehrX(1) Then MBEV_Laenge_PruefeKasten_Aufd_SitzOk = False
            Else
                If ausaufd(1).ePx(2) + pemm < ausbereich(i).eFuehrX(2) Then MBEV_Laenge_PruefeKasten_Aufd_SitzOk = False
            End If
        End If

        csFehlerzeile = csTrace
    End Function

    '-----------------------------------------------
    ' Idee:     Ist das zu bildende Ev links oder rechts mit dem Kasten verbunden.
    '           Ist dies nur ein Durchreiheteil.
    '
    '-----------------------------------------------
    Public Sub MBEV_Laenge_PruefeKasten_Ev(ByRef ptRdaten As Datenausbldupdate, ByRef piPnr As Short, ByRef piIdx As Short, ByRef piLage As Short, ByRef piEckNr() As Short, ByRef BS0koppteil() As Tkopplungteil, ByRef BS0koppkoord() As Tkopplungkoordinaten, ByRef BS0z As Tzaehler, ByRef BS0zwbld() As Tzwblendrahmen, ByRef BS0bldupd() As Trahmenupdate)
        ' Der Kasten ist beim Ev nicht wichtig. Er wird nur für positionierungshilfe gebraucht.
        Dim csTrace As Integer
        csTrace = csFehlerzeile
        csFehlerzeile = 6083054

        Dim lNr As Short
        Dim iL As Char
        If BSrollallg(1).iPtrKasten > 0 Then
            ' Ein Kasten ist in dem Projekt vorhanden.
            If ptRdaten.ptr(1) <> 8 And ptRdaten.breite <> 0 Then
                lNr = BS0koppkoord(BS0koppteil(piIdx).kptr).lsnr(piLage)
                ' Only numbers below 1000 index BS0zwbld; frame-side entries are skipped.
                If lNr < 1000 Then
                    ' Assigning the course to a Char keeps only its first character, which InStr
                    ' then tests against 2, 3 and 4.
                    iL = BS0zwbld(lNr).kurs
                    ' Der kann nur an den Kasten an der Oberseite gekoppelt sein. Also L=2,3,4
                    If InStr("234", iL) > 0 Then
                        ' Der ist oberseitig. Den Kastent entfernen:

                        ' Nur wenn das System entsprechende Licenses hat, dann soll dies gemacht werden.
                        If (LicenseData.Instance.RollerShutterDetailProfile _
                            Or LicenseData.Instance.RollerShutter) _
                            And (Asc_C(CSaftmerk.merkmal5) And 4) = 4 _
                            And CSaftmerk.iPtrRolladensystem > 0 Then
                            ' The record keeps its type ptr(1); only the width goes to 0, both in
                            ' the record and locally.
                            Call L_SatzUpdaten(0, ptRdaten.ptr(1), 0, piPnr, BS0koppteil(piIdx).lfdnr, piEckNr(piLage), BS0z, BS0bldupd)
                            ptRdaten.breite = 0
                        End If
                    End If
                End If
            End If
        Else
            ' Dies heisst, dass es keinen Kasten gibt. Falls es einen Kastentyp gibt, ist dieser zu entfernen.
            If ptRdaten.ptr(1) = 8 Then
                ' Alles löschen.
                Call L_SatzUpdaten(0, 0, 0, piPnr, BS0koppteil(piIdx).lfdnr, piEckNr(piLage), BS0z, BS0bldupd)
                ' Without a box, a type-8 record is cleared with no licence check, and the local
                ' data follow.
                ptRdaten.ptr(1) = 0
                ptRdaten.breite = 0
            End If
        End If

        csFehlerzeile = csTrace
    End Sub

End Module
