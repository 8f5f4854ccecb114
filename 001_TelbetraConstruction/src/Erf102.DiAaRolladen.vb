' Decodes fixed-length records from a shared byte buffer into program arrays, and applies
' replacement rules from gtDiAa(0) to some system and connection values. The fill routines read at
' ptPkopf.zeiger and advance it by ptVkopf.lgtyp per record, so consecutive calls walk the buffer
' block by block. Each call must start with zeiger on its first record. Most fill routines raise a
' count and append, so entries occupy indexes 1..count and earlier entries are kept. The
' KDIP_DiAa_* routines set or clear bits in BSrollallg(1).iRolladenKz and call PRF_ZurueckSetzen
' and PRF_Setzen. Every routine saves csFehlerzeile, sets its own marker value and restores the
' caller's value on normal exit.
Imports Telbetra.Framework.Sonstige
Imports Telbetra.Construction.Text
Imports Telbetra.Construction.Types
Imports Telbetra.Construction.ByteBuffer

Partial Public Module Erf102

	''' <summary>
	''' Reads ten 2-byte values into a 5 x 2 grid, then skips the whole record by lgtyp rather than
	''' by the 20 bytes read.
	''' </summary>
	Public Sub KDIP_fuelleVugr(ByRef piVugr(,) As Short, ByRef pyPuffer As Byte(), ByRef ptVkopf As variablenheader, ByRef ptPkopf As pufferheader)
		Dim i, j As Short

		Dim iFehlerzeile As Integer = csFehlerzeile
		csFehlerzeile = 6017074

		Dim iZeiger As Short
		iZeiger = 0
		' The inner loop runs over i, so values 1..5 fill column j = 0 and values 6..10 fill
		' column j = 1. For example, the 7th value lands in piVugr(1, 1).
		For j = 0 To 1
			For i = 0 To 4
				iZeiger += 1
				' Offsets run zeiger + 1, + 3, … + 19. ALLG_ByteInInteger is given zeiger + 1,
				' while the Array.Copy calls below use zeiger itself as a zero-based index.
				piVugr(i, j) = ALLG_ByteInInteger(ptPkopf.zeiger + 1 + (iZeiger - 1) * 2, pyPuffer, True)
			Next i
		Next j
		ptPkopf.zeiger = ptPkopf.zeiger + ptVkopf.lgtyp
		csFehlerzeile = iFehlerzeile
	End Sub

	''' <summary>
	''' Appends ptDkopf.anzahl search-criteria records after the piAnz entries already present; with
	''' anzahl = 0 nothing changes and zeiger stays put.
	''' </summary>
	Public Sub KDIP_fuellePfSuchKrit(ByRef piAnz As Short, ByRef ptBS0pfupd() As Tpfostensuchkriterien, _
			ByRef pyPuffer As Byte(), ByRef ptDkopf As datenheader, ByRef ptVkopf As variablenheader, _
			ByRef ptPkopf As pufferheader)
		Dim i, j As Short
		Dim sTmp As String
		Dim iLen As Integer

		Dim iFehlerzeile As Integer = csFehlerzeile
		csFehlerzeile = 6017076

		sTmp = ""

		Dim tPfSuch(0) As Types.UMTpfostensuchkriterien
		Utility.Initialize(tPfSuch)
		' New Byte(iLen) allocates iLen + 1 bytes. Each Array.Copy needs lgtyp to fit that size,
		' and zeiger + lgtyp to stay within pyPuffer.
		iLen = tPfSuch(0).SizeOf()

		With ptDkopf
			For i = 1 To .anzahl
				' The scratch structure is rebuilt per record so that no field carries over from
				' the previous record.
				ReDim tPfSuch(0)
				Utility.Initialize(tPfSuch)

				Dim pyTemp As Byte() = New Byte(iLen) {}

				Array.Copy(pyPuffer, ptPkopf.zeiger, pyTemp, 0, ptVkopf.lgtyp)

				tPfSuch(0).Deserialize(pyTemp)

				piAnz = piAnz + 1

				' With piAnz = 3 and anzahl = 2 the records land at indexes 4 and 5, and the upper
				' bound ends at 5.
				ReDim Preserve ptBS0pfupd(piAnz)

				Utility.Initialize(ptBS0pfupd)

				ptBS0pfupd(piAnz).kz = StringTools.Chr(tPfSuch(0).kz)
				ptBS0pfupd(piAnz).pnr = ByteBuffer.ToInt16(tPfSuch(0).pnr.y)

				' Target slots are 1..4, while the deserialized source array is indexed 0..3,
				' hence j - 1.
				For j = 1 To 4
					ptBS0pfupd(piAnz).such(j).snr = ByteBuffer.ToInt16(tPfSuch(0).such(j - 1).snr.y)
					ptBS0pfupd(piAnz).such(j).lgrz = StringTools.Chr(tPfSuch(0).such(j - 1).lgrz)
					ptBS0pfupd(piAnz).such(j).rgrz = StringTools.Chr(tPfSuch(0).such(j - 1).rgrz)
				Next j

				ptPkopf.zeiger = ptPkopf.zeiger + ptVkopf.lgtyp
			Next i
		End With

		csFehlerzeile = iFehlerzeile

	End Sub

	''' <summary>
	''' Same append pattern as KDIP_fuellePfSuchKrit, converting the numeric fields, the text and
	''' the Single value of each record.
	''' </summary>
	Public Sub KDIP_fuelleKantetab(ByRef piAnz As Short, ByRef ptKantetab() As kanteneingabe, _
			ByRef pyPuffer As Byte(), ByRef ptDkopf As datenheader, ByRef ptVkopf As variablenheader, _
			ByRef ptPkopf As pufferheader)

		Dim i As Short
		Dim iLen As Integer
		Dim sTmp As String

		Dim iFehlerzeile As Integer = csFehlerzeile
		csFehlerzeile = 6017078

		sTmp = ""

		Dim tKante(0) As Types.UMkanteneingabe
		Utility.Initialize(tKante)
		iLen = tKante(0).SizeOf()

		With ptDkopf
			For i = 1 To .anzahl
				ReDim tKante(0)
				Utility.Initialize(tKante)

				Dim pyTemp As Byte() = New Byte(iLen) {}

				Array.Copy(pyPuffer, ptPkopf.zeiger, pyTemp, 0, ptVkopf.lgtyp)

				tKante(0).Deserialize(pyTemp)

				piAnz = piAnz + 1

				ReDim Preserve ptKantetab(piAnz)

				Utility.Initialize(ptKantetab)

				ptKantetab(piAnz).iBldrNr = ByteBuffer.ToInt16(tKante(0).iBldrNr.y)
				ptKantetab(piAnz).iEax = ByteBuffer.ToInt16(tKante(0).iEax.y)
				ptKantetab(piAnz).iEay = ByteBuffer.ToInt16(tKante(0).iEay.y)
				' The decoded text passes through sTmp, which is overwritten for every record.
				ALLG_ByteInString(sTmp, 0, 0, tKante(0).sEingabe.y)
				ptKantetab(piAnz).sEingabe = sTmp
				ptKantetab(piAnz).eWert = ByteBuffer.ToSingle(tKante(0).eWert.y)
				ptPkopf.zeiger = ptPkopf.zeiger + ptVkopf.lgtyp
			Next i
		End With

		csFehlerzeile = iFehlerzeile

	End Sub

	''' <summary>
	''' Same append pattern, keeping only iPnr and sLage per record.
	''' </summary>
	Public Sub KDIP_fuellePmff(ByRef piAnz As Short, ByRef ptBS0pmff() As TprsmachtbldFolge, _
			ByRef pyPuffer As Byte(), ByRef ptDkopf As datenheader, ByRef ptVkopf As variablenheader, _
			ByRef ptPkopf As pufferheader)
		Dim i As Short
		Dim iLen As Integer
		Dim sTmp As String

		Dim iFehlerzeile As Integer = csFehlerzeile
		csFehlerzeile = 6017080

		sTmp = ""

		Dim tFolge(0) As Types.UMTprsmachtbldFolge
		Utility.Initialize(tFolge)
		iLen = tFolge(0).SizeOf()

		With ptDkopf
			For i = 1 To .anzahl
				ReDim tFolge(0)
				Utility.Initialize(tFolge)

				Dim pyTemp As Byte() = New Byte(iLen) {}

				Array.Copy(pyPuffer, ptPkopf.zeiger, pyTemp, 0, ptVkopf.lgtyp)

				tFolge(0).Deserialize(pyTemp)

				piAnz = piAnz + 1

				ReDim Preserve ptBS0pmff(piAnz)

				Utility.Initialize(ptBS0pmff)

				ptBS0pmff(piAnz).iPnr = ByteBuffer.ToInt16(tFolge(0).iPnr.y)
				ptBS0pmff(piAnz).sLage = StringTools.Chr(tFolge(0).sLage)
				ptPkopf.zeiger = ptPkopf.zeiger + ptVkopf.lgtyp
			Next i
		End With

		csFehlerzeile = iFehlerzeile

	End Sub

	''' <summary>
	''' Appends to the global gtBerMass, with giAnzBerMass as its count, instead of a ByRef array.
	''' </summary>
	Sub KDIP_fuelleUmrissBerechnet(ByRef pyPuffer As Byte(), ByRef ptDkopf As datenheader, ByRef ptVkopf As variablenheader, ByRef ptPkopf As pufferheader)
		Dim i As Short
		Dim iLen As Integer
		Dim sTmp As String

		Dim iFehlerzeile As Integer = csFehlerzeile
		csFehlerzeile = 6017082

		sTmp = ""
		Dim tMasse(0) As Types.UMBerechneteMasse
		Utility.Initialize(tMasse)
		iLen = tMasse(0).SizeOf()
		With ptDkopf
			For i = 1 To .anzahl
				ReDim tMasse(0)
				Utility.Initialize(tMasse)

				Dim pyTemp As Byte() = New Byte(iLen) {}

				Array.Copy(pyPuffer, ptPkopf.zeiger, pyTemp, 0, ptVkopf.lgtyp)

				tMasse(0).Deserialize(pyTemp)

				giAnzBerMass = giAnzBerMass + 1

				ReDim Preserve gtBerMass(giAnzBerMass)

				Utility.Initialize(gtBerMass)

				gtBerMass(giAnzBerMass).sWas = StringTools.Chr(tMasse(0).sWas)

				gtBerMass(giAnzBerMass).iIdx = ByteBuffer.ToInt16(tMasse(0).iIdx.y)
				gtBerMass(giAnzBerMass).iBedingNr = ByteBuffer.ToInt16(tMasse(0).iBedingNr.y)
				ALLG_ByteInString(sTmp, 0, 0, tMasse(0).sBerechnetAus.y)

				' The trailing "*" is checked before RTrim. "A12*" gives bAusF3 = True and "A12",
				' but "A12*  " keeps the star, because its last character is a space.
				If Right(sTmp, 1) = "*" Then
					gtBerMass(giAnzBerMass).bAusF3 = True
					sTmp = Left(sTmp, Len(sTmp) - 1)
				End If

				gtBerMass(giAnzBerMass).sBerechnetAus = RTrim(sTmp)

				ptPkopf.zeiger = ptPkopf.zeiger + ptVkopf.lgtyp
			Next i
		End With
		csFehlerzeile = iFehlerzeile
	End Sub

	''' <summary>
	''' Gives consecutive start indexes to the mode entries 1..iModusEin. For iAnzI = 3, 0, 2 the
	''' results are iStartI = 1, unchanged, 4. Entries with iAnzI &lt;= 0 neither receive a start
	''' nor advance it.
	''' </summary>
	Public Sub KDIP_StartFModusSetzen()
		Dim ii As Short

		Dim iFehlerzeile As Integer = csFehlerzeile
		csFehlerzeile = 6017083

		Dim iStart As Short
		iStart = 1

		With BSkbz
			For ii = 1 To .iModusEin
				If BSfmodusein(ii).iAnzI > 0 Then
					BSfmodusein(ii).iStartI = iStart
					iStart = iStart + BSfmodusein(ii).iAnzI
				End If
			Next ii
		End With

		csFehlerzeile = iFehlerzeile

	End Sub

	''' <summary>
	''' Compares each entry's iVermBasis with that of its referenced system (iSysAusf &gt; 0 only).
	''' The J list is checked first, then the F list, independently of the J result.
	''' </summary>
	Public Sub KDIP_VermassungsbasisJF()

		Dim ii As Short

		Dim iFehlerzeile As Integer = csFehlerzeile
		csFehlerzeile = 6017084

		For ii = 1 To BSallgJ(0).iEin
			If BSeinJ(ii).iSysAusf > 0 Then
				If SSJsysausf(BSeinJ(ii).iSysAusf).iVermBasis <> BSeinJ(ii).iVermBasis Then
					' On the first mismatch the error is recorded and evaluated, then the list
					' count is set to 0. Later loops bounded by iEin see an empty list, and the
					' remaining entries are not checked.
					ALLG_FEHL_aufnehmen(2, 400, 0, "", 1550, False)
					ALLG_FEHL_auswerten(0)
					BSallgJ(0).iEin = 0
					Exit For
				End If
			End If
		Next ii
		For ii = 1 To BSallgF(0).iEin
			If BSeinF(ii).iSysAusf > 0 Then
				If SSFsysausf(BSeinF(ii).iSysAusf).iVermBasis <> BSeinF(ii).iVermBasis Then
					ALLG_FEHL_aufnehmen(2, 400, 0, "", 1551, False)
					ALLG_FEHL_auswerten(0)
					BSallgF(0).iEin = 0
					Exit For
				End If
			End If
		Next ii

		csFehlerzeile = iFehlerzeile

	End Sub

	''' <summary>
	''' One record per call: the first two characters name the field, and the rest is appended.
	''' Records with rest "AB" and then "CD" for the same field give "ABCD".
	''' </summary>
	Sub KDIP_fuelleBesBlob(ByRef pyPuffer As Byte(), ByRef ptDkopf As datenheader, ByRef ptVkopf As variablenheader, ByRef ptPkopf As pufferheader)
		Dim iFeldNr As Short
		Dim sTmp As String

		Dim iFehlerzeile As Integer = csFehlerzeile
		csFehlerzeile = 6017086

		sTmp = ""
		ALLG_ByteInString(False, False, sTmp, ptPkopf.zeiger + 1, ptVkopf.lgtyp, pyPuffer, 0, True)
		iFeldNr = StringTools.GetInt16(Left(sTmp, 2))
		BSfeldupd(iFeldNr).sBesBlob = BSfeldupd(iFeldNr).sBesBlob & Mid(sTmp, 3)
		If BSfeldupd(iFeldNr).bptr > 0 Then
			' The clear happens after the append, so for a fitting whose bNeu is False each
			' record's text is discarded again.
			If Not BSbeschlag(BSfeldupd(iFeldNr).bptr).bNeu Then
				BSfeldupd(iFeldNr).sBesBlob = ""	'not expected in modification
			End If
		End If
		ptPkopf.zeiger = ptPkopf.zeiger + ptVkopf.lgtyp
		csFehlerzeile = iFehlerzeile
	End Sub

	''' <summary>
	''' Appends change records to BSprfch, with BSz.iPrfCh as its count. All six iId slots are
	''' copied index for index (0..5), without the shift used for the search criteria.
	''' </summary>
	Public Sub KDIP_fuellePrfAendModus(ByRef pyPuffer As Byte(), ByRef ptDkopf As datenheader, ByRef ptVkopf As variablenheader, ByRef ptPkopf As pufferheader)
		Dim i, j As Short
		Dim iLen As Integer

		Dim iFehlerzeile As Integer = csFehlerzeile
		csFehlerzeile = 6017088

		Dim tPrfCh(0) As Types.UMTprfchange
		Utility.Initialize(tPrfCh)
		iLen = tPrfCh(0).SizeOf()

		With ptDkopf

			For i = 1 To .anzahl
				ReDim tPrfCh(0)
				Utility.Initialize(tPrfCh)

				Dim pyTemp As Byte() = New Byte(iLen) {}

				Array.Copy(pyPuffer, ptPkopf.zeiger, pyTemp, 0, ptVkopf.lgtyp)

				tPrfCh(0).Deserialize(pyTemp)

				BSz.iPrfCh = BSz.iPrfCh + 1

				ReDim Preserve BSprfch(BSz.iPrfCh)

				Utility.Initialize(BSprfch)

				BSprfch(BSz.iPrfCh).bFrei = False
				BSprfch(BSz.iPrfCh).iWas = ByteBuffer.ToInt16(tPrfCh(0).iWas.y)
				BSprfch(BSz.iPrfCh).iChanged = ByteBuffer.ToInt16(tPrfCh(0).iChanged.y)

				For j = 0 To 5
					BSprfch(BSz.iPrfCh).iId(j) = ByteBuffer.ToInt16(tPrfCh(0).iId(j).y)
				Next

				ptPkopf.zeiger = ptPkopf.zeiger + ptVkopf.lgtyp
			Next i
		End With

		csFehlerzeile = iFehlerzeile

	End Sub

	''' <summary>
	''' Handles exactly one record per call, with no anzahl loop. Characters 1–2, 3–4 and 5–6 give a
	''' packed variant value and the lengths used for the two sketch strings.
	''' </summary>
	Sub KDIP_fuelleFuellSkz(ByRef pyPuffer As Byte(), ByRef ptDkopf As datenheader, ByRef ptVkopf As variablenheader, ByRef ptPkopf As pufferheader)
		Dim sTmp As String
		Dim iFVar As Short
		Dim iJpgA, iJpgI As Short

		Dim iFehlerzeile As Integer = csFehlerzeile
		csFehlerzeile = 6017090
		sTmp = ""
		BSz.iFuellSkz = BSz.iFuellSkz + 1
		ReDim Preserve BSfuellskz(BSz.iFuellSkz)
		Utility.Initialize(BSfuellskz)
		BSfuellskz(BSz.iFuellSkz).bBelegt = True

		ALLG_ByteInString(False, False, sTmp, ptPkopf.zeiger + 1, ptVkopf.lgtyp, pyPuffer, 0, True)
		iFVar = StringTools.GetInt16(Left(sTmp, 2))
		iJpgA = StringTools.GetInt16(Mid(sTmp, 3, 2))
		iJpgI = StringTools.GetInt16(Mid(sTmp, 5, 2))

		' The packed value splits by decimal place value: 10203 gives variant 1, outer 2, inner 3.
		' As a Short it cannot exceed 32767, so a positive value yields a variant of at most 3.
		BSfuellskz(BSz.iFuellSkz).iFuellVariante = iFVar \ 10000
		iFVar = iFVar - BSfuellskz(BSz.iFuellSkz).iFuellVariante * 10000

		BSfuellskz(BSz.iFuellSkz).iJpgAussen = iFVar \ 100
		iFVar = iFVar - BSfuellskz(BSz.iFuellSkz).iJpgAussen * 100
		BSfuellskz(BSz.iFuellSkz).iJpgInnen = iFVar

		If iJpgA > 0 Then
			' The outer sketch is the iJpgA characters from character 7 on.
			BSfuellskz(BSz.iFuellSkz).sSkizzeAussen = Mid(sTmp, 7, iJpgA)
		Else
			BSfuellskz(BSz.iFuellSkz).sSkizzeAussen = ""
		End If

		If iJpgI > 0 Then
			' The inner sketch takes everything from 7 + iJpgA to the end of sTmp. iJpgI only
			' decides whether it is taken, not its length. With iJpgA = 5 the outer sketch is
			' characters 7–11 and the inner one starts at 12.
			BSfuellskz(BSz.iFuellSkz).sSkizzeInnen = Mid(sTmp, 7 + iJpgA)
		Else
			BSfuellskz(BSz.iFuellSkz).sSkizzeInnen = ""
		End If

		ptPkopf.zeiger = ptPkopf.zeiger + ptVkopf.lgtyp

		csFehlerzeile = iFehlerzeile
	End Sub

	''' <summary>
	''' Applies replacement slot 17. Unlike the other KDIP_DiAa_* routines, pbAuswerten starts True
	''' here and turns False only when the replacement equals the rolladen value.
	''' </summary>
	Sub KDIP_DiAa_RolladenSystem(ByRef psSystem As String, ByRef pbAuswerten As Boolean)
		Dim bErsetze As Boolean

		Dim iFehlerzeile As Integer = csFehlerzeile
		csFehlerzeile = 6017092

		pbAuswerten = True

		bErsetze = False

		If gtDiAa(0).bErsetze(17) Then
			' Only the first set bit in the order &H20, &H8, &H4, &H1 is evaluated. With flags
			' &H28, the unconditional &H20 branch wins and sVon is never compared.
			If (gtDiAa(0).iFlag(17) And &H20) > 0 Then
				bErsetze = True
			ElseIf (gtDiAa(0).iFlag(17) And &H8) > 0 Then
				If Trim(psSystem) = gtDiAa(0).sVon(17) Then
					bErsetze = True
				End If
			ElseIf (gtDiAa(0).iFlag(17) And &H4) > 0 Then
				'Meldung wenn eine Auswahl getroffen erfolgt
				If (BSrollallg(1).iRolladenKz And 1) = 0 Then
					bErsetze = True
				End If
			ElseIf (gtDiAa(0).iFlag(17) And &H1) > 0 Then
				If (BSrollallg(1).iRolladenKz And 1) = 0 Then	'Kein rolladensystem gewählt
					If Trim(psSystem) = gtDiAa(0).sVon(17) Then
						bErsetze = True
					End If
				End If
			End If
			If bErsetze = True Then
				psSystem = gtDiAa(0).sNach(17)
				' &H40 is not among the bits tested above, so setting it does not change which
				' branch a later call takes.
				gtDiAa(0).iFlag(17) = gtDiAa(0).iFlag(17) Or &H40
				If psSystem = Trim(CSaftmerk.rolladen.Value) Then pbAuswerten = False

				Dim prf(5) As Short
				Dim temp As Short

				' The mask totals 19231 and clears bits 0–4, 8, 9, 11 and 14. Because bits 1 and 3
				' are included, this also drops the bits that KDIP_DiAa_KastenSystem and
				' KDIP_DiAa_PanzerSystem test.
				temp = 31			'Rails allgemeine Prf
				temp = temp Or 256		'Roll allgemeine Prf
				temp = temp Or 512		'Rollanlage
				temp = temp Or 2048		'Lammelengröße
				temp = temp Or 16384		'Wickler Schrägstellung

				BSrollallg(1).iRolladenKz = BSrollallg(1).iRolladenKz And (Not temp)

				If (psSystem <> Trim(CSaftmerk.rolladen.Value)) Then
					BSrollallg(1).iRolladenKz = BSrollallg(1).iRolladenKz Or &H1
				End If

				' The reset mask totals 974. The reset runs before PRF_Setzen with the zeroed
				' six-element prf array.
				temp = 78	'Antrieb, Arbeitshöhe, Wickler Höhe
				temp = temp Or 128 'Rollanlage Führungsschiene
				temp = temp Or 256 'Rollanlage verlegung
				temp = temp Or 512 'Lammelnlange
				'Hier müssen alle Prf zum System wieder neu gesetzt werden 

				PRF_ZurueckSetzen(7, prf, temp)
				PRF_Setzen(7, prf, 1, 0, False)

			End If
		End If

		csFehlerzeile = iFehlerzeile

	End Sub

	''' <summary>
	''' Same decision scheme for slot 20, keyed on bit &amp;H2 of iRolladenKz. pbAuswerten becomes
	''' True only when a replacement happens.
	''' </summary>
	Sub KDIP_DiAa_KastenSystem(ByRef psSystem As String, ByRef pbAuswerten As Boolean)
		Dim bErsetze As Boolean
		Dim temp As Short

		Dim iFehlerzeile As Integer = csFehlerzeile
		csFehlerzeile = 6017094

		pbAuswerten = False

		bErsetze = False

		If gtDiAa(0).bErsetze(20) Then
			If (gtDiAa(0).iFlag(20) And &H20) > 0 Then
				bErsetze = True
			ElseIf (gtDiAa(0).iFlag(20) And &H8) > 0 Then
				If Trim(psSystem) = gtDiAa(0).sVon(20) Then
					bErsetze = True
				End If
			ElseIf (gtDiAa(0).iFlag(20) And &H4) > 0 Then
				If (BSrollallg(1).iRolladenKz And 2) = 0 Then	'Heimsystem erf.
					bErsetze = True
				End If
			ElseIf (gtDiAa(0).iFlag(20) And &H1) > 0 Then
				If ((BSrollallg(1).iRolladenKz And 2) = 0) And (Trim(psSystem) = gtDiAa(0).sVon(20)) Then
					bErsetze = True
				End If
			End If
			If bErsetze = True Then
				pbAuswerten = True
				psSystem = gtDiAa(0).sNach(20)

				' 2054 = &H800 + &H4 + &H2, so those three bits are cleared before &H2 is set
				' again for a system that differs from sKastenSystem.
				temp = 2054

				BSrollallg(1).iRolladenKz = BSrollallg(1).iRolladenKz And (Not temp)

				If (psSystem <> Trim(CSaftmerk.sKastenSystem.Value)) Then
					BSrollallg(1).iRolladenKz = BSrollallg(1).iRolladenKz Or &H2
				End If
				Dim prf(5) As Short

				PRF_ZurueckSetzen(7, prf, 8)
				PRF_Setzen(7, prf, 2, 0, False)
			End If
		End If

		csFehlerzeile = iFehlerzeile

	End Sub

	''' <summary>
	''' Same scheme for slot 21, keyed on bit &amp;H8. Only that bit is touched: it is cleared when
	''' the new value equals sPanzerSystem and set otherwise.
	''' </summary>
	Sub KDIP_DiAa_PanzerSystem(ByRef psSystem As String, ByRef pbAuswerten As Boolean)
		Dim bErsetze As Boolean

		Dim iFehlerzeile As Integer = csFehlerzeile
		csFehlerzeile = 6017096

		pbAuswerten = False

		bErsetze = False

		If gtDiAa(0).bErsetze(21) Then
			If (gtDiAa(0).iFlag(21) And &H20) > 0 Then
				bErsetze = True
			ElseIf (gtDiAa(0).iFlag(21) And &H8) > 0 Then
				If Trim(psSystem) = gtDiAa(0).sVon(21) Then
					bErsetze = True
				End If
			ElseIf (gtDiAa(0).iFlag(21) And &H4) > 0 Then
				If (BSrollallg(1).iRolladenKz And &H8) = 0 Then	'Panzersystem erforderlich
					bErsetze = True
				End If
			ElseIf (gtDiAa(0).iFlag(21) And &H1) > 0 Then
				If ((BSrollallg(1).iRolladenKz And &H8) = 0) And (Trim(psSystem) = gtDiAa(0).sVon(21)) Then
					bErsetze = True
				End If
			End If

			If bErsetze = True Then
				pbAuswerten = True
				psSystem = gtDiAa(0).sNach(21)

				If (psSystem = Trim(CSaftmerk.sPanzerSystem.Value)) Then
					BSrollallg(1).iRolladenKz = BSrollallg(1).iRolladenKz And (Not &H8)
				Else
					BSrollallg(1).iRolladenKz = BSrollallg(1).iRolladenKz Or &H8
				End If

				Dim prf(5) As Short

				PRF_ZurueckSetzen(7, prf, 64)
				PRF_Setzen(7, prf, 4, 0, False)
			End If
		End If

		csFehlerzeile = iFehlerzeile

	End Sub


	''' <summary>
	''' Same scheme for slot 18, keyed on bit &amp;H20. It calls PRF_Setzen without a preceding
	''' PRF_ZurueckSetzen, unlike the other three routines.
	''' </summary>
	Sub KDIP_DiAa_AnsOben(ByRef psAnschluss As String, ByRef pbAuswerten As Boolean)
		Dim bErsetze As Boolean

		Dim iFehlerzeile As Integer = csFehlerzeile
		csFehlerzeile = 6017098

		pbAuswerten = False

		bErsetze = False

		If gtDiAa(0).bErsetze(18) Then
			If (gtDiAa(0).iFlag(18) And &H20) > 0 Then
				bErsetze = True
			ElseIf (gtDiAa(0).iFlag(18) And &H8) > 0 Then
				If Trim(psAnschluss) = gtDiAa(0).sVon(18) Then
					bErsetze = True
				End If
			ElseIf (gtDiAa(0).iFlag(18) And &H4) > 0 Then
				If (BSrollallg(1).iRolladenKz And &H20) = 0 Then	'Ansc.o erforderlich
					bErsetze = True
				End If
			ElseIf (gtDiAa(0).iFlag(18) And &H1) > 0 Then
				If ((BSrollallg(1).iRolladenKz And &H20) = 0) And (Trim(psAnschluss) = gtDiAa(0).sVon(18)) Then
					bErsetze = True
				End If
			End If
			If bErsetze = True Then
				pbAuswerten = True
				' This writes slot 17's flags, not slot 18's. KDIP_DiAa_RolladenSystem does not
				' test &H80, so its branch choice is unaffected.
				gtDiAa(0).iFlag(17) = gtDiAa(0).iFlag(17) Or &H80	'Flg. für Auswahlliste unterdrücken
				psAnschluss = gtDiAa(0).sNach(18)

				If psAnschluss = Trim(CSaftmerk.rollanoben.Value) Then
					BSrollallg(1).iRolladenKz = BSrollallg(1).iRolladenKz And (Not &H20)
				Else
					BSrollallg(1).iRolladenKz = BSrollallg(1).iRolladenKz Or &H20
				End If

				Dim prf(5) As Short

				PRF_Setzen(7, prf, 16, 0, False)
			End If
		End If

		csFehlerzeile = iFehlerzeile

	End Sub

End Module
