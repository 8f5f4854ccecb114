''' <summary>
''' Rescales the dimension entries held in vbldrutab when a reduced shape is given a new overall
''' width and height. KDIP_VERM_Umrechnen reads the shape from bits of the first character of
''' psPreistabByte and dispatches to one routine per shape. Each routine writes either through
''' SetzeEingabe, which rounds a value, stores it in wert and eingabe and can mirror it onto the
''' opposite side, or through SetzeRestEingabe, which lets one entry of a side absorb what is left
''' of a total. CSvugr(side, 0) and CSvugr(side, 1) give the first and last vbldrutab index of each
''' of the four sides.
''' </summary>
Public Module Erf10b

    Private Const klModul As Short = 6235
    Private Const klModulID As Integer = 6235000

    'Verminderter Typ: Segmentbogen

    'Idx im Array vugr (Verminderte Typen-Grenzen)
    Private Const kiLageUnten As Short = 1
    ''' <summary>
    ''' Side numbers 1 to 4 index the first dimension of CSvugr, and the vid loop in SetzeEingabe
    ''' walks them in this order. Going round, side 1 is opposite side 3 and side 2 is opposite side
    ''' 4.
    ''' </summary>
    Private Const kiLageRechts As Short = 2
    Private Const kiLageOben As Short = 3
    Private Const kiLageLinks As Short = 4
    ''' <summary>
    ''' A zero index tells SetzeRestEingabe to use the last entry of the side.
    ''' </summary>
    Private Const kiLetzterIdx As Short = 0  'letzer Idx in Laufrichtung von der aktuellen Lage aus gesehen

    Public Sub KDIP_VERM_Umrechnen(ByVal psPreistabByte As String, ByRef peBreite As Single, ByRef peHoehe As Single)

        Const CSFEHLERZEILE As String = "6235002"


        ' The old width and height are read before entries 1 and 2 are overwritten below, because
        ' the shape routines still use them as scale bases.
        Dim BreiteUrsprung As Single = vbldrutab(1).wert
        Dim HoeheUrsprung As Single = vbldrutab(2).wert

        '-> Abschneiden der Status-Bits (Unterseite u. Zylkanal)
        '-> Unterscheidung der verminderten Typen
        Dim ByteVermTyp As Short = (erfz25.Asc_C(psPreistabByte) And 28)

        KDIP_VERM_Umrechnen_SetzeEingabe(1, peBreite, 0)

        ' ByteVermTyp keeps only the bits 4, 8 and 16 (mask 28), so it is a multiple of 4 from 0
        ' to 28. For example, character code 45 gives 45 And 28 = 12, the Rundbogen case. The
        ' values 0 and 28 fall through to the normal scaling.
        Select Case True
            Case ByteVermTyp = 4 'Abgestumpftes Eck
                ' Entry 2 takes the width here, so this shape's height equals its width and
                ' peHoehe is not used.
                KDIP_VERM_Umrechnen_SetzeEingabe(2, peBreite, 0)

            Case ByteVermTyp = 8 'Halbkreis
                ' The half circle's height is half its width, e.g. width 90 gives entry 2 = 45,
                ' and the passed height is ignored.
                KDIP_VERM_Umrechnen_SetzeEingabe(2, peBreite / 2, 0)

            Case Else

                'Immer Höhe setzen und evtl. kopieren
                KDIP_VERM_Umrechnen_SetzeEingabe(2, peHoehe, 0)

                Select Case True
                    Case ByteVermTyp = 12 'Rundbogen
                        KDIP_VERM_Umrechnen_Rundbogen(peBreite, peHoehe)

                    Case ByteVermTyp = 16 'Segmentbogen
                        KDIP_VERM_Umrechnen_Segmentbogen(BreiteUrsprung, peBreite, peHoehe)

                    Case ByteVermTyp = 20 'Korbbogen
                        KDIP_VERM_Umrechnen_Korbbogen(BreiteUrsprung, peBreite, peHoehe)

                    Case ByteVermTyp = 24 'Rundecken
                        KDIP_VERM_Umrechnen_Rundecken(BreiteUrsprung, peBreite, peHoehe)

                    Case Else
                        'Normale verminderte Typen
                        KDIP_VERM_Umrechnen_Normal(BreiteUrsprung, HoeheUrsprung, peBreite, peHoehe)

                End Select
        End Select

    End Sub

    Public Sub KDIP_VERM_Umrechnen_Korbbogen(ByRef peBreiteUrsprung As Single, ByRef peBreite As Single, ByRef peHoehe As Single)

        Const CSFEHLERZEILE As String = "6235004"


        Dim peNeuerdeckmassvorsprung As Single

        ' Width scale factor, e.g. original 200 and new 150 give 0.75.
        Dim fac As Single = peBreite / peBreiteUrsprung

        Dim i As Short

        'Rest (Bogen)
        For i = CSvugr(3, 0) To CSvugr(3, 1) - 1
            KDIP_VERM_Umrechnen_SetzeEingabe(i, fac * vbldrutab(i).wert, 0)
        Next i

        ' The last side-3 entry takes up the difference, so side 3 sums exactly to the new width.
        ' Neither side-3 step mirrors its value.
        KDIP_VERM_Umrechnen_SetzeRestEingabe(3, 0, peBreite, 0)

        'Gerade neu und vergleichen
        Dim pstbo As Short = CSvugr(2, 1) - CSvugr(2, 0)

        'Alte Gerade addieren
        Dim peEdasii As Single = 0
        ' pstbo counts the side-2 entries except the last. Their old sum is taken before anything
        ' on side 2 is rewritten.
        For i = CSvugr(2, 0) To CSvugr(2, 1) - 1
            peEdasii = peEdasii + vbldrutab(i).wert
        Next i

        'Rechtwinkliges Dreieck
        peNeuerdeckmassvorsprung = peEdasii / peBreiteUrsprung

        'Neue Gerade größer als die alte -> umrechnen
        If peNeuerdeckmassvorsprung * peBreite <= peHoehe Then
            'Neue Gerade umrechnen und eintragen
            peEdasii = peNeuerdeckmassvorsprung * peBreite / pstbo

            'Neue gerade Teile eintragen
            For i = CSvugr(2, 0) To CSvugr(2, 1) - 1
                ' Example: old straight parts 20 + 20 over an original width of 200 give a ratio
                ' of 0.2. A new width of 150 then gives 30, which fits a height of 100, so each of
                ' the 2 parts becomes 15 and the last entry gets 100 - 30 = 70. Each part is
                ' mirrored to side 4.
                KDIP_VERM_Umrechnen_SetzeEingabe(i, peEdasii, -1)
            Next i

            'Letzen geraden Teil eintragen mit Rest Höhe
            KDIP_VERM_Umrechnen_SetzeRestEingabe(2, 0, peHoehe, -1)
        Else
            'aktuelle Höhe als Rest ansehen -> auf Länge teilen
            peEdasii = peHoehe / pstbo
            For i = CSvugr(2, 0) To CSvugr(2, 1) - 1
                ' When the scaled straight parts would exceed the height, they share the whole
                ' height evenly, e.g. height 24 over 2 parts gives 12 each. The last entry is then
                ' zeroed.
                KDIP_VERM_Umrechnen_SetzeEingabe(i, peEdasii, -1)
            Next i
            'Letztes Segment auf 0 setzen
            KDIP_VERM_Umrechnen_SetzeEingabe(CSvugr(2, 1), 0, -1)
        End If
    End Sub

    Public Sub KDIP_VERM_Umrechnen_Normal(ByRef peBreiteUrsprung As Single, ByRef peHoeheUrsprung As Single, ByRef peBreite As Single, ByRef peHoehe As Single)

        Const CSFEHLERZEILE As String = "6235006"


        'Normale verminderte Typen einfach faktorisieren
        Dim fBreite As Single = peBreite / peBreiteUrsprung
        ' Each factor is the new size over the original, e.g. original width 1000 and new width
        ' 800 give 0.8, so an 'O' entry of 250 becomes 200.
        Dim fHoehe As Single = peHoehe / peHoeheUrsprung
        Dim peDummy As Single

        ' Entries from 3 to CSanzu are visited: 'O' and 'U' scale with the width factor, and 'L'
        ' and 'R' scale with the height factor. Nothing is mirrored.
        For i As Short = 3 To Public50.CSanzu
            Select Case vbldrutab(i).kennung
                Case "O", "U"
                    peDummy = vbldrutab(i).wert * fBreite
                Case "L", "R"
                    peDummy = vbldrutab(i).wert * fHoehe
            End Select
            KDIP_VERM_Umrechnen_SetzeEingabe(i, peDummy, 0)
        Next i
    End Sub

    Public Sub KDIP_VERM_Umrechnen_Rundbogen(ByRef peBreite As Single, ByRef peHoehe As Single)


        Const CSFEHLERZEILE As String = "6235008"


        ' The arc needs half the width as height. For example, width 100 and height 80 set entry 3
        ' to 50 and the last side-2 entry to 80 minus the rest. Height 40 caps entry 3 at 40 and
        ' zeroes entry 4. Both branches mirror their values.
        If peBreite / 2 <= peHoehe Then
            'Nur geradeteil verstellen
            KDIP_VERM_Umrechnen_SetzeEingabe(3, peBreite / 2, -1)
            KDIP_VERM_Umrechnen_SetzeRestEingabe(2, 0, peHoehe, -1)
        Else
            'Bogen verkleinern und gerade auf 0 setzen
            KDIP_VERM_Umrechnen_SetzeEingabe(3, peHoehe, -1)
            KDIP_VERM_Umrechnen_SetzeEingabe(4, 0, -1)
        End If
    End Sub

    Public Sub KDIP_VERM_Umrechnen_Rundecken(ByRef peBreiteUrsprung As Single, ByRef peBreite As Single, ByRef peHoehe As Single)


        Const CSFEHLERZEILE As String = "6235010"

        ' The radius scales with the width, e.g. entry 3 of 30 with original width 120 and new
        ' width 80 gives 20.
        Dim peRadius As Single = vbldrutab(3).wert / peBreiteUrsprung * peBreite

        ' Entries 5 and 7 take the same radius without mirroring. When the radius exceeds the
        ' height, all three entries are capped at the height.
        If peRadius <= peHoehe Then
            KDIP_VERM_Umrechnen_SetzeEingabe(3, peRadius, -1)
            KDIP_VERM_Umrechnen_SetzeRestEingabe(2, 0, peHoehe, -1)
            KDIP_VERM_Umrechnen_SetzeEingabe(5, peRadius, 0)
            KDIP_VERM_Umrechnen_SetzeEingabe(7, peRadius, 0)
        Else
            'Bogen verkleinern und gerade auf 0 setzen
            KDIP_VERM_Umrechnen_SetzeEingabe(3, peHoehe, -1)
            KDIP_VERM_Umrechnen_SetzeEingabe(4, 0, -1)
            KDIP_VERM_Umrechnen_SetzeEingabe(5, peHoehe, 0)
            KDIP_VERM_Umrechnen_SetzeEingabe(7, peHoehe, 0)
        End If
        ' bogentab(1)'s radius is rebuilt from the new eingabe of entry 3, so entry 3 must already
        ' be set. bogentab(2) is then assigned the same radius.
        Call erfz25.ALLG_StringInByte("X", 1, 1, bogentab(1).radius.y)
        Call Telbetra.Construction.ByteBuffer.CopyTo(bogentab(1).radius.y, Telbetra.Construction.Text.StringTools.Val(vbldrutab(3).eingabe), 1)
        bogentab(2).radius = bogentab(1).radius

    End Sub

    Public Sub KDIP_VERM_Umrechnen_Segmentbogen(ByRef peBreiteUrsprung As Single, ByRef peBreite As Single, ByRef peHoehe As Single)


        Const CSFEHLERZEILE As String = "6235012"


        ' Unlike in Rundecken, peRadius here is only the ratio of entry 3 to the original width,
        ' and it is multiplied by the new width wherever it is used.
        Dim peRadius As Single = vbldrutab(3).wert / peBreiteUrsprung

        If peRadius * peBreite <= peHoehe Then
            KDIP_VERM_Umrechnen_SetzeEingabe(3, peRadius * peBreite, -1)
            KDIP_VERM_Umrechnen_SetzeRestEingabe(2, 0, peHoehe, -1)
        Else
            'Bogen verkleinern und gerade auf 0 setzen
            KDIP_VERM_Umrechnen_SetzeEingabe(3, peHoehe, -1)
            KDIP_VERM_Umrechnen_SetzeEingabe(4, 0, -1)
        End If

    End Sub

    ''' <summary>
    ''' Stores a rounded value in entry piIdxVerm. When pbKopiere is non-zero (callers pass -1), it
    ''' also writes the value to the matching entry of the opposite side.
    ''' </summary>
    Public Sub KDIP_VERM_Umrechnen_SetzeEingabe(ByRef piIdxVerm As Short, ByRef peWert As Single, ByRef pbKopiere As Short)


        Const CSFEHLERZEILE As String = "6235014"


        ' wert and eingabe are both taken from the rounded result, so they stay in step.
        vbldrutab(piIdxVerm).wert = erfz22.ALLG_Runden(peWert, 1)
        vbldrutab(piIdxVerm).eingabe = vbldrutab(piIdxVerm).wert

        If pbKopiere <> 0 Then
            Dim i, j, vid As Short

            'für 4 Lagen
            For vid = 1 To 4
                'Wert in Bereich?
                If CSvugr(vid, 1) >= piIdxVerm Then
                    For i = CSvugr(vid, 0) To CSvugr(vid, 1)
                        If i = piIdxVerm Then
                            ' (vid + 1) Mod 4 + 1 maps side 1 to 3, 2 to 4, 3 to 1 and 4 to 2. The
                            ' target keeps the same offset from its side's start, e.g. index 6 on
                            ' a side starting at 5 goes to the opposite side's start + 1.
                            j = (vid + 1) Mod 4 + 1
                            With vbldrutab(CSvugr(j, 0) + i - CSvugr(vid, 0))
                                .eingabe = vbldrutab(piIdxVerm).eingabe
                                .wert = vbldrutab(piIdxVerm).wert
                            End With
                            ' The copy is written directly rather than through this routine, and
                            ' the sub ends at the first match, so mirroring never chains.
                            Exit Sub
                        End If
                    Next i
                End If
            Next vid

        End If

    End Sub

    ''' <summary>
    ''' Sets entry piIdxVerm of side piLage to peGesamt minus the sum of the side's other entries,
    ''' so the side adds up to peGesamt.
    ''' </summary>
    Public Sub KDIP_VERM_Umrechnen_SetzeRestEingabe(ByRef piLage As Short, ByRef piIdxVerm As Short, ByRef peGesamt As Single, ByRef pbKopiere As Short)


        Const CSFEHLERZEILE As String = "6235016"


        ' Zero selects the side's last entry. Because the parameter is ByRef, a caller passing a
        ' variable gets the resolved index back.
        If piIdxVerm = 0 Then
            piIdxVerm = CSvugr(piLage, 1)
        End If

        Dim peRest As Single = 0
        Dim j As Short

        For j = CSvugr(piLage, 0) To CSvugr(piLage, 1)
            If j <> piIdxVerm Then
                peRest = peRest + vbldrutab(j).wert
            End If
        Next j
        ' Example: other entries of 15 and 15 with peGesamt 100 give 70. The difference is stored
        ' as it is, even when it falls below zero.
        KDIP_VERM_Umrechnen_SetzeEingabe(piIdxVerm, peGesamt - peRest, pbKopiere)

    End Sub

End Module
