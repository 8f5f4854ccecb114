' Reads sections of a line-based key/value input stream into the current entry
' SSKhpfakz(SSKz.iHpFalz). Each reader pulls lines with Input_C and splits them into key and
' content with STDK_HoleDaten. It then dispatches on the key until the stream ends or its own
' closing tag (such as "/Verglasung") appears. Nested readers, like the seal-line readers called
' from STDK_FalzKz_FlgAussen, consume lines from the same stream, so control returns to the caller
' only after the nested closing tag. Each reader swaps in its own csFehlerzeile code and restores
' the previous one on exit.
Option Strict Off
Option Explicit On

Imports Telbetra.Construction.Text

Partial Public Module erf110n
	
	''' <summary>
	''' Fills the inner seal entry tBiDicht(piIdx) from one seal-line block; the caller chooses
	''' piIdx.
	''' </summary>
	Public Sub STDK_FalzKz_BldInnen_Dichtungzeile(ByRef piIdx As Short)
		Dim iFehlSave As Integer
		Dim sSchl As String
		Dim iPtrTyp As Short
		Dim sLesen As String
		Dim sInhalt As String
		Dim sInhaltDicht As String
		Dim iFormelNr As Short
		Dim sFormelNr As String
		Dim sParam As String
		Dim iQuerProf As Short
		
		' The saved code is restored after the loop whether it ends at the closing tag or at end
		' of stream, so nested readers leave the caller's code intact.
		iFehlSave = csFehlerzeile
		csFehlerzeile = 6023102
		
		sSchl = ""
		sInhalt = ""
		sFormelNr = ""
		sInhaltDicht = ""
		
		' If the stream ends before "/Dichtungzeile", the fields read so far stay set and no error
		' is raised here.
		Do Until EOF_C
			sLesen = Input_C
			STDK_HoleDaten(sLesen, sSchl, sInhalt)
			
			Select Case sSchl
				
				Case "Nr", "EckVb"
					
					' For AluPlus material the content is a two-letter code, compared
					' case-insensitively, so "sw" gives formula 3; unknown codes fall back to 1.
					' Otherwise Val reads a leading number, and CByte raises an OverflowException
					' for values outside 0 to 255.
					If CSaftmerk.material.IsAluPlus Then
						Select Case UCase(sInhalt)
							Case "GE"
								iFormelNr = 1
							Case "UM"
								iFormelNr = 2
							Case "SW"
								iFormelNr = 3
							Case "SS"
								iFormelNr = 4
							Case "SZ"
								iFormelNr = 5
							Case Else
								iFormelNr = 1
						End Select
					Else
						iFormelNr = CByte(Val(sInhalt))
					End If
					
					SSKhpfakz(SSKz.iHpFalz).tBiDicht(piIdx).yFormelNr = iFormelNr
					' The entry is only flagged active when an "Nr" or "EckVb" key is seen; the
					' other keys fill fields without activating it.
					SSKhpfakz(SSKz.iHpFalz).tBiDicht(piIdx).bAktiv = True
					
				Case "Lieferform"
					SSKhpfakz(SSKz.iHpFalz).tBiDicht(piIdx).yLieferForm = Val(sInhalt)
					
				Case "LaufNr"
					SSKhpfakz(SSKz.iHpFalz).tBiDicht(piIdx).iLaufNr = Val(sInhalt)
					
				Case "Einstand"
					SSKhpfakz(SSKz.iHpFalz).tBiDicht(piIdx).eEinstand = Val(sInhalt)
					
				Case "Lage"
					SSKhpfakz(SSKz.iHpFalz).tBiDicht(piIdx).yLage = Val(sInhalt)
					
				' The three seal kinds select pointer slot 0, 1 or 2 and keep the profile text.
				' The "DichtProfil" key that follows resolves that text into the chosen slot, so
				' the kind key must come first. Without it, slot 0 receives the result for an
				' empty string.
				Case "Lose"
					sInhaltDicht = sInhalt
					iPtrTyp = 0
					
				Case "Eingezogen"
					sInhaltDicht = sInhalt
					iPtrTyp = 1
					
				Case "Anextrudiert"
					sInhaltDicht = sInhalt
					iPtrTyp = 2
					
				Case "DichtProfil"
					SSKhpfakz(SSKz.iHpFalz).tBiDicht(piIdx).iPtrDicht(iPtrTyp) = STDK_Dichtprofil(sInhaltDicht, False)
					
				Case "/Dichtungzeile"
					Exit Do
					
			End Select
		Loop
		
		csFehlerzeile = iFehlSave
	End Sub

	''' <summary>
	''' Reads the outer rebate and flange values and hands nested correction and seal-line blocks to
	''' their own readers.
	''' </summary>
	Public Sub STDK_FalzKz_FlgAussen()
		Dim iFehlSave As Integer
		Dim sSchl As String
		Dim iAnschl As Short
		Dim iDicht As Short
		Dim sLesen As String
		Dim sInhalt As String
		
		iFehlSave = csFehlerzeile
		csFehlerzeile = 6023104
		
		sSchl = ""
		sInhalt = ""
		
		Do Until EOF_C
			sLesen = Input_C
			STDK_HoleDaten(sLesen, sSchl, sInhalt)
			
			Select Case sSchl
					
				Case "EinstBeschlag"
					SSKhpfakz(SSKz.iHpFalz).eFaBeschlag = Val(sInhalt)
					
				Case "EinstFlg"
					SSKhpfakz(SSKz.iHpFalz).eFaFlg = Val(sInhalt)
					
				Case "UeberFlg"
					SSKhpfakz(SSKz.iHpFalz).eFaUeberFlg = Val(sInhalt)
					
				Case "LageFalz"
					SSKhpfakz(SSKz.iHpFalz).eFaLageFalz = Val(sInhalt)
					
				Case "FalzTiefe"
					SSKhpfakz(SSKz.iHpFalz).eFaFalzTiefe = Val(sInhalt)
					
				Case "FalzHoehe"
					SSKhpfakz(SSKz.iHpFalz).eFaFalzHoehe = Val(sInhalt)
					
				Case "Online"
					SSKhpfakz(SSKz.iHpFalz).sFaOnline = sInhalt
					
				Case "BerechFlg"
					SSKhpfakz(SSKz.iHpFalz).yFaBerech = Val(sInhalt)
					
				' The list key resets the counter to -1 so the first correction gets index 0.
				' Without the list key the counter starts at 0, and the first correction gets
				' index 1.
				Case "EinstandkorrekturenListe"
					iAnschl = -1
					
				Case "EinstandKorrektur"
					iAnschl = iAnschl + 1
					
					STDK_FalzKz_FlgAussen_Korrektur(iAnschl)
					
				' iDicht starts at 0 on each call, so seal lines are numbered 1, 2, 3 in order of
				' appearance.
				Case "Dichtungzeile"
					iDicht = iDicht + 1
					STDK_FalzKz_FlgAussen_Dichtungzeile(iDicht)
					
				Case "/FlgAussen"
					Exit Do
					
			End Select
		Loop
		csFehlerzeile = iFehlSave
	End Sub

	''' <summary>
	''' Same reading rules as the inner seal-line reader, but writes into tFaDicht.
	''' </summary>
	Public Sub STDK_FalzKz_FlgAussen_Dichtungzeile(ByRef piIdx As Short)
		Dim iFehlSave As Integer
		Dim sSchl As String
		Dim iPtrTyp As Short
		Dim sLesen As String
		Dim sInhalt As String
		Dim sInhaltDicht As String
		Dim iFormelNr As Short
		Dim sFormelNr As String
		Dim sParam As String
		Dim iQuerProf As Short
		
		iFehlSave = csFehlerzeile
		csFehlerzeile = 6023106
		
		sSchl = ""
		sInhalt = ""
		sFormelNr = ""
		sInhaltDicht = ""
		
		Do Until EOF_C
			sLesen = Input_C
			STDK_HoleDaten(sLesen, sSchl, sInhalt)
			
			Select Case sSchl
				
				Case "Nr", "EckVb"
					
					If CSaftmerk.material.IsAluPlus Then
						Select Case UCase(sInhalt)
							Case "GE"
								iFormelNr = 1
							Case "UM"
								iFormelNr = 2
							Case "SW"
								iFormelNr = 3
							Case "SS"
								iFormelNr = 4
							Case "SZ"
								iFormelNr = 5
							' Unlike the inner seal-line reader, an unknown AluPlus code yields
							' formula 0 here.
							Case Else
								iFormelNr = 0
						End Select
					Else
						iFormelNr = CByte(Val(sInhalt))
					End If
					
					SSKhpfakz(SSKz.iHpFalz).tFaDicht(piIdx).yFormelNr = iFormelNr
					SSKhpfakz(SSKz.iHpFalz).tFaDicht(piIdx).bAktiv = True
					
				Case "Lieferform"
					SSKhpfakz(SSKz.iHpFalz).tFaDicht(piIdx).yLieferForm = Val(sInhalt)
					
				Case "LaufNr"
					SSKhpfakz(SSKz.iHpFalz).tFaDicht(piIdx).iLaufNr = Val(sInhalt)
					
				Case "Einstand"
					SSKhpfakz(SSKz.iHpFalz).tFaDicht(piIdx).eEinstand = Val(sInhalt)
					
				Case "Lage"
					SSKhpfakz(SSKz.iHpFalz).tFaDicht(piIdx).yLage = Val(sInhalt)
					
				Case "Lose"
					sInhaltDicht = sInhalt
					iPtrTyp = 0
					
				Case "Eingezogen"
					sInhaltDicht = sInhalt
					iPtrTyp = 1
					
				Case "Anextrudiert"
					sInhaltDicht = sInhalt
					iPtrTyp = 2
					
				Case "DichtProfil"
					SSKhpfakz(SSKz.iHpFalz).tFaDicht(piIdx).iPtrDicht(iPtrTyp) = STDK_Dichtprofil(sInhaltDicht, False)
					
				Case "/Dichtungzeile"
					Exit Do
					
			End Select
		Loop
		
		csFehlerzeile = iFehlSave
	End Sub

	''' <summary>
	''' Reads coupling values and seal profiles into the two-dimensional pointer table iKpPtrDicht.
	''' </summary>
	Public Sub STDK_FalzKz_Kopplung()
		Dim iFehlSave As Integer
		Dim sSchl As String
		Dim iAnschl As Short
		Dim iDicht As Short
		Dim sLesen As String
		Dim sInhalt As String
		Dim sInhaltDicht As String
		Dim iDicht1 As Short
		Dim iDicht2 As Short
		
		iFehlSave = csFehlerzeile
		csFehlerzeile = 6023108
		
		sSchl = ""
		sInhalt = ""
		sInhaltDicht = ""
		
		Do Until EOF_C
			sLesen = Input_C
			STDK_HoleDaten(sLesen, sSchl, sInhalt)
			
			Select Case sSchl
				Case "EinstKopplung"
					SSKhpfakz(SSKz.iHpFalz).eKpEkoppl = Val(sInhalt)
					
				Case "Online"
					SSKhpfakz(SSKz.iHpFalz).sKpOnline = sInhalt
					
				' The first index is 2 for the Ax keys and 1 for the Ez keys, and the second index
				' is 0 or 1 by suffix. For example, "EzDicht2" followed by "DichtProfil" writes
				' iKpPtrDicht(1, 1).
				Case "AxDicht1"
					sInhaltDicht = sInhalt
					iDicht1 = 2
					iDicht2 = 0
					
				Case "AxDicht2"
					sInhaltDicht = sInhalt
					iDicht1 = 2
					iDicht2 = 1
					
				Case "EzDicht1"
					sInhaltDicht = sInhalt
					iDicht1 = 1
					iDicht2 = 0
					
				Case "EzDicht2"
					sInhaltDicht = sInhalt
					iDicht1 = 1
					iDicht2 = 1
					
				Case "DichtProfil"
					SSKhpfakz(SSKz.iHpFalz).iKpPtrDicht(iDicht1, iDicht2) = STDK_Dichtprofil(sInhaltDicht, False)
					
				Case "/Kopplung"
					Exit Do
					
			End Select
		Loop
		csFehlerzeile = iFehlSave
	End Sub

	''' <summary>
	''' Reads miscellaneous offsets and dimensions for the current entry.
	''' </summary>
	Public Sub STDK_FalzKz_Sonstiges()
		Dim iFehlSave As Integer
		Dim sSchl As String
		Dim sLesen As String
		Dim sInhalt As String
		
		iFehlSave = csFehlerzeile
		csFehlerzeile = 6023110
		
		sSchl = ""
		sInhalt = ""
		
		Do Until EOF_C
			sLesen = Input_C
			STDK_HoleDaten(sLesen, sSchl, sInhalt)
			
			Select Case sSchl
				Case "LageVerstH"
					SSKhpfakz(SSKz.iHpFalz).eSoLageVst(1) = Val(sInhalt)
					
				Case "LageVerstA"
					SSKhpfakz(SSKz.iHpFalz).eSoLageVst(2) = Val(sInhalt)
					
				Case "LageVerstI"
					SSKhpfakz(SSKz.iHpFalz).eSoLageVst(3) = Val(sInhalt)
					
				Case "LageVerstZ"
					SSKhpfakz(SSKz.iHpFalz).eSoLageVst(4) = Val(sInhalt)
					
				' For AluPlus the value lands in eKpEkoppl, the same field "EinstKopplung" sets in
				' the coupling reader, so whichever section is read later wins.
				Case "EinstAlu"
					If CSaftmerk.material.IsAluPlus Then
						SSKhpfakz(SSKz.iHpFalz).eKpEkoppl = Val(sInhalt)
					Else
						SSKhpfakz(SSKz.iHpFalz).eSoAlu = Val(sInhalt)
					End If
					
				Case "EinstAluFib"
					SSKhpfakz(SSKz.iHpFalz).eSoAluFib = Val(sInhalt)
					
				Case "Montagemass"
					SSKhpfakz(SSKz.iHpFalz).eSoMontage = Val(sInhalt)
					
				Case "BldLicht"
					SSKhpfakz(SSKz.iHpFalz).eSoLicht = Val(sInhalt)
					
				Case "/Sonstiges"
					Exit Do
					
			End Select
		Loop
		csFehlerzeile = iFehlSave
	End Sub

	''' <summary>
	''' Reads glazing rebate and setting values plus one pointer per seal kind.
	''' </summary>
	Public Sub STDK_FalzKz_Verglasung()
		Dim iFehlSave As Integer
		Dim sSchl As String
		Dim iAnschl As Short
		Dim sLesen As String
		Dim sInhalt As String
		Dim sInhaltDicht As String
		Dim iDicht As Short
		
		iFehlSave = csFehlerzeile
		csFehlerzeile = 6023112
		
		sSchl = ""
		sInhalt = ""
		sInhaltDicht = ""
		
		Do Until EOF_C
			sLesen = Input_C
			STDK_HoleDaten(sLesen, sSchl, sInhalt)
			
			Select Case sSchl
				
				' Val reads only a leading number with "." as decimal point, so "12,5" gives 12
				' and plain text gives 0.
				Case "FalzGlas"
					SSKhpfakz(SSKz.iHpFalz).eVgFalz = Val(sInhalt)
					
				Case "FalzFormel"
					SSKhpfakz(SSKz.iHpFalz).eVgFalzFormel = Val(sInhalt)
					
				Case "FalzTiefe"
					SSKhpfakz(SSKz.iHpFalz).eVgFalzTiefe = Val(sInhalt)
					
				Case "EinstGlas"
					SSKhpfakz(SSKz.iHpFalz).eVgGlas = Val(sInhalt)
					
				Case "EinstGlasRed"
					SSKhpfakz(SSKz.iHpFalz).eVgGlasRed = Val(sInhalt)
					
				Case "EinstDicht"
					SSKhpfakz(SSKz.iHpFalz).eVgDicht = Val(sInhalt)
					
				' The two "EinstGl" keys fill slots 1 and 2 of eVgGlasL.
				Case "EinstGli"
					SSKhpfakz(SSKz.iHpFalz).eVgGlasL(1) = Val(sInhalt)
					
				Case "EinstGla"
					SSKhpfakz(SSKz.iHpFalz).eVgGlasL(2) = Val(sInhalt)
					
				Case "Online"
					SSKhpfakz(SSKz.iHpFalz).sVgOnline = sInhalt
					
				' The Ez key selects pointer 1 and the Ax key pointer 2. A "DichtProfil" before
				' either writes pointer 0 using empty text.
				Case "EzDicht"
					sInhaltDicht = sInhalt
					iDicht = 1
					
				Case "AxDicht"
					sInhaltDicht = sInhalt
					iDicht = 2
					
				Case "DichtProfil"
					SSKhpfakz(SSKz.iHpFalz).iVgPtrDicht(iDicht) = STDK_Dichtprofil(sInhaltDicht, False)
					
				Case "/Verglasung"
					Exit Do
					
			End Select
		Loop
		csFehlerzeile = iFehlSave
	End Sub
End Module
