' Loads data from numbered services and caches it in the module's shared arrays: adjustment tables
' for fittings, fitting table assignments, adjustment variants, time rows, permission checks and
' add-on profiles. Each routine opens a service with parameters built by STDK_ParameterHinzu,
' reads the result stream with EOF_C and Input_C, and splits each line into a key and a value with
' STDK_HoleDaten. STDK_Zeiten, STDK_Zeiten_Zeitzeile and STDK_Zusatzprofil without a service call
' read from a stream the caller has already opened. Every routine saves csFehlerzeile, sets its
' own marker and restores the saved value on each exit.
Imports Telbetra.Construction.Types
Imports Telbetra.Construction.Utility
Imports Telbetra.Construction.Text.StringTools

Partial Public Module erf110n

	'------------------------------------------------------------------------------
	' STDK_VerstTabBeschlag
	'------------------------------------------------------------------------------
	Public Function STDK_VerstTabBeschlag(ByRef psTab As String, ByRef piAusfNr As Short) As Short

		' bearbeitet am :	17:21:39  Mon  13.07.1998

		Dim iPtr As Short
		Dim iFehler As Short
		Dim i As Short
		Dim iTab As Short
		Dim lnr As Short
		Dim eMassHoehe As Single
		Dim sKey As String = String.Empty
		Dim sInpKey As String = String.Empty
		Dim sInpLbez As String = String.Empty
		Dim sInpInh As String = String.Empty
		Dim sp(1) As String
		' The caller's marker is kept here so that every exit path can put it back after this
		' function sets its own.
		Dim aEsAkt As Integer = csFehlerzeile

		csFehlerzeile = 6023252

		' Vorhandene Tabelle suchen:
		For iTab = 1 To SSKz.iVsBes
			' The cache key is the table name, the variant number and the current adjustment
			' variant, so the same table under another variant gets its own entry.
			If SSKvsbes(iTab).sTabName = psTab And SSKvsbes(iTab).iAusfNr = piAusfNr And SSKvsbes(iTab).sVstVar = CSaftmerk.sVstVar Then
				STDK_VerstTabBeschlag = iTab
				csFehlerzeile = aEsAkt
				Exit Function
			End If
		Next
		SSKz.iVsBes = SSKz.iVsBes + 1
		ReDim Preserve SSKvsbes(SSKz.iVsBes)
		Initialize(SSKvsbes)
		' The result is set before the service is opened, so the error path below still returns
		' the new slot, even though no rows were read for it.
		STDK_VerstTabBeschlag = SSKz.iVsBes
		SSKvsbes(SSKz.iVsBes).sVstVar = CSaftmerk.sVstVar
		SSKvsbes(SSKz.iVsBes).sTabName = psTab
		SSKvsbes(SSKz.iVsBes).iAusfNr = piAusfNr
		Initialize(sp, String.Empty)
		STDK_ParameterHinzu(psTab,lnr,sp)

		Dim tmpAusfNr As String = piAusfNr
		STDK_ParameterHinzu(tmpAusfNr,lnr,sp)
		' Service 9 with option 16 receives two parameters, the table name and the variant number
		' as text.
		STDK_Service_Open(9,16,String.Empty,lnr,sp,sKey,iFehler,0,"","")

		If iFehler <> 0 Then
			ALLG_FEHL_aufnehmen(2,7024,12,String.Empty, iFehler, False)
			csFehlerzeile = aEsAkt
			Exit Function
		Else
			' Each line of the result is split into a key and a value, and only the keys below are
			' used.
			Do Until EOF_C()

				sInpInh = Input_C()

				STDK_HoleDaten(sInpInh,sInpKey,sInpLbez)
				Select Case sInpKey

					Case "TabellenFeld"
						iPtr = iPtr + 1
						' Only the first table field records where this table's rows begin in
						' SSKvsbesmass. Later fields only raise the local counter.
						If iPtr = 1 Then
							SSKvsbes(SSKz.iVsBes).iPtr = SSKz.iVsBesMass + 1
						End If

					Case "Hoehe"
						' The height is held until the next width entries arrive, so each row
						' takes the most recent height read before it.
						eMassHoehe = Val(sInpLbez)


					Case "Breite"
						i = i + 1
						' For example, if SSKz.iVsBesMass is 10 before the read and three widths
						' follow, iPtr is 11 and rows 11 to 13 are added.
						SSKz.iVsBesMass = SSKz.iVsBesMass + 1
						ReDim Preserve SSKvsbesmass(SSKz.iVsBesMass)
						Initialize(SSKvsbesmass)
						SSKvsbesmass(SSKz.iVsBesMass).iBreite = Val(sInpLbez)
						SSKvsbesmass(SSKz.iVsBesMass).iHoehe = eMassHoehe

					Case "VerstTabNr"
						' The table number goes to the row added most recently, so it must come
						' after its width entry.
						SSKvsbesmass(SSKz.iVsBesMass).sVtabNr = sInpLbez

					Case "/VerstBeschlag"
						' The count covers every width entry read across all table fields of this
						' table.
						SSKvsbes(SSKz.iVsBes).iAnz = i

				End Select
			Loop
			STDK_Service_Close(sKey)
			csFehlerzeile = aEsAkt
			Exit Function
		End If

	End Function


	'------------------------------------------------------------------------------
	' STDK_VerstTabBeschlagIndex
	'------------------------------------------------------------------------------
	Public Function STDK_VerstTabBeschlagIndex(ByRef piDurchlauf As Short, ByRef piFeldNr As Short) As Short

		' bearbeitet am :	07:46:21  Son  16.05.1999

		Dim m As Short
		Dim j As Short
		Dim iFehler As Short
		Dim iPtrAllg As Short
		Dim iBespt As Short
		Dim sKey As String = String.Empty
		Dim sSystem As String = String.Empty
		Dim sBesTyp As String = String.Empty
		Dim sKbez As String = String.Empty
		Dim sInpKey As String = String.Empty
		Dim sInpInh As String = String.Empty
		Dim sInpLbez As String = String.Empty
		Dim aEsAkt As Integer = csFehlerzeile

		csFehlerzeile = 6023254

		' The function returns 0 when the field has no system for this pass or no fitting pointer,
		' and nothing is added to the cache.
		If BSfeldueb(piFeldNr).fsys(piDurchlauf) = 0 OrElse BSfeldupd(piFeldNr).bptr = 0 Then
			STDK_VerstTabBeschlagIndex = 0
			csFehlerzeile = aEsAkt
			Exit Function
		End If
		iPtrAllg = BSfeldueb(piFeldNr).fsys(piDurchlauf)
		iBespt = BSfeldupd(piFeldNr).bptr
		' The system short name is reached in two steps, from the field's system entry to its
		' general entry.
		sSystem = Trim(SSKfsysa(SSKfsysv(iPtrAllg).iPtrAllg).sKbez)
		sBesTyp = Trim(BSbeschlag(iBespt).sBesTyp)
		sKbez = Trim(BSbeschlag(iBespt).kbez.Value)

		' iFehler serves only as the loop index here. The cache key is system, fitting type and
		' fitting short name, all trimmed.
		For iFehler = 1 To SSKz.iVsBesFlg
			If SSKvsbesflg(iFehler).sSystem = sSystem AndAlso SSKvsbesflg(iFehler).sHersteller = sBesTyp AndAlso SSKvsbesflg(iFehler).sBeschlagsArt = sKbez Then
				STDK_VerstTabBeschlagIndex = iFehler
				csFehlerzeile = aEsAkt
				Exit Function
			End If
		Next

		SSKz.iVsBesFlg = SSKz.iVsBesFlg + 1
		ReDim Preserve SSKvsbesflg(SSKz.iVsBesFlg)
		Initialize(SSKvsbesflg)
		' The result is set before the service is opened, so a failing service still returns the
		' newly added index.
		STDK_VerstTabBeschlagIndex = SSKz.iVsBesFlg
		SSKvsbesflg(SSKz.iVsBesFlg).sSystem = sSystem
		SSKvsbesflg(SSKz.iVsBesFlg).sHersteller = sBesTyp
		SSKvsbesflg(SSKz.iVsBesFlg).sBeschlagsArt = sKbez

		Dim sp(1) As String
		Initialize(sp, String.Empty)

		STDK_ParameterHinzu(sSystem,j,sp)
		' The service receives the fitting type and short name as ToString values without
		' trimming, while the cache key uses the trimmed values.
		Dim tmpOfBesTyp As String = BSbeschlag(iBespt).sBesTyp.ToString()
		STDK_ParameterHinzu(tmpOfBesTyp,j,sp)
		tmpOfBesTyp = BSbeschlag(iBespt).kbez.ToString()
		STDK_ParameterHinzu(tmpOfBesTyp,j,sp)
		STDK_Service_Open(28,2,String.Empty,j,sp,sKey,m,0,"","")

		If m <> 0 Then
			ALLG_FEHL_aufnehmen(2,7024,12,"", m, False)
			csFehlerzeile = aEsAkt
			Exit Function
		End If
		Do Until EOF_C()

			sInpInh = Input_C()

			STDK_HoleDaten(sInpInh,sInpKey,sInpLbez)

			Select Case sInpKey

				Case "VsttabBeschlag"
					' A value wrapped in angle brackets stands for no table and is stored as an
					' empty table name.
					If Left(sInpLbez, 1) = "<" AndAlso Right(sInpLbez, 1) = ">" Then
						SSKvsbesflg(SSKz.iVsBesFlg).sTabName = ""
					Else
						SSKvsbesflg(SSKz.iVsBesFlg).sTabName = sInpLbez
					End If
					STDK_VerstTabBeschlagIndex = SSKz.iVsBesFlg

				Case "VerstVariante"
					SSKvsbesflg(SSKz.iVsBesFlg).sVstVar = sInpLbez

				Case "FlgGrDiagrammmAuswert"
					SSKvsbesflg(SSKz.iVsBesFlg).iFlgArt = Val(sInpLbez)

				Case "PlusGroessendiagramm"
					' The flag is set only by the exact value "1". Any other value stores False.
					SSKvsbesflg(SSKz.iVsBesFlg).bVerstBesMitFlgGrDia = (sInpLbez = "1")

			End Select
		Loop
		STDK_Service_Close(sKey)
		csFehlerzeile = aEsAkt
		Exit Function

	End Function


	'------------------------------------------------------------------------------
	' STDK_VerstVarOk
	'------------------------------------------------------------------------------
	Public Function STDK_VerstVarOk(ByRef piVstKat As Short, ByRef psVerstVar As String) As Boolean

		' bearbeitet am :	09:07:39  Mit  11.11.1998

		Dim lnr As Short
		Dim iFehler As Short
		Dim aEsAkt As Integer = csFehlerzeile
		Dim sKey As String = String.Empty
		Dim sInpInh As String = String.Empty
		Dim sInpKey As String = String.Empty
		Dim sInpLbez As String = String.Empty
		Dim sp(1) As String

		csFehlerzeile = 6023256

		' The function stays False unless the service reports existence. A service error returns
		' False without logging anything.
		STDK_VerstVarOk = False
		Initialize(sp, String.Empty)
		' The adjustment category is the only parameter passed to service 20 with option 18.
		STDK_ParameterHinzu(CStr(piVstKat),lnr,sp)
		STDK_Service_Open(20,18,String.Empty,lnr,sp,sKey,iFehler,0,"","")
		If iFehler <> 0 Then
			csFehlerzeile = aEsAkt
			Exit Function
		Else
			Do Until EOF_C()

				sInpInh = Input_C()

				STDK_HoleDaten(sInpInh,sInpKey,sInpLbez)
				Select Case sInpKey

					Case "Exist"
						If sInpLbez = "1" Then STDK_VerstVarOk = True

					Case "VerstVariante"
						' The caller's variable is overwritten through ByRef with the variant the
						' service reports.
						psVerstVar = sInpLbez

				End Select
			Loop
			STDK_Service_Close(sKey)
			csFehlerzeile = aEsAkt
			Exit Function
		End If

	End Function


	'------------------------------------------------------------------------------
	' STDK_Zeiten
	'------------------------------------------------------------------------------
	Public Sub STDK_Zeiten(ByRef piPtr As Short, ByRef piAnz As Short)

		' bearbeitet am :	07:44:22  Die  16.02.1999

		Dim sInpKey As String = String.Empty
		Dim sInpLbez As String = String.Empty
		Dim sInpInh As String = String.Empty
		Dim aEsAkt As Integer = csFehlerzeile

		csFehlerzeile = 6023260

		' For example, if SSKz.iZeit is 5 and two time rows follow, piPtr is 6, piAnz is 2 and
		' SSKz.iZeit ends at 7.
		piPtr = SSKz.iZeit + 1
		piAnz = 0

		Do Until EOF_C()

			sInpInh = Input_C()
			STDK_HoleDaten(sInpInh,sInpKey,sInpLbez)
			Select Case sInpKey

				Case "Zeitzeile"
					piAnz = piAnz + 1
					SSKz.iZeit = SSKz.iZeit + 1
					ReDim Preserve SSKzeit(SSKz.iZeit)
					Initialize(SSKzeit)
					' The nested routine fills the entry just added, because it writes to index
					' SSKz.iZeit.
					STDK_Zeiten_Zeitzeile()

				Case "/Zeiten"
					' The loop ends at the closing tag or at the end of the stream, whichever
					' comes first.
					Exit Do

			End Select
		Loop

		If piAnz = 0 Then
			' When no rows are read, the pointer is set to 0, so callers can detect an empty
			' block.
			piPtr = 0
		End If

		csFehlerzeile = aEsAkt
		Return

	End Sub


	'------------------------------------------------------------------------------
	' STDK_Zeiten_Zeitzeile
	' verarbeitet <Zeitzeile>...</Zeitzeile>
	'------------------------------------------------------------------------------
	Public Sub STDK_Zeiten_Zeitzeile()

		' bearbeitet am :	07:44:42  Die  16.02.1999

		Dim sInpKey As String = String.Empty
		Dim sInpLbez As String = String.Empty
		Dim sInpInh As String = String.Empty
		Dim aEsAkt As Integer = csFehlerzeile
		csFehlerzeile = 6023262

		' Values are written to the last entry of SSKzeit, so the caller must add that entry
		' before calling.
		Do Until EOF_C()

			sInpInh = Input_C()
			STDK_HoleDaten(sInpInh, sInpKey, sInpLbez)
			Select Case sInpKey

				Case "Formel"
					' Every comma in the formula becomes a period before it is stored.
					sInpLbez = Replace(sInpLbez, ",", ".")
					SSKzeit(SSKz.iZeit).sFormel = sInpLbez

				Case "Zeit"
					SSKzeit(SSKz.iZeit).eZeit = Val(sInpLbez)

				Case "Platz"
					SSKzeit(SSKz.iZeit).iPlatz = Val(sInpLbez)

				Case "/Zeitzeile"
					Exit Do

			End Select
		Loop
		csFehlerzeile = aEsAkt
		Return

	End Sub


	'------------------------------------------------------------------------------
	' STDK_ZulOk
	'------------------------------------------------------------------------------
	Public Function STDK_ZulOk(
		ByRef piServiceNr As Short,
		ByRef pbMitBesGrp As Boolean,
		ByRef piFehler As Short,
		Optional ByRef piBesPtr As Short = 0) As Boolean

		' bearbeitet am :	08:43:58  Don  25.11.1999

		Dim iOptionswerte As Integer
		Dim aEsAkt As Integer = csFehlerzeile
		Dim bInOrdnung As Boolean
		Dim sServiceName As String = String.Empty
		Dim sKey As String = String.Empty
		Dim sInpKey As String = String.Empty
		Dim sInpLbez As String = String.Empty
		Dim sInpInh As String = String.Empty
		Dim sp(1) As String

		csFehlerzeile = 6023264

		piFehler = 0
		' The optional pointer defaults to 0, so the local table check runs unless a negative
		' pointer is passed.
		If piBesPtr >= 0 Then
			' A result of 1 or 2 decides without asking the service. A result of 0 means some
			' pairs had no rule, so the service is asked.
			Select Case STDK_ZulOk_PruefungGegenZultab()
				Case 0 ' nicht definiert: Service durchlaufen.
				Case 2 ' unzulässig
					STDK_ZulOk = False
					' STDK_ZulOk_Init clears both test lists on every exit, so callers must fill
					' them again before each check.
					STDK_ZulOk_Init()
					csFehlerzeile = aEsAkt
					Exit Function
				Case 1 ' zulässig
					STDK_ZulOk = True
					STDK_ZulOk_Init()
					csFehlerzeile = aEsAkt
					Exit Function
			End Select
		End If

		Initialize(sp, String.Empty)
		' For example, with fitting groups and fitting pointer 3 the options are 2 + 4 + &H1000 =
		' 4102, and the service name is that fitting's type.
		iOptionswerte = 2
		If pbMitBesGrp = True Then iOptionswerte = iOptionswerte + 4

		If piBesPtr > 0 Then
			iOptionswerte += &H1000 ' Option aktiv auf Beschlag muss sein...
			sServiceName = RTrim(BSbeschlag(piBesPtr).sBesTyp.ToString())
		End If


		' No parameters are passed, because the count is 0.
		STDK_Service_Open(piServiceNr, iOptionswerte, sServiceName, 0, sp, sKey, piFehler, 0, "", "")

		If piFehler <> 0 Then
			STDK_ZulOk = False
			STDK_ZulOk_Init()
			csFehlerzeile = aEsAkt
			Exit Function
		End If

		Do Until EOF_C()

			sInpInh = Input_C()

			STDK_HoleDaten(sInpInh,sInpKey,sInpLbez)

			If sInpKey = "ListeAktiv" Then
				' STDK_ListeAktiv sets bInOrdnung and piFehler through its ByRef arguments. If no
				' list is read, the result stays False.
				STDK_ListeAktiv(0,0,True,bInOrdnung,piFehler)
			End If
		Loop

		STDK_Service_Close(sKey)

		If bInOrdnung = True Then
			STDK_ZulOk = True
		Else
			STDK_ZulOk = False
		End If
		STDK_ZulOk_Init()
		csFehlerzeile = aEsAkt
		Exit Function

	End Function

	'----------------------------------------------------------------------
	' STDK_ZulOkZpProfil
	' Datum: 23.07.98
	'----------------------------------------------------------------------
	Public Function STDK_ZulOkZpProfil(ByRef piServiceNr As Short, psProfNr As String, ByRef piFehler As Short) As Boolean

		' bearbeitet am :	10:30:35  Son  14.02.1999

		Dim aEsAkt As Integer = csFehlerzeile
		Dim sKey As String = String.Empty
		Dim sInpKey As String = String.Empty
		Dim sInpLbez As String = String.Empty
		Dim sInpInh As String = String.Empty
		Dim sp(1) As String

		csFehlerzeile = 6023265

		piFehler = 0

		Initialize(sp, String.Empty)
		' The profile number is written straight into slot 1, and the count passed is 1.
		sp(1) = psProfNr
		STDK_Service_Open(piServiceNr,2,"",1,sp,sKey,piFehler,0,"","")
		If piFehler <> 0 Then
			STDK_ZulOkZpProfil = False
			csFehlerzeile = aEsAkt
			Exit Function
		End If

		Do Until EOF_C()

			sInpInh = Input_C()

			STDK_HoleDaten(sInpInh,sInpKey,sInpLbez)

			' The last "zul" line decides the result. If none is read, the function returns its
			' default of False.
			If sInpKey = "zul" Then
				If sInpLbez = "1" Then
					STDK_ZulOkZpProfil = True
				Else
					STDK_ZulOkZpProfil = False
				End If
			End If
		Loop

		STDK_Service_Close(sKey)
		csFehlerzeile = aEsAkt
		Exit Function

	End Function


	'------------------------------------------------------------------------------
	' STDK_ZulOk_Init
	'------------------------------------------------------------------------------
	Public Sub STDK_ZulOk_Init()

		' bearbeitet am :	08:12:21  Die  06.10.1998

		Dim aEsAkt As Integer = csFehlerzeile
		csFehlerzeile = 6023266
		' Both counts go to 0 and the arrays are reset to two elements, ready to be filled for the
		' next check.
		SSKz.iZultestWo = 0
		ReDim SSKzultestWo(1)
		Initialize(SSKzultestWo)
		SSKz.iZultestWas = 0
		ReDim SSKzultestWas(1)
		Initialize(SSKzultestWas)
		csFehlerzeile = aEsAkt
		Return

	End Sub


	'-------------------------------------------------------------------
	' STDK_ZulOk_PruefungGegenZultab
	'-------------------------------------------------------------------
	Public Function STDK_ZulOk_PruefungGegenZultab() As Short

		' bearbeitet am :	14:47:51  Don  19.03.1998

		Dim i As Short
		Dim z As Short
		Dim j As Short
		Dim bWasGefunden As Boolean
		Dim aEsAkt As Integer = csFehlerzeile

		csFehlerzeile = 6023268

		Dim bWasOk(0) As Boolean
		Dim bWoOk(0) As Boolean
		If SSKz.iZultestWas > 0 Then ReDim bWasOk(SSKz.iZultestWas)
		' Each flag becomes True when a pair involving that entry has no rule at all in SSKzul.
		If SSKz.iZultestWo > 0 Then ReDim bWoOk(SSKz.iZultestWo)

		For i = 1 To SSKz.iZultestWas
			For z = 1 To SSKz.iZultestWo
				bWasGefunden = False
				For j = 1 To SSKz.iZul
					' A rule matches a pair only when both pointers and both type codes are equal.
					If SSKzul(j).iPtrWas = SSKzultestWas(i).iPtrWas And SSKzul(j).yWas = SSKzultestWas(i).yWas And SSKzul(j).iPtrWo = SSKzultestWo(z).iPtrWo And SSKzul(j).yWo = SSKzultestWo(z).yWo Then
						If Not SSKzul(j).bZulaessig Then
							' One forbidding rule for any pair ends the check at once with 2.
							STDK_ZulOk_PruefungGegenZultab = 2
							csFehlerzeile = aEsAkt
							Exit Function
						Else
							bWasGefunden = True
							Exit For
						End If
					End If
				Next
				' A pair with no rule leaves both of its entries undecided, which later forces a
				' service query.
				If Not bWasGefunden Then
					bWasOk(i) = True
					bWoOk(z) = True
				End If
			Next
		Next

		' With empty lists the loops do nothing and the result is 1. For example, with two entries
		' in the first list and one in the second, if only the first entry's pair has an allowing
		' rule, bWasOk(2) is True and the result is 0.
		STDK_ZulOk_PruefungGegenZultab = 1
		For i = 1 To SSKz.iZultestWas
			If bWasOk(i) Then
				STDK_ZulOk_PruefungGegenZultab = 0
				Exit For
			End If
		Next
		' Entries whose pairs were all covered by allowing rules are marked for locking.
		For i = 1 To SSKz.iZultestWas
			If Not bWasOk(i) Then
				SSKzultestWas(i).bSperren = True
			End If
		Next
		For i = 1 To SSKz.iZultestWo
			If Not bWoOk(i) Then
				SSKzultestWo(i).bSperren = True
			End If
		Next

		csFehlerzeile = aEsAkt
		Exit Function

	End Function

	'----------------------------------------------------------------------
	' STDK_Zusatzprofil
	' Datum: 04.09.97
	'----------------------------------------------------------------------
	Public Function STDK_Zusatzprofil(
		ByRef psProf As String,
		Optional ByRef pbServiceAufruf As Boolean = False) As Short

		' bearbeitet am :	08:05:11  Mit  19.08.2015

		Dim lnr As Short
		Dim iFehler As Short
		Dim iZpNr As Short
		Dim iNrAllg As Short
		Dim iPtrAllg As Short
		Dim aEsAkt As Integer = csFehlerzeile
		Dim bProfilVorhanden As Boolean
		Dim sKey As String = String.Empty
		Dim sInpKey As String = String.Empty
		Dim sInpLbez As String = String.Empty
		Dim sInpInh As String = String.Empty

		csFehlerzeile = 6023270

		STDK_Zusatzprofil = 0
		' Profile short names are compared without regard to case.
		For iZpNr = 1 To SSKz.iZp
			If Not UCase(SSKzp(iZpNr).sKbez) = UCase(psProf) Then Continue For
			STDK_Zusatzprofil = iZpNr
			' With a service call, a profile already in the cache is returned at once without
			' opening anything.
			If pbServiceAufruf Then
				csFehlerzeile = aEsAkt
				Return STDK_Zusatzprofil
			End If
			bProfilVorhanden = True
			Exit For
		Next
		' Without a service call, the data comes from the stream the caller is already reading.
		If pbServiceAufruf Then
			Dim sp(1) As String
			Initialize(sp, String.Empty)
			STDK_ParameterHinzu(psProf,lnr,sp)
			STDK_Service_Open(15,2,String.Empty,lnr,sp,sKey,iFehler,0,"","")
			If iFehler <> 0 Then
				ALLG_FEHL_aufnehmen(2,7001,12,String.Empty, iFehler, False)
				csFehlerzeile = aEsAkt
				Return STDK_Zusatzprofil
			End If
		End If

		Do Until EOF_C()
			sInpInh = Input_C()
			STDK_HoleDaten(sInpInh,sInpKey,sInpLbez)
			If bProfilVorhanden Then
				' When the profile is known or reported missing, the rest of its block is skipped
				' up to the closing tag.
				If Not sInpKey = "/ZusatzProfil" Then Continue Do
				Exit Do
			End If
			Select Case sInpKey

				Case "Exist"
					If sInpLbez = "0" Then
						ALLG_FEHL_aufnehmen(2,7001,12,psProf,104,False)
						' A second entry with class 4 is recorded only in program 1 while reading
						' positions or when a display text is set.
						If xiProgramm = 1 And (xbLesenPos = True Or csanzeige > String.Empty) Then
							ALLG_FEHL_aufnehmen(4,7001,12,psProf,104,False)
						End If
						bProfilVorhanden = True
						Continue Do
					End If
					' Any value other than "0" adds a new profile entry, and that entry becomes
					' the result.
					SSKz.iZp = SSKz.iZp + 1
					ReDim Preserve SSKzp(SSKz.iZp)
					Initialize(SSKzp)
					STDK_Zusatzprofil = SSKz.iZp
					iPtrAllg = SSKz.iZp

				Case "Allg"
					' A positive iNrAllg names a profile already in the cache. Its index and short
					' name replace the result, and the rest of the block is skipped.
					STDK_Zusatzprofil_Allg(iNrAllg)
					If iNrAllg > 0 Then
						bProfilVorhanden = True
						psProf = SSKzp(iNrAllg).sKbez
						STDK_Zusatzprofil = iNrAllg
						Continue Do
					End If
					psProf = SSKzp(SSKz.iZp).sKbez

				Case "Verwendung"
					STDK_Zusatzprofil_Verwendung()

				Case "Masse"
					STDK_Zusatzprofil_Masse()

				Case "Zeiten"
					' The time rows are stored through ByRef in the new profile's time pointer and
					' count fields.
					STDK_Zeiten(SSKzp(SSKz.iZp).iTptr,SSKzp(SSKz.iZp).iTanz)

				Case "ListeAktiv"
					' iPtrAllg is the index of the profile added for this block.
					STDK_ListeAktiv(6,iPtrAllg,False,True,0)

				Case "/ZusatzProfil"
					Exit Do
			End Select
		Loop

		' The service is closed only when this function opened it.
		If pbServiceAufruf Then
			STDK_Service_Close(sKey)
		End If
		csFehlerzeile = aEsAkt
		Return STDK_Zusatzprofil

	End Function


End Module
