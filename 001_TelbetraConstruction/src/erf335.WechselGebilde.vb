' Builds the BSwg table for the current construction. It appends one entry for every BSteiltbl row
' (Blatt corners) and then one for every BSteiltpf row (Pfosten corners), and keeps the count in
' BSstpz(1).iAnzWg. For each entry it resolves the dividing element and the two parts on either
' side of the division, then computes the two end coordinates eXt/eYt of the dividing edge. For
' Pfosten corners it also looks for a counterpart element in eckentab and computes eXg/eYg for it
' in the same way. Elements are referred to by offset codes: above 3000 an index into BSpfaustlg,
' above 2000 into BSblaustlg, above 1000 into BS1prs, otherwise into BS1bld. When the profile
' formula found for the joint key is of type 5 or 11, a third point is taken as the crossing of
' two diagonal lines through the two edge points.
Imports Telbetra.Construction.Types


Partial Public Module erf335


	''' <summary>
	''' Takes no arguments and reads and writes only shared arrays. BSteiltbl, BSteiltpf, BS1prs,
	''' BS1bld, BSblaustlg, BSpfaustlg, eckentab and the profile tables must already be filled,
	''' because every index used here is read from them.
	''' </summary>
	Public Sub STPK_WechselGebilde()

		' The caller's csFehlerzeile is saved here and restored at the very end. While this
		' routine runs, the shared value holds 6114012; afterwards it holds the caller's value
		' again.
		Dim iCsSave As Integer
		iCsSave = csFehlerzeile
		csFehlerzeile = 6114012

		' Element codes are kept in Short, so an offset code such as 3000 plus an index must stay
		' within 32767.
		Dim i, j, k, n, l, m, v, iv, iBld As Short
		Dim iAnzEck As Short
		Dim iuE1, iuE2, iuS1, iuS2, iStdPtrG, iStdPtrT, iFormelKbez, iBSpt1, iBSpt2, iLeib As Short
		Dim bKlinksb, bGegenstand As Boolean
		' Midpoint of a divider or counterpart, used to test on which side of the post line that
		' element lies.
		Dim Tx, Ty As Single

		' Position 0 of these arrays is never used; positions 1 and 2 stand for the two sides. iX
		' is filled by STPK_Wechselgebilde_Vergleichswerte, and only iX(1) is read.
		Dim iLage_b(2), iGlage_b(2), iTeil(2), iVorzeichen(2), iX(1) As Short
		Dim sTricht, sTrichtT, sTrichtE As String
		sTrichtT = String.Empty
		sTrichtE = String.Empty
		sTricht = String.Empty

		' The count is reset and BSwg is cut back to indices 0 and 1, so each run rebuilds the
		' table from the start. Entries are filled from index 1 upward because the count is raised
		' before each use.
		BSstpz(1).iAnzWg = 0
		ReDim BSwg(1)
		Utility.Initialize(BSwg)

		' iVorzeichen turns a side number into a sign: side 1 gives +1 and side 2 gives -1.
		' Example: aussen.ay 500 and breite 60 give 560 for side 1 and 440 for side 2.
		iVorzeichen(1) = 1
		iVorzeichen(2) = -1
		iAnzEck = BSstpz(1).iAnzTbl
		' Blatt loop. iTeilSeite(1) carries an offset of 1000, so subtracting 1000 gives the
		' BS1prs index of the dividing segment. iBSpt2 keeps that index, because iBSpt1 is
		' overwritten further down.
		For i = 1 To iAnzEck 'alle Ecken mit Blätter-Wechselgebilde bearbeiten
			bKlinksb = False
			iBSpt1 = BSteiltbl(i).iTeilSeite(1) - 1000
			iBSpt2 = iBSpt1
			' Only the results "1" and "3" of Richtung are tested later. "1" selects the längs
			' layout, and any other value selects the quer layout.
			sTrichtE = Richtung(BS1prs(iBSpt1).koord.ax, BS1prs(iBSpt1).koord.ay, BS1prs(iBSpt1).koord.ex, BS1prs(iBSpt1).koord.ey, 0.0)
			' bEcht is set when the original element's typ and kurs joined together form a
			' substring of "l1l3l5l7", and the divider runs in direction 1 or 3.
			If InStr("l1l3l5l7", CStr(BS1bld(BSteiltbl(i).iUrSeite).typ) & CStr(BS1bld(BSteiltbl(i).iUrSeite).kurs)) > 0 AndAlso _
			InStr("13", sTrichtE) > 0 Then bKlinksb = True
			' The count is raised first and the array then grows to match, so the new entry is
			' always at index iAnzWg. ReDim Preserve keeps all earlier entries.
			BSstpz(1).iAnzWg += 1
			ReDim Preserve BSwg(BSstpz(1).iAnzWg)
			Utility.Initialize(BSwg)
			BSwg(BSstpz(1).iAnzWg).iEckNr = BSteiltbl(i).iEckNr
			BSwg(BSstpz(1).iAnzWg).iUrGeteilt = BSteiltbl(i).iUrSeite
			BSwg(BSstpz(1).iAnzWg).tSchnitt = BSteiltbl(i).tSchnitt.Clone()
			BSwg(BSstpz(1).iAnzWg).bEcht = bKlinksb

			' ------------- WechselGebilde Ausgangselement ---------------------------------
			If (Asc_C(BS1prs(iBSpt1).jz) And 2) > 0 Then 'virtueller Teilt
				' Bit 2 of the segment's jz marks a virtual divider. It is replaced by the
				' BSpfaustlg index that STPK_Wechselgebilde_Wechselteil picks for this side,
				' stored with offset 3000, and the profile pointer is then read from that entry
				' instead of from BS1prs.
				BSwg(BSstpz(1).iAnzWg).iTeilt = 3000 + STPK_Wechselgebilde_Wechselteil(CShort(1000 + iBSpt1), BSteiltbl(i).iLage(1))
				iStdPtrT = BSpfaustlg(BSwg(BSstpz(1).iAnzWg).iTeilt - 3000).stdptr
			Else 'echter Teilt
				' A real divider keeps the 1000-offset code from BSteiltbl. Later code tells the
				' two cases apart by testing whether iTeilt exceeds 3000.
				BSwg(BSstpz(1).iAnzWg).iTeilt = BSteiltbl(i).iTeilSeite(1)
				iStdPtrT = BS1prs(iBSpt1).stdptr
			End If
			BSwg(BSstpz(1).iAnzWg).iLage = BSteiltbl(i).iLage(1)

			'check Klinksb
			sTricht = "WS"
			' The joint key is "WS", extended by "V" when sTeiltVerst is "X".
			If BSteiltbl(i).sTeiltVerst = "X" Then sTricht = sTricht & "V"
			' The divider's formula pointer and key are passed in, and the iFormelKbez read
			' afterwards selects an SSKhpf entry. Formula types 5 and 11 mark this entry for the
			' intersection step at the end of the iteration; an index of 0 leaves bKlinkschnitt
			' unchanged.
			STDK_HauptprofilFormel(SSKhp(SSKhpv(iStdPtrT).iPtrHP).iPtrFormel, sTricht, True, SSKhp(SSKhpv(iStdPtrT).iPtrHP).sKbez, iFormelKbez, 0, 0, 0, 0, 0, 0, "")
			If iFormelKbez > 0 Then _
			If SSKhpf(iFormelKbez).yFormel = 5 Or SSKhpf(iFormelKbez).yFormel = 11 Then BSwg(BSstpz(1).iAnzWg).bKlinkschnitt = True


			' Each side's part is followed through chained divisions. While the part's jz has bit
			' 1, the BSteiltbl row whose iGetSeite is 1000 plus that part gives its part on the
			' opposite side 3 - j, and the test repeats on that part. The Do loop ends only when
			' it reaches a part without bit 1.
			For j = 1 To 2 'Teile der getrennten Eckseite bestimmen
				iTeil(j) = BSteiltbl(i).iTeil(j)
				Do While (Asc_C(BSblaustlg(iTeil(j)).jz) And 1) > 0 ' bei Gegenstand teil <> gegenstand
					For k = 1 To BSstpz(1).iAnzTbl
						If BSteiltbl(k).iGetSeite = 1000 + iTeil(j) Then
							iTeil(j) = BSteiltbl(k).iTeil(3 - j)
							Exit For
						End If
					Next k
				Loop
			Next j
			' The default side pairing is (2,1). For an original element with kurs 1 or 7, the
			' parts and the side values are swapped together, so that iWteile(n) and iWlage(n)
			' still belong to each other.
			BSwg(BSstpz(1).iAnzWg).iWlage(1) = 2
			BSwg(BSstpz(1).iAnzWg).iWlage(2) = 1
			Select Case BS1bld(BSteiltbl(i).iUrSeite).kurs
				Case "1", "7"
					Swap(iTeil(1), iTeil(2))
					Swap(BSwg(BSstpz(1).iAnzWg).iWlage(1), BSwg(BSstpz(1).iAnzWg).iWlage(2))
			End Select
			BSwg(BSstpz(1).iAnzWg).iWteile(1) = iTeil(1)
			BSwg(BSstpz(1).iAnzWg).iWteile(2) = iTeil(2)

			If sTrichtE = "1" Then 'extstehen längs

				' Virtual divider: x values come from the BSpfaustlg element. Bits 8 and 16 of the
				' original segment's kz choose the edge side. For either bit,
				' STPK_Wechselgebilde_Vergleichswerte fills l and iX, and
				' STPK_Wechselgebilde_TeilZutreffend then uses them to decide whether this element
				' is the starting part or the opposite one.
				If BSwg(BSstpz(1).iAnzWg).iTeilt > 3000 Then 'wg liegt an vteilt längs extst.
					iBSpt1 = BSwg(BSstpz(1).iAnzWg).iTeilt - 3000
					If (Asc_C(BS1prs(iBSpt2).kz) And 24) > 0 Then Call STPK_Wechselgebilde_Vergleichswerte(iBSpt2, l, iX)
					If (Asc_C(BS1prs(iBSpt2).kz) And 8) > 0 Then 'extrand liegt links
						If STPK_Wechselgebilde_TeilZutreffend(iBSpt1, l, iX) Then 'Teil ist Ausgangsteil
							BSwg(BSstpz(1).iAnzWg).eXt(1) = BSpfaustlg(iBSpt1).koord.ax
							BSwg(BSstpz(1).iAnzWg).eXt(2) = BSpfaustlg(iBSpt1).koord.ax + BSpfaustlg(iBSpt1).breite
						Else 'Teil ist Gegenpfosten
							' Opposite case: the far edge comes from the comparison element iX(1),
							' and the near edge is found by subtracting this element's own width.
							' Example: iX(1) at ax 1000 with breite 80 and an own breite of 60
							' gives eXt = (1020, 1080).
							BSwg(BSstpz(1).iAnzWg).eXt(2) = BSpfaustlg(iX(1)).koord.ax + BSpfaustlg(iX(1)).breite
							BSwg(BSstpz(1).iAnzWg).eXt(1) = BSwg(BSstpz(1).iAnzWg).eXt(2) - BSpfaustlg(iBSpt1).breite
						End If
					ElseIf (Asc_C(BS1prs(iBSpt2).kz) And 16) > 0 Then 'extrand liegt rechts
						If STPK_Wechselgebilde_TeilZutreffend(iBSpt1, l, iX) Then 'Teil ist Ausgangsteil
							' Edge bit 16 mirrors bit 8: the span runs from ax - breite to ax.
							BSwg(BSstpz(1).iAnzWg).eXt(1) = BSpfaustlg(iBSpt1).koord.ax - BSpfaustlg(iBSpt1).breite
							BSwg(BSstpz(1).iAnzWg).eXt(2) = BSpfaustlg(iBSpt1).koord.ax
						Else 'Teil ist Gegenpfosten
							BSwg(BSstpz(1).iAnzWg).eXt(1) = BSpfaustlg(iX(1)).koord.ax - BSpfaustlg(iX(1)).breite
							BSwg(BSstpz(1).iAnzWg).eXt(2) = BSwg(BSstpz(1).iAnzWg).eXt(1) + BSpfaustlg(iBSpt1).breite
						End If
					Else 'extrand liegt mittig
						' With no side bit the span is centred on ax. Example: ax 400 and breite
						' 60 give 370 to 430.
						BSwg(BSstpz(1).iAnzWg).eXt(1) = BSpfaustlg(iBSpt1).koord.ax - BSpfaustlg(iBSpt1).breite / 2
						BSwg(BSstpz(1).iAnzWg).eXt(2) = BSpfaustlg(iBSpt1).koord.ax + BSpfaustlg(iBSpt1).breite / 2
					End If
					' Each y value is the part's outer edge moved by the part's width toward the
					' division side, with the sign taken from iVorzeichen.
					BSwg(BSstpz(1).iAnzWg).eYt(1) = BSblaustlg(iTeil(1)).aussen.ay + iVorzeichen(BSteiltbl(i).iLage(1)) * BSblaustlg(iTeil(1)).breite 'längs entspricht einem bl auf bl
					BSwg(BSstpz(1).iAnzWg).eYt(2) = BSblaustlg(iTeil(2)).aussen.ay + iVorzeichen(BSteiltbl(i).iLage(1)) * BSblaustlg(iTeil(2)).breite

				Else 'wgteilt ist blaus oder bld
					' Real divider: the same three edge cases are read directly from BS1prs, and
					' no comparison step is needed.
					iBSpt1 = BSwg(BSstpz(1).iAnzWg).iTeilt - 1000
					If (Asc_C(BS1prs(iBSpt2).kz) And 8) > 0 Then 'extkannnte liegt rechts
						BSwg(BSstpz(1).iAnzWg).eXt(1) = BS1prs(iBSpt1).koord.ax
						BSwg(BSstpz(1).iAnzWg).eXt(2) = BS1prs(iBSpt1).koord.ax + BS1prs(iBSpt1).breite
					ElseIf (Asc_C(BS1prs(iBSpt2).kz) And 16) > 0 Then 'extkannnte liegt links
						BSwg(BSstpz(1).iAnzWg).eXt(1) = BS1prs(iBSpt1).koord.ax - BS1prs(iBSpt1).breite
						BSwg(BSstpz(1).iAnzWg).eXt(2) = BS1prs(iBSpt1).koord.ax
					Else 'extrand liegt mittig
						BSwg(BSstpz(1).iAnzWg).eXt(1) = BS1prs(iBSpt1).koord.ax - BS1prs(iBSpt1).breite / 2
						BSwg(BSstpz(1).iAnzWg).eXt(2) = BS1prs(iBSpt1).koord.ax + BS1prs(iBSpt1).breite / 2
					End If
					BSwg(BSstpz(1).iAnzWg).eYt(1) = BSblaustlg(iTeil(1)).aussen.ay + iVorzeichen(BSteiltbl(i).iLage(1)) * BSblaustlg(iTeil(1)).breite 'längs entspricht einem bl auf bl
					BSwg(BSstpz(1).iAnzWg).eYt(2) = BSblaustlg(iTeil(2)).aussen.ay + iVorzeichen(BSteiltbl(i).iLage(1)) * BSblaustlg(iTeil(2)).breite
				End If


			Else 'extstehen quer

				' The quer layout mirrors the längs one with x and y exchanged. On the y axis the
				' spans run downward: bit 8 gives ay down to ay - breite, and bit 16 gives ay +
				' breite down to ay.
				If BSwg(BSstpz(1).iAnzWg).iTeilt > 3000 Then 'wgteilt ist vteil
					iBSpt1 = BSwg(BSstpz(1).iAnzWg).iTeilt - 3000
					If (Asc_C(BS1prs(iBSpt2).kz) And 24) > 0 Then Call STPK_Wechselgebilde_Vergleichswerte(iBSpt2, l, iX)
					If (Asc_C(BS1prs(iBSpt2).kz) And 8) > 0 Then 'extrand liegt links
						If STPK_Wechselgebilde_TeilZutreffend(iBSpt1, l, iX) Then 'Teil ist Ausgangsteil
							BSwg(BSstpz(1).iAnzWg).eYt(1) = BSpfaustlg(iBSpt1).koord.ay
							BSwg(BSstpz(1).iAnzWg).eYt(2) = BSpfaustlg(iBSpt1).koord.ay - BSpfaustlg(iBSpt1).breite
						Else 'Teil ist Gegenpfosten
							' Opposite case example: iX(1) at ay 800 with breite 80 gives eYt(2) =
							' 720, and an own breite of 60 then gives eYt(1) = 780.
							BSwg(BSstpz(1).iAnzWg).eYt(2) = BSpfaustlg(iX(1)).koord.ay - BSpfaustlg(iX(1)).breite
							BSwg(BSstpz(1).iAnzWg).eYt(1) = BSwg(BSstpz(1).iAnzWg).eYt(2) + BSpfaustlg(iBSpt1).breite
						End If
					ElseIf (Asc_C(BS1prs(iBSpt2).kz) And 16) > 0 Then 'extrand liegt rechts
						If STPK_Wechselgebilde_TeilZutreffend(iBSpt1, l, iX) Then 'Teil ist Ausgangsteil
							BSwg(BSstpz(1).iAnzWg).eYt(1) = BSpfaustlg(iBSpt1).koord.ay + BSpfaustlg(iBSpt1).breite
							BSwg(BSstpz(1).iAnzWg).eYt(2) = BSpfaustlg(iBSpt1).koord.ay
						Else 'Teil ist Gegenpfosten
							BSwg(BSstpz(1).iAnzWg).eYt(1) = BSpfaustlg(iX(1)).koord.ay + BSpfaustlg(iX(1)).breite
							BSwg(BSstpz(1).iAnzWg).eYt(2) = BSwg(BSstpz(1).iAnzWg).eYt(1) - BSpfaustlg(iBSpt1).breite
						End If
					Else 'extrand liegt mittig
						BSwg(BSstpz(1).iAnzWg).eYt(1) = BSpfaustlg(iBSpt1).koord.ay + BSpfaustlg(iBSpt1).breite / 2
						BSwg(BSstpz(1).iAnzWg).eYt(2) = BSpfaustlg(iBSpt1).koord.ay - BSpfaustlg(iBSpt1).breite / 2
					End If
					' The x values come from the parts' outer ax, moved by their width toward the
					' division side.
					BSwg(BSstpz(1).iAnzWg).eXt(1) = BSblaustlg(iTeil(1)).aussen.ax + iVorzeichen(BSteiltbl(i).iLage(1)) * BSblaustlg(iTeil(1)).breite 'quer entspricht einem bl auf vb
					BSwg(BSstpz(1).iAnzWg).eXt(2) = BSblaustlg(iTeil(2)).aussen.ax + iVorzeichen(BSteiltbl(i).iLage(1)) * BSblaustlg(iTeil(2)).breite

				Else 'wgteilt ist bls oder bld
					iBSpt1 = BSwg(BSstpz(1).iAnzWg).iTeilt - 1000
					If (Asc_C(BS1prs(iBSpt2).kz) And 8) > 0 Then 'extrand liegt rechts
						BSwg(BSstpz(1).iAnzWg).eYt(1) = BS1prs(iBSpt1).koord.ay
						BSwg(BSstpz(1).iAnzWg).eYt(2) = BS1prs(iBSpt1).koord.ay - BS1prs(iBSpt1).breite
					ElseIf (Asc_C(BS1prs(iBSpt2).kz) And 16) > 0 Then 'extrand liegt links
						BSwg(BSstpz(1).iAnzWg).eYt(1) = BS1prs(iBSpt1).koord.ay + BS1prs(iBSpt1).breite
						BSwg(BSstpz(1).iAnzWg).eYt(2) = BS1prs(iBSpt1).koord.ay
					Else 'extrand liegt mittig
						BSwg(BSstpz(1).iAnzWg).eYt(1) = BS1prs(iBSpt1).koord.ay + BS1prs(iBSpt1).breite / 2
						BSwg(BSstpz(1).iAnzWg).eYt(2) = BS1prs(iBSpt1).koord.ay - BS1prs(iBSpt1).breite / 2
					End If
					BSwg(BSstpz(1).iAnzWg).eXt(1) = BSblaustlg(iTeil(1)).aussen.ax + iVorzeichen(BSteiltbl(i).iLage(1)) * BSblaustlg(iTeil(1)).breite 'quer entspricht einem bl auf vb
					BSwg(BSstpz(1).iAnzWg).eXt(2) = BSblaustlg(iTeil(2)).aussen.ax + iVorzeichen(BSteiltbl(i).iLage(1)) * BSblaustlg(iTeil(2)).breite
				End If
			End If
			' The key joins the direction with the side, and each case sets diagonal direction
			' signs for the two edge points. Any other combination keeps the signs set earlier.
			' Schnittlinielinie crosses the line through point 1 with the line through point 2 and
			' writes the crossing into slot 3. Example: case "11" with points (0,0) and (50,0)
			' gives the lines y = -x and y = x - 50, which cross at (25,-25).
			If BSwg(BSstpz(1).iAnzWg).bKlinkschnitt Then
				Select Case sTrichtE & CStr(BSteiltbl(i).iLage(1))
					Case "11" : iLage_b(1) = 1 : iGlage_b(1) = -1 : iLage_b(2) = -1 : iGlage_b(2) = -1 'LO
					Case "12" : iLage_b(1) = 1 : iGlage_b(1) = 1 : iLage_b(2) = -1 : iGlage_b(2) = 1 'LU
					Case "31" : iLage_b(1) = -1 : iGlage_b(1) = -1 : iLage_b(2) = -1 : iGlage_b(2) = 1 ' RO
					Case "32" : iLage_b(1) = 1 : iGlage_b(1) = -1 : iLage_b(2) = 1 : iGlage_b(2) = 1 'RU
				End Select
				Call Schnittlinielinie(CDbl(BSwg(BSstpz(1).iAnzWg).eXt(1)), CDbl(BSwg(BSstpz(1).iAnzWg).eYt(1)), _
				CDbl(BSwg(BSstpz(1).iAnzWg).eXt(1) + iLage_b(1) * 100), CDbl(BSwg(BSstpz(1).iAnzWg).eYt(1) + iGlage_b(1) * 100), _
				CDbl(BSwg(BSstpz(1).iAnzWg).eXt(2)), CDbl(BSwg(BSstpz(1).iAnzWg).eYt(2)), _
				CDbl(BSwg(BSstpz(1).iAnzWg).eXt(2) + iLage_b(2) * 100), CDbl(BSwg(BSstpz(1).iAnzWg).eYt(2) + iGlage_b(2) * 100), _
				BSwg(BSstpz(1).iAnzWg).eXt(3), BSwg(BSstpz(1).iAnzWg).eYt(3), False)
			End If
		Next i

		' Pfosten loop. Here iUrSeite is a plain BS1prs index, and it is stored in iUrGeteilt with
		' 1000 added. An iTeilSeite(1) above 1000 means the divider is a BS1prs segment; otherwise
		' it is a BS1bld index.
		For i = 1 To BSstpz(1).iAnzTpf 'alle Ecken mit Pfosten-Wechselgebilde bearbeiten
			bKlinksb = False
			iuS1 = BSteiltpf(i).iUrSeite
			iBSpt2 = iuS1

			sTrichtE = Richtung(BS1prs(iuS1).koord.ax, BS1prs(iuS1).koord.ay, BS1prs(iuS1).koord.ex, BS1prs(iuS1).koord.ey, 0.0)
			If BSteiltpf(i).iTeilSeite(1) > 1000 Then
				iuS2 = BSteiltpf(i).iTeilSeite(1) - 1000
				sTrichtT = Richtung(BS1prs(iuS2).koord.ax, BS1prs(iuS2).koord.ay, BS1prs(iuS2).koord.ex, BS1prs(iuS2).koord.ey, 0.0)
				' Midpoint of the divider segment, used for the side test against the post line.
				Tx = (BS1prs(iuS2).koord.ax + BS1prs(iuS2).koord.ex) / 2
				Ty = (BS1prs(iuS2).koord.ay + BS1prs(iuS2).koord.ey) / 2
				' bEcht requires both the post and the divider to run in direction 1 or 3.
				If InStr("13", sTrichtE) > 0 And _
				InStr("13", sTrichtT) > 0 Then bKlinksb = True
			Else
				' j holds the divider's BS1bld index until the part loop below reuses j. The
				' virtual check and the iLage choice further down depend on it staying unchanged
				' until then.
				j = BSteiltpf(i).iTeilSeite(1)
				Tx = (BS1bld(j).aussen.ax + BS1bld(j).aussen.ex) / 2
				Ty = (BS1bld(j).aussen.ay + BS1bld(j).aussen.ey) / 2
				If InStr("l1l3l5l7", CStr(BS1bld(j).typ) & CStr(BS1bld(j).kurs)) > 0 AndAlso _
				InStr("13", sTrichtE) > 0 Then bKlinksb = True
			End If
			' True when Vonrechtsoderlinks returns -1 for the divider midpoint against the post
			' line. It picks between the span variants of the post parts, and it is computed again
			' later for the counterpart.
			bGegenstand = (Vonrechtsoderlinks("O", 0, BS1prs(iBSpt2).koord.ax, BS1prs(iBSpt2).koord.ay, BS1prs(iBSpt2).koord.ex, BS1prs(iBSpt2).koord.ey, Tx, Ty) = -1)

			BSstpz(1).iAnzWg += 1
			ReDim Preserve BSwg(BSstpz(1).iAnzWg)
			Utility.Initialize(BSwg)
			BSwg(BSstpz(1).iAnzWg).iEckNr = BSteiltpf(i).iEckNr
			BSwg(BSstpz(1).iAnzWg).iUrGeteilt = 1000 + BSteiltpf(i).iUrSeite
			BSwg(BSstpz(1).iAnzWg).tSchnitt = BSteiltpf(i).tSchnitt.Clone()
			BSwg(BSstpz(1).iAnzWg).bEcht = bKlinksb

			' ------------- WechselGebilde Ausgangselement ---------------------------------
			If BSteiltpf(i).iTeilSeite(1) > 1000 Then
				' A virtual BS1prs divider becomes a BSpfaustlg element with offset 3000, as in
				' the Blatt loop.
				If (Asc_C(BS1prs(iuS2).jz) And 2) > 0 Then 'wg teilt vbl
					BSwg(BSstpz(1).iAnzWg).iTeilt = 3000 + STPK_Wechselgebilde_Wechselteil(CShort(1000 + iuS2), BSteiltpf(i).iLage(1))
					iStdPtrT = BSpfaustlg(BSwg(BSstpz(1).iAnzWg).iTeilt - 3000).stdptr
				Else 'wg teilt blaus oder bld
					BSwg(BSstpz(1).iAnzWg).iTeilt = BSteiltpf(i).iTeilSeite(1)
					iStdPtrT = BS1prs(iuS2).stdptr
				End If
				BSwg(BSstpz(1).iAnzWg).iLage = BSteiltpf(i).iLage(1)
			Else 'wg teilt bld
				' For a BS1bld divider, bit 1 of jz marks a virtual one. It is resolved to a
				' BSblaustlg index stored with offset 2000, so the code stays below 3000.
				If (Asc_C(BS1bld(j).jz) And 1) > 0 Then 'wg teilt vbl
					BSwg(BSstpz(1).iAnzWg).iTeilt = 2000 + STPK_Wechselgebilde_Wechselteil(j, BSteiltpf(i).iLage(1))
					iStdPtrT = BSblaustlg(BSwg(BSstpz(1).iAnzWg).iTeilt - 2000).stdptr
				Else 'wg teilt bls oder bld
					BSwg(BSstpz(1).iAnzWg).iTeilt = BSteiltpf(i).iTeilSeite(1)
					iStdPtrT = BS1bld(j).stdptr
				End If
				' The side is kept for kurs 1 or 3 and flipped through 3 - x otherwise (1 becomes
				' 2 and 2 becomes 1). The intersection key below reads this stored value.
				If InStr("13", CStr(BS1bld(j).kurs)) > 0 Then
					BSwg(BSstpz(1).iAnzWg).iLage = BSteiltpf(i).iLage(1)
				Else
					BSwg(BSstpz(1).iAnzWg).iLage = 3 - BSteiltpf(i).iLage(1)
				End If
			End If

			'check Klinksb
			sTricht = "WS"
			If BSteiltpf(i).sTeiltVerst = "X" Then sTricht = sTricht & "V"
			STDK_HauptprofilFormel(SSKhp(SSKhpv(iStdPtrT).iPtrHP).iPtrFormel, sTricht, True, SSKhp(SSKhpv(iStdPtrT).iPtrHP).sKbez, iFormelKbez, 0, 0, 0, 0, 0, 0, "")
			If iFormelKbez > 0 Then _
			If SSKhpf(iFormelKbez).yFormel = 5 Or SSKhpf(iFormelKbez).yFormel = 11 Then BSwg(BSstpz(1).iAnzWg).bKlinkschnitt = True

			' Same chain following as in the Blatt loop, but using bit 2 of BSpfaustlg.jz and the
			' BSteiltpf rows.
			For j = 1 To 2 'Teile der getrennten Eckseite bestimmen
				iTeil(j) = BSteiltpf(i).iTeil(j)
				Do While (Asc_C(BSpfaustlg(iTeil(j)).jz) And 2) > 0 ' bei Gegenstand teil <> gegenstand
					For k = 1 To BSstpz(1).iAnzTpf
						If BSteiltpf(k).iGetSeite = 1000 + iTeil(j) Then
							iTeil(j) = BSteiltpf(k).iTeil(3 - j)
							Exit For
						End If
					Next k
				Loop
			Next j
			BSwg(BSstpz(1).iAnzWg).iWlage(1) = 2
			BSwg(BSstpz(1).iAnzWg).iWlage(2) = 1

			' Here the swap depends on the post's own direction: in the längs case the parts and
			' the side values are exchanged.
			If sTrichtE = "1" Then 'Pfosten Ausgang längs
				Swap(iTeil(1), iTeil(2))
				Swap(BSwg(BSstpz(1).iAnzWg).iWlage(1), BSwg(BSstpz(1).iAnzWg).iWlage(2))
			End If
			BSwg(BSstpz(1).iAnzWg).iWteile(1) = iTeil(1)
			BSwg(BSstpz(1).iAnzWg).iWteile(2) = iTeil(2)

			If (Asc_C(BS1prs(iuS1).kz) And 24) > 0 Then Call STPK_Wechselgebilde_Vergleichswerte(iuS1, l, iX)

			If sTrichtE = "1" Then 'Pfosten Ausgang längs

				' Both x values come from the two post parts. With bit 8, bGegenstand takes ax and
				' its absence takes ax + breite. With bit 16, bGegenstand takes ax - breite and
				' its absence takes ax. Example: ax 300 and breite 50 give 300 or 350 for bit 8,
				' and 250 or 300 for bit 16.
				If (Asc_C(BS1prs(iuS1).kz) And 8) > 0 Then 'extkannnte liegt rechts
					If bGegenstand Then
						BSwg(BSstpz(1).iAnzWg).eXt(1) = BSpfaustlg(iTeil(1)).koord.ax
						BSwg(BSstpz(1).iAnzWg).eXt(2) = BSpfaustlg(iTeil(2)).koord.ax
					Else
						BSwg(BSstpz(1).iAnzWg).eXt(1) = BSpfaustlg(iTeil(1)).koord.ax + BSpfaustlg(iTeil(1)).breite
						BSwg(BSstpz(1).iAnzWg).eXt(2) = BSpfaustlg(iTeil(2)).koord.ax + BSpfaustlg(iTeil(2)).breite
					End If
				ElseIf (Asc_C(BS1prs(iuS1).kz) And 16) > 0 Then 'extkannnte liegt links
					If bGegenstand Then
						BSwg(BSstpz(1).iAnzWg).eXt(1) = BSpfaustlg(iTeil(1)).koord.ax - BSpfaustlg(iTeil(1)).breite
						BSwg(BSstpz(1).iAnzWg).eXt(2) = BSpfaustlg(iTeil(2)).koord.ax - BSpfaustlg(iTeil(2)).breite
					Else
						BSwg(BSstpz(1).iAnzWg).eXt(1) = BSpfaustlg(iTeil(1)).koord.ax
						BSwg(BSstpz(1).iAnzWg).eXt(2) = BSpfaustlg(iTeil(2)).koord.ax
					End If
				Else 'extrand liegt mittig
					' With no side bit, each value moves half a width toward the division side;
					' side 1 gives ax + breite/2.
					BSwg(BSstpz(1).iAnzWg).eXt(1) = BSpfaustlg(iTeil(1)).koord.ax + iVorzeichen(BSteiltpf(i).iLage(1)) * BSpfaustlg(iTeil(1)).breite / 2
					BSwg(BSstpz(1).iAnzWg).eXt(2) = BSpfaustlg(iTeil(2)).koord.ax + iVorzeichen(BSteiltpf(i).iLage(1)) * BSpfaustlg(iTeil(2)).breite / 2
				End If

				' The y values come from the divider, decoded by its offset. The cases test from
				' high to low, so each code falls into its own range: 3500 means BSpfaustlg 500,
				' 2500 means BSblaustlg 500, 1500 means BS1prs 500 and 500 means BS1bld 500. A
				' code of 0 or below leaves eYt unset.
				Select Case BSwg(BSstpz(1).iAnzWg).iTeilt
					Case Is > 3000 'wgteilt ist Pfosten
						iuS2 = BSwg(BSstpz(1).iAnzWg).iTeilt - 3000
						If (Asc_C(BSpfaustlg(iuS2).kz) And 8) > 0 Then 'extkannnte liegt rechts
							BSwg(BSstpz(1).iAnzWg).eYt(1) = BSpfaustlg(iuS2).koord.ay
							BSwg(BSstpz(1).iAnzWg).eYt(2) = BSpfaustlg(iuS2).koord.ay - BSpfaustlg(iuS2).breite
						ElseIf (Asc_C(BSpfaustlg(iuS2).kz) And 16) > 0 Then 'extkannnte liegt links
							BSwg(BSstpz(1).iAnzWg).eYt(1) = BSpfaustlg(iuS2).koord.ay + BSpfaustlg(iuS2).breite
							BSwg(BSstpz(1).iAnzWg).eYt(2) = BSpfaustlg(iuS2).koord.ay
						Else 'extrand liegt mittig
							BSwg(BSstpz(1).iAnzWg).eYt(1) = BSpfaustlg(iuS2).koord.ay + BSpfaustlg(iuS2).breite / 2
							BSwg(BSstpz(1).iAnzWg).eYt(2) = BSpfaustlg(iuS2).koord.ay - BSpfaustlg(iuS2).breite / 2
						End If
					Case Is > 2000 'wgteilt ist Blatt virtuell
						iuE1 = BSwg(BSstpz(1).iAnzWg).iTeilt - 2000
						' For Blatt entries the side comes from kurs rather than from kz bits: "3"
						' gives ay down to ay - breite, and any other kurs gives ay + breite down
						' to ay.
						If BSblaustlg(iuE1).kurs = "3" Then
							BSwg(BSstpz(1).iAnzWg).eYt(1) = BSblaustlg(iuE1).aussen.ay
							BSwg(BSstpz(1).iAnzWg).eYt(2) = BSblaustlg(iuE1).aussen.ay - BSblaustlg(iuE1).breite
						Else
							BSwg(BSstpz(1).iAnzWg).eYt(1) = BSblaustlg(iuE1).aussen.ay + BSblaustlg(iuE1).breite
							BSwg(BSstpz(1).iAnzWg).eYt(2) = BSblaustlg(iuE1).aussen.ay
						End If
					Case Is > 1000 'wgteilt ist Blatt echt
						iuS2 = BSwg(BSstpz(1).iAnzWg).iTeilt - 1000
						If (Asc_C(BS1prs(iuS2).kz) And 8) > 0 Then 'extkannnte liegt rechts
							BSwg(BSstpz(1).iAnzWg).eYt(1) = BS1prs(iuS2).koord.ay
							BSwg(BSstpz(1).iAnzWg).eYt(2) = BS1prs(iuS2).koord.ay - BS1prs(iuS2).breite
						ElseIf (Asc_C(BS1prs(iuS2).kz) And 16) > 0 Then 'extkannnte liegt links
							BSwg(BSstpz(1).iAnzWg).eYt(1) = BS1prs(iuS2).koord.ay + BS1prs(iuS2).breite
							BSwg(BSstpz(1).iAnzWg).eYt(2) = BS1prs(iuS2).koord.ay
						Else 'extrand liegt mittig
							BSwg(BSstpz(1).iAnzWg).eYt(1) = BS1prs(iuS2).koord.ay + BS1prs(iuS2).breite / 2
							BSwg(BSstpz(1).iAnzWg).eYt(2) = BS1prs(iuS2).koord.ay - BS1prs(iuS2).breite / 2
						End If
					Case Is > 0 'wgteilt ist bl echt
						j = BSwg(BSstpz(1).iAnzWg).iTeilt
						If BS1bld(j).kurs = "3" Then
							BSwg(BSstpz(1).iAnzWg).eYt(1) = BS1bld(j).aussen.ay
							BSwg(BSstpz(1).iAnzWg).eYt(2) = BS1bld(j).aussen.ay - BS1bld(j).breite
						Else
							BSwg(BSstpz(1).iAnzWg).eYt(1) = BS1bld(j).aussen.ay + BS1bld(j).breite
							BSwg(BSstpz(1).iAnzWg).eYt(2) = BS1bld(j).aussen.ay
						End If
				End Select


			Else 'Pfosten Ausgang quer

				' The quer layout repeats the rules above on the y axis, with the signs of the
				' offsets reversed.
				If (Asc_C(BS1prs(iuS1).kz) And 8) > 0 Then 'extkannnte liegt rechts
					If bGegenstand Then
						BSwg(BSstpz(1).iAnzWg).eYt(1) = BSpfaustlg(iTeil(1)).koord.ay
						BSwg(BSstpz(1).iAnzWg).eYt(2) = BSpfaustlg(iTeil(2)).koord.ay
					Else
						BSwg(BSstpz(1).iAnzWg).eYt(1) = BSpfaustlg(iTeil(1)).koord.ay - BSpfaustlg(iTeil(1)).breite
						BSwg(BSstpz(1).iAnzWg).eYt(2) = BSpfaustlg(iTeil(2)).koord.ay - BSpfaustlg(iTeil(2)).breite
					End If
				ElseIf (Asc_C(BS1prs(iuS1).kz) And 16) > 0 Then 'extkannnte liegt links
					If bGegenstand Then
						BSwg(BSstpz(1).iAnzWg).eYt(1) = BSpfaustlg(iTeil(1)).koord.ay + BSpfaustlg(iTeil(1)).breite
						BSwg(BSstpz(1).iAnzWg).eYt(2) = BSpfaustlg(iTeil(2)).koord.ay + BSpfaustlg(iTeil(2)).breite
					Else
						BSwg(BSstpz(1).iAnzWg).eYt(1) = BSpfaustlg(iTeil(1)).koord.ay
						BSwg(BSstpz(1).iAnzWg).eYt(2) = BSpfaustlg(iTeil(2)).koord.ay
					End If
				Else 'extrand liegt mittig
					BSwg(BSstpz(1).iAnzWg).eYt(1) = BSpfaustlg(iTeil(1)).koord.ay + iVorzeichen(BSteiltpf(i).iLage(1)) * BSpfaustlg(iTeil(1)).breite / 2
					BSwg(BSstpz(1).iAnzWg).eYt(2) = BSpfaustlg(iTeil(2)).koord.ay + iVorzeichen(BSteiltpf(i).iLage(1)) * BSpfaustlg(iTeil(2)).breite / 2
				End If

				Select Case BSwg(BSstpz(1).iAnzWg).iTeilt
					Case Is > 3000  'wgteilt ist Pfosten
						iuS2 = BSwg(BSstpz(1).iAnzWg).iTeilt - 3000
						If (Asc_C(BSpfaustlg(iuS2).kz) And 8) > 0 Then 'extkannnte liegt rechts
							BSwg(BSstpz(1).iAnzWg).eXt(1) = BSpfaustlg(iuS2).koord.ax
							BSwg(BSstpz(1).iAnzWg).eXt(2) = BSpfaustlg(iuS2).koord.ax + BSpfaustlg(iuS2).breite
						ElseIf (Asc_C(BSpfaustlg(iuS2).kz) And 16) > 0 Then 'extkannnte liegt links
							BSwg(BSstpz(1).iAnzWg).eXt(1) = BSpfaustlg(iuS2).koord.ax - BSpfaustlg(iuS2).breite
							BSwg(BSstpz(1).iAnzWg).eXt(2) = BSpfaustlg(iuS2).koord.ax
						Else 'extrand liegt mittig
							BSwg(BSstpz(1).iAnzWg).eXt(1) = BSpfaustlg(iuS2).koord.ax - BSpfaustlg(iuS2).breite / 2
							BSwg(BSstpz(1).iAnzWg).eXt(2) = BSpfaustlg(iuS2).koord.ax + BSpfaustlg(iuS2).breite / 2
						End If
					Case Is > 2000 'wgteilt ist Blatt virtuell
						iuE1 = BSwg(BSstpz(1).iAnzWg).iTeilt - 2000
						' On the x axis, kurs "1" gives ax to ax + breite, and any other kurs
						' gives ax - breite to ax.
						If BSblaustlg(iuE1).kurs = "1" Then
							BSwg(BSstpz(1).iAnzWg).eXt(1) = BSblaustlg(iuE1).aussen.ax
							BSwg(BSstpz(1).iAnzWg).eXt(2) = BSblaustlg(iuE1).aussen.ax + BSblaustlg(iuE1).breite
						Else
							BSwg(BSstpz(1).iAnzWg).eXt(1) = BSblaustlg(iuE1).aussen.ax - BSblaustlg(iuE1).breite
							BSwg(BSstpz(1).iAnzWg).eXt(2) = BSblaustlg(iuE1).aussen.ax
						End If
					Case Is > 1000 'wgteilt ist Blatt echt
						iuS2 = BSwg(BSstpz(1).iAnzWg).iTeilt - 1000
						If (Asc_C(BS1prs(iuS2).kz) And 8) > 0 Then 'extkannnte liegt rechts
							BSwg(BSstpz(1).iAnzWg).eXt(1) = BS1prs(iuS2).koord.ax
							BSwg(BSstpz(1).iAnzWg).eXt(2) = BS1prs(iuS2).koord.ax + BS1prs(iuS2).breite
						ElseIf (Asc_C(BS1prs(iuS2).kz) And 16) > 0 Then 'extkannnte liegt links
							BSwg(BSstpz(1).iAnzWg).eXt(1) = BS1prs(iuS2).koord.ax - BS1prs(iuS2).breite
							BSwg(BSstpz(1).iAnzWg).eXt(2) = BS1prs(iuS2).koord.ax
						Else 'extrand liegt mittig
							BSwg(BSstpz(1).iAnzWg).eXt(1) = BS1prs(iuS2).koord.ax - BS1prs(iuS2).breite / 2
							BSwg(BSstpz(1).iAnzWg).eXt(2) = BS1prs(iuS2).koord.ax + BS1prs(iuS2).breite / 2
						End If

					Case Is > 0 'wgteilt ist bl echt
						j = BSwg(BSstpz(1).iAnzWg).iTeilt
						If BS1bld(j).kurs = "1" Then
							BSwg(BSstpz(1).iAnzWg).eXt(1) = BS1bld(j).aussen.ax
							BSwg(BSstpz(1).iAnzWg).eXt(2) = BS1bld(j).aussen.ax + BS1bld(j).breite
						Else
							BSwg(BSstpz(1).iAnzWg).eXt(1) = BS1bld(j).aussen.ax - BS1bld(j).breite
							BSwg(BSstpz(1).iAnzWg).eXt(2) = BS1bld(j).aussen.ax
						End If
				End Select

			End If
			If BSwg(BSstpz(1).iAnzWg).bKlinkschnitt Then
				' The key uses the stored iLage, which for a BS1bld divider may be the flipped
				' side. This sign table differs from the one in the Blatt loop.
				Select Case sTrichtE & CStr(BSwg(BSstpz(1).iAnzWg).iLage)
					Case "11" : iLage_b(1) = -1 : iGlage_b(1) = -1 : iLage_b(2) = -1 : iGlage_b(2) = 1 'LO
					Case "12" : iLage_b(1) = 1 : iGlage_b(1) = -1 : iLage_b(2) = 1 : iGlage_b(2) = 1 'LU
					Case "31" : iLage_b(1) = 1 : iGlage_b(1) = -1 : iLage_b(2) = -1 : iGlage_b(2) = -1 'RO
					Case "32" : iLage_b(1) = 1 : iGlage_b(1) = 1 : iLage_b(2) = -1 : iGlage_b(2) = 1 'RU
				End Select
				Call Schnittlinielinie(CDbl(BSwg(BSstpz(1).iAnzWg).eXt(1)), CDbl(BSwg(BSstpz(1).iAnzWg).eYt(1)), _
				CDbl(BSwg(BSstpz(1).iAnzWg).eXt(1) + iLage_b(1) * 100), CDbl(BSwg(BSstpz(1).iAnzWg).eYt(1) + iGlage_b(1) * 100), _
				CDbl(BSwg(BSstpz(1).iAnzWg).eXt(2)), CDbl(BSwg(BSstpz(1).iAnzWg).eYt(2)), _
				CDbl(BSwg(BSstpz(1).iAnzWg).eXt(2) + iLage_b(2) * 100), CDbl(BSwg(BSstpz(1).iAnzWg).eYt(2) + iGlage_b(2) * 100), _
				BSwg(BSstpz(1).iAnzWg).eXt(3), BSwg(BSstpz(1).iAnzWg).eYt(3), False)
			End If

			'****Gegenstand suchen***********************************************************

			iBSpt1 = 0
			' An iBSpt1 of 0 means no counterpart was found. A found counterpart is stored as 1000
			' plus a BS1prs index, or as a plain BS1bld index. For a BS1prs divider, the
			' counterpart side defaults to the opposite side, 3 - iLage(1).
			If BSteiltpf(i).iTeilSeite(1) > 1000 Then
				iLeib = 3 - BSteiltpf(i).iLage(1)
				iBSpt2 = BSteiltpf(i).iTeilSeite(1) - 1000
				' Locates the divider in the corner's eckentab list: the entry with kenn "P" whose
				' nr equals its BS1prs index.
				For j = 1 To eckentab(BSteiltpf(i).iEckNr).anz
					If eckentab(BSteiltpf(i).iEckNr).zutr(j).kenn = "P" And eckentab(BSteiltpf(i).iEckNr).zutr(j).nr = iBSpt2 Then
						' With sitz "X", only list entries 1 and 2 are tried. An entry qualifies
						' when its BS1zwbld kurs is 1 or 5 for a divider with prstab kode 1, or 3
						' or 7 for kode 2.
						If eckentab(BSteiltpf(i).iEckNr).zutr(j).sitz = "X" Then
							For k = 1 To 2
								iv = eckentab(BSteiltpf(i).iEckNr).zutr(k).nr
								If (prstab(iBSpt2).kode = 1 And InStr("15", BS1zwbld(iv).kurs) > 0) Or _
								(prstab(iBSpt2).kode = 2 And InStr("37", BS1zwbld(iv).kurs) > 0) Then
									' vb "A" requires both kz bits of mask 6 and checks connection
									' pointer 1; any other vb requires mask 24 and pointer 2. The
									' BS1bld whose snr matches and whose chosen connection leads
									' back to the post (1000 + iUrSeite) becomes the counterpart,
									' and the side becomes 1 or 2 accordingly.
									If eckentab(BSteiltpf(i).iEckNr).zutr(k).vb = "A" Then
										m = 6 : n = 1
									Else
										m = 24 : n = 2
									End If
									For iBld = 1 To BS1z.bld
										If BS1bld(iBld).snr = iv AndAlso _
										(Asc_C(BS1bld(iBld).kz) And m) = m AndAlso BS1zverb(BS1bld(iBld).vbptr(n)).snr = 1000 + BSteiltpf(i).iUrSeite Then
											If eckentab(BSteiltpf(i).iEckNr).zutr(k).vb = "A" Then
												iLeib = 1
											Else
												iLeib = 2
											End If
											iBSpt1 = iBld
											Exit For
										End If
									Next iBld
									' The k loop stops at the first qualifying entry even when no
									' BS1bld matched, and iBSpt1 then stays 0.
									Exit For
								End If
							Next k
						Else
							' For any other sitz, the counterpart is the first other "P" entry
							' whose prstab kode equals the divider's kode.
							For k = 1 To eckentab(BSteiltpf(i).iEckNr).anz
								If k <> j Then
									If eckentab(BSteiltpf(i).iEckNr).zutr(k).kenn = "P" AndAlso _
									prstab(eckentab(BSteiltpf(i).iEckNr).zutr(k).nr).kode = prstab(eckentab(BSteiltpf(i).iEckNr).zutr(j).nr).kode Then
										iBSpt1 = eckentab(BSteiltpf(i).iEckNr).zutr(k).nr + 1000
										Exit For
									End If
								End If
							Next k
						End If
						' Only the first list entry that matches the divider is examined.
						Exit For
					End If
				Next j
			Else
				' BS1bld divider: the side stays iLage(1). A counterpart exists only when the
				' corner has exactly four entries and the fourth has sitz "X"; that fourth entry
				' is taken as a BS1prs segment.
				iLeib = BSteiltpf(i).iLage(1)
				If (eckentab(BSteiltpf(i).iEckNr).anz = 4) AndAlso (eckentab(BSteiltpf(i).iEckNr).zutr(4).sitz = "X") Then iBSpt1 = 1000 + eckentab(BSteiltpf(i).iEckNr).zutr(4).nr
			End If

			If iBSpt1 > 0 Then 'Gegenstand gefunden

				If iBSpt1 > 1000 Then
					iuS2 = iBSpt1 - 1000
					Tx = (BS1prs(iuS2).koord.ax + BS1prs(iuS2).koord.ex) / 2
					Ty = (BS1prs(iuS2).koord.ay + BS1prs(iuS2).koord.ey) / 2
					iStdPtrG = BS1prs(iuS2).stdptr
					' v is the connection pointer on side iLeib. When it is 0, sTricht keeps the
					' key left from the divider's check ("WS" or "WSV"). Bit 4 * iLeib of jz,
					' which is 4 for side 1 and 8 for side 2, appends "V".
					v = BS1iverb(BS1prs(iuS2).vbptr(iLeib)).ptr
					If v > 0 Then
						sTricht = VERB_Getauscht(STDK_Eckverb_Get(v, 1))
						If (Asc_C(BS1prs(iuS2).jz) And 4 * iLeib) > 0 Then sTricht = sTricht & "V"
					End If
					' bWsG is set only on this BS1prs branch.
					BSwg(BSstpz(1).iAnzWg).bWsG = (Left(sTricht, 2) = "WS")
					If (Asc_C(BS1prs(iuS2).jz) And 2) > 0 Then 'gegenstand ist virtueller teilt
						' A virtual counterpart is resolved for the side opposite the division, 3
						' - iLage(1), and stored with offset 3000.
						BSwg(BSstpz(1).iAnzWg).iGegen = 3000 + STPK_Wechselgebilde_Wechselteil(CShort(1000 + iuS2), CShort(3 - BSteiltpf(i).iLage(1)))
					Else 'echter gegenstand
						BSwg(BSstpz(1).iAnzWg).iGegen = iBSpt1
					End If
				Else
					iBSpt2 = iBSpt1
					Tx = (BS1bld(iBSpt2).aussen.ax + BS1bld(iBSpt2).aussen.ex) / 2
					Ty = (BS1bld(iBSpt2).aussen.ay + BS1bld(iBSpt2).aussen.ey) / 2
					iStdPtrG = BS1bld(iBSpt2).stdptr
					' BS1bld counterpart: the connection comes from BS1zverb, and bit 16 * iLeib
					' of fz (16 or 32) appends "V".
					v = BS1zverb(BS1bld(iBSpt2).vbptr(iLeib)).ptr
					If v > 0 Then
						sTricht = VERB_Getauscht(STDK_Eckverb_Get(v, 1))
						If (Asc_C(BS1bld(iBSpt2).fz) And 16 * iLeib) > 0 Then sTricht = sTricht & "V"
					End If

					If (Asc_C(BS1bld(iBSpt2).jz) And 1) > 0 Then 'gegenstand ist virtueller bl
						' A virtual BS1bld counterpart becomes a BSblaustlg index with offset
						' 2000. Both branches set iGegen, so it is always filled whenever a
						' counterpart was found.
						BSwg(BSstpz(1).iAnzWg).iGegen = 2000 + STPK_Wechselgebilde_Wechselteil(iBSpt2, CShort(3 - BSteiltpf(i).iLage(1)))
					Else 'echter gegenstand
						BSwg(BSstpz(1).iAnzWg).iGegen = iBSpt1
					End If
				End If

				' Recomputed with the counterpart's midpoint, this value replaces the divider's
				' result for the eXg/eYg spans below.
				bGegenstand = (Vonrechtsoderlinks("O", 0, BS1prs(iuS1).koord.ax, BS1prs(iuS1).koord.ay, BS1prs(iuS1).koord.ex, BS1prs(iuS1).koord.ey, Tx, Ty) = -1)
				BSwg(BSstpz(1).iAnzWg).iLageG = iLeib

				' Profile formula of the counterpart. bKlinkschnittG needs a found index, a key
				' starting with "WS" and a formula type of 5 or 11.
				STDK_HauptprofilFormel(SSKhp(SSKhpv(iStdPtrG).iPtrHP).iPtrFormel, sTricht, True, SSKhp(SSKhpv(iStdPtrG).iPtrHP).sKbez, iFormelKbez, 0, 0, 0, 0, 0, 0, "")
				If iFormelKbez > 0 And Left(sTricht, 2) = "WS" Then _
				If SSKhpf(iFormelKbez).yFormel = 5 Or SSKhpf(iFormelKbez).yFormel = 11 Then _
				BSwg(BSstpz(1).iAnzWg).bKlinkschnittG = True

				' eXg/eYg follow the same rules as eXt/eYt, except that the centred case moves
				' half a width away from the division side; side 1 gives ax - breite/2.
				If sTrichtE = "1" Then 'Pfosten Ausgang längs

					If (Asc_C(BS1prs(iuS1).kz) And 8) > 0 Then 'Gegenstand ist rechts
						If bGegenstand Then
							BSwg(BSstpz(1).iAnzWg).eXg(1) = BSpfaustlg(iTeil(1)).koord.ax
							BSwg(BSstpz(1).iAnzWg).eXg(2) = BSpfaustlg(iTeil(2)).koord.ax
						Else
							BSwg(BSstpz(1).iAnzWg).eXg(1) = BSpfaustlg(iTeil(1)).koord.ax + BSpfaustlg(iTeil(1)).breite
							BSwg(BSstpz(1).iAnzWg).eXg(2) = BSpfaustlg(iTeil(2)).koord.ax + BSpfaustlg(iTeil(2)).breite
						End If
					ElseIf (Asc_C(BS1prs(iuS1).kz) And 16) > 0 Then 'Gegenstand ist links
						If bGegenstand Then
							BSwg(BSstpz(1).iAnzWg).eXg(1) = BSpfaustlg(iTeil(1)).koord.ax - BSpfaustlg(iTeil(1)).breite
							BSwg(BSstpz(1).iAnzWg).eXg(2) = BSpfaustlg(iTeil(2)).koord.ax - BSpfaustlg(iTeil(2)).breite
						Else
							BSwg(BSstpz(1).iAnzWg).eXg(1) = BSpfaustlg(iTeil(1)).koord.ax
							BSwg(BSstpz(1).iAnzWg).eXg(2) = BSpfaustlg(iTeil(2)).koord.ax
						End If
					Else 'Gegenstand liegt mittig
						BSwg(BSstpz(1).iAnzWg).eXg(1) = BSpfaustlg(iTeil(1)).koord.ax - iVorzeichen(BSteiltpf(i).iLage(1)) * BSpfaustlg(iTeil(1)).breite / 2
						BSwg(BSstpz(1).iAnzWg).eXg(2) = BSpfaustlg(iTeil(2)).koord.ax - iVorzeichen(BSteiltpf(i).iLage(1)) * BSpfaustlg(iTeil(2)).breite / 2
					End If

					' iGegen is decoded with the same descending offset ranges as iTeilt.
					Select Case BSwg(BSstpz(1).iAnzWg).iGegen
						Case Is > 3000
							iuS2 = BSwg(BSstpz(1).iAnzWg).iGegen - 3000
							If (Asc_C(BSpfaustlg(iuS2).kz) And 8) > 0 Then 'Gegenpfosten ist rechts
								BSwg(BSstpz(1).iAnzWg).eYg(1) = BSpfaustlg(iuS2).koord.ay
								BSwg(BSstpz(1).iAnzWg).eYg(2) = BSpfaustlg(iuS2).koord.ay - BSpfaustlg(iuS2).breite
							ElseIf (Asc_C(BSpfaustlg(iuS2).kz) And 16) > 0 Then 'Gegenpfosten ist links
								BSwg(BSstpz(1).iAnzWg).eYg(1) = BSpfaustlg(iuS2).koord.ay + BSpfaustlg(iuS2).breite
								BSwg(BSstpz(1).iAnzWg).eYg(2) = BSpfaustlg(iuS2).koord.ay
							Else 'Gegenpfosten liegt mittig
								BSwg(BSstpz(1).iAnzWg).eYg(1) = BSpfaustlg(iuS2).koord.ay + BSpfaustlg(iuS2).breite / 2
								BSwg(BSstpz(1).iAnzWg).eYg(2) = BSpfaustlg(iuS2).koord.ay - BSpfaustlg(iuS2).breite / 2
							End If
						Case Is > 2000
							iuE2 = BSwg(BSstpz(1).iAnzWg).iGegen - 2000
							If BSblaustlg(iuE2).kurs = "3" Then
								BSwg(BSstpz(1).iAnzWg).eYg(1) = BSblaustlg(iuE2).aussen.ay
								BSwg(BSstpz(1).iAnzWg).eYg(2) = BSblaustlg(iuE2).aussen.ay - BSblaustlg(iuE2).breite
							Else
								BSwg(BSstpz(1).iAnzWg).eYg(1) = BSblaustlg(iuE2).aussen.ay + BSblaustlg(iuE2).breite
								BSwg(BSstpz(1).iAnzWg).eYg(2) = BSblaustlg(iuE2).aussen.ay
							End If
						Case Is > 1000 'Gegenstand ist bls
							iuS2 = BSwg(BSstpz(1).iAnzWg).iGegen - 1000
							If (Asc_C(BS1prs(iuS2).kz) And 8) > 0 Then 'Gegenbl ist rechts
								BSwg(BSstpz(1).iAnzWg).eYg(1) = BS1prs(iuS2).koord.ay
								BSwg(BSstpz(1).iAnzWg).eYg(2) = BS1prs(iuS2).koord.ay - BS1prs(iuS2).breite
							ElseIf (Asc_C(BS1prs(iuS2).kz) And 16) > 0 Then 'Gegenbl ist links
								BSwg(BSstpz(1).iAnzWg).eYg(1) = BS1prs(iuS2).koord.ay + BS1prs(iuS2).breite
								BSwg(BSstpz(1).iAnzWg).eYg(2) = BS1prs(iuS2).koord.ay
							Else 'Gegenbl liegt mittig
								BSwg(BSstpz(1).iAnzWg).eYg(1) = BS1prs(iuS2).koord.ay + BS1prs(iuS2).breite / 2
								BSwg(BSstpz(1).iAnzWg).eYg(2) = BS1prs(iuS2).koord.ay - BS1prs(iuS2).breite / 2
							End If
						Case Is > 0 'Gegenstand ist blechtrechts
							j = BSwg(BSstpz(1).iAnzWg).iGegen
							' kurs "3" gives ay down to ay - breite; any other kurs gives ay +
							' breite down to ay.
							If BS1bld(j).kurs = "3" Then
								BSwg(BSstpz(1).iAnzWg).eYg(1) = BS1bld(j).aussen.ay
								BSwg(BSstpz(1).iAnzWg).eYg(2) = BS1bld(j).aussen.ay - BS1bld(j).breite
							Else
								BSwg(BSstpz(1).iAnzWg).eYg(1) = BS1bld(j).aussen.ay + BS1bld(j).breite
								BSwg(BSstpz(1).iAnzWg).eYg(2) = BS1bld(j).aussen.ay
							End If
					End Select


				Else 'pfosten ausgang quer

					If (Asc_C(BS1prs(iuS1).kz) And 8) > 0 Then 'Gegenstand ist rechts
						If bGegenstand Then
							BSwg(BSstpz(1).iAnzWg).eYg(1) = BSpfaustlg(iTeil(1)).koord.ay
							BSwg(BSstpz(1).iAnzWg).eYg(2) = BSpfaustlg(iTeil(2)).koord.ay
						Else
							BSwg(BSstpz(1).iAnzWg).eYg(1) = BSpfaustlg(iTeil(1)).koord.ay - BSpfaustlg(iTeil(1)).breite
							BSwg(BSstpz(1).iAnzWg).eYg(2) = BSpfaustlg(iTeil(2)).koord.ay - BSpfaustlg(iTeil(2)).breite
						End If
					ElseIf (Asc_C(BS1prs(iuS1).kz) And 16) > 0 Then 'Gegenstand ist links
						If bGegenstand Then
							BSwg(BSstpz(1).iAnzWg).eYg(1) = BSpfaustlg(iTeil(1)).koord.ay + BSpfaustlg(iTeil(1)).breite
							BSwg(BSstpz(1).iAnzWg).eYg(2) = BSpfaustlg(iTeil(2)).koord.ay + BSpfaustlg(iTeil(2)).breite
						Else
							BSwg(BSstpz(1).iAnzWg).eYg(1) = BSpfaustlg(iTeil(1)).koord.ay
							BSwg(BSstpz(1).iAnzWg).eYg(2) = BSpfaustlg(iTeil(2)).koord.ay
						End If
					Else 'Gegenstand liegt mittig
						' Centred case: half a width away from the division side, as on the längs
						' branch.
						BSwg(BSstpz(1).iAnzWg).eYg(1) = BSpfaustlg(iTeil(1)).koord.ay - iVorzeichen(BSteiltpf(i).iLage(1)) * BSpfaustlg(iTeil(1)).breite / 2
						BSwg(BSstpz(1).iAnzWg).eYg(2) = BSpfaustlg(iTeil(2)).koord.ay - iVorzeichen(BSteiltpf(i).iLage(1)) * BSpfaustlg(iTeil(2)).breite / 2
					End If

					Select Case BSwg(BSstpz(1).iAnzWg).iGegen
						Case Is > 3000
							iuS2 = BSwg(BSstpz(1).iAnzWg).iGegen - 3000
							If (Asc_C(BSpfaustlg(iuS2).kz) And 8) > 0 Then 'Gegenpfosten ist rechts
								BSwg(BSstpz(1).iAnzWg).eXg(1) = BSpfaustlg(iuS2).koord.ax
								BSwg(BSstpz(1).iAnzWg).eXg(2) = BSpfaustlg(iuS2).koord.ax + BSpfaustlg(iuS2).breite
							ElseIf (Asc_C(BSpfaustlg(iuS2).kz) And 16) > 0 Then 'Gegenpfosten ist links
								BSwg(BSstpz(1).iAnzWg).eXg(1) = BSpfaustlg(iuS2).koord.ax - BSpfaustlg(iuS2).breite
								BSwg(BSstpz(1).iAnzWg).eXg(2) = BSpfaustlg(iuS2).koord.ax
							Else 'Gegenpfosten liegt mittig
								BSwg(BSstpz(1).iAnzWg).eXg(1) = BSpfaustlg(iuS2).koord.ax - BSpfaustlg(iuS2).breite / 2
								BSwg(BSstpz(1).iAnzWg).eXg(2) = BSpfaustlg(iuS2).koord.ax + BSpfaustlg(iuS2).breite / 2
							End If
						Case Is > 2000
							iuE2 = BSwg(BSstpz(1).iAnzWg).iGegen - 2000
							If BSblaustlg(iuE2).kurs = "1" Then
								BSwg(BSstpz(1).iAnzWg).eXg(1) = BSblaustlg(iuE2).aussen.ax
								BSwg(BSstpz(1).iAnzWg).eXg(2) = BSblaustlg(iuE2).aussen.ax + BSblaustlg(iuE2).breite
							Else
								BSwg(BSstpz(1).iAnzWg).eXg(1) = BSblaustlg(iuE2).aussen.ax - BSblaustlg(iuE2).breite
								BSwg(BSstpz(1).iAnzWg).eXg(2) = BSblaustlg(iuE2).aussen.ax
							End If
						Case Is > 1000 'Gegenstand ist bls
							iuS2 = BSwg(BSstpz(1).iAnzWg).iGegen - 1000
							If (Asc_C(BS1prs(iuS2).kz) And 8) > 0 Then 'Gegenbl ist rechts
								BSwg(BSstpz(1).iAnzWg).eXg(1) = BS1prs(iuS2).koord.ax
								BSwg(BSstpz(1).iAnzWg).eXg(2) = BS1prs(iuS2).koord.ax + BS1prs(iuS2).breite
							ElseIf (Asc_C(BS1prs(iuS2).kz) And 16) > 0 Then 'Gegenbl ist links
								BSwg(BSstpz(1).iAnzWg).eXg(1) = BS1prs(iuS2).koord.ax - BS1prs(iuS2).breite
								BSwg(BSstpz(1).iAnzWg).eXg(2) = BS1prs(iuS2).koord.ax
							Else 'Gegenbl liegt mittig
								BSwg(BSstpz(1).iAnzWg).eXg(1) = BS1prs(iuS2).koord.ax - BS1prs(iuS2).breite / 2
								BSwg(BSstpz(1).iAnzWg).eXg(2) = BS1prs(iuS2).koord.ax + BS1prs(iuS2).breite / 2
							End If
						Case Is > 0 'Gegenstand ist bl
							j = BSwg(BSstpz(1).iAnzWg).iGegen
							' kurs "1" gives ax to ax + breite; any other kurs gives ax - breite
							' to ax.
							If BS1bld(j).kurs = "1" Then
								BSwg(BSstpz(1).iAnzWg).eXg(1) = BS1bld(j).aussen.ax
								BSwg(BSstpz(1).iAnzWg).eXg(2) = BS1bld(j).aussen.ax + BS1bld(j).breite
							Else
								BSwg(BSstpz(1).iAnzWg).eXg(1) = BS1bld(j).aussen.ax - BS1bld(j).breite
								BSwg(BSstpz(1).iAnzWg).eXg(2) = BS1bld(j).aussen.ax
							End If
					End Select

				End If
				If BSwg(BSstpz(1).iAnzWg).bKlinkschnittG Then
					' The counterpart's key uses the opposite side, 3 - iLage(1), with the same
					' sign table as the divider. The crossing is written into eXg(3) and eYg(3).
					Select Case sTrichtE & CStr(3 - BSteiltpf(i).iLage(1))
						Case "11" : iLage_b(1) = -1 : iGlage_b(1) = -1 : iLage_b(2) = -1 : iGlage_b(2) = 1 'LO
						Case "12" : iLage_b(1) = 1 : iGlage_b(1) = -1 : iLage_b(2) = 1 : iGlage_b(2) = 1 'LU
						Case "31" : iLage_b(1) = 1 : iGlage_b(1) = -1 : iLage_b(2) = -1 : iGlage_b(2) = -1 'RO
						Case "32" : iLage_b(1) = 1 : iGlage_b(1) = 1 : iLage_b(2) = -1 : iGlage_b(2) = 1 'RU
					End Select
					Call Schnittlinielinie(CDbl(BSwg(BSstpz(1).iAnzWg).eXg(1)), CDbl(BSwg(BSstpz(1).iAnzWg).eYg(1)), _
					CDbl(BSwg(BSstpz(1).iAnzWg).eXg(1) + iLage_b(1) * 100), CDbl(BSwg(BSstpz(1).iAnzWg).eYg(1) + iGlage_b(1) * 100), _
					CDbl(BSwg(BSstpz(1).iAnzWg).eXg(2)), CDbl(BSwg(BSstpz(1).iAnzWg).eYg(2)), _
					CDbl(BSwg(BSstpz(1).iAnzWg).eXg(2) + iLage_b(2) * 100), CDbl(BSwg(BSstpz(1).iAnzWg).eYg(2) + iGlage_b(2) * 100), _
					BSwg(BSstpz(1).iAnzWg).eXg(3), BSwg(BSstpz(1).iAnzWg).eYg(3), False)
				End If

			End If

		Next i 'Pfostengebilde

		' Restores the caller's csFehlerzeile saved at the start.
		csFehlerzeile = iCsSave

	End Sub


End Module
