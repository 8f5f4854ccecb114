Imports Telbetra.Construction.Types
Imports Telbetra.Construction.Utility
Imports Telbetra.Construction.Utility.CSOwnMath

''' <summary>
''' This module builds the closed outline of a glazing bar: how each end meets glass, frame, mullion
''' or another bar, how mitres are formed, and which sides and arcs are recorded.
''' </summary>
Public Module erfb07g
    Private Const klModul As Short = 6313
    Private Const klModulID As Integer = klModul * 1000

    ''' ----------------------------------------------------------------------------
    ''' <summary>
    ''' Dieses Unterprogramm erstellt für eine Sprosse den Umrißverlauf
    ''' </summary>
    ''' <param name="piIdx">Zeiger auf Struktur TESPR</param>
    ''' <param name="piAnz">Zeiger auf Umriß</param>
    ''' <param name="ptUmriss">Übergabe Struktur Umriß</param>
    ''' <param name="pbFehler">Fehler-Flag</param>
    ''' <param name="piPtrBenFehler">Ptr auf Sprossenbenutzer, auf dem der Fehler gemacht wurde</param>
    ''' <param name="pbMitFalscherGehrung">Auch auf falsche Gehrungen reagieren</param>
    ''' ----------------------------------------------------------------------------
    Public Sub UMRI_Sprosse(ByRef piIdx As Short, ByRef piAnz As Short, ByRef ptUmriss() As UmrissSeite,
                            ByRef pbFehler As Boolean, ByRef piPtrBenFehler As Short, Optional pbMitFalscherGehrung As Boolean = False)

        ' Every exit restores the caller's value of csFehlerzeile, so nested calls leave it as
        ' they found it.
        Dim ilZeile As Integer = csFehlerzeile
        Dim ilDaten() As Sprossendaten
        Dim ilHolzPfosten As Boolean
        Dim ilInnenliegend As Boolean

        csFehlerzeile = 6313002

        ReDim ilDaten(2)
        Initialize(ilDaten)

        '------------------------------------------------------------------------------------
        ' Variablwerte feststellen
        '------------------------------------------------------------------------------------
        ilHolzPfosten = CSaftmerk.material.IsWoodOrWoodAluminum

        ' The outline is rebuilt from the first entry on every call.
        piAnz = 0
        ' A positive gptr9 marks the bar as lying inside glazing. Its ends are then resolved
        ' against glass sides instead of frame fields.
        ilInnenliegend = BSspr(piIdx).gptr9 > 0

        ' This is reset here because UMRI_Sprosse_Daten only ever sets it to True.
        pbFehler = False
        'Daten für Verarbeitung abspeichern
        UMRI_Sprosse_Daten(ilInnenliegend, piIdx, ilDaten, pbFehler)

        ' On failure no outline is built and piAnz stays 0. piPtrBenFehler then names the bar user
        ' of this bar.
        If pbFehler Then
            piPtrBenFehler = SPR_IndexBenutzerAusBSspr(piIdx)
            csFehlerzeile = ilZeile
            Exit Sub
        End If

        '------------------------------------------------------------------------------------
        ' Um oberen Sprossenrand herum
        '------------------------------------------------------------------------------------

        'Seite 1 aufnehmen
        UMRI_SeiteAufnehmen(ilDaten(2).ePx(1), ilDaten(2).ePy(1), True, BSspr(piIdx).typ(1).ToString, BSspr(piIdx).ptrbogen(1), piAnz, ptUmriss, ilDaten(2).iAnsSnr(1), 0, True, False)

        'Laufende Ansichtachse 2
        If BSspr(piIdx).bAnkerPunkt(2) AndAlso Not ilDaten(2).bYspr Then
            ' End 2 is mitred only if it has an anchor point and is not a notched or cross end
            ' (bYspr). All other ends get a square face. The steps run in this order: side 1 up to
            ' end 2, end 2's face, side 2 back to end 1, end 1's face. Changing the order breaks
            ' the closed outline.
            UMRI_Sprosse_Gehrung(ilHolzPfosten, piIdx, 2, ilDaten, piAnz, ptUmriss, pbMitFalscherGehrung)
        Else
            UMRI_Sprosse_Stirn(ilInnenliegend, piIdx, 2, ilDaten, piAnz, ptUmriss)
        End If

        'Seite 2 aufnehmen
        UMRI_SeiteAufnehmen(ilDaten(1).ePx(2), ilDaten(1).ePy(2), True, BSspr(piIdx).typ(1).ToString, BSspr(piIdx).ptrbogen(2), piAnz, ptUmriss, ilDaten(1).iAnsSnr(2), 0, True, False)

        '------------------------------------------------------------------------------------
        ' Um unteren Sprossenrand herum
        '------------------------------------------------------------------------------------

        'Laufende Ansichtachse 1: Anschluß an Sprosse, Pfosten oder RE
        If BSspr(piIdx).bAnkerPunkt(1) And Not ilDaten(1).bYspr Then
            ' Same rule as for end 2. Both operands are evaluated here, which has no side effect.
            UMRI_Sprosse_Gehrung(ilHolzPfosten, piIdx, 1, ilDaten, piAnz, ptUmriss, pbMitFalscherGehrung)
        Else
            UMRI_Sprosse_Stirn(ilInnenliegend, piIdx, 1, ilDaten, piAnz, ptUmriss)
        End If

        '------------------------------------------------------------------------------------
        UMRI_ALLG_VorgKurs(False, piAnz, ptUmriss)

        csFehlerzeile = ilZeile

    End Sub

    ''' ----------------------------------------------------------------------------
    ''' <summary>
    ''' Dieses Unterprogramm bereitet die Daten für den Umriß einer Sprosse auf
    ''' </summary>
    ''' <param name="pbInnenliegend">Innenliegend ja/nein</param>
    ''' <param name="piIdx">Zeiger auf Struktur TESPR</param>
    ''' <param name="ptDaten">Zeiger auf die neu geschaffene Hilfsstruktur für die Daten</param>
    ''' <param name="pbFehler">Fehler-Flag</param>
    ''' <remarks>
    ''' vorher: PROZEDUR: UMRI_Sprosse_Daten
    ''' </remarks>
    ''' ----------------------------------------------------------------------------
    Public Sub UMRI_Sprosse_Daten(ByRef pbInnenliegend As Boolean, ByRef piIdx As Short,
                                  ByRef ptDaten() As Sprossendaten, ByRef pbFehler As Boolean)

        Dim ilZeile As Integer = csFehlerzeile
        Dim ilKreuzSpr As Short
        Dim ilSzoll As String = String.Empty
        Dim ilAnsicht As Short
        Dim k As Short, l As Short
        Dim ilKkoord() As echtkoord
        Dim ilKkoord_Kreuz As New echtkoord
        Dim ilKkoord_Spr As New echtkoord
        Dim ilKSx, ilKSy As Single

        csFehlerzeile = 6313004

        ReDim ilKkoord(2)
        Initialize(ilKkoord)

        'Daten für Verarbeitung abspeichern
        For k = 1 To 2
            For l = 1 To 2
                ' For inner bars, a connection whose magnitude is below 5000 is a glass cut number
                ' and must be translated to a glass side. Larger values refer to bars and are used
                ' as they stand. The index order is verbindung(side, end).
                If pbInnenliegend And Math.Abs(BSspr(piIdx).verbindung(l, k)) < 5000 Then
                    'Innenliegende Sprosse an einer Scheibe
                    ptDaten(k).iAnsSnr(l) = SCHB_indexinScheibeausSchnitt(l, k, piIdx, BSspr(piIdx).gptr9)
                    ' A result of 0 means no glass side was found. The whole outline is abandoned
                    ' with pbFehler set.
                    If ptDaten(k).iAnsSnr(l) = 0 Then
                        pbFehler = True
                        csFehlerzeile = ilZeile
                        Exit Sub
                    End If
                    'RE oder Pfosten
                    If BSglasseite(ptDaten(k).iAnsSnr(l)).urseite > 5000 Then
                        ' From here on this end is addressed through urseite, so later code sees a
                        ' value above 5000 and treats it like a bar reference.
                        ptDaten(k).iAnsSnr(l) = BSglasseite(ptDaten(k).iAnsSnr(l)).urseite
                    End If
                Else
                    'Sprosse oder Riegel od. Pfosten
                    ptDaten(k).iAnsSnr(l) = BSspr(piIdx).verbindung(l, k)
                End If

            Next
        Next
        '
        'Sprossenseite abspeichern
        For l = 1 To 2
            ' ptDaten(1) gets the start points of both sides and ptDaten(2) their end points. So
            ' the ptDaten index is the bar end, and the ePx/ePy index is the side.
            ptDaten(1).ePx(l) = BSspr(piIdx).seiteLiRe(l).ax
            ptDaten(1).ePy(l) = BSspr(piIdx).seiteLiRe(l).ay
            ptDaten(2).ePx(l) = BSspr(piIdx).seiteLiRe(l).ex
            ptDaten(2).ePy(l) = BSspr(piIdx).seiteLiRe(l).ey
        Next

        ' Here l is the bar end, not the side.
        For l = 1 To 2
            'Klinkschnitt feststellen
            If BSspr(piIdx).bKlinkschnitt(l) Then
                ' A notched end is routed to the square path in UMRI_Sprosse even if it has an
                ' anchor point.
                ptDaten(l).bYspr = True
                ptDaten(l).eKSx = BSspr(piIdx).tKlinkpunkt(l).ePx
                ptDaten(l).eKSy = BSspr(piIdx).tKlinkpunkt(l).ePy
                ' The notch point is kept as stored. The neighbour search only runs when side 3 is
                ' not at the anchor point, and it may move this end's side points onto a
                ' neighbouring bar.
                If Not BSspr(piIdx).bSeite3InAnkerpunkt(l) Then
                    UMRI_Sprosse_Daten_Klinkpunkt(piIdx, l, ptDaten)
                End If
            End If

            'Gehrung oder Kreuzsprosse
            If BSspr(piIdx).bAnkerPunkt(l) Then
                ptDaten(l).bSprGehrung = True
            End If
        Next

        'Völlige Kreuzsprosse
        ilKreuzSpr = (Asc_C(BSspr(piIdx).kztyp) And 48) / 16
        ' ilKreuzSpr is 0 to 3, taken from bits 16 and 32 of kztyp. For example, a code of 32
        ' gives 32/16 = 2. Zero means the bar is not part of a full cross.
        If ilKreuzSpr > 0 Then
            ilSzoll = BSsprbenutzer(BSspr(piIdx).ptrben).daten.typeingabe
            ' Only the last character of typeingabe is used, and the cases below expect "0" to
            ' "3".
            ilSzoll = Right(ilSzoll, 1)

            ' The three pieces of a cross lie at consecutive indexes. Whichever piece piIdx is, l
            ' becomes the first and k the third. For example, case 2 with piIdx 10 gives l = 9 and
            ' k = 11. Those indexes must exist in BSspr.
            Select Case ilKreuzSpr
                Case 1
                    'kleinere, untere Sprosse
                    l = piIdx
                    k = piIdx + 2
                Case 2
                    'größere, obere Sprosse
                    l = piIdx - 1
                    k = piIdx + 1
                Case 3
                    'kleinere, obere Sprosse
                    l = piIdx - 2
                    k = piIdx
            End Select

            'Anschluß von Sprossen am Rand feststellen
            Select Case ilSzoll & ilKreuzSpr
                ' The key joins both digits, so ilSzoll "2" with ilKreuzSpr 1 gives "21".
                ' ilAnsicht picks the end (1 or 2) that stops at the cross.
                Case "01", "03", "13", "21", "31", "32"
                    'Obere Seite 2 der klein. Spr. muß man holen
                    'untere Seite 1 der größeren Spr. holen 
                    ilAnsicht = 2
                Case "02", "11", "12", "22", "23", "33"
                    'obere Seite 2 der klein. Spr. muß man holen
                    'obere Seite 2 der größeren Spr. holen 
                    ilAnsicht = 1
            End Select

            ' That end is then handled like a notched end and recorded as a mitre.
            ptDaten(ilAnsicht).bYspr = True
            ptDaten(ilAnsicht).bSprGehrung = True

            '----------------------------------------------------------------------------------
            'Klinkpunkt feststellen
            '----------------------------------------------------------------------------------
            'Koordinate Kreuzsprosse
            ilKkoord(1) = BSspr(k).seiteLiRe(1).Clone() 'obere Sprosse

            ' This is a string comparison: "2" and "3" sort above "1". For those, the upper bar's
            ' side is reversed so its end point lies at the crossing.
            If ilSzoll > "1" Then
                Swap(ilKkoord(1).ax, ilKkoord(1).ex)
                Swap(ilKkoord(1).ay, ilKkoord(1).ey)
            End If

            If ilSzoll = "0" Then
                'graue Sprosse -->Seite 2
                ilKkoord(2) = BSspr(l).seiteLiRe(2).Clone()      'untere Sprosse
            Else
                'blaue, rote oder gelbe Sprosse -->Seite 1
                ilKkoord(2) = BSspr(l).seiteLiRe(1).Clone()      'untere Sprosse
            End If

            ' The lower bar's side is reversed for every variant except "1".
            If ilSzoll <> "1" Then
                Swap(ilKkoord(2).ax, ilKkoord(2).ex)
                Swap(ilKkoord(2).ay, ilKkoord(2).ey)
            End If

            ' The lower side is made to start where the upper side ends. Both lines then share the
            ' corner the bisector runs from, while the lower side keeps its direction point.
            ilKkoord(2).ax = ilKkoord(1).ex
            ilKkoord(2).ay = ilKkoord(1).ey

            ALLG_Winkelhalbierende(ilKkoord_Kreuz, ilKkoord(1), ilKkoord(2), False, 0, 0)

            'dieser mittelpunkt ist die Mitte der großen Sprosse
            ilKkoord_Spr.ax = (BSspr(k).seiteLiRe(1).ax + BSspr(k).seiteLiRe(2).ax) / 2
            ilKkoord_Spr.ay = (BSspr(k).seiteLiRe(1).ay + BSspr(k).seiteLiRe(2).ay) / 2
            ilKkoord_Spr.ex = (BSspr(k).seiteLiRe(1).ex + BSspr(k).seiteLiRe(2).ex) / 2
            ilKkoord_Spr.ey = (BSspr(k).seiteLiRe(1).ey + BSspr(k).seiteLiRe(2).ey) / 2

            ' The notch point is where the wide bar's centre line meets the corner bisector. If
            ' there is no single intersection (result other than 1), eKSx/eKSy keep their previous
            ' values.
            If Schnittlinielinie(ilKkoord_Spr.ax, ilKkoord_Spr.ay, ilKkoord_Spr.ex, ilKkoord_Spr.ey,
                 ilKkoord_Kreuz.ax, ilKkoord_Kreuz.ay, ilKkoord_Kreuz.ex, ilKkoord_Kreuz.ey,
                 ilKSx, ilKSy, False) = 1 Then
                ptDaten(ilAnsicht).eKSx = ilKSx
                ptDaten(ilAnsicht).eKSy = ilKSy
            End If

            ' Only cases 1 and 2 move a side end point onto the third bar's side 1 or 2. Case 3
            ' keeps the bar's own side coordinates.
            If ilKreuzSpr = 1 Or ilKreuzSpr = 2 Then
                If ilKreuzSpr = 1 Then
                    k = piIdx + 2
                    Select Case ilSzoll
                        Case "0"
                            ptDaten(2).ePx(2) = BSspr(k).seiteLiRe(1).ex
                            ptDaten(2).ePy(2) = BSspr(k).seiteLiRe(1).ey
                        Case "1"
                            ptDaten(1).ePx(1) = BSspr(k).seiteLiRe(1).ex
                            ptDaten(1).ePy(1) = BSspr(k).seiteLiRe(1).ey
                        Case "2"
                            ptDaten(2).ePx(1) = BSspr(k).seiteLiRe(1).ax
                            ptDaten(2).ePy(1) = BSspr(k).seiteLiRe(1).ay
                        Case "3"
                            ptDaten(2).ePx(1) = BSspr(k).seiteLiRe(1).ax
                            ptDaten(2).ePy(1) = BSspr(k).seiteLiRe(1).ay
                    End Select
                ElseIf ilKreuzSpr = 2 Then
                    k = piIdx + 1
                    Select Case ilSzoll
                        Case "0"
                            ptDaten(1).ePx(2) = BSspr(k).seiteLiRe(2).ex
                            ptDaten(1).ePy(2) = BSspr(k).seiteLiRe(2).ey
                        Case "1"
                            ptDaten(1).ePx(2) = BSspr(k).seiteLiRe(2).ex
                            ptDaten(1).ePy(2) = BSspr(k).seiteLiRe(2).ey
                        Case "2"
                            ptDaten(1).ePx(1) = BSspr(k).seiteLiRe(2).ax
                            ptDaten(1).ePy(1) = BSspr(k).seiteLiRe(2).ay
                        Case "3"
                            ptDaten(2).ePx(2) = BSspr(k).seiteLiRe(2).ax
                            ptDaten(2).ePy(2) = BSspr(k).seiteLiRe(2).ay
                    End Select
                End If
            End If
        End If

        csFehlerzeile = ilZeile

    End Sub

    ''' ----------------------------------------------------------------------------
    ''' <summary>
    ''' Dieses Unterprogramm erstellt den Profilumriß einer Sprosse, wenn
    ''' sie rechtwinklig endet.
    ''' </summary>
    ''' <param name="pbInnenliegend">(I) True = innenliegend, False = außenliegend</param>
    ''' <param name="piIdx">Zeiger auf Sprossendatei</param>
    ''' <param name="piLageAE">Sprossenachse</param>
    ''' <param name="ptDaten">Datenarray mit den wichtigen Teilen der Sprossendatei</param>
    ''' <param name="piAnz">Umrißzähler</param>
    ''' <param name="ptUmriss">Aufnahme-Struktur für den Umriß</param>
    ''' <remarks>
    ''' vorher: PROZEDUR: UMRI_Sprosse_Stirn
    ''' </remarks>
    ''' ----------------------------------------------------------------------------
    Public Sub UMRI_Sprosse_Stirn(ByRef pbInnenliegend As Boolean, ByRef piIdx As Short,
                                  ByRef piLageAE As Short, ByRef ptDaten() As Sprossendaten,
                                  ByRef piAnz As Short, ByRef ptUmriss() As UmrissSeite)

        Dim ilZeile As Integer = csFehlerzeile
        Dim ilSeiteProfilende As Short

        csFehlerzeile = 6313006

        ' The face side equals the end number: end 1 closes at side 1's point and end 2 at side
        ' 2's point.
        ilSeiteProfilende = piLageAE

        ' At a notched end two straight points are recorded: first the notch point, then the side
        ' point. Both refer to iAnsSnr(1).
        If ptDaten(piLageAE).bYspr Then
            UMRI_Sprosse_Stirn_Seite(piLageAE, piIdx, pbInnenliegend, ptDaten(piLageAE).iAnsSnr(1),
                                     ptDaten(piLageAE).eKSx, ptDaten(piLageAE).eKSy, piAnz, ptUmriss, "l", ptDaten(piLageAE).bSprGehrung)
            UMRI_Sprosse_Stirn_Seite(piLageAE, piIdx, pbInnenliegend, ptDaten(piLageAE).iAnsSnr(1),
                                     ptDaten(piLageAE).ePx(ilSeiteProfilende), ptDaten(piLageAE).ePy(ilSeiteProfilende), piAnz, ptUmriss, "l", ptDaten(piLageAE).bSprGehrung)
        Else
            ' Both sides of this end meet the same element, ignoring sign, so a single face entry
            ' is enough.
            If Math.Abs(ptDaten(piLageAE).iAnsSnr(1)) = Math.Abs(ptDaten(piLageAE).iAnsSnr(2)) Then
                UMRI_Sprosse_Stirn_Seite(piLageAE, piIdx, pbInnenliegend, ptDaten(piLageAE).iAnsSnr(1),
                                         ptDaten(piLageAE).ePx(ilSeiteProfilende), ptDaten(piLageAE).ePy(ilSeiteProfilende), piAnz, ptUmriss)
            Else
                Dim ilAufnahmeVon, ilAufnahmeBis As Short

                ' The walk runs from one side's element to the other's. End 1 goes from side 2's
                ' element to side 1's, and end 2 goes the other way, which matches the outline
                ' direction.
                If piLageAE = 1 Then
                    ilAufnahmeVon = Math.Abs(ptDaten(piLageAE).iAnsSnr(2))
                    ilAufnahmeBis = Math.Abs(ptDaten(piLageAE).iAnsSnr(1))
                Else
                    ilAufnahmeVon = Math.Abs(ptDaten(piLageAE).iAnsSnr(1))
                    ilAufnahmeBis = Math.Abs(ptDaten(piLageAE).iAnsSnr(2))
                End If

                ' The walk only applies when both references are plain glass-side or frame-field
                ' numbers. Any value of 5000 or more is handled by intersection instead.
                If ilAufnahmeVon < 5000 And ilAufnahmeBis < 5000 Then
                    Dim k As Short

                    k = ilAufnahmeVon
                    ' The loop body runs at least once. It records each element's end point and
                    ' then moves to the successor. The target element itself is recorded by the
                    ' call after the walk. The target must be reachable through the successor
                    ' chain, or the loop does not end.
                    Do
                        If pbInnenliegend Then

                            'Wenn kein Einstand berücksichtigt wird, darf man bei Scheiben nicht
                            'zwangsweise den gedachten Scheibenrand als Bezugslinie für das Profilende
                            'nehmen.

                            If gbGlasProdukt AndAlso gbExakteTyp6Sprossen AndAlso CSaftmerk.achsmass <> -1 Then
                                UMRI_Sprosse_Stirn_Seite(piLageAE, piIdx, pbInnenliegend, k,
                                                         BSglasseite(k).tAbstHaI.ex, BSglasseite(k).tAbstHaI.ey, piAnz, ptUmriss)
                            Else
                                UMRI_Sprosse_Stirn_Seite(piLageAE, piIdx, pbInnenliegend, k,
                                                         BSglasseite(k).tKoord.ex, BSglasseite(k).tKoord.ey, piAnz, ptUmriss)
                            End If

                            ' The next glass side comes from wptr.
                            k = BSglasseite(k).wptr
                        Else
                            'Anfang und Ende des Profils ist das Ende der Sprosse
                            UMRI_Sprosse_Stirn_Seite(piLageAE, piIdx, pbInnenliegend, k,
                                                     BS1felds(k).innen.ex, BS1felds(k).innen.ey, piAnz, ptUmriss)
                            ' The next frame field comes from Nachfolgerflg.
                            k = Nachfolgerflg(k, 1, BS1felds, False)
                        End If
                    Loop Until k = ilAufnahmeBis
                Else
                    'Wenn eine der Seiten durch eine Pfostenseite oder den RE beschrieben wird,
                    'dann wird der Endpunkt über die Schnittpunkte der Außen- bzw. Scheibenkontur 
                    'mit den Pfosten bzw der Sprosse bestimmt.
                    'Dann wird auf jeden Fall die Seite auch im Umriß aufgenommen.

                    UMRI_Sprosse_Stirn_Schnitt(piIdx, pbInnenliegend, piLageAE, ptDaten, piAnz, ptUmriss)
                End If

                'Aktuelle Seite aufnehmen
                UMRI_Sprosse_Stirn_Seite(piLageAE, piIdx, pbInnenliegend, ptDaten(piLageAE).iAnsSnr(ilSeiteProfilende),
                                         ptDaten(piLageAE).ePx(ilSeiteProfilende), ptDaten(piLageAE).ePy(ilSeiteProfilende), piAnz, ptUmriss)
            End If
        End If

        csFehlerzeile = ilZeile

    End Sub

    ''' ----------------------------------------------------------------------------
    ''' <summary>
    ''' Eine Stirnseite einer Sprosse als Umriß aufnehmen
    ''' </summary>
    ''' <param name="piLageAE">Laufende Ansichtachse</param>
    ''' <param name="piIdx">Zeiger auf Struktur TESPR</param>
    ''' <param name="pbInnenliegend">Innenliegend ja/nein</param>
    ''' <param name="piSnr">Scheiben- oder Sprossennummer</param>
    ''' <param name="peX">Punkts-X-Koordinate abspeichern für die Seite oder 
    ''' Aufnahmekoordinate für das Profilende von rechts- oder linksliegenden Elementen in Sprossen</param>
    ''' <param name="peY">Punkts-Y-Koordinate abspeichern für die Seite oder 
    ''' Aufnahmekoordinate für das Profilende von rechts- oder linksliegenden Elementen in Sprossen</param>
    ''' <param name="piAnz">Index auf Umriß</param>
    ''' <param name="ptUmriss">Struktur für den Umriß</param>
    ''' <param name="psTyp">In diesem String wird die Information mitgegeben, wie das Profilende einer anschließenden
    ''' Sprosse definiert ist. Es ist wichtig oder nur dann möglich, wenn eine Sprosse an einer Sprosse endet, weil
    ''' es sich um eine Kreuzsprosse handelt.</param>
    ''' <param name="pbSprGehrung">Gehrung an diesem Sprossenende</param>
    ''' <remarks>
    ''' vorher: PROZEDUR:  UMRI_Sprosse_Stirn_Seite
    ''' </remarks>
    ''' ----------------------------------------------------------------------------
    Public Sub UMRI_Sprosse_Stirn_Seite(ByVal piLageAE As Short, ByRef piIdx As Short,
                                        ByRef pbInnenliegend As Boolean, ByRef piSnr As Short, ByRef peX As Single, ByRef peY As Single,
                                        ByRef piAnz As Short, ByRef ptUmriss() As UmrissSeite,
                                        Optional ByVal psTyp As String = "", Optional pbSprGehrung As Boolean = False)

        Dim ilZeile As Integer = csFehlerzeile
        Dim ilBogptr As Short
        Dim ilAnschlussPtr As Short
        Dim ilSprossenProfilSeite As Short
        Dim ilFeldNr As Short
        Dim ilEinlegerPtr As Short
        Dim ilRadiusAnpassen As Boolean
        Dim ilRadius As Single
        Dim ilEinstand(1) As Single
        Dim ilSzoll1 As String = String.Empty

        csFehlerzeile = 6313010

        ' The sign of piSnr only encodes direction. Lookups use the magnitude, but the signed
        ' value is what is recorded.
        ilSprossenProfilSeite = Math.Abs(piSnr)

        ilRadiusAnpassen = False
        ilRadius = 0

        ' Values below 5000 are glass sides (inner bars) or frame fields (outer bars). Larger
        ' values are a bar index plus 5000.
        If ilSprossenProfilSeite < 5000 Then

            'Die Seite ist beschrieben durch eine Glas- oder Pfostenseite
            If pbInnenliegend Then
                'Scheibe

                ilSzoll1 = BSglasseite(ilSprossenProfilSeite).typ.ToString
                ilBogptr = BSglasseite(ilSprossenProfilSeite).bptr

                'Einstand durch Abstandhalter bestimmen
                SCHB_EinstaendeAbstHalter(BSspr(piIdx).gptr9, ilEinstand)

                ' Only the first spacer offset is used, and it is passed negated. Frame fields
                ' pass 0.
                ilRadius = -ilEinstand(1)
            Else
                'Pfosten (DB)
                ilRadiusAnpassen = True

                ilSzoll1 = BS1felds(ilSprossenProfilSeite).sTypER.ToString
                ilBogptr = BS1felds(ilSprossenProfilSeite).ptr

                'Bei Einlegern den obersten Einleger als Anschluß verwenden
                If BS1felds(ilSprossenProfilSeite).anzeinl > 0 Then
                    ilFeldNr = Asc_C(Left(BSspr(piIdx).feldnr.ToString, 1))
                    ilEinlegerPtr = ALLG_EINL_ObersterEinleger(False, ilFeldNr, ilSprossenProfilSeite, 0, BS1fz.einlf + 1, BS1bld, BS1felds, BS1einlf, BS1einl, True, False, 0)
                    ' A result above 5000 is an insert index plus 5000. Any other result keeps the
                    ' frame field's own arc.
                    If ilEinlegerPtr > 5000 Then
                        ilEinlegerPtr = ilEinlegerPtr - 5000
                        ' An insert with its own arc replaces the frame arc, is typed "i", and
                        ' skips the radius correction below.
                        If BS1einl(ilEinlegerPtr).iNrER > 0 Then
                            ilRadiusAnpassen = False
                            ilBogptr = BSeinlER(BS1einl(ilEinlegerPtr).iNrER).iBogPtr
                            ilSzoll1 = "i"
                        End If
                    End If
                End If
            End If

            ' A "k" side is recorded as "i".
            If ilSzoll1 = "k" Then
                ilSzoll1 = "i"
            End If
        Else
            'Die Seite ist beschrieben durch eine Sprossenseite
            If psTyp = "l" Then
                'Der Aufrufer hat zu verstehen gegeben, daß es sich um ein linksliegendes Profilende handelt.
                ilSzoll1 = "l"
            Else
                'Es handelt sich ganz normal um eine Sprossenseite, die beschrieben ist
                ilAnschlussPtr = ilSprossenProfilSeite - 5000
                ilSzoll1 = BSspr(ilAnschlussPtr).typ(1).Value

                ' For a curved neighbour bar the helper may swap "i" and "a" and chooses the arc
                ' of the neighbour's side 1 or 2. A straight neighbour leaves ilBogptr at 0.
                If ilSzoll1 <> "l" Then
                    UMRI_Sprosse_Stirn_Seite_VonLoderR(piLageAE, piIdx, ilAnschlussPtr, ilSzoll1, ilBogptr)
                End If
            End If
        End If

        UMRI_SeiteAufnehmen(peX, peY, False, ilSzoll1, ilBogptr, piAnz, ptUmriss, piSnr, ilRadius, True, pbSprGehrung)

        'Radius auf die Innenkante des Pfostens umrechnen
        If ilRadiusAnpassen Then
            If ilSzoll1 = "i" Then
                ptUmriss(piAnz).eRad = ptUmriss(piAnz).eRad - BS1felds(ilSprossenProfilSeite).eBreiteER - BS1felds(ilSprossenProfilSeite).einlbr
            ElseIf ilSzoll1 = "a" Then
                ptUmriss(piAnz).eRad = ptUmriss(piAnz).eRad + BS1felds(ilSprossenProfilSeite).breite + BS1felds(ilSprossenProfilSeite).einlbr
            End If
        End If

        csFehlerzeile = ilZeile
    End Sub


    ''' ----------------------------------------------------------------------------
    ''' <summary>
    ''' Schnittpunkt eines Profilendes einer Sprosse mit seinem Anschluß ermitteln
    ''' </summary>
    ''' <param name="piIdx">Zeiger auf Struktur TESPR</param>
    ''' <param name="pbInnenliegend">Innenliegend ja/nein</param>
    ''' <param name="piLageAE">Laufende Ansichtachse</param>
    ''' <param name="ptDaten">Sprossendatendefinition</param>
    ''' <param name="piAnz">Index auf Umriß</param>
    ''' <param name="ptUmriss">Struktur für den Umriß</param>
    ''' <remarks>
    ''' vorher: PROZEDUR:  UMRI_Sprosse_Stirn_Schnitt
    ''' </remarks>
    ''' ----------------------------------------------------------------------------
    Public Sub UMRI_Sprosse_Stirn_Schnitt(ByVal piIdx As Short, ByRef pbInnenliegend As Boolean, ByRef piLageAE As Short,
                                          ByRef ptDaten() As Sprossendaten, ByRef piAnz As Short, ByRef ptUmriss() As UmrissSeite)

        Dim ilZeile As Integer = csFehlerzeile
        Dim k As Short
        Dim ilBogPtr(2) As Short
        Dim ilPtr As Short
        Dim ilSprossenTyp As Short
        Dim ilNeuerAnschlag As Boolean
        Dim ilEinstand(1) As Single
        Dim ilKoord(2) As echtkoord
        Dim ilRadius(2), ilMpx(2), ilMpy(2) As Single
        Dim ilXs, ilYs As Single
        Dim ilEin As Single
        Dim ilSzoll(2) As String
        Dim ilBog1Seite As Boolean

        Dim ilAnschlussPtr As Short

        csFehlerzeile = 6313008

        Initialize(ilKoord)
        Initialize(ilSzoll, String.Empty)

        If pbInnenliegend Then
            'Die Einstände, die die Quadrantenpunkte am inneren Scheibenrand exakt
            'definieren
            SCHB_EinstaendeAbstHalter(BSspr(piIdx).gptr9, ilEinstand)
        End If

        For k = 1 To 2
            ilEin = 0
            ' An inner bar meeting another bar of type 1 or 2 is offset by that bar's glass
            ' einstand minus the spacer einstand. Positive references use kurs "3" and flip the
            ' sign, negative ones use "7".
            If Math.Abs(ptDaten(piLageAE).iAnsSnr(k)) > 5000 And pbInnenliegend Then
                'Sprossenseite
                ilPtr = Math.Abs(ptDaten(piLageAE).iAnsSnr(k)) - 5000
                ilSprossenTyp = ALLG_SprossenTyp(ilPtr)
                If ilSprossenTyp = 1 Or ilSprossenTyp = 2 Then
                    Dim tEckPtr(1) As koordinatenfeld
                    Initialize(tEckPtr)

                    tEckPtr(1).koord = BSspr(ilPtr).seiteLiRe(1).Clone()
                    If ptDaten(piLageAE).iAnsSnr(k) > 5000 Then tEckPtr(1).kurs = "3"c Else tEckPtr(1).kurs = "7"c

                    ilEin = SPR_UmrBerechnung_Glas_Einstand(ilPtr, tEckPtr(1)) - ilEinstand(1)
                    If ptDaten(piLageAE).iAnsSnr(k) > 5000 Then ilEin = -ilEin
                End If
            End If

            ' Positive references use the neighbour's side 2, and negative references use its side
            ' 1.
            If ptDaten(piLageAE).iAnsSnr(k) > 5000 Then
                'Sprossenseite
                ilPtr = ptDaten(piLageAE).iAnsSnr(k) - 5000
                ilKoord(k) = BSspr(ilPtr).seiteLiRe(2).Clone()
                ilSzoll(k) = BSspr(ilPtr).typ(1).ToString
                If BSspr(ilPtr).ptrbogen(2) > 0 Then
                    ilRadius(k) = BSbogen(BSspr(ilPtr).ptrbogen(2)).radius
                    If ilEin <> 0 Then
                        If ilSzoll(k) = "a" Then
                            ' An outer arc grows by the offset, and any other arc shrinks by it.
                            ilRadius(k) = ilRadius(k) + ilEin
                        Else
                            ilRadius(k) = ilRadius(k) - ilEin
                        End If
                    End If
                    ilMpx(k) = BSbogen(BSspr(ilPtr).ptrbogen(2)).mpx
                    ilMpy(k) = BSbogen(BSspr(ilPtr).ptrbogen(2)).mpy
                    ' The adjusted radius goes into a fresh arc slot, so the neighbour's own arc
                    ' keeps its radius. These temporary arcs are marked "F" at the end.
                    ilBogPtr(k) = BOG_zeigerholen(0)
                    BSbogen(ilBogPtr(k)) = BSbogen(BSspr(ilPtr).ptrbogen(2)).Clone()
                    BSbogen(ilBogPtr(k)).radius = ilRadius(k)
                Else
                    ilBogPtr(k) = 0
                    If ilEin <> 0 Then
                        Dim ilx, ily As Single
                        ' A straight side is moved parallel by the offset, shifting start and end
                        ' by the same vector.
                        ParallelPunkt(BSspr(ilPtr).kurs.ToString, ilKoord(k), ilEin, ilx, ily, False)
                        ilKoord(k).ax = ilKoord(k).ax + ilx
                        ilKoord(k).ay = ilKoord(k).ay + ily
                        ilKoord(k).ex = ilKoord(k).ex + ilx
                        ilKoord(k).ey = ilKoord(k).ey + ily
                    End If
                End If

            ElseIf Math.Abs(ptDaten(piLageAE).iAnsSnr(k)) > 5000 Then
                'Sprossenseite
                ilPtr = Math.Abs(ptDaten(piLageAE).iAnsSnr(k)) - 5000
                ilKoord(k) = BSspr(ilPtr).seiteLiRe(1).Clone()
                ilSzoll(k) = BSspr(ilPtr).typ(1).ToString
                If BSspr(ilPtr).ptrbogen(1) > 0 Then
                    ilRadius(k) = BSbogen(BSspr(ilPtr).ptrbogen(1)).radius
                    If ilEin <> 0 Then
                        If ilSzoll(k) = "a" Then
                            ilRadius(k) = ilRadius(k) + ilEin
                        Else
                            ilRadius(k) = ilRadius(k) - ilEin
                        End If
                    End If
                    ilMpx(k) = BSbogen(BSspr(ilPtr).ptrbogen(1)).mpx
                    ilMpy(k) = BSbogen(BSspr(ilPtr).ptrbogen(1)).mpy
                    ilBogPtr(k) = BOG_zeigerholen(0)
                    BSbogen(ilBogPtr(k)) = BSbogen(BSspr(ilPtr).ptrbogen(1)).Clone()
                    BSbogen(ilBogPtr(k)).radius = ilRadius(k)
                Else
                    ilBogPtr(k) = 0
                    If ilEin <> 0 Then
                        Dim ilx, ily As Single
                        ParallelPunkt(BSspr(ilPtr).kurs.ToString, ilKoord(k), ilEin, ilx, ily, False)
                        ilKoord(k).ax = ilKoord(k).ax + ilx
                        ilKoord(k).ay = ilKoord(k).ay + ily
                        ilKoord(k).ex = ilKoord(k).ex + ilx
                        ilKoord(k).ey = ilKoord(k).ey + ily
                    End If
                End If
            Else
                'Pfosten- oder RE-Seite
                ilPtr = ptDaten(piLageAE).iAnsSnr(k)
                If pbInnenliegend Then
                    'Es werden nur Pfosten der Innenliegenden Scheibe berücksichtigt
                    ilSzoll(k) = BSglasseite(ilPtr).typ.ToString
                    ' Glass-side arcs are copied unchanged, with no radius correction.
                    ilKoord(k) = BSglasseite(ilPtr).tKoord.Clone()
                    If ilSzoll(k) <> "l" Then
                        ilRadius(k) = BSbogen(BSglasseite(ilPtr).bptr).radius
                        ilMpx(k) = BSbogen(BSglasseite(ilPtr).bptr).mpx
                        ilMpy(k) = BSbogen(BSglasseite(ilPtr).bptr).mpy
                        ilBogPtr(k) = BOG_zeigerholen(0)
                        BSbogen(ilBogPtr(k)) = BSbogen(BSglasseite(ilPtr).bptr).Clone()
                    End If
                Else
                    'Es werden nur Pfosten der Außenliegenden Scheibe berücksichtigt
                    ilKoord(k) = BS1felds(ilPtr).innen.Clone()
                    ilSzoll(k) = BS1felds(ilPtr).typ.ToString
                    If BS1felds(ilPtr).typ <> "l" Then
                        If BS1felds(ilPtr).typ <> "a" Then
                            ' A frame arc is moved to the field's inner edge. For example, radius
                            ' 800, breite 50 and einlbr 8 give 742, or 858 for "a".
                            ilRadius(k) = BSbogen(BS1felds(ilPtr).ptr).radius - BS1felds(ilPtr).breite - BS1felds(ilPtr).einlbr
                        Else
                            ilRadius(k) = BSbogen(BS1felds(ilPtr).ptr).radius + BS1felds(ilPtr).breite + BS1felds(ilPtr).einlbr
                        End If
                        ilMpx(k) = BSbogen(BS1felds(ilPtr).ptr).mpx
                        ilMpy(k) = BSbogen(BS1felds(ilPtr).ptr).mpy
                        ilBogPtr(k) = BOG_zeigerholen(0)
                        BSbogen(ilBogPtr(k)) = BSbogen(BS1felds(ilPtr).ptr).Clone()
                        BSbogen(ilBogPtr(k)).radius = ilRadius(k)
                    End If
                End If
            End If
        Next

        'Den Schnittpunkt mit der Außenlinie der Sprosse feststellen
        UMRI_Pfosten_Stirn_Schnitt(ilSzoll, ilKoord, ilMpx, ilMpy, ilRadius,
                            ptDaten(piLageAE).ePx(1), ptDaten(piLageAE).ePy(1), ptDaten(piLageAE).ePx(2), ptDaten(piLageAE).ePy(2), ilXs, ilYs, ilBog1Seite)
        ' The intersection is recorded only if it differs by at least 0.1 in x or y from both side
        ' points of this end.
        ilNeuerAnschlag = True

        For k = 1 To 2
            If Math.Abs(ptDaten(piLageAE).ePx(k) - ilXs) < 0.1 And Math.Abs(ptDaten(piLageAE).ePy(k) - ilYs) < 0.1 Then
                ilNeuerAnschlag = False
                Exit For
            End If
        Next

        'Überprüfen, ob es bereits eine Konturseite oder Sprossenseite als Aufnahme gab, denn dann
        'wäre der ilXs, ilYs Punkt auf dem Anschluß.

        If ilNeuerAnschlag Then
            ' It is also skipped when either side's start and end points lie within 0.1 of each
            ' other.
            For k = 1 To 2
                If Math.Abs(ptDaten(1).ePx(k) - ptDaten(2).ePx(k)) < 0.1 And Math.Abs(ptDaten(1).ePy(k) - ptDaten(2).ePy(k)) < 0.1 Then
                    ilNeuerAnschlag = False
                    Exit For
                End If
            Next
        End If

        'Den neuen Anschluß aufnehmen
        If ilNeuerAnschlag AndAlso Not ilBog1Seite Then
            'der Anschluß verläuft auf der Seite, was durch die Angabe ilAnschlussPtr
            'charakterisiert wird.
            ilAnschlussPtr = 3 - piLageAE
            ' "k" becomes "i". A negative reference swaps "i" and "a", while straight sides stay
            ' "l".
            If ilSzoll(ilAnschlussPtr) = "k" Then
                ilSzoll(ilAnschlussPtr) = "i"
            ElseIf ptDaten(piLageAE).iAnsSnr(ilAnschlussPtr) < 0 AndAlso ilSzoll(ilAnschlussPtr) <> "l" Then
                If ilSzoll(ilAnschlussPtr) = "i" Then
                    ilSzoll(ilAnschlussPtr) = "a"
                Else
                    ilSzoll(ilAnschlussPtr) = "i"
                End If
            End If

            UMRI_SeiteAufnehmen(ilXs, ilYs, False, ilSzoll(ilAnschlussPtr), ilBogPtr(ilAnschlussPtr), piAnz, ptUmriss, ptDaten(piLageAE).iAnsSnr(ilAnschlussPtr), 0, True, False)
        End If

        ' This marks every temporary arc copy taken in this call.
        For k = 1 To 2
            If ilBogPtr(k) > 0 Then
                BSbogen(ilBogPtr(k)).kz = "F"c
            End If
        Next

        csFehlerzeile = ilZeile

    End Sub

    ''' ----------------------------------------------------------------------------
    ''' <summary>
    ''' Schnittpunkt eines Profilendes einer Sprosse mit seinem Anschluß ermitteln
    ''' wobei die Anschlüsse Scheiben- oder Pfostenseite sind. Dabei sind verschiedene
    ''' Typen möglich.
    ''' Es gibt drei mögliche Varianten:
    ''' 1. Die Anschlußseiten (Profilende Sprosse, Konturseite der Scheibe oder Pfostenseite)
    '''    sind beide gerade.
    ''' 2. Beide Anschlußseiten sind bogenförmig. Bei identischen Radien und Mittelpunkten
    '''    ergibt sich ein koinzidenter Kreis; man kann kein Ergebnis bestimmen.
    ''' 3. Eine Gemischtbauweise, wobei eine der Anschlußseiten gerade ist.
    ''' </summary>
    ''' <param name="psTyp">(IO) Typ der Anschlußpunkte an diesem Sprossenprofilende (psTyp(1): Anschluß Konturseite= geraden Seite der Sprosse selbst,
    ''' psTyp(2): Die Konturseite, an der die Sprosse endet</param>
    ''' <param name="ptKoord">(I) Die Anfangs- und Endpunkte der Anschlußseiten (1: Profilende Sprosse, 2: Konturseite der endenden Sprosse)</param>
    ''' <param name="peMpx">MP X-Koordinate des endenden Bogens</param>
    ''' <param name="peMpy">MP Y-Koordinate des endenden Bogens</param>
    ''' <param name="peRadius">Radius des endenden Bogens</param>
    ''' <param name="peBezugX1">X-Koordinate des Anfangspunktes der Profilgeraden</param>
    ''' <param name="peBezugY1">Y-Koordinate des Anfangspunktes der Profilgeraden</param>
    ''' <param name="peBezugX2">X-Koordinate des Endpunktes der Profilgeraden</param>
    ''' <param name="peBezugY2">Y-Koordinate des Endpunktes der Profilgeraden</param>
    ''' <param name="peXs">X-Koordinate des Schnittpunktes, der den Anschluß der Sprosse kennzeichnet</param>
    ''' <param name="peYs">Y-Koordinate des Schnittpunktes, der den Anschluß der Sprosse kennzeichnet</param>
    ''' <param name="pbIdentischeKreise">(O) True, wenn zwei bogenförmige Seiten identische Kreise bilden
    ''' und damit unendlich viele Schnittpunkte aufweisen.</param>
    ''' ----------------------------------------------------------------------------
    Public Sub UMRI_Pfosten_Stirn_Schnitt(ByRef psTyp() As String, ByRef ptKoord() As echtkoord, ByRef peMpx() As Single, ByRef peMpy() As Single, ByRef peRadius() As Single,
                                          ByRef peBezugX1 As Single, ByRef peBezugY1 As Single, ByRef peBezugX2 As Single, ByRef peBezugY2 As Single, ByRef peXs As Single, ByRef peYs As Single, Optional ByRef pbIdentischeKreise As Boolean = False)

        Dim ilZeile As Integer = csFehlerzeile
        Dim k As Short
        Dim ilAnzahlSchnittpunkte As Short
        Dim ilXx(2), ilYy(2) As Single
        Dim ilLage(2) As Boolean
        Dim ilTyp As String

        csFehlerzeile = 6313012

        pbIdentischeKreise = False

        ' The type pair decides the case. For example, "li" means side 1 is straight and side 2 is
        ' an inner arc.
        ilTyp = psTyp(1) & psTyp(2)

        Select Case ilTyp
            Case "ll"
                'Beide Seiten gerade
                ilAnzahlSchnittpunkte = Schnittlinielinie(ptKoord(1).ax, ptKoord(1).ay, ptKoord(1).ex, ptKoord(1).ey,
                                     ptKoord(2).ax, ptKoord(2).ay, ptKoord(2).ex, ptKoord(2).ey,
                                     ilXx(1), ilYy(1), False)
            ' Line-circle intersection uses a tolerance of 0.01, while circle-circle uses 0.5.
            Case "li", "la", "lk"
                'Gerade Seite 1 mit dem Bogen der Seite 2
                ilAnzahlSchnittpunkte = Schnittkreislinie(ptKoord(1).ax, ptKoord(1).ay, ptKoord(1).ex, ptKoord(1).ey,
                                     peMpx(2), peMpy(2), peRadius(2),
                                     ilXx(1), ilYy(1), ilXx(2), ilYy(2), 1, 0, 0, 0, 0, False, 0.01)
            Case "il", "al", "kl"
                'Gerade Seite 2 mit dem Bogen der Seite 1
                ilAnzahlSchnittpunkte = Schnittkreislinie(ptKoord(2).ax, ptKoord(2).ay, ptKoord(2).ex, ptKoord(2).ey,
                                     peMpx(1), peMpy(1), peRadius(1),
                                     ilXx(1), ilYy(1), ilXx(2), ilYy(2), 1, 0, 0, 0, 0, False, 0.01)
            Case "ii", "ia", "ik", "aa", "ai", "ak", "ki", "ka"
                ilAnzahlSchnittpunkte = Schnittkreiskreis(peMpx(1), peMpy(1), peRadius(1), peMpx(2), peMpy(2), peRadius(2), ilXx(1), ilYy(1), ilXx(2), ilYy(2), 1, False, 0.5)
                If ilAnzahlSchnittpunkte = -1 Then
                    'Identische Kreise
                    pbIdentischeKreise = True
                End If
            ' Any other pair leaves the count at 0, so peXs/peYs stay as passed in.
            Case Else
                'Rest wahrscheinlich Unfug
        End Select

        ' A count of 0 or -1 leaves peXs/peYs untouched.
        Select Case ilAnzahlSchnittpunkte
            Case 1
                'ein Schnittpunkt
                peXs = ilXx(1)
                peYs = ilYy(1)
            Case 2
                'zwei Schnittpunkte
                For k = 1 To 2
                    ' An intersection inside the profile segment is preferred. If both or neither
                    ' lie inside, the one nearer the segment start is taken.
                    If PunktinStrecke(peBezugX1, peBezugY1, peBezugX2, peBezugY2, ilXx(k), ilYy(k), False, 0, False) Then ilLage(k) = True
                Next k
                If ilLage(1) And ilLage(2) Then
                    'Den kürzesten Abstand
                    ilAnzahlSchnittpunkte = KurzPunkt(ilXx(1), ilYy(1), ilXx(2), ilYy(2), peBezugX1, peBezugY1, peXs, peYs)
                ElseIf ilLage(1) Then
                    peXs = ilXx(1)
                    peYs = ilYy(1)
                ElseIf ilLage(2) Then
                    peXs = ilXx(2)
                    peYs = ilYy(2)
                Else
                    'Den kürzesten Abstand
                    ilAnzahlSchnittpunkte = KurzPunkt(ilXx(1), ilYy(1), ilXx(2), ilYy(2), peBezugX1, peBezugY1, peXs, peYs)
                End If
        End Select

        csFehlerzeile = ilZeile

    End Sub

    ''' ----------------------------------------------------------------------------
    ''' <summary>
    ''' Diese Prozedur stellt fest, welche Werkstofftypen an Eckpunkten der den 
    ''' Pfosten berührenden Sprossenseite stehen.
    ''' </summary>
    ''' <param name="pbHolz">True, wenn es ein Holzpfosten ist. False, wenn es ein Stahlpfosten
    ''' ist</param>
    ''' <param name="piIdx">Zeiger auf Struktur TESPR</param>
    ''' <param name="ptDaten">Struktur mit den Gehrungsdaten für einen Holzpfostenanschluß</param>
    ''' <param name="BS0aufd">BSeulendGlas</param>
    ''' <param name="BS0iverb">BSeulensprosse</param>
    ''' <param name="BS0zkverb">BSeulensprossezugang</param>
    ''' <remarks>
    ''' vorher: PROZEDUR: UMRI_Aufdopplung_DatenAusVerbindung
    ''' </remarks>
    ''' ----------------------------------------------------------------------------
    Public Sub UMRI_Aufdopplung_DatenAusVerbindung(ByRef pbHolz As Boolean, ByRef piIdx As Short,
                                                   ByRef ptDaten() As Aufdopplungsdaten,
                                                   ByRef BS0aufd() As Taufdopplung, ByRef BS0iverb() As Tiverbindung, ByRef BS0zkverb() As Tzkverbindung)

        Dim k As Short, l As Short
        Dim ilBykz(2) As Short
        Dim ilZuganginBykz As Short
        Dim ilLage As Short
        Dim ilAnz, ilAnzsprz As Integer
        Dim ilZeile As Integer = csFehlerzeile
        Dim ilSatz As String = String.Empty

        csFehlerzeile = 6313014

        ' An index past the table leaves ptDaten unchanged.
        If piIdx > UBound(BS0aufd) Then
            csFehlerzeile = ilZeile
            Exit Sub
        End If
        ilAnz = UBound(BS0iverb)
        ilAnzsprz = UBound(BS0zkverb)

        ilBykz(1) = 1
        ilBykz(2) = 128

        'Folgende Seite sind möglich
        'Seite I:     BS0aufd.kz = 0 oder 1
        'Seite II:    BS0aufd.kz = 0 oder 128
        For k = 1 To 2
            ilSatz = String.Empty
            ilZuganginBykz = (Asc_C(BS0aufd(piIdx).kz) And ilBykz(k))
            ilLage = BS0aufd(piIdx).vbptr(k)

            Select Case ilZuganginBykz
                Case 0
                    ' An out-of-range pointer leaves the points unchanged, but bGehrung is still
                    ' set below.
                    If ilLage > 0 And ilLage <= ilAnz Then
                        For l = 1 To 2
                            ' The points are stored swapped: x(1) goes to ePx(2) and x(2) to
                            ' ePx(1).
                            ptDaten(k).ePx(3 - l) = BS0iverb(ilLage).x(l)
                            ptDaten(k).ePy(3 - l) = BS0iverb(ilLage).y(l)
                        Next
                        ptDaten(k).iVerbSnr = BS0iverb(ilLage).tnr(1)
                        ' For wood ilSatz is never read, so bGehrung always stays False.
                        If Not pbHolz Then
                            ilSatz = STDK_Eckverb_Get(BS0iverb(ilLage).ptr, 1)
                        End If
                    End If
                Case 1, 128
                    If ilLage > 0 And ilLage <= ilAnzsprz Then
                        For l = 1 To 2
                            ptDaten(k).ePx(3 - l) = BS0zkverb(ilLage).x(l)
                            ptDaten(k).ePy(3 - l) = BS0zkverb(ilLage).y(l)
                        Next
                        ptDaten(k).iVerbSnr = BS0zkverb(ilLage).tnr(1)
                        If Not pbHolz Then
                            ilSatz = STDK_Eckverb_Get(BS0zkverb(ilLage).ptr, 1)
                        End If
                    End If
            End Select

            'Festhalten, ob es sich um einen Gehrungsstoß handelt.
            'Wichtig bei Holzpfosten.
            ptDaten(k).bGehrung = False

            If ilSatz = "GS" Or ilSatz = "GK" Then
                ptDaten(k).bGehrung = True
            End If
        Next

        csFehlerzeile = ilZeile

    End Sub
    ''' ----------------------------------------------------------------------------
    ''' <summary>
    ''' Dieses Unterprogramm stellt fest, ob eine Sprossenseite auf der anderen
    ''' liegt aufgrund eines Sprossenanschlusses auf Sprossenseite an Sprossenseite.
    ''' Wenn dem so ist, dann wird die Sprosse mit Klinkpunktkoordinaten
    ''' versehen.
    ''' </summary>
    ''' <param name="piIdx">Zeiger auf Struktur TESPR</param>
    ''' <param name="piLageAE">Laufende Ansichtachse</param>
    ''' <param name="ptDaten">Koordinaten der Sprossendatei werden zusätzlich mit Klinkpunktkoordinaten versehen</param>
    ''' <remarks>
    ''' vorher: PROZEDUR: UMRI_Sprosse_Daten_Klinkpunkt
    ''' </remarks>
    ''' ----------------------------------------------------------------------------
    Public Sub UMRI_Sprosse_Daten_Klinkpunkt(ByVal piIdx As Short, ByVal piLageAE As Short, ByRef ptDaten() As Sprossendaten)

        Dim ilZeile As Integer = csFehlerzeile
        Dim k As Short, l As Short, m As Short

        csFehlerzeile = 6313016

        ' Only bars with a higher index are searched.
        For k = piIdx + 1 To BSz.sprosse
            For l = 1 To 2
                'Nach Seite im Sprossenbenutzer suchen
                If BSspr(piIdx).ptrben = BSspr(k).ptrben AndAlso BSspr(piIdx).iAnkerNr(piLageAE) = BSspr(k).iAnkerNr(l) AndAlso BSspr(k).bSeite3InAnkerpunkt(l) Then
                    For m = 1 To 2
                        ' A magnitude of 5000 + piIdx means side m of bar k refers to this bar.
                        If Math.Abs(BSspr(k).verbindung(m, l)) = 5000 + piIdx Then
                            'Die höhere Sprosse schneidet in eine andere Seite der benachbarten Sprosse
                            'ein (bei l = 1 Seite 1, bei l = 2 Seite 2)
                            Dim ilSgn As Short

                            ' "i" gives -1 and "a" gives +1, while a straight bar uses the sign of
                            ' the reference.
                            Select Case BSspr(piIdx).typ(1)
                                Case "i" : ilSgn = -1
                                Case "a" : ilSgn = 1
                                Case Else : ilSgn = Math.Sign(BSspr(k).verbindung(m, l))
                            End Select

                            ' With -1 the side 1 point of this end moves, otherwise the side 2
                            ' point. l = 1 takes the start of side m, and l = 2 its end.
                            If ilSgn = -1 Then
                                'Die aktuelle Sprosse schneidet über die 2 oder die 1 in die Seite
                                If l = 1 Then
                                    ptDaten(piLageAE).ePx(1) = BSspr(k).seiteLiRe(m).ax
                                    ptDaten(piLageAE).ePy(1) = BSspr(k).seiteLiRe(m).ay
                                Else
                                    ptDaten(piLageAE).ePx(1) = BSspr(k).seiteLiRe(m).ex
                                    ptDaten(piLageAE).ePy(1) = BSspr(k).seiteLiRe(m).ey
                                End If
                            Else
                                If l = 1 Then
                                    ptDaten(piLageAE).ePx(2) = BSspr(k).seiteLiRe(m).ax
                                    ptDaten(piLageAE).ePy(2) = BSspr(k).seiteLiRe(m).ay
                                Else
                                    ptDaten(piLageAE).ePx(2) = BSspr(k).seiteLiRe(m).ex
                                    ptDaten(piLageAE).ePy(2) = BSspr(k).seiteLiRe(m).ey
                                End If
                            End If
                            ' Each neighbour bar contributes at most once, and later bars may
                            ' overwrite earlier results.
                            GoTo NaechsteSprosse
                        End If
                    Next m
                    ' The anchor matched without a reference, so the other end of this bar is not
                    ' checked.
                    Exit For
                End If
            Next l
NaechsteSprosse:
        Next k

        csFehlerzeile = ilZeile

    End Sub

    ''' ----------------------------------------------------------------------------
    ''' <summary>
    ''' Dieses Unterprogramm errechnet eine Gehrung bei einer Sprosse an einer Seite
    ''' </summary>
    ''' <param name="pbHolz">Holzpfostenstoß ja/nein</param>
    ''' <param name="piIdx">Zeiger auf Struktur TESPR</param>
    ''' <param name="piLageAE">Laufende Ansichtachse</param>
    ''' <param name="ptDaten">Daten der Sprosse im Datenarray</param>
    ''' <param name="piAnz">Zähler im Umriß</param>
    ''' <param name="ptUmriss">Übergabe Umriß</param>
    ''' <param name="pbMitFalscherGehrung">Auch auf falsche Gehrungen reagieren</param>
    ''' <remarks>
    ''' vorher: PROZEDUR:  UMRI_Sprosse_Gehrung
    ''' </remarks>
    ''' ----------------------------------------------------------------------------
    Public Sub UMRI_Sprosse_Gehrung(ByVal pbHolz As Boolean, ByVal piIdx As Short, ByVal piLageAE As Short,
                                    ByRef ptDaten() As Sprossendaten, ByRef piAnz As Short, ByRef ptUmriss() As UmrissSeite, ByVal pbMitFalscherGehrung As Boolean)

        Dim ilZeile As Integer = csFehlerzeile
        Dim k As Short, l As Short, m As Short
        Dim ilKreuzPtr As Short, ilAnkerSeite As Short
        Dim ilAnsichtGS(1) As Short
        Dim ilBogPtr As Short
        Dim ilGehrungVorhanden As Boolean, ilEinbindeGehrung As Boolean
        Dim pbSchnittpunktBogenSeiteBestimmt As Boolean
        Dim bLageSprossenGehrungSeiteI, bLageSprossenGehrungSeiteII As Boolean
        Dim bSprosseIstBogen, bGehrungsseiteIstBogen As Boolean
        Dim ilMerkGSx, ilMerkGSy As Single
        Dim ilXs, ilYs As Single
        Dim ilXx(3), ilYy(3) As Single
        Dim ilX, ilY As Single

        Dim ilKoordMerk As New echtkoord
        Dim ilKoord_ilSprosseL_sp As New echtkoord
        Dim ilKoord_ilSprosseR_sp As New echtkoord
        Dim ilKoord_Winkelhalbierende As New echtkoord

        csFehlerzeile = 6313018

        '------------------------------------------------------------------------------------
        k = SPR_IndexBenutzerAusBSspr(piIdx)

        'Bei Holzpfosten entscheidet die Eckpunktbehandlung, sonst die Eckverbindung des
        'Sprossenbenutzers, ob nach einem Anschluß gesucht wird.
        If pbHolz Then
            'Eckpunktbehandlung feststellen
            If (Asc_C(CSaftmerk.merkmal10) And 2) = 2 Then GoTo AnschlussFestgestellt
        ElseIf UCase(Right(BSsprbenutzer(k).sEckVbG.Value, 1)) = "F" Then
            ' When the search is skipped, ilKreuzPtr stays 0 and the end is cut square below. For
            ' wood this happens when bit 2 of merkmal10 is set. For other material it happens when
            ' the user's corner connection ends in "F" or "f".
            GoTo AnschlussFestgestellt
        End If

        ' The first bar that matches wins. It must be a different bar, not marked "F", anchored at
        ' side m, of the same ALLG_SprossenTyp and iPtrBenLz, and share this end's anchor number.
        For l = 1 To BSz.sprosse
            'Die Sprosse, die gerade bearbeitet wird, nicht nochmals bearbeiten
            If l <> piIdx Then
                If BSspr(l).kz <> "F" Then
                    For m = 1 To 2
                        If BSspr(l).bAnkerPunkt(m) Then
                            If ALLG_SprossenTyp(l) = ALLG_SprossenTyp(piIdx) Then
                                If BSspr(l).iPtrBenLz = BSspr(piIdx).iPtrBenLz Then
                                    If BSspr(l).iAnkerNr(m) = BSspr(piIdx).iAnkerNr(piLageAE) Then
                                        ilKreuzPtr = l
                                        ilAnkerSeite = m
                                        GoTo AnschlussFestgestellt
                                    End If
                                End If
                            End If
                        End If
                    Next
                End If
            End If
        Next
AnschlussFestgestellt:

        If ilKreuzPtr > 0 Then
            'Zwei gerade Sprossen gleicher Breite bilden keine Gehrung
            If BSspr(piIdx).typ(1) <> "l" OrElse BSspr(ilKreuzPtr).typ(1) <> "l" OrElse BSspr(piIdx).breite <> BSspr(ilKreuzPtr).breite Then
                ilGehrungVorhanden = True
            End If
        End If

        ' If no partner bar was found, or partner and bar form no mitre, or pbMitFalscherGehrung
        ' is set, the end is recorded as one straight point. That point is side piLageAE at end
        ' piLageAE, so end 1 takes side 1's start and end 2 takes side 2's end.
        If ilKreuzPtr = 0 OrElse ilGehrungVorhanden = False OrElse pbMitFalscherGehrung Then
            'Sprosse ist an diesem Ende gerade abgeschnitten oder es gibt eine
            'Gehrung, wo keine sein sollte.
            'Die Sprossenseite wird also nur als Stirnumriß aufgenommen, ohne
            'Rücksicht auf irgendwelche Anschlußseiten.
            UMRI_SeiteAufnehmen(ptDaten(piLageAE).ePx(piLageAE), ptDaten(piLageAE).ePy(piLageAE), False, "l", 0, piAnz, ptUmriss, ptDaten(piLageAE).iAnsSnr(piLageAE), 0, True, ptDaten(piLageAE).bSprGehrung)
            csFehlerzeile = ilZeile
            Exit Sub
        End If

        'Es gibt eine Gehrung; man muß also den Kreuzungspunkt bestimmen.
        'Grundsätzlich wird für die Berechnung die Winkelhalbierende der beiden
        'Sprossenseiten erstellt.
        '___________________________________________________________________________________
        'Seite der Sprosse ermitteln
        If piLageAE = 1 Then
            ' ilAnsichtGS(0) is this bar's side that does not match the end number: end 1 uses
            ' side 2 and end 2 uses side 1. ilAnsichtGS(1) is set below to the partner's side
            ' nearest to that point.
            ilAnsichtGS(0) = 2
        Else
            ilAnsichtGS(0) = 1
        End If

        'Stirnseite der anschließenden Sprosse an ihrem Ankerpunkt
        If ilAnkerSeite = 1 Then
            ' This is the partner's face at its anchor end, running from its side 1 point to its
            ' side 2 point.
            ilKoordMerk.ax = BSspr(ilKreuzPtr).seiteLiRe(1).ax
            ilKoordMerk.ay = BSspr(ilKreuzPtr).seiteLiRe(1).ay
            ilKoordMerk.ex = BSspr(ilKreuzPtr).seiteLiRe(2).ax
            ilKoordMerk.ey = BSspr(ilKreuzPtr).seiteLiRe(2).ay
        Else
            ilKoordMerk.ax = BSspr(ilKreuzPtr).seiteLiRe(1).ex
            ilKoordMerk.ay = BSspr(ilKreuzPtr).seiteLiRe(1).ey
            ilKoordMerk.ex = BSspr(ilKreuzPtr).seiteLiRe(2).ex
            ilKoordMerk.ey = BSspr(ilKreuzPtr).seiteLiRe(2).ey
        End If

        'Die nächstliegende Seite der anschließenden Sprosse feststellen
        If piLageAE = 1 Then
            ' ilXs/ilYs is the side point at this end. It serves both as the reference for
            ' choosing the nearer partner side and as the tangent point for curved sides.
            ilXs = BSspr(piIdx).seiteLiRe(ilAnsichtGS(0)).ax
            ilYs = BSspr(piIdx).seiteLiRe(ilAnsichtGS(0)).ay
            If AbstandAnachB(BSspr(piIdx).seiteLiRe(ilAnsichtGS(0)).ax, BSspr(piIdx).seiteLiRe(ilAnsichtGS(0)).ay, ilKoordMerk.ax, ilKoordMerk.ay) < AbstandAnachB(BSspr(piIdx).seiteLiRe(ilAnsichtGS(0)).ax, BSspr(piIdx).seiteLiRe(ilAnsichtGS(0)).ay, ilKoordMerk.ex, ilKoordMerk.ey) Then
                ilAnsichtGS(1) = 1
            Else
                ilAnsichtGS(1) = 2
            End If
        Else
            ilXs = BSspr(piIdx).seiteLiRe(ilAnsichtGS(0)).ex
            ilYs = BSspr(piIdx).seiteLiRe(ilAnsichtGS(0)).ey
            If AbstandAnachB(BSspr(piIdx).seiteLiRe(ilAnsichtGS(0)).ex, BSspr(piIdx).seiteLiRe(ilAnsichtGS(0)).ey, ilKoordMerk.ax, ilKoordMerk.ay) < AbstandAnachB(BSspr(piIdx).seiteLiRe(ilAnsichtGS(0)).ex, BSspr(piIdx).seiteLiRe(ilAnsichtGS(0)).ey, ilKoordMerk.ex, ilKoordMerk.ey) Then
                ilAnsichtGS(1) = 1
            Else
                ilAnsichtGS(1) = 2
            End If
        End If

        'Bei einer Typeingabe als Gehrung wird die Profilgerade selbst verwendet.
        bLageSprossenGehrungSeiteI = BSsprbenutzer(BSspr(piIdx).iPtrBenAkt).daten.typeingabe = 704
        ' With typeingabe 704 the stored side line is used directly, even for a curved bar,
        ' instead of a tangent at the end point.
        bLageSprossenGehrungSeiteII = BSsprbenutzer(BSspr(ilKreuzPtr).iPtrBenAkt).daten.typeingabe = 704

        'Seite der Sprosse selbst:
        If BSspr(piIdx).typ(1) = "l" OrElse bLageSprossenGehrungSeiteI Then
            ilKoord_ilSprosseL_sp = BSspr(piIdx).seiteLiRe(ilAnsichtGS(0)).Clone()
            bSprosseIstBogen = False
        Else
            Dim sTypEingabe As String = BSspr(piIdx).typ(1).Value
            ' For a curved bar the straight side is replaced by the tangent to its arc at
            ' ilXs/ilYs, so the bisector works on two lines.
            ALLG_tangente(piLageAE, sTypEingabe, BSbogen(BSspr(piIdx).ptrbogen(ilAnsichtGS(0))).mpx, BSbogen(BSspr(piIdx).ptrbogen(ilAnsichtGS(0))).mpy, ilXs, ilYs, ilKoord_ilSprosseL_sp)
            bSprosseIstBogen = True
        End If

        'Seite der Sprosse, womit die Gehrung gebildet wird:
        If BSspr(ilKreuzPtr).typ(1) = "l" OrElse bLageSprossenGehrungSeiteII Then
            ilKoord_ilSprosseR_sp = BSspr(ilKreuzPtr).seiteLiRe(ilAnsichtGS(1)).Clone()
            bGehrungsseiteIstBogen = False
        Else
            Dim sTypEingabe As String = BSspr(ilKreuzPtr).typ(1).Value
            ALLG_tangente(ilAnkerSeite, sTypEingabe, BSbogen(BSspr(ilKreuzPtr).ptrbogen(ilAnsichtGS(1))).mpx, BSbogen(BSspr(ilKreuzPtr).ptrbogen(ilAnsichtGS(1))).mpy, ilXs, ilYs, ilKoord_ilSprosseR_sp)
            bGehrungsseiteIstBogen = True
        End If

        If piLageAE = 1 Then
            ilKoordMerk = ilKoord_ilSprosseL_sp.Clone()

            If ilAnkerSeite = 1 Then
                ilMerkGSx = ilKoord_ilSprosseR_sp.ex
                ilMerkGSy = ilKoord_ilSprosseR_sp.ey
            Else
                ilMerkGSx = ilKoord_ilSprosseR_sp.ax
                ilMerkGSy = ilKoord_ilSprosseR_sp.ay
            End If

            ' A result of -1 means the two lines are parallel and have no single crossing. The arc
            ' centre of whichever side is curved then becomes the reference point for the side
            ' test below.
            If Schnittlinielinie(ilKoord_ilSprosseL_sp.ax, ilKoord_ilSprosseL_sp.ay, ilKoord_ilSprosseL_sp.ex, ilKoord_ilSprosseL_sp.ey, ilKoord_ilSprosseR_sp.ax, ilKoord_ilSprosseR_sp.ay, ilKoord_ilSprosseR_sp.ex, ilKoord_ilSprosseR_sp.ey, ilXx(1), ilYy(1), False) = -1 Then
                'Parallele Seiten: Bezugspunkt ist der Bogenmittelpunkt
                If bGehrungsseiteIstBogen Then
                    ilMerkGSx = BSbogen(BSspr(ilKreuzPtr).ptrbogen(ilAnsichtGS(1))).mpx
                    ilMerkGSy = BSbogen(BSspr(ilKreuzPtr).ptrbogen(ilAnsichtGS(1))).mpy
                ElseIf bSprosseIstBogen Then
                    ilKoordMerk.ex = BSbogen(BSspr(piIdx).ptrbogen(ilAnsichtGS(0))).mpx
                    ilKoordMerk.ey = BSbogen(BSspr(piIdx).ptrbogen(ilAnsichtGS(0))).mpy
                End If
            End If
        Else
            ilKoordMerk = ilKoord_ilSprosseL_sp.Clone()

            If ilAnkerSeite = 1 Then
                ilMerkGSx = ilKoord_ilSprosseR_sp.ex
                ilMerkGSy = ilKoord_ilSprosseR_sp.ey
            Else
                ilMerkGSx = ilKoord_ilSprosseR_sp.ax
                ilMerkGSy = ilKoord_ilSprosseR_sp.ay
            End If

            If Schnittlinielinie(ilKoord_ilSprosseL_sp.ax, ilKoord_ilSprosseL_sp.ay, ilKoord_ilSprosseL_sp.ex, ilKoord_ilSprosseL_sp.ey, ilKoord_ilSprosseR_sp.ax, ilKoord_ilSprosseR_sp.ay, ilKoord_ilSprosseR_sp.ex, ilKoord_ilSprosseR_sp.ey, ilXx(1), ilYy(1), False) = -1 Then
                'Parallele Seiten: Bezugspunkt ist der Bogenmittelpunkt
                If bGehrungsseiteIstBogen Then
                    ilMerkGSx = BSbogen(BSspr(ilKreuzPtr).ptrbogen(ilAnsichtGS(1))).mpx
                    ilMerkGSy = BSbogen(BSspr(ilKreuzPtr).ptrbogen(ilAnsichtGS(1))).mpy
                ElseIf bSprosseIstBogen Then
                    ilKoordMerk.ax = BSbogen(BSspr(piIdx).ptrbogen(ilAnsichtGS(0))).mpx
                    ilKoordMerk.ay = BSbogen(BSspr(piIdx).ptrbogen(ilAnsichtGS(0))).mpy
                End If
            End If
        End If

        'Feststellen, auf welcher Seite der Sprosse die Gehrung liegt
        ilEinbindeGehrung = False

        ' Vonrechtsoderlinks returning -1 means the far reference point lies on one particular
        ' side of the reference line. End 1 with -1, and end 2 without -1, build the mitre in
        ' "Einbinde" mode from the opposite sides. The other two cases swap both side indexes and
        ' keep the normal mode.
        If Vonrechtsoderlinks("O", 0, ilKoordMerk.ax, ilKoordMerk.ay, ilKoordMerk.ex, ilKoordMerk.ey, ilMerkGSx, ilMerkGSy) = -1 Then
            If piLageAE = 1 Then
                ilEinbindeGehrung = True
                ilXs = BSspr(piIdx).seiteLiRe(3 - ilAnsichtGS(0)).ax
                ilYs = BSspr(piIdx).seiteLiRe(3 - ilAnsichtGS(0)).ay
            Else
                'Die jeweils anderen Seiten verwenden
                ilAnsichtGS(0) = 3 - ilAnsichtGS(0)
                ilAnsichtGS(1) = 3 - ilAnsichtGS(1)
            End If
        ElseIf piLageAE = 2 Then
            ilEinbindeGehrung = True
            ilXs = BSspr(piIdx).seiteLiRe(3 - ilAnsichtGS(0)).ex
            ilYs = BSspr(piIdx).seiteLiRe(3 - ilAnsichtGS(0)).ey
        Else
            'Die jeweils anderen Seiten verwenden
            ilAnsichtGS(0) = 3 - ilAnsichtGS(0)
            ilAnsichtGS(1) = 3 - ilAnsichtGS(1)
        End If

        ' In Einbinde mode the bisector is built from the opposite sides of both bars, with the
        ' tangent point moved to the opposite side's end point.
        If ilEinbindeGehrung Then

            'Gehrungsseite hereinholen

            'Gegenseite der Sprosse selbst:
            If BSspr(piIdx).typ(1) = "l" OrElse bLageSprossenGehrungSeiteI Then
                ilKoord_ilSprosseL_sp = BSspr(piIdx).seiteLiRe(3 - ilAnsichtGS(0)).Clone()
            Else
                Dim sTypEingabe As String = BSspr(piIdx).typ(1).Value
                ALLG_tangente(piLageAE, sTypEingabe, BSbogen(BSspr(piIdx).ptrbogen(3 - ilAnsichtGS(0))).mpx, BSbogen(BSspr(piIdx).ptrbogen(3 - ilAnsichtGS(0))).mpy, ilXs, ilYs, ilKoord_ilSprosseL_sp)
            End If

            'Gegenseite der Sprosse, womit die Gehrung gebildet wird:
            If BSspr(ilKreuzPtr).typ(1) = "l" OrElse bLageSprossenGehrungSeiteII Then
                ilKoord_ilSprosseR_sp = BSspr(ilKreuzPtr).seiteLiRe(3 - ilAnsichtGS(1)).Clone()
            Else
                Dim sTypEingabe As String = BSspr(ilKreuzPtr).typ(1).Value
                ALLG_tangente(ilAnkerSeite, sTypEingabe, BSbogen(BSspr(ilKreuzPtr).ptrbogen(3 - ilAnsichtGS(1))).mpx, BSbogen(BSspr(ilKreuzPtr).ptrbogen(3 - ilAnsichtGS(1))).mpy, ilXs, ilYs, ilKoord_ilSprosseR_sp)
            End If
        End If
        ' The bisector runs through ilXs/ilYs and is the mitre line for both ends.
        ALLG_Winkelhalbierende(ilKoord_Winkelhalbierende, ilKoord_ilSprosseL_sp, ilKoord_ilSprosseR_sp, True, ilXs, ilYs)

        ' End 1 closes at side 1's start point, ptDaten(1).ePx(1). End 2 closes at side 2's end
        ' point, ptDaten(2).ePx(2). This keeps the outline loop in one direction.
        If piLageAE = 1 Then
            ilKoord_ilSprosseL_sp = BSspr(piIdx).seiteLiRe(ilAnsichtGS(0)).Clone()

            If BSspr(piIdx).typ(1) = "l" Then
                Schnittlinielinie(ilKoord_ilSprosseL_sp.ax, ilKoord_ilSprosseL_sp.ay, ilKoord_ilSprosseL_sp.ex, ilKoord_ilSprosseL_sp.ey, ilKoord_Winkelhalbierende.ax, ilKoord_Winkelhalbierende.ay, ilKoord_Winkelhalbierende.ex, ilKoord_Winkelhalbierende.ey, ilX, ilY, False)
                ' The mitre point counts as lying on the bar's own side only if it falls within
                ' the side segment. Otherwise the bisector is intersected with the neighbour bar's
                ' side.
                pbSchnittpunktBogenSeiteBestimmt = PunktinStrecke(ilKoord_ilSprosseL_sp.ax, ilKoord_ilSprosseL_sp.ay, ilKoord_ilSprosseL_sp.ex, ilKoord_ilSprosseL_sp.ey, ilX, ilY, False, 0, False)
            Else
                ilBogPtr = BSspr(piIdx).ptrbogen(ilAnsichtGS(0))
                If Schnittkreislinie(ilKoord_Winkelhalbierende.ax, ilKoord_Winkelhalbierende.ay, ilKoord_Winkelhalbierende.ex, ilKoord_Winkelhalbierende.ey, BSbogen(ilBogPtr).mpx, BSbogen(ilBogPtr).mpy, BSbogen(ilBogPtr).radius, ilXx(1), ilYy(1), ilXx(2), ilYy(2), 1, 0, 0, 0, 0, False, 0.01) > 0 Then

                    'Der nächstliegende Schnittpunkt wird gebraucht.
                    If AbstandAnachB(ptDaten(piLageAE).ePx(ilAnsichtGS(0)), ptDaten(piLageAE).ePy(ilAnsichtGS(0)), ilXx(1), ilYy(1)) < AbstandAnachB(ptDaten(piLageAE).ePx(ilAnsichtGS(0)), ptDaten(piLageAE).ePy(ilAnsichtGS(0)), ilXx(2), ilYy(2)) Then
                        ilX = ilXx(1)
                        ilY = ilYy(1)
                    Else
                        ilX = ilXx(2)
                        ilY = ilYy(2)
                    End If

                    pbSchnittpunktBogenSeiteBestimmt = PunktinBogen("O", BSspr(piIdx).typ(1).Value, BSbogen(ilBogPtr).mpx, BSbogen(ilBogPtr).mpy, ilKoord_ilSprosseL_sp.ax, ilKoord_ilSprosseL_sp.ay, ilKoord_ilSprosseL_sp.ex, ilKoord_ilSprosseL_sp.ey, ilX, ilY)
                End If
            End If

            'Schnittpunkt liegt auf der Sprossenseite selbst
            If pbSchnittpunktBogenSeiteBestimmt Then
                ' In Einbinde mode the last entry already in the outline gets the mitre point as
                ' its end, and then the side's own closing point is appended. This needs an
                ' existing entry at piAnz, which UMRI_Sprosse ensures by recording side 1 or side
                ' 2 before either end.
                If ilEinbindeGehrung Then
                    ptUmriss(piAnz).ePx = ilX
                    ptUmriss(piAnz).ePy = ilY
                    UMRI_SeiteAufnehmen(ptDaten(1).ePx(1), ptDaten(1).ePy(1), False, "l", 0, piAnz, ptUmriss, 0, 0, True, ptDaten(piLageAE).bSprGehrung)
                Else
                    UMRI_SeiteAufnehmen(ilX, ilY, False, "l", 0, piAnz, ptUmriss, 0, 0, True, ptDaten(piLageAE).bSprGehrung)
                End If
            Else
                'Schnittpunkt mit der Seite der anschließenden Sprosse bestimmen
                If BSspr(ilKreuzPtr).typ(1) = "l" Then
                    ilKoord_ilSprosseR_sp = BSspr(ilKreuzPtr).seiteLiRe(ilAnsichtGS(1)).Clone()
                    Schnittlinielinie(ilKoord_ilSprosseR_sp.ax, ilKoord_ilSprosseR_sp.ay, ilKoord_ilSprosseR_sp.ex, ilKoord_ilSprosseR_sp.ey, ilKoord_Winkelhalbierende.ax, ilKoord_Winkelhalbierende.ay, ilKoord_Winkelhalbierende.ex, ilKoord_Winkelhalbierende.ey, ilX, ilY, False)
                Else
                    ilBogPtr = BSspr(ilKreuzPtr).ptrbogen(ilAnsichtGS(1))
                    If Schnittkreislinie(ilKoord_Winkelhalbierende.ax, ilKoord_Winkelhalbierende.ay, ilKoord_Winkelhalbierende.ex, ilKoord_Winkelhalbierende.ey, BSbogen(ilBogPtr).mpx, BSbogen(ilBogPtr).mpy, BSbogen(ilBogPtr).radius, ilXx(1), ilYy(1), ilXx(2), ilYy(2), 1, 0, 0, 0, 0, False, 0.01) > 0 Then
                        If AbstandAnachB(ptDaten(piLageAE).ePx(ilAnsichtGS(0)), ptDaten(piLageAE).ePy(ilAnsichtGS(0)), ilXx(1), ilYy(1)) < AbstandAnachB(ptDaten(piLageAE).ePx(ilAnsichtGS(0)), ptDaten(piLageAE).ePy(ilAnsichtGS(0)), ilXx(2), ilYy(2)) Then
                            ilX = ilXx(1)
                            ilY = ilYy(1)
                        Else
                            ilX = ilXx(2)
                            ilY = ilYy(2)
                        End If
                    End If
                End If

                If ilEinbindeGehrung Then
                    UMRI_SeiteAufnehmen(ilX, ilY, False, BSspr(ilKreuzPtr).typ(1).Value, ilBogPtr, piAnz, ptUmriss, 0, 0, True, ptDaten(piLageAE).bSprGehrung)
                    UMRI_SeiteAufnehmen(ptDaten(1).ePx(1), ptDaten(1).ePy(1), False, "l", 0, piAnz, ptUmriss, 0, 0, True, ptDaten(piLageAE).bSprGehrung)
                Else
                    UMRI_SeiteAufnehmen(ilX, ilY, False, "l", 0, piAnz, ptUmriss, 0, 0, True, ptDaten(piLageAE).bSprGehrung)
                    ' The second point carries the partner's type and arc pointer, so the stretch
                    ' along the partner side is recorded as that arc.
                    UMRI_SeiteAufnehmen(ptDaten(1).ePx(1), ptDaten(1).ePy(1), False, BSspr(ilKreuzPtr).typ(1).Value, ilBogPtr, piAnz, ptUmriss, ptDaten(1).iAnsSnr(1), 0, True, ptDaten(piLageAE).bSprGehrung)
                End If

            End If
        Else
            'NUN KOMMT DIE VERARBEITUNG DER RECHTEN SEITE
            ilKoord_ilSprosseL_sp = BSspr(piIdx).seiteLiRe(ilAnsichtGS(0)).Clone()

            If BSspr(piIdx).typ(1) = "l" Then
                Schnittlinielinie(ilKoord_ilSprosseL_sp.ax, ilKoord_ilSprosseL_sp.ay, ilKoord_ilSprosseL_sp.ex, ilKoord_ilSprosseL_sp.ey, ilKoord_Winkelhalbierende.ax, ilKoord_Winkelhalbierende.ay, ilKoord_Winkelhalbierende.ex, ilKoord_Winkelhalbierende.ey, ilX, ilY, False)
                pbSchnittpunktBogenSeiteBestimmt = PunktinStrecke(ilKoord_ilSprosseL_sp.ax, ilKoord_ilSprosseL_sp.ay, ilKoord_ilSprosseL_sp.ex, ilKoord_ilSprosseL_sp.ey, ilX, ilY, False, 0, False)
            Else
                ilBogPtr = BSspr(piIdx).ptrbogen(ilAnsichtGS(0))

                If Schnittkreislinie(ilKoord_Winkelhalbierende.ax, ilKoord_Winkelhalbierende.ay, ilKoord_Winkelhalbierende.ex, ilKoord_Winkelhalbierende.ey, BSbogen(ilBogPtr).mpx, BSbogen(ilBogPtr).mpy, BSbogen(ilBogPtr).radius, ilXx(1), ilYy(1), ilXx(2), ilYy(2), 1, 0, 0, 0, 0, False, 0.01) > 0 Then

                    'Der nächstliegende Schnittpunkt wird gebraucht.
                    If AbstandAnachB(ptDaten(piLageAE).ePx(ilAnsichtGS(0)), ptDaten(piLageAE).ePy(ilAnsichtGS(0)), ilXx(1), ilYy(1)) < AbstandAnachB(ptDaten(piLageAE).ePx(ilAnsichtGS(0)), ptDaten(piLageAE).ePy(ilAnsichtGS(0)), ilXx(2), ilYy(2)) Then
                        ilX = ilXx(1)
                        ilY = ilYy(1)
                    Else
                        ilX = ilXx(2)
                        ilY = ilYy(2)
                    End If

                    pbSchnittpunktBogenSeiteBestimmt = PunktinBogen("O", BSspr(piIdx).typ(1).Value, BSbogen(ilBogPtr).mpx, BSbogen(ilBogPtr).mpy, ilKoord_ilSprosseL_sp.ax, ilKoord_ilSprosseL_sp.ay, ilKoord_ilSprosseL_sp.ex, ilKoord_ilSprosseL_sp.ey, ilX, ilY)
                End If
            End If

            'Schnittpunkt liegt auf der Sprossenseite selbst
            If pbSchnittpunktBogenSeiteBestimmt Then
                If ilEinbindeGehrung Then
                    ptUmriss(piAnz).ePx = ilX
                    ptUmriss(piAnz).ePy = ilY
                    UMRI_SeiteAufnehmen(ptDaten(2).ePx(2), ptDaten(2).ePy(2), False, "l", 0, piAnz, ptUmriss, 0, 0, True, ptDaten(piLageAE).bSprGehrung)
                Else
                    UMRI_SeiteAufnehmen(ilX, ilY, False, "l", 0, piAnz, ptUmriss, 0, 0, True, ptDaten(piLageAE).bSprGehrung)
                End If
            Else
                'Schnittpunkt mit der Seite der anschließenden Sprosse bestimmen
                If BSspr(ilKreuzPtr).typ(1) = "l" Then
                    ilKoord_ilSprosseR_sp = BSspr(ilKreuzPtr).seiteLiRe(ilAnsichtGS(1)).Clone()

                    Schnittlinielinie(ilKoord_ilSprosseR_sp.ax, ilKoord_ilSprosseR_sp.ay, ilKoord_ilSprosseR_sp.ex, ilKoord_ilSprosseR_sp.ey, ilKoord_Winkelhalbierende.ax, ilKoord_Winkelhalbierende.ay, ilKoord_Winkelhalbierende.ex, ilKoord_Winkelhalbierende.ey, ilX, ilY, False)
                Else
                    ilBogPtr = BSspr(ilKreuzPtr).ptrbogen(ilAnsichtGS(1))
                    If Schnittkreislinie(ilKoord_Winkelhalbierende.ax, ilKoord_Winkelhalbierende.ay, ilKoord_Winkelhalbierende.ex, ilKoord_Winkelhalbierende.ey, BSbogen(ilBogPtr).mpx, BSbogen(ilBogPtr).mpy, BSbogen(ilBogPtr).radius, ilXx(1), ilYy(1), ilXx(2), ilYy(2), 1, 0, 0, 0, 0, False, 0.01) > 0 Then

                        If AbstandAnachB(ptDaten(piLageAE).ePx(ilAnsichtGS(0)), ptDaten(piLageAE).ePy(ilAnsichtGS(0)), ilXx(1), ilYy(1)) < AbstandAnachB(ptDaten(piLageAE).ePx(ilAnsichtGS(0)), ptDaten(piLageAE).ePy(ilAnsichtGS(0)), ilXx(2), ilYy(2)) Then
                            ilX = ilXx(1)
                            ilY = ilYy(1)
                        Else
                            ilX = ilXx(2)
                            ilY = ilYy(2)
                        End If
                    End If
                End If
                If ilEinbindeGehrung Then
                    UMRI_SeiteAufnehmen(ilX, ilY, False, BSspr(ilKreuzPtr).typ(1).Value, ilBogPtr, piAnz, ptUmriss, 0, 0, True, ptDaten(piLageAE).bSprGehrung)
                    UMRI_SeiteAufnehmen(ptDaten(2).ePx(2), ptDaten(2).ePy(2), False, "l", 0, piAnz, ptUmriss, 0, 0, True, ptDaten(piLageAE).bSprGehrung)
                Else
                    UMRI_SeiteAufnehmen(ilX, ilY, False, "l", 0, piAnz, ptUmriss, 0, 0, True, ptDaten(piLageAE).bSprGehrung)
                    UMRI_SeiteAufnehmen(ptDaten(2).ePx(2), ptDaten(2).ePy(2), False, BSspr(ilKreuzPtr).typ(1).Value, ilBogPtr, piAnz, ptUmriss, ptDaten(2).iAnsSnr(2), 0, True, ptDaten(piLageAE).bSprGehrung)
                End If

            End If
        End If

        csFehlerzeile = ilZeile

    End Sub

    ''' ----------------------------------------------------------------------------
    ''' <summary>
    ''' Diese Prozedur stellt fest, ob die anschließende Sprossenseite von rechts oder
    ''' von links an die aktuell bearbeitete Sprosse anschließt, und bestimmt daraus
    ''' den Typ und den Bogenzeiger des Anschlusses.
    ''' </summary>
    ''' <param name="piLageAE">Laufende Ansichtachse</param>
    ''' <param name="piIdx">Zeiger auf Struktur TESPR</param>
    ''' <param name="piIdxSpr">Zeiger auf die anschließende Sprosse</param>
    ''' <param name="psTyp">Typdefinition der Sprossenseite</param>
    ''' <param name="piBogPtr">Bogenzeiger des Anschlusses</param>
    ''' <remarks>
    ''' vorher: PROZEDUR: UMRI_Sprosse_Stirn_Seite_VonLoderR
    ''' </remarks>
    ''' ----------------------------------------------------------------------------
    Public Sub UMRI_Sprosse_Stirn_Seite_VonLoderR(ByVal piLageAE As Short, ByVal piIdx As Short,
                                                  ByVal piIdxSpr As Short, ByRef psTyp As String, ByRef piBogPtr As Short)

        Dim ilZeile As Integer = csFehlerzeile
        Dim ilTptr As Short
        Dim ilXx1, ilYy1 As Single
        Dim ilXx2, ilYy2 As Single
        Dim ilKoord As New echtkoord

        csFehlerzeile = 6313020

        ilTptr = BSspr(piIdx).ptrbogen(1)

        ' The contact point is this bar's side 1 point at this end. The second point lies along
        ' side 1, either the chord's other end or a point on the tangent.
        If piLageAE = 1 Then
            'irgendeinen punkt aus dem bogen vonnöten
            ilXx1 = BSspr(piIdx).seiteLiRe(1).ax
            ilYy1 = BSspr(piIdx).seiteLiRe(1).ay

            If BSspr(piIdx).typ(1) = "l" Then
                'Koordinaten liegen bereits vor
                ilXx2 = BSspr(piIdx).seiteLiRe(1).ex
                ilYy2 = BSspr(piIdx).seiteLiRe(1).ey
            Else
                'Tangentenbestimmung ist also nötig!
                ALLG_tangente(1, BSspr(piIdx).typ(1).Value, BSbogen(ilTptr).mpx, BSbogen(ilTptr).mpy, ilXx1, ilYy1, ilKoord)
                ilXx2 = ilKoord.ex
                ilYy2 = ilKoord.ey

            End If
        Else
            'irgendeinen punkt aus dem bogen vonnöten
            ilXx1 = BSspr(piIdx).seiteLiRe(1).ex
            ilYy1 = BSspr(piIdx).seiteLiRe(1).ey

            If BSspr(piIdx).typ(1) = "l" Then
                'Koordinaten liegen bereits vor
                ilXx2 = BSspr(piIdx).seiteLiRe(1).ax
                ilYy2 = BSspr(piIdx).seiteLiRe(1).ay
            Else
                'Tangentenbestimmung ist also nötig!
                ALLG_tangente(2, BSspr(piIdx).typ(1).Value, BSbogen(ilTptr).mpx, BSbogen(ilTptr).mpy, ilXx1, ilYy1, ilKoord)
                ilXx2 = ilKoord.ax
                ilYy2 = ilKoord.ay

            End If
        End If

        ' The tangent to the neighbour is taken at the same contact point.
        ilTptr = BSspr(piIdxSpr).ptrbogen(1)
        'Tangente an die anschließende Sprosse im selben Punkt
        ALLG_tangente(1, BSspr(piIdxSpr).typ(1).Value, BSbogen(ilTptr).mpx, BSbogen(ilTptr).mpy, ilXx1, ilYy1, ilKoord)

        'Lage des Punktes zur Tangente überprüfen
        If Vonrechtsoderlinks("O", 0, ilKoord.ax, ilKoord.ay, ilKoord.ex, ilKoord.ey, ilXx2, ilYy2) = -1 Then

            'Der Typ muß getauscht werden.
            If psTyp = "i" Then psTyp = "a" Else psTyp = "i"

            ' If this bar lies to the left of the neighbour's tangent, the type is swapped and the
            ' neighbour's side 1 arc is used. Otherwise its side 2 arc is used.
            piBogPtr = BSspr(piIdxSpr).ptrbogen(1)
        Else
            piBogPtr = BSspr(piIdxSpr).ptrbogen(2)
        End If

        csFehlerzeile = ilZeile

    End Sub

End Module
