' Decides for a field whether a diagram entry lets its sash be built without reinforcement, then
' gives each profile in VSTprofile a reinforcement build number. VSTI_FlgGrDiagrammCheckOk checks
' glass thickness, outer size, interpolated diagram lines and a deflection-based height limit, and
' stores the first passing entry on BSfeldueb. VSTI_VerstaerkungsAufbau reads those stored flags
' together with fitting-table results, and falls back to reinforcement-table lookups through
' VSTI_AuswertenVerstTabAufbauNr. Each routine saves csFehlerzeile, sets its own marker and
' restores the saved value on every exit shown.
Imports Telbetra.Construction.Types

Partial Module erf290

    ''' <summary>
    ''' Returns True only when a diagram entry passes every check and its flags are stored on the
    ''' field. When a candidate fails a check and carries neither no-reinforcement flag, piIdxFlgDia
    ''' gets the field's diagram pointer and the result is False. The early exits before the entry
    ''' loop leave piIdxFlgDia untouched.
    ''' </summary>
    Function VSTI_FlgGrDiagrammCheckOk(ByVal piFeldNr As Short, ByVal piTechKenn As Short, ByVal psAusfGrp As String, ByRef piIdxFlgDia As Short) As Boolean
        Dim liAltErrLine As Integer = csFehlerzeile
        csFehlerzeile = 6037058           ' Fehlerzeile merken

        Dim lbOk As Boolean
        Dim liFehlZeile As Short
        Dim liPtrGlas As Short
        Dim liHptr As Short
        Dim liLptr As Short
        Dim liZptr As Short
        Dim iE As Short
        Dim iAnzahlYm As Short
        Dim liYmPtrArray(1) As Short
        Dim lbVarAn As Boolean
        Dim lEModul As Integer
        Dim liN As Short
        Dim liYmPtr As Short

        Dim lyFGhoe() As Single
        ReDim lyFGhoe(0)
        Dim leBreite As Single
        Dim leHoehe As Single
        Dim leBreiteCM As Single
        Dim leHoeheCM As Single
        Dim leMVF As Single
        Dim leFGHoe As Single
        Dim leDurchbFeld As Double
        Dim leBreiteAufLager As Double
        Dim leIxy As Double
        Dim lx As Double
        Dim llx As Double
        Dim lF As Double
        Dim lrho As Double
        Dim leRandAbstand As Double
        Dim lKoord As New echtkoord
        Dim liStGr As Short

        ' The modulus chosen by the material flag feeds only the deflection formula in the
        ' non-simple branch below.
        lbOk = False
        If CSaftmerk.material.IsPlastics Then
            lEModul = 210000
        Else
            lEModul = 70000
        End If

        ' liPtrGlas is the field's own diagram pointer, handed back through piIdxFlgDia on
        ' failure; liHptr resolves it through SSKfsysdia to the SSKflgdia row whose child ranges
        ' are read below.
        liPtrGlas = BSfeldueb(piFeldNr).iPtrFlgDia
        liHptr = SSKfsysdia(BSfeldueb(piFeldNr).iPtrFlgDia).iPtr

        ' A diagram without limit rows or thickness rows cannot approve anything, so the function
        ' returns False at once.
        If SSKflgdia(liHptr).iLanz = 0 OrElse SSKflgdia(liHptr).iDanz = 0 Then
            csFehlerzeile = liAltErrLine
            Exit Function
        End If

        '+++1ST:Glasdicke suchen
        Dim lbDickeVorhanden As Boolean = False
        Dim leGlas As Single
        ' Takes the first thickness row, in table order, that is at least the field's glass
        ' thickness; e.g. rows 4, 6, 8 with glass 5 give leGlas = 6. That value, not the field's
        ' own thickness, enters the formula.
        For liN = SSKflgdia(liHptr).iDptr To SSKflgdia(liHptr).iDptr + SSKflgdia(liHptr).iDanz - 1
            If SSKflgdiaglasdicke(liN).eDicke >= BSfeldueb(piFeldNr).eNurGlasDicke Then
                lbDickeVorhanden = True
                leGlas = SSKflgdiaglasdicke(liN).eDicke
                Exit For
            End If
        Next

        ' No row is thick enough, so the result is False.
        If lbDickeVorhanden = False Then
            csFehlerzeile = liAltErrLine
            Exit Function
        End If

        '===1EN: ALLE ABMESSUNGEN VERFUEGBAR MACHEN
        '+++================================================
        Dim lYOlG As Short = BSfeldueb(piFeldNr).fptr(1)

        ' GRZ_feld fills lKoord with the corners of the field's first fptr entry; width and height
        ' are the coordinate differences.
        Call GRZ_feld(lYOlG, lKoord, BS1felds, "A", " ", 0, 0, 0, False)

        leBreite = lKoord.ex - lKoord.ax
        ' Dividing by 10 puts width and height on the scale of the diagram lines, e.g. 1250
        ' becomes 125.
        leBreiteCM = leBreite / 10
        leHoehe = lKoord.ey - lKoord.ay
        leHoeheCM = leHoehe / 10

        '+++1ST:Abmessungen mit Flügeldiagramm vergleichen
        If (leBreite > SSKflgdia(liHptr).eMaxBreite) OrElse _
           (leHoehe > SSKflgdia(liHptr).eMaxHoehe) OrElse _
           (leBreite > (leHoehe * SSKflgdia(liHptr).eFaktorBreite)) Then
            ' Reached when width or height exceeds the diagram maximum, or when width exceeds
            ' eFaktorBreite times height; e.g. height 1000 with factor 1.5 allows widths up to
            ' 1500.
            csFehlerzeile = liAltErrLine
            Exit Function
        End If

        '+++1ST:Haupt- bzw. Hilfsprofil herausfinden
        liFehlZeile = STDK_Hauptprofil(SSKflgdia(liHptr).sFlgProf, True, "")
        ' Gives up only when both stored moments are zero and no main-profile index was found;
        ' otherwise an index of 0 still drives the lookup below.
        If SSKflgdia(liHptr).eIy = 0 AndAlso SSKflgdia(liHptr).eIx = 0 AndAlso liFehlZeile = 0 Then
            csFehlerzeile = liAltErrLine
            Exit Function
        End If

        ' The condition is constant, so the block always runs.
        If True Then
            '+++ii:Ix und Iy vom dickem Profil ermitteln
            For liN = SSKhp(SSKhpv(liFehlZeile).iPtrHP).iVptr To SSKhp(SSKhpv(liFehlZeile).iPtrHP).iVptr + SSKhp(SSKhpv(liFehlZeile).iPtrHP).iVanz - 1
                ' Copies Ix and Iy from the main profile's build row whose number matches the
                ' diagram's iNr, overwriting the stored values. If no row matches, the values
                ' already stored stay in place.
                If SSKhpvstaufbau(liN).iNr = SSKflgdia(liHptr).iNr Then
                    SSKflgdia(liHptr).eIx = SSKhpvstaufbau(liN).eIx
                    SSKflgdia(liHptr).eIy = SSKhpvstaufbau(liN).eIy
                    Exit For
                End If
            Next
            leIxy = SSKflgdia(liHptr).eIy

            '+++ii:Berechne Durchbiegung, Lichtes Maß usw.
            leRandAbstand = SSKvorbeleg(1).eAuflageAbstand / 10
            leBreiteAufLager = leBreiteCM - leRandAbstand

            leDurchbFeld = leBreiteAufLager / SSKvorbeleg(1).eDurchbiegung

            If leDurchbFeld > (SSKvorbeleg(1).eMaxDurchbiegung / 10) Then
                leDurchbFeld = (SSKvorbeleg(1).eMaxDurchbiegung / 10)
            End If

            '+++2EN:Den optimalen FLG Aufbau finden 
            For liStGr = SSKflgdia(liHptr).iLptr To SSKflgdia(liHptr).iLptr + SSKflgdia(liHptr).iLanz - 1

                ' Entries with a positive level below gtSpezDat.iVstKat are skipped; level 0 is
                ' never skipped.
                If SSKflgdialz(liStGr).iVerstStufe > 0 AndAlso SSKflgdialz(liStGr).iVerstStufe < gtSpezDat.iVstKat Then
                    Continue For
                End If

                ' Entries with iSanz > 0 are also checked by the helper and skipped when it
                ' returns True.
                If SSKflgdialz(liStGr).iSanz > 0 Then
                    If VSTI_FlgGrDiagrammCheckOK_UngueltigesStulpprofil(liStGr, piFeldNr) Then
                        Continue For
                    End If
                End If

                If BSfeldueb(piFeldNr).eNurGlasDicke <= SSKflgdialz(liStGr).eMaxGlasdicke Then
                    ' The nonzero count is used as a Boolean; entries without selection rows are
                    ' passed over.
                    If SSKflgdialz(liStGr).iAanz Then
                        lbOk = False
                        For liZptr = SSKflgdialz(liStGr).iAptr To SSKflgdialz(liStGr).iAptr + SSKflgdialz(liStGr).iAanz - 1
                            ' iArt 0 matches selection rows by piTechKenn; any other iArt matches
                            ' them by psAusfGrp. The first match sets lbOk.
                            If SSKflgdialz(liStGr).iArt = 0 Then
                                If SSKflgdialzwahl(liZptr).iTechKenn <> piTechKenn Then
                                    Continue For
                                End If
                                lbOk = True
                                Exit For
                            Else
                                If SSKflgdialzwahl(liZptr).sAusfGrp = psAusfGrp Then
                                    lbOk = True
                                    Exit For
                                End If
                            End If
                        Next

                        If lbOk AndAlso SSKflgdialz(liStGr).iLanz Then
                            ' The arrays are reset for each candidate. liYmPtrArray is used from
                            ' index 1, and lyFGhoe(k-1) holds the height computed for
                            ' liYmPtrArray(k).
                            iE = 0
                            ReDim liYmPtrArray(1)
                            ReDim lyFGhoe(0)

                            For liLptr = SSKflgdialz(liStGr).iLptr To SSKflgdialz(liStGr).iLptr + SSKflgdialz(liStGr).iLanz - 1
                                ' Collects the lines whose width range contains the field width.
                                ' Lines with eBrVon = eBrBis are left out, which keeps the slope
                                ' division below from dividing by zero.
                                If SSKflgdialzlinie(liLptr).eBrVon <= leBreiteCM AndAlso leBreiteCM <= SSKflgdialzlinie(liLptr).eBrBis Then
                                    If SSKflgdialzlinie(liLptr).eBrVon < SSKflgdialzlinie(liLptr).eBrBis Then
                                        iE = iE + 1
                                        ReDim Preserve liYmPtrArray(iE)
                                        liYmPtrArray(iE) = liLptr
                                        ReDim Preserve lyFGhoe(iE - 1)
                                    End If
                                End If
                            Next

                            ' The number of covering lines picks the test: none fails, one gives
                            ' an upper limit, two give a band, and more are sorted before the
                            ' outer pair bounds the band.
                            Select Case iE
                                Case 0
                                    ' Every failure branch follows one pattern: an entry flagged
                                    ' as without reinforcement lets the search try the next entry,
                                    ' while any other entry ends it with the field's pointer in
                                    ' piIdxFlgDia and the result False.
                                    If SSKflgdialz(liStGr).bOhneVerstaerkung OrElse SSKflgdialz(liStGr).bOhneVerstaerkungStulp Then Continue For
                                    piIdxFlgDia = liPtrGlas
                                    csFehlerzeile = liAltErrLine
                                    Exit Function
                                Case 1
                                    ' Linear interpolation with slope = height change / width
                                    ' change. E.g. a line from (100, 200) to (150, 150) has slope
                                    ' -1, so width 125 gives limit 175, and any height above 175
                                    ' fails.
                                    leMVF = (SSKflgdialzlinie(liYmPtrArray(1)).eHoeBis - SSKflgdialzlinie(liYmPtrArray(1)).eHoeVon) / _
                                            (SSKflgdialzlinie(liYmPtrArray(1)).eBrBis - SSKflgdialzlinie(liYmPtrArray(1)).eBrVon)
                                    lyFGhoe(0) = leMVF * (leBreiteCM - SSKflgdialzlinie(liYmPtrArray(1)).eBrVon) + SSKflgdialzlinie(liYmPtrArray(1)).eHoeVon

                                    If leHoeheCM > lyFGhoe(0) Then
                                        If SSKflgdialz(liStGr).bOhneVerstaerkung OrElse SSKflgdialz(liStGr).bOhneVerstaerkungStulp Then Continue For
                                        piIdxFlgDia = liPtrGlas
                                        csFehlerzeile = liAltErrLine
                                        Exit Function
                                    End If
                                Case 2
                                    For liYmPtr = 1 To 2
                                        leMVF = (SSKflgdialzlinie(liYmPtrArray(liYmPtr)).eHoeBis - SSKflgdialzlinie(liYmPtrArray(liYmPtr)).eHoeVon) / _
                                                (SSKflgdialzlinie(liYmPtrArray(liYmPtr)).eBrBis - SSKflgdialzlinie(liYmPtrArray(liYmPtr)).eBrVon)
                                        lyFGhoe(liYmPtr - 1) = leMVF * (leBreiteCM - SSKflgdialzlinie(liYmPtrArray(liYmPtr)).eBrVon) + SSKflgdialzlinie(liYmPtrArray(liYmPtr)).eHoeVon
                                    Next

                                    ' With two lines the height must lie between the two
                                    ' interpolated heights, whichever is larger.
                                    If leHoeheCM > Maximum(lyFGhoe(0), lyFGhoe(1)) OrElse leHoeheCM < Minimum(lyFGhoe(0), lyFGhoe(1)) Then
                                        If SSKflgdialz(liStGr).bOhneVerstaerkung OrElse SSKflgdialz(liStGr).bOhneVerstaerkungStulp Then Continue For
                                        piIdxFlgDia = liPtrGlas
                                        csFehlerzeile = liAltErrLine
                                        Exit Function
                                    End If
                                Case Else
                                    For liYmPtr = 1 To iE
                                        leMVF = (SSKflgdialzlinie(liYmPtrArray(liYmPtr)).eHoeBis - SSKflgdialzlinie(liYmPtrArray(liYmPtr)).eHoeVon) / _
                                                (SSKflgdialzlinie(liYmPtrArray(liYmPtr)).eBrBis - SSKflgdialzlinie(liYmPtrArray(liYmPtr)).eBrVon)
                                        lyFGhoe(liYmPtr - 1) = leMVF * (leBreiteCM - SSKflgdialzlinie(liYmPtrArray(liYmPtr)).eBrVon) + SSKflgdialzlinie(liYmPtrArray(liYmPtr)).eHoeVon
                                    Next
                                    ' sortieren
                                    For iAnzahlYm = 1 To iE - 1
                                        ' Exchange sort ascending by each line's eHoeBis, swapping
                                        ' pointer and computed height together so they stay
                                        ' aligned; the first and last heights then bound the band.
                                        For liYmPtr = iAnzahlYm + 1 To iE
                                            If SSKflgdialzlinie(liYmPtrArray(iAnzahlYm)).eHoeBis > SSKflgdialzlinie(liYmPtrArray(liYmPtr)).eHoeBis Then
                                                Swap(Of Short)(liYmPtrArray(iAnzahlYm), liYmPtrArray(liYmPtr))
                                                Swap(Of Single)(lyFGhoe(iAnzahlYm - 1), lyFGhoe(liYmPtr - 1))
                                            End If
                                        Next
                                    Next
                                    If leHoeheCM > Maximum(lyFGhoe(0), lyFGhoe(iE - 1)) OrElse leHoeheCM < Minimum(lyFGhoe(0), lyFGhoe(iE - 1)) Then
                                        If SSKflgdialz(liStGr).bOhneVerstaerkung OrElse SSKflgdialz(liStGr).bOhneVerstaerkungStulp Then Continue For
                                        piIdxFlgDia = liPtrGlas
                                        csFehlerzeile = liAltErrLine
                                        Exit Function
                                    End If
                            End Select

                            '+++3RD: dürfte die Flügelglashöhe passen ? * Hier ist Durchbiegung Lage 1 schon eingebaut
                            lrho = VSTI_FlgGrDiagrammCheckOk_SpezifischesGewicht(piFeldNr)

                            '+++4aTH:  Gleichungen aus NO-BOX pq 14.24.25
                            If SSKflgdia(liHptr).bEinfacheGlasLinien Then
                                ' Diagrams marked for simple glass lines take the height limit
                                ' from the helper instead of the formula.
                                leFGHoe = VSTI_FlgGrDiagrammCheckOk_EinfacheHoehe(piFeldNr, liHptr, leGlas, lrho)
                            Else
                                ' F = Iy·2·240·E·f / (lx·glass·rho·llx·(3lx² − 4llx²)), and the
                                ' limit is F plus the edge distance. While 3lx² exceeds 4llx², a
                                ' larger moment, modulus or allowed deflection raises the limit,
                                ' and a longer span, thicker glass or larger rho lowers it.
                                llx = leRandAbstand
                                lx = leBreiteAufLager
                                lF = (leIxy * 2 * 240 * lEModul * leDurchbFeld) / (lx * leGlas * lrho * llx * (3 * (lx ^ 2) - (4 * (llx ^ 2))))
                                leFGHoe = lF + llx
                            End If

                            ' The height limit is enforced only when the diagram's iNr is
                            ' positive.
                            If leHoeheCM > leFGHoe AndAlso SSKflgdia(liHptr).iNr > 0 Then
                                If SSKflgdialz(liStGr).bOhneVerstaerkung OrElse SSKflgdialz(liStGr).bOhneVerstaerkungStulp Then Continue For
                                piIdxFlgDia = liPtrGlas
                                csFehlerzeile = liAltErrLine
                                Exit Function
                            End If

                            ' Success stores the entry's flags and index on the field;
                            ' VSTI_VerstaerkungsAufbau reads them later. The first passing entry
                            ' in table order wins.
                            BSfeldueb(piFeldNr).bFlgOhneVst = SSKflgdialz(liStGr).bOhneVerstaerkung
                            BSfeldueb(piFeldNr).bStulpOhneVst = SSKflgdialz(liStGr).bOhneVerstaerkungStulp
                            BSfeldueb(piFeldNr).iPtrLzOhneVst = liStGr
                            lbVarAn = True

                            Exit For ' Es ist der optimale Flg_aufbau gefunden
                            ' Suche kann danebengehen, wenn die größte Breite vom
                            ' Uebertrags- oder Proj-feld als zu breit angenommen wird
                        End If
                    End If
                End If
            Next
        End If


        csFehlerzeile = liAltErrLine
        Return lbVarAn
    End Function


    Sub VSTI_VerstaerkungsAufbau(ByVal pbFehlerAusgeben As Boolean)
        ' Diese Funktion geht alle Profile in VsTag durch und ermittelt den
        ' den Profilaufbau der verstärkt werden soll.
        ' Der Profilaufbau wird in VSTprofile geschrieben
        ' Es wird ebenfalls geprüft ob das momentane Profil verstärkt wird oder
        ' nicht. Dazu wird die Funktion GENERELL_VERSTAERKEN abgefragt
        Dim liAltErrLine As Integer = csFehlerzeile
        csFehlerzeile = 6037060           ' Fehlerzeile merken

        Dim i As Short
        Dim liUeb As Short
        Dim liVsPtr As Short
        Dim liVsp2 As Short
        Dim lbAlsZus As Boolean
        Dim liIyFeld(5) As Short
        Dim lyAbstimmung As Byte
        Dim lbGenerellVerstaerken As Boolean
        Dim lsMerkVerstVar As String
        Dim BmStw2 As Short
        Dim lbVerstErunter As Boolean
        Dim lbOhneIy As Boolean

        ' lsMerkVerstVar keeps CSaftmerk.sVstVar so it can be restored after each profile, because
        ' the fitting-table branch may overwrite it.
        lsMerkVerstVar = String.Empty

        Telbetra.Construction.Utility.Initialize(Of RahmenTeilungsZeile)(New RahmenTeilungsZeile(1) {})

        For i = 1 To VSTz.iProfile
            ' lbOhneIy is reset per profile because only the table lookups set it, and the error
            ' check at the loop end reads it.
            lbOhneIy = False
            lbGenerellVerstaerken = VSTI_GenerellVerstaerken(VSTprofile(i).iWas, VSTprofile(i).iIdx)

            Select Case VSTprofile(i).iWas
                ' Kinds 5, 6 and 13 depend on their field's fitting and diagram data; all other
                ' kinds go straight to the reinforcement table.
                Case 5, 6, 13
                    liUeb = VSTprofile(i).iUeb

                    If VSTprofile(i).iWas = 6 Then
                        lbAlsZus = (VSTprofile(i).iZus = 2)
                    Else
                        lbAlsZus = False
                    End If

                    ' This default table number is replaced by the fitting-table slot value when
                    ' that table decides the reinforcement.
                    lyAbstimmung = SSKvshp(SSKausf(VSTprofile(i).iIdxAusf).iPtrVsTab).yVsTabNr
                    lsMerkVerstVar = CSaftmerk.sVstVar
                    lbVerstErunter = False

                    If BSfeldueb(liUeb).bVstNachBeschlag Then
                        If VSTprofile(i).iWas = 6 Then
                            ' InStr gives kurs's position in the string, and 0 becomes 4; e.g.
                            ' kurs "7" selects slot 2. Other kinds use slot 5.
                            BmStw2 = InStr("571", BS1felds(VSTprofile(i).iIdx).kurs)
                            If BmStw2 = 0 Then BmStw2 = 4
                        Else
                            BmStw2 = 5
                        End If

                        liVsp2 = STDK_VerstTabBeschlag(SSKvsbesflg(BSfeldueb(liUeb).iPtrVstBes).sTabName, CSaftmerk.iAusf(3))
                        If liVsp2 > 0 Then
                            ' When a fitting table exists, its evaluation fills liIyFeld. If the
                            ' fitting row requires the diagram as well, a zero in the selected
                            ' slot cancels the result.
                            lbVerstErunter = STDK_VST_AuswertenVerstTabBeschlag(lbAlsZus, liUeb, liVsp2, liIyFeld, pbFehlerAusgeben)
                            If lbVerstErunter Then
                                If SSKvsbesflg(BSfeldueb(liUeb).iPtrVstBes).bVerstBesMitFlgGrDia Then
                                    If liIyFeld(BmStw2) = 0 Then lbVerstErunter = False
                                End If
                            End If
                        Else
                            ' Without a fitting table, a variant greater than " " from the fitting
                            ' row is applied to the profile and, until restored at the end of this
                            ' case, to CSaftmerk.
                            If SSKvsbesflg(BSfeldueb(liUeb).iPtrVstBes).sVstVar > " " Then
                                VSTprofile(i).sVstVar = SSKvsbesflg(BSfeldueb(liUeb).iPtrVstBes).sVstVar
                                CSaftmerk.sVstVar = SSKvsbesflg(BSfeldueb(liUeb).iPtrVstBes).sVstVar
                            End If
                        End If

                        If lbVerstErunter Then
                            lyAbstimmung = liIyFeld(BmStw2)
                            VSTprofile(i).bVerstaerktNachBeschlag = True
                        End If
                    End If

                    ' The diagram path is used only when the field has a diagram and the fitting
                    ' table did not decide. It relies on the flags and iPtrLzOhneVst stored by
                    ' VSTI_FlgGrDiagrammCheckOk.
                    If BSfeldueb(liUeb).iPtrFlgDia > 0 AndAlso Not lbVerstErunter Then
                        If VSTprofile(i).iWas = 6 Then
                            ' For kind 6 the stored entry's iVerst and the kurs position decide
                            ' whether the diagram's iNr is kept. A result of 0 in the
                            ' no-reinforcement case or for iVerst 2 also switches off the Iy
                            ' check.
                            If BSfeldueb(liUeb).bFlgOhneVst Then
                                If SSKflgdialz(BSfeldueb(liUeb).iPtrLzOhneVst).iVerst = 1 AndAlso Not VSTprofile(i).bSenkrecht AndAlso InStr("670", BS1felds(VSTprofile(i).iIdx).kurs) > 0 Then
                                    VSTprofile(i).iAufbauNr = SSKflgdia(SSKfsysdia(BSfeldueb(liUeb).iPtrFlgDia).iPtr).iNr
                                Else
                                    VSTprofile(i).iAufbauNr = 0
                                    VSTprofile(i).bKeineIyBetrachtung = True
                                End If
                            Else
                                If SSKflgdialz(BSfeldueb(liUeb).iPtrLzOhneVst).iVerst = 1 Then
                                    If InStr("37", BS1felds(VSTprofile(i).iIdx).kurs) > 0 Then
                                        VSTprofile(i).iAufbauNr = SSKflgdia(SSKfsysdia(BSfeldueb(liUeb).iPtrFlgDia).iPtr).iNr
                                    Else
                                        VSTprofile(i).iAufbauNr = 0
                                    End If
                                Else
                                    If SSKflgdialz(BSfeldueb(liUeb).iPtrLzOhneVst).iVerst = 2 Then
                                        If InStr("15", BS1felds(VSTprofile(i).iIdx).kurs) > 0 Then
                                            VSTprofile(i).iAufbauNr = SSKflgdia(SSKfsysdia(BSfeldueb(liUeb).iPtrFlgDia).iPtr).iNr
                                        Else
                                            VSTprofile(i).iAufbauNr = 0
                                            VSTprofile(i).bKeineIyBetrachtung = True
                                        End If
                                    Else
                                        VSTprofile(i).iAufbauNr = SSKflgdia(SSKfsysdia(BSfeldueb(liUeb).iPtrFlgDia).iPtr).iNr
                                    End If
                                End If
                            End If
                        Else
                            ' Other kinds take the diagram's iNrStulp, or 0 when the field was
                            ' approved without reinforcement for that part.
                            If BSfeldueb(liUeb).bStulpOhneVst Then
                                VSTprofile(i).iAufbauNr = 0
                            Else
                                VSTprofile(i).iAufbauNr = SSKflgdia(SSKfsysdia(BSfeldueb(liUeb).iPtrFlgDia).iPtr).iNrStulp
                            End If
                        End If
                    End If
                    ' The table lookup runs when there is no diagram, when the fitting table
                    ' decided, or when general reinforcement applies and no number was found. A
                    ' table number of 0 skips the lookup.
                    If BSfeldueb(liUeb).iPtrFlgDia = 0 OrElse lbVerstErunter OrElse _
                       (lbGenerellVerstaerken AndAlso VSTprofile(i).iAufbauNr = 0) Then
                        If lyAbstimmung > 0 Then
                            liVsPtr = STDK_VerstTab(VSTprofile(i).iStdPtr, lyAbstimmung, True)
                            VSTprofile(i).iAufbauNr = VSTI_AuswertenVerstTabAufbauNr(VSTprofile(i).bSenkrecht, VSTprofile(i).iStdPtr, VSTprofile(i).eLg, liVsPtr, lbGenerellVerstaerken, lbOhneIy)
                            ' A 0 result without an error flag means the table gave no build, so
                            ' the Iy check is switched off.
                            If VSTprofile(i).iAufbauNr = 0 AndAlso Not lbOhneIy Then
                                ' wenn fl_abstimmtabelle <>1 (d.h. keine Iy-Betrachtung)
                                VSTprofile(i).bKeineIyBetrachtung = True
                            End If
                        End If
                    End If

                    ' A settings flag can switch off the Iy check for every field whose fitting
                    ' row has a positive iFlgArt.
                    If SSKvsbesflg(BSfeldueb(liUeb).iPtrVstBes).iFlgArt > 0 Then
                        If SSKvorbeleg(1).bKeineIyBerechnungBeiFlgGrDia Then
                            VSTprofile(i).bKeineIyBetrachtung = True
                        End If
                    End If

                    CSaftmerk.sVstVar = lsMerkVerstVar
                Case Else
                    ' Other kinds always look up the table, without testing the table number for
                    ' 0.
                    lyAbstimmung = SSKvshp(SSKausf(VSTprofile(i).iIdxAusf).iPtrVsTab).yVsTabNr

                    liVsPtr = STDK_VerstTab(VSTprofile(i).iStdPtr, lyAbstimmung, True)
                    VSTprofile(i).iAufbauNr = VSTI_AuswertenVerstTabAufbauNr(VSTprofile(i).bSenkrecht, VSTprofile(i).iStdPtr, VSTprofile(i).eLg, liVsPtr, lbGenerellVerstaerken, lbOhneIy)

                    If VSTprofile(i).iAufbauNr = 0 AndAlso Not lbOhneIy Then
                        ' wenn fl_abstimmtabelle <>1 (d.h. keine Iy-Betrachtung)
                        VSTprofile(i).bKeineIyBetrachtung = True
                    End If
            End Select

            ' An error is recorded only in program mode 2 and only when the table lookup flagged
            ' one; the message carries the profile name and length.
            If pbFehlerAusgeben AndAlso xiProgramm = 2 AndAlso lbOhneIy Then
                '7005 ' max. Bauteilhöhe überschritten
                ALLG_FEHL_aufnehmen(2, 7005, 12, SSKhpv(VSTprofile(i).iStdPtr).sKbez & "/" & LTrim$(Str(VSTprofile(i).eLg)), 3041, False)
                ALLG_FEHL_auswerten(0)
            End If
        Next
        csFehlerzeile = liAltErrLine
    End Sub

    Function VSTI_GenerellVerstaerken(ByVal piWas As Short, _
                                      ByVal piIdx As Short) As Boolean

        Dim liAltErrLine As Integer = csFehlerzeile
        csFehlerzeile = 6037062           ' Fehlerzeile merken

        Dim lbFound As Boolean
        lbFound = False

        Dim iVst As Short
        ' Linear search of the first VSTz.iGenerell entries for an exact pair of kind and index;
        ' the first hit ends it.
        For iVst = 1 To VSTz.iGenerell
            If VSTgenerell(iVst).iWas = piWas AndAlso VSTgenerell(iVst).iIdx = piIdx Then
                lbFound = True
                Exit For
            End If
        Next
        csFehlerzeile = liAltErrLine
        Return lbFound
    End Function

    ''' <summary>
    ''' Returns the build number of the first length row, in table order, whose lMass is at least
    ''' peLg and which is accepted. pbFehler becomes True when no row is accepted and at least one
    ''' row has a positive lMass.
    ''' </summary>
    Function VSTI_AuswertenVerstTabAufbauNr(ByVal pbSenkrecht As Boolean, ByVal piStdPtr As Short, ByVal peLg As Single, ByVal piPtrVsHp As Short, ByVal pbGenerellVerstaerken As Boolean, ByRef pbFehler As Boolean) As Short

        Dim liAltErrLine As Integer = csFehlerzeile
        csFehlerzeile = 6037064           ' Fehlerzeile merken

        Dim liAufbauNr As Short
        liAufbauNr = 0

        pbFehler = False
        ' A pointer of 0 returns 0 with pbFehler False.
        If piPtrVsHp > 0 Then
            Dim liVst As Short
            Dim liV As Short
            Dim liH As Short
            Dim lbOk As Boolean, lbMaxVorhanden As Boolean

            ' The row range is chosen by orientation: index 2 for vertical, 1 for horizontal.
            If pbSenkrecht Then
                liH = 2  'senkr.
            Else
                liH = 1  '1= waage
            End If

            ' E.g. rows 1000→3 and 1500→5 with length 1200 return 5. With length 1800 no row fits,
            ' so the result is 0 and pbFehler is True.
            For liV = SSKvshp(piPtrVsHp).iPtr(liH) To SSKvshp(piPtrVsHp).iPtr(liH) + SSKvshp(piPtrVsHp).iAnz(liH) - 1
                If SSKvshpmass(liV).lMass > 0 Then lbMaxVorhanden = True
                If peLg <= SSKvshpmass(liV).lMass Then
                    ' Under general reinforcement a row counts only if its number is positive and
                    ' the profile has a build row with iPanz > 0; otherwise the search moves to
                    ' the next row.
                    If pbGenerellVerstaerken Then
                        If SSKvshpmass(liV).iAufbauNr > 0 Then
                            For liVst = SSKhp(SSKhpv(piStdPtr).iPtrHP).iVptr To SSKhp(SSKhpv(piStdPtr).iPtrHP).iVptr + SSKhp(SSKhpv(piStdPtr).iPtrHP).iVanz - 1
                                If SSKhpvstaufbau(liVst).iPanz > 0 Then lbOk = True : Exit For
                            Next
                        End If
                    Else
                        lbOk = True
                    End If
                    If lbOk Then
                        liAufbauNr = SSKvshpmass(liV).iAufbauNr
                        Exit For
                    End If
                End If
            Next
            ' lbMaxVorhanden is complete here, because the loop only exits early once a row has
            ' been accepted.
            If lbOk = False Then
                If lbMaxVorhanden Then pbFehler = True
            End If
        End If
        csFehlerzeile = liAltErrLine
        Return liAufbauNr
    End Function


End Module
