' Reads sections of "command/value" lines through Input_C and STDK_HoleDaten and fills the global
' SSKstvar and SSKsprvar records. STDK_StulpVariante is the entry point: it finds or appends an
' SSKstvar record in a per-system linked list (head in SSKfsysa.iSptr, next in iPtrVar), then
' hands each sub-section to a reader that consumes lines until its own closing tag. The readers
' always write into SSKstvar(SSKz.iStVar), so they rely on the record just appended being the last
' one. Each routine saves Public50.csFehlerzeile, sets its own marker and restores the saved value
' before returning.
Imports Telbetra.Construction.DbGate
Imports Telbetra.Construction.Gateways
Imports Telbetra.Construction.IPC.Messages
Imports Telbetra.Construction.IPS
Imports Telbetra.Construction.Text
Imports Telbetra.Construction.Types
Imports Telbetra.Construction.Utility
Imports Telbetra.Framework.Interop.Btrieve
Imports Telbetra.Framework.Interop.ComputerAidedGlazing
Imports Telbetra.Framework.Services.Tags

Partial Public Module erf110n

	''' <summary>
	''' Reads lines until "/Anschlusszeile" or end of input, storing corner connections for profile
	''' piIdx of the current SSKsprvar record. The codes are stored at a row and position derived
	''' from piZeile.
	''' </summary>
	Public Sub STDK_Sprossenvariante_Profil_Anschlusszeile(ByRef pbRahmen As Boolean, ByRef piZeile As Short, ByRef piIdx As Short)
		Dim liStulpPosn As Short

		Dim liLastErl As Integer
		Dim lsKommando As String
		Dim lsEine As String
		Dim lsManu As String
		Dim lsZaver As String
		Dim lsManu_pars() As String

		Dim liNextZeile, liLastZeile, liZaehl As Short
		'
		liLastErl = Public50.csFehlerzeile
		Public50.csFehlerzeile = 6023218 '  STDK_Sprossenvariante_Profil_Anschlusszeile, Anfang

		lsKommando = String.Empty
		lsEine = String.Empty
		lsManu = String.Empty
		lsZaver = String.Empty
		lsManu_pars = New String(2) {} : Utility.Initialize(lsManu_pars, String.Empty)

		If pbRahmen Then
			liLastZeile = 2
		Else
			liLastZeile = 4
		End If
		' Rows below liLastZeile go to row 1 unchanged. Later rows go to row 2, renumbered from 1.
		' Example: pbRahmen False, piZeile 5 gives liLastZeile 4, row 2, position 5-3=2. piZeile 3
		' gives row 1, position 3.
		If piZeile < liLastZeile Then
			liNextZeile = 1 : liStulpPosn = piZeile
		Else
			liNextZeile = 2 : liStulpPosn = piZeile - (liLastZeile - 1)
		End If

		Do While Not EOF_C()
			lsEine = Input_C()
			STDK_HoleDaten(lsEine, lsKommando, lsManu)

			Select Case lsKommando
				Case "VerbLU" 'Nachfolgender Stulp/Sprosse
					' CByte raises an OverflowException if STDK_Eckverb returns a value outside 0
					' to 255.
					SSKsprvar(SSKz.iSprVar).yEckPtr(piIdx, liNextZeile, 1, liStulpPosn) = CByte(STDK_Eckverb(False, lsManu & "/--"))
					' The raw value is kept so that a later HauptprofilFormel line can pass it on.
					' Slot 1 holds the VerbLU/VerbS value and slot 2 the VerbRO/VerbW value.
					lsManu_pars(1) = lsManu
				Case "VerbS" 'Nachfolgender Stulp/Sprosse
					SSKsprvar(SSKz.iSprVar).yEckPtr(piIdx, liNextZeile, 1, liStulpPosn) = CByte(STDK_Eckverb(False, lsManu & "/--"))
					lsManu_pars(1) = lsManu
				Case "VerbRO" 'Nachfolgender Stulp/Sprosse
					SSKsprvar(SSKz.iSprVar).yEckPtr(piIdx, liNextZeile, 2, liStulpPosn) = CByte(STDK_Eckverb(False, lsManu & "/--"))
					lsManu_pars(2) = lsManu
				Case "VerbW" 'Nachfolgender Stulp/Sprosse
					SSKsprvar(SSKz.iSprVar).yEckPtr(piIdx, liNextZeile, 2, liStulpPosn) = CByte(STDK_Eckverb(False, lsManu & "/--"))
					lsManu_pars(2) = lsManu
				Case "HauptprofilFormel"
					' liZaehl starts at 0, so the first formula line gets slot 1 and the second
					' slot 2. Slot 0 is never used.
					liZaehl = liZaehl + 1
					' The formula pointer is reached through the chain SSKsprvar.iStdPtr,
					' SSKhpv.iPtrHP, SSKhp.iPtrFormel.
					STDK_HauptprofilFormel(SSKhp(SSKhpv(SSKsprvar(SSKz.iSprVar).iStdPtr(piIdx)).iPtrHP).iPtrFormel, lsManu_pars(liZaehl), False, "", 0, 0, 0, 0, 0, 0, 0, "")
				Case "/Anschlusszeile" 'File-Ende dieser Variante
					Exit Do
			End Select
		Loop

		Public50.csFehlerzeile = liLastErl '  STDK_Sprossenvariante_Profil_Anschlusszeile, Ende

	End Sub

	''' <summary>
	''' Returns the SSKstvar index found or created, or 0. piVarNr and pbNehmeStandardStulpVariante
	''' are ByRef and may be rewritten for the caller.
	''' </summary>
	Public Function STDK_StulpVariante(ByRef piSysPtr As Short, ByRef piVarNr As Short, Optional ByRef pbServiceAufruf As Boolean = False, Optional ByRef pbNehmeStandardStulpVariante As Boolean = False) As Short
		Dim liStulpVarNr As Short

		Dim liZaehl, liLastVarPtr, liStSysPtr As Short
		Dim liVarIdx, liNeueVar, liFehler As Short
		Dim liLastErl As Integer
		Dim liIPCMsgNr As Integer
		Dim lbExist As Boolean
		Dim lsKommando As String
		Dim lsEine As String
		Dim lsManu As String
		Dim lsService_Eine As String
		Dim lsService_pars() As String
		'
		liLastErl = Public50.csFehlerzeile
		Public50.csFehlerzeile = 6023220 '  STDK_StulpVariante, Anfang
		'
		lsKommando = String.Empty
		lsEine = String.Empty
		lsManu = String.Empty
		lsService_Eine = String.Empty

		liStulpVarNr = 0

		' A service call with variant 0 returns 0 at once. Otherwise the variant is treated as
		' existing, so the section is only skipped up to "/Stulpvariante".
		If piVarNr = 0 Then
			If pbServiceAufruf Then
				Public50.csFehlerzeile = liLastErl '  Ende Status 1 Fehler
				Return liStulpVarNr
			Else
				lbExist = True
			End If
		End If
		liStSysPtr = SSKfsysv(piSysPtr).iPtrAllg
		If Not lbExist Then '  Gibt's vorher ein System?
			liLastVarPtr = SSKfsysa(liStSysPtr).iSptr
			liVarIdx = liLastVarPtr
			If liLastVarPtr > 0 Then
				Do
					' A record matches only when its variant number, system pointer and
					' SSAz.iAktEgBl all agree.
					If SSKstvar(liVarIdx).iVarNr = piVarNr Then '  Variante schon vorhanden?
						If SSKstvar(liVarIdx).iSysPtr = liStSysPtr Then
							If SSKstvar(liVarIdx).iPtrEgBl = SSAz.iAktEgBl Then
								liStulpVarNr = liVarIdx
								' A service call returns the existing record without reading
								' anything. Otherwise lbExist makes the loop below skip the
								' section.
								If pbServiceAufruf Then
									Public50.csFehlerzeile = liLastErl '  Ende
									Return liStulpVarNr
								Else
									lbExist = True
									Exit Do
								End If
							End If
						End If
					End If
					' When nothing matches, liVarIdx ends on the list's last record, and the
					' append below links the new record after it.
					If SSKstvar(liVarIdx).iPtrVar = 0 Then Exit Do
					liVarIdx = SSKstvar(liVarIdx).iPtrVar
				Loop
			End If
		End If
		If pbServiceAufruf Then '  Aufruf erfz28 wegen Name...
			' The message number depends on the material flag. The variant number and the system's
			' sKbez are passed as the two service parameters.
			If CSaftmerk.material.IsAluPlus Then liIPCMsgNr = 11 + 131072 Else liIPCMsgNr = 75
			lsService_pars = New String(1) {} : Utility.Initialize(lsService_pars, String.Empty)
			STDK_ParameterHinzu(CStr(piVarNr), liZaehl, lsService_pars)
			STDK_ParameterHinzu(SSKfsysa(liStSysPtr).sKbez, liZaehl, lsService_pars)
			STDK_Service_Open(6, liIPCMsgNr, String.Empty, liZaehl, lsService_pars, lsService_Eine, liFehler, 0, "", "")
			' If the service fails to open, an error is recorded and 0 is returned before any line
			' is read.
			If liFehler <> 0 Then
				ALLG_FEHL_aufnehmen(2, 7021, 12, String.Empty, liFehler, False)
				Public50.csFehlerzeile = liLastErl
				Return liStulpVarNr
			End If
		End If
		Do While Not EOF_C()
			lsEine = Input_C()
			STDK_HoleDaten(lsEine, lsKommando, lsManu)
			If lbExist Then '    STULPVARIANTE        = StVar(s,v,n)
				If lsKommando = "/Stulpvariante" Then '         (Variante existiert)
					Exit Do
				End If
			Else
				Select Case lsKommando
					Case "Exist"
						' "Exist" 0 means the variant is missing. Error 104 is recorded and
						' lbExist is set, so the rest of the section is skipped and 0 is returned.
						If lsManu = "0" Then
							ALLG_FEHL_aufnehmen(2, 7021, 12, SSKfsysa(liStSysPtr).sKbez & piVarNr, 104, False) 'Systemvariante existiert nicht
							If xiProgramm = 1 And (xbLesenPos Or csanzeige > String.Empty) Then
								ALLG_FEHL_aufnehmen(4, 7021, 12, SSKfsysa(liStSysPtr).sKbez & piVarNr, 104, False) 'Systemvariante existiert nicht
							End If
							lbExist = True
							' With xiProgramm 1, the list is searched for this system's record
							' flagged bStandard. Its number is written back into piVarNr, and
							' pbNehmeStandardStulpVariante is set so the caller can fall back to
							' it.
							If xiProgramm = 1 Then
								ALLG_FEHL_aufnehmen(2, 550, 0, "", 8011, False) 'Sys Stvar existiert nicht --> Standard
								ALLG_FEHL_auswerten(0)
								liLastVarPtr = SSKfsysa(liStSysPtr).iSptr
								liVarIdx = liLastVarPtr
								If liLastVarPtr > 0 Then
									Do
										If SSKstvar(liVarIdx).iSysPtr = liStSysPtr Then
											If SSKstvar(liVarIdx).bStandard Then
												pbNehmeStandardStulpVariante = True
												piVarNr = SSKstvar(liVarIdx).iVarNr
												Exit Do
											End If
										End If
										If SSKstvar(liVarIdx).iPtrVar = 0 Then Exit Do
										liVarIdx = SSKstvar(liVarIdx).iPtrVar
									Loop
								End If
							End If
						Else
							' Any other "Exist" value appends a new record. It becomes the list
							' head when the list is empty, otherwise it is linked after the last
							' record at liVarIdx.
							SSKz.iStVar = SSKz.iStVar + 1
							liStulpVarNr = SSKz.iStVar
							liNeueVar = SSKz.iStVar
							ReDim Preserve SSKstvar(SSKz.iStVar)
							Utility.Initialize(SSKstvar)
							SSKstvar(SSKz.iStVar).iSysPtr = liStSysPtr
							If liLastVarPtr = 0 Then
								SSKfsysa(liStSysPtr).iSptr = SSKz.iStVar
							ElseIf liVarIdx > 0 Then
								SSKstvar(liVarIdx).iPtrVar = SSKz.iStVar
							End If
							SSKstvar(SSKz.iStVar).iPtrEgBl = SSAz.iAktEgBl
						End If
					Case "Allg"
						STDK_StulpVariante_Allg()
					Case "FlgStulpzeile"
						STDK_StulpVariante_Flgzeile(True, liStSysPtr)
					Case "Stulpzeile"
						STDK_StulpVariante_Stulpzeile()
					Case "StulpZuszeile"
						STDK_StulpVariante_StulpZuszeile()
					Case "VbFlgStulpzeile"
						' The section is read only when yWas is 2. Otherwise its lines pass
						' through this loop, which has no case for its commands and ignores them.
						If Not SSKfsysa(liStSysPtr).yWas = 2 Then
						Else
							STDK_StulpVariante_Flgzeile(False, liStSysPtr)
						End If
					Case "ListeAktiv"
						' liNeueVar is still 0 here unless this call appended a record.
						STDK_ListeAktiv(12, liNeueVar, False, True, 0)
					Case "/Stulpvariante" 'File-Ende dieser Variante
						Exit Do
				End Select
			End If
		Loop
		' Only a service call opened a stream, so only it closes the stream and then reads the
		' group profiles.
		If pbServiceAufruf Then
			STDK_Service_Close(lsService_Eine)
			STDK_BaugruppenprofileLesen()
		End If
		Public50.csFehlerzeile = liLastErl '  Ende
		Return liStulpVarNr
	End Function

	''' <summary>
	''' Fills the current SSKstvar record from lines up to "/Allg".
	''' </summary>
	Public Sub STDK_StulpVariante_Allg()
		Dim liLastErl As Integer
		Dim lsKommando As String
		Dim lsEine As String
		Dim lsZaver As String
		liLastErl = Public50.csFehlerzeile
		Public50.csFehlerzeile = 6023222 '  STDK_StulpVariante_Allg, Anfang

		lsKommando = String.Empty
		lsEine = String.Empty
		lsZaver = String.Empty

		Do While Not EOF_C()
			lsEine = Input_C()
			STDK_HoleDaten(lsEine, lsKommando, lsZaver)
			Select Case lsKommando
				Case "Aktiv"
					If lsZaver = "0" AndAlso (xiProgramm = 1 And (Asc_C(CSaftmerk.gstatus) And 1) = 0) Then '      Nur lesen/auswerten, wenn !
						'             Variante keinen Planungsdruck
						'             veranlaßt UND Programm = 1
					End If
				Case "Nr"
					SSKstvar(SSKz.iStVar).iVarNr = StringTools.Val(lsZaver)
				Case "Bez"
					SSKstvar(SSKz.iStVar).sBez = lsZaver
				Case "Online1"
					SSKstvar(SSKz.iStVar).sOnline(1) = lsZaver
				Case "Online2"
					SSKstvar(SSKz.iStVar).sOnline(2) = lsZaver
				Case "Beschlagfalz"
					' The sense is inverted: "0" sets bBeschlagfalzMitStulp to True.
					SSKstvar(SSKz.iStVar).bBeschlagfalzMitStulp = (lsZaver = "0")
				Case "Standard"
					SSKstvar(SSKz.iStVar).bStandard = (lsZaver = "1")
				Case "maxStulp"
					SSKstvar(SSKz.iStVar).eMaxFlgBr = StringTools.Val(lsZaver)
				Case "StulpBasis"
					' "0" and "2" give iBasisAusf 0, "1" and "3" give 1. "2" and "3" also set
					' bDrehenPruefen, so "3" yields iBasisAusf 1 with bDrehenPruefen True.
					Select Case lsZaver
						Case "0", "2"
							SSKstvar(SSKz.iStVar).iBasisAusf = 0
						Case "1", "3"
							SSKstvar(SSKz.iStVar).iBasisAusf = 1
					End Select
					If InStr("23", lsZaver) > 0 Then
						SSKstvar(SSKz.iStVar).bDrehenPruefen = True
					End If
				Case "/Allg" 'File-Ende dieser Allg. Var.
					Exit Do
			End Select
		Loop
		Public50.csFehlerzeile = liLastErl '  Ende
	End Sub

	''' <summary>
	''' Fills the per-sash arrays of the current record, indexed by (liFlLage, liFlgPosn).
	''' "NrOeffnend" and the InnenFlg/AussenFlg line must come before the value lines, or the
	''' previous indexes (0 at first) are used.
	''' </summary>
	Public Sub STDK_StulpVariante_Flgzeile(ByRef pbRahmen As Boolean, ByRef piSysPtr As Short)
		Dim liFlLage As Short
		Dim liFlgPosn As Short

		Dim liLastErl As Integer
		Dim lsKommando As String
		Dim lsEine As String
		Dim lsZaver As String
		Dim lsProfil As String
		Dim lsProfilVar As String

		Dim liDicht As Byte
		'
		liLastErl = Public50.csFehlerzeile
		Public50.csFehlerzeile = 6023224 '  STDK_StulpVariante_Flgzeile, Anfang

		lsKommando = String.Empty
		lsEine = String.Empty
		lsZaver = String.Empty
		lsProfil = String.Empty
		lsProfilVar = String.Empty
		'
		Do While Not EOF_C()
			lsEine = Input_C()
			STDK_HoleDaten(lsEine, lsKommando, lsZaver)
			Select Case lsKommando
				Case "NrOeffnend"
					liFlgPosn = StringTools.Val(lsZaver)
				Case "InnenFlg" 'Bei "Rahmen=False" ist die Bedingung zwar "Continue"
					' Inner sashes get position 1, or 3 when pbRahmen is set and the system's yWas
					' is 2. Outer sashes get 2.
					liFlLage = 1 : If pbRahmen And SSKfsysa(piSysPtr).yWas = 2 Then liFlLage = 3 '  falls Flgz Teil eines Festfl.
				Case "AussenFlg"
					liFlLage = 2
				Case "Profil"
					' Profil and Profilvariante are only buffered. They take effect when
					' HauptProfil resolves them.
					lsProfil = lsZaver
				Case "Profilvariante"
					lsProfilVar = lsZaver
				Case "HauptProfil"
					SSKstvar(SSKz.iStVar).iStdPtr(liFlLage, liFlgPosn) = STDK_Hauptprofil(lsProfil, False, lsProfilVar)
					STDK_AutoZulInSystem_Hinzu(1, SSKstvar(SSKz.iStVar).iStdPtr(liFlLage, liFlgPosn))
				Case "UeberschlagEntf" 'Überschlagsentfernung
					SSKstvar(SSKz.iStVar).bUeberEntf(liFlLage, liFlgPosn) = (lsZaver = "1")
				Case "Dichtungsberechnung"
					' Codes 1 to 7 map to 1, 3, 5, 7, 2, 6, 4; for example, "4" stores 7. An
					' unlisted code stores liDicht unchanged, which is 0 until a listed code has
					' been read.
					Select Case lsZaver
						Case "1" : liDicht = 1
						Case "2" : liDicht = 3
						Case "3" : liDicht = 5
						Case "4" : liDicht = 7
						Case "5" : liDicht = 2
						Case "6" : liDicht = 6
						Case "7" : liDicht = 4
					End Select
					SSKstvar(SSKz.iStVar).yDichtung(liFlLage, liFlgPosn) = liDicht
				' The same reader serves both section types, so either closing tag ends it.
				Case "/FlgStulpzeile", "/VbFlgStulpzeile" 'File-Ende dieser Flg.-St. Kom.zeile
					Exit Do
			End Select
		Loop
		Public50.csFehlerzeile = liLastErl '  Ende
	End Sub

	''' <summary>
	''' Reads the single main profile of the current record and its four corner connections, up to
	''' "/Stulpzeile".
	''' </summary>
	Public Sub STDK_StulpVariante_Stulpzeile()
		Dim liZaehl As Short

		Dim liLastErl As Integer
		Dim lsKommando As String
		Dim lsEine As String
		Dim lsZaver As String
		Dim lsProfil As String
		Dim lsProfilVar As String
		Dim lsManu_pars() As String

		'
		liLastErl = Public50.csFehlerzeile
		Public50.csFehlerzeile = 6023226 '  STDK_StulpVariante_Stulpzeile, Anfang

		lsKommando = String.Empty
		lsEine = String.Empty
		lsZaver = String.Empty
		lsProfil = String.Empty
		lsProfilVar = String.Empty
		lsManu_pars = New String(4) {} : Utility.Initialize(lsManu_pars, String.Empty)
		'
		Do While Not EOF_C()
			lsEine = Input_C()
			STDK_HoleDaten(lsEine, lsKommando, lsZaver)
			Select Case lsKommando
				Case "Profil"
					lsProfil = lsZaver
				Case "Profilvariante"
					lsProfilVar = lsZaver
				Case "HauptProfil"
					SSKstvar(SSKz.iStVar).iStPtr = STDK_Hauptprofil(lsProfil, False, lsProfilVar)
					STDK_AutoZulInSystem_Hinzu(1, SSKstvar(SSKz.iStVar).iStPtr)
				Case "Lage"
					SSKstvar(SSKz.iStVar).yStLage = StringTools.Val(lsZaver)
				Case "LU90" 'Nachfolgender Stulp/Sprosse
					' Corner codes are stored only once HauptProfil has set iStPtr. The first
					' index is 1 for LU90/RO90 and 2 for the nicht90 commands; the second is 1 for
					' LU and 2 for RO.
					If SSKstvar(SSKz.iStVar).iStPtr > 0 Then SSKstvar(SSKz.iStVar).yStEckPtr(1, 1) = CByte(STDK_Eckverb(False, lsZaver & "/--"))
					' Slots 1 to 4 keep the raw values of LU90, RO90, LUnicht90 and ROnicht90. The
					' nth HauptprofilFormel line receives slot n.
					lsManu_pars(1) = lsZaver
				Case "RO90" 'Nachfolgender Stulp/Sprosse
					If SSKstvar(SSKz.iStVar).iStPtr > 0 Then SSKstvar(SSKz.iStVar).yStEckPtr(1, 2) = CByte(STDK_Eckverb(False, lsZaver & "/--"))
					lsManu_pars(2) = lsZaver
				Case "LUnicht90" 'Nachfolgender Stulp/Sprosse
					If SSKstvar(SSKz.iStVar).iStPtr > 0 Then SSKstvar(SSKz.iStVar).yStEckPtr(2, 1) = CByte(STDK_Eckverb(False, lsZaver & "/--"))
					lsManu_pars(3) = lsZaver
				Case "ROnicht90" 'Nachfolgender Stulp/Sprosse
					If SSKstvar(SSKz.iStVar).iStPtr > 0 Then SSKstvar(SSKz.iStVar).yStEckPtr(2, 2) = CByte(STDK_Eckverb(False, lsZaver & "/--"))
					lsManu_pars(4) = lsZaver
				Case "HauptprofilFormel"
					liZaehl = liZaehl + 1
					' The formula pointer is reached through iStPtr, SSKhpv.iPtrHP and
					' SSKhp.iPtrFormel, so HauptProfil must have been read first.
					STDK_HauptprofilFormel(SSKhp(SSKhpv(SSKstvar(SSKz.iStVar).iStPtr).iPtrHP).iPtrFormel, lsManu_pars(liZaehl), False, "", 0, 0, 0, 0, 0, 0, 0, "")
				Case "/Stulpzeile" ' /File-Ende der Stulp-Kommando
					Exit Do
			End Select
		Loop
		Public50.csFehlerzeile = liLastErl '  Ende
	End Sub

End Module
