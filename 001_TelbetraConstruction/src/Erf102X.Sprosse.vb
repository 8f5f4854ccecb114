' Reads a block of fixed-length glazing-bar records from a byte buffer and appends each usable one
' to the global `BSsprbenutzer` list, converting raw bytes into the in-memory types. Records are
' read at `ptPkopf.zeiger`, one every `ptVkopf.lgtyp` bytes, `ptDkopf.anzahl` times. The pointer
' is left just past the block. For each of the two bar directions, the stored variant is mapped
' through either the wood tables (`STDH_`/`SSH`) or the other tables (`STDK_`/`SSK`), depending on
' the material. The chosen tables then supply defaults for width, profile and corner connections.
' Each accepted entry is chained to the previous one through `zptr`/`wptr`.
Imports Telbetra.Construction.Text
Imports Telbetra.Construction.Types
Imports Telbetra.Construction.Text.StringTools

Partial Public Module Erf102X


	Public Sub KDIPX_fuelleSprosse(ByRef pyPuffer As Byte(), ByRef ptDkopf As datenheader, ByRef ptVkopf As variablenheader, ByRef ptPkopf As pufferheader)

		' The global marker is saved and set for the duration of the call; it is restored just
		' before the end so the caller gets its own value back.
		Dim lErrSave As Int32 = csFehlerzeile
		csFehlerzeile = 6033004

		Dim iLauf As Int16
		Dim x As Int16
		Dim iVariante As Int16
		Dim iZaehler As Int16
		Dim lKey As Int16
		Dim sTypeingabe As Int16
		Dim iKomp As Int16
		Dim iu As Int16
		Dim i As Int16
		Dim fMerk As Single
		Dim fBreite As Single
		Dim sEck As [String] = String.Empty
		Dim sTemp As [String] = String.Empty
		Dim SpersA(0) As UMsprosseX ' S_Struktur zur Übergabe im Rahmen Erw. Dateimodell
		Utility.Initialize(Of UMsprosseX)(SpersA)

		Dim LSpersA As Int32
		Dim bKennerm As Boolean

		' One more byte than this size is allocated per record below, because a VB array bound is
		' the upper index; `ptVkopf.lgtyp` must not exceed that length or `BlockCopy` throws.
		LSpersA = SpersA(0).SizeOf()

		' Chooses between the two table families for the whole call.
		bKennerm = CSaftmerk.material.IsWoodOrWoodAluminum

		For iLauf = 1 To ptDkopf.anzahl
			' The struct is rebuilt for every record so that no field from the previous record
			' leaks into the next one.
			ReDim SpersA(0)
			Utility.Initialize(Of UMsprosseX)(SpersA)
			Dim yBuffer = New Byte(LSpersA) {}
			Buffer.BlockCopy(pyPuffer, ptPkopf.zeiger, yBuffer, 0, ptVkopf.lgtyp)
			SpersA(0).Deserialize(yBuffer)

			sTypeingabe = ByteBuffer.ToInt16(SpersA(0).typeingabe.y)
			' Records with a negative input type are skipped entirely, but the read pointer still
			' advances at the end of the loop.
			If sTypeingabe >= 0 Then
				BSz.sprben = BSz.sprben + 1
				ReDim Preserve BSsprbenutzer(BSz.sprben)
				Utility.Initialize(Of Tsprossebenutzer)(BSsprbenutzer)
				BSsprbenutzer(BSz.sprben).daten.kz = Chr(SpersA(0).kz)
				' Values above 10000 carry a flag: for example, 10003 sets bit 1 of `jz` and
				' stores type 3.
				If sTypeingabe > 10000 Then
					sTypeingabe = sTypeingabe - 10000
					ALLG_SetzeBit(BSsprbenutzer(BSz.sprben).daten.jz, 1, 1)
				End If
				BSsprbenutzer(BSz.sprben).daten.typeingabe = sTypeingabe

				sTemp = AsciiToWideChar(SpersA(0).mitfeld.y)
				BSsprbenutzer(BSz.sprben).daten.mitfeld = sTemp
				BSsprbenutzer(BSz.sprben).daten.ezlage.bezug = Chr(SpersA(0).ezlage.bezug)
				BSsprbenutzer(BSz.sprben).daten.ezlage.schnittbogen = Chr(SpersA(0).ezlage.schnittbogen)
				BSsprbenutzer(BSz.sprben).daten.ezlage.ecke1 = ByteBuffer.ToInt16(SpersA(0).ezlage.ecke1.y)
				BSsprbenutzer(BSz.sprben).daten.ezlage.ecke2 = ByteBuffer.ToInt16(SpersA(0).ezlage.ecke2.y)
				BSsprbenutzer(BSz.sprben).daten.ezlage.seite1 = ByteBuffer.ToInt16(SpersA(0).ezlage.seite1.y)
				BSsprbenutzer(BSz.sprben).daten.ezlage.seite2 = ByteBuffer.ToInt16(SpersA(0).ezlage.seite2.y)
				BSsprbenutzer(BSz.sprben).daten.ezlage.vonseite = ByteBuffer.ToInt16(SpersA(0).ezlage.vonseite.y)
				BSsprbenutzer(BSz.sprben).daten.ezlage.lage1 = Chr(SpersA(0).ezlage.lage1)
				BSsprbenutzer(BSz.sprben).daten.ezlage.lage2 = Chr(SpersA(0).ezlage.lage2)
				BSsprbenutzer(BSz.sprben).daten.ezlage.stich = Chr(SpersA(0).ezlage.stich)
				For i = 1 To 3
					sTemp = OemToWideChar(SpersA(0).mass(i - 1).y)
					BSsprbenutzer(BSz.sprben).daten.mass(i) = sTemp
				Next
				For i = 1 To 2
					BSsprbenutzer(BSz.sprben).tPos(i).iWas = ByteBuffer.ToInt16(SpersA(0).tPos(i - 1).iWas.y)
					iu = ByteBuffer.ToInt16(SpersA(0).tPos(i - 1).iWasNr.y)
					' A stored 0 is read as 1 before it is turned into a character, so every index
					' character is at least `Chr(1)`.
					If iu = 0 Then
						iu = 1 ' wg. alten Daten mit ZEHexe-Startwert = 0
					End If
					BSsprbenutzer(BSz.sprben).tPos(i).sWasNr = Chr(iu)
					BSsprbenutzer(BSz.sprben).tPos(i).iWasBer = ByteBuffer.ToInt16(SpersA(0).tPos(i - 1).iWasBer.y)
					iu = ByteBuffer.ToInt16(SpersA(0).tPos(i - 1).iWasBerNr.y)
					If iu = 0 Then
						iu = 1 ' wg. alten Daten mit ZEHexe-Startwert = 0
					End If
					BSsprbenutzer(BSz.sprben).tPos(i).sWasBerNr = Chr(iu)
					BSsprbenutzer(BSz.sprben).tPos(i).iSnr = ByteBuffer.ToInt16(SpersA(0).tPos(i - 1).iSnr.y)
					iu = ByteBuffer.ToInt16(SpersA(0).tPos(i - 1).iSnrNr.y)
					If iu = 0 Then
						iu = 1 ' wg. alten Daten mit ZEHexe-Startwert = 0
					End If
					BSsprbenutzer(BSz.sprben).tPos(i).sSnrNr = Chr(iu)
					BSsprbenutzer(BSz.sprben).tPos(i).eRelAbst = ByteBuffer.ToSingle(SpersA(0).tPos(i - 1).eRelAbst.y)
					BSsprbenutzer(BSz.sprben).iSitz(i) = ByteBuffer.ToInt16(SpersA(0).iSitz(i - 1).y)
					BSsprbenutzer(BSz.sprben).iFarbNr(i) = ByteBuffer.ToInt16(SpersA(0).iFarbNr(i - 1).y)
				Next i
				sTemp = OemToWideChar(SpersA(0).segmanz.y)
				BSsprbenutzer(BSz.sprben).daten.segmanz = sTemp
				sTemp = OemToWideChar(SpersA(0).segmbreite.y)
				BSsprbenutzer(BSz.sprben).daten.segmbreite = sTemp
				'Anzahl:
				BSsprbenutzer(BSz.sprben).daten.anzahl(1) = ByteBuffer.ToInt16(SpersA(0).anzahl(0).y)
				' A first count of 0 is raised to 1 unless the input type is 500; only type 500
				' can keep a zero first count.
				If Not (BSsprbenutzer(BSz.sprben).daten.typeingabe = 500) And (BSsprbenutzer(BSz.sprben).daten.anzahl(1) = 0) Then BSsprbenutzer(BSz.sprben).daten.anzahl(1) = 1

				BSsprbenutzer(BSz.sprben).daten.anzahl(2) = ByteBuffer.ToInt16(SpersA(0).anzahl(1).y)

				sTemp = AsciiToWideChar(SpersA(0).feld.y)
				BSsprbenutzer(BSz.sprben).feld = sTemp
				sTemp = AsciiToWideChar(SpersA(0).flgid.y)
				BSsprbenutzer(BSz.sprben).flgid = sTemp
				iu = ByteBuffer.ToInt16(SpersA(0).iSeite1Nr.y)
				If iu = 0 Then
					iu = 1 ' wg. alten Daten mit ZEHexe-Startwert = 0
				End If
				BSsprbenutzer(BSz.sprben).daten.sSeite1Nr = Chr(iu)
				iu = ByteBuffer.ToInt16(SpersA(0).iSeite2Nr.y)
				If iu = 0 Then
					iu = 1 ' wg. alten Daten mit ZEHexe-Startwert = 0
				End If
				BSsprbenutzer(BSz.sprben).daten.sSeite2Nr = Chr(iu)
				iu = ByteBuffer.ToInt16(SpersA(0).iEcke1Nr.y)
				If iu = 0 Then
					iu = 1 ' wg. alten Daten mit ZEHexe-Startwert = 0
				End If
				BSsprbenutzer(BSz.sprben).daten.sEcke1Nr = Chr(iu)
				iu = ByteBuffer.ToInt16(SpersA(0).iEcke2Nr.y)
				If iu = 0 Then
					iu = 1 ' wg. alten Daten mit ZEHexe-Startwert = 0
				End If
				BSsprbenutzer(BSz.sprben).daten.sEcke2Nr = Chr(iu)
				iu = ByteBuffer.ToInt16(SpersA(0).iVonseiteNr.y)
				If iu = 0 Then
					iu = 1 ' wg. alten Daten mit ZEHexe-Startwert = 0
				End If
				BSsprbenutzer(BSz.sprben).daten.sVonseiteNr = Chr(iu)

				' Handles both bar directions; a direction with a count of 0 gets variant -1.
				For i = 1 To 2
					If BSsprbenutzer(BSz.sprben).daten.anzahl(i) > 0 Then
						' Bit 64 of `merkmal7` selects the record format: set means the variant is
						' a binary Int16, clear means it is text parsed with `Val`.
						If (Asc_C(CSaftmerk.merkmal7) And 64) > 0 Then
							iVariante = ByteBuffer.ToInt16(SpersA(0).variante(i - 1).y)
						Else
							sTemp = OemToWideChar(SpersA(0).variante(i - 1).y, False)
							iVariante = Val(sTemp)
						End If
					Else
						iVariante = -1
					End If
					' Receives the raw variant number before it is mapped to a table index below.
					KDIP_DiAa_SprossenVariante(bKennerm, BSz.sprben, iVariante, i, sTypeingabe, False)
					If bKennerm Then
						BSsprbenutzer(BSz.sprben).daten.variante(i) = STDH_sprossenvariante(iVariante)
						VARH_SetzeStandard_SprBenutzer(BSz.sprben)
					Else
						BSsprbenutzer(BSz.sprben).daten.variante(i) = STDK_Sprossenvariante(iVariante)
						If (SSKsprvar(BSsprbenutzer(BSz.sprben).daten.variante(i)).iWiener > 0) Then
							' `fMerk` is not reset per record or direction; it keeps the last
							' `eMass` seen in this call (0 until one is seen) and is used as the
							' fallback width for type "6" below.
							fMerk = SSKsprvar(BSsprbenutzer(BSz.sprben).daten.variante(i)).eMass
						End If
					End If
					iVariante = BSsprbenutzer(BSz.sprben).daten.variante(i)
					' Width, profile, corner connections and chaining are handled only when the
					' mapping gave a positive variant.
					If iVariante > 0 Then
						fBreite = ByteBuffer.ToSingle(SpersA(0).breite(i - 1).y)
						sTemp = OemToWideChar(SpersA(0).profnr(i - 1).y)
						If bKennerm Then
							BSsprbenutzer(BSz.sprben).daten.qptr(i) = Val(sTemp)
							' A negative stored width means "derive it from the variant": for type
							' "6", the width comes from the glass-product Wiener lookup, then the
							' in-range `qptr` entry of `gtSpr6`, then the variant's Wiener entry.
							' Other types use the variant's own width.
							If fBreite < 0 Then
								If SSHsprvar(iVariante).typ = "6" Then
									' neu für Putzspros
									If gbGlasProdukt Then
										BSsprbenutzer(BSz.sprben).daten.breite(i) = FLLG_HoleBreiteWiener(SSHspr456(SSHsprvar(iVariante).ptr).wiener, "")
									ElseIf (BSsprbenutzer(BSz.sprben).daten.qptr(i) > 0) And (BSsprbenutzer(BSz.sprben).daten.qptr(i) <= giAnz6) Then
										BSsprbenutzer(BSz.sprben).daten.breite(i) = gtSpr6(BSsprbenutzer(BSz.sprben).daten.qptr(i)).iBreite
									ElseIf SSHspr456(SSHsprvar(iVariante).ptr).wiener > 0 Then
										BSsprbenutzer(BSz.sprben).daten.breite(i) = gtSpr6(SSHspr456(SSHsprvar(iVariante).ptr).wiener).iBreite
									End If
								Else
									BSsprbenutzer(BSz.sprben).daten.breite(i) = SSHsprvar(iVariante).breite
								End If
							Else
								BSsprbenutzer(BSz.sprben).daten.breite(i) = fBreite
							End If
						Else
							If (SSKsprvar(iVariante).sTyp = "6") Then
								BSsprbenutzer(BSz.sprben).daten.qptr(i) = Val(sTemp)
								If (BSsprbenutzer(BSz.sprben).daten.qptr(i) > 0) And (BSsprbenutzer(BSz.sprben).daten.qptr(i) <= giAnz6) Then
									BSsprbenutzer(BSz.sprben).daten.breite(i) = gtSpr6(BSsprbenutzer(BSz.sprben).daten.qptr(i)).iBreite
								Else
									BSsprbenutzer(BSz.sprben).daten.breite(i) = fMerk
								End If
							Else
								' A profile text that compares at or below an equal-length run of
								' spaces counts as blank, and the variant's first standard profile
								' is used instead of a lookup.
								If (sTemp <= Space(Len(sTemp))) Then
									BSsprbenutzer(BSz.sprben).daten.qptr(i) = SSKsprvar(iVariante).iStdPtr(1)
								Else
									BSsprbenutzer(BSz.sprben).daten.qptr(i) = STDK_Hauptprofil(Trim(sTemp), True, "")
								End If
								' With no profile found, `qptr` stays at 0 or below and the width
								' is left unchanged.
								If BSsprbenutzer(BSz.sprben).daten.qptr(i) > 0 Then BSsprbenutzer(BSz.sprben).daten.breite(i) = SSKhp(SSKhpv(BSsprbenutzer(BSz.sprben).daten.qptr(i)).iPtrHP).eBreite
							End If
							' Extended format: each end (`iZaehler`) has three corner slots (`x`).
							' A blank slot takes the variant's default connection. Otherwise bit
							' `x-1` of `iKomp` appends "V", so `iKomp` = 5 marks slots 1 and 3.
							If (Asc_C(CSaftmerk.merkmal7) And 64) > 0 Then
								For iZaehler = 1 To 2
									sTemp = OemToWideChar(SpersA(0).eckvb(i - 1, iZaehler - 1).y)
									iKomp = Val(sTemp)
									For x = 1 To 3
										sTemp = OemToWideChar(SpersA(0).sEckvb(i - 1, iZaehler - 1, x - 1).y)
										If (sTemp <= Space(Len(sTemp))) Then
											lKey = SSKsprvar(iVariante).yEckPtr(1, iZaehler, 1, x)
											If lKey > 0 Then
												sEck = STDK_Eckverb_Get(lKey, 1)
											End If
										Else
											sEck = sTemp
											If (iKomp <> 0) And ((iKomp And CLng(2 ^ (x - 1))) > 0) Then sEck = sEck & "V"
										End If
										BSsprbenutzer(BSz.sprben).daten.yEckPtr(i, iZaehler, x) = STDK_Eckverb(False, sEck & "/--")
									Next x
								Next iZaehler
							Else
								' Short format: the first stored connection fills slot 1 of both
								' ends, and the second fills slots 2 and 3 of both ends.
								For iZaehler = 1 To 2
									sTemp = OemToWideChar(SpersA(0).eckvb(i - 1, iZaehler - 1).y)
									' A blank entry or "/-" falls back to the variant's default
									' connection for this entry.
									If (sTemp <= Space(Len(sTemp))) Or (sTemp = "/-") Then
										lKey = SSKsprvar(iVariante).yEckPtr(1, 1, 1, iZaehler)
										If lKey > 0 Then
											sEck = STDK_Eckverb_Get(lKey, 1)
										End If
									Else
										sEck = sTemp
									End If
									lKey = STDK_Eckverb(False, sEck & "/--")
									If iZaehler = 1 Then
										BSsprbenutzer(BSz.sprben).daten.yEckPtr(i, 1, 1) = lKey
										BSsprbenutzer(BSz.sprben).daten.yEckPtr(i, 2, 1) = lKey
									Else
										For x = 2 To 3
											BSsprbenutzer(BSz.sprben).daten.yEckPtr(i, 1, x) = lKey
											BSsprbenutzer(BSz.sprben).daten.yEckPtr(i, 2, x) = lKey
										Next x
									End If
								Next iZaehler
							End If
						End If

						If gbGlasProdukt Then
							KDIP_fuelle_Sprosse_GlasProdukt(bKennerm, i, iVariante)
						End If

						' Keeps a doubly linked chain in insertion order. The newest entry has no
						' successor, and the first has no predecessor. This runs once per
						' direction with a positive variant, so it can run twice per record with
						' the same result.
						BSsprbenutzer(BSz.sprben).wptr = -1
						If BSz.sprben = 1 Then
							BSsprbenutzer(BSz.sprben).zptr = -1
						Else
							BSsprbenutzer(BSz.sprben).zptr = BSz.sprben - 1
							BSsprbenutzer(BSz.sprben - 1).wptr = BSz.sprben
						End If
					End If
				Next i
			End If
			' Advances past this record whether or not it was accepted, so the next iteration and
			' the caller see the following data.
			ptPkopf.zeiger += ptVkopf.lgtyp
		Next iLauf

		csFehlerzeile = lErrSave
	End Sub


End Module
