' Finds the profile that meets one side (piLage 1 or 2) of an element and returns its thickness.
' It also passes back the profile's designation and the joint's connection code through ByRef
' parameters. There are separate functions for members of BS0bld, inserts on BS0bld, field sides
' in BS0felds, inserts on field sides, coupling parts and BS0prs elements. Each one reads bit
' flags from the element's kz, hz, jz or iz byte to choose the connection table and the neighbour,
' then maps a standard pointer through SSKhpv into SSKhp. Standard pointers above 5000 are split
' into left and right parts by ALLG_PRS_KUNST_SystemStdPtrLR, and sequence numbers above 1000
' address BS0prs after subtracting 1000. The thickness functions return -1 when nothing is found,
' and each function saves csFehlerzeile, sets its own code and restores the saved value before
' returning.
Option Strict Off
Option Explicit On

Imports Telbetra.Construction.Types
Imports Telbetra.Construction.Text

Public Module erf050
	
	Function PRDK_DickeAnBld(ByRef pbGleicheVerbindung As Boolean, ByRef psVerb As String, ByRef psProf As String, ByRef piIdx As Short, ByRef piLage As Short, ByRef BS0z As Tzaehler, ByRef BS0bld() As Tblendrahmen, ByRef BS0prs() As Tprs, ByRef BS0pfueb() As Tkopplungueberblick, ByRef BS0pfteil() As Tkopplungteil, ByRef BS0averb() As Taverbindung, ByRef BS0akverb() As Takverbindung, ByRef BS0zverb() As Tzverbindung) As Single
		
		Dim lNachPrs As Boolean
		Dim ip As Short
		Dim ipt As Short
		Dim ivpnr As Short
		Dim lpr As Boolean
		Dim ipr As Short
		Dim ipr2 As Short
		Dim iptr(2) As Short
		
		Dim ieck As Short
		Dim vbptr As Short
		Dim eckv As Short
		Dim Eckm(2) As Short
		
		Dim csErrLine As Integer = csFehlerzeile
		
		csFehlerzeile = 6015100
		
		'ini
		PRDK_DickeAnBld = -1
		pbGleicheVerbindung = False
		
		'Prüfen kennung und lage
		Eckm(1) = 6
		Eckm(2) = 24
		' For side 1 the mask 6 keeps bits 2 and 4, and for side 2 the mask 24 keeps bits 8 and
		' 16. For example, kz 20 gives 4 on side 1 (BS0akverb) and 16 on side 2, while kz 6 gives
		' 6 on side 1, which selects BS0zverb.
		eckv = Asc_C(BS0bld(piIdx).kz) And Eckm(piLage)
		vbptr = BS0bld(piIdx).vbptr(piLage)
		Select Case eckv
			Case 0, 4, 16
				'Eckverb
				If piLage = 1 Then
					' Side 1 looks at the preceding member and side 2 at the following one; ip is
					' the neighbour whose profile is read below.
					ip = Vorgaengerbld(piIdx, 1, BS0bld)
				Else
					ip = Nachfolgerbld(piIdx, 1, BS0bld)
				End If
				If eckv = 0 Then
					' Bit 8 of the connection kz says the neighbour's profile comes from BS0prs,
					' and bit 128 decides which of the two sides of the stored corner connection
					' is read.
					lpr = CBool(Asc_C(BS0averb(vbptr).kz) And 8)
					lNachPrs = CBool(Asc_C(BS0averb(vbptr).kz) And 128)
					ieck = BS0averb(vbptr).ptr
				Else
					lpr = CBool(Asc_C(BS0akverb(vbptr).kz) And 8)
					lNachPrs = CBool(Asc_C(BS0akverb(vbptr).kz) And 128)
					ieck = BS0akverb(vbptr).ptr
				End If
				' Side 1 of the connection is read for piLage 1 with bit 128 clear or piLage 2
				' with bit 128 set; the other two combinations read side 2.
				If (piLage = 2 And lNachPrs) Or (piLage = 1 And lNachPrs = False) Then
					psVerb = VERB_Getauscht(STDK_Eckverb_Get(ieck, 1))
				Else
					psVerb = VERB_Getauscht(STDK_Eckverb_Get(ieck, 2))
				End If
				
				' InStr looks for psVerb inside the text GS/GK, so GS and GK match; jz bit 32 on
				' side 1 or 64 on side 2 then appends F.
				If InStr("GS/GK", UCase(psVerb)) > 0 Then
					If (Asc_C(BS0bld(piIdx).jz) And (32 * piLage)) Then psVerb = psVerb & "F"
				End If
				
				'Profil?
				If lpr Then
					' A neighbour snr above 1000 addresses BS0prs, so snr 1003 reads
					' BS0prs(3).stdptr; at 1000 or below ipr2 stays 0 and the result stays -1.
					If BS0bld(ip).snr > 1000 Then
						ipr = BS0bld(ip).snr - 1000
						ipr2 = BS0prs(ipr).stdptr
					End If
				Else
					ipr2 = BS0bld(ip).stdptr
				End If
				
				If ieck > 0 Then
					' Equal codes on both sides of the corner connection, after VERB_Getauscht,
					' set pbGleicheVerbindung for the caller.
					If VERB_Getauscht(STDK_Eckverb_Get(ieck, 1)) = VERB_Getauscht(STDK_Eckverb_Get(ieck, 2)) Then pbGleicheVerbindung = True
				End If
				
			Case 6, 24
				'Zusatzverbindung
				If BS0zverb(vbptr).snr < 0 Then
					lNachPrs = True
					ipr = System.Math.Abs(BS0zverb(vbptr).snr)
					ipr2 = BS0prs(ipr).stdptr
				ElseIf BS0zverb(vbptr).snr > 1000 Then 
					ipr = BS0zverb(vbptr).snr - 1000
					ipr2 = BS0prs(ipr).stdptr
				End If
				ivpnr = BS0zverb(vbptr).ptr
				If ivpnr > 0 Then
					' Only side 1 of the additional connection is read; the same-connection flag
					' and the F suffix need jz bit 128, lNachPrs from a negative snr and a GS/GK
					' code.
					psVerb = VERB_Getauscht(STDK_Eckverb_Get(ivpnr, 1))
					If ((Asc_C(BS0bld(piIdx).jz) And 128) = 128) And lNachPrs Then
						If InStr("GS/GK", UCase(psVerb)) > 0 Then
							pbGleicheVerbindung = True 
							If (Asc_C(BS0bld(piIdx).jz) And (32 * piLage)) Then
								psVerb = psVerb & "F"
							End If
						End If
					End If
				End If
		End Select
		
		
		'Prüfen ob Profil vorhanden
		If ipr2 > 5000 Then
			ipt = 0
			Call ALLG_PRS_KUNST_SystemStdPtrLR(ipr, BS0z, BS0pfueb, BS0pfteil, iptr, ipt, 0, 0)
			If piLage = 1 Then
				ipr2 = iptr(1)
			Else
				ipr2 = iptr(2)
			End If
		End If
		
		' The thickness is read from the SSKhp record that SSKhpv(ipr2).iPtrHP points to; ipr2 of
		' 0 keeps the -1 result.
		If ipr2 > 0 Then
			psProf = SSKhpv(ipr2).sKbez
			PRDK_DickeAnBld = SSKhp(SSKhpv(ipr2).iPtrHP).eDicke
		End If
		
		csFehlerzeile = csErrLine
		
	End Function
	
	'    iLage: Bestimmt die linke(1) oder rechte(2) Seite einer Verbindung
	'
	Function PRDK_DickeAnBldEinl(ByRef pbVerbPruefen As Boolean, ByRef pbGleicheVerbindung As Boolean, ByRef psVerb As String, ByRef psProf As String, ByRef piIdx As Short, ByRef piLage As Short, ByRef BS0z As Tzaehler, ByRef BS0fz As Tfzaehler, ByRef BS0einlf() As Short, ByRef BS0einl() As Teinleger, ByRef BS0felds() As Tfeldseite, ByRef BS0bldfelds() As Tbldfeldseite, ByRef BS0bld() As Tblendrahmen, ByRef BS0prs() As Tprs, ByRef BS0iverb() As Tiverbindung, ByRef BS0pfueb() As Tkopplungueberblick, ByRef BS0pfteil() As Tkopplungteil) As Single
		
		' piIdx indexes BS0einlf, which gives the insert; the insert's connection pointer and
		' corner code for side piLage decide the neighbour. A corner code of 0 returns -1 before
		' the switch below is touched, so that path needs no restore.
		Dim ie As Short
		Dim iaktuellerProfilstamm As Short
		Dim ip As Short
		Dim iep As Short
		Dim iebtr As Short
		
		Dim ieck As Short
		Dim ipt As Short
		Dim iptr(2) As Short
		
		Dim ieinlprs As Short
		
		Dim csErrLine As Integer = csFehlerzeile
		
		csFehlerzeile = 6015102
		
		'ini
		PRDK_DickeAnBldEinl = -1
		
		'Bestimmung des Einlegers aus dem Feldstamm
		ie = BS0einlf(piIdx)
		
		'Ermitteln der Eckverbindung am Einleger
		iep = BS0einl(ie).vbptr(piLage)
		' tnr(1) of the inner connection is the default neighbour; the mitre search or the
		' field-side branch below may replace it.
		iebtr = BS0iverb(iep).tnr(1)
		
		ieck = Asc_C(BS0einl(ie).eck(piLage))
		
		If ieck = 0 Then
			csFehlerzeile = csErrLine
			Exit Function
		End If
		
		'G.Block-Stammdatenschalter abschalten, damit ein explizit für den Einleger eingegebenes Profil erkannt wird
		Dim lBearbeitenBldEinleger_alt As Boolean = gtSchalter.bBearbeitenBldEinleger
		' No path after this line leaves early, so the old value is always written back at the end
		' and the switch is off only during the lookup.
		gtSchalter.bBearbeitenBldEinleger = False

		'Eck-Kennung bestimmen
		psVerb = VERB_Getauscht(STDK_Eckverb_Get(ieck, 1))
		
		pbVerbPruefen = False
		pbGleicheVerbindung = False
		' Only the exact codes GS and GK take the mitre path; kz bit 2 on side 1 or bit 4 on side
		' 2 appends F.
		If (psVerb = "GS") Or (psVerb = "GK") Then
			pbVerbPruefen = True
			pbGleicheVerbindung = True
			If Asc_C(BS0einl(ie).kz) And piLage * 2 Then
				psVerb = psVerb & "F"
			End If
			
			'Beide Glieder prüfen, welcher Gehrungspartner vorhanden
			Dim iANzBldEinl As Short = BSz.iBldEinlGehr
			' The global table BSbldeinlgehr pairs insert sides; a match on either half gives the
			' partner insert, and without a match iebtr keeps the tnr(1) value.
			For ip = 1 To iANzBldEinl
				If (BSbldeinlgehr(ip).iIdx1 = ie) And (BSbldeinlgehr(ip).iLage1 = piLage) Then
					iebtr = BSbldeinlgehr(ip).iIdx2
					Exit For
				ElseIf (BSbldeinlgehr(ip).iIdx2 = ie) And (BSbldeinlgehr(ip).iLage2 = piLage) Then 
					iebtr = BSbldeinlgehr(ip).iIdx1
					Exit For
				End If
			Next ip
			
			If iebtr > 0 Then ieinlprs = BS0einl(iebtr).stdptr
		Else
			
			'ggf. den ersten Einleger
			If BS0bldfelds(iebtr).iAnzEinl > 0 Then
				Dim lVerbund As Boolean = False
				Dim ifeld As Short = BS0bldfelds(iebtr).iErfFeld
				Dim iseite As Short = BS0bldfelds(iebtr).iErfSeite
				Dim iVzKorrektur As Integer = 0 'Einleger
				
				Dim icEinleger As Short = ALLG_EINL_ObersterEinleger(lVerbund, ifeld, iseite, iVzKorrektur, piIdx, BS0bld, BS0felds, BS0einlf, BS0einl, True, False, 0)
				If icEinleger > 5000 Then
					iebtr = icEinleger
				End If
			End If
			
			' iebtr kommt aus BSbldfelds, dort die Snr. lesen und ob die Eintrag in BSprs
			If iebtr > 5000 Then
				ieinlprs = BS0einl(iebtr - 5000).stdptr
			ElseIf BS0bldfelds(iebtr).iSnr > 1000 Then 
				iaktuellerProfilstamm = BS0bldfelds(iebtr).iSnr - 1000
				ieinlprs = BS0prs(iaktuellerProfilstamm).stdptr
			Else
				ieinlprs = BS0bld(BS0bldfelds(iebtr).iSnr).stdptr
			End If
		End If

		' The split into left and right parts uses the BS0prs index kept in iaktuellerProfilstamm
		' from the 1000 range above.
		If ieinlprs > 5000 Then 'das heißt wenn Kunstverb
			ipt = 0
			Call ALLG_PRS_KUNST_SystemStdPtrLR(iaktuellerProfilstamm, BS0z, BS0pfueb, BS0pfteil, iptr, ipt, 0, 0)
			If piLage = 1 Then
				ieinlprs = iptr(1)
			Else
				ieinlprs = iptr(2)
			End If
		End If
		
		If ieinlprs > 0 Then
			psProf = SSKhpv(ieinlprs).sKbez
			PRDK_DickeAnBldEinl = SSKhp(SSKhpv(ieinlprs).iPtrHP).eDicke
		End If

		'G.Block-Stammdatenschalter wiederherstellen
		gtSchalter.bBearbeitenBldEinleger = lBearbeitenBldEinleger_alt
		csFehlerzeile = csErrLine
		
	End Function
	
	''' <summary>
	''' Field-side lookup using mask 8 for side 1 and 16 for side 2 on the kz byte. The masked value
	''' is then 0, 8 or 16, so the single case takes every outcome: 0 reads BS0averb, the others
	''' BS0akverb.
	''' </summary>
	Function PRDK_DickeAnFlg(ByRef pbGleicheVerbindung As Boolean, ByRef psVerb As String, ByRef psProf As String, ByRef piIdx As Short, ByRef piLage As Short, ByRef BS0felds() As Tfeldseite, ByRef BS0averb() As Taverbindung, ByRef BS0akverb() As Takverbindung) As Single
		Dim ip As Short
		Dim ipr As Short
		Dim lPr As Boolean
		Dim ihz As Short 'Eckverbindung
		Dim vbptr As Short 'VBPtr
		Dim eckv As Short 'Zwischenergebnis Flg.Kennung
		Dim Eckm(2) As Short 'Maske
		
		Dim csErrLine As Integer = csFehlerzeile
		
		csFehlerzeile = 6015104
		'ini
		PRDK_DickeAnFlg = -1
		
		pbGleicheVerbindung = False
		'Prüfen Kennung und Lage
		Eckm(1) = 8
		Eckm(2) = 16
		eckv = Asc_C(BS0felds(piIdx).kz) And Eckm(piLage)
		vbptr = BS0felds(piIdx).vbptr(piLage)
		
		Select Case eckv
			Case 0, 8, 16
				If piLage = 1 Then
					' The neighbouring field side is the predecessor for side 1 and the successor
					' for side 2.
					ip = Vorgaengerflg(piIdx, 2, BS0felds)
				Else
					ip = Nachfolgerflg(piIdx, 2, BS0felds, False)
				End If
				
				If eckv = 0 Then
					' Only bit 128 is read here; it picks the side of the corner connection as in
					' PRDK_DickeAnBld.
					lPr = CBool(Asc_C(BS0averb(vbptr).kz) And 128) 
					ihz = BS0averb(vbptr).ptr
				Else
					lPr = CBool(Asc_C(BS0akverb(vbptr).kz) And 128) 
					ihz = BS0akverb(vbptr).ptr
				End If

				If (piLage = 2 And lPr) Or (piLage = 1 And Not lPr) Then
					psVerb = VERB_Getauscht(STDK_Eckverb_Get(ihz, 1))
				Else
					psVerb = VERB_Getauscht(STDK_Eckverb_Get(ihz, 2))
				End If

				If InStr("GS/GK", UCase(psVerb)) > 0 Then
					' hz bit 1 on side 1 or bit 2 on side 2 appends F to a GS/GK code.
					If (Asc_C(BS0felds(piIdx).hz) And piLage) Then psVerb = psVerb & "F"
				End If

				' The neighbour's stdptr is used as it is; unlike the other lookups, pointers
				' above 5000 are not split into parts.
				ipr = BS0felds(ip).stdptr
				If ihz > 0 Then
					If VERB_Getauscht(STDK_Eckverb_Get(ihz, 1)) = VERB_Getauscht(STDK_Eckverb_Get(ihz, 2)) Then pbGleicheVerbindung = True
				End If
		End Select

		If ipr > 0 Then
			psProf = SSKhpv(ipr).sKbez
			PRDK_DickeAnFlg = SSKhp(SSKhpv(ipr).iPtrHP).eDicke
		End If
		
		csFehlerzeile = csErrLine
		
	End Function
	
	'    iLage: Bestimmt die linke(1) oder rechte(2) Seite einer Verbindung
	
	Function PRDK_DickeAnFlgEinl(ByRef pbVerbund As Boolean, ByRef pbVerbPruefen As Boolean, ByRef pbGleicheVerbindung As Boolean, ByRef psVerb As String, ByRef psProf As String, ByRef piIdx As Short, ByRef piLage As Short, ByRef BS0z As Tzaehler, ByRef BS0fz As Tfzaehler, ByRef BS0einlf() As Short, ByRef BS0einl() As Teinleger, ByRef BS0einlgehr() As TzuordnungGehrung, ByRef BS0felds() As Tfeldseite, ByRef BS0bld() As Tblendrahmen, ByRef BS0prs() As Tprs, ByRef BS0iverb() As Tiverbindung, ByRef BS0pfueb() As Tkopplungueberblick, ByRef BS0pfteil() As Tkopplungteil) As Single
		' Follows the same steps as PRDK_DickeAnBldEinl for an insert on a field side, with the
		' mitre pairs and their count passed in as BS0einlgehr and BS0fz.einlgehr; pbVerbund is
		' passed on to ALLG_EINL_ObersterEinleger.
		Dim ie As Short
		Dim ip As Short
		Dim iptr(2) As Short
		Dim ip3 As Short
		Dim iep As Short
		Dim iebtr As Short
		Dim ieck As Short
		Dim iptr2 As Short
		Dim ipt As Short
		Dim ieinlprs As Short
		Dim lBearbeitenBldEinleger_alt As Boolean
		
		Dim csErrLine As Integer = csFehlerzeile
		
		csFehlerzeile = 6015106
		
		'ini
		
		PRDK_DickeAnFlgEinl = -1
		
		'Bestimmung des Einlegers aus dem Feldstamm
		ie = BS0einlf(piIdx)
		
		'Ermitteln der Eckverbindung am Einleger
		iep = BS0einl(ie).vbptr(piLage)
		iebtr = BS0iverb(iep).tnr(1)
		
		ieck = Asc_C(BS0einl(ie).eck(piLage))
		
		If ieck = 0 Then
			csFehlerzeile = csErrLine
			'In der Datenbank ist ein Defekt enthalten
			Exit Function
		End If
		
		'G.Block-Stammdatenschalter abschalten, damit ein explizit für den Einleger eingegebenes Profil erkannt wird
		lBearbeitenBldEinleger_alt = gtSchalter.bBearbeitenBldEinleger
		gtSchalter.bBearbeitenBldEinleger = False
		
		'Eck-Kennung bestimmen
		psVerb = VERB_Getauscht(STDK_Eckverb_Get(ieck, 1))
		
		pbVerbPruefen = False
		pbGleicheVerbindung = False
		If (psVerb = "GS") Or (psVerb = "GK") Then
			pbVerbPruefen = True
			pbGleicheVerbindung = True
			If Asc_C(BS0einl(ie).kz) And piLage * 2 Then
				psVerb = psVerb & "F"
			End If
			
			'Beide Glieder prüfen, welcher Gehrungspartner vorhanden
			iebtr = 0
			For ip = 1 To BS0fz.einlgehr
				If (BS0einlgehr(ip).iIdx1 = ie) And (BS0einlgehr(ip).iLage1 = piLage) Then
					iebtr = BS0einlgehr(ip).iIdx2
					Exit For
				ElseIf (BS0einlgehr(ip).iIdx2 = ie) And (BS0einlgehr(ip).iLage2 = piLage) Then 
					iebtr = BS0einlgehr(ip).iIdx1
					Exit For
				End If
			Next ip
			
			If iebtr > 0 Then
				ieinlprs = BS0einl(iebtr).stdptr
			End If
		Else
			'feldseite bestimmen, in dem die Eckverbindung als Feldecke existiert
			
			ip3 = ALLG_FeldAusEbeneRang(BS0einl(ie).ebene, BS0einl(ie).rang)
			
			'ggf. den ersten Einleger
			If BS0felds(iebtr).anzeinl > 0 Then
				Dim icEinleger As Short = ALLG_EINL_ObersterEinleger(pbVerbund, ip3, iebtr, 0, piIdx, BS0bld, BS0felds, BS0einlf, BS0einl, True, False, 0)
				
				If icEinleger > 5000 Then
					iebtr = icEinleger
				End If
			End If
			
			'Profilwert am Einleger bestimmen
			If iebtr > 5000 Then
				ieinlprs = BS0einl(iebtr - 5000).stdptr
			Else
				
				'Plausicheck, ob Einleger auf der Feldseite oder bei Vollstoß angelegt wurde
				If Asc_C(BSfeldueb(ip3).hz) And 64 Then
					'Wechselfeld
					
					If BSurfelds(BS0felds(iebtr).snr).snr > 0 Then
						' When the field's overview hz has bit 64, the field side's snr leads
						' through BSurfelds. There, above 1000 means a BS0prs element, 1 to 1000
						' means a member of BS0bld, and 0 or less leaves ieinlprs at 0.
						If BSurfelds(BS0felds(iebtr).snr).snr > 1000 Then
							iptr2 = BSurfelds(BS0felds(iebtr).snr).snr - 1000
							ieinlprs = BS0prs(iptr2).stdptr
						Else
							' Feldecke
							iebtr = BSurfelds(BS0felds(iebtr).snr).snr
							ieinlprs = BS0bld(iebtr).stdptr
						
						End If
					End If
				Else
					' Without bit 64, the field side's own stdptr is used.
					ieinlprs = BS0felds(iebtr).stdptr
				End If
			End If
		End If
		
		If ieinlprs > 5000 Then 'das heisst wenn Kunstverb
			ipt = 0
			' iptr2 is set only in the BS0prs branch above; it names the element whose left and
			' right parts are looked up.
			Call ALLG_PRS_KUNST_SystemStdPtrLR(iptr2, BS0z, BS0pfueb, BS0pfteil, iptr, ipt, 0, 0)
			If piLage = 1 Then
				ieinlprs = iptr(1)
			Else
				ieinlprs = iptr(2)
			End If
		End If
		
		If ieinlprs > 0 Then
			psProf = SSKhpv(ieinlprs).sKbez
			PRDK_DickeAnFlgEinl = SSKhp(SSKhpv(ieinlprs).iPtrHP).eDicke
		End If

		'G.Block-Stammdatenschalter wiederherstellen
		gtSchalter.bBearbeitenBldEinleger = lBearbeitenBldEinleger_alt
		
		csFehlerzeile = csErrLine
	End Function
	
	''' <summary>
	''' For coupling part piIdx, the lsnr of its coordinate record for this side says what it meets.
	''' Only values above 1000, meaning a BS0prs element, are handled; all others return -1.
	''' </summary>
	Function PRDK_DickeAnKopp(ByRef psVerb As String, ByRef psProf As String, ByRef piIdx As Short, ByRef piLage As Short, ByRef BS0prs() As Tprs, ByRef BS0kz As Tkpzaehler, ByRef BS0koppueb() As Tkopplungueberblick, ByRef BS0koppteil() As Tkopplungteil, ByRef BS0koppkoord() As Tkopplungkoordinaten, ByRef BS0koppkopie() As Tkopplungkopie) As Single
		Dim ip As Short
		Dim ipr As Short
		Dim ip4 As Short
		Dim iptr As Short
		Dim ipr2 As Short
		
		Dim csErrLine As Integer = csFehlerzeile
		
		csFehlerzeile = 6015108
		
		'ini
		PRDK_DickeAnKopp = -1
		
		'Kopplung auf Flügelrahmen?
		ip4 = BS0koppkoord(BS0koppteil(piIdx).kptr).lsnr(piLage)
		
		If ip4 > 1000 Then
			'Prüfen Kopplungskennung
			
			ipr = Asc_C(BS0koppteil(piIdx).eckptr(piLage))
			' eckptr holds the corner connection as a character code; 0 leaves psVerb unchanged,
			' and no suffix is added here.
			If ipr > 0 Then
				psVerb = VERB_Getauscht(STDK_Eckverb_Get(ipr, 1))
			End If
			Dim lpr As Boolean 'True/False (Profil auf rechter(True)/linker(False) Kopplungsseite
			
			'Bestimmen ob Profil links des Pr-Rahmen oder rechts
			Dim xm As Single = (BS0koppkoord(BS0koppteil(piIdx).kptr).lkoord.ax + BS0koppkoord(BS0koppteil(piIdx).kptr).lkoord.ex) / 2
			Dim ym As Single = (BS0koppkoord(BS0koppteil(piIdx).kptr).lkoord.ay + BS0koppkoord(BS0koppteil(piIdx).kptr).lkoord.ey) / 2
					
			iptr = ip4 - 1000
			
			' If a BS0koppkopie entry has this index as knr, its pnr replaces iptr; otherwise iptr
			' keeps its value.
			For ip = 1 To BS0kz.kpk
				If BS0koppkopie(ip).knr = iptr Then
					iptr = BS0koppkopie(ip).pnr
					Exit For
				End If
			Next ip
			
			' A result of -1 from Vonrechtsoderlinks sets lpr False, and any other result sets it
			' True.
			If Vonrechtsoderlinks("O", 0, BS0prs(iptr).koord.ax, BS0prs(iptr).koord.ay, BS0prs(iptr).koord.ex, BS0prs(iptr).koord.ey, xm, ym) = -1 Then
				lpr = False
			Else
				lpr = True
			End If
			
			'Kopplungsinformation und Profilstamm bestimmen
			For ip = 1 To BS0kz.kpu
				If BS0koppueb(ip).pnr = iptr Then
					If lpr Then
						' The overview entry lists the element's parts from tptr with anzt
						' entries. lpr picks tptr+anzt-2 and otherwise tptr+1, so tptr 10 and anzt
						' 5 give part 13 or part 11.
						ip4 = BS0koppueb(ip).tptr + BS0koppueb(ip).anzt - 2
					Else
						ip4 = BS0koppueb(ip).tptr + 1
					End If
					ipr2 = BS0koppteil(ip4).stdptr
					Exit For
				End If
			Next ip
		End If

		If ipr2 > 0 Then
			psProf = SSKhpv(ipr2).sKbez
			PRDK_DickeAnKopp = SSKhp(SSKhpv(ipr2).iPtrHP).eDicke
		End If
		
		csFehlerzeile = csErrLine
		
	End Function
	
	'    iLage: Bestimmt die linke(1) oder rechte(2) Seite einer Verbindung
	Function PRDK_DickeAnPR(ByRef pbVerbPruefen As Boolean, ByRef pbGleicheVerbindung As Boolean, ByRef psVerb As String, ByRef psProf As String, ByRef piIdx As Short, ByRef piLage As Short, ByRef BS0z As Tzaehler, ByRef BS0bldueb() As Tbldueberblick, ByRef BS0bld() As Tblendrahmen, ByRef BS0prs() As Tprs, ByRef BS0pfueb() As Tkopplungueberblick, ByRef BS0pfteil() As Tkopplungteil, ByRef BS0averb() As Taverbindung, ByRef BS0akverb() As Takverbindung, ByRef BS0iverb() As Tiverbindung) As Single
		
		' hz bits 16 or 32 (for side 1 or 2) end the lookup with -1, and bits 64 or 128 set pr.
		' The mask 3 or 12 picks the connection: 0 is BS0iverb, 1 or 4 is BS0averb, and any other
		' nonzero value is BS0akverb.
		Dim ipr As Short
		Dim ivb As Short
		Dim ibld As Short
		Dim vbptr As Short
		Dim ipr2 As Short
		Dim iptr(2) As Short
		Dim ivbkum As Short
		Dim lpr As Boolean
		Dim bh As Short
		Dim ip4 As Short
		Dim Eckm(2) As Short
		Dim eck As Short
		Dim pr As Boolean
		Dim psKz As String = String.Empty
		Dim csErrLine As Integer = csFehlerzeile
		
		csFehlerzeile = 6015110
		
		PRDK_DickeAnPR = -1
		
		' 16 * piLage is evaluated before And, giving bit 16 for side 1 and bit 32 for side 2.
		If Asc_C(BS0prs(piIdx).hz) And 16 * piLage Then
			csFehlerzeile = csErrLine
			Exit Function
		End If
		
		' The overview number is used below to find the member of BS0bld that carries the same
		' connection.
		ivbkum = Asc_C(BS0prs(piIdx).bldueb)
		
		' Prüfen Kennung
		Eckm(1) = 3
		Eckm(2) = 12
		pbVerbPruefen = False
		pbGleicheVerbindung = False

		pr = CBool(Asc_C(BS0prs(piIdx).hz) And 64 * piLage)
		eck = Asc_C(BS0prs(piIdx).hz) And Eckm(piLage)
		vbptr = BS0prs(piIdx).vbptr(piLage)
		
		Select Case eck
			Case 0
				' For the inner connection, tnr(1) above 1000 is a BS0prs element and anything
				' else a member of BS0bld; jz bit 4 or 8 appends V to the side-1 code.
				ivb = BS0iverb(vbptr).tnr(1)
				If ivb > 1000 Then
					ipr = ivb - 1000
					ipr2 = BS0prs(ipr).stdptr
				Else
					ipr2 = BS0bld(ivb).stdptr
				End If
				ivb = BS0iverb(vbptr).ptr
				If ivb > 0 Then
					psVerb = VERB_Getauscht(STDK_Eckverb_Get(ivb, 1))
					If Asc_C(BS0prs(piIdx).jz) And 4 * piLage Then _
																					psVerb = psVerb & "V"
				End If
			Case Else
				pbVerbPruefen = True
				
				' psKz tells PRDK_DickeAnPR_BldAusVerbindung which corner flags to expect: blank
				' for BS0averb and K for BS0akverb.
				Select Case eck
					Case 1
						psKz = " "
						ivb = BS0averb(vbptr).ptr
						lpr = CBool(Asc_C(BS0averb(vbptr).kz) And 128)
					Case 4
						psKz = " "
						ivb = BS0averb(vbptr).ptr
						lpr = CBool(Asc_C(BS0averb(vbptr).kz) And 128)
					Case Else
						psKz = "K"
						ivb = BS0akverb(vbptr).ptr
						lpr = CBool(Asc_C(BS0akverb(vbptr).kz) And 128)
				End Select
				
				If pr = False Then
					'Die Auswahl der Blendrahmen ist nur zulässig wenn die Ecke  nicht als Profilbezug angelegt
					'wird! Damit wird auch die Profilbestimmung vereinfacht.
					ibld = PRDK_DickeAnPR_BldAusVerbindung(ivbkum, psKz, vbptr, BS0bldueb, BS0bld)
					ipr2 = BS0bld(ibld).stdptr
				End If
				
				' And binds tighter than Or, so this means side 1 with kz bit 8 or side 2 with kz
				' bit 16; bh then chooses the connection side.
				If (piLage = 1) And (Asc_C(BS0prs(piIdx).kz) And 8) = 8 Or ((piLage = 2) And (Asc_C(BS0prs(piIdx).kz) And 16) = 16) Then
					
					bh = 1
					'was hierher bringt, kann kein sonderprs sein
				ElseIf (piLage = 1) And (Asc_C(BS0prs(piIdx).kz) And 16) = 16 Or ((piLage = 2) And (Asc_C(BS0prs(piIdx).kz) And 8) = 8) Then 
					bh = 2
				Else
					'Prüfen ob sonder profil
					ip4 = PRDK_DickeAnPR_LageSonder(piIdx, vbptr, ipr)
					bh = 3 - ip4
					If ip4 > 0 Then ipr2 = BS0prs(ipr).stdptr
				End If

				' The side choice works as in PRDK_DickeAnBld, with bh in place of piLage, and bh
				' 3 reads side 2; the code is kept without VERB_Getauscht here.
				If (bh = 2 And lpr) Or (bh = 1 And Not lpr) Then
					psVerb = STDK_Eckverb_Get(ivb, 1)
				Else
					psVerb = STDK_Eckverb_Get(ivb, 2)
				End If
				
				If InStr("GS/GK", UCase(psVerb)) > 0 Then
					If VERB_Getauscht(STDK_Eckverb_Get(ivb, 1)) = VERB_Getauscht(STDK_Eckverb_Get(ivb, 2)) Then pbGleicheVerbindung = True
				End If

				' iz bit 1 on side 1 or bit 2 on side 2 appends F for any connection code.
				If Asc_C(BS0prs(piIdx).iz) And piLage Then _
																				psVerb = psVerb & "F"
		End Select
		
		' The split into parts uses ipr from the inner connection or from the BSsondprs partner.
		If ipr2 > 5000 Then
			ip4 = 0
			Call ALLG_PRS_KUNST_SystemStdPtrLR(ipr, BS0z, BS0pfueb, BS0pfteil, iptr, ip4, 0, 0)
			If piLage = 1 Then
				ipr2 = iptr(1)
			Else
				ipr2 = iptr(2)
			End If
		End If

		If ipr2 > 0 Then
			psProf = SSKhpv(ipr2).sKbez
			PRDK_DickeAnPR = SSKhp(SSKhpv(ipr2).iPtrHP).eDicke
		End If
		
		csFehlerzeile = csErrLine
		
	End Function
	
	''' <summary>
	''' Walks the ring of members from overview piBldUebNr with Nachfolgerbld. It returns the first
	''' member whose corner, on either side, has the expected kind and the pointer piVbptr, or 0
	''' once the walk is back at its start.
	''' </summary>
	Public Function PRDK_DickeAnPR_BldAusVerbindung(ByRef piBldUebNr As Short, ByRef psKz As String, ByRef piVbptr As Short, ByRef BS0bldueb() As Tbldueberblick, ByRef BS0bld() As Tblendrahmen) As Short
		Dim ih As Short
		Dim eck As Short
		Dim ibs As Short
		Dim Eckm(2) As Short
		Dim eckv(2) As Short
		
		Dim csErrLine As Integer = csFehlerzeile
		
		csFehlerzeile = 6015112
		
		PRDK_DickeAnPR_BldAusVerbindung = 0
		
		' With the same masks as PRDK_DickeAnBld, a K kind expects 4 on corner 1 and 16 on corner
		' 2 (BS0akverb), and otherwise 0 on both (BS0averb).
		Eckm(1) = 6
		Eckm(2) = 24
		
		If psKz = "K" Then
			eckv(1) = 4
			eckv(2) = 16
		Else
			eckv(1) = 0
			eckv(2) = 0
		End If


		ih = BS0bldueb(piBldUebNr).ptr
		ibs = ih
		' A start member with kz bit 1 is skipped by starting at its successor, and ih marks where
		' the loop stops.
		If Asc_C(BS0bld(ibs).kz) And 1 Then
			ibs = Nachfolgerbld(ibs, 1, BS0bld)
			ih = ibs
		End If
		
		Do 
			For eck = 1 To 2
				If (Asc_C(BS0bld(ibs).kz) And Eckm(eck)) = eckv(eck) Then
					If BS0bld(ibs).vbptr(eck) = piVbptr Then
						PRDK_DickeAnPR_BldAusVerbindung = ibs 
						csFehlerzeile = csErrLine
						Exit Function
					End If
				End If
			Next eck
			ibs = Nachfolgerbld(ibs, 1, BS0bld)
		Loop Until ibs = ih
		
		csFehlerzeile = csErrLine
		
	End Function
	
	''' <summary>
	''' Scans BSsondprs for connection piVptr. If piIdx equals pnr(2), the function returns 2 and
	''' writes pnr(1) to piPnr, and the reverse holds for pnr(1); with no match it returns 0 and
	''' leaves piPnr unchanged.
	''' </summary>
	Public Function PRDK_DickeAnPR_LageSonder(ByRef piIdx As Short, ByRef piVptr As Short, ByRef piPnr As Short) As Short
		Dim ip As Short
		Dim ia As Short
		
		Dim csErrLine As Integer = csFehlerzeile
		
		csFehlerzeile = 6015114
		
		PRDK_DickeAnPR_LageSonder = 0
		
		For ia = 1 To BSzsondprs
			If BSsondprs(ia).vbptr = piVptr Then
				For ip = 1 To 2
					If BSsondprs(ia).pnr(ip) = piIdx Then
						piPnr = BSsondprs(ia).pnr(3 - ip)
						PRDK_DickeAnPR_LageSonder = ip
						csFehlerzeile = csErrLine
						Exit Function
					End If
				Next ip
			End If
		Next ia
		
		csFehlerzeile = csErrLine
		
	End Function
End Module
