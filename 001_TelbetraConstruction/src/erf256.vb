Option Strict Off
Option Explicit On
Imports Telbetra.Construction.Text
Imports Telbetra.Construction.Types

Public Module erf256

    Private Const klModul As Short = 6086 'IMPORTANT: DO NOT EDIT, correct value already set by renumbering, any change will be overwritten by renumbering
    Private Const klModulID As Integer = 6086000 'IMPORTANT: DO NOT EDIT, correct value already set by renumbering, any change will be overwritten by renumbering

    Private Const kiX As Short = 1
    Private Const kiY As Short = 2

    Public Sub MBPF_abstandaufLinie(ByRef psTyp As String, ByRef ptKoord As echtkoord, ByRef peMpx As Single, ByRef peMpy As Single, ByRef peRadius As Single, ByRef peAbstand As Single, ByRef peXs As Single, ByRef peYs As Single)
        Dim csFehlerzeilemerk As Integer

        Dim xp2 As Single
        Dim yp1, yp2 As Single
        Dim xp1 As Single
        Dim alpha, winkel As Single
        csFehlerzeilemerk = csFehlerzeile
        csFehlerzeile = 6086002

        If psTyp = "l" Then

            Call erfz13.Schnittkreislinie(ptKoord.ax, ptKoord.ay, ptKoord.ex, ptKoord.ey, ptKoord.ax, ptKoord.ay, peAbstand, xp1, yp1, xp2, yp2, 1, 0, 0, 0, 0, False, 0.01)

            If erfz01.PunktinStrecke(ptKoord.ax, ptKoord.ay, ptKoord.ex, ptKoord.ey, xp1, yp1, False, 0, False) Then
                peXs = xp1
                peYs = yp1
            Else
                peXs = xp2
                peYs = yp2
            End If
        Else
            alpha = erfz22.ALLG_Winkel("O", peMpx, peMpy, peMpx + 100, peMpy, ptKoord.ax, ptKoord.ay, 3.141593)
            If psTyp = "i" Then
                winkel = alpha - peAbstand / peRadius * 180 / 3.141593
            Else

                winkel = alpha + peAbstand / peRadius * 180 / 3.141593
            End If

            peXs = peMpx + Math.Cos(winkel * 3.141593 / 180) * peRadius
            peYs = peMpy + Math.Sin(winkel * 3.141593 / 180) * peRadius

        End If

        csFehlerzeile = csFehlerzeilemerk
    End Sub

    Public Sub MBPF_AuswertungA_Bock(ByRef piPnr As Short, ByRef ptKoord As echtkoord)

        Dim i As Short

        Dim csFehlerzeilemerk As Integer

        csFehlerzeilemerk = csFehlerzeile
        csFehlerzeile = 6086004

        If (erfz25.Asc_C(BS1prs(piPnr).kz) And 24) > 0 Then
            For i = 1 To BSiz.idpe
                If BSidpe(i).pnr = piPnr Then
                    If BSidpe(i).typ1 = "B" Then

                        Dim ZNr As Short
                        ZNr = BSidpe(i).snr1
                        If (erfz25.Asc_C(BS1prs(piPnr).kz) And 8) > 0 Then
                            ptKoord.ax = BS1zwbld(ZNr).aussen.ex
                            ptKoord.ay = BS1zwbld(ZNr).aussen.ey
                        Else
                            'A-Richtung
                            ptKoord.ax = BS1zwbld(ZNr).aussen.ax
                            ptKoord.ay = BS1zwbld(ZNr).aussen.ay
                        End If
                    End If
                    If BSidpe(i).typ2 = "B" Then

                        Dim ZNr As Short
                        ZNr = BSidpe(i).snr2
                        If (erfz25.Asc_C(BS1prs(piPnr).kz) And 8) > 0 Then
                            ptKoord.ax = BS1zwbld(ZNr).aussen.ax
                            ptKoord.ay = BS1zwbld(ZNr).aussen.ay
                        Else
                            'A-Richtung
                            ptKoord.ax = BS1zwbld(ZNr).aussen.ex
                            ptKoord.ay = BS1zwbld(ZNr).aussen.ey
                        End If
                    End If
                    Exit For
                End If
            Next
        End If
        csFehlerzeile = csFehlerzeilemerk
    End Sub

    Public Sub MBPF_AuswertungAEntlangSeite(ByRef piIdx As Short, ByRef piIdxEcke As Short, ByRef peXs As Single, ByRef peYs As Single, ByRef pbNochNichtRichtung() As Boolean, ByRef pbNochNichtAnfende() As Boolean, ByRef piFehler As Short)

        Dim indexval As Short
        Dim a As Single
        Dim rw As Single
        Dim radius As Single
        Dim x1 As Single
        Dim y1 As Single
        Dim art As String
        Dim alpha As Single
        Dim ersterIndex, zweiter As Short
        Dim c As New echtkoord

        Dim csFehlerzeilemerk As Integer

        Dim bpz As Short

        art = String.Empty

        csFehlerzeilemerk = csFehlerzeile
        csFehlerzeile = 6086006

        bpz = vsutab(piIdx).ecke(piIdxEcke).bznr
        If bpz > 100 Then
            bpz = bpz - 100
            'neuer Abstand als Pfosten auf Lage oder Höhe
            If pbNochNichtRichtung(bpz) Or pbNochNichtAnfende(bpz) Then
                piFehler = -1
                csFehlerzeile = csFehlerzeilemerk
                Exit Sub
            End If

            c.ax = BS1prs(bpz).koord.ax
            c.ay = BS1prs(bpz).koord.ay
            c.ex = BS1prs(bpz).koord.ex
            c.ey = BS1prs(bpz).koord.ey

            Call MBPF_AuswertungA_Bock(bpz, c)

            art = "l"
        Else

            c.ax = BS1zwbld(bpz).aussen.ax
            c.ay = BS1zwbld(bpz).aussen.ay
            c.ex = BS1zwbld(bpz).aussen.ex
            c.ey = BS1zwbld(bpz).aussen.ey


            ersterIndex = BS1zwbld(bpz).ptr
            art = BS1zwbld(bpz).typ.ToString()
            If art <> "l" Then
                x1 = BSbogen(ersterIndex).mpx
                y1 = BSbogen(ersterIndex).mpy
                radius = BSbogen(ersterIndex).radius
            End If
            'Ecke der Seite (Kreisbogen oder Kreis)
            If art = "k" Then
                If vsutab(piIdx).ecke(piIdxEcke).eckay <= bldraster(1).mpy Then
                    art = "i"
                Else
                    art = "a"
                End If
            End If
        End If

        If art = "l" Then
            a = erfz01.AbstandAnachB(c.ax, c.ay, c.ex, c.ey)

        Else
            'Abstand entlang Kreisbogen
            alpha = erfz15.BOG_oeffnungswinkel(art, BSbogen(ersterIndex).mpx, BSbogen(ersterIndex).mpy, c.ax, c.ay, c.ex, c.ey)

            a = radius * 3.141593 * alpha / 180
        End If


        'erstmal nur Werte
        indexval = InStr(vsutab(piIdx).ecke(piIdxEcke).mass(1).ToString(), "/")
        If indexval > 0 Then
            ersterIndex = StringTools.Val(Mid(vsutab(piIdx).ecke(piIdxEcke).mass(1).ToString(), indexval + 1))
            zweiter = StringTools.Val(Left(vsutab(piIdx).ecke(piIdxEcke).mass(1).ToString(), indexval - 1))
            rw = a * zweiter / ersterIndex
        Else
            rw = StringTools.Val(vsutab(piIdx).ecke(piIdxEcke).mass(1))
        End If


        If rw > a Then
            piFehler = 213
            csFehlerzeile = csFehlerzeilemerk
            Exit Sub
        End If

        'umdrehen
        If vsutab(piIdx).ecke(piIdxEcke).richtungAX = 5 Then
            rw = a - rw
        End If


        Call MBPF_abstandaufLinie(art, c, x1, y1, radius, rw, peXs, peYs)


        csFehlerzeile = csFehlerzeilemerk
    End Sub

    Public Sub MBPF_AuswertungAxy(ByRef piIdx As Short, ByRef piIdxEcke As Short, ByRef peXs As Single, ByRef peYs As Single, ByRef pbNochNichtRichtung() As Boolean, ByRef pbNochNichtAnfende() As Boolean, ByRef piFehler As Short)
        Dim ersterIndex As Short
        Dim csFehlerzeilemerk As Integer

        Dim bpz, bsz As Short


        Dim X1 As Single
        Dim Y1 As Single

        Dim xx As Short
        Dim yy As Short
        Dim x3 As Single

        Dim a As New echtkoord

        Dim smx, smy As Short

        Dim aufbau As Short

        Dim bx As Short
        Dim xval, w0x, w0y, w1x, w1y, rx1, rx2, ry1, ry2 As Single

        Dim anzSchnitt As Short
        Dim px, pxu As Boolean
        Dim yAchse As Short
        Dim xAchse As Short

        Dim minmax As echtkoord
        minmax = New echtkoord

        Dim art As String
        art = String.Empty
        Dim sitzstr As String
        sitzstr = String.Empty

        csFehlerzeilemerk = csFehlerzeile
        csFehlerzeile = 6086008

        bpz = vsutab(piIdx).ecke(piIdxEcke).bznr
        If bpz > 100 Then
            bpz = bpz - 100
            'neuer Abstand als Pfosten auf Lage oder Höhe
            If pbNochNichtRichtung(bpz) Or pbNochNichtAnfende(bpz) Then
                piFehler = -1
                csFehlerzeile = csFehlerzeilemerk
                Exit Sub
            End If

            a.ax = BS1prs(bpz).koord.ax
            a.ay = BS1prs(bpz).koord.ay
            a.ex = BS1prs(bpz).koord.ex
            a.ey = BS1prs(bpz).koord.ey

            Call MBPF_AuswertungA_Bock(bpz, a)

            art = "l"
            sitzstr = " "
        Else

            a.ax = BS1zwbld(bpz).aussen.ax
            a.ay = BS1zwbld(bpz).aussen.ay
            a.ex = BS1zwbld(bpz).aussen.ex
            a.ey = BS1zwbld(bpz).aussen.ey

            ersterIndex = BS1zwbld(bpz).ptr
            art = CStr(BS1zwbld(bpz).typ)
            sitzstr = CStr(BS1zwbld(bpz).kurs)
            If BS1zwbld(bpz).typ <> "l" Then
                X1 = BSbogen(ersterIndex).mpx
                Y1 = BSbogen(ersterIndex).mpy
                x3 = BSbogen(ersterIndex).radius
            End If

        End If

        If btz = 1 Then
            minmax.ax = 0
            minmax.ex = x3 * 2
            minmax.ay = 0
            minmax.ey = x3 * 2
        Else

            If vsutab(piIdx).ecke(piIdxEcke).bezug = -1 Then
                Call erf164.GRZ_fenster(1, BS1z.zwbld, BS1zwbld, minmax, "A", " ", 0, 0, 0, False)
            Else

                Dim bzr(1) As berechnungbildgrenzen
                Call Utility.Initialize(bzr)
                bzr(1).typ = StringTools.GetChar(art)
                bzr(1).kurs = StringTools.GetChar(sitzstr)
                bzr(1).ptr = ersterIndex
                bzr(1).koord = a.Clone()


                Call erf164.GRZ_eineSeite(bzr, minmax)
            End If


        End If


        aufbau = InStr(vsutab(piIdx).ecke(piIdxEcke).mass(1).ToString(), "/")

        If aufbau > 0 Then
            xAchse = StringTools.Val(Mid(vsutab(piIdx).ecke(piIdxEcke).mass(1).ToString(), aufbau + 1))
            yAchse = StringTools.Val(Left(vsutab(piIdx).ecke(piIdxEcke).mass(1).ToString(), aufbau - 1))


        Else
            xval = StringTools.Val(vsutab(piIdx).ecke(piIdxEcke).mass(1))
        End If

        bx = vsutab(piIdx).ecke(piIdxEcke).richtungAX

        Select Case bx
            Case 0, 2
                If aufbau > 0 Then
                    xval = (minmax.ey - minmax.ay) * yAchse / xAchse
                End If


                w0x = 0

                w1x = 1000
                If bx = 0 Then
                    w0y = minmax.ey - xval
                Else
                    w0y = minmax.ay + xval
                End If
                w1y = w0y

            Case 1, 3
                If aufbau > 0 Then
                    xval = (minmax.ex - minmax.ax) * yAchse / xAchse
                End If

                w0y = 0

                w1y = 1000
                If bx = 1 Then
                    w0x = minmax.ex - xval
                Else
                    w0x = minmax.ax + xval
                End If
                w1x = w0x


        End Select

        If art = "l" Then
            anzSchnitt = erfz13.Schnittlinielinie(a.ax, a.ay, a.ex, a.ey, w0x, w0y, w1x, w1y, rx1, ry1, False)

            If anzSchnitt = 1 Then
                peXs = rx1
                peYs = ry1
            Else
                piFehler = 213 'Abstand wird zu klein
                csFehlerzeile = csFehlerzeilemerk
                Exit Sub
            End If


        Else

            anzSchnitt = erfz13.Schnittkreislinie(w0x, w0y, w1x, w1y, X1, Y1, x3, rx1, ry1, rx2, ry2, 1, 0, 0, 0, 0, False, 0.01)
            If anzSchnitt = 1 Then
                peXs = rx1
                peYs = ry1
            ElseIf anzSchnitt = 2 Then
                bsz = vsutab(piIdx).snr
                If piIdxEcke = 0 Then
                    smx = prstab(bsz).ax
                    smy = prstab(bsz).ay
                Else
                    smx = prstab(bsz).ex
                    smy = prstab(bsz).ey
                End If

                xx = bldraster(bpz).mpx
                yy = bldraster(bpz).mpy

                If bx Mod 2 = 0 Then
                    px = False
                    If smx > xx Then px = True


                    If (rx1 > rx2) = px Then
                        peXs = rx1
                        peYs = ry1
                    Else
                        peXs = rx2
                        peYs = ry2
                    End If


                Else
                    pxu = False
                    If smy < yy Then pxu = True


                    If (ry1 > ry2) = pxu Then
                        peXs = rx1
                        peYs = ry1
                    Else
                        peXs = rx2
                        peYs = ry2
                    End If
                End If


            Else
                piFehler = 213 'Abstand wird zu klein
                csFehlerzeile = csFehlerzeilemerk
                Exit Sub
            End If

        End If

        'Prüfung auf Berührungspunkt
        piFehler = 213

        If art = "l" Then
            If a.ax = a.ex Then
                If erfz22.Minimum(a.ay, a.ey) <= peYs And peYs <= erfz22.Maximum(a.ay, a.ey) Then

                    piFehler = 0
                End If
            Else
                If erfz22.Minimum(a.ax, a.ex) <= peXs And peXs <= erfz22.Maximum(a.ax, a.ex) Then

                    piFehler = 0
                End If
            End If
        ElseIf btz > 1 Then

            sitzstr = "O"
            If erfz22.PunktinBogen(sitzstr, art, X1, Y1, a.ax, a.ay, a.ex, a.ey, peXs, peYs) Then
                piFehler = 0
            End If

        Else

            piFehler = 0
        End If

        csFehlerzeile = csFehlerzeilemerk
    End Sub

    Public Sub MBPF_EckekeinSitz(ByRef piIdx As Short, ByRef piIdxEcke As Short, ByRef peXsch As Single, ByRef peYsch As Single, ByRef pbNochNichtRichtung() As Boolean, ByRef pbNochNichtAnfende() As Boolean, ByRef piFehler As Short)

        Dim i As Short
        Dim ersterIndex As Short
        Dim zweiterPfosten As Short
        Dim csFehlerzeilemerk As Integer
        Dim zweiter As Short
        Dim sperre As Short
        Dim ecknr As Short
        Dim bld As Short
        Dim zweiterIndex As Short
        Dim vsErgebnis As Short
        Dim vsKennung(2) As Short
        Dim xp1 As New echtkoord
        Dim seiteA, seiteB As echtkoord

        Dim bx1 As Boolean
        Dim by1 As Boolean

        Dim a As Single
        Dim b As Single

        Dim exsch(3) As Single
        Dim eysch(3) As Single
        Dim art As String
        art = String.Empty
        Dim sitzText As String
        sitzText = String.Empty
        Dim sitzstr As String
        sitzstr = String.Empty
        Dim sitz As String
        sitz = String.Empty

        csFehlerzeilemerk = csFehlerzeile
        csFehlerzeile = 6086010

        piFehler = 0

        sperre = 0
        If vsutab(piIdx).ecke(piIdxEcke).mass(1) > CType(Space(vsutab(piIdx).ecke(piIdxEcke).mass(1).Length), FixedString) Then
            sperre = sperre Or 1
        End If
        If vsutab(piIdx).ecke(piIdxEcke).mass(2) > CType(Space(vsutab(piIdx).ecke(piIdxEcke).mass(2).Length), FixedString) Then
            sperre = sperre Or 2
        End If
        If vsutab(piIdx).ecke(piIdxEcke).mass(3) > CType(Space(vsutab(piIdx).ecke(piIdxEcke).mass(3).Length), FixedString) Or vsutab(piIdx).ecke(piIdxEcke).pausw > 0 Then
            sperre = sperre Or 4
        End If
        If vsutab(piIdx).ecke(piIdxEcke).smit(1) <> 0 Then
            sperre = sperre Or 8
        End If
        If vsutab(piIdx).ecke(piIdxEcke).smit(2) <> 0 Then
            sperre = sperre Or 16
        End If

        ecknr = vsutab(piIdx).ecke(piIdxEcke).enr


        If InStr("XY", Mid(vsutab(piIdx).ecke(piIdxEcke).erftyp.ToString(), 1, 1)) > 0 Or Mid(vsutab(piIdx).ecke(piIdxEcke).erftyp.ToString(), 2, 1) = "Y" Then
            Call erf164.GRZ_fenster(1, BS1z.zwbld, BS1zwbld, xp1, "A", " ", 0, 0, 0, False)

            bx1 = vsutab(piIdx).ecke(piIdxEcke).richtungAX = 1
            by1 = vsutab(piIdx).ecke(piIdxEcke).richtungY = 0

        End If


        Select Case sperre
            Case 1, 5
                If Mid(vsutab(piIdx).ecke(piIdxEcke).erftyp.ToString(), 1, 1) = "A" Then
                    If vsutab(piIdx).ecke(piIdxEcke).berechnung = -1 Then
                        Call MBPF_AuswertungAEntlangSeite(piIdx, piIdxEcke, peXsch, peYsch, pbNochNichtRichtung, pbNochNichtAnfende, piFehler)
                    Else
                        Call MBPF_AuswertungAxy(piIdx, piIdxEcke, peXsch, peYsch, pbNochNichtRichtung, pbNochNichtAnfende, piFehler)
                    End If
                    Exit Select

                End If


                peXsch = MBPF_AuswertungXY(kiX, piIdx, piIdxEcke, 1, xp1)

                If bx1 = True Then
                    peXsch = xp1.ex - peXsch
                End If


                zweiter = eckentab(ecknr).anz

                For i = 1 To zweiter
                    ersterIndex = eckentab(ecknr).zutr(i).nr
                    If prstab(ersterIndex).kode = 2 Or prstab(ersterIndex).kode = 4 Or prstab(ersterIndex).kode = 6 Then

                        If pbNochNichtRichtung(ersterIndex) = False Then
                            peYsch = BS1prs(ersterIndex).koord.ay
                            Exit For
                        Else

                            piFehler = -1
                            Exit For
                        End If

                    End If
                Next
            Case 2, 6

                peYsch = MBPF_AuswertungXY(kiY, piIdx, piIdxEcke, 2, xp1)


                If by1 = True Then
                    peYsch = xp1.ey - peYsch

                End If


                zweiter = eckentab(ecknr).anz

                For i = 1 To zweiter
                    ersterIndex = eckentab(ecknr).zutr(i).nr
                    If prstab(ersterIndex).kode = 1 Or prstab(ersterIndex).kode = 3 Or prstab(ersterIndex).kode = 5 Then

                        If pbNochNichtRichtung(ersterIndex) = False Then
                            peXsch = BS1prs(ersterIndex).koord.ax
                            Exit For
                        Else
                            piFehler = -1

                            Exit For
                        End If

                    End If
                Next
            Case 3


                peXsch = MBPF_AuswertungXY(kiX, piIdx, piIdxEcke, 1, xp1)



                If bx1 = True Then
                    peXsch = xp1.ex - peXsch

                End If


                peYsch = MBPF_AuswertungXY(kiY, piIdx, piIdxEcke, 2, xp1)

                If by1 = True Then
                    peYsch = xp1.ey - peYsch

                End If


            Case 8

                ersterIndex = vsutab(piIdx).ecke(piIdxEcke).smit(1)
                ersterIndex = vsutab(ersterIndex).snr
                If pbNochNichtRichtung(ersterIndex) Then
                    piFehler = -1
                    csFehlerzeile = csFehlerzeilemerk
                    Exit Sub
                End If


                art = "l"
                sitzText = " "


                'erster ist lang koord (x/y-Wie-id), genau gleichen Strecke

                seiteA = BS1prs(ersterIndex).koord.Clone

                bld = vsutab(piIdx).ecke(piIdxEcke).bznr
                If bld > 100 Then
                    bld = bld - 100
                    If pbNochNichtRichtung(bld) Then
                        piFehler = -1
                        csFehlerzeile = csFehlerzeilemerk
                        Exit Sub
                    End If

                    sitzstr = "l"
                    sitz = " "

                    seiteB = BS1prs(bld).koord.Clone
                    zweiterIndex = 0
                Else

                    sitzstr = BS1zwbld(bld).typ.ToString()
                    sitz = BS1zwbld(bld).kurs.ToString()
                    zweiterIndex = BS1zwbld(bld).ptr
                    seiteB = BS1zwbld(bld).aussen.Clone

                End If

                If erfz05.Verschiebungsschnitt(" ", art, sitzText, seiteA, 0, 0, sitzstr, sitz, seiteB, zweiterIndex, 0, 0, exsch, eysch, vsErgebnis, vsKennung) = 1 Then

                    peXsch = exsch(1)
                    peYsch = eysch(1)

                Else

                    piFehler = 214


                End If
            Case 9, 10 ' lang wie-id und winkel wie-id


                peXsch = MBPF_AuswertungXY(kiX, piIdx, piIdxEcke, 1, xp1)

                If bx1 = True Then
                    peXsch = xp1.ex - peXsch

                End If


                peYsch = MBPF_AuswertungXY(kiY, piIdx, piIdxEcke, 2, xp1)


                If by1 = True Then
                    peYsch = xp1.ey - peYsch

                End If

                ersterIndex = vsutab(piIdx).ecke(piIdxEcke).smit(1)
                ersterIndex = vsutab(ersterIndex).snr
                If pbNochNichtRichtung(ersterIndex) Then
                    piFehler = -1
                    csFehlerzeile = csFehlerzeilemerk
                    Exit Sub

                End If


                If BS1prs(ersterIndex).koord.ex - BS1prs(ersterIndex).koord.ax = 0 Then
                    If sperre = 9 Then
                        piFehler = 214

                    Else
                        'winkel
                        peXsch = BS1prs(ersterIndex).koord.ax
                    End If

                ElseIf BS1prs(ersterIndex).koord.ey - BS1prs(ersterIndex).koord.ay = 0 Then
                    If sperre = 9 Then
                        peYsch = BS1prs(ersterIndex).koord.ay

                    Else
                        piFehler = 214

                        'winkel
                    End If

                Else
                    a = (BS1prs(ersterIndex).koord.ey - BS1prs(ersterIndex).koord.ay) / (BS1prs(ersterIndex).koord.ex - BS1prs(ersterIndex).koord.ax)
                    b = BS1prs(ersterIndex).koord.ay - a * BS1prs(ersterIndex).koord.ax


                    If sperre = 9 Then
                        peYsch = a * peXsch + b
                    Else
                        peXsch = (peYsch - b) / a

                    End If


                End If

            Case 24
                ersterIndex = vsutab(piIdx).ecke(piIdxEcke).smit(1)
                ersterIndex = vsutab(ersterIndex).snr
                If pbNochNichtRichtung(ersterIndex) Then
                    piFehler = -1
                    csFehlerzeile = csFehlerzeilemerk
                    Exit Sub

                End If


                zweiterPfosten = vsutab(piIdx).ecke(piIdxEcke).smit(2)
                zweiterPfosten = vsutab(zweiterPfosten).snr
                If pbNochNichtRichtung(zweiterPfosten) Then
                    piFehler = -1
                    csFehlerzeile = csFehlerzeilemerk
                    Exit Sub

                End If

                art = "l"
                sitzText = " "

                seiteA = BS1prs(ersterIndex).koord.Clone

                sitzstr = "l"
                sitz = " "

                seiteB = BS1prs(zweiterPfosten).koord.Clone

                If erfz05.Verschiebungsschnitt(" ", art, sitzText, seiteA, 0, 0, sitzstr, sitz, seiteB, zweiterIndex, 0, 0, exsch, eysch, vsErgebnis, vsKennung) = 1 Then

                    peXsch = exsch(1)
                    peYsch = eysch(1)

                Else

                    piFehler = 214


                End If


            Case 4
                'Abstand reichen
            Case 7
                'Abstand aussen
        End Select

        csFehlerzeile = csFehlerzeilemerk

    End Sub

    Public Function MBPF_EckeWinkel(ByRef piIdx As Short, ByRef piIdxEcke As Short, ByRef piZutr As Short, ByRef piEckNr As Short, ByRef peWink As Single, ByRef pbNochNichtRichtung() As Boolean) As Boolean

        Dim csFehlerzeilemerk As Integer

        Dim a As Short
        Dim x1, y1, x2, y2, wi As Single
        Dim seite1, seite2, ex, ey, yh1, yh2 As Short
        Dim winkelzu As String

        csFehlerzeilemerk = csFehlerzeile
        csFehlerzeile = 6086012

        winkelzu = String.Empty


        MBPF_EckeWinkel = False

        a = vsutab(piIdx).ecke(piIdxEcke).bznr
        If a > 100 AndAlso pbNochNichtRichtung(a - 100) Then
            MBPF_EckeWinkel = True
            csFehlerzeile = csFehlerzeilemerk
            Exit Function
        End If

        'NICHT BILD(ALSO PFOSTEN, SEITE)
        If vsutab(piIdx).ecke(piIdxEcke).pausw > 100 Then
            a = vsutab(piIdx).ecke(piIdxEcke).pausw - 100
            If pbNochNichtRichtung(a) Then
                MBPF_EckeWinkel = True
                csFehlerzeile = csFehlerzeilemerk
                Exit Function
            End If

            x1 = BS1prs(a).koord.ax
            y1 = BS1prs(a).koord.ay
            x2 = BS1prs(a).koord.ex
            y2 = BS1prs(a).koord.ey


            peWink = erfz22.ALLG_Winkel("O", x1, y1, x1 + 100, y1, x2, y2, 3.141593)

        ElseIf vsutab(piIdx).ecke(piIdxEcke).pausw > 0 Then
            a = vsutab(piIdx).ecke(piIdxEcke).pausw
            x1 = BS1zwbld(a).aussen.ax
            y1 = BS1zwbld(a).aussen.ay
            x2 = BS1zwbld(a).aussen.ex
            y2 = BS1zwbld(a).aussen.ey
            'Winkel 0 Seite
            peWink = erfz22.ALLG_Winkel("O", x1, y1, x1 + 100, y1, x2, y2, 3.141593)

        Else
            wi = StringTools.Val(vsutab(piIdx).ecke(piIdxEcke).mass(3))
            If a > 100 Then
                a = a - 100

                seite1 = prstab(a).ax
                seite2 = prstab(a).ay

                ex = prstab(a).ex
                ey = prstab(a).ey

                x1 = BS1prs(a).koord.ax
                y1 = BS1prs(a).koord.ay
                x2 = BS1prs(a).koord.ex
                y2 = BS1prs(a).koord.ey
            Else
                seite1 = bldraster(a).ax
                seite2 = bldraster(a).ay

                ex = bldraster(a).ex
                ey = bldraster(a).ey

                x1 = BS1zwbld(a).aussen.ax
                y1 = BS1zwbld(a).aussen.ay
                x2 = BS1zwbld(a).aussen.ex
                y2 = BS1zwbld(a).aussen.ey
            End If

            winkelzu = eckentab(piEckNr).zutr(piZutr).vb.ToString()

            If winkelzu = "A" Then
                yh1 = prstab(vsutab(piIdx).snr).ex
                yh2 = prstab(vsutab(piIdx).snr).ey
            ElseIf winkelzu = "E" Then
                yh1 = prstab(vsutab(piIdx).snr).ax
                yh2 = prstab(vsutab(piIdx).snr).ay
            Else
                MBPF_EckeWinkel = True
                csFehlerzeile = csFehlerzeilemerk
                Exit Function
            End If

            Dim links_rechts As String = StringTools.Chr(erfz13.Vonrechtsoderlinks("P", 32, seite1, seite2, ex, ey, yh1, yh2))


            peWink = erfz22.ALLG_Winkel("O", x1, y1, x1 + 100, y1, x2, y2, 3.141593)
            If links_rechts = "L" Then
                peWink = peWink - wi
                If peWink < 0 Then peWink = peWink + 360

            Else
                peWink = peWink + wi
                If peWink > 360 Then peWink = peWink - 360

            End If

        End If

        csFehlerzeile = csFehlerzeilemerk

    End Function

    'Punkt auf einer Linie
    Public Function MBPF_EckezweiKoord(ByRef piIdx As Short, ByRef piIdxEcke As Short, ByRef piMerk As Short, ByRef piEckNr As Short, ByRef peXalt As Single, ByRef peYalt As Single, ByRef peXsch As Single, ByRef peYsch As Single, ByRef pbNochNichtRichtung() As Boolean) As Boolean

        Dim tan, winkel, b As Single
        Dim csFehlerzeilemerk As Integer

        Dim bldx As Short

        csFehlerzeilemerk = csFehlerzeile
        csFehlerzeile = 6086014

        MBPF_EckezweiKoord = False

        bldx = vsutab(piIdx).ecke(piIdxEcke).bznr
        If bldx > 100 AndAlso pbNochNichtRichtung(bldx - 100) Then
            MBPF_EckezweiKoord = True
            csFehlerzeile = csFehlerzeilemerk
            Exit Function
        End If


        If MBPF_EckeWinkel(piIdx, piIdxEcke, piMerk, piEckNr, winkel, pbNochNichtRichtung) Then
            MBPF_EckezweiKoord = True
            csFehlerzeile = csFehlerzeilemerk
            Exit Function
        End If

        If winkel = 90 Or winkel = 270 Then
            peXsch = peXalt
            peYsch = peYalt + 100
        ElseIf winkel = 0 Or winkel = 180 Then
            peXsch = peXalt + 100
            peYsch = peYalt
        Else
            tan = Math.Tan(winkel * 3.141593 / 180)


            If vsutab(piIdx).ecke(piIdxEcke).pausw > 100 Then 'PL
                If BS1prs(vsutab(piIdx).ecke(piIdxEcke).pausw - 100).koord.ay < BS1prs(vsutab(piIdx).ecke(piIdxEcke).pausw - 100).koord.ey Then
                    tan = Math.Abs(tan)
                Else
                    tan = -Math.Abs(tan)
                End If
            Else
                If prstab(vsutab(piIdx).snr).ay < prstab(vsutab(piIdx).snr).ey Then
                    tan = -Math.Abs(tan)
                Else
                    tan = Math.Abs(tan)
                End If
            End If


            b = peYalt - peXalt * tan
            peXsch = peXalt + 100

            peYsch = peXsch * tan + b

        End If


        csFehlerzeile = csFehlerzeilemerk
    End Function

    Public Sub MBPF_rotiereSeite(ByRef peHalbeBreite As Single, ByRef piIdx As Short, ByVal psSitz As String, ByRef peMerkX() As Single, ByRef peMerkY() As Single, ByRef peXsch() As Single, ByRef peYsch() As Single, ByRef piPfNr As Short, ByRef piEckNr As Short, ByRef peFalzLO As Single, ByRef peFalzRU As Single)

        Dim dw, dx, dy As Single
        Dim csFehlerzeilemerk As Integer
        Dim halbesitz As Short

        Dim v1zs As echtkoord

        v1zs = New echtkoord

        v1zs.ax = peMerkX(kiX - 1)
        v1zs.ay = peMerkY(kiX - 1)
        v1zs.ex = peMerkX(kiY - 1)
        v1zs.ey = peMerkY(kiY - 1)

        csFehlerzeilemerk = csFehlerzeile
        csFehlerzeile = 6086016

        If erfz25.Asc_C(psSitz) = 32 Then
            halbesitz = 3
        Else
            halbesitz = (erfz25.Asc_C(psSitz) Mod 5)
        End If
        If piIdx = 0 Then
            Select Case halbesitz
                Case 0
                    dw = -peHalbeBreite
                Case 1
                    dw = peHalbeBreite

                Case 2

                    dw = peHalbeBreite - erf25b.MBPF_Falz(piPfNr, "P", kiX, piEckNr, peFalzLO, peFalzRU)

                Case 3

                    dw = 0

                Case 4

                    dw = -peHalbeBreite + erf25b.MBPF_Falz(piPfNr, "P", kiY, piEckNr, peFalzLO, peFalzRU)

            End Select
        Else
            Select Case halbesitz
                Case 0
                    dw = peHalbeBreite
                Case 1
                    dw = -peHalbeBreite
                Case 2
                    dw = -peHalbeBreite + erf25b.MBPF_Falz(piPfNr, "P", kiX, piEckNr, peFalzLO, peFalzRU)
                Case 3
                    dw = 0

                Case 4

                    dw = peHalbeBreite - erf25b.MBPF_Falz(piPfNr, "P", kiY, piEckNr, peFalzLO, peFalzRU)


            End Select

        End If

        If dw <> 0 Then
            Call erfz05.ParallelPunkt(erfz22.Richtung(v1zs.ax, v1zs.ay, v1zs.ex, v1zs.ey, 0).ToString(), v1zs, dw, dy, dx, False)
            peXsch(piIdx) = peXsch(piIdx) + dy
            peYsch(piIdx) = peYsch(piIdx) + dx
        End If

        csFehlerzeile = csFehlerzeilemerk
    End Sub


    Public Sub MBPF_schraege(ByRef piPfNr As Short, ByRef ptSeite As echtkoord, ByRef pbNochNichtRichtung() As Boolean, ByRef pbNochNichtAnfende() As Boolean, ByRef piFehler As Short)
        Dim i, a, b, SP As Short
        Dim csFehlerzeilemerk As Integer
        Dim xsch(1) As Short
        Dim ecknrs(1) As Short
        Dim v1sch(1), v1scz(1) As Single
        Dim breite As Single
        Dim v2up(1), v3up(1) As Single
        Dim dx2(1), dy2(1) As Single
        Dim sitze(1) As Char
        Dim bldNr As Short
        Dim zzBldIdx As Short
        Dim hzs_pr As Short
        Dim SP2, mer As Short
        Dim rahmNr As Short
        Dim komb As String
        Dim RaenderungB As Short

        Dim lo, ru As Single


        Dim originalbez As String
        originalbez = String.Empty

        csFehlerzeilemerk = csFehlerzeile
        csFehlerzeile = 6086018


        piFehler = 0

        i = -1


        For a = 1 To CSanzschr
            If vsutab(a).snr = piPfNr Then
                SP = a

                Exit For
            End If
        Next 'Nummer der Pfostensätze

        'zweite Ecke hat breite angabe
        'erste Ecke hat breite angabe
        If vsutab(SP).ecke(0).pausw > 1000 Or vsutab(SP).ecke(1).pausw > 1000 Then
            If vsutab(SP).ecke(0).pausw > 1000 Then
                bldNr = vsutab(SP).ecke(0).pausw - 1000
            Else
                bldNr = vsutab(SP).ecke(1).pausw - 1000
            End If


            If pbNochNichtRichtung(bldNr) Then
                piFehler = -1
            Else
                ptSeite = BS1prs(bldNr).koord.Clone
            End If

            csFehlerzeile = csFehlerzeilemerk
            Exit Sub

        End If

        For a = 0 To 1

            ecknrs(a) = vsutab(SP).ecke(a).enr
            For i = 1 To eckentab(ecknrs(a)).anz
                If eckentab(ecknrs(a)).zutr(i).nr = piPfNr And eckentab(ecknrs(a)).zutr(i).kenn = "P" Then
                    xsch(a) = i

                    Exit For
                End If
            Next 'Index des aktuellen Pfostens, mit diesem index wird in der anderen Ecke aus der Zugehörigkeitsliste die Seite selektiert
        Next
        i = -1

        For a = 0 To 1
            sitze(a) = CStr(eckentab(ecknrs(a)).zutr(xsch(a)).sitz)
        Next 'Zugehörigkeitsliste abfragen
        'Dies ist die Durchsuchung der ecken/zutrit Liste,
        'Wir suchen uns die sitzpositionen heraus.
        If sitze(0) = "F"c Or sitze(1) = "F"c Then
            hzs_pr = 1
        ElseIf sitze(0) <> StringTools.Chr(32) And sitze(1) <> StringTools.Chr(32) Then
            hzs_pr = 2
        ElseIf sitze(0) <> StringTools.Chr(32) And sitze(1) = StringTools.Chr(32) Then
            hzs_pr = 3
        ElseIf sitze(0) = StringTools.Chr(32) And sitze(1) <> StringTools.Chr(32) Then
            hzs_pr = 4
        ElseIf sitze(0) = StringTools.Chr(32) And sitze(1) = StringTools.Chr(32) Then
            hzs_pr = 5

        End If

        Select Case hzs_pr
            Case 1 'keiner hat kein sitz oder eines von beiden hat F

                If sitze(0) = "F" Then

                    a = 0
                Else
                    a = 1


                End If

                zzBldIdx = CShort(erfz25.Asc_C(eckentab(ecknrs(a)).zutr(xsch(a)).zwischen) \ 10)
                zzBldIdx = eckentab(ecknrs(a)).zutr(zzBldIdx).nr
                ptSeite.ax = BS1zwbld(zzBldIdx).aussen.ax
                ptSeite.ay = BS1zwbld(zzBldIdx).aussen.ay
                ptSeite.ex = BS1zwbld(zzBldIdx).aussen.ex
                ptSeite.ey = BS1zwbld(zzBldIdx).aussen.ey
                Select Case CStr(BS1zwbld(zzBldIdx).typ) & CStr(BS1zwbld(zzBldIdx).kurs)


                    Case "l2", "l4"

                        Call erfz25.ALLG_SetzeBit(BS1prs(piPfNr).kz, 8, 1)
                    Case "l0", "l6"

                        Call erfz25.ALLG_SetzeBit(BS1prs(piPfNr).kz, 16, 1)
                        Call erfz25.Swap(ptSeite.ax, ptSeite.ex)
                        Call erfz25.Swap(ptSeite.ay, ptSeite.ey)

                End Select


                csFehlerzeile = csFehlerzeilemerk
                Exit Sub

            Case 2
                'Alle haben originals


                For a = 0 To 1


                    Call erf25b.MBPF_BezugAusEcke(a + 1, piPfNr, ecknrs(a), xsch(a), CStr(sitze(a)), pbNochNichtRichtung, v1sch(a), v1scz(a), originalbez, piFehler)

                    If piFehler <> 0 Then
                        csFehlerzeile = csFehlerzeilemerk
                        Exit Sub
                    End If
                Next
            Case 3, 4

                If hzs_pr = 3 Then
                    a = 0
                    b = 1
                Else 'hzs_pr = 4
                    a = 1
                    b = 0
                End If

                '1. hat Sitz Aber wenn in der Ecke aus ein taststab und/oder Abstand existiert dann dri L-Werte bzw k-Wert


                If vsutab(SP).ecke(a).mass(3) > CType(Space(vsutab(SP).ecke(a).mass(3).Length), FixedString) Or vsutab(SP).ecke(a).pausw > 0 Then

                    Call erf25b.MBPF_BezugAusEcke(a + 1, piPfNr, ecknrs(a), xsch(a), CStr(sitze(a)), pbNochNichtRichtung, v1sch(a), v1scz(a), originalbez, piFehler)


                    If piFehler <> 0 Then
                        csFehlerzeile = csFehlerzeilemerk
                        Exit Sub
                    End If


                    If MBPF_EckezweiKoord(SP, a, xsch(a), ecknrs(a), v1sch(a), v1scz(a), v1sch(b), v1scz(b), pbNochNichtRichtung) Then


                        piFehler = -1

                        csFehlerzeile = csFehlerzeilemerk
                        Exit Sub
                    End If


                    i = a
                Else
                    Call erf25b.MBPF_BezugAusEcke(a + 1, piPfNr, ecknrs(a), xsch(a), CStr(sitze(a)), pbNochNichtRichtung, v1sch(a), v1scz(a), originalbez, piFehler)

                    If piFehler <> 0 Then
                        csFehlerzeile = csFehlerzeilemerk
                        Exit Sub
                    End If

                    Call MBPF_EckekeinSitz(SP, b, v1sch(b), v1scz(b), pbNochNichtRichtung, pbNochNichtAnfende, piFehler)

                    If piFehler <> 0 Then
                        csFehlerzeile = csFehlerzeilemerk
                        Exit Sub
                    End If
                End If
            Case 5

                'Suchen wer Sitz hat (1 klein)
                SP2 = 0
                For a = 0 To 1
                    If vsutab(SP).ecke(a).mass(3) > CType(Space(vsutab(SP).ecke(a).mass(3).Length), FixedString) Or vsutab(SP).ecke(a).pausw > 0 Then

                        SP2 = 1

                        mer = a

                        Exit For
                    End If
                Next
                a = mer
                b = a Xor 1

                If SP2 = 1 Then

                    Call MBPF_EckekeinSitz(SP, a, v1sch(a), v1scz(a), pbNochNichtRichtung, pbNochNichtAnfende, piFehler)

                    If piFehler <> 0 Then
                        csFehlerzeile = csFehlerzeilemerk
                        Exit Sub
                    End If


                    If MBPF_EckezweiKoord(SP, a, xsch(a), ecknrs(a), v1sch(a), v1scz(a), v1sch(b), v1scz(b), pbNochNichtRichtung) Then


                        piFehler = -1

                        csFehlerzeile = csFehlerzeilemerk
                        Exit Sub
                    End If
                    i = a

                Else

                    'ergibt ein Kreuzungspunkt und ein Standardabstands/-winkelwert

                    Call MBPF_EckekeinSitz(SP, 0, v1sch(0), v1scz(0), pbNochNichtRichtung, pbNochNichtAnfende, piFehler)

                    If piFehler <> 0 Then
                        csFehlerzeile = csFehlerzeilemerk
                        Exit Sub
                    End If

                    Call MBPF_EckekeinSitz(SP, 1, v1sch(1), v1scz(1), pbNochNichtRichtung, pbNochNichtAnfende, piFehler)

                    If piFehler <> 0 Then
                        csFehlerzeile = csFehlerzeilemerk
                        Exit Sub
                    End If

                End If

        End Select

        If (erfz25.Asc_C(BS1prs(piPfNr).kz) And 4) = 0 Then


            If Math.Abs(v1sch(0) - v1sch(1)) > 0 Then


                For a = 0 To 1
                    dx2(a) = v1sch(a)
                    dy2(a) = v1scz(a)
                Next a
                breite = erf25b.MBPF_breitePF(piPfNr, 0, 0, 0, BS1z, BS1prs, BS1kz, BS1koppueb, BS1koppteil, BS1pfueb, BS1pfteil, BS1bldupd)

                If CSaftmerk.material.IsAluminumOrPlasticsOrAluPlus Then
                    Call erf25b.MBPF_FalzPfosten(piPfNr, 0, lo, ru)
                End If

                If v1sch(0) > v1sch(1) Then
                    Call erfz25.Swap(v1sch(0), v1sch(1))
                    Call erfz25.Swap(v1scz(0), v1scz(1))
                End If


                If i > -1 Then 'Andere Ecke der Pfostens/Rahmens muss geschoben werden

                    Call MBPF_verschiebeSeite(breite / 2, i, sitze(i), v1sch, v1scz, piPfNr, ecknrs(1), lo, ru)

                Else
                    'Beide Ecken müssen verschoben werden
                    For a = 0 To 1
                        v2up(a) = v1sch(a)
                        v3up(a) = v1scz(a)
                    Next a
                    For a = 0 To 1

                        Call MBPF_rotiereSeite(breite / 2, a, sitze(a), v2up, v3up, v1sch, v1scz, piPfNr, ecknrs(a), lo, ru)
                    Next a
                End If


                If erfz22.ALLG_Runden(Math.Abs((v1scz(0) - v1scz(1)) / (v1sch(0) - v1sch(1))), 3) < 1 Then
                    rahmNr = 1
                    komb = "P"

                    RaenderungB = erfz06.Rahmenaenderungvorhanden(rahmNr, komb, piPfNr, String.Empty, String.Empty, BS1z.rahmupd, BS1bldupd)

                    If RaenderungB = 0 Then 'Wenn kein Eintrag im Aktpuffer und kann auch nicht angelegt werden, ist das der Default-Wert
                        With BS1prs(piPfNr)
                            .breite = erf254.MBZW_PFbreiteausSTD(1, "6")
                        End With
                    ElseIf (erfz25.Asc_C(BS1bldupd(RaenderungB).chbyte) And 1) = 0 Then 'kein Bildelement -> Default-Wert
                        With BS1prs(piPfNr)
                            .breite = erf254.MBZW_PFbreiteausSTD(1, "6")
                        End With
                    End If
                End If

                For a = 0 To 1
                    v1sch(a) = dx2(a)
                    v1scz(a) = dy2(a)
                Next a
            End If

        End If

        breite = erf25b.MBPF_breitePF(piPfNr, 0, 0, 0, BS1z, BS1prs, BS1kz, BS1koppueb, BS1koppteil, BS1pfueb, BS1pfteil, BS1bldupd)

        If v1sch(0) > v1sch(1) Then
            Call erfz25.Swap(v1sch(0), v1sch(1))
            Call erfz25.Swap(v1scz(0), v1scz(1))
        End If


        If i > -1 Then 'Andere Ecke der Pfostens/Rahmens muss geschoben werden

            Call MBPF_verschiebeSeite(breite / 2, i, sitze(i), v1sch, v1scz, piPfNr, ecknrs(1), lo, ru)

        Else
            'Beide Ecken müssen verschoben werden
            For a = 0 To 1
                v2up(a) = v1sch(a)
                v3up(a) = v1scz(a)
            Next a
            For a = 0 To 1

                Call MBPF_rotiereSeite(breite / 2, a, sitze(a), v2up, v3up, v1sch, v1scz, piPfNr, ecknrs(a), lo, ru)
            Next a
        End If

        ptSeite.ax = v1sch(0)
        ptSeite.ay = v1scz(0)
        ptSeite.ex = v1sch(1)
        ptSeite.ey = v1scz(1)


        csFehlerzeile = csFehlerzeilemerk

    End Sub

    Public Sub MBPF_verschiebeSeite(ByVal halbebreite As Double, ByVal w As Integer, ByVal sitz As String, ByRef xsch() As Single, ByRef ysch() As Single, ByVal pfnr As Integer, ByVal ecknr As Integer, ByVal peFalzLO As Double, ByVal peFalzRU As Double)


        Dim dw As Double
        Dim dx, dy As Single

        Dim csFehlerzeilemerk As Integer

        Dim halbesitz As Integer
        Dim v1vs As echtkoord


        v1vs = New echtkoord
        v1vs.ax = xsch(kiX - 1)
        v1vs.ay = ysch(kiX - 1)
        v1vs.ex = xsch(kiY - 1)
        v1vs.ey = ysch(kiY - 1)

        csFehlerzeilemerk = csFehlerzeile
        csFehlerzeile = 6086020

        If erfz25.Asc_C(sitz) = 32 Then
            halbesitz = 3
        Else
            halbesitz = CShort(erfz25.Asc_C(sitz) Mod 5)
        End If
        If w = 0 Then
            Select Case halbesitz
                Case 0
                    dw = -halbebreite

                Case 1
                    dw = halbebreite

                Case 2

                    dw = halbebreite - erf25b.MBPF_Falz(pfnr, "P", kiY, ecknr, peFalzLO, peFalzRU)

                Case 3

                    dw = 0

                Case 4

                    dw = -halbebreite + erf25b.MBPF_Falz(pfnr, "P", kiX, ecknr, peFalzLO, peFalzRU)

            End Select
        Else

            Select Case halbesitz
                Case 0

                    dw = halbebreite

                Case 1

                    dw = -halbebreite
                Case 2

                    dw = -halbebreite + erf25b.MBPF_Falz(pfnr, "P", kiX, ecknr, peFalzLO, peFalzRU)

                Case 3

                    dw = 0

                Case 4

                    dw = halbebreite - erf25b.MBPF_Falz(pfnr, "P", kiY, ecknr, peFalzLO, peFalzRU)

            End Select
        End If


        If dw <> 0 Then
            Call erfz05.ParallelPunkt(erfz22.Richtung(v1vs.ax, v1vs.ay, v1vs.ex, v1vs.ey, 0).ToString, v1vs, dw, dy, dx, False)

            xsch(0) = xsch(0) + dy
            ysch(0) = ysch(0) + dx
            xsch(1) = xsch(1) + dy
            ysch(1) = ysch(1) + dx
        End If


        csFehlerzeile = csFehlerzeilemerk
    End Sub


    Public Function MBPF_AuswertungXY(ByVal piWas As Short, ByVal piIdx As Short, ByVal piIdxEcke As Short, ByVal piIdxMass As Short, ByVal ptMinmax As echtkoord) As Single
        Dim csFehlerzeilemerk As Integer

        csFehlerzeilemerk = csFehlerzeile
        csFehlerzeile = 6086022

        'Abgeleitet aus MBPF_AuswertungXY(kiX ...) / MBPF_AuswertungXY(kiY ...) ohne der Angabe von CS-Bildgrenzen

        Dim xval As Single
        Dim ersterIndex, zweiter As Short
        Dim aufbau As Short

        aufbau = InStr(vsutab(piIdx).ecke(piIdxEcke).mass(piIdxMass).Value, "/")

        If aufbau > 0 Then
            ersterIndex = StringTools.Val(Mid(vsutab(piIdx).ecke(piIdxEcke).mass(piIdxMass).Value, aufbau + 1))
            zweiter = StringTools.Val(Left(vsutab(piIdx).ecke(piIdxEcke).mass(piIdxMass).Value, aufbau - 1))
            If piWas = kiX Then
                xval = (ptMinmax.ex - ptMinmax.ax) * zweiter / ersterIndex
            Else
                xval = (ptMinmax.ey - ptMinmax.ay) * zweiter / ersterIndex
            End If

        Else
            xval = StringTools.Val(vsutab(piIdx).ecke(piIdxEcke).mass(piIdxMass))
        End If

        MBPF_AuswertungXY = xval

        csFehlerzeile = csFehlerzeilemerk

    End Function
End Module
