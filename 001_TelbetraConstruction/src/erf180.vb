' Computes strip data for one area in BSrollber: lengths and angle allowances of the side strips
' on each guide, then length, coordinates and corner connections of the top strips taken from
' BSrollsonst. AWRO_Rolladenbereich first fills the guide data through erf181 and runs
' RechneLeistenLR per guide in two passes, first Zusatz strips, then Aufsatz strips. It then
' gathers the areas sharing the same top id with ZutrOben, collects the top strips with
' HoleLeistenO and lets RechneFlatter and RechneAbroll fill them; both call AnschlussLR for the
' left and right ends. Each routine saves csFehlerzeile, sets its own code from klModulID and
' restores the saved value on every exit, while failures are reported through piFehler.
Option Strict Off
Option Explicit On
Imports Telbetra.Construction.Types

Module erf180
	
    Const klModul As Short = 6225
    ''' <summary>
    ''' klModulID is klModul times 1000 (6225 × 1000); the routines below add 2, 4, 6 and so on up
    ''' to 14 to it, one offset per routine.
    ''' </summary>
    Const klModulID As Integer = 6225000
	
	''' <summary>
	''' These are compared with piBerArt, the number read from the sFormelFl or sFormelAb text,
	''' where 0 has already been turned into 1.
	''' </summary>
	Const kiBAM1 As Short = 1
	Const kiBAM2 As Short = 2
	Const kiBLM3 As Short = 3
	
	''' <summary>
	''' piIdx and piBereichNr select the area; the strip arrays come back filled and piFehler is
	''' above 0 on failure. The top-strip counts start from 0 here because HoleLeistenO only
	''' appends.
	''' </summary>
	Sub AWRO_Rolladenbereich(ByRef pbHolz As Boolean, ByRef piIdx As Short, ByRef piBereichNr As Short, ByRef piAnzFuehr As Short, ByRef ptDatenFuehr() As DatenFuehrungsleiste, ByRef piAnzZusatz As Short, ByRef ptZusatz() As TleisteLR, ByRef piAnzAufsatz As Short, ByRef ptAufsatz() As TleisteLR, ByRef piAnzZubehoer As Short, ByRef ptZubehoer() As TleisteLR, ByRef piAnzAbroll As Short, ByRef ptAbroll() As TleisteO, ByRef piAnzFlatter As Short, ByRef ptFlatter() As TleisteO, ByRef piFehler As Short, ByRef BS0z As Tzaehler, ByRef BS0zwbld() As Tzwblendrahmen, ByRef BS0aufdf() As Short, ByRef BS0aufd() As Taufdopplung, ByRef BS0bld() As Tblendrahmen, ByRef BS0prs() As Tprs, Optional ByVal piAnzAufd As Short = 0, Optional ByVal piKastenNr As Short = 0)
		
		Dim iBerZutr() As Short
		Dim iAnzZutr As Short
		Dim bAnschZweiLeisten As Boolean
		Dim iIdBereich, iIdx, i, j As Short
		Dim dEckLiLR, dEckreLR, eWinkel, eZusatz As Single
        Const klFunk As Integer = klModulID
        Dim csFehlerzeileSafe As Integer = csFehlerzeile
        csFehlerzeile = klFunk + 2
		
		piAnzAbroll = 0
		piAnzFlatter = 0
        erf181.MBRO_FuehrDaten_LeistenLR_Panzerhoehe(pbHolz, piIdx, piBereichNr, piAnzFuehr, ptDatenFuehr, piAnzZusatz, ptZusatz, piAnzAufsatz, ptAufsatz, piAnzZubehoer, ptZubehoer, piFehler, BS0z, BS0zwbld, BS0aufdf, BS0aufd, BS0bld, BS0prs, piAnzAufd, piKastenNr)
		' On an erf181 failure nothing of this routine's own strip work runs, and both top-strip
		' counts stay 0.
		If piFehler > 0 Then
			csFehlerzeile = csFehlerzeileSafe
			Exit Sub
		End If
		' Per guide j the allowances are accumulated in dEckreLR and dEckLiLR, which restart at 0
		' for every guide. With double guidance both the top and bottom Zusatz strips are summed
		' separately; otherwise guide 1 uses the top position and every other guide the bottom
		' one.
		For j = 1 To piAnzFuehr
			eWinkel = BSrollansU(ptDatenFuehr(j).iPtrUnten).eSchnittwink
			dEckreLR = 0
            dEckLiLR = 0
            eZusatz = 0
			If ptDatenFuehr(j).tFuehrStd.bDoppelteFuehrung Then
                AWRO_Rolladenbereich_RechneLeistenLR(1, ptDatenFuehr(j), ENUM_Tuer_LeistenTyp.TuerLR_EckLRoben, piAnzZusatz, ptZusatz, dEckreLR, eWinkel, eZusatz)
                AWRO_Rolladenbereich_RechneLeistenLR(1, ptDatenFuehr(j), ENUM_Tuer_LeistenTyp.TuerLR_EckLRunten, piAnzZusatz, ptZusatz, dEckLiLR, eWinkel)
            Else
                If j = 1 Then
                    AWRO_Rolladenbereich_RechneLeistenLR(1, ptDatenFuehr(j), ENUM_Tuer_LeistenTyp.TuerLR_EckLRoben, piAnzZusatz, ptZusatz, dEckreLR, eWinkel, eZusatz)
                Else
                    AWRO_Rolladenbereich_RechneLeistenLR(1, ptDatenFuehr(j), ENUM_Tuer_LeistenTyp.TuerLR_EckLRunten, piAnzZusatz, ptZusatz, dEckreLR, eWinkel, eZusatz)
                End If
            End If
			' Example with eWinkel 30° (tan ≈ 0.5774), net Zusatz thickness 10 and guide thickness
			' 20: eZugabeZusatz ≈ 5.77, eZugabeWinkel = 30 × 0.5774 ≈ 17.32, and eLaenge =
			' eGrundlaenge + 17.32. The angle is turned into radians with 3.141593 / 180.
			ptDatenFuehr(j).eEinstZusatz = eZusatz
			ptDatenFuehr(j).eDickeZusatz = dEckreLR
			ptDatenFuehr(j).eZugabeZusatz = CSng(dEckreLR * System.Math.Tan(eWinkel * 3.141593 / 180))
			dEckreLR = dEckreLR + ptDatenFuehr(j).tFuehrStd.eDicke
			ptDatenFuehr(j).eZugabeWinkel = CSng(dEckreLR * System.Math.Tan(eWinkel * 3.141593 / 180))
			ptDatenFuehr(j).eLaenge = ptDatenFuehr(j).eGrundlaenge + ptDatenFuehr(j).eZugabeWinkel
			
			' Both accumulators continue from the Zusatz total plus guide thickness, so any
			' separate bottom total from the first pass is replaced here before the Aufsatz strips
			' are added.
			dEckLiLR = dEckreLR
			If ptDatenFuehr(j).tFuehrStd.bDoppelteFuehrung Then
                AWRO_Rolladenbereich_RechneLeistenLR(2, ptDatenFuehr(j), ENUM_Tuer_LeistenTyp.TuerLR_EckLRoben, piAnzAufsatz, ptAufsatz, dEckreLR, eWinkel)
                AWRO_Rolladenbereich_RechneLeistenLR(2, ptDatenFuehr(j), ENUM_Tuer_LeistenTyp.TuerLR_EckLRunten, piAnzAufsatz, ptAufsatz, dEckLiLR, eWinkel)
            Else
                If j = 1 Then
                    AWRO_Rolladenbereich_RechneLeistenLR(2, ptDatenFuehr(j), ENUM_Tuer_LeistenTyp.TuerLR_EckLRoben, piAnzAufsatz, ptAufsatz, dEckreLR, eWinkel)
                Else
                    AWRO_Rolladenbereich_RechneLeistenLR(2, ptDatenFuehr(j), ENUM_Tuer_LeistenTyp.TuerLR_EckLRunten, piAnzAufsatz, ptAufsatz, dEckreLR, eWinkel)
                End If

            End If
			
			' eZugabeAufsatz uses the total after the Aufsatz strips, so it covers Zusatz, guide
			' and Aufsatz thickness together.
			ptDatenFuehr(j).eZugabeAufsatz = CSng(dEckreLR * System.Math.Tan(eWinkel * 3.141593 / 180))
		Next j
		
		iAnzZutr = 0
		ReDim iBerZutr(1)
		' ZutrOben returns the matching area numbers sorted by tAufd.ax, so iBerZutr(1) is the
		' leftmost and iBerZutr(iAnzZutr) the rightmost.
		AWRO_Rolladenbereich_ZutrOben(iAnzZutr, iBerZutr, BSrollber(piBereichNr).iIdO)
		' Not even the current area matched its own top id, so error 773 is returned before any
		' top strip is collected.
		If iAnzZutr = 0 Then
			piFehler = 773
			csFehlerzeile = csFehlerzeileSafe
			Exit Sub
		End If
		
		' The BSrollsonst lookup key is the area's top id plus 2000, so HoleLeistenO only finds
		' entries stored with ids in that shifted range.
		iIdBereich = BSrollber(piBereichNr).iIdO + 2000
		AWRO_Rolladenbereich_HoleLeistenO(iIdBereich, piAnzAbroll, ptAbroll, piAnzFlatter, ptFlatter)


        ' True only for the leftmost area of the group, so with formula 1 or 2 the shared top
        ' strips are computed once, from that area.
        bAnschZweiLeisten = (piBereichNr = iBerZutr(1))
		
		iIdx = erf181.MBRO_HoleIndexAnschlussOben(BSrollber(piBereichNr).iIdO)
		' Without a matching BSrollansO entry there are no eKorrFl or eKorrAb values, so error 772
		' ends the routine here.
		If iIdx = 0 Then
			piFehler = 772
			csFehlerzeile = csFehlerzeileSafe
			Exit Sub
		End If
		
		' A formula text that Val reads as 0 is treated as 1 (kiBAM1).
		i = CShort(Text.StringTools.Val(BSrollansO(iIdx).sFormelFl))
		If i = 0 Then
			i = 1
		End If
		If i = 3 OrElse bAnschZweiLeisten Then
            ' Bereich nur zutreffend, wenn berechnung zweiseitig, oder FlatterBereich Formel = 3
            AWRO_Rolladenbereich_RechneFlatter(ptDatenFuehr(2).tFuehrStd.bDoppelteFuehrung, iIdx, i, piBereichNr, iAnzZutr, iBerZutr, piAnzFlatter, ptFlatter, BS0z, BS0zwbld, BS0aufdf, BS0aufd, BS0bld, piAnzAufd)
        End If
		
		' The same selection is repeated for the second kind of top strip, using sFormelAb instead
		' of sFormelFl.
		i = CShort(Text.StringTools.Val(BSrollansO(iIdx).sFormelAb))
		If i = 0 Then
			i = 1
		End If
		If i = 3 OrElse bAnschZweiLeisten Then
            ' Bereich nur zutreffend, wenn berechnung zweiseitig, oder AbrollBereich Formel = 3
            AWRO_Rolladenbereich_RechneAbroll(ptDatenFuehr(2).tFuehrStd.bDoppelteFuehrung, iIdx, i, piBereichNr, iAnzZutr, iBerZutr, piAnzAbroll, ptAbroll, BS0z, BS0zwbld, BS0aufdf, BS0aufd, BS0bld, piAnzAufd)
        End If
		csFehlerzeile = csFehlerzeileSafe
	End Sub
	
	''' <summary>
	''' Scans all BSrollsonst entries for the given id and appends each match to one of two lists by
	''' its code letter. Matches whose code fits neither case are skipped.
	''' </summary>
	Sub AWRO_Rolladenbereich_HoleLeistenO(ByRef piId As Short, ByRef piAnzAbroll As Short, ByRef ptAbroll() As TleisteO, ByRef piAnzFlatter As Short, ByRef ptFlatter() As TleisteO)
		
		Dim i As Short
        Dim csFehlerzeileSafe As Integer = csFehlerzeile
        csFehlerzeile = klModulID + 4
		For i = 1 To BSrollz(1).iAnzSonst
			' Entries coded "F" are skipped, just as BSrollber entries are in the other scans.
			If BSrollsonst(i).sKz <> "F" And BSrollsonst(i).iId = piId Then
                ' Only the low three bits of the code character's value choose the list, so
                ' different letters can land in the same case.
                Select Case (Asc_C(BSrollsonst(i).sKz) And 7)
                    Case ENUM_Abroll.kiRollAbroll
                        piAnzAbroll = piAnzAbroll + 1
                        ' Arrays are 1-based here: after the increment the new entry sits at index
                        ' piAnzAbroll, and slot 0 is never filled.
                        ReDim Preserve ptAbroll(piAnzAbroll)
                        Utility.Initialize(ptAbroll)
                        ptAbroll(piAnzAbroll).iIdx = i
                        ptAbroll(piAnzAbroll).iIdOben = piId

                    Case ENUM_Abroll.kiRollFlatter
                        piAnzFlatter = piAnzFlatter + 1
                        ReDim Preserve ptFlatter(piAnzFlatter)
                        Utility.Initialize(ptFlatter)
                        ptFlatter(piAnzFlatter).iIdx = i
                        ptFlatter(piAnzFlatter).iIdOben = piId
                End Select
			End If
		Next i
        csFehlerzeile = csFehlerzeileSafe
	End Sub
	
	''' <summary>
	''' Gives every collected strip of this kind the same length, coordinates and corner data.
	''' piBerArt picks the span: 2 uses the tBld span from leftmost to rightmost area, 3 uses this
	''' area's eFuehrLichtmass, and anything else uses the tAufd span. Needs piAnzZutr ≥ 1 and a
	''' valid piPtrOben.
	''' </summary>
	Sub AWRO_Rolladenbereich_RechneAbroll(ByVal pbDoppelteFuehrung As Boolean, ByRef piPtrOben As Short, ByRef piBerArt As Short, ByRef piBereichNr As Short, ByRef piAnzZutr As Short, ByRef piBerZutr() As Short, ByRef piAnzAbroll As Short, ByRef ptAbroll() As TleisteO, ByRef BS0z As Tzaehler, ByRef BS0zwbld() As Tzwblendrahmen, ByRef BS0aufdf() As Short, ByRef BS0aufd() As Taufdopplung, ByRef BS0bld() As Tblendrahmen, ByVal piAnzAufd As Short)
		
        Dim i As Short
        Dim eLaenge As Single
        Dim eZugabe As Single
        Dim tKoord As echtkoord
        Dim tEckVb(1) As TKKeckverbindung
        Dim csFehlerzeileSafe As Integer
        csFehlerzeileSafe = csFehlerzeile
        csFehlerzeile = klModulID + 6
        Utility.Initialize(tEckVb)
		
		' Half of eKorrAb goes on each end. Example: eKorrAb 20 gives eZugabe 10, ax moves 10 to
		' the left, ex moves 10 to the right, and the length grows by the full 20.
		eZugabe = BSrollansO(piPtrOben).eKorrAb / 2
        ' Koor. Oben
        tKoord.ay = BSrollber(piBerZutr(piAnzZutr)).tAufd.ey
        ' The strip is horizontal: both y values come from the top of the rightmost area's tAufd.
        tKoord.ey = tKoord.ay
        ' Eckverbindungs-Zugaben
        tEckVb(0).eStdWert = eZugabe
        tEckVb(1).eStdWert = eZugabe

        ' With formula 3 both ends belong to this area; otherwise the left end goes to the
        ' leftmost area and the right end to the rightmost one. Lage values 1 and 2 map to
        ' tEckVb(0) and tEckVb(1).
        If piBerArt = kiBLM3 Then
            ' AW für L und R Berechnung
            AWRO_Rolladenbereich_AnschlussLR(pbDoppelteFuehrung, piBerArt, piBereichNr, ENUM_Tuer_Bereich.TuerBereich_BreiteLinks, tEckVb, BS0z, BS0zwbld, BS0aufdf, BS0aufd, BS0bld, piAnzAufd)
            AWRO_Rolladenbereich_AnschlussLR(pbDoppelteFuehrung, piBerArt, piBereichNr, ENUM_Tuer_Bereich.TuerBereich_BreiteRechts, tEckVb, BS0z, BS0zwbld, BS0aufdf, BS0aufd, BS0bld, piAnzAufd)
        Else
            AWRO_Rolladenbereich_AnschlussLR(pbDoppelteFuehrung, piBerArt, piBerZutr(1), 1, tEckVb, BS0z, BS0zwbld, BS0aufdf, BS0aufd, BS0bld, piAnzAufd)
            AWRO_Rolladenbereich_AnschlussLR(pbDoppelteFuehrung, piBerArt, piBerZutr(piAnzZutr), 2, tEckVb, BS0z, BS0zwbld, BS0aufdf, BS0aufd, BS0bld, piAnzAufd)
        End If
        Select Case piBerArt
            Case 2
                eLaenge = BSrollber(piBerZutr(piAnzZutr)).tBld.ex - BSrollber(piBerZutr(1)).tBld.ax
                ' Koor. L
                tKoord.ax = BSrollber(piBerZutr(1)).tBld.ax - eZugabe
                ' Koor. R
                tKoord.ex = BSrollber(piBerZutr(piAnzZutr)).tBld.ex + eZugabe
            Case 3
                eLaenge = BSrollber(piBereichNr).eFuehrLichtmass
                ' Koor. L
                tKoord.ax = BSrollber(piBereichNr).ePx(ENUM_Tuer_Bereich.TuerBereich_BreiteLinks) + BSrollber(piBereichNr).eRahmenBreite(ENUM_Tuer_Bereich.TuerBereich_BreiteLinks) - BSrollber(piBereichNr).eMasse(ENUM_Tuer_RechtsMasse.TuerMasse_Li) - eZugabe
                ' Koor. R
                tKoord.ex = BSrollber(piBereichNr).ePx(ENUM_Tuer_Bereich.TuerBereich_BreiteRechts) - BSrollber(piBereichNr).eRahmenBreite(ENUM_Tuer_Bereich.TuerBereich_BreiteRechts) + BSrollber(piBereichNr).eMasse(ENUM_Tuer_RechtsMasse.TuerMasse_Re) + eZugabe
            Case Else
                eLaenge = BSrollber(piBerZutr(piAnzZutr)).tAufd.ex - BSrollber(piBerZutr(1)).tAufd.ax
                ' Koor. L
                tKoord.ax = BSrollber(piBerZutr(1)).tAufd.ax - eZugabe
                ' Koor. R
                tKoord.ex = BSrollber(piBerZutr(piAnzZutr)).tAufd.ex + eZugabe
        End Select
        ' The correction is added once to the length, while the coordinates above already carry
        ' half of it on each side.
        eLaenge = eLaenge + BSrollansO(piPtrOben).eKorrAb

        ' All strips receive identical values, since nothing in the loop depends on i.
        For i = 1 To piAnzAbroll
            ptAbroll(i).eLaenge = eLaenge
            ptAbroll(i).tKoord = tKoord.Clone
            ptAbroll(i).tEckVb(0) = tEckVb(0).Clone
            ptAbroll(i).tEckVb(1) = tEckVb(1).Clone
        Next i
        csFehlerzeile = csFehlerzeileSafe
	End Sub
	
	''' <summary>
	''' Same computation as RechneAbroll, but the end allowance and length correction come from
	''' eKorrFl, so the two strip kinds can differ in length while sharing span and ends.
	''' </summary>
	Sub AWRO_Rolladenbereich_RechneFlatter(ByVal pbDoppelteFuehrung As Boolean, ByRef piPtrOben As Short, ByRef piBerArt As Short, ByRef piBereichNr As Short, ByRef piAnzZutr As Short, ByRef piBerZutr() As Short, ByRef piAnzFlatter As Short, ByRef ptFlatter() As TleisteO, ByRef BS0z As Tzaehler, ByRef BS0zwbld() As Tzwblendrahmen, ByRef BS0aufdf() As Short, ByRef BS0aufd() As Taufdopplung, ByRef BS0bld() As Tblendrahmen, ByVal piAnzAufd As Short)
		
        Dim i As Short
        Dim eLaenge As Single
        Dim eZugabe As Single
        Dim tKoord As echtkoord
        Dim tEckVb(1) As TKKeckverbindung
        Dim csFehlerzeileSafe As Integer
        csFehlerzeileSafe = csFehlerzeile
        csFehlerzeile = klModulID + 8
        Utility.Initialize(tEckVb)
		
		' Example: eKorrFl 8 gives 4 per end and a length 8 greater than the chosen span.
		eZugabe = BSrollansO(piPtrOben).eKorrFl / 2
        ' Koor. Oben
        tKoord.ay = BSrollber(piBerZutr(piAnzZutr)).tAufd.ey
        tKoord.ey = tKoord.ay
        ' Eckverbindungs-Zugaben
        tEckVb(0).eStdWert = eZugabe
        tEckVb(1).eStdWert = eZugabe

        If piBerArt = kiBLM3 Then
            ' AW für L und R Berechnung
            AWRO_Rolladenbereich_AnschlussLR(pbDoppelteFuehrung, piBerArt, piBereichNr, ENUM_Tuer_Bereich.TuerBereich_BreiteLinks, tEckVb, BS0z, BS0zwbld, BS0aufdf, BS0aufd, BS0bld, piAnzAufd)
            AWRO_Rolladenbereich_AnschlussLR(pbDoppelteFuehrung, piBerArt, piBereichNr, ENUM_Tuer_Bereich.TuerBereich_BreiteRechts, tEckVb, BS0z, BS0zwbld, BS0aufdf, BS0aufd, BS0bld, piAnzAufd)
        Else
            AWRO_Rolladenbereich_AnschlussLR(pbDoppelteFuehrung, piBerArt, piBerZutr(1), 1, tEckVb, BS0z, BS0zwbld, BS0aufdf, BS0aufd, BS0bld, piAnzAufd)
            AWRO_Rolladenbereich_AnschlussLR(pbDoppelteFuehrung, piBerArt, piBerZutr(piAnzZutr), 2, tEckVb, BS0z, BS0zwbld, BS0aufdf, BS0aufd, BS0bld, piAnzAufd)
        End If
        Select Case piBerArt
            Case 2
                eLaenge = BSrollber(piBerZutr(piAnzZutr)).tBld.ex - BSrollber(piBerZutr(1)).tBld.ax
                ' Koor. L
                tKoord.ax = BSrollber(piBerZutr(1)).tBld.ax - eZugabe
                ' Koor. R
                tKoord.ex = BSrollber(piBerZutr(piAnzZutr)).tBld.ex + eZugabe
            Case 3
                eLaenge = BSrollber(piBereichNr).eFuehrLichtmass
                ' Koor. L
                tKoord.ax = BSrollber(piBereichNr).ePx(ENUM_Tuer_Bereich.TuerBereich_BreiteLinks) + BSrollber(piBereichNr).eRahmenBreite(ENUM_Tuer_Bereich.TuerBereich_BreiteLinks) - BSrollber(piBereichNr).eMasse(ENUM_Tuer_RechtsMasse.TuerMasse_Li) - eZugabe
                ' Koor. R
                tKoord.ex = BSrollber(piBereichNr).ePx(ENUM_Tuer_Bereich.TuerBereich_BreiteRechts) - BSrollber(piBereichNr).eRahmenBreite(ENUM_Tuer_Bereich.TuerBereich_BreiteRechts) + BSrollber(piBereichNr).eMasse(ENUM_Tuer_RechtsMasse.TuerMasse_Re) + eZugabe
            Case Else
                eLaenge = BSrollber(piBerZutr(piAnzZutr)).tAufd.ex - BSrollber(piBerZutr(1)).tAufd.ax
                ' Koor. L
                tKoord.ax = BSrollber(piBerZutr(1)).tAufd.ax - eZugabe
                ' Koor. R
                tKoord.ex = BSrollber(piBerZutr(piAnzZutr)).tAufd.ex + eZugabe
        End Select
        eLaenge = eLaenge + BSrollansO(piPtrOben).eKorrFl

        For i = 1 To piAnzFlatter
            ptFlatter(i).eLaenge = eLaenge
            ptFlatter(i).tKoord = tKoord.Clone
            ptFlatter(i).tEckVb(0) = tEckVb(0).Clone
            ptFlatter(i).tEckVb(1) = tEckVb(1).Clone
        Next i
        csFehlerzeile = csFehlerzeileSafe
	End Sub
	
    ''' <summary>
    ''' Handles every strip in ptLeiste that belongs to this guide's iIdLR and sits at position
    ''' piLage. peDicke is a running total that the caller carries across calls. With several
    ''' matches the later ones see the larger total, and the last one's eEinstZusatz ends up in
    ''' peEinstandZusatz.
    ''' </summary>
    Sub AWRO_Rolladenbereich_RechneLeistenLR(ByVal piWas As Short, ByRef ptDatenFuehr As DatenFuehrungsleiste, ByRef piLage As Short, ByRef piAnz As Short, ByRef ptLeiste() As TleisteLR, ByRef peDicke As Single, ByRef peWinkel As Single, Optional ByRef peEinstandZusatz As Single = 0)

        Dim eZugabe As Single
        Dim i As Short
        Dim csFehlerzeileSafe As Integer = csFehlerzeile
        csFehlerzeile = klModulID + 10
        For i = 1 To piAnz
            If ptLeiste(i).iIdLR = ptDatenFuehr.iIdLR AndAlso ptLeiste(i).iLage = piLage Then
                ' Abrollerleiste
                peEinstandZusatz = ptLeiste(i).eEinstZusatz
                ' Only the part that is not set in counts: a strip with eDicke 10 and eEinstZusatz
                ' 2 raises peDicke by 8.
                peDicke = peDicke + ptLeiste(i).eDicke - ptLeiste(i).eEinstZusatz
                ' At 45° (tan = 1) a Zusatz strip with eDicke 10 gets an allowance of 10, while an
                ' Aufsatz strip gets the whole running total, for example 38.
                If piWas = ENUM_QuerLeisten.Zusatz Then
                    ' bei Abrollerleiste Winkelzugabe = Winkelzug.Zusatzleist + Winkelzugabe Aufsatzleiste
                    eZugabe = CSng(ptLeiste(i).eDicke * System.Math.Tan(peWinkel * 3.141593 / 180))
                Else
                    ' Aufsatzleiste: Winkelzugabe nur = Winkelzugabe Aufsatzleist
                    eZugabe = CSng(peDicke * System.Math.Tan(peWinkel * 3.141593 / 180))
                End If
                ' The length always starts from the guide's eGrundlaenge, whatever strips came
                ' before.
                ptLeiste(i).eLaenge = ptDatenFuehr.eGrundlaenge + eZugabe
                ' Eckverbindung füllen (Zugabe)
                ptLeiste(i).tEckVb(0) = ptDatenFuehr.tEckVb(0).Clone
                ' Zusatz strips get no corner allowance at the start end; Aufsatz strips take the
                ' guide's eZugabeAufsatz as it stands at the time of this call.
                If piWas = ENUM_QuerLeisten.Zusatz Then
                    ptLeiste(i).tEckVb(0).eZugabe = 0
                Else
                    ptLeiste(i).tEckVb(0).eZugabe = ptDatenFuehr.eZugabeAufsatz
                End If
                ptLeiste(i).tEckVb(1) = ptDatenFuehr.tEckVb(1).Clone
            End If
        Next i
        csFehlerzeile = csFehlerzeileSafe
    End Sub
	
    ''' <summary>
    ''' Appends to piBerZutr every area that is not coded "F", has bit 2 of its code clear and has
    ''' the given top id. It then orders them by tAufd.ax. The caller must start piAnzZutr at 0.
    ''' </summary>
    Sub AWRO_Rolladenbereich_ZutrOben(ByRef piAnzZutr As Short, ByRef piBerZutr() As Short, ByRef piIdO As Short)

        Dim i, j As Short
        Dim csFehlerzeileSafe As Integer = csFehlerzeile
        csFehlerzeile = klModulID + 12
        For i = 1 To BSrollz(1).iAnzBer
            If BSrollber(i).sKz <> "F" And (Asc_C(BSrollber(i).sKz) And 2) = 0 Then
                If BSrollber(i).iIdO = piIdO Then
                    piAnzZutr = piAnzZutr + 1
                    ReDim Preserve piBerZutr(piAnzZutr)
                    piBerZutr(piAnzZutr) = i
                End If
            End If
        Next i
        ' Exchange sort in ascending order. Example: ax values 300, 100, 200 come out as 100, 200,
        ' 300. Areas with equal ax may end up in either order.
        For i = 1 To piAnzZutr - 1
            For j = i + 1 To piAnzZutr
                If BSrollber(piBerZutr(j)).tAufd.ax < BSrollber(piBerZutr(i)).tAufd.ax Then
                    Swap(piBerZutr(i), piBerZutr(j))
                End If
            Next j
        Next i
        csFehlerzeile = csFehlerzeileSafe
    End Sub
	
	''' <summary>
	''' Fills ptEckVb(piLage - 1), so piLage must be 1 or 2. It searches for the element that the
	''' end of piBereichNr connects to and records its kind and number. Which source is used depends
	''' on the formula and on whether a BS0zwbld entry has layers.
	''' </summary>
	Sub AWRO_Rolladenbereich_AnschlussLR(ByVal pbDoppelteFuehrung As Boolean, ByVal piBerArt As Short, ByVal piBereichNr As Short, ByVal piLage As Short, ByRef ptEckVb() As TKKeckverbindung, ByRef BS0z As Tzaehler, ByRef BS0zwbld() As Tzwblendrahmen, ByRef BS0aufdf() As Short, ByRef BS0aufd() As Taufdopplung, ByRef BS0bld() As Tblendrahmen, ByVal piAnzAufd As Short)
		
            Dim iAd, ii, [iF], iBer, iBer2, iBld, iBldMax, iLageFu, iBerFu, piWtNr As Short
            Dim ey, eMaxY As Single
            Dim dAufd() As Aufdopplungsdaten
            Dim csFehlerzeileSafe As Integer = csFehlerzeile
            csFehlerzeile = klModulID + 14

            ' Sonderbehandlung beim Anschluß von Fensterbereichen zu einem Rolladenbereich

            ReDim dAufd(2)
            Utility.Initialize(dAufd)

            If piLage = ENUM_Tuer_Bereich.TuerBereich_BreiteLinks Then
                iBer = BSrollber(piBereichNr).iIdL
            Else
                iBer = BSrollber(piBereichNr).iIdR
            End If
            ' Neighbour ids above 5000 get no connection data, and this also keeps the BS0zwbld
            ' index below within that range.
            If iBer > 5000 Then
                csFehlerzeile = csFehlerzeileSafe
                Exit Sub
            End If
            ' An explicit layer count from the caller wins; otherwise the whole BS0z.aufdf count
            ' is scanned.
            If piAnzAufd > 0 Then
                iAd = piAnzAufd
            Else
                iAd = BS0z.aufdf
            End If

            ' Start value below any expected height, so the first matching element always becomes
            ' the maximum.
            eMaxY = -100000
            ' These two values are written for every accepted end, even if no element is found
            ' later and iId stays empty. For formula 3 the iFormel value is 33.
            ptEckVb(piLage - 1).iAnzStirn = 1
            ptEckVb(piLage - 1).iFormel = 30 + piBerArt ' Multiplikation der Anzahl der Stirnflächen

            iBldMax = 0
            ' For formula 3 the end normally refers to this area and this side. Only the right end
            ' with double guidance is redirected to the left side of the first area whose iIdL
            ' equals this area's iIdR.
            If piBerArt = kiBLM3 Then
                ' Berechnung 3-seitig
                iLageFu = piLage
                iBerFu = piBereichNr
                If piLage = ENUM_Tuer_Bereich.TuerBereich_BreiteRechts Then
                    If pbDoppelteFuehrung Then
                        ' links, oder rechts, ist angeschlossen
                        For iBer2 = 1 To BSrollz(1).iAnzBer
                            If BSrollber(iBer2).sKz <> "F" Then
                                If (Asc_C(BSrollber(iBer2).sKz) And 2) = 0 Then
                                    ' weder Fenstelement noch Aufsatzelement
                                    If BSrollber(iBer2).iIdL = BSrollber(piBereichNr).iIdR Then
                                        ' im Bereich links, oder rechts angeschlossen
                                        iLageFu = ENUM_Tuer_Bereich.TuerBereich_BreiteLinks
                                        iBerFu = iBer2
                                        Exit For
                                    End If
                                End If
                            End If
                        Next iBer2
                    End If
                End If
                ptEckVb(piLage - 1).iId(0, 0) = ENUM_EckvbArt.VbPF3
                ptEckVb(piLage - 1).iId(0, 1) = iLageFu
                ptEckVb(piLage - 1).iId(0, 2) = iBerFu
                ptEckVb(piLage - 1).sKbez = "SZ"

            ElseIf piBerArt = kiBAM1 AndAlso BS0zwbld(iBer).anzaufd > 0 Then
                ' es gibt da keinen BLD
                For ii = iAd To 1 Step -1
                    ' Walks the BS0aufdf list backwards from iAd, skipping slots that are 0 and
                    ' layers with bit 8 set, and keeps only layers on neighbour iBer.
                    If BS0aufdf(ii) > 0 AndAlso (Asc_C(BS0aufd(BS0aufdf(ii)).kz) And 8) = 0 Then

                        If BS0aufd(BS0aufdf(ii)).snr = iBer Then

                            UMRI_Aufdopplung_DatenAusVerbindung(True, BS0aufdf(ii), dAufd, BS0aufd, BS1iverb, BS1zkverb)
                            ey = Maximum(dAufd(ENUM_Datum_Aufdopplung.Aufd_D).ePy(ENUM_PunkteRechteck.PR_Hoehe), dAufd(ENUM_Datum_Aufdopplung.Aufd_A).ePy(ENUM_PunkteRechteck.PR_Hoehe))

                            ' [iF] starts at 0 by VB default, so the first match fixes the layer
                            ' level to compare against.
                            If [iF] = 0 Then
                                ' BFI noch nicht initialisiert
                                iBldMax = ii
                                [iF] = BS0aufd(BS0aufdf(ii)).iSchicht
                                eMaxY = ey
                            Else
                                ' On the same level the highest top edge is kept. A lower level
                                ' number ends the scan, while a higher one is ignored and the scan
                                ' goes on.
                                If [iF] = BS0aufd(BS0aufdf(ii)).iSchicht Then
                                    ' auf gleiche Schicht, dann oberseten Merken
                                    If ey > eMaxY Then
                                        iBldMax = ii
                                        eMaxY = ey
                                    End If
                                ElseIf [iF] > BS0aufd(BS0aufdf(ii)).iSchicht Then
                                    Exit For
                                End If
                            End If

                        End If
                    End If
                Next ii
                ' iBldMax holds the position ii in BS0aufdf, not the layer index stored there.
                If iBldMax > 0 Then
                    ptEckVb(piLage - 1).iId(0, ENUM_IdenId.IdenId_identnr) = 2
                    ptEckVb(piLage - 1).iId(0, ENUM_IdenId.IdenId_nr) = iBldMax
                    ptEckVb(piLage - 1).sKbez = "SD"
                End If
            Else
                ' es gibt einen BLD
                For iBld = 1 To BS0z.bld
                    If BS0bld(iBld).fz <> "F" Then
                        If BS0bld(iBld).snr = iBer Then
                            ' Among the BS0bld entries of neighbour iBer that are not coded "F",
                            ' the one with the highest inner edge wins; on equal heights the first
                            ' one stays.
                            ey = Maximum(BS0bld(iBld).innen.ay, BS0bld(iBld).innen.ey)
                            If ey > eMaxY Then
                                ' Max des oberen Bauelementes
                                iBldMax = iBld
                                eMaxY = ey
                            End If
                        End If
                    End If
                Next iBld
                If iBldMax > 0 Then
                    ' Bit 1 of jz chooses between referencing a part from STDK_Wechselteile and
                    ' referencing the BS0bld entry itself.
                    If (Asc_C(BS0bld(iBldMax).jz) And 1) > 0 Then
                        ' Ewa
                        ptEckVb(piLage - 1).iId(0, ENUM_IdenId.IdenId_identnr) = ENUM_EckvbArt.VbPFB
                        ' Wechselteil
                        piWtNr = 0
                        Dim iWTeil(1) As Short
                        STDK_Wechselteile(iBldMax, piWtNr, iWTeil, BSstpz(1).iAnzTbl, BSteiltbl)
                        ' The left end takes the part at index piWtNr as returned by
                        ' STDK_Wechselteile, and the right end always takes iWTeil(1).
                        If piLage = 1 Then
                            ptEckVb(piLage - 1).iId(0, 1) = iWTeil(piWtNr)
                        Else
                            ptEckVb(piLage - 1).iId(0, 1) = iWTeil(1)
                        End If
                    Else
                        ptEckVb(piLage - 1).iId(0, ENUM_IdenId.IdenId_identnr) = ENUM_EckvbArt.VbPFA
                        ptEckVb(piLage - 1).iId(0, ENUM_IdenId.IdenId_nr) = iBldMax
                    End If
                    ptEckVb(piLage - 1).sKbez = "SD"
                End If
            End If
            csFehlerzeile = csFehlerzeileSafe
	End Sub
	
End Module
