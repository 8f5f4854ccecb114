' Reads one position's AluPlus basic data, delivered as a record of raw byte fields, into the
' module's shared color, property, weight and system tables, and runs a systems service whose
' failures become recorded errors. The main loop walks 134 color slots and tests each slot number
' against several independent Select blocks. Each block either claims the slot and writes it to
' its own target (the CSaftmerk color arrays, the per-group SSKverweis tables or their Vb tables)
' or passes it on. After that come fixed-size copies for roller colors and processing systems, and
' count-driven copies for properties and weights. Both methods save csFehlerzeile on entry, set
' their own value while they run, and put the caller's value back at the end.
Imports Telbetra.Construction.Text
Imports Telbetra.Construction.Types
Imports Telbetra.Construction.Services.Outgoing
Imports Telbetra.Framework.Exchange

Partial Module erf10ag
	
	''' <summary>
	''' Text fields are decoded into the shared buffer sFeldInhalt and trimmed, and numeric fields
	''' are decoded with ByteBuffer. ptPosGrunddaten is only read here, although it is passed ByRef.
	''' The source arrays must hold at least 134 color entries, 14 roller-color entries and 15
	''' processing-system entries, plus as many property and weight entries as their counts state.
	''' </summary>
	Public Sub AUFT_LesenGrunddaten_AluPlus(ByRef ptPosGrunddaten As UMPosGrunddaten)
		
		' Keeps the caller's error-line value so it can be restored before returning.
		Dim iFehlerzeileAlt As Integer = csFehlerzeile
		csFehlerzeile = 6401056
		'Fehlerzeilen von 6401001-0600 sind reserviert für die Fehleraufnahmen in dieser Unterfunktion!
		
		Dim iFarbPt As Int16
		Dim iIndex As Int16
		Dim iAusfPtr As Int16
		Dim aSSK2Ptr As Int16
		Dim iIndex2 As Int16
		Dim iIndex3 As Int16
		Dim iIndex4 As Int16
		Dim iAusfWert As Int16
		Dim bFlg As Boolean
		Dim sFeldInhalt As String = ""
		
		iIndex = 0
		
		Do
			
			' Slot numbers are 1-based (iFarbPt 1 to 134) while the source array is 0-based
			' (iIndex 0 to 133). Every Select below tests iFarbPt, so one slot can be claimed by
			' more than one block in the same pass. Slots 122 and 123 match no branch and are
			' skipped.
			iFarbPt = iIndex + 1
			
			bFlg = True
			
			Select Case iFarbPt
				Case 1, 3, 5, 7, 9, 25, 27, 29, 31
					
					' Odd slots 1 to 9 and 25 to 31 carry a standard execution number that goes
					' into CSaftmerk.iAusf.
					ALLG_ByteInString(sFeldInhalt, 0, 0, ptPosGrunddaten.tAluPlusFarben(iIndex).sAusfTabNr.y)
					iAusfWert = CShort(StringTools.Val(sFeldInhalt))
					' Maps the slot to an iAusf index from 1 to 9. Below 9 it is (slot+1)\2, so
					' slot 7 gives 4. Slot 9 gives 9. From 25 on it is (slot-15)\2, so 25 gives 5
					' and 31 gives 8.
					If iFarbPt < 9 Then
						iAusfPtr = (iFarbPt + 1) \ 2
					ElseIf iFarbPt = 9 Then
						iAusfPtr = 9
					Else
						iAusfPtr = (iFarbPt - 15) \ 2
					End If
					CSaftmerk.iAusf(iAusfPtr) = iAusfWert
					
				' Even slots 2 to 8 and 26 to 30 do nothing in this block, and slots 10 and 32
				' match no case at all.
				Case 2
				Case 4
				Case 6
				Case 8
					
					
				Case 26
				Case 28
				Case 30
					
					
			End Select
			
			' Slots 1 to 10 and 25 to 32 come in odd/even pairs. Each pair picks iIndex2 (1 to 9)
			' and, from slot 3 on, the SSKverweis group aSSK2Ptr; odd slots get iIndex3 0 and even
			' slots get 1. Example: slot 28 gives group 5, iIndex2 6 and iIndex3 1. The group is
			' read below only when iIndex2 is not 1, so slots 1 and 2 never use it.
			Select Case iFarbPt
				Case 1
					iIndex2 = 1
					iIndex3 = 0
				Case 2
					iIndex2 = 1
					iIndex3 = 1
				Case 3
					aSSK2Ptr = 1
					iIndex2 = 2
					iIndex3 = 0
				Case 4
					aSSK2Ptr = 1
					iIndex2 = 2
					iIndex3 = 1
				Case 5
					aSSK2Ptr = 2
					iIndex2 = 3
					iIndex3 = 0
				Case 6
					aSSK2Ptr = 2
					iIndex2 = 3
					iIndex3 = 1
				Case 7
					aSSK2Ptr = 3
					iIndex2 = 4
					iIndex3 = 0
				Case 8
					aSSK2Ptr = 3
					iIndex2 = 4
					iIndex3 = 1
				Case 9
					aSSK2Ptr = 8
					iIndex2 = 9
					iIndex3 = 0
				Case 10
					aSSK2Ptr = 8
					iIndex2 = 9
					iIndex3 = 1
					
				Case 25
					aSSK2Ptr = 4
					iIndex2 = 5
					iIndex3 = 0
				Case 26
					aSSK2Ptr = 4
					iIndex2 = 5
					iIndex3 = 1
				Case 27
					aSSK2Ptr = 5
					iIndex2 = 6
					iIndex3 = 0
				Case 28
					aSSK2Ptr = 5
					iIndex2 = 6
					iIndex3 = 1
				Case 29
					aSSK2Ptr = 6
					iIndex2 = 7
					iIndex3 = 0
				Case 30
					aSSK2Ptr = 6
					iIndex2 = 7
					iIndex3 = 1
				Case 31
					aSSK2Ptr = 7
					iIndex2 = 8
					iIndex3 = 0
				Case 32
					aSSK2Ptr = 7
					iIndex2 = 8
					iIndex3 = 1
					
				' Any other slot switches this block off for the current pass.
				Case Else
					bFlg = False
			End Select
			
			If bFlg = True Then	'Stdausführungs Farbe
				' Only the odd slot of each pair from 3 on (iIndex3 0) also writes its number into
				' the group's SSKverweis entry. Slot 1 has no group, and even slots only fill
				' colors.
				If iIndex2 <> 1 AndAlso iIndex3 = 0 Then
					
					ALLG_ByteInString(sFeldInhalt, 0, 0, ptPosGrunddaten.tAluPlusFarben(iIndex).sAusfTabNr.y)
					SSKverweis(aSSK2Ptr).iAusfNr = CShort(StringTools.Val(sFeldInhalt))		'Vorläufig
				End If
				
				' Coating kind, coater, palette, variant, color code, text and separator flag go
				' into CSaftmerk.tAusfFarben at (iIndex2, iIndex3), with the texts trimmed.
				CSaftmerk.tAusfFarben(iIndex2, iIndex3).iBeschichtArt = ByteBuffer.ToInt16(ptPosGrunddaten.tAluPlusFarben(iIndex).iBeschichtungsArt.y)
				ALLG_ByteInString(sFeldInhalt, 0, 0, ptPosGrunddaten.tAluPlusFarben(iIndex).sBeschichter.y)
				CSaftmerk.tAusfFarben(iIndex2, iIndex3).sBeschichter = Trim(sFeldInhalt)
				ALLG_ByteInString(sFeldInhalt, 0, 0, ptPosGrunddaten.tAluPlusFarben(iIndex).sAusfPalette.y)
				CSaftmerk.tAusfFarben(iIndex2, iIndex3).sAusfPalette = Trim(sFeldInhalt)
				ALLG_ByteInString(sFeldInhalt, 0, 0, ptPosGrunddaten.tAluPlusFarben(iIndex).sAusfVariante.y)
				CSaftmerk.tAusfFarben(iIndex2, iIndex3).sAusfVariante = Trim(sFeldInhalt)
				ALLG_ByteInString(sFeldInhalt, 0, 0, ptPosGrunddaten.tAluPlusFarben(iIndex).sFarbKode.y)
				CSaftmerk.tAusfFarben(iIndex2, iIndex3).sFarbcode = Trim(sFeldInhalt)
				ALLG_ByteInString(sFeldInhalt, 0, 0, ptPosGrunddaten.tAluPlusFarben(iIndex).sAusfText.y)
				CSaftmerk.tAusfFarben(iIndex2, iIndex3).sAusfText = Trim(sFeldInhalt)
				ALLG_ByteInString(sFeldInhalt, 0, 0, ptPosGrunddaten.tAluPlusFarben(iIndex).sTrennKz.y)
				CSaftmerk.tAusfFarben(iIndex2, iIndex3).sTrennKz = Trim(sFeldInhalt)
				
				' The special-price flag is True only when the decoded value is exactly 1; 0, 2 or
				' any other value gives False.
				CSaftmerk.tAusfFarben(iIndex2, iIndex3).bIstSonderPreis = ByteBuffer.ToInt16(ptPosGrunddaten.tAluPlusFarben(iIndex).iIstSonderpreis.y) = 1
				CSaftmerk.tAusfFarben(iIndex2, iIndex3).dSonderPreis = ByteBuffer.ToDouble(ptPosGrunddaten.tAluPlusFarben(iIndex).dSonderpreis.y)
			End If  'Stdausführungs Farbe
			
			' Reset because the block above may have cleared it, so each following block decides
			' anew.
			bFlg = True
			
			' Slots 11 to 102 form six blocks of 14 slots, and slots 111 to 121 and 124 to 134
			' form two blocks of 11. The block picks the SSKverweis group, and the groups do not
			' follow slot order: 89 to 102 go to group 2 and 111 to 121 go to group 3.
			Select Case iFarbPt
				Case 11 To 24
					aSSK2Ptr = 1
				Case 33 To 46
					aSSK2Ptr = 4
				Case 47 To 60
					aSSK2Ptr = 5
				Case 61 To 74
					aSSK2Ptr = 6
				Case 75 To 88
					aSSK2Ptr = 7
				Case 89 To 102
					aSSK2Ptr = 2
				Case 111 To 121
					aSSK2Ptr = 3
				Case 124 To 134
					aSSK2Ptr = 8
				Case Else
					bFlg = False
			End Select
			
			' Inside each block, the first two slots get iIndex2 6, the next three get 2, the next
			' six get 3 and the last three get 5. The 11-slot blocks have three slots instead of
			' six in the iIndex2 3 run.
			Select Case iFarbPt
				Case 11, 12, 33, 34, 47, 48, 61, 62, 75, 76, 89, 90, 111, 112, 124, 125
					iIndex2 = 6
				Case 13 To 15, 35 To 37, 49 To 51, 63 To 65, 77 To 79, 91 To 93, 113 To 115, 126 To 128
					iIndex2 = 2
				Case 16 To 21, 38 To 43, 52 To 57, 66 To 71, 80 To 85, 94 To 99, 116 To 118, 129 To 131
					iIndex2 = 3
				Case 22 To 24, 44 To 46, 58 To 60, 72 To 74, 86 To 88, 100 To 102, 119 To 121, 132 To 134
					iIndex2 = 5
			End Select
			
			
			iIndex3 = 1
			
			' iIndex3 defaults to 1. The first three slots of each six-slot iIndex2 3 run get 3,
			' as do all three in the 11-slot blocks. In group 2, the second three (97 to 99) get 2
			' instead of 1.
			Select Case iFarbPt
				Case 16 To 18, 38 To 40, 52 To 54, 66 To 68, 80 To 82, 94 To 96, 116 To 118, 129 To 131
					iIndex3 = 3
				Case 97 To 99
					iIndex3 = 2
			End Select
			
			' iIndex4 is the position inside each small run, 1 to 2 or 1 to 3. Example: slot 20
			' lies in block 11 to 24 (group 1) and run 16 to 21 (iIndex2 3). It is outside 16 to
			' 18 (iIndex3 1) and second of 19 to 21 (iIndex4 2), so it lands in SSKverweis(1) at
			' (3, 1, 2).
			Select Case iFarbPt
				Case 11, 13, 16, 19, 22, 33, 35, 38, 41, 44, 47, 49, 52, 55, 58, 61, 63, 66, 69, 72, 75, 77, 80, 83, 86, 89, 91, 94, 97, 100, 111, 113, 116, 119, 124, 126, 129, 132
					iIndex4 = 1
				Case 12, 14, 17, 20, 23, 34, 36, 39, 42, 45, 48, 50, 53, 56, 59, 62, 64, 67, 70, 73, 76, 78, 81, 84, 87, 90, 92, 95, 98, 101, 112, 114, 117, 120, 125, 127, 130, 133
					iIndex4 = 2
				Case 15, 18, 21, 24, 37, 40, 43, 46, 51, 54, 57, 60, 65, 68, 71, 74, 79, 82, 85, 88, 93, 96, 99, 102, 115, 118, 121, 128, 131, 134
					iIndex4 = 3
			End Select
			
			If bFlg = True Then	'Stdausführungs VB
				ALLG_ByteInString(sFeldInhalt, 0, 0, ptPosGrunddaten.tAluPlusFarben(iIndex).sAusfTabNr.y)
				' The execution number and the full color record use the same three-part index of
				' the group, so iAusf and tAusf stay aligned.
				SSKverweis(aSSK2Ptr).iAusf(iIndex2, iIndex3, iIndex4) = CShort(StringTools.Val(sFeldInhalt))
				
				
				
				SSKverweis(aSSK2Ptr).tAusf(iIndex2, iIndex3, iIndex4).iBeschichtArt = ByteBuffer.ToInt16(ptPosGrunddaten.tAluPlusFarben(iIndex).iBeschichtungsArt.y)
				ALLG_ByteInString(sFeldInhalt, 0, 0, ptPosGrunddaten.tAluPlusFarben(iIndex).sBeschichter.y)
				SSKverweis(aSSK2Ptr).tAusf(iIndex2, iIndex3, iIndex4).sBeschichter = Trim(sFeldInhalt)
				ALLG_ByteInString(sFeldInhalt, 0, 0, ptPosGrunddaten.tAluPlusFarben(iIndex).sAusfPalette.y)
				SSKverweis(aSSK2Ptr).tAusf(iIndex2, iIndex3, iIndex4).sAusfPalette = Trim(sFeldInhalt)
				ALLG_ByteInString(sFeldInhalt, 0, 0, ptPosGrunddaten.tAluPlusFarben(iIndex).sAusfVariante.y)
				SSKverweis(aSSK2Ptr).tAusf(iIndex2, iIndex3, iIndex4).sAusfVariante = Trim(sFeldInhalt)
				ALLG_ByteInString(sFeldInhalt, 0, 0, ptPosGrunddaten.tAluPlusFarben(iIndex).sFarbKode.y)
				SSKverweis(aSSK2Ptr).tAusf(iIndex2, iIndex3, iIndex4).sFarbcode = Trim(sFeldInhalt)
				ALLG_ByteInString(sFeldInhalt, 0, 0, ptPosGrunddaten.tAluPlusFarben(iIndex).sAusfText.y)
				SSKverweis(aSSK2Ptr).tAusf(iIndex2, iIndex3, iIndex4).sAusfText = Trim(sFeldInhalt)
				ALLG_ByteInString(sFeldInhalt, 0, 0, ptPosGrunddaten.tAluPlusFarben(iIndex).sTrennKz.y)
				SSKverweis(aSSK2Ptr).tAusf(iIndex2, iIndex3, iIndex4).sTrennKz = Trim(sFeldInhalt)
				SSKverweis(aSSK2Ptr).tAusf(iIndex2, iIndex3, iIndex4).bIstSonderPreis = ByteBuffer.ToInt16(ptPosGrunddaten.tAluPlusFarben(iIndex).iIstSonderpreis.y) = 1
				SSKverweis(aSSK2Ptr).tAusf(iIndex2, iIndex3, iIndex4).dSonderPreis = ByteBuffer.ToDouble(ptPosGrunddaten.tAluPlusFarben(iIndex).dSonderpreis.y)
			End If  'Stdausführungs VB
			'--
			bFlg = True
			
			' Both remaining blocks write to group 2. Nothing between here and the last block
			' changes aSSK2Ptr, so this one assignment serves both.
			aSSK2Ptr = 2
			
			' Slots 103, 104, 107 and 108 fill the tVbFlg colors: 103 and 104 share row 2, and 107
			' and 108 share row 1. Only the first slot of each pair also stores its number in
			' iVbFlg, with 107 in index 1 and 103 in index 2.
			Select Case iFarbPt
				Case 103
					
					ALLG_ByteInString(sFeldInhalt, 0, 0, ptPosGrunddaten.tAluPlusFarben(iIndex).sAusfTabNr.y)
					SSKverweis(aSSK2Ptr).iVbFlg(2) = CShort(StringTools.Val(sFeldInhalt))
					iIndex2 = 2
					iIndex3 = 1
					
				Case 104
					iIndex2 = 2
					iIndex3 = 2
					
					
				Case 107
					
					ALLG_ByteInString(sFeldInhalt, 0, 0, ptPosGrunddaten.tAluPlusFarben(iIndex).sAusfTabNr.y)
					SSKverweis(aSSK2Ptr).iVbFlg(1) = CShort(StringTools.Val(sFeldInhalt))
					iIndex2 = 1
					iIndex3 = 1
					
				Case 108
					iIndex2 = 1
					iIndex3 = 2
					
				Case Else
					bFlg = False
			End Select
			
			If bFlg = True Then
				SSKverweis(aSSK2Ptr).tVbFlg(iIndex2, iIndex3).iBeschichtArt = ByteBuffer.ToInt16(ptPosGrunddaten.tAluPlusFarben(iIndex).iBeschichtungsArt.y)
				ALLG_ByteInString(sFeldInhalt, 0, 0, ptPosGrunddaten.tAluPlusFarben(iIndex).sBeschichter.y)
				SSKverweis(aSSK2Ptr).tVbFlg(iIndex2, iIndex3).sBeschichter = Trim(sFeldInhalt)
				ALLG_ByteInString(sFeldInhalt, 0, 0, ptPosGrunddaten.tAluPlusFarben(iIndex).sAusfPalette.y)
				SSKverweis(aSSK2Ptr).tVbFlg(iIndex2, iIndex3).sAusfPalette = Trim(sFeldInhalt)
				ALLG_ByteInString(sFeldInhalt, 0, 0, ptPosGrunddaten.tAluPlusFarben(iIndex).sAusfVariante.y)
				SSKverweis(aSSK2Ptr).tVbFlg(iIndex2, iIndex3).sAusfVariante = Trim(sFeldInhalt)
				ALLG_ByteInString(sFeldInhalt, 0, 0, ptPosGrunddaten.tAluPlusFarben(iIndex).sFarbKode.y)
				SSKverweis(aSSK2Ptr).tVbFlg(iIndex2, iIndex3).sFarbcode = Trim(sFeldInhalt)
				ALLG_ByteInString(sFeldInhalt, 0, 0, ptPosGrunddaten.tAluPlusFarben(iIndex).sAusfText.y)
				SSKverweis(aSSK2Ptr).tVbFlg(iIndex2, iIndex3).sAusfText = Trim(sFeldInhalt)
				ALLG_ByteInString(sFeldInhalt, 0, 0, ptPosGrunddaten.tAluPlusFarben(iIndex).sTrennKz.y)
				SSKverweis(aSSK2Ptr).tVbFlg(iIndex2, iIndex3).sTrennKz = Trim(sFeldInhalt)
				SSKverweis(aSSK2Ptr).tVbFlg(iIndex2, iIndex3).bIstSonderPreis = ByteBuffer.ToInt16(ptPosGrunddaten.tAluPlusFarben(iIndex).iIstSonderpreis.y) = 1
				SSKverweis(aSSK2Ptr).tVbFlg(iIndex2, iIndex3).dSonderPreis = ByteBuffer.ToDouble(ptPosGrunddaten.tAluPlusFarben(iIndex).dSonderpreis.y)
			End If
			
			'---
			bFlg = True
			
			' Slots 105, 106, 109 and 110 fill iVbFlgGll and tVbFlgGll in the same group. The
			' column pattern differs from the block above: row 2 uses columns 1 and 3, and row 1
			' uses columns 2 and 3.
			Select Case iFarbPt
				Case 105
					iIndex2 = 2
					iIndex3 = 1
				Case 106
					iIndex2 = 2
					iIndex3 = 3
				Case 109
					iIndex2 = 1
					iIndex3 = 2
				Case 110
					iIndex2 = 1
					iIndex3 = 3
				Case Else
					bFlg = False
			End Select
			
			If bFlg = True Then	'Varbau mit Glaslasten, hier oesterreich
				
				ALLG_ByteInString(sFeldInhalt, 0, 0, ptPosGrunddaten.tAluPlusFarben(iIndex).sAusfTabNr.y)
				' Unlike the block above, every slot here stores its own number as well as its
				' colors.
				SSKverweis(aSSK2Ptr).iVbFlgGll(iIndex2, iIndex3) = CShort(StringTools.Val(sFeldInhalt))
				SSKverweis(aSSK2Ptr).tVbFlgGll(iIndex2, iIndex3).iBeschichtArt = ByteBuffer.ToInt16(ptPosGrunddaten.tAluPlusFarben(iIndex).iBeschichtungsArt.y)
				ALLG_ByteInString(sFeldInhalt, 0, 0, ptPosGrunddaten.tAluPlusFarben(iIndex).sBeschichter.y)
				SSKverweis(aSSK2Ptr).tVbFlgGll(iIndex2, iIndex3).sBeschichter = Trim(sFeldInhalt)
				ALLG_ByteInString(sFeldInhalt, 0, 0, ptPosGrunddaten.tAluPlusFarben(iIndex).sAusfPalette.y)
				SSKverweis(aSSK2Ptr).tVbFlgGll(iIndex2, iIndex3).sAusfPalette = Trim(sFeldInhalt)
				ALLG_ByteInString(sFeldInhalt, 0, 0, ptPosGrunddaten.tAluPlusFarben(iIndex).sAusfVariante.y)
				SSKverweis(aSSK2Ptr).tVbFlgGll(iIndex2, iIndex3).sAusfVariante = Trim(sFeldInhalt)
				ALLG_ByteInString(sFeldInhalt, 0, 0, ptPosGrunddaten.tAluPlusFarben(iIndex).sFarbKode.y)
				SSKverweis(aSSK2Ptr).tVbFlgGll(iIndex2, iIndex3).sFarbcode = Trim(sFeldInhalt)
				ALLG_ByteInString(sFeldInhalt, 0, 0, ptPosGrunddaten.tAluPlusFarben(iIndex).sAusfText.y)
				SSKverweis(aSSK2Ptr).tVbFlgGll(iIndex2, iIndex3).sAusfText = Trim(sFeldInhalt)
				ALLG_ByteInString(sFeldInhalt, 0, 0, ptPosGrunddaten.tAluPlusFarben(iIndex).sTrennKz.y)
				SSKverweis(aSSK2Ptr).tVbFlgGll(iIndex2, iIndex3).sTrennKz = Trim(sFeldInhalt)
				SSKverweis(aSSK2Ptr).tVbFlgGll(iIndex2, iIndex3).bIstSonderPreis = ByteBuffer.ToInt16(ptPosGrunddaten.tAluPlusFarben(iIndex).iIstSonderpreis.y) = 1
				SSKverweis(aSSK2Ptr).tVbFlgGll(iIndex2, iIndex3).dSonderPreis = ByteBuffer.ToDouble(ptPosGrunddaten.tAluPlusFarben(iIndex).dSonderpreis.y)
			End If
			' Do...Loop While runs the body once for each iIndex from 0 to 133.
			iIndex += 1
		Loop While iIndex <= 133
		
		' Roller colors are copied one to one, at index 0 to 13 in both the source and CSaftmerk,
		' with no slot mapping.
		iIndex = 0
		Do
			ALLG_ByteInString(sFeldInhalt, 0, 0, ptPosGrunddaten.tAluPlusRollFarben(iIndex).sAusfTabNr.y)
			CSaftmerk.iRollAusfuehrungStd(iIndex) = CShort(StringTools.Val(sFeldInhalt))
			CSaftmerk.tRollAusfFarben(iIndex).iBeschichtArt = ByteBuffer.ToInt16(ptPosGrunddaten.tAluPlusRollFarben(iIndex).iBeschichtungsArt.y)
			ALLG_ByteInString(sFeldInhalt, 0, 0, ptPosGrunddaten.tAluPlusRollFarben(iIndex).sBeschichter.y)
			CSaftmerk.tRollAusfFarben(iIndex).sBeschichter = Trim(sFeldInhalt)
			ALLG_ByteInString(sFeldInhalt, 0, 0, ptPosGrunddaten.tAluPlusRollFarben(iIndex).sAusfPalette.y)
			CSaftmerk.tRollAusfFarben(iIndex).sAusfPalette = Trim(sFeldInhalt)
			ALLG_ByteInString(sFeldInhalt, 0, 0, ptPosGrunddaten.tAluPlusRollFarben(iIndex).sAusfVariante.y)
			CSaftmerk.tRollAusfFarben(iIndex).sAusfVariante = Trim(sFeldInhalt)
			ALLG_ByteInString(sFeldInhalt, 0, 0, ptPosGrunddaten.tAluPlusRollFarben(iIndex).sFarbKode.y)
			CSaftmerk.tRollAusfFarben(iIndex).sFarbcode = Trim(sFeldInhalt)
			ALLG_ByteInString(sFeldInhalt, 0, 0, ptPosGrunddaten.tAluPlusRollFarben(iIndex).sAusfText.y)
			CSaftmerk.tRollAusfFarben(iIndex).sAusfText = Trim(sFeldInhalt)
			ALLG_ByteInString(sFeldInhalt, 0, 0, ptPosGrunddaten.tAluPlusRollFarben(iIndex).sTrennKz.y)
			CSaftmerk.tRollAusfFarben(iIndex).sTrennKz = Trim(sFeldInhalt)
			CSaftmerk.tRollAusfFarben(iIndex).bIstSonderPreis = ByteBuffer.ToInt16(ptPosGrunddaten.tAluPlusRollFarben(iIndex).iIstSonderpreis.y) = 1
			CSaftmerk.tRollAusfFarben(iIndex).dSonderPreis = ByteBuffer.ToDouble(ptPosGrunddaten.tAluPlusRollFarben(iIndex).dSonderpreis.y)
			iIndex += 1
		Loop While iIndex <= 13
		
		' *****************************************
		' Eigenschaften einlesen
		
		SSAz.iEigen = ByteBuffer.ToInt16(ptPosGrunddaten.iAnzEigenschaften.y)
		
		' ReDim Preserve sizes the property list to the record's count, and the loop fills it
		' 1-based, so index 0 is not filled. With a count of 0, the array keeps only index 0 and
		' the loop does not run.
		ReDim Preserve SSAeigen(SSAz.iEigen)
		Utility.Initialize(SSAeigen)
		
		' Target entry i comes from source element i-1, and the value field goes into sBez.
		For iIndex = 1 To SSAz.iEigen
			
			ALLG_ByteInString(sFeldInhalt, 0, 0, ptPosGrunddaten.tAluPlusEigenschaften(iIndex - 1).sKey.y)
			SSAeigen(iIndex).sKey = Trim(sFeldInhalt)
			ALLG_ByteInString(sFeldInhalt, 0, 0, ptPosGrunddaten.tAluPlusEigenschaften(iIndex - 1).sWert.y)
			SSAeigen(iIndex).sBez = Trim(sFeldInhalt)
		Next 
		' Runs only after the property list has been rebuilt, and its result becomes the current
		' block index.
		SSAz.iAktEgBl = SetzeAktuellenEigenschaftenBlock()
		
		SSAz.iGewicht = ByteBuffer.ToInt16(ptPosGrunddaten.iAnzGewichte.y)
		
		' Weights use the same resize and 1-based fill as the properties, and the decoded double
		' goes into dKgPreis.
		ReDim Preserve SSAgewicht(SSAz.iGewicht)
		Utility.Initialize(SSAgewicht)
		
		For iIndex = 1 To SSAz.iGewicht
			
			ALLG_ByteInString(sFeldInhalt, 0, 0, ptPosGrunddaten.tAluPlusGewichte(iIndex - 1).sKey.y)
			SSAgewicht(iIndex).sKey = Trim(sFeldInhalt)
			SSAgewicht(iIndex).dKgPreis = ByteBuffer.ToDouble(ptPosGrunddaten.tAluPlusGewichte(iIndex - 1).dWert.y)
		Next 
		
		' The three system-variant fields go into sAluPlusVar slots 0, 1 and 2, in record order.
		ALLG_ByteInString(sFeldInhalt, 0, 0, ptPosGrunddaten.sRahmensystemVariante.y)
		CSaftmerk.sAluPlusVar(0) = Trim(sFeldInhalt)
		ALLG_ByteInString(sFeldInhalt, 0, 0, ptPosGrunddaten.sFluegelsystemVariante.y)
		CSaftmerk.sAluPlusVar(1) = Trim(sFeldInhalt)
		ALLG_ByteInString(sFeldInhalt, 0, 0, ptPosGrunddaten.sFibsystemVariante.y)
		CSaftmerk.sAluPlusVar(2) = Trim(sFeldInhalt)
		
		iIndex = 0
		' Fifteen processing systems, index 0 to 14, are copied. Each matching iPtrBearbSys entry
		' is reset to 0, so no pointer from an earlier read is kept.
		Do
			
			ALLG_ByteInString(sFeldInhalt, 0, 0, ptPosGrunddaten.sAluPlusBearbSysteme(iIndex).y)
			CSaftmerk.sBearbSysteme(iIndex) = Trim(sFeldInhalt)
			CSaftmerk.iPtrBearbSys(iIndex) = 0
			iIndex += 1
		Loop While iIndex <= 14
		
		
		' Puts back the caller's error-line value saved on entry.
		csFehlerzeile = iFehlerzeileAlt
	End Sub
	
	
	''' <summary>
	''' Runs the systems service once and turns an ExchangeException from it into a recorded error,
	''' which is then evaluated. Other exception types are not caught here and go to the caller.
	''' </summary>
	Public Sub AUFT_ServiceGetEntwDuebSysteme()
		
		' Same save-and-set pattern for the error line as in the reading routine above.
		Dim iFehlerzeileAlt As Integer = csFehlerzeile
		csFehlerzeile = 6401058
		'Fehlerzeilen von 6401001-0600 sind reserviert für die Fehleraufnahmen in dieser Unterfunktion!
		
		Try
			Std2DGetEntwDuebsystemeService.Execute()
		Catch ex As ExchangeException
			' The exception message goes into the error entry, and the other arguments are fixed
			' for this call site.
			ALLG_FEHL_aufnehmen(2, 550, 0, ex.Message, 95, False)
			Dim iFehlerAuswertung As Int16 = 0
			' The evaluation receives a fresh zero variable, and its value afterwards is not used
			' here.
			ALLG_FEHL_auswerten(iFehlerAuswertung)
		End Try
		
		' Restores the caller's error-line value after the service call, whether or not an
		' ExchangeException occurred.
		csFehlerzeile = iFehlerzeileAlt
	End Sub
	
End Module
