' Collects the references that the default delivery mode adds to a mode's item list, and computes
' the value of single items in that list. Each KonBezug_DefaultAuswerten_* routine takes the mode
' mask iDefault from BSfmodusein(piIdxEin) when piIdxEin is positive, otherwise from
' BSfmodus(piIdx). The bar and glazing-bead routines also take the field selection iAuswahl. Each
' routine then walks one group of global BS* records and passes every match to KonBezug_Aufnehmen
' with a group code from 19 to 27, an index and up to six identifying values.
' KonBezug_ManuellPruefen removes items that KonBezug_EingabeAuswerten_Idx no longer finds,
' unlinking them through KON_Bezug_Aufheben. The KonBezug_Wertberechnung_Item_* functions turn one
' item into a number: a length divided by 1000, or for shutter curtains an area divided by
' 1000000.
Option Strict Off
Option Explicit On
Imports System.Math
Imports Telbetra.Construction.Types

Partial Module erf250
	Public Sub KonBezug_DefaultAuswerten_Spr(ByRef piIdx As Short, ByRef piIdxEin As Short)
		' Every routine here keeps the caller's csFehlerzeile, sets its own marker and puts the
		' old value back before each exit, including early exits.
		Dim iFehlerzeileAlt As Integer = csFehlerzeile
		csFehlerzeile = 6080116

		Dim iI As Short
		Dim iIdx As Short
		Dim iJ As Short = 0
		Dim iIdxFeld As Short
		Dim iKz As Short
		Dim iWerte() As Short = New Short(5) {}
		Dim iTyp As Short
		Dim iMaskTyp As Short
		Dim iFmodus As Short
		Dim iStart As Short

		' The single-window record BSfmodusein overrides the mode record whenever a positive index
		' is given.
		If piIdxEin > 0 Then
			iFmodus = BSfmodusein(piIdxEin).iDefault
			iStart = BSfmodusein(piIdxEin).iAuswahl
		Else
			iFmodus = BSfmodus(piIdx).iDefault
			iStart = BSfmodus(piIdx).iAuswahl
		End If

		For iI = 1 To BSz.sprosse
			' Bars flagged "F" or with bit 32 set in their kz code are skipped; VB's And evaluates
			' both sides here.
			If CStr(BSspr(iI).kz) <> "F" And (Asc_C(BSspr(iI).kz) And 32) = 0 Then
				' The field index is the character code of the first character of the bar's field
				' number text.
				iIdxFeld = Asc_C(Left(BSspr(iI).feldnr.ToString(), 1))
				' Bit 64 of the field's hz code puts the field in selection class 1, otherwise
				' class 2; bit 1 or 2 of iAuswahl must then be set to include it.
				If (Asc_C(BSfeldueb(iIdxFeld).hz) And 64) > 0 Then
					iKz = 1
				Else
					iKz = 2
				End If
				If (iStart And iKz) > 0 Then
					iTyp = ALLG_SprossenTyp(iI)
					If iTyp < 6 Then
						' Bar type n maps to mask bit 2^(n-1), so type 1 gives 1, type 3 gives 4
						' and type 5 gives 16; only types below 6 can match.
						iMaskTyp = 2 ^ (iTyp - 1)
						If (iFmodus And iMaskTyp) > 0 Then
							' The first five values are the character codes of the first five
							' characters of the field number text.
							For iIdx = 1 To 5
								iWerte(iIdx - 1) = Asc_C(Mid(BSspr(iI).feldnr.ToString(), iIdx, 1))
							Next
							iJ = 0
							' The sixth value counts how often this field number occurs among bars
							' 1 to iI, including bars flagged "F". For example, bars 2, 5 and 7
							' sharing a field give bar 7 the value 3.
							For iIdx = 1 To iI
								If BSspr(iIdx).feldnr = BSspr(iI).feldnr Then iJ = iJ + 1
							Next
							iWerte(5) = iJ
							KonBezug_Aufnehmen(piIdx, 19, iI, iWerte, 0)
						End If
					End If
				End If
			End If
		Next

		csFehlerzeile = iFehlerzeileAlt
	End Sub

	Public Sub KonBezug_DefaultAuswerten_Gll(ByRef piIdx As Short, ByRef piIdxEin As Short)
		'gibt Itemliste der Glasleisten mit Bezug zu Sprosse für die
		'LieferArtDefault zurück

		Dim iFehlerzeileAlt As Integer = csFehlerzeile
		csFehlerzeile = 6080118

		Dim iI As Short
		Dim iIdxGll As Short
		Dim iIdxSei2 As Short
		Dim iIdxFeld As Short
		Dim iIdxGlas As Short
		Dim iIdxSei1 As Short
		Dim iKzGL As Short
		Dim iKz As Short
		Dim iFmodus As Short
		Dim iStart As Short
		Dim iMaskGll(3) As Short
		Dim iMaskGllKz(3) As Short
		Dim iWerte(5) As Short

		If piIdxEin > 0 Then
			iFmodus = BSfmodusein(piIdxEin).iDefault
			iStart = BSfmodusein(piIdxEin).iAuswahl
		Else
			iFmodus = BSfmodus(piIdx).iDefault
			iStart = BSfmodus(piIdx).iAuswahl
		End If

		' iMaskGll holds one bit per bead kind 1 to 3 for the side codes. iMaskGllKz holds a
		' two-bit pair per kind (3, 12, 48) tested against sJz.
		iMaskGll(1) = 1
		iMaskGll(2) = 2
		iMaskGll(3) = 4
		iMaskGllKz(1) = 3
		iMaskGllKz(2) = 12
		iMaskGllKz(3) = 48

		For iI = 1 To BSz.iGllfeld
			' Composite bead fields and fields with bit 1 in sKz are left out.
			If Not BSgllfeld(iI).bVerbund AndAlso (Asc_C(BSgllfeld(iI).sKz) And 1) = 0 Then
				iIdxFeld = BSgllfeld(iI).iFeldNr
				iIdxGlas = BSgllfeld(iI).iGlasNr
				If (Asc_C(BSfeldueb(iIdxFeld).hz) And 64) > 0 Then
					iKz = 1
				Else
					iKz = 2
				End If
				If (iStart And iKz) > 0 Then
					For iIdxGll = 1 To gtSpezDat.iAnzGll
						iIdxSei1 = BSgllfeld(iI).iPtrSeite
						iIdxSei2 = iIdxSei1
						' If the field's first side carries the kind's bit in sKz, the walk starts
						' at its successor instead, and that successor becomes the ring end
						' marker.
						If (Asc_C(BSglasleiste(iIdxSei2).sKz) And iMaskGll(iIdxGll)) > 0 Then
							iIdxSei2 = NachfolgerGlasleiste(iIdxSei2, iMaskGll(iIdxGll))
							iIdxSei1 = iIdxSei2
						End If
						' Walks the circular chain of sides for this bead kind from iIdxSei1 until
						' it arrives back there, so each side of the ring is visited once.
						Do
							If BSglasleiste(iIdxSei2).iStdPtr(iIdxGll) > 0 Then
								' A side counts only if it has a standard pointer for this kind
								' and both bits of the kind's pair in sJz are clear.
								If (Asc_C(BSglasleiste(iIdxSei2).sJz) And iMaskGllKz(iIdxGll)) = 0 Then
									' The delivery type of the glass selects mask bit 64*2^type,
									' e.g. type 0 gives 64 and type 2 gives 256.
									iKzGL = 64 * (2 ^ BSglasupd(iIdxGlas).iLieferArtGll)
									If (iFmodus And iKzGL) > 0 Then
										iWerte(0) = Asc_C(BSfeldueb(iIdxFeld).ebene)
										iWerte(1) = Asc_C(BSfeldueb(iIdxFeld).rang)
										' Values three and four are 1-based positions in the
										' field's glass ring: of the glass itself and of the glass
										' listed for it in giGllGlas.
										iWerte(2) = KonBezug_DefaultAuswerten_Gll_LfNrGlas(iIdxFeld, iIdxGlas)
										iWerte(3) = KonBezug_DefaultAuswerten_Gll_LfNrGlas(iIdxFeld, giGllGlas(iIdxGlas))
										iWerte(4) = BSgllfelds(BSglasleiste(iIdxSei2).iSnr).iUrSeite
										iWerte(5) = iIdxGll
										' The last argument is 2^kind, so kinds 1, 2 and 3 pass 2,
										' 4 and 8.
										KonBezug_Aufnehmen(piIdx, 20, iIdxSei2, iWerte, CShort(2 ^ (iIdxGll)))
									End If
								End If
							End If
							iIdxSei2 = NachfolgerGlasleiste(iIdxSei2, iMaskGll(iIdxGll))
						Loop Until iIdxSei2 = iIdxSei1
					Next
				End If
			End If
		Next

		csFehlerzeile = iFehlerzeileAlt
	End Sub

	''' <summary>
	''' Returns the 1-based position of piGlasNr in the circular glass chain that starts at gptr(1)
	''' of the field. It returns 0 for an empty field, and the ring length when the glass is not in
	''' the ring. For example, in the ring 4→9→12 the search for 12 gives 3, and so does the search
	''' for 5.
	''' </summary>
	Public Function KonBezug_DefaultAuswerten_Gll_LfNrGlas(ByRef piFeldNr As Short, ByRef piGlasNr As Short) As Short
		'gibt das Glas im Feld, das <piGlasNr> als das gesuchte Default-Glas
		'nennt, als Itembezug zurück

		Dim iFehlerzeileAlt As Integer = csFehlerzeile
		csFehlerzeile = 6080120

		Dim iIdx As Short
		Dim iIdxSave As Short
		Dim iLfNr As Short

		iLfNr = 0
		iIdxSave = BSfeldueb(piFeldNr).gptr(1)
		iIdx = iIdxSave

		If iIdx > 0 Then
			Do
				iLfNr = iLfNr + 1
				' The count is raised before the test, so a match at the start gives 1.
				If iIdx = piGlasNr Then Exit Do
				iIdx = BSglas(iIdx).wptr
			Loop Until iIdx = iIdxSave
		End If
		KonBezug_DefaultAuswerten_Gll_LfNrGlas = iLfNr

		csFehlerzeile = iFehlerzeileAlt
	End Function

	Public Sub KonBezug_DefaultAuswerten_Fuehr(ByRef piIdx As Short, ByRef piIdxEin As Short)
		'gibt Itemliste der Führungsschienen mit Bezug zu Rollladendeklarationen für die
		'LieferArtDefault zurück

		Dim iFehlerzeileAlt As Integer = csFehlerzeile
		csFehlerzeile = 6080122

		Dim iILD As Short
		Dim iKz As Short
		Dim iKzLD As Short
		Dim iWerte(5) As Short
		Dim iFmodus As Short

		If piIdxEin > 0 Then
			iFmodus = BSfmodusein(piIdxEin).iDefault
		Else
			iFmodus = BSfmodus(piIdx).iDefault
		End If

		For iILD = 1 To BSrollz(1).iAnzSonst
			iKz = Asc_C(BSrollsonst(iILD).sKz)
			' Only entries whose lower three code bits equal 6 are taken; AufZu uses 1 or 2 and
			' AbFl uses 4 or 5 on the same records.
			If CStr(BSrollsonst(iILD).sKz) <> "F" And (iKz And 7) = 6 Then
				' Delivery type t selects mask bit 64*2^t; for example, type 1 needs bit 128 in
				' iFmodus.
				iKzLD = 64 * (2 ^ BSrollsonst(iILD).iLieferArt)
				If (iFmodus And iKzLD) > 0 Then
					iWerte(0) = iKz
					iWerte(1) = BSrollsonst(iILD).iId
					' The values recorded are the raw code and the declaration id, used later to
					' find the matching shutter region.
					KonBezug_Aufnehmen(piIdx, 21, iILD, iWerte, 0)
				End If
			End If
		Next

		csFehlerzeile = iFehlerzeileAlt
	End Sub

	Public Sub KonBezug_DefaultAuswerten_AufZu(ByRef piIdx As Short, ByRef piIdxEin As Short)
		'gibt Itemliste der AufZu-Angaben mit Bezug zu Rollladendeklarationen für die
		'LieferArtDefault zurück

		Dim iFehlerzeileAlt As Integer = csFehlerzeile
		csFehlerzeile = 6080124

		Dim iILD As Short
		Dim iKz As Short
		Dim iKzLD As Short
		Dim iWerte(5) As Short
		Dim iFmodus As Short

		If piIdxEin > 0 Then
			iFmodus = BSfmodusein(piIdxEin).iDefault
		Else
			iFmodus = BSfmodus(piIdx).iDefault
		End If

		For iILD = 1 To BSrollz(1).iAnzSonst
			iKz = Asc_C(BSrollsonst(iILD).sKz)
			' Lower code bits 1 or 2 mark the entries handled here; any other value is left to the
			' other routines.
			If CStr(BSrollsonst(iILD).sKz) <> "F" And ((iKz And 7) = 2 Or (iKz And 7) = 1) Then
				iKzLD = 64 * (2 ^ BSrollsonst(iILD).iLieferArt)
				If (iFmodus And iKzLD) > 0 Then
					iWerte(0) = iKz
					iWerte(1) = BSrollsonst(iILD).iId
					KonBezug_Aufnehmen(piIdx, 22, iILD, iWerte, 0)
				End If
			End If
		Next

		csFehlerzeile = iFehlerzeileAlt
	End Sub

	Public Sub KonBezug_DefaultAuswerten_AbFl(ByRef piIdx As Short, ByRef piIdxEin As Short)
		'gibt Itemliste der Ablauffleisten mit Bezug zu Rollladendeklarationen für die
		'LieferArtDefault zurück

		Dim iFehlerzeileAlt As Integer = csFehlerzeile
		csFehlerzeile = 6080126

		Dim iILD As Short
		Dim iKz As Short
		Dim iKzLD As Short
		Dim iWerte(5) As Short
		Dim iFmodus As Short

		If piIdxEin > 0 Then
			iFmodus = BSfmodusein(piIdxEin).iDefault
		Else
			iFmodus = BSfmodus(piIdx).iDefault
		End If

		For iILD = 1 To BSrollz(1).iAnzSonst
			iKz = Asc_C(BSrollsonst(iILD).sKz)
			' Lower code bits 4 and 5 select the two strip kinds summed separately by
			' KonBezug_Wertberechnung_Item_AbFl.
			If CStr(BSrollsonst(iILD).sKz) <> "F" And ((iKz And 7) = 4 Or (iKz And 7) = 5) Then
				iKzLD = 64 * (2 ^ BSrollsonst(iILD).iLieferArt)
				If (iFmodus And iKzLD) > 0 Then
					iWerte(0) = iKz
					iWerte(1) = BSrollsonst(iILD).iId
					KonBezug_Aufnehmen(piIdx, 23, iILD, iWerte, 0)
				End If
			End If
		Next

		csFehlerzeile = iFehlerzeileAlt
	End Sub

	Public Sub KonBezug_DefaultAuswerten_Kasten(ByRef piIdx As Short, ByRef piIdxEin As Short)
		'gibt Itemliste der Rollladenkasten mit Bezug zu Rollladendeklarationen für die
		'LieferArtDefault und Kastenlage vom-bis zurück

		Dim iFehlerzeileAlt As Integer = csFehlerzeile
		csFehlerzeile = 6080128

		Dim iRber As Short
		Dim iKz As Short
		Dim iFmodus As Short
		Dim iWerte(5) As Short
		Dim iAnzRber As Short
		Dim iRberSort(1) As Short ' mit iweTab der sortierten Bereiche zu erstellen
		Dim iAnzKastenber As Short
		Dim KastenBer(1) As Kastenbereich

		Utility.Initialize(KastenBer)

		' Without a box pointer there are no box ranges, so nothing is recorded.
		If BSrollallg(1).iPtrKasten = 0 Then
			csFehlerzeile = iFehlerzeileAlt
			Exit Sub
		End If

		' The sort fills iRberSort and iAnzRber, which the box range step needs as input.
		MBRO_SortierungRolladenbereiche(iAnzRber, iRberSort)

		MBRO_bestimmeKastenbereiche(iAnzRber, iRberSort, iAnzKastenber, KastenBer, BS1prs, False)

		If piIdxEin > 0 Then
			iFmodus = BSfmodusein(piIdxEin).iDefault
		Else
			iFmodus = BSfmodus(piIdx).iDefault
		End If

		For iRber = 1 To iAnzKastenber
			' The mask depends only on the shared box delivery type, so either every box range is
			' recorded or none is.
			iKz = 64 * (2 ^ BSrollallg(1).iLieferArtKasten)
			If (iFmodus And iKz) > 0 Then
				' Each box range is stored as its first and last shutter region; the range number
				' itself is what KonBezug_Wertberechnung_Item_Kasten later takes as its index.
				iWerte(0) = KastenBer(iRber).iRollberVon
				iWerte(1) = KastenBer(iRber).iRollberBis
				KonBezug_Aufnehmen(piIdx, 24, iRber, iWerte, 0)
			End If
		Next

		csFehlerzeile = iFehlerzeileAlt
	End Sub

	Public Sub KonBezug_DefaultAuswerten_Panzer(ByRef piIdx As Short, ByRef piIdxEin As Short)
		'gibt Itemliste der Rollladenpanzer mit Bezug zu Rollladendeklarationen für die
		'LieferArtDefault zurück

		Dim iFehlerzeileAlt As Integer = csFehlerzeile
		csFehlerzeile = 6080130

		Dim iRber As Short
		Dim iKzLD As Short
		Dim iFmodus As Short
		Dim iWerte(5) As Short
		Dim iAnzRber As Short
		Dim iRberSort(1) As Short 'mit iweTab der sortierten Bereiche zu erstellen

		MBRO_SortierungRolladenbereiche(iAnzRber, iRberSort)

		If piIdxEin > 0 Then
			iFmodus = BSfmodusein(piIdxEin).iDefault
		Else
			iFmodus = BSfmodus(piIdx).iDefault
		End If

		' Regions are visited in sorted order, but the index recorded is the original region index
		' from iRberSort.
		For iRber = 1 To iAnzRber
			' Regions without a curtain pointer are skipped.
			If BSrollber(iRberSort(iRber)).iPtrPanzer > 0 Then
				iKzLD = 64 * (2 ^ BSrollber(iRberSort(iRber)).iLieferArtPanzer)
				If (iFmodus And iKzLD) > 0 Then
					iWerte(0) = BSrollber(iRberSort(iRber)).iIdL
					iWerte(1) = BSrollber(iRberSort(iRber)).iIdR
					KonBezug_Aufnehmen(piIdx, 25, iRberSort(iRber), iWerte, 0)
				End If
			End If
		Next

		csFehlerzeile = iFehlerzeileAlt
	End Sub

	Public Sub KonBezug_DefaultAuswerten_Jalousie(ByRef piIdx As Short, ByRef piIdxEin As Short)
		'gibt Itemliste der Jalousien mit Bezug zu Jalousiendeklarationen für die
		'LieferArtDefault zurück

		Dim iFehlerzeileAlt As Integer = csFehlerzeile
		csFehlerzeile = 6080132

		Dim iI As Short
		Dim iJ As Short
		Dim iKz As Short
		Dim iFmodus As Short
		Dim iWerte(5) As Short

		If piIdxEin > 0 Then
			iFmodus = BSfmodusein(piIdxEin).iDefault
		Else
			iFmodus = BSfmodus(piIdx).iDefault
		End If

		For iI = 1 To BSallgJ(0).iBer
			If CStr(BSbereichJ(iI).sKz) <> "F" Then
				iKz = 64 * (2 ^ BSbereichJ(iI).iLieferArt)
				If (iFmodus And iKz) > 0 Then
					' The four declaration ids go to values 0 to 3 and the dimension basis to
					' value 4; value 5 stays 0.
					For iJ = 0 To 3
						iWerte(iJ) = BSbereichJ(iI).iIdNr(iJ)
					Next
					iWerte(4) = BSbereichJ(iI).iVermBasis
					KonBezug_Aufnehmen(piIdx, 26, iI, iWerte, 0)
				End If
			End If
		Next

		csFehlerzeile = iFehlerzeileAlt
	End Sub

	Public Sub KonBezug_DefaultAuswerten_Fliegengitter(ByRef piIdx As Short, ByRef piIdxEin As Short)
		'gibt Itemliste der Fliegengitter mit Bezug zu Fliegengitterdeklarationen für die
		'LieferArtDefault zurück

		Dim iFehlerzeileAlt As Integer = csFehlerzeile
		csFehlerzeile = 6080134

		Dim iI As Short
		Dim iJ As Short
		Dim iKz As Short
		Dim iFmodus As Short
		Dim iWerte(5) As Short

		If piIdxEin > 0 Then
			iFmodus = BSfmodusein(piIdxEin).iDefault
		Else
			iFmodus = BSfmodus(piIdx).iDefault
		End If

		' Same scheme as the blinds, over the fly screen regions, with group code 27.
		For iI = 1 To BSallgF(0).iBer
			If CStr(BSbereichF(iI).sKz) <> "F" Then
				iKz = 64 * (2 ^ BSbereichF(iI).iLieferArt)
				If (iFmodus And iKz) > 0 Then
					For iJ = 0 To 3
						iWerte(iJ) = BSbereichF(iI).iIdNr(iJ)
					Next
					iWerte(4) = BSbereichF(iI).iVermBasis
					KonBezug_Aufnehmen(piIdx, 27, iI, iWerte, 0)
				End If
			End If
		Next

		csFehlerzeile = iFehlerzeileAlt
	End Sub

	Public Sub KonBezug_ManuellPruefen(ByRef piIdx As Short)
		'wenn Default-Fmodi geladen und Itemliste übernommen wurden
		'und => Itemliste geändert werden konnte
		'muß Gültigkeit überprüft werden und ggf. _aufgehoben werden !

		Dim iFehlerzeileAlt As Integer = csFehlerzeile
		csFehlerzeile = 6080136

		Dim iItemIdx As Short
		Dim iGefunden As Short

		' Walks the mode's item chain from iStartI along iWptr until a zero pointer.
		If BSfmodus(piIdx).iStartI > 0 Then
			iItemIdx = BSfmodus(piIdx).iStartI
			Do
				iGefunden = KonBezug_EingabeAuswerten_Idx(piIdx, BSfitem(iItemIdx).iWas, BSfitem(iItemIdx).iId)
				If iGefunden = 0 Then
					KON_Bezug_Aufheben(piIdx, iItemIdx)
				End If
				' The next pointer is read after a possible unlink; KON_Bezug_Aufheben leaves the
				' removed item's own iWptr unchanged, so the walk continues.
				iItemIdx = BSfitem(iItemIdx).iWptr
			Loop Until iItemIdx = 0
		End If

		csFehlerzeile = iFehlerzeileAlt
	End Sub

	Public Sub KON_Bezug_Aufheben(ByRef piIdxFM As Short, ByRef piIdx As Short)
		'hebt Bezug piIdx (Itemindex) auf

		Dim iFehlerzeileAlt As Integer = csFehlerzeile
		csFehlerzeile = 6080138

		Dim inptr As Short
		Dim ivptr As Short

		' Items form a doubly linked chain, with iZptr for the predecessor and iWptr for the
		' successor; the mode holds head and tail in iStartI and iEndeI.
		ivptr = BSfitem(piIdx).iZptr
		inptr = BSfitem(piIdx).iWptr
		BSfitem(piIdx).sKz = "F"

		' An inner item is bridged by joining its neighbours.
		If ivptr > 0 And inptr > 0 Then
			BSfitem(ivptr).iWptr = inptr
			BSfitem(inptr).iZptr = ivptr
		ElseIf ivptr > 0 Then
			BSfitem(ivptr).iWptr = 0
			BSfmodus(piIdxFM).iEndeI = ivptr
		ElseIf inptr > 0 Then
			BSfitem(inptr).iZptr = 0
			BSfmodus(piIdxFM).iStartI = inptr
		Else
			BSfmodus(piIdxFM).iStartI = 0
			BSfmodus(piIdxFM).iEndeI = 0
		End If

		csFehlerzeile = iFehlerzeileAlt
	End Sub

	Public Function KonBezug_Wertberechnung_Item_Gll(ByRef piIdx As Short, ByRef piIdxGll As Short) As Single
		'berechnet Wert eines Items für die Liste

		Dim iFehlerzeileAlt As Integer = csFehlerzeile
		csFehlerzeile = 6080140

		Dim eBrSeiten(2) As Single

		eBrSeiten(1) = ALLG_koord_Seitenlaenge(CStr(BSglasleiste(piIdx).sTyp), BSglasleiste(piIdx).tAussen(piIdxGll), BSglasleiste(piIdx).iPtr(piIdxGll))
		eBrSeiten(2) = ALLG_koord_Seitenlaenge(CStr(BSglasleiste(piIdx).sTyp), BSglasleiste(piIdx).tInnen(piIdxGll), BSglasleiste(piIdx).iPtr(piIdxGll))
		' Averages the outer and inner side lengths of the bead kind; for example, 1200 and 1160
		' give 1180/1000 = 1.18.
		KonBezug_Wertberechnung_Item_Gll = ((eBrSeiten(1) + eBrSeiten(2)) / 2) / 1000

		csFehlerzeile = iFehlerzeileAlt
	End Function

	Public Function KonBezug_Wertberechnung_Item_Spr(ByRef piIdx As Short) As Single
		'berechnet Wert eines Items für die Liste

		Dim iFehlerzeileAlt As Integer = csFehlerzeile
		csFehlerzeile = 6080142

		Dim iI As Short
		Dim iAnz As Short
		Dim eBrSeiten(2) As Single
		Dim iSprTyp As Short
		Dim iIdxBenutzer As Short
		Dim IdxVar As Short
		Dim iSprVar As Short
		Dim bAlumat As Boolean

		' One run per bar unless the type rules below add more.
		iAnz = 1
		bAlumat = CSaftmerk.material.IsWoodOrWoodAluminum
		For iI = 1 To 2
			eBrSeiten(iI) = ALLG_koord_Seitenlaenge(CStr(BSspr(piIdx).typ(1)), BSspr(piIdx).seiteLiRe(iI), BSspr(piIdx).ptrbogen(iI))
		Next

		iSprTyp = ALLG_SprossenTyp(piIdx)
		Select Case iSprTyp
			Case 2, 4, 5 'Bogen- Sprosse, Einpassbogen oder Einpassteilungsbogen
				' Arch bar types 2, 4 and 5 count twice when the bar has both an inner pointer and
				' an inner count.
				If BSspr(piIdx).iPtrI > 0 And BSspr(piIdx).iAnzI > 0 Then iAnz = 2
				If iSprTyp = 2 Then 'Sonderfall Bogensprosse
					'Auswertung Sowieso-Element zur Entscheidend, ob er z.B. RZ dazubetrachtet
					If (Asc_C(BSspr(piIdx).kztyp) And 128) = 128 Then
						IdxVar = 2
					Else
						IdxVar = 1
					End If
					iIdxBenutzer = SPR_IndexBenutzerAusBSspr(piIdx)
					iSprVar = BSsprbenutzer(iIdxBenutzer).daten.variante(IdxVar)
					If bAlumat Then
						' The extra run depends on a web width in the SSHsprvar table or on a
						' third standard pointer in the SSKsprvar table, chosen by the material.
						If SSHsprvar(iSprVar).stegbreite > 0 Then iAnz = iAnz + 1
					Else
						If SSKsprvar(iSprVar).iStdPtr(3) > 0 Then iAnz = iAnz + 1
					End If
				End If
			Case Else
				iAnz = 1
		End Select
		' The average of both side lengths is multiplied by the run count; for example, sides 800
		' and 820 with three runs give (1620*3/2)/1000 = 2.43.
		KonBezug_Wertberechnung_Item_Spr = ((eBrSeiten(1) + eBrSeiten(2)) * iAnz / 2) / 1000

		csFehlerzeile = iFehlerzeileAlt
	End Function

	Public Function KonBezug_Wertberechnung_Item_FuehrAufZu(ByRef piIdx As Short, Optional ByRef pbAnzahl As Boolean = False) As Single
		'berechnet Wert eines Items für die Liste

		Dim iRollber As Short
		Dim iStatus As Short
		Dim iAnzRber As Short
		Dim bLR_rx As Boolean
		Dim eStückLR As Single

		Dim iFehlerzeileAlt As Integer = csFehlerzeile
		csFehlerzeile = 6080144

		Dim iAnz As Short
		Dim iKz As Short
		Dim iBrLage As Short
		Dim iIdLR As Short
		Dim bAlumat As Boolean
		Dim bRollAufZu As Boolean
		Dim iRberSort(1) As Short 'mit iweTab der sortierten Bereiche zu erstellen

		' All roller shutter values are 0 while bit 1 of gtDaten67.iVorhAnbaute is clear.
		If (gtDaten67.iVorhAnbaute And 1) = 0 Then
			KonBezug_Wertberechnung_Item_FuehrAufZu = 0
			csFehlerzeile = iFehlerzeileAlt
			Exit Function
		End If

		MBRO_SortierungRolladenbereiche(iAnzRber, iRberSort)

		iKz = Asc_C(BSrollsonst(piIdx).sKz) And 7
		' Keeps bits 32 and 128 of the code, so the position is 0, 32, 128 or 160 and is compared
		' with iLageFuehrung below.
		iBrLage = Asc_C(BSrollsonst(piIdx).sKz) And 160
		iIdLR = BSrollsonst(piIdx).iId
		Select Case iKz
			Case 1, 2
				bRollAufZu = False
				For iAnz = 1 To BSrollz(1).iAnzSonst
					If CStr(BSrollsonst(iAnz).sKz) <> "F" Then
						' If any active entry with the same id has all of bits 166 (128, 32, 4, 2)
						' set, the left id is used regardless of position.
						If BSrollsonst(iAnz).iId = iIdLR And (Asc_C(BSrollsonst(iAnz).sKz) And 166) = 166 Then
							bRollAufZu = True
							Exit For
						End If
					End If
				Next
				If bRollAufZu Then
					bLR_rx = True
				Else
					' Position 32 searches the regions by their right id, any other position by
					' their left id; codes other than 1, 2 and 6 keep bLR_rx False.
					If iBrLage = 32 Then
						bLR_rx = False
					Else
						bLR_rx = True
					End If
				End If
			Case 6
				If iBrLage = 32 Then
					bLR_rx = False
				Else
					bLR_rx = True
				End If
		End Select

		iRollber = 0
		' iRollber becomes the position in sorted order of the first region with the matching id.
		For iAnz = 1 To iAnzRber
			If bLR_rx Then
				If BSrollber(iRberSort(iAnz)).iIdL = iIdLR Then
					iRollber = iAnz
					Exit For
				End If
			Else
				If BSrollber(iRberSort(iAnz)).iIdR = iIdLR Then
					iRollber = iAnz
					Exit For
				End If
			End If
		Next

		' When no region matches, the value is 0; with pbAnzahl the function only reports 1 for a
		' found region.
		If iRollber = 0 Then
			KonBezug_Wertberechnung_Item_FuehrAufZu = 0
			csFehlerzeile = iFehlerzeileAlt
			Exit Function
		ElseIf pbAnzahl Then
			KonBezug_Wertberechnung_Item_FuehrAufZu = 1
			csFehlerzeile = iFehlerzeileAlt
			Exit Function
		End If

		bAlumat = CSaftmerk.material.IsWoodOrWoodAluminum
		Dim iAnzLB As Short = 0
		Dim tLB(1) As DatenFuehrungsleiste
		Utility.Initialize(tLB)
		Dim iAnzFLR As Short = 0
		Dim tFLR(1) As TleisteLR
		Utility.Initialize(tFLR)
		Dim iAnzALR As Short = 0
		Dim tALR(1) As TleisteLR
		Utility.Initialize(tALR)
		Dim iAnzSonstLR As Short = 0
		Dim tSonstLR(1) As TleisteLR
		Utility.Initialize(tSonstLR)
		Dim iAnzALS As Short = 0
		Dim tALS(1) As TleisteO
		Utility.Initialize(tALS)
		Dim iAnzAES As Short = 0
		Dim tAES(1) As TleisteO
		Utility.Initialize(tAES)
		' Computes the strips of the one matching region; the arrays start with one slot and are
		' filled by that call.
		AWRO_Rolladenbereich(bAlumat, iRollber, iRberSort(iRollber), iAnzLB, tLB, iAnzFLR, tFLR, iAnzALR, tALR, iAnzSonstLR, tSonstLR, iAnzALS, tALS, iAnzAES, tAES, iStatus, BS1z, BS1zwbld, BS1aufdf, BS1aufd, BS1bld, BS1prs, 0, 0)
		Select Case iKz
			Case 1
				For iAnz = 1 To iAnzFLR
					' Codes 1 and 2 need both id and position to match; code 6 matches on id only.
					' Without a match, the length stays 0.
					If tFLR(iAnz).iIdLR = iIdLR And tFLR(iAnz).iLageFuehrung = iBrLage Then
						eStückLR = tFLR(iAnz).eLaenge
						Exit For
					End If
				Next
			Case 2
				For iAnz = 1 To iAnzALR
					If tALR(iAnz).iIdLR = iIdLR And tALR(iAnz).iLageFuehrung = iBrLage Then
						eStückLR = tALR(iAnz).eLaenge
						Exit For
					End If
				Next
			Case 6
				For iAnz = 1 To iAnzLB 'Anzahl Leistenbereiche
					If tLB(iAnz).iIdLR = iIdLR Then
						eStückLR = tLB(iAnz).eLaenge
						Exit For
					End If
				Next iAnz
		End Select
		' The strip length divided by 1000 is the item value.
		KonBezug_Wertberechnung_Item_FuehrAufZu = eStückLR / 1000

		csFehlerzeile = iFehlerzeileAlt
	End Function

	Public Function KonBezug_Wertberechnung_Item_AbFl(ByRef piIdx As Short) As Single
		'berechnet Wert eines Items für die Liste

		Dim iFehlerzeileAlt As Integer = csFehlerzeile
		csFehlerzeile = 6080146

		Dim iAnz As Short
		Dim iI As Short
		Dim iStatus As Short
		Dim iKz As Short
		Dim iAnzRber As Short
		Dim bAlumat As Boolean
		Dim eLaenge As Single
		Dim iRberSort(1) As Short 'mit iweTab der sortierten Bereiche zu erstellen

		If (gtDaten67.iVorhAnbaute And 1) = 0 Then
			KonBezug_Wertberechnung_Item_AbFl = 0
			csFehlerzeile = iFehlerzeileAlt
			Exit Function
		End If

		MBRO_SortierungRolladenbereiche(iAnzRber, iRberSort)

		iKz = Asc_C(BSrollsonst(piIdx).sKz) And 7
		bAlumat = CSaftmerk.material.IsWoodOrWoodAluminum
		eLaenge = 0
		' Sums the strips of every sorted region, with fresh arrays for each region; the item's
		' own index only supplies the strip kind.
		For iAnz = 1 To iAnzRber
			Dim iAnzLB As Short = 0
			Dim tLB(1) As DatenFuehrungsleiste
			Utility.Initialize(tLB)
			Dim iAnzFLR As Short = 0
			Dim tFLR(1) As TleisteLR
			Utility.Initialize(tFLR)
			Dim iAnzALR As Short = 0
			Dim tALR(1) As TleisteLR
			Utility.Initialize(tALR)
			Dim iAnzSonstLR As Short = 0
			Dim tSonstLR(1) As TleisteLR
			Utility.Initialize(tSonstLR)
			Dim iAnzALS As Short = 0
			Dim tALS(1) As TleisteO
			Utility.Initialize(tALS)
			Dim iAnzAES As Short = 0
			Dim tAES(1) As TleisteO
			Utility.Initialize(tAES)
			AWRO_Rolladenbereich(bAlumat, iAnz, iRberSort(iAnz), iAnzLB, tLB, iAnzFLR, tFLR, iAnzALR, tALR, iAnzSonstLR, tSonstLR, iAnzALS, tALS, iAnzAES, tAES, iStatus, BS1z, BS1zwbld, BS1aufdf, BS1aufd, BS1bld, BS1prs, 0, 0)
			' Kind 4 adds the tALS strips, kind 5 the tAES strips.
			Select Case iKz
				Case 4
					For iI = 1 To iAnzALS
						eLaenge = eLaenge + tALS(iI).eLaenge
					Next iI
				Case 5
					For iI = 1 To iAnzAES
						eLaenge = eLaenge + tAES(iI).eLaenge
					Next iI
			End Select
		Next iAnz
		KonBezug_Wertberechnung_Item_AbFl = eLaenge / 1000

		csFehlerzeile = iFehlerzeileAlt
	End Function

	Public Function KonBezug_Wertberechnung_Item_Kasten(ByRef piIdx As Short) As Single
		'berechnet Wert eines Items für die Liste

		Dim iFehlerzeileAlt As Integer = csFehlerzeile
		csFehlerzeile = 6080148

		Dim iAnzRber As Short
		Dim iAnzKastenber As Short
		Dim typFuehrung As New echtkoord
		Dim iRberSort(1) As Short 'mit iweTab der sortierten Bereiche zu erstellen
		Dim KastenBer(1) As Kastenbereich

		Utility.Initialize(KastenBer)

		If (gtDaten67.iVorhAnbaute And 1) = 0 Then
			KonBezug_Wertberechnung_Item_Kasten = 0
			csFehlerzeile = iFehlerzeileAlt
			Exit Function
		End If

		MBRO_SortierungRolladenbereiche(iAnzRber, iRberSort)

		MBRO_bestimmeKastenbereiche(iAnzRber, iRberSort, iAnzKastenber, KastenBer, BS1prs, False)

		With KastenBer(piIdx)
			' The box system decides the length basis: 1 uses the window coordinates of the range,
			' 2 the guide coordinates.
			Select Case SRSsyskasten(BSrollallg(1).iPtrKastenSystem).iLaengebezug
				Case 1 'Fensterbezug
					typFuehrung.ax = .eFensterX(1)
					typFuehrung.ex = .eFensterX(2)
				Case 2 'Führungsmaß
					typFuehrung.ax = .eFuehrX(1)
					typFuehrung.ex = .eFuehrX(2)
			End Select
			' Code bits 1 and 2 extend the start and end by the shared corrections. For example,
			' 100 to 1300 with corrections 20 and 30 gives 80 to 1330, so 1.25.
			If (Asc_C(KastenBer(piIdx).sKz) And 1) = 1 Then
				typFuehrung.ax = typFuehrung.ax - BSrollallg(1).eKastenKorr(1)
			End If
			If (Asc_C(KastenBer(piIdx).sKz) And 2) = 2 Then
				typFuehrung.ex = typFuehrung.ex + BSrollallg(1).eKastenKorr(2)
			End If
		End With
		KonBezug_Wertberechnung_Item_Kasten = ((typFuehrung.ex - typFuehrung.ax) / 1000)

		csFehlerzeile = iFehlerzeileAlt
	End Function

	Public Function KonBezug_Wertberechnung_Item_Panzer(ByRef piIdx As Short) As Single
		'berechnet Wert eines Items für die Liste

		Dim iFehlerzeileAlt As Integer = csFehlerzeile
		csFehlerzeile = 6080150

		Dim eBrSeite As Single
		Dim ehöhe As Single

		If (gtDaten67.iVorhAnbaute And 1) = 0 Then
			KonBezug_Wertberechnung_Item_Panzer = 0
			csFehlerzeile = iFehlerzeileAlt
			Exit Function
		End If

		'Berechnung: Breite´*Höhe'/1000000
		eBrSeite = BSrollber(piIdx).ePanzerBreite
		' The curtain height includes the shared height difference; for example, 1000 × (1400 +
		' 100) / 1000000 = 1.5.
		ehöhe = BSrollber(piIdx).ePanzerHoehe + BSrollallg(1).eDiffPanzerHoehe
		KonBezug_Wertberechnung_Item_Panzer = (eBrSeite * ehöhe) / 1000000

		csFehlerzeile = iFehlerzeileAlt
	End Function
End Module
