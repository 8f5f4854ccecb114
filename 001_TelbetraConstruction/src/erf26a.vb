Option Strict Off
Option Explicit On

Imports Telbetra.Construction.Text

Public Module erf26a

    Private Const klModul As Short = 6099
    Private Const klModulID As Integer = 6099000

    '---------------------------------------------------------------------------------------
    ' Prozedur   : MBUF_hilfnrfuellen 
    ' Aufgabe    : globale Schnittpunkte lagerichtig abarbeiten 
    ' Datum      : 16.2.95
    ' Parameter  :  Eingabe:  vglri - Richtung anhand Öffnungsrichtung der Tür
    '                         sax, say - Startpunkt
    '                         snr, inr - Nr. des Schnittobjekts
    '                         entf - Entfernung zu Stpkt
    '                     Öffnungsrichtung der Tür
    '                         xkoord, ykoord - Koordinaten der Tür
    '                         ptHilfNr - Pointer der Hilfsnrs
    '               Ausgabe: ptHilfNr - Pointer der Hilfsnrs
    '---------------------------------------------------------------------------------------
    Public Sub MBUF_hilfnrfuellen(ByRef vglri As Short, ByRef sax As Single, ByRef say As Single,
                                           ByRef ptHilfNr() As Telbetra.Construction.Types.hilfnr, ByRef xkoord As Single, ByRef ykoord As Single, ByRef snr As Short,
                                           ByRef iNr As Short, ByRef zax As Single, ByRef zay As Single, ByRef zex As Single, ByRef zey As Single)

        Dim ri As Short
        Dim quad As Single


        ' Each routine sets its own error line, klModulID plus an offset, and must restore the
        ' caller's value on every exit.
        Dim alterFehlerZeile As Integer = csFehlerzeile
        csFehlerzeile = klModulID + 2

        ' ri is taken from the hit point towards the reference point. MBUF_korrektur passes the
        ' edge's start-to-end direction as vglri, so hits on the start side fall into slot 1 and
        ' hits on the end side into slot 2.
        ri = Richtung(xkoord, ykoord, sax, say, 0.0)
        ' This is the squared distance; no root is taken. entf holds the same squared measure, so
        ' comparisons stay consistent. For example, a hit at (3,4) from (0,0) gives 25.
        quad = (sax - xkoord) * (sax - xkoord) + (say - ykoord) * (say - ykoord)


        ' The eight directions wrap modulo 8, so slot 1 takes hits whose direction is vglri or one
        ' of its two neighbours. For example, vglri 0 accepts 0, 7 and 1, and vglri 7 accepts 7, 6
        ' and 0. Every other hit goes to slot 2.
        If ri = vglri Or ri = (vglri + 7) Mod 8 Or ri = (vglri + 1) Mod 8 Then
            ' Only the nearest hit per slot survives. The comparison is strict, so of two equally
            ' distant hits the first one found is kept.
            If quad < ptHilfNr(1).entf Then
                ptHilfNr(1).snr = snr
                ptHilfNr(1).iNr = iNr
                ptHilfNr(1).koord.ax = zax
                ptHilfNr(1).koord.ay = zay
                ptHilfNr(1).koord.ex = zex
                ptHilfNr(1).koord.ey = zey
                ptHilfNr(1).entf = quad
            End If
        Else
            If quad < ptHilfNr(2).entf Then
                ptHilfNr(2).snr = snr
                ptHilfNr(2).iNr = iNr
                ptHilfNr(2).koord.ax = zax
                ptHilfNr(2).koord.ay = zay
                ptHilfNr(2).koord.ex = zex
                ptHilfNr(2).koord.ey = zey
                ptHilfNr(2).entf = quad
            End If
        End If

        csFehlerzeile = alterFehlerZeile
    End Sub

    ' ------------------------------------------------------------------------------
    ' Datum: 19.12.03
    ' Inhalt: Außen- und Frontstück auf neues Feld korrigieren
    ' in ptInnendat kann sich nun das Feld aus zwei Außentechniken ergeben
    ' ----------------------------------------------------------------------------
    Public Sub MBUF_korrektur(ByRef anztab As Short,
                                        ByRef ptAussendat() As Types.aussendat,
                                        ByRef seitentab() As Short,
                                        ByRef anzinnen As Short,
                                        ByRef ptInnendat() As Types.innendat,
                                        ByRef fbe As Short,
                                        ByRef fbecke() As Types.tEcke,
                                        ByRef fbes As Short,
                                        ByRef fbeckseite() As Types.Teckseite,
                                        ByRef fkorr As Short,
                                        ByRef feldk() As Types.feldkorrektur)

        Dim lc1 As Short
        Dim lc2 As Short
        Dim j As Short
        Dim lauf As Short
        Dim pi As Short
        Dim p As Short
        Dim l As Short
        Dim ecke As Short
        Dim anz As Short
        Dim anzi As Short
        Dim breiten As Boolean
        Dim korrsnr(2) As Short
        Dim reihenfolge(3) As Short
        Dim bnrtab() As Short

        Dim neueAussenseite As Boolean
        Dim snr1(3) As String
        Initialize(snr1, String.Empty)
        Dim tangente As New Types.echtkoord
        Dim x As Single
        Dim y As Single
        Dim xakt As Single
        Dim yakt As Single
        Dim xalt As Single
        Dim yalt As Single
        Dim snralt As Short
        Dim ptHilfNr() As Types.hilfnr

        ReDim ptHilfNr(1)
        Initialize(ptHilfNr)

        Dim soPfostenexist(1) As Boolean 'gibt an ob ein Pfosten existiert

        Dim alterFehlerZeile As Integer = csFehlerzeile
        csFehlerzeile = klModulID + 4

        breiten = CSaftmerk.material.IsWoodOrWoodAluminum

        For lc1 = 1 To anzinnen

            'zuerst smtliche Variablen initialisieren, bevor der Schnitt zw.
            'Außenst. und BS gerechnet wird
            ReDim ptHilfNr(2)
            Initialize(ptHilfNr)

            ' 1.0E+20 stands for "no hit yet", so any real squared distance replaces it. After the
            ' search, snr is still zero for a slot with no hit, and the correction step skips that
            ' slot.
            ptHilfNr(1).entf = 1.0E+20
            ptHilfNr(2).entf = 1.0E+20

            ' ReDim without Preserve resets every flag to False for each field. False means the
            ' side is intersected below.
            ReDim soPfostenexist(anztab)
            ' The last anzinnen rows of seitentab are the inner fields. Setting them to True keeps
            ' them out of the intersection search unless the corner loop below clears them.
            For j = anztab - anzinnen + 1 To anztab
                soPfostenexist(j) = True
            Next

            'Pointer ist zum Feld
            pi = ptInnendat(lc1).pnr - 1000
            ' Fields with bit 32 set in kz are left alone unless the material is wood or
            ' wood-aluminium.
            If (Asc_C(BS1prs(pi).kz) And 32) = 0 Or breiten Then

                'Wenn Fläche mit Schnittpfosten ist, dann die Schnittobjekte bestimmen,
                'die nochmal behandelt werden müssen.
                l = Richtung(BS1prs(pi).koord.ax, BS1prs(pi).koord.ay, BS1prs(pi).koord.ex, BS1prs(pi).koord.ey, 0.0)
                ' The field's own edge is the line being cut. Its midpoint (xakt, yakt) is the
                ' reference point for distances and directions, and l is the edge direction used
                ' as vglri.
                tangente = BS1prs(pi).koord.Clone()
                xakt = (BS1prs(pi).koord.ax + BS1prs(pi).koord.ex) / 2
                yakt = (BS1prs(pi).koord.ay + BS1prs(pi).koord.ey) / 2

                'Bestimmen, welcher Raum
                p = ALLG_indexausSeitentab(ptInnendat(lc1).pnr, anztab, seitentab)

                'Bestimmen, welche Seiten enthalten als fremde Seite ist und erst beim Verbinden
                ' des Pfostens dazugekommen ist.
                For lc2 = 1 To fbes
                    If fbeckseite(lc2).snr = p And fbeckseite(lc2).vb <> "D" Then
                        'hier sind noch alle Seiten enthalten, die am Schnittpfosten verbunden sind
                        'durchsuchen aller Seiten, die mit der bearbeiteten an einer Ecke verbunden sind.

                        For j = 1 To fbes
                            If fbeckseite(j).enr = fbeckseite(lc2).enr And fbeckseite(j).snr <> p Then
                                ' A neighbour reached through a corner that is not "D" is opened
                                ' for the search again. Both corner loops run inside one pass over
                                ' fbeckseite, so a later entry overrides an earlier one for the
                                ' same neighbour.
                                soPfostenexist(fbeckseite(j).snr) = False
                            End If
                        Next
                    End If

                    'für alle Tangenten soll immer abgefragt werden
                    If fbeckseite(lc2).snr = p And fbeckseite(lc2).vb = "D" Then
                        'hier sind noch alle Seiten enthalten, die am Schnittpfosten verbunden sind
                        'durchsuchen aller Seiten, die mit der bearbeiteten an einer Ecke verbunden sind.

                        For j = 1 To fbes
                            If fbeckseite(j).enr = fbeckseite(lc2).enr And fbeckseite(j).snr <> p Then
                                ' A neighbour reached through a "D" corner is excluded from the
                                ' search.
                                soPfostenexist(fbeckseite(j).snr) = True
                            End If
                        Next
                    End If

                Next lc2

                For lc2 = 1 To anztab
                    'einfach jeden gerechneten Pfosten durchsuchen
                    'falls der Pfosten, der verbunden ist, bereits in der Tabelle zu dieser Seite enthalten ist, wird der Pfosten
                    'nicht nochmal behandelt.
                    If seitentab(lc2) <> ptInnendat(lc1).pnr And Not soPfostenexist(lc2) Then
                        ' seitentab values above 1000 are posts, indexed by value minus 1000.
                        ' Values from 1 to 1000 are components in BS1bld. Zero and negative values
                        ' are ignored.
                        If seitentab(lc2) > 1000 Then
                            j = seitentab(lc2) - 1000
                            MBUF_SchnittmitPfosten(l, pi, tangente, j, xakt, yakt, ptHilfNr)
                        ElseIf seitentab(lc2) > 0 Then

                            'OK, habe einen Bauteil gefunden, was ist es denn ein ganzer Bauteil oder nur ein Teil
                            'davon
                            'noch nicht behandelter Bauteil
                            If (Asc_C(BS1bld(seitentab(lc2)).kz) And 64) = 0 Then
                                anz = 1
                                ReDim bnrtab(1)
                                bnrtab(1) = seitentab(lc2)
                                ' With bit 32 set, the component's parts from BS1bnbld are added
                                ' as well, except those marked "F". bnrtab(1) is always the
                                ' component itself.
                                If (Asc_C(BS1bld(seitentab(lc2)).kz) And 32) = 32 Then

                                    j = BS1z.bnbld
                                    For lauf = 1 To j

                                        If Not BS1bnbld(lauf).kz = "F" And
                                            BS1bnbld(lauf).unr = seitentab(lc2) Then
                                            anz = anz + 1
                                            ReDim Preserve bnrtab(anz)
                                            bnrtab(anz) = BS1bnbld(lauf).bnrn
                                        End If

                                    Next lauf

                                End If

                                For lauf = 1 To anz
                                    ' Each part is intersected, but the hit records the side
                                    ' number seitentab(lc2) as snr and the part as iNr.
                                    MBUF_SchnittmitBld(l, bnrtab(lauf), seitentab(lc2), tangente, xakt, yakt, ptHilfNr)
                                Next

                            End If
                        End If
                    End If
                Next lc2

                ' p = 1 handles the start corner and p = 2 the end corner. The hz masks are 3, 64
                ' and 16 for the start and 12, 128 and 32 for the end.
                For p = 1 To 2

                    ecke = 3
                    l = 64
                    anzi = 16

                    If p = 2 Then
                        ecke = 12
                        l = 128
                        anzi = 32
                    End If
                    'Tangenten nur einmal behandeln
                    If (Asc_C(BS1prs(pi).hz) And ecke) > 0 And (Asc_C(BS1prs(pi).hz) And l) > 0 Then ptHilfNr(p).snr = 0

                    'aussteiger in Boden-, Decken-Modus bei 5- und 6-Eckern
                    'Ecke die behandelt wird - ist nicht stumpf
                    If Not MBUF_PruefeSitzInEcke(pi, p) And (Asc_C(BS1prs(pi).hz) And anzi) = 0 And ptHilfNr(p).snr > 0 And MBUF_nichtinPfSonderEcke(pi, p) Then

                        ' For the start corner, (x, y) is the start point and (xalt, yalt) the far
                        ' end. The end corner swaps them.
                        If p = 1 Then
                            ecke = BS1prs(pi).aptr

                            x = BS1prs(pi).koord.ax
                            y = BS1prs(pi).koord.ay
                            xalt = BS1prs(pi).koord.ex
                            yalt = BS1prs(pi).koord.ey
                        Else
                            ecke = BS1prs(pi).eptr

                            x = BS1prs(pi).koord.ex
                            y = BS1prs(pi).koord.ey
                            xalt = BS1prs(pi).koord.ax
                            yalt = BS1prs(pi).koord.ay
                        End If

                        'Bei Schnittstück: prüfen ob die andere Ecke mit fixer Verb.
                        If ecke < 1000 Then
                            ' A component with bit 64 set stands in for the component named by its
                            ' snr, so the comparison at the corner uses that owner.
                            If (Asc_C(BS1bld(ecke).kz) And 64) = 64 Then
                                ecke = BS1bld(ecke).snr
                            End If
                        End If


                        ' An arc component hit at this corner produces no new side; only straight
                        ' components do.
                        neueAussenseite = True
                        'Bei Schnittstücken: nur für Gerade die neue Seite aufnehmen und Koordinaten korrigieren
                        If ptHilfNr(p).snr > 0 And ptHilfNr(p).snr < 1000 Then
                            If BS1bld(ptHilfNr(p).snr).typ <> "l" Then neueAussenseite = False
                        End If


                        ' A correction is made for a "G" corner, or when the nearest intersected
                        ' object is not the object already joined at this corner.
                        If neueAussenseite And (ptInnendat(lc1).kz(p) = "G" Or ecke <> ptHilfNr(p).snr) Then

                            'Pfosten dazwischen, neue Seite wird übernommen
                            If ptInnendat(lc1).kz(p) = "G" Then
                                ' snralt starts at 0 and MBUF_seiteausEcke advances it by
                                ' reference, so the second call returns the next side at the same
                                ' corner.
                                snralt = 0
                                reihenfolge(1) = MBUF_seiteausEcke(snralt, ptInnendat(lc1).ecke(p), fbes, fbeckseite, seitentab, snr1(1))
                                reihenfolge(2) = MBUF_seiteausEcke(snralt, ptInnendat(lc1).ecke(p), fbes, fbeckseite, seitentab, snr1(2))
                                ' The third entry is this inner field's own row in seitentab. "A"
                                ' or "E" in snr1(3) tells MBUF_pfostendazwischen which corner of
                                ' it is meant.
                                reihenfolge(3) = anztab - anzinnen + lc1
                                If p = 1 Then
                                    snr1(3) = "A"
                                Else
                                    snr1(3) = "E"
                                End If

                                ' On success, reihenfolge(1) and reihenfolge(2) have been replaced
                                ' by the seitentab entries of the sides around the post.
                                If MBUF_pfostendazwischen(x, y, reihenfolge, snr1, seitentab, ptAussendat) Then

                                    ' MBUF_korrekturaufnehmen reads the intersected object from
                                    ' ptHilfNr(p).snr, so it is overwritten before each of the two
                                    ' calls.
                                    ptHilfNr(p).snr = reihenfolge(2)

                                    korrsnr(1) = reihenfolge(1)
                                    korrsnr(2) = pi + 1000

                                    ' Two corrections are stored, one per neighbouring side. Their
                                    ' pair order is reversed: first (side, field), then (field,
                                    ' side).
                                    MBUF_korrekturaufnehmen("S", fkorr, feldk, korrsnr, ptHilfNr(p), x, y, xalt, yalt)

                                    ptHilfNr(p).snr = reihenfolge(1)

                                    korrsnr(1) = pi + 1000
                                    korrsnr(2) = reihenfolge(2)

                                    MBUF_korrekturaufnehmen("S", fkorr, feldk, korrsnr, ptHilfNr(p), x, y, xalt, yalt)
                                End If

                            Else
                                korrsnr(1) = ecke
                                korrsnr(2) = pi + 1000
                                ' " " keeps the hit line already stored in ptHilfNr instead of
                                ' reloading the object's coordinates.
                                MBUF_korrekturaufnehmen(" ", fkorr, feldk, korrsnr, ptHilfNr(p), x, y, xalt, yalt)

                                'Winkel von ptinnendat(lc1).ori[p] besser nicht nutzen!
                                fkorr += 1
                                ' The entry just written is duplicated with snr1 and snr2 swapped,
                                ' so the correction is held for both the pair (ecke, field) and
                                ' the pair (field, ecke).
                                ReDim Preserve feldk(fkorr)

                                Initialize(feldk)

                                'Neue Seite ist entstanden, sie entsteht durch asymmetrische Verschiebung
                                'Daten für die Schnittstücke korrigieren (B, G, Ausdehnung und Verschiebewinkel)
                                feldk(fkorr) = feldk(fkorr - 1).Clone()

                                feldk(fkorr).snr1 = pi + 1000
                                feldk(fkorr).snr2 = ecke

                            End If
                        End If
                    End If
                Next p
            End If
        Next lc1

        csFehlerzeile = alterFehlerZeile
    End Sub


    Public Sub MBUF_korrekturaufnehmen(ByRef kz As String, ByRef fkorr As Short, ByRef feldk() As Types.feldkorrektur, ByRef korrsnr() As Short,
                                               ByRef ptHilfNr As Types.hilfnr, ByRef aussenx As Single, ByRef ausseny As Single, ByRef zx As Single, ByRef zy As Single)
        '---------------------------------------------------------------------------------------
        ' Datum      : 28.4.95
        ' Prozedur   : MBUF_korrekturaufnehmen
        ' Argumente  : Eingabe: kz  - gibt an, ob Seite oder Tangente korrigiert werden soll
        '                       fkorr - Anzahl der Korrekturen
        '                       feldk() - Pointer der Feldkorrekturen
        '                       snrkorr() - Korrekturinfo
        '                           ptHilfNr - Info über Schnittobjekt und
        '                                     Schnittpunkt
        '              Ausgabe: feldk() - Pointer der Feldkorrekturen                    '
        '                       fkorr - Anzahl der Korrekturen
        ' Aufgabe    : Info zur Korrektur der Fläche auslesen und
        '  -> Prozedur entnommen aus -> Umsetzung2D_aussenbem
        '---------------------------------------------------------------------------------------

        Dim breite As Single
        Dim pibogen As Short
        Dim innenx As Single
        Dim inneny As Single
        Dim typ As String = String.Empty
        Dim kurs As String = String.Empty

        Dim alterFehlerZeile As Integer = csFehlerzeile
        csFehlerzeile = klModulID + 6

        'Bestimmung der neuen Aussengerade, je nach Art des Schnittobjekts
        If ptHilfNr.snr > 1000 Then


            ' "S" loads the post's own line. Otherwise the offset line stored with the hit is
            ' kept.
            If kz = "S" Then

                ptHilfNr.koord = BS1prs(ptHilfNr.snr - 1000).koord.Clone()

            End If

            ' Posts are always treated as straight.
            MBUF_korrekturausGerade(kz, ptHilfNr, zx, zy, innenx, inneny, aussenx, ausseny, typ, kurs, breite)

        Else
            If kz = "S" Then
                ptHilfNr.koord = BS1bld(ptHilfNr.snr).aussen.Clone()
            End If

            ' Components of type "l" are straight; any other type is handled as an arc.
            If BS1bld(ptHilfNr.snr).typ = "l" Then
                MBUF_korrekturausGerade(kz, ptHilfNr, zx, zy, innenx, inneny, aussenx, ausseny, typ, kurs, breite)
            Else
                MBUF_korrekturausBogen(kz, ptHilfNr, innenx, inneny, aussenx, ausseny, typ, kurs, breite, pibogen)
            End If
        End If
        'Daten abspeichern
        fkorr += 1
        ' feldk grows by one, and fkorr becomes the index of the new entry. ax/ay hold the outer
        ' point and ex/ey the inner point.
        ReDim Preserve feldk(fkorr)

        Initialize(feldk)
        feldk(fkorr).typ = GetChar(typ)
        feldk(fkorr).kurs = GetChar(kurs)
        feldk(fkorr).snr = ptHilfNr.snr
        feldk(fkorr).koord.ax = aussenx
        feldk(fkorr).koord.ay = ausseny
        feldk(fkorr).koord.ex = innenx
        feldk(fkorr).koord.ey = inneny
        feldk(fkorr).breite = breite
        ' pibogen is set only by the arc branch, so straight corrections store 0 here.
        feldk(fkorr).ptr = pibogen

        feldk(fkorr).snr1 = korrsnr(1)
        feldk(fkorr).snr2 = korrsnr(2)

        csFehlerzeile = alterFehlerZeile
    End Sub

    Public Sub MBUF_korrekturausBogen(ByRef kz As String, ByRef ptHilfNr As Types.hilfnr, ByRef innenx As Single, ByRef inneny As Single,
                                       ByRef aussenx As Single, ByRef ausseny As Single, ByRef typ As String, ByRef kurs As String,
                                      ByRef breite As Single, ByRef ptr As Short)
        Dim tangente As New Types.echtkoord
        Dim mpx As Single
        Dim mpy As Single
        Dim radius As Single
        Dim abstandMp As Single
        Dim q1 As Single
        Dim qx As Single
        Dim x1 As Single
        Dim y1 As Single
        Dim x2 As Single
        Dim y2 As Single
        Dim wo As Single

        Dim alterFehlerZeile As Integer = csFehlerzeile
        csFehlerzeile = klModulID + 8

        'Innenkoordinaten aoder Tangente bestimmen
        typ = BS1bld(ptHilfNr.snr).typ.ToString()
        mpx = BSbogen(BS1bld(ptHilfNr.snr).ptr).mpx
        mpy = BSbogen(BS1bld(ptHilfNr.snr).ptr).mpy

        ' The tangent starts at the outer point on a circle about the arc's centre. Its end point
        ' becomes the inner point of the new side.
        Call MBUF_tangente(" ", typ, mpx, mpy, aussenx, ausseny, tangente)


        innenx = tangente.ex
        inneny = tangente.ey

        kurs = Richtung(tangente.ax, tangente.ay, tangente.ex, tangente.ey, 0)

        ' The inner boundary lies outside the arc for type "a" and inside for all other types. The
        ' width used is that of the iNr component.
        If typ <> "a" Then
            radius = BSbogen(BS1bld(ptHilfNr.snr).ptr).radius - BS1bld(ptHilfNr.iNr).breite
        Else
            radius = BSbogen(BS1bld(ptHilfNr.snr).ptr).radius + BS1bld(ptHilfNr.iNr).breite
        End If

        abstandMp = AbstandAnachB(mpx, mpy, aussenx, ausseny)

        ' "S" takes the component width. Otherwise the width is the distance from the outer point
        ' to the nearer crossing of the centre-to-point line with the offset circle. Example:
        ' centre (0,0), point (10,0), radius 7 gives (7,0) and a width of 3.
        If kz = "S" Then
            breite = BS1bld(ptHilfNr.snr).breite
        Else

            Call Schnittkreislinie(mpx, mpy, aussenx, ausseny, mpx, mpy, radius, x1, y1, x2, y2, 1, 0, 0, 0, 0, False, 0.01F)


            If AbstandAnachB(x1, y1, aussenx, ausseny) < AbstandAnachB(x2, y2, aussenx, ausseny) Then
                q1 = x1
                qx = y1
            Else
                q1 = x2
                qx = y2
            End If
            breite = AbstandAnachB(q1, qx, aussenx, ausseny)
        End If

        ' A new arc record is taken and given the same centre, with a radius through the outer
        ' point, so the corrected side is concentric with the component.
        ptr = BOG_zeigerholen(0)

        BSbogen(ptr).mpx = mpx
        BSbogen(ptr).mpy = mpy
        BSbogen(ptr).radius = abstandMp


        csFehlerzeile = alterFehlerZeile
    End Sub

    Public Sub MBUF_korrekturausGerade(ByRef kz As String, ByRef ptHilfNr As Types.hilfnr, ByRef zx As Single, ByRef zy As Single, ByRef innenx As Single, ByRef inneny As Single,
                                       ByRef aussenx As Single, ByRef ausseny As Single, ByRef typ As String, ByRef kurs As String, ByRef breite As Single)

        '---------------------------------------------------------------------------------------
        ' Datum      : 12.7.95
        ' Prozedur   : MBUF_korrekturausGerade
        ' Argumente  : Eingabe: kz - gibt an, ob Gerade oder Tangente
        '                       ptHilfNr - Schnittpunktinformation
        '                       zx, zy - Punkt an dem geschnittten wurde
        '              Ausgabe: innenx, inneny - innerer Punkt der Neuen Seite
        '                       kurs - Kursinformation von der Neuen Seite
        '                       breite - neue Breite der Aussenseite
        ' Aufgabe    : Eigenschaft der Schnittgeraden auslesen, gesucht ist Innenpunkt der
        '              Geraden und breite
        '  -> Prozedur entnommen aus -> Umsetzung2D_aussenbem
        '---------------------------------------------------------------------------------------

        Dim s As Single
        Dim x1 As Single
        Dim y1 As Single

        Dim alterFehlerZeile As Integer = csFehlerzeile
        csFehlerzeile = klModulID + 10

        typ = "l"
        ' For posts, the direction is turned by four sectors when the cut point lies to the left,
        ' so "1" becomes "5".
        kurs = Richtung(ptHilfNr.koord.ax, ptHilfNr.koord.ay, ptHilfNr.koord.ex, ptHilfNr.koord.ey, 0.0)
        If ptHilfNr.snr > 1000 Then
            If Chr(Vonrechtsoderlinks("O", 32, ptHilfNr.koord.ax, ptHilfNr.koord.ay, ptHilfNr.koord.ex, ptHilfNr.koord.ey, zx, zy)) = "L" Then
                kurs = CStr(((Val(kurs) + 4) Mod 8))
            End If

        End If


        'Aussenbreite bestimmen
        If kz = "S" Then
            If ptHilfNr.snr > 1000 Then
                breite = BS1prs(ptHilfNr.snr - 1000).breite
            Else
                breite = BS1bld(ptHilfNr.snr).breite
            End If

            ' s is computed here only for directions 2, 4, 6 and 0. For the other directions in
            ' this branch, s keeps its initial value of zero.
            If InStr("2460", kurs) > 0 Then
                s = ((ptHilfNr.koord.ay - ptHilfNr.koord.ey) / (ptHilfNr.koord.ax - ptHilfNr.koord.ex))
            End If


        Else
            ' Near-vertical and near-horizontal lines, within 0.01, are measured directly, which
            ' avoids dividing by a zero s or 1/s below.
            If Math.Abs(ptHilfNr.koord.ax - ptHilfNr.koord.ex) < 0.01 Then
                breite = Math.Abs(aussenx - ptHilfNr.koord.ax)
            ElseIf Math.Abs(ptHilfNr.koord.ay - ptHilfNr.koord.ey) < 0.01 Then
                breite = Math.Abs(ausseny - ptHilfNr.koord.ay)
            Else
                s = ((ptHilfNr.koord.ay - ptHilfNr.koord.ey) / (ptHilfNr.koord.ax - ptHilfNr.koord.ex))
                ' This is the foot of the perpendicular from the outer point onto the hit line.
                ' Example: the line y = x through (0,0) with outer point (2,0) gives s = 1, foot
                ' (1,1) and a width of about 1.414.
                x1 = (s * ptHilfNr.koord.ax + aussenx / s + ausseny - ptHilfNr.koord.ay) / (s + 1 / s)
                y1 = (s * (x1 - ptHilfNr.koord.ax)) + ptHilfNr.koord.ay
                breite = AbstandAnachB(aussenx, ausseny, x1, y1)
            End If
        End If

        'Innengeraden bestimmen
        Select Case kurs
            ' Each direction places the inner point 100 units away in x, or in y for vertical
            ' directions. A direction that matches no case leaves innenx and inneny as passed in.
            Case "1"

                innenx = aussenx
                inneny = ausseny + 100.0
            Case "2"

                innenx = aussenx + 100.0
                inneny = (s * 100.0) + ausseny
            Case "3"

                innenx = aussenx + 100.0
                inneny = (s * 100.0) + ausseny
            Case "4"

                innenx = aussenx + 100.0
                inneny = (s * 100.0) + ausseny
            Case "5"

                innenx = aussenx
                inneny = ausseny - 100.0
            Case "6"

                innenx = aussenx - 100.0
                inneny = (-s * 100.0) + ausseny
            Case "7"

                innenx = aussenx - 100.0
                inneny = (-s * 100.0) + ausseny

            Case "0"

                innenx = aussenx - 100
                inneny = -s * 100 + ausseny

        End Select

        csFehlerzeile = alterFehlerZeile
    End Sub
    Public Function MBUF_nichtinPfSonderEcke(ByRef piPnr As Short, ByRef piLage As Short) As Boolean
        '---------------------------------------------------------------------------------------
        ' Datum      : 5.9.95
        ' Prozedur   : MBUF_nichtinPfSonderEcke

        ' Eingabe    : piPnr - Nummer des prstabs
        '              piLage - Lage des Pfostens: 1 -> Pfostenanfang, 2 -> Pfostenende
        ' Ausgabe    : True - bedeutet der Schnittpfosten liegt nicht in einem Ecke mit 2 Verbindungen
        ' Aufgabe    : Herausfinden, ob ein Pfosten im Modus Decke-Boden
        '---------------------------------------------------------------------------------------

        Dim anzVerb As Short
        Dim ecke As Short

        Dim alterFehlerZeile As Integer = csFehlerzeile
        csFehlerzeile = klModulID + 12

        ' Corner number at the post's start (1) or end (2).
        If piLage = 1 Then ecke = prstab(piPnr).nr1 Else ecke = prstab(piPnr).nr2
        MBUF_nichtinPfSonderEcke = True

        ' The result is False only when the corner has more than two entries, the first two are
        ' posts not joined by "D", and the third is this post. Later entries are not examined.
        If eckentab(ecke).anz > 2 Then
            If (eckentab(ecke).zutr(1).kenn = "P" And eckentab(ecke).zutr(1).vb <> "D") AndAlso
                (eckentab(ecke).zutr(2).kenn = "P" And eckentab(ecke).zutr(2).vb <> "D") AndAlso
                (eckentab(ecke).zutr(3).kenn = "P" And eckentab(ecke).zutr(3).nr = piPnr) Then

                MBUF_nichtinPfSonderEcke = False

            End If
        End If

        csFehlerzeile = alterFehlerZeile
    End Function

    '---------------------------------------------------------------------------------------
    ' Prozedur   : MBUF_pfostendazwischen
    ' Datum      : 8.5.1995
    ' Argumente  : Eingabe: x, y - Koordinaten des Flächeninnenpunkts
    '                       snr - Feld der Nummern der Seiten der Ecke eines Feldes
    '                              Nummer eines Feldes: 1000 + pnr
    '                       vb - Feld der Kenner zu den Seiten
    '              Ausgabe: snr - snr(1) neue erste Seite, snr(2) neue zweite Seite
    '                       return - Kenner, ob Pfosten dazwischen liegen
    '                                    true -> pfosten liegt dazwischen
    '                                    false -> pfosten liegt nicht dazwischen
    ' Aufgabe    : ermitteln, ob zwischen snr(1) und snr(2) ein Pfosten liegt, außerdem soll
    '              snr(1) die neue erste Seite werden und snr(2) die neue zweite (dieses
    '              kann durch das Verhalten von richtungwi garnicht passieren.
    '  -> Prozedur entnommen aus -> ECKE.BAS
    '---------------------------------------------------------------------------------------
    Public Function MBUF_pfostendazwischen(ByRef x As Single, ByRef y As Single,
                                               ByRef snr() As Short, ByRef vb() As String, ByRef seitentab() As Short,
                                               ByRef ptAussendat() As Types.aussendat) As Boolean
        '---------------------------------------------------------------------------------------

        Dim s As Short
        Dim lauf As Short
        Dim laufo As Short
        Dim laufu As Short
        Dim pos As Short
        Dim anz As Short
        Dim SeiteInPrs As Short
        Dim sw(2) As Single
        Dim sy(2) As Single
        Dim tangente As New Types.echtkoord
        Dim neuereihenfolge() As Types.reihenfolge
        Dim snrpfos As Short
        Dim SeiteSnra As Short
        Dim SeiteSnre As Short


        Dim alterFehlerZeile As Integer = csFehlerzeile
        csFehlerzeile = klModulID + 14

        ReDim neuereihenfolge(1)
        Initialize(neuereihenfolge)

        'snr des Pfostens bestimmen
        snrpfos = snr(3)

        anz = 0
        'Für alle Seiten die Außenkoordinaten der Seite d. Schnittpunkte übernehmen
        'Positionieren der neuen Reihenfolge nach aussen übernehmen, aber aufpassen,
        'dass die Reihenfolge ja stimmt, sonst kann keine Wischen Funktion stattfinden
        '(siehe auch Beschreibung der richtungwi-Funktion
        For lauf = 1 To 3
            ' For an arc side, a tangent through (x, y) is used; "W" extends it to both sides of
            ' the point.
            If Not ptAussendat(snr(lauf)).typ = "l" Then

                MBUF_tangente("W", ptAussendat(snr(lauf)).typ.ToString(),
                                     BSbogen(ptAussendat(snr(lauf)).ptr).mpx,
                                     BSbogen(ptAussendat(snr(lauf)).ptr).mpy, x, y, tangente)
                'IN DIESER PROZEDUR IST DER WINKEL BEI EINER TANGENTE NICHT NÖTIG DA DER
                'ECKPUNKT BEKANNT IST!!!

            Else

                tangente = ptAussendat(snr(lauf)).koord.Clone()

            End If
            SeiteInPrs = 1 'eine Seite ist im Prozess entstanden
            ' "A" contributes the end point, "E" the start point, and "D" both points, as two
            ' entries.
            Select Case vb(lauf)
                Case "A"
                    sw(1) = tangente.ex
                    sy(1) = tangente.ey
                Case "E"
                    sw(1) = tangente.ax
                    sy(1) = tangente.ay
                Case "D" 'bei Tangente ist der Winkel immer 0 Grad
                    SeiteInPrs = 2
                    sw(1) = tangente.ax
                    sy(1) = tangente.ay
                    sw(2) = tangente.ex
                    sy(2) = tangente.ey
            End Select
            anz = anz + SeiteInPrs

            'Reihenfolge der Seite durchgehen und neue aufbauen
            ReDim Preserve neuereihenfolge(anz)
            Initialize(neuereihenfolge)
            For s = SeiteInPrs To 1 Step -1
                ' The points of the current side fill the last SeiteInPrs slots of the list.
                pos = anz + 1 - s
                neuereihenfolge(pos).x = sw(s)
                neuereihenfolge(pos).y = sy(s)
                neuereihenfolge(pos).snr = snr(lauf)
            Next s
        Next lauf


        ' Each point's angle is measured against a horizontal ray from (x, y).
        For lauf = 1 To anz

            '--> Winkel bestimmen

            neuereihenfolge(lauf).wi = ALLG_Winkel("O", x, y, x + 1000.0, y, neuereihenfolge(lauf).x, neuereihenfolge(lauf).y, 3.141593)

        Next

        ' This is an exchange sort by ascending angle. At most three sides with two points each
        ' gives six entries.
        For laufu = 1 To anz - 1

            For laufo = laufu + 1 To anz


                If neuereihenfolge(laufu).wi > neuereihenfolge(laufo).wi Then

                    Swap(neuereihenfolge(laufu), neuereihenfolge(laufo))

                End If

            Next laufo
        Next laufu

        ' The post's neighbours are taken cyclically: the first entry's predecessor is the last
        ' entry, and the last entry's successor is the first.
        For lauf = 1 To anz
            If neuereihenfolge(lauf).snr = snrpfos Then
                laufo = lauf - 1
                If lauf = 1 Then

                    laufo = anz

                End If
                laufu = lauf + 1
                If lauf = anz Then

                    laufu = 1

                End If

                SeiteSnra = neuereihenfolge(laufo).snr
                SeiteSnre = neuereihenfolge(laufu).snr
                Exit For

            End If
        Next lauf

        ' If the post is not in the list, both neighbours stay 0 and the result is False. Equal
        ' neighbours mean no post lies between.
        If SeiteSnra = SeiteSnre Then

            MBUF_pfostendazwischen = False

        Else
            MBUF_pfostendazwischen = True
            snr(1) = seitentab(SeiteSnra)
            snr(2) = seitentab(SeiteSnre)

        End If

        csFehlerzeile = alterFehlerZeile
    End Function
    Public Sub MBUF_pfostenparallele(ByRef m As String, ByRef pnr As Short,
                                      ByRef ax As Single, ByRef ay As Single, ByRef ex As Single, ByRef ey As Single)
        '---------------------------------------------------------------------------------------
        ' Datum      : 10.8.95
        ' Prozedur   : MBUF_pfostenparallele
        ' Argumente  : Eingabe: m - Modus R - rechts; L - links
        '                       pnr -prstabpointer
        '              Eingabe: ax, ay, ex, ey - Pfostengerade, die nach der Verschiebung
        '                                        rauskommt.
        ' Aufgabe    : aufgrund des sliders soll der Pfosten versch. werden => Grundlage und
        '              zwar die Pfostenbreite
        '  -> Prozedur entnommen aus -> Umsetzung2D_aussenbem
        '---------------------------------------------------------------------------------------
        Dim dxdy As Single
        Dim pfostenRichtung As String = String.Empty
        Dim nenn As String = String.Empty
        Dim dx As Single
        Dim dy As Single

        Dim alterFehlerZeile As Integer = csFehlerzeile
        csFehlerzeile = klModulID + 16

        'Flächen der Gebäude bestimmen, Pfostenkoordinaten korrigieren, Typ der Pfostenkoordinaten auf BTbld ändern
        'die aussenkoord-Informationen gehen verloren (wieso???!)


        pfostenRichtung = Richtung(BS1prs(pnr).koord.ax, BS1prs(pnr).koord.ay, BS1prs(pnr).koord.ex, BS1prs(pnr).koord.ey, 0.0)

        nenn = " "
        ' Bit 8 is tested before bit 16, so a post with both bits is treated as marker "1".
        If (Asc_C(BS1prs(pnr).kz) And 8) = 8 Then
            nenn = "1"
        ElseIf (Asc_C(BS1prs(pnr).kz) And 16) = 16 Then
            nenn = "2"
        End If


        ' Offsets: L1 and R2 give 0, L2 gives minus the width, R1 plus the width, and any other
        ' combination half the width. Example: width 60 with mode "L" and no marker gives -30.
        Select Case m & nenn
            Case "L1"

                dxdy = 0.0

            Case "L2"

                dxdy = -BS1prs(pnr).breite

            Case "R1"

                dxdy = BS1prs(pnr).breite

            Case "R2"

                dxdy = 0.0

            Case Else
                If m = "L" Then

                    dxdy = -BS1prs(pnr).breite / 2

                Else

                    dxdy = BS1prs(pnr).breite / 2

                End If

        End Select

        ' dx and dy stay 0 for a zero offset, so the post line is returned unshifted.
        If dxdy <> 0.0 Then
            ParallelPunkt(pfostenRichtung, BS1prs(pnr).koord, dxdy, dx, dy, False)
        End If


        ax = BS1prs(pnr).koord.ax + dx
        ay = BS1prs(pnr).koord.ay + dy
        ex = BS1prs(pnr).koord.ex + dx
        ey = BS1prs(pnr).koord.ey + dy

        csFehlerzeile = alterFehlerZeile
    End Sub
    Public Function MBUF_PfverbmitPf_1(ByRef snr As Short, ByRef pnr As Short) As Boolean
        '---------------------------------------------------------------------------------------
        ' Datum      : 03/10/2000
        ' Funktion   : MBUF_PfverbmitPf_1

        ' Eingabe    : snr - Pointer vom Schnittsitz, pnr - pointer vom Pfosten
        ' Ausgabe    : true - bedeutet, pfosten verbunden mit pfosten
        ' Aufgabe    : Pfosten im ES-1000er-Modus verbunden mit Pfosten???
        '---------------------------------------------------------------------------------------
        Dim lage As Short
        Dim lage2 As Short
        Dim ecke As Short

        Dim alterFehlerZeile As Integer = csFehlerzeile
        csFehlerzeile = klModulID + 18

        MBUF_PfverbmitPf_1 = False

        For lage = 1 To 2
            If lage = 1 Then
                ' Bits 0 and 1 of hz describe the start and bits 2 and 3 the end. Only the values
                ' 0, 1 and 4 lead to a check.
                ecke = Asc_C(BS1prs(snr).hz) And 3
            Else
                ecke = Asc_C(BS1prs(snr).hz) And 12
            End If
            Select Case ecke
                Case 0
                    For lage2 = 1 To 2
                        ' The post counts as connected if either partner of its connection at this
                        ' end is 1000 + pnr.
                        If BS1iverb(BS1prs(snr).vbptr(lage)).tnr(lage2) = 1000 + pnr Then
                            MBUF_PfverbmitPf_1 = True
                            ' The error line is restored before each early exit, as on the normal
                            ' path.
                            csFehlerzeile = alterFehlerZeile
                            Exit Function
                        End If
                    Next lage2
                Case 1, 4 'Randzugehat immer nur zwei Parameter
                    Dim laufSond As Short
                    Dim laufSsitz As Short
                    For laufSond = 1 To BSzsondprs
                        For laufSsitz = 1 To 2
                            ' This matches a special-post entry holding snr and pnr as a pair, in
                            ' either order.
                            If Not BSsondprs(laufSond).pnr(laufSsitz) <> snr And
                                Not BSsondprs(laufSond).pnr(3 - laufSsitz) <> pnr Then
                                MBUF_PfverbmitPf_1 = True
                                csFehlerzeile = alterFehlerZeile
                                Exit Function
                            End If
                        Next
                    Next
            End Select
        Next lage

        csFehlerzeile = alterFehlerZeile
    End Function
    Public Function MBUF_PruefeSitzInEcke(ByRef piPnr As Short, ByRef piLage As Short) As Boolean
        '---------------------------------------------------------------------------------------
        ' Datum      : 11.11.96
        ' Prozedur   : MBUF_PruefeSitzInEcke
        '
        ' Argumente  : Eingabe: piPnr   - pnr des Prozesse
        '                       piLage - 1 -> Pfostenanfang, 2 -> Pfostenende
        '
        ' Rückgabe   : true  - Seite darf nicht korrigiert werden
        '              false - Seite darf korrigiert werden
        '
        ' Aufgabe    : Überprüfen, ob der Sitz selbst oder in Zugehörigkeit mit einem anderen
        '              Prozess aus einer Sitzgruppe besteht. Der Vergleich darf nicht auf Prozess-
        '              koordinaten laufen, da dann Fehler entstehen (s. Sakeransicht)
        '              Ziel ist es, bei Sitzgruppen korrigierte Seiten zu finden
        '---------------------------------------------------------------------------------------

        Dim ecke As Short
        Dim L1 As Short

        Dim alterFehlerZeile As Integer = csFehlerzeile
        csFehlerzeile = klModulID + 20

        MBUF_PruefeSitzInEcke = False
        ' Codes 3 and 4 always allow the side to be corrected.
        If prstab(piPnr).kode = 3 Or prstab(piPnr).kode = 4 Then
            csFehlerzeile = alterFehlerZeile
            Exit Function
        End If

        If piLage = 1 Then
            ecke = prstab(piPnr).nr1
        Else
            ecke = prstab(piPnr).nr2
        End If

        With eckentab(ecke)
            For L1 = 1 To .anz
                If .zutr(L1).kenn = "P" And .zutr(L1).nr = piPnr Then

                    ' Only the first entry for this post decides. A blank seat or codes 11 to 15
                    ' allow correction; any other seat value blocks it.
                    If .zutr(L1).sitz = " " Then

                        Exit For

                    End If

                    Select Case .zutr(L1).sitz

                        Case Chr(11) To Chr(15)

                            Exit For

                        Case Else

                            MBUF_PruefeSitzInEcke = True
                            Exit For

                    End Select


                End If
            Next L1
        End With

        csFehlerzeile = alterFehlerZeile
    End Function
    Public Sub MBUF_SchnittmitBld(ByRef vglri As Short, ByRef bnr As Short,
                                            ByRef unr As Short, ByRef pkoord As Types.echtkoord, ByRef hx As Single, ByRef hy As Single,
                                            ByRef ptHilfNr() As Types.hilfnr)
        '---------------------------------------------------------------------------------------
        ' Prozedur   : MBUF_SchnittmitBld
        ' Datum      : 4.12.1996
        ' Argumente  :  Eingabe: vglri - Lage des Schnittpunkts
        '                           bnr - Bauteilnummer mit der geschnitten wurde
        '                           unr - Seitennummer
        '                        pkoord - Punktkoordinaten der zu schneidenden Seite
        '                    hx, hy - Punkt, der als Vergleichsmittelpunkt dient
        '                    Ausgabe:
        '                    ptHilfNr
        ' Aufgabe    : von einer Seite die Schnittinformationen, die wegen des Gegencheckens der
        '              Seiten auftreten, setzen
        '
        '  -> Prozedur entnommen aus -> Umsetzung2D_aussenbem            '
        '---------------------------------------------------------------------------------------
        Dim my As Single
        Dim mx As Single
        Dim unrexs As String = String.Empty
        Dim flexs As String = String.Empty
        Dim radius As Single
        Dim xi As Single
        Dim yi As Single
        Dim xig As Single
        Dim yig As Single
        Dim xa As Single
        Dim ya As Single
        Dim xai As Single
        Dim yai As Single
        Dim x5 As Single
        Dim y5 As Single

        Dim alterFehlerZeile As Integer = csFehlerzeile
        csFehlerzeile = klModulID + 22

        'Punkte außen - innen Bauteil
        xi = BS1bld(bnr).innen.ax
        yi = BS1bld(bnr).innen.ay
        xig = BS1bld(bnr).innen.ex
        yig = BS1bld(bnr).innen.ey


        If BS1bld(bnr).sTypER = "l" Then


            ' The hit is computed on the full lines and then kept only if it lies within the
            ' component's inner segment. For a vertical segment the check uses y, otherwise x.
            x5 = Schnittlinielinie(pkoord.ax, pkoord.ay, pkoord.ex, pkoord.ey, xi, yi, xig, yig, xa, ya, False)

            If x5 = 1 Then
                If xi = xig Then
                    If Minimum(yi, yig) <= ya And ya <= Maximum(yi, yig) Then
                        MBUF_hilfnrfuellen(vglri, hx, hy, ptHilfNr, xa, ya, unr, bnr, xi, yi, xig, yig)
                    End If
                Else
                    If Minimum(xi, xig) <= xa And xa <= Maximum(xi, xig) Then
                        MBUF_hilfnrfuellen(vglri, hx, hy, ptHilfNr, xa, ya, unr, bnr, xi, yi, xig, yig)
                    End If
                End If
            End If
        Else
            'Punkte Bogen
            mx = BSbogen(BS1bld(bnr).ptr).mpx
            my = BSbogen(BS1bld(bnr).ptr).mpy


            ' The arc for type "a" lies outward by breite. Other types lie inward by eBreiteER.
            If BS1bld(bnr).sTypER = "a" Then
                radius = BSbogen(BS1bld(bnr).ptr).radius + BS1bld(bnr).breite
            Else
                radius = BSbogen(BS1bld(bnr).ptr).radius - BS1bld(bnr).eBreiteER
            End If

            x5 = Schnittkreislinie(pkoord.ax, pkoord.ay, pkoord.ex, pkoord.ey, mx, my, radius, xa, ya, xai, yai, 1, 0, 0, 0, 0, False, 0.01F)

            Select Case x5
                Case 1
                    'Schnittobjekt ist Kreisbogen
                    If PunktinBogen("O", BS1bld(bnr).sTypER, mx, my, xi, yi, xig, yig, xa, ya) Then
                        MBUF_hilfnrfuellen(vglri, hx, hy, ptHilfNr, xa, ya, unr, bnr, xi, yi, xig, yig)
                    End If
                Case 2

                    'Der erste Schnittpunkt und der zweite Schnittpukt auf vollem Bogen

                    'Innenmodus?
                    If BS1bld(bnr).sTypER <> "k" Then
                        If PunktinBogen("O", BS1bld(bnr).sTypER, mx, my, xi, yi, xig, yig, xa, ya) Then
                            MBUF_hilfnrfuellen(vglri, hx, hy, ptHilfNr, xa, ya, unr, bnr, xi, yi, xig, yig)

                        End If
                        If PunktinBogen("O", BS1bld(bnr).sTypER, mx, my, xi, yi, xig, yig, xai, yai) Then

                            MBUF_hilfnrfuellen(vglri, hx, hy, ptHilfNr, xai, yai, unr, bnr, xi, yi, xig, yig)

                        End If
                    Else
                        ' For type "k" both crossings are recorded without the PunktinBogen check.
                        MBUF_hilfnrfuellen(vglri, hx, hy, ptHilfNr, xa, ya, unr, bnr, xi, yi, xig, yig)
                        MBUF_hilfnrfuellen(vglri, hx, hy, ptHilfNr, xai, yai, unr, bnr, xi, yi, xig, yig)
                    End If

            End Select
        End If

        csFehlerzeile = alterFehlerZeile
    End Sub
    Public Sub MBUF_SchnittmitPfosten(ByRef vglri As Short, ByRef snr As Short, ByRef pkoord As Types.echtkoord, ByRef pnr As Short, ByRef hx As Single, ByRef hy As Single,
                                       ByRef ptHilfNr() As Types.hilfnr)
        '---------------------------------------------------------------------------------------
        ' Prozedur   : MBUF_SchnittmitPfosten
        ' Datum      : 4.12.1996
        '  Argumente :  Eingabe: vglri - Lage des Schnittpunkts
        '                           snr - Schnittpunktsitznummer
        '                         pkoord - Punktkoordinaten der zu schneidenden Seite
        '                            pnr - Pfostennummer mit der geschnitten wurde
        '                    hx, hy - Punkt, der als Vergleichsmittelpunkt dient

        '                    Ausgabe:
        '                    ptHilfNr
        ' Aufgabe    : von einer Seite die Schnittinformationen, die wegen des Gegencheckens der
        '              Seiten auftreten, setzen
        '  -> Prozedur entnommen aus -> Umsetzung2D_aussenbem
        '---------------------------------------------------------------------------------------

        Dim x As Single
        Dim y As Single
        Dim x5 As Short
        Dim y5 As Short
        Dim x6 As Single
        Dim y6 As Single
        Dim xa As Single
        Dim ya As Single
        Dim unrexs As String = String.Empty
        Dim flexs As String = String.Empty
        Dim modus As String = String.Empty
        Dim r As String = String.Empty
        Dim r1 As String = String.Empty

        Dim alterFehlerZeile As Integer = csFehlerzeile
        csFehlerzeile = klModulID + 24

        'Koordinaten des Aussenpunkts hinzufügen
        r = Chr(Vonrechtsoderlinks("O", 32, BS1prs(pnr).koord.ax, BS1prs(pnr).koord.ay, BS1prs(pnr).koord.ex, BS1prs(pnr).koord.ey, pkoord.ax, pkoord.ay))
        r1 = Chr(Vonrechtsoderlinks("O", 32, BS1prs(pnr).koord.ax, BS1prs(pnr).koord.ay, BS1prs(pnr).koord.ex, BS1prs(pnr).koord.ey, pkoord.ex, pkoord.ey))
        ' The post is offset to the left if either end of the cut edge lies to its left.
        If r = "L" Or r1 = "L" Then modus = "L" Else modus = "R"

        'Neue Punkte des Prozesses abhängig vom Pfostenmodus links/Rechts ermitteln
        MBUF_pfostenparallele(modus, pnr, x, y, x6, y6)

        ' Schneidende Gerade ist Seite, schneidende Kreisbogen ist Bogen
        x5 = Schnittlinielinie(pkoord.ax, pkoord.ay, pkoord.ex, pkoord.ey, x, y, x6, y6, xa, ya, False)
        If x5 = 1 Then
            If x = x6 Then

                ' And binds tighter than Or, so a hit beyond the post's ends still counts when
                ' MBUF_PfverbmitPf_1 reports the two posts connected.
                If Minimum(y, y6) <= ya And ya <= Maximum(y, y6) Or MBUF_PfverbmitPf_1(snr, pnr) Then

                    ' 1000 + pnr marks the hit as a post, and iNr is 0.
                    MBUF_hilfnrfuellen(vglri, hx, hy, ptHilfNr, xa, ya, 1000 + pnr, 0, x, y, x6, y6)

                End If
            Else
                If Minimum(x, x6) <= xa And xa <= Maximum(x, x6) Or MBUF_PfverbmitPf_1(snr, pnr) Then

                    MBUF_hilfnrfuellen(vglri, hx, hy, ptHilfNr, xa, ya, 1000 + pnr, 0, x, y, x6, y6)

                End If
            End If
        End If

        csFehlerzeile = alterFehlerZeile
    End Sub
    Public Function MBUF_seiteausEcke(ByRef start As Short, ByRef ecke As Short, ByRef fbes As Short, ByRef fbeckseite() As Types.Teckseite, ByRef seitentab() As Short, ByRef vb As String) As Short
        '---------------------------------------------------------------------------------------
        ' Prozedur   : MBUF_seiteausEcke
        ' Datum      : 9.5.95
        ' Argumente  : Eingabe: start - Start des Suchvorgangs
        '                       ecke  - Eckennummer
        '                       fbes  - Anzahl der Seitenecken-Relationen
        '                       fbeckseite - Feld der Seiten und Eckidentifikation
        '              Ausgabe: vb - traurige,rechts,Mitte,gerade,Eck oder stumpf
        '                       start - letzte Bearbeitete Nummer
        '                       return - Seitennummer des Aussenfeldes
        ' Aufgabe    : ab start die nächste Seite zur Ecke suchen
        '  -> Prozedur entnommen aus -> ECKE.BAS
        '---------------------------------------------------------------------------------------
        Dim sna As Short
        Dim lauf As Short

        Dim alterFehlerZeile As Integer = csFehlerzeile
        csFehlerzeile = klModulID + 26

        ' When no further entry exists, 0 is returned and start and vb keep their values.
        For lauf = start + 1 To fbes
            If fbeckseite(lauf).enr = ecke Then
                sna = fbeckseite(lauf).snr
                vb = fbeckseite(lauf).vb.ToString()
                start = lauf
                Exit For
            End If
        Next lauf

        MBUF_seiteausEcke = sna

        csFehlerzeile = alterFehlerZeile
    End Function
    ' ------------------------------------------------------------------------------
    ' Datum: 19.12.03
    ' Inhalt: Tangente eines Innenpunkts bestimmen, kz entscheidet auf was korrigiert wird
    ' ----------------------------------------------------------------------------
    Public Sub MBUF_tangente(ByVal kz As String, ByVal typ As String, ByVal mpx As Single, ByVal mpy As Single, ByVal ix As Single, ByVal iy As Single, ByVal tangente As Types.echtkoord)
        Dim vorx As Integer
        Dim vory As Integer
        Dim m As Single

        Dim alterFehlerZeile As Integer = csFehlerzeile
        csFehlerzeile = klModulID + 28
        'Vorzeichen der aktuellen Begrenzung bestimmen
        vorx = Math.Sign(ix - mpx)
        ' For type "a" the tangent runs the opposite way.
        If typ = "a" Then
            '-> etwas nachhinken, bei der Lage der Tangente von Kreisbogen
            vorx = -vorx

        End If

        'Vorzeichen der aktuellen Begrenzung bestimmen
        vory = Math.Sign(iy - mpy)
        If typ = "a" Then vory = -vory


        tangente.ax = ix
        tangente.ay = iy
        ' A horizontal radius gives a vertical tangent; otherwise m is the slope perpendicular to
        ' the radius. Example: centre (0,0) and point (0,5) give an end at (10,5). A point on the
        ' centre gives a zero-length tangent.
        If mpy = iy Then
            tangente.ex = tangente.ax
            tangente.ey = tangente.ay - vorx * 10
            If kz = "W" Then
                tangente.ay = tangente.ay + vorx * 10
            End If
        Else
            m = -(mpx - ix) / (mpy - iy)
            tangente.ex = tangente.ax + vory * 10
            tangente.ey = m * vory * 10 + tangente.ay
            ' "W" extends the tangent 10 units back as well, so it spans both sides of the point.
            If kz = "W" Then
                tangente.ax = tangente.ax - vory * 10
                tangente.ay = -m * vory * 10 + tangente.ay
            End If
        End If


        csFehlerzeile = alterFehlerZeile
    End Sub
End Module
