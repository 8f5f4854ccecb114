' Computes a reference value (a length, an area, a width or a flag of 1) for one formula item,
' chosen by the reference kind stored in BSfmodus(piIdxFM). KonBezug_Wertberechnung_Item resolves
' the item index, then either reads stored side coordinates or has a GRZ_ routine fill a
' coordinate box and a length, returning width and height through ByRef parameters. Profile kinds
' go to the _ProfBld and _ProfFlg helpers, which build an outline with a UMRI_ routine and add up
' its left and/or right side via KonBezug_Wertberechnung_LgAusUmrissSeite. Each function saves
' csFehlerzeile, sets its own marker and restores the saved value at its end.
Imports Telbetra.Construction.Enumerations
Imports Telbetra.Construction.Types
Imports Telbetra.Construction.Utility
Imports Telbetra.Construction.Text

Partial Public Module erf250

''' <summary>
''' Returns 0 when no case matches or a flag case finds its bit clear, because the Single result is
''' never assigned then. Only the GRZ-based cases (fbaBlendrahmenItem, fbaFeld, fbaFelder, fbaGlas)
''' write peBreite and peHoehe; every other case leaves them as the caller passed them.
''' </summary>
Public Function KonBezug_Wertberechnung_Item(ByVal piIdxFM As Short, ByVal piIdx As Short, ByVal pbRechteck As Boolean, ByRef peBreite As Single, ByRef peHoehe As Single, Optional ByVal piIdxEin As Short = 0, Optional ByVal piWasEin As Short = 0, Optional ByVal piLageEin As Short = 0, Optional ByVal piFeldNrEin As Short = 0, Optional ByVal piPnrEin As Short = 0, Optional ByVal piIdxGll As Short = 0) As Single
	Dim iIdxPosItem As Short
	Dim iIdxItem As Short
	Dim iIdxALU As Short
	Dim iBezugsArt As Short
	Dim iIntArt As Short
	Dim iPtr As Short
	Dim eBreite As Single
	Dim eLaenge As Single
	
	' The caller's error marker is kept here and written back at the end, so a nested call does
	' not overwrite the location its caller had set.
	Dim lngCsFehlerzeileAlt As Integer = csFehlerzeile
	csFehlerzeile = 6080108
	
	Dim sTyp As String = String.Empty
	Dim tMitte As New echtkoord
	
	' An explicit piIdxEin wins over the item table, with piIdxGll as position index; piIdx = 0
	' means item 0, used for static values, and leaves iIdxPosItem at 0.
	If piIdxEin > 0 Then
		iIdxItem = piIdxEin
		iIdxPosItem = piIdxGll
	ElseIf piIdx = 0 Then
		iIdxItem = 0
	Else
		iIdxItem = BSfitem(piIdx).iIdx
		iIdxPosItem = BSfitem(piIdx).iId(5)
	End If
	
	iBezugsArt = BSfmodus(piIdxFM).iBezugsArt
	
	Select Case iBezugsArt
		Case enumFormelBezugsArt.fbaBlendrahmen
			' With iMassLinie 64 the whole frame box is taken and extended upward by the visible
			' box height. Example: ay 0, ey 1200, box height 200 and item 1 give (1400 - 0) / 1000
			' = 1.4; items 1 and 3 yield height, 2 and 4 width, and any other item returns 0.
			If BSfmodus(piIdxFM).iMassLinie = 64 Then
				GRZ_fenster(1, BS1z.zwbld, BS1zwbld, tMitte, "A", " ", 0, 0, 0, False)
				tMitte.ey += MBRO_sichtbareKastenhoehe(0)
				Select Case iIdxItem
					Case 1, 3
						KonBezug_Wertberechnung_Item = (tMitte.ey - tMitte.ay) / 1000
					Case 2, 4
						KonBezug_Wertberechnung_Item = (tMitte.ex - tMitte.ax) / 1000
				End Select
			Else
				' iMassLinie 32 measures along the aufdp coordinates of the side, every other
				' value along its aussen coordinates.
				If BSfmodus(piIdxFM).iMassLinie = 32 Then
					tMitte = BS1zwbld(iIdxItem).aufdp.Clone
				Else
					tMitte = BS1zwbld(iIdxItem).aussen.Clone
				End If
				sTyp = BS1zwbld(iIdxItem).Typ
				' A side of type "k" is measured as type "i" unless its kurs is "9"; the same rule
				' is applied to field sides further down.
				If (sTyp = "k") And (BS1zwbld(iIdxItem).kurs <> "9") Then sTyp = "i"
				KonBezug_Wertberechnung_Item = ALLG_koord_Seitenlaenge(sTyp, tMitte, BS1zwbld(iIdxItem).ptr) / 1000
			End If
			
		Case enumFormelBezugsArt.fbaBlendrahmenItem
			' Item 0 covers the whole frame rather than one frame item, and iMassLinie selects
			' which outline GRZ_fenster builds.
			If iIdxItem = 0 Then
				'wird bei den Statischen Werten verwendet
				iIntArt = BSfmodus(piIdxFM).iMassLinie
				Select Case iIntArt
					Case 64
						
						GRZ_fenster(1, BS1z.zwbld, BS1zwbld, tMitte, "A", " ", 0, 0, 0, False)
						tMitte.ey += MBRO_sichtbareKastenhoehe(0)
						pbRechteck = True
						' Here eLaenge is an area: for a 1000 by 1400 box it is 1400 * 1000 /
						' 1000000 = 1.4.
						eLaenge = (tMitte.ey - tMitte.ay) * (tMitte.ex - tMitte.ax) / 1000000
						
					Case 32
						
						GRZ_fenster(1, BS1z.zwbld, BS1zwbld, tMitte, "A", "Q", eLaenge, 0, 0, pbRechteck)
						
					Case 1
						' rechte Seite
						GRZ_fenster(1, BS1z.zwbld, BS1zwbld, tMitte, "B", "Q", eLaenge, 0, 0, pbRechteck)
						
					Case 2
						' innere Seite
						GRZ_fenster(1, BS1z.zwbld, BS1zwbld, tMitte, "I", "Q", eLaenge, 0, 0, pbRechteck)
				End Select
				
			Else
				' Lichtmass asks GRZ_blendrahmen for the "I" outline of the frame, every other
				' iMassLinie for the "A" outline.
				If BSfmodus(piIdxFM).iMassLinie = enumMasslinieGesucht2.mgg_Lichtmass Then
					
					GRZ_blendrahmen(BS1bldueb(iIdxItem).ptr, tMitte, BS1bld, "I", "Q", eLaenge, 0, 0, pbRechteck)
				Else
					
					GRZ_blendrahmen(BS1bldueb(iIdxItem).ptr, tMitte, BS1bld, "A", "Q", eLaenge, 0, 0, pbRechteck)
				End If
			End If
			' Width and height are the raw box extents and are not divided by 1000, unlike several
			' other results in this module; the return is eLaenge as it stands after the GRZ call.
			peBreite = (tMitte.ex - tMitte.ax)
			peHoehe = (tMitte.ey - tMitte.ay)
			KonBezug_Wertberechnung_Item = eLaenge
			
		Case enumFormelBezugsArt.fbaBlendrahmenProfilItem
			KonBezug_Wertberechnung_Item = KonBezug_Wertberechnung_Item_ProfBld(piIdxFM, piIdx, piIdxEin, piWasEin, piLageEin, piPnrEin)
			
		Case enumFormelBezugsArt.fbaBlendrahmenProfilLage
			KonBezug_Wertberechnung_Item = 1
			
			
		Case enumFormelBezugsArt.fbaFeld
			' The field number comes from the frame-field entry; bit &H40 of the character code of
			' its hz decides whether the field outline (GRZ_feld) or the frame-field outline
			' (GRZ_bldfeld) is measured.
			iIdxALU = BSbldfeld(iIdxItem).iFeldNr
			If (Asc_C(BSfeldueb(iIdxALU).hz) And &H40) > 0 Then
				' For field outlines Lichtmass selects "E" and other values "I"; for frame-field
				' outlines Lichtmass selects "I" and other values "A".
				If BSfmodus(piIdxFM).iMassLinie = enumMasslinieGesucht2.mgg_Lichtmass Then
					GRZ_feld(BSfeldueb(iIdxALU).fptr(1), tMitte, BS1felds, "E", "Q", eLaenge, 0, 0, pbRechteck)
				Else
					GRZ_feld(BSfeldueb(iIdxALU).fptr(1), tMitte, BS1felds, "I", "Q", eLaenge, 0, 0, pbRechteck)
				End If
			Else
				If BSfmodus(piIdxFM).iMassLinie = enumMasslinieGesucht2.mgg_Lichtmass Then
					GRZ_bldfeld("I", BSbldfeld(iIdxItem).iPtrSeite(1), tMitte, BS1bldfelds, "Q", eLaenge, 0, 0, pbRechteck)
				Else
					GRZ_bldfeld("A", BSbldfeld(iIdxItem).iPtrSeite(1), tMitte, BS1bldfelds, "Q", eLaenge, 0, 0, pbRechteck)
				End If
			End If
			peBreite = (tMitte.ex - tMitte.ax)
			peHoehe = (tMitte.ey - tMitte.ay)
			KonBezug_Wertberechnung_Item = eLaenge
			
		Case enumFormelBezugsArt.fbaFeldItem
			
			' Same &H40 test as fbaFeld, but the single stored side is read directly: field sides
			' via iErfSeite, otherwise the frame-field side itself, and its length is divided by
			' 1000.
			iIdxALU = BS1bldfelds(iIdxItem).iErfFeld
			If (Asc_C(BSfeldueb(iIdxALU).hz) And &H40) > 0 Then
				' Lichtmass takes the einlg coordinates with sTypER and ptr, other values the
				' innen coordinates with sTypiER and iPtrI, so type and pointer always come from
				' the same contour.
				If BSfmodus(piIdxFM).iMassLinie = enumMasslinieGesucht2.mgg_Lichtmass Then
					tMitte = BS1felds(BS1bldfelds(iIdxItem).iErfSeite).einlg.Clone
					sTyp = BS1felds(BS1bldfelds(iIdxItem).iErfSeite).sTypER
					iPtr = BS1felds(BS1bldfelds(iIdxItem).iErfSeite).ptr
				Else
					tMitte = BS1felds(BS1bldfelds(iIdxItem).iErfSeite).innen.Clone
					sTyp = BS1felds(BS1bldfelds(iIdxItem).iErfSeite).sTypiER
					iPtr = BS1felds(BS1bldfelds(iIdxItem).iErfSeite).iPtrI
				End If
				If (sTyp = "k") And (BS1felds(BS1bldfelds(iIdxItem).iErfSeite).kurs <> "9") Then sTyp = "i"
			Else
				' On frame-field sides Lichtmass takes tInnen and other values tEinlg; type and
				' pointer are shared by both.
				If BSfmodus(piIdxFM).iMassLinie = enumMasslinieGesucht2.mgg_Lichtmass Then
					tMitte = BS1bldfelds(iIdxItem).tInnen.Clone
				Else
					tMitte = BS1bldfelds(iIdxItem).tEinlg.Clone
				End If
				sTyp = BS1bldfelds(iIdxItem).sTyp
				iPtr = BS1bldfelds(iIdxItem).iPtr
				If (sTyp = "k") And (BS1bldfelds(iIdxItem).sKurs <> "9") Then sTyp = "i"
			End If
			KonBezug_Wertberechnung_Item = ALLG_koord_Seitenlaenge(sTyp, tMitte, iPtr) / 1000
			
		Case enumFormelBezugsArt.fbaFelder
			'wird nur für Statischen Wert verwendet (pn 401) und somit mit Index 0 aufgerufen
			iIntArt = BSfmodus(piIdxFM).iMassLinie
			' iMassLinie 1, 2 and 4 select the "A", "E" and "I" outline; any other value skips the
			' GRZ call, so tMitte and eLaenge keep their initial values.
			Select Case iIntArt
				Case 1
					GRZ_feld(BSfeldueb(iIdxItem).fptr(1), tMitte, BS1felds, "A", "Q", eLaenge, 0, 0, pbRechteck)
				Case 2
					GRZ_feld(BSfeldueb(iIdxItem).fptr(1), tMitte, BS1felds, "E", "Q", eLaenge, 0, 0, pbRechteck)
				Case 4
					GRZ_feld(BSfeldueb(iIdxItem).fptr(1), tMitte, BS1felds, "I", "Q", eLaenge, 0, 0, pbRechteck)
			End Select
			peBreite = (tMitte.ex - tMitte.ax)
			peHoehe = (tMitte.ey - tMitte.ay)
			KonBezug_Wertberechnung_Item = eLaenge
			
		Case enumFormelBezugsArt.fbaFeldProfilItem
			KonBezug_Wertberechnung_Item = KonBezug_Wertberechnung_Item_ProfFlg(piIdxFM, piIdx, piIdxEin, piWasEin, piFeldNrEin)
			
		Case enumFormelBezugsArt.fbaFeldProfilLage
			KonBezug_Wertberechnung_Item = 1
		Case enumFormelBezugsArt.fbaGlas
			
			' Value 16 passes True to GRZ_glas for the minimal view, every other value passes
			' False.
			If BSfmodus(piIdxFM).iMassLinie = 16 Then
				' Minimal Ansicht
				GRZ_glas(iIdxItem, tMitte, "Q", eLaenge, 0, 0, True, pbRechteck)
				
			Else
				GRZ_glas(iIdxItem, tMitte, "Q", eLaenge, 0, 0, False, pbRechteck)
			End If
			peBreite = (tMitte.ex - tMitte.ax)
			peHoehe = (tMitte.ey - tMitte.ay)
			KonBezug_Wertberechnung_Item = eLaenge
			
			
		Case enumFormelBezugsArt.fbaGlaeser
			
			' fbaGlaeser passes False for the rectangle flag and returns eBreite from GRZ_glas,
			' not eLaenge, and does not set peBreite or peHoehe.
			If BSfmodus(piIdxFM).iMassLinie = 16 Then
				GRZ_glas(iIdxItem, tMitte, "Q", eLaenge, eBreite, 0, True, False)
			Else
				GRZ_glas(iIdxItem, tMitte, "Q", eLaenge, eBreite, 0, False, False)
			End If
			KonBezug_Wertberechnung_Item = eBreite
			
		Case enumFormelBezugsArt.fbaSprosse
			' These kinds need no measurement; returning 1 makes the reference count once.
			KonBezug_Wertberechnung_Item = 1
			
		Case enumFormelBezugsArt.fbaSprosseItem
			KonBezug_Wertberechnung_Item = 1
			
		Case enumFormelBezugsArt.fbaGelenk
			KonBezug_Wertberechnung_Item = KonBezug_Wertberechnung_Item_Spr(iIdxItem)
			
		Case enumFormelBezugsArt.fbaVorhangStange
			KonBezug_Wertberechnung_Item = 1
			
		Case enumFormelBezugsArt.fbaVorhangStangeItem
			KonBezug_Wertberechnung_Item = KonBezug_Wertberechnung_Item_Gll(iIdxItem, iIdxPosItem)
			
		Case enumFormelBezugsArt.fbaFuehrungsSchienenAuf
			KonBezug_Wertberechnung_Item = KonBezug_Wertberechnung_Item_FuehrAufZu(iIdxItem, True)
			
		Case enumFormelBezugsArt.fbaFuehrungsSchienenZu
			
			KonBezug_Wertberechnung_Item = KonBezug_Wertberechnung_Item_FuehrAufZu(iIdxItem, False)
			
		Case enumFormelBezugsArt.fbaFuehrungsSchienenAufItem
			
			KonBezug_Wertberechnung_Item = KonBezug_Wertberechnung_Item_FuehrAufZu(iIdxItem, True)
		Case enumFormelBezugsArt.fbaFuehrungsSchienenZuItem
			
			KonBezug_Wertberechnung_Item = KonBezug_Wertberechnung_Item_FuehrAufZu(iIdxItem, False)
			
		Case enumFormelBezugsArt.fbaAnbau
			' Attachment flags are bits of gtDaten67.iVorhAnbaute: bit 1 gates fbaAnbau,
			' fbaAnbauKasten and fbaAnbauKastenJalousie, bit 2 the fly screen, bit 4 the inner
			' frame post; a clear bit leaves the result at 0.
			If (gtDaten67.iVorhAnbaute And 1) > 0 Then
				KonBezug_Wertberechnung_Item = 1
			End If
		Case enumFormelBezugsArt.fbaAnbauFlächeItem
			KonBezug_Wertberechnung_Item = KonBezug_Wertberechnung_Item_AbFl(iIdxItem)
			
		Case enumFormelBezugsArt.fbaAnbauKasten
			If (gtDaten67.iVorhAnbaute And 1) > 0 Then
				KonBezug_Wertberechnung_Item = 1
			End If
			
		Case enumFormelBezugsArt.fbaAnbauKastenItem
			KonBezug_Wertberechnung_Item = KonBezug_Wertberechnung_Item_Kasten(iIdxItem)
			
		Case enumFormelBezugsArt.fbaAnbauKastenPanzer
			KonBezug_Wertberechnung_Item = KonBezug_Wertberechnung_Item_Panzer(iIdxItem)
			
			
		Case enumFormelBezugsArt.fbaAnbauKastenJalousie
			'22.01.2009
			If (gtDaten67.iVorhAnbaute And 1) > 0 Then
				KonBezug_Wertberechnung_Item = 1
			End If
			
		Case enumFormelBezugsArt.fbaAnbauKastenJalousieItem
			KonBezug_Wertberechnung_Item = KonBezug_Wertberechnung_Item_Jalousie(iIdxItem)
		Case enumFormelBezugsArt.fbaAnbauFliegengitter
			If (gtDaten67.iVorhAnbaute And 2) > 0 Then
				KonBezug_Wertberechnung_Item = 1
			End If
			
		Case enumFormelBezugsArt.fbaAnbauFliegengitterItem
			KonBezug_Wertberechnung_Item = KonBezug_Wertberechnung_Item_Fliegen(iIdxItem)
			
		Case enumFormelBezugsArt.fbaAnbauInnenrahmenstaenderItem
			If (gtDaten67.iVorhAnbaute And 4) > 0 Then
				KonBezug_Wertberechnung_Item = 1
			End If
			
	End Select
	
	' Restored only here, so every case must fall through to this line.
	csFehlerzeile = lngCsFehlerzeileAlt
	
End Function

''' <summary>
''' Length of a frame-side profile, divided by 1000. iWas picks the outline builder. Cases 3, 4, 5
''' and 11 pick the sides from the bits of BSfmodus(piIdxFM).iMassLinie: &amp;H1 for the left,
''' &amp;H2 for the right. Cases 10, 6, 8, 7 and 9 use iLage instead: &amp;H5 for the left, &amp;HA
''' for the right. When both are set, the two lengths are added. An iWas without a case returns 0.
''' </summary>
Public Function KonBezug_Wertberechnung_Item_ProfBld(ByVal piIdxFM As Short, ByVal piIdx As Short, ByVal piIdxEin As Short, ByVal piWasEin As Short, ByVal piLageEin As Short, ByVal piPnrEin As Short) As Single
	Dim iIdxBlItem As Short
	Dim iIdxPosItem As Short
	Dim iWas As Short
	Dim iLage As Short
	Dim iPosNr As Short
	Dim iIdxKoppUEb As Short
	Dim iIdxPfosten As Short
	Dim iLaenge As Short
	Dim iAnzahl As Short
	Dim eLaenge As Single
	Dim iIdxRechterSeitseUmriss As Short
	
	Dim lngCsFehlerzeileAlt As Integer = csFehlerzeile
	csFehlerzeile = 6080110
	
	
	' Explicit parameters replace the item table entry; the position number comes from iId(0) of
	' that entry.
	If piIdxEin > 0 Then
		iIdxBlItem = piIdxEin
		iWas = piWasEin
		iLage = piLageEin
		iPosNr = piPnrEin
	Else
		iIdxBlItem = BSfitem(piIdx).iIdx
		iWas = BSfitem(piIdx).iWas
		iLage = BSfitem(piIdx).iLage
		iPosNr = BSfitem(piIdx).iId(0)
	End If
	' iIdxPosItem goes to the UMRI_ builder and then to UMRI_ALLG_IndexRechteSeite, which uses it
	' to locate the right side.
	iIdxPosItem = 0
	
	' The outline starts as elements 0 and 1 and is initialised before a builder fills it.
	Dim tUmriss(1) As UmrissSeite
	Initialize(tUmriss)
	
	Select Case iWas
		Case 3 ' Aufdopplung
			UMRI_Aufdopplung(False, 0, 1, iIdxBlItem, BS1z, BS1aufd, BS1zusaufd, BS1kpmaufd, BS1zwbld, BS1iverb, BS1zkverb, BS1aufdgehr, BS1bldupd, iIdxPosItem, tUmriss)
			
			If (BSfmodus(piIdxFM).iMassLinie And &H1) > 0 Then
				eLaenge = KonBezug_Wertberechnung_LgAusUmrissSeite(False, 1, tUmriss)
			End If
			
			If (BSfmodus(piIdxFM).iMassLinie And &H2) > 0 Then
				iIdxRechterSeitseUmriss = UMRI_ALLG_IndexRechteSeite(iIdxPosItem, tUmriss, 1)
				eLaenge = eLaenge + KonBezug_Wertberechnung_LgAusUmrissSeite(True, iIdxRechterSeitseUmriss, tUmriss)
			End If
			
		Case 10 ' Kopplung
			iLaenge = BS1kz.kpu
			' Picks the first coupling overview entry with more than two parts whose pnr matches
			' the position number; if none matches, iIdxKoppUEb stays 0 and the length stays 0.
			For iAnzahl = 1 To iLaenge
				If BS1koppueb(iAnzahl).anzt > 2 Then
					If BS1koppueb(iAnzahl).pnr = iPosNr Then
						iIdxKoppUEb = iAnzahl
						Exit For
					End If
				End If
			Next 
			eLaenge = 0
			If iIdxKoppUEb > 0 Then
				
				UMRI_Kopplung(0, 1, iIdxKoppUEb, iIdxBlItem, BS1z, BS1zwbld, BS1bldupd, BS1koppueb, BS1koppteil, BS1koppkoord, BS1koppfeld, iIdxPosItem, tUmriss)
				' &H5 tests bits 1 and 4, &HA bits 2 and 8. Example: iLage 3 sets bit 1 and bit 2,
				' so the left and right side lengths are added.
				If (iLage And &H5) > 0 Then
					eLaenge = KonBezug_Wertberechnung_LgAusUmrissSeite(False, 1, tUmriss)
				End If
				
				If (iLage And &HA) > 0 Then
					iIdxRechterSeitseUmriss = UMRI_ALLG_IndexRechteSeite(iIdxPosItem, tUmriss, 1)
					eLaenge = eLaenge + KonBezug_Wertberechnung_LgAusUmrissSeite(True, iIdxRechterSeitseUmriss, tUmriss)
				End If
			End If
			
		Case 4
			eLaenge = 0
			UMRI_Blendrahmen(0, 1, iIdxBlItem, BS1bld, BS1prs, BS1averb, BS1akverb, BS1zverb, iIdxPosItem, tUmriss, True, False, False, False, False)
			If (BSfmodus(piIdxFM).iMassLinie And &H1) > 0 Then
				eLaenge = KonBezug_Wertberechnung_LgAusUmrissSeite(False, 1, tUmriss)
			End If
			
			If (BSfmodus(piIdxFM).iMassLinie And &H2) > 0 Then
				iIdxRechterSeitseUmriss = UMRI_ALLG_IndexRechteSeite(iIdxPosItem, tUmriss, 1)
				' When the frame's sTypER differs from its Typ, the right side is measured as type
				' "i" and its own type is ignored.
				If BS1bld(iIdxBlItem).sTypER <> BS1bld(iIdxBlItem).Typ Then
					tUmriss(iIdxRechterSeitseUmriss).sTyp = "i"c
				End If
				eLaenge = eLaenge + KonBezug_Wertberechnung_LgAusUmrissSeite(True, iIdxRechterSeitseUmriss, tUmriss)
			End If
			
		Case 5
			eLaenge = 0
			' bWechselProfil is global state; it is set just for this build from BSblaustlg and
			' cleared right after, so later outline builds see it off.
			gtSchalter.bWechselProfil = True
			UMRI_Blendrahmen(0, 1, iIdxBlItem, BSblaustlg, BS1prs, BS1averb, BS1akverb, BS1zverb, iIdxPosItem, tUmriss, True, False, False, False, False)
			gtSchalter.bWechselProfil = False
			If (BSfmodus(piIdxFM).iMassLinie And &H1) > 0 Then
				eLaenge = KonBezug_Wertberechnung_LgAusUmrissSeite(False, 1, tUmriss)
			End If
			
			If (BSfmodus(piIdxFM).iMassLinie And &H2) > 0 Then
				iIdxRechterSeitseUmriss = UMRI_ALLG_IndexRechteSeite(iIdxPosItem, tUmriss, 1)
				eLaenge = eLaenge + KonBezug_Wertberechnung_LgAusUmrissSeite(True, iIdxRechterSeitseUmriss, tUmriss)
			End If
			
		Case 6, 8 ' Pfosten und Schalen
			eLaenge = 0
			iIdxPfosten = iIdxBlItem
			UMRI_Pfosten(1, iIdxBlItem, iIdxPfosten, BS1z, BS1bldueb, BS1bld, BS1prs, BS1averb, BS1akverb, BS1iverb, BS1zverb, BS1pmbld, BS1bnbld, iIdxPosItem, tUmriss, False, False, False, False)
			
			If (iLage And &H5) > 0 Then
				eLaenge = KonBezug_Wertberechnung_LgAusUmrissSeite(False, 1, tUmriss)
			End If
			
			If (iLage And &HA) > 0 Then
				iIdxRechterSeitseUmriss = UMRI_ALLG_IndexRechteSeite(iIdxPosItem, tUmriss, 1)
				eLaenge = eLaenge + KonBezug_Wertberechnung_LgAusUmrissSeite(True, iIdxRechterSeitseUmriss, tUmriss)
			End If
			
		Case 7, 9 ' Pfostenausläge
			eLaenge = 0
			' The post index is mapped through UMRI_Bild_Pfosten_UrNr, and profiles come from
			' BSpfaustlg under the same bWechselProfil bracket as case 5.
			iIdxPfosten = UMRI_Bild_Pfosten_UrNr(iIdxBlItem)
			gtSchalter.bWechselProfil = True
			UMRI_Pfosten(1, iIdxBlItem, iIdxPfosten, BS1z, BS1bldueb, BS1bld, BSpfaustlg, BS1averb, BS1akverb, BS1iverb, BS1zverb, BS1pmbld, BS1bnbld, iIdxPosItem, tUmriss, False, False, False, False)
			gtSchalter.bWechselProfil = False
			If (iLage And &H5) > 0 Then
				eLaenge = KonBezug_Wertberechnung_LgAusUmrissSeite(False, 1, tUmriss)
			End If
			
			If (iLage And &HA) > 0 Then
				iIdxRechterSeitseUmriss = UMRI_ALLG_IndexRechteSeite(iIdxPosItem, tUmriss, 1)
				eLaenge = eLaenge + KonBezug_Wertberechnung_LgAusUmrissSeite(True, iIdxRechterSeitseUmriss, tUmriss)
			End If
		Case 11 ' Einleger
			eLaenge = 0
			UMRI_Einleger(1, 0, 1, iIdxBlItem, BS1fz, BS1bldfelds, BS1felds, BS1einl, BS1zuseinl, BS1sprmeinl, BS1iverb, BS1einlgehr, iIdxPosItem, tUmriss, False)
			If (BSfmodus(piIdxFM).iMassLinie And &H1) > 0 Then
				eLaenge = KonBezug_Wertberechnung_LgAusUmrissSeite(False, 1, tUmriss)
			End If
			If (BSfmodus(piIdxFM).iMassLinie And &H2) > 0 Then
				iIdxRechterSeitseUmriss = UMRI_ALLG_IndexRechteSeite(iIdxPosItem, tUmriss, 1)
				eLaenge = eLaenge + KonBezug_Wertberechnung_LgAusUmrissSeite(True, iIdxRechterSeitseUmriss, tUmriss)
			End If
	End Select
	
	' Every branch leaves eLaenge as a raw outline length; one division here scales them all.
	KonBezug_Wertberechnung_Item_ProfBld = eLaenge / 1000
	
	csFehlerzeile = lngCsFehlerzeileAlt
	
End Function

''' <summary>
''' Length of a sash or insert profile, divided by 1000. iWas 15 builds a sash outline and 16 or 17
''' an insert outline; any other value returns 0. The bits of iMassLinie select the sides: &amp;H1
''' for the left, &amp;H2 for the right.
''' </summary>
Public Function KonBezug_Wertberechnung_Item_ProfFlg(ByVal piIdxFM As Short, ByVal piIdx As Short, ByVal piIdxEin As Short, ByVal piWasEin As Short, ByVal piFeldNrEin As Short) As Single
	Dim iAnzahl As Short
	Dim iIdxItem As Short
	Dim iWas As Short
	Dim iFedlnr As Short
	Dim eLaenge As Single
	Dim iIdxRechterSeitseUmriss As Short
	
	Dim lngCsFehlerzeileAlt As Integer = csFehlerzeile
	csFehlerzeile = 6080112
	Dim tUmriss(1) As UmrissSeite
	Initialize(tUmriss)
	
	If piIdxEin > 0 Then
		iIdxItem = piIdxEin
		iWas = piWasEin
		iFedlnr = piFeldNrEin
	Else
		iIdxItem = BSfitem(piIdx).iIdx
		iWas = BSfitem(piIdx).iWas
		' Without explicit parameters the field number is derived from the characters of iId(0)
		' and iId(1) of the item entry.
		iFedlnr = ALLG_FeldAusEbeneRang(StringTools.Chr(BSfitem(piIdx).iId(0)), StringTools.Chr(BSfitem(piIdx).iId(1)))
	End If
	
	Select Case iWas
		Case 15 ' Flügel
			iAnzahl = 0
			' The outline is resized back to two elements and initialised before each build.
			ReDim tUmriss(1)
			Initialize(tUmriss)
			eLaenge = 0
			UMRI_Fluegel(0, 1, iFedlnr, iIdxItem, BS1felds, BS1prs, BS1averb, BS1akverb, iAnzahl, tUmriss, False, False)
			If (BSfmodus(piIdxFM).iMassLinie And &H1) > 0 Then
				eLaenge = KonBezug_Wertberechnung_LgAusUmrissSeite(False, 1, tUmriss)
				
				' For wood or wood-aluminium material with xiProgramm 2, Hornlaenge for ends 1 and
				' 2 is added to the left side only, so it is included only when bit &H1 is set.
				If CSaftmerk.material.IsWoodOrWoodAluminum And xiProgramm = 2 Then
					eLaenge += Hornlaenge(True, iFedlnr, iIdxItem, 1, 0)
					eLaenge += Hornlaenge(True, iFedlnr, iIdxItem, 2, 0)
				End If
				
			End If
			
			If (BSfmodus(piIdxFM).iMassLinie And &H2) > 0 Then
				iIdxRechterSeitseUmriss = UMRI_ALLG_IndexRechteSeite(iAnzahl, tUmriss, 1)
				' A sash with iNrER above 0 has its right side measured as type "i"; inserts apply
				' the same rule through BS1einl.
				If BS1felds(iIdxItem).iNrER > 0 Then
					tUmriss(iIdxRechterSeitseUmriss).sTyp = "i"c
				End If
				eLaenge = eLaenge + KonBezug_Wertberechnung_LgAusUmrissSeite(True, iIdxRechterSeitseUmriss, tUmriss)
			End If
			
		Case 16, 17 'Einleger, Alurahmen
			
			iAnzahl = 0
			ReDim tUmriss(1)
			Initialize(tUmriss)
			eLaenge = 0
			UMRI_Einleger(0, 0, 1, iIdxItem, BS1fz, BS1bldfelds, BS1felds, BS1einl, BS1zuseinl, BS1sprmeinl, BS1iverb, BS1einlgehr, iAnzahl, tUmriss, False)
			If (BSfmodus(piIdxFM).iMassLinie And &H1) > 0 Then
				eLaenge = KonBezug_Wertberechnung_LgAusUmrissSeite(False, 1, tUmriss)
			End If
			If (BSfmodus(piIdxFM).iMassLinie And &H2) > 0 Then
				iIdxRechterSeitseUmriss = UMRI_ALLG_IndexRechteSeite(iAnzahl, tUmriss, 1)
				If BS1einl(iIdxItem).iNrER > 0 Then
					tUmriss(iIdxRechterSeitseUmriss).sTyp = "i"c
				End If
				eLaenge = eLaenge + KonBezug_Wertberechnung_LgAusUmrissSeite(True, iIdxRechterSeitseUmriss, tUmriss)
			End If
	End Select
	
	KonBezug_Wertberechnung_Item_ProfFlg = eLaenge / 1000
	
	csFehlerzeile = lngCsFehlerzeileAlt
	
End Function

''' <summary>
''' Measures one outline side from the point of its predecessor (yVorg) to its own point. Type "l"
''' is passed to ALLG_koord_Seitenlaenge with iIdxBogen 0. Any other type first loads the side's
''' centre and radius into the arc slot returned by BOG_zeigerholen(0), and the slot is marked "F"
''' after measuring. The raw length is returned unscaled.
''' </summary>
Public Function KonBezug_Wertberechnung_LgAusUmrissSeite(ByVal pbRechteSeite As Boolean, ByVal piIdx As Short, ByRef ptUmriss() As UmrissSeite) As Single
	Dim eLaenge As Single
	Dim iIdxBogen As Short
	
	Dim lngCsFehlerzeileAlt As Integer = csFehlerzeile
	csFehlerzeile = 6080114
	
	Dim sTyp As String = String.Empty
	Dim tKorrd As New echtkoord
	
	sTyp = ptUmriss(piIdx).sTyp
	If sTyp <> "l" Then
		iIdxBogen = BOG_zeigerholen(0)
		BSbogen(iIdxBogen).mpx = ptUmriss(piIdx).eMpx
		BSbogen(iIdxBogen).mpy = ptUmriss(piIdx).eMpy
		BSbogen(iIdxBogen).Radius = ptUmriss(piIdx).eRad
		' On the right side an arc of type "a" is measured as "i" and any other arc type as "a".
		If pbRechteSeite Then
			If sTyp = "a" Then
				sTyp = "i"
			Else
				sTyp = "a"
			End If
		End If
	End If
	
	
	' The start point is read from the element that yVorg points to, so a side is measured from
	' its predecessor's point to its own.
	tKorrd.ax = ptUmriss(ptUmriss(piIdx).yVorg).ePx
	tKorrd.ay = ptUmriss(ptUmriss(piIdx).yVorg).ePy
	tKorrd.ex = ptUmriss(piIdx).ePx
	tKorrd.ey = ptUmriss(piIdx).ePy
	eLaenge = ALLG_koord_Seitenlaenge(sTyp, tKorrd, iIdxBogen)
	' Only a slot actually taken for an arc gets its kz set to "F".
	If iIdxBogen > 0 Then
		BSbogen(iIdxBogen).kz = "F"c
	End If
	
	
	KonBezug_Wertberechnung_LgAusUmrissSeite = eLaenge
	
	csFehlerzeile = lngCsFehlerzeileAlt
	
End Function

End Module
