Option Strict Off
Option Explicit On

Imports Telbetra.Construction.gateways
Imports Telbetra.Construction.Lists
Imports Telbetra.Construction.LegacyGateways
Imports Telbetra.Construction.Text
Imports Telbetra.Construction.Types

Module Erf120
	
	' ***********************************************************************************************
	' *
	' * Stammdaten: Lesen aller notwendigen Satzarten und Bereitstellung von abgeleiteten Daten
	' ***********************************************************************************************
	
	
	Const klModul As Short = 6028 '  Modulnummer
	Const klModulID As Integer = 6028000 ' Modul-ID fuer Fehlermeldungen
	
	''' <summary>
	''' Index into gtVarAllg.sVarNr and sVarBez: 1 wing inside (Fi), 2 wing outside (Fa), 3 frame
	''' inside (Bi). Each reader writes only its own sVarBez slot.
	''' </summary>
	Const kiVarHFluegelInnen As Short = 1 'Festlegung der Variantenreihenfolge
	Const kiVarHFluegelAussen As Short = 2
	Const kiVarHRahmenInnen As Short = 3
	
	
	''' <summary>
	''' Stores the corner-joint index found for key piKenn in eckptr(piIdx) of the current system
	''' SSHblds(SSHz.iRsys), so that entry must already exist.
	''' </summary>
	Public Sub STDH_eckvbPRlesen(ByRef piKenn As Short, ByRef piIdx As Short, ByRef psKz As String)
		
		' ***********************************************************************************************
		' *
		' * Proc/Fktn    : STDH_eckvbPRlesen
		' * Kurzbeschr.  : Lesen Eckverbindungen und deren Preise und Texte
		' *
		' * Parameter    : piKenn   i i   Kennzeichen als Satzschl. in Rahmenprofile.btr
		' *                piIdx    i i   Eckvb-Index
		' *                psKz     i s   Eckvb-Kz
		' *
		' * Bemerkung    : Aufruf aus STDH_systemauswerten;
		' *                Stammdatenzugriff;
		' *                globale Variablen gtSSHdb  i o
		' *
		' **********************************************************************************************
		Dim csAlterFehler As Integer
		Dim iINr As Short
		Dim iFehler As Short
		Dim iBtrFehler As Short
		Dim iLaenge As Integer
		Dim iRec_Len As Short
		Dim sSuchWert As String
		Dim sAnzeige As String
		Dim sKz As String
		Dim sVKz As String
		Dim yDatensatz() As Byte
		Dim yKeyPuffer As Byte16
		
		' Every routine in this module saves csFehlerzeile, sets its own ID and restores the saved
		' value on each exit path, including the early returns. Any new exit must restore it too.
		csAlterFehler = csFehlerzeile
		csFehlerzeile = 6028002
		
		sAnzeige = vbNullString
		sSuchWert = vbNullString
		sKz = vbNullString
		sVKz = vbNullString
		ReDim yDatensatz(2000)
		
		If TPoffen(1) = False Then
			iINr = -1
			STDH_OeffneSH1(iINr)
			If TPoffen(1) = False Then
				csFehlerzeile = csAlterFehler
				Exit Sub
			End If
		End If
		
		iRec_Len = 255 ' Aus Sicherheitsgruenden 255, da Satzlaenge in ?H1K nur 81 Bytes lang
		iLaenge = 0
		iBtrFehler = 0
		' ReDim (2000) gives 2001 bytes; the length passed is the upper bound, 2000.
		iLaenge = UBound(yDatensatz, 1)
		
		' Kopplung zur DLL: Aufbau Such- und Key-Puffer fuer das Lesen von Eckvb
		AufbauBtrKeyAllg("", 0, True, 1, piKenn, False, 0, 0, False, "", 0, yKeyPuffer.y)
		' Key 14 = Element und Kennzeichen
		MkiInByte(0, 14, yKeyPuffer.y)
		
		' Operation 9 is Get Greater or Equal, so the record found may belong to a later key. The
		' check below keeps only a record whose first integer equals piKenn.
		iFehler = BTRCALL(9, gtTPblk(1).y, yDatensatz, iLaenge, yKeyPuffer.y, iRec_Len, iBtrFehler)
		If iFehler = 0 Then
			' When the record found has another key, nothing is stored and no error is recorded;
			' eckptr(piIdx) keeps its value.
			If ALLG_ByteInInteger(1, yDatensatz) = piKenn Then
				' Systemname auslesen
				ALLG_ByteInString(sKz, 3, 11, yDatensatz) ' Eckvb
				sSuchWert = sKz
				sVKz = "6"
				' The type is never a single blank, so STDH_eckverbindung does not read the file
				' again for these joints.
				If piKenn = 92 Or piKenn = 102 Then
					sVKz = "7"
				End If
				ALLG_ByteInString(sKz, 17, 30, yDatensatz) ' Langbez
				sAnzeige = sKz
				
				SSHblds(SSHz.iRsys).eckptr(piIdx) = STDH_eckverbindung(sSuchWert, sVKz, sAnzeige, psKz)
			End If
		Else
			' On a failed read the slot is set to 0, so later lookups see no joint.
			SSHblds(SSHz.iRsys).eckptr(piIdx) = 0
			ALLG_FEHL_aufnehmen(2, 4004, 5, csanzeige & "/PfRi", iFehler + 100)
			If xiProgramm = 1 And (xbLesenPos Or csanzeige > vbNullString) Then
				ALLG_FEHL_aufnehmen(4, 4004, 5, csanzeige & "/PfRi", iFehler + 100)
			End If
		End If
		
		csFehlerzeile = csAlterFehler
		
	End Sub
	
	''' <summary>
	''' Returns the index of the joint named psEckVb in SSHeckvb, appending a new entry when the
	''' name is not yet there. 0 means it could not be added.
	''' </summary>
	Public Function STDH_eckverbindung(ByVal psEckVb As String, ByRef psEckVbTyp As String, ByRef psLangBez As String, ByRef psKz As String) As Short
		' ***********************************************************************************************
		' *
		' * Proc/Fktn    : STD_eckverbindung
		' * Kurzbeschr.  : Suchen der Eckverbindung in gtSDB
		' *
		' * Parameter    : psEckVb  i s  Eckverbindung, nach der gesucht wird
		' *                psEckVbTyp i s Typ der Eckverbindung
		' *
		' * Rückgabewert : Index auf die Eckverbindung im Datenblock (> 0 = ok / 0 = nicht vorhanden)
		' *
		' * Bemerkung    : Rahmensystemdaten
		' *                Stammdatenzugriff;
		' *                globale Variablen gtSSeckvb  i/o
		' *
		' **********************************************************************************************
		Dim csAlterFehler As Integer
		Dim k As Short
		Dim psEckVbName As String
		Dim sLangBez As String
		Dim iBtrFehler As Short
		
		csAlterFehler = csFehlerzeile
		csFehlerzeile = 6028004
		
		psEckVbName = vbNullString
		sLangBez = vbNullString
		
		STDH_eckverbindung = 0
		
		' Names are compared trimmed on both sides, so " ABC" and "ABC " find the same entry.
		psEckVbName = Trim(psEckVb)
		
		' The long name from the file replaces only this copy; the caller's psLangBez is not
		' changed by the read.
		sLangBez = psLangBez
		
		With SSHeckvb
			With SSHz
				
				' Suchen passende Eckverbindung
				For k = 1 To .eckvb
					
					If Trim(SSHeckvb(k).kbez.Value) = psEckVbName Then
						
						Exit For
						
					End If
					
				Next k
				
				' If the loop ends without Exit For, k is SSHz.eckvb + 1, so k <= SSHz.eckvb means
				' a match was found.
				If k <= SSHz.eckvb Then
					
					STDH_eckverbindung = k
					
				Else
					' Only a type of exactly one blank triggers a file read. Any other type is
					' stored as given, and iBtrFehler keeps its initial 0, so the entry is
					' appended without a read.
					If psEckVbTyp.Equals(" ") = True Then
						STDH_eckverbindunglesen(psEckVb, psEckVbTyp, sLangBez, iBtrFehler)
					End If
					
					' Einsetzen neue Eckverbindung
					If iBtrFehler = 0 Then
						
						' A failed read sets iBtrFehler to -1, so no entry is appended and 0 is
						' returned.
						SSHz.eckvb = SSHz.eckvb + 1
						
						ReDim Preserve SSHeckvb(SSHz.eckvb)
						Initialize(SSHeckvb)
						
						STDH_eckverbindung = SSHz.eckvb
						
						SSHeckvb(SSHz.eckvb).kbez = psEckVbName
						' typ and kz each keep one character. psEckVbTyp may have been replaced by
						' the file read above.
						SSHeckvb(SSHz.eckvb).typ = StringTools.GetChar(psEckVbTyp)
						SSHeckvb(SSHz.eckvb).sLangbez = sLangBez
						SSHeckvb(SSHz.eckvb).kz = StringTools.GetChar(psKz)
					End If
				End If
				
			End With
		End With
		
		csFehlerzeile = csAlterFehler
		
	End Function
	''' <summary>
	''' Reads the joint record by exact name (Get Equal). It returns the type (offset 47, 1 char)
	''' and the long name (17–46) through the ByRef parameters. piFehler is written only on failure,
	''' as -1, so callers must preset it to 0.
	''' </summary>
	Public Sub STDH_eckverbindunglesen(ByVal psEckVb As String, ByRef psEckVbTyp As String, ByRef psLangBez As String, ByRef piFehler As Short)
		' ***********************************************************************************************
		' *
		' * Proc/Fktn    : STD_eckverbindunglesen
		' * Kurzbeschr.  : Lesen EckverbindungTyp fuer Stammdatenleser in ?H1K.btr
		' *
		' * Parameter    : psEckVb  i s  Eckverbindung, nach der gesucht wird
		' *                psEckVbTyp i/o s Typ der Eckverbindung
		' *
		' * Bemerkung    : Rahmensystemdaten
		' *                Stammdatenzugriff;
		' *                globale Variablen gtSSeckvb  i/o
		' *
		' **********************************************************************************************
		
		Dim csAlterFehler As Integer
		Dim iINr As Short
		Dim iFehler As Short
		Dim iBtrFehler As Short
		Dim iLaenge As Integer
		Dim iRec_Len As Short
		Dim sAnzeige As String
		Dim yDatensatz() As Byte
		Dim yKeyPuffer As Byte14
		
		csAlterFehler = csFehlerzeile
		csFehlerzeile = 6028006
		
		sAnzeige = vbNullString
		ReDim yDatensatz(534)
		
		If TPoffen(1) = False Then
			iINr = -1
			STDH_OeffneSH1(iINr)
			If TPoffen(1) = False Then
				csFehlerzeile = csAlterFehler
				Exit Sub
			End If
		End If
		
		iRec_Len = 255
		iLaenge = 0
		iBtrFehler = 1
		iLaenge = UBound(yDatensatz, 1)
		
		' Kopplung zur DLL: Aufbau Such- und Key-Puffer fuer das Lesen von Eckvb
		AufbauBtrKeyAllg(psEckVb, 0, True, 12, 0, False, 0, 0, False, "", 0, yKeyPuffer.y)
		
		iFehler = BTRCALL(5, gtTPblk(1).y, yDatensatz, iLaenge, yKeyPuffer.y, iRec_Len, iBtrFehler)
		If iFehler = 0 Then
			ALLG_ByteInString(psEckVbTyp, 47, 1, yDatensatz) ' Eckvb Typ  (Profiltyp vom Element "Eck"))
			ALLG_ByteInString(sAnzeige, 17, 30, yDatensatz) ' Langbez
			psLangBez = sAnzeige
		Else
			piFehler = -1
			ALLG_FEHL_aufnehmen(2, 4001, 5, csanzeige & "/" & psEckVb, iFehler + 100)
			If xiProgramm = 1 And (xbLesenPos Or csanzeige > vbNullString) Then
				ALLG_FEHL_aufnehmen(4, 4001, 5, csanzeige & "/" & psEckVb, iFehler + 100)
			End If
		End If
		
		csFehlerzeile = csAlterFehler
		
	End Sub
	''' <summary>
	''' Record layout read here, by 1-based offset: 17–46 long name, 47–112 six 11-char cross
	''' sections, 113–142 six 5-char widths, 143–186 four 11-char corner joints, 187 NF flag,
	''' 188–195 Uf value, 196 extra-element flag. Example: cross section 6 starts at 47 + 5 × 11 =
	''' 102 and ends at 112, right before the first width at 113.
	''' </summary>
	Public Sub STDH_systemauswerten(ByRef pyDaten() As Byte)
		' ***********************************************************************************************
		' *
		' * Proc/Fktn    : STDH_systemauswerten
		' * Kurzbeschr.  : Allgemeine Daten eines Systems in SSHblds uebertragen
		' *
		' * Parameter    : pyDaten   i  L  Puffer mit Datensatz (221 Bytes)
		' *
		' * Bemerkung    : wird aufgerufen aus STDH_systemlesen;
		' *                Stammdatenzugriff;
		' *                globale Variablen gtSSHblds  i/o
		' *
		' **********************************************************************************************
		Dim csAlterFehler As Integer
		Dim iK As Short
		Dim iWk(6) As Short
		Dim bNF As Boolean
		Dim sWk As String
		
		csAlterFehler = csFehlerzeile
		csFehlerzeile = 6028008
		
		sWk = vbNullString
		
		ALLG_ByteInString(sWk, 17, 30, pyDaten) ' Langbez
		SSHblds(SSHz.iRsys).sLangbez = sWk
		
		'Spiegeln je systemkennzeichen
		ALLG_ByteInString(sWk, 187, 1, pyDaten) ' ProfMitNf
		' Any character other than a single blank counts as set. bNF then switches cross section 3
		' to the Winkelschiene lookup below.
		bNF = Not sWk.Equals(" ")
		
		ALLG_ByteInString(sWk, 188, 8, pyDaten)
		' Val reads the leading number of the 8 characters; a blank or non-numeric field gives 0.
		SSHblds(SSHz.iRsys).eUfWert = Val(sWk)
		
		'Zusatzelemente jeweils für das Gesamtsystem setzen
		ALLG_ByteInString(sWk, 196, 1, pyDaten)
		' This only sets the flag; a record without it never clears a value that is already True.
		If ALLG_angeXt(Right(sWk, 1)) = True Then
			SSHblds(SSHz.iRsys).bZusatzProfJeElement = True
		End If
		
		' First argument to STDH_Querschnitt for each cross section: 20 for slots 1–4, 90 for slot
		' 5, 100 for slot 6.
		For iK = 1 To 4
			iWk(iK) = 20
		Next 
		iWk(5) = 90
		iWk(6) = 100
		
		For iK = 1 To 4
			ALLG_ByteInString(sWk, 143 + (iK - 1) * 11, 11, pyDaten)
			' The type is passed as a single blank, so STDH_eckverbindung reads the joint type
			' from the file when the name is new. These four slots are tagged "B".
			SSHblds(SSHz.iRsys).eckptr(iK) = STDH_eckverbindung(sWk, " ", vbNullString, "B")
		Next 
		
		' Eckverbindungen für Pfosten/Riegel
		STDH_eckvbPRlesen(91, 5, "P")
		STDH_eckvbPRlesen(92, 6, "P")
		STDH_eckvbPRlesen(101, 7, "R")
		STDH_eckvbPRlesen(102, 8, "R")
		
		For iK = 1 To 6
			ALLG_ByteInString(sWk, 47 + (iK - 1) * 11, 11, pyDaten)
			If bNF And iK = 3 Then 'Winkelschiene ist speziell zu behandeln
				SSHblds(SSHz.iRsys).qptr(iK) = STDH_Winkelschiene(sWk)
			Else
				SSHblds(SSHz.iRsys).qptr(iK) = STDH_Querschnitt(iWk(iK), sWk, 0, 0)
			End If
		Next 
		
		For iK = 1 To 6
			If bNF And iK = 3 Then
				' STDH_Winkelschiene results above 1000 index SSHwisch offset by 1000, so 1003
				' gives SSHwisch(3), and the width then comes from that entry. For a result of
				' 1000 or less, breite(3) is not set at all.
				If SSHblds(SSHz.iRsys).qptr(iK) > 1000 Then
					SSHblds(SSHz.iRsys).breite(iK) = SSHwisch(SSHblds(SSHz.iRsys).qptr(iK) - 1000).ebld
				End If
			Else
				' Breiten
				ALLG_ByteInString(False, False, sWk, 113 + (iK - 1) * 5, 5, pyDaten)
				SSHblds(SSHz.iRsys).breite(iK) = Val(sWk)
			End If
		Next 
		
		
		' Slots 9 and 10 are not in the record. They are copied from system iIdxRsys when that
		' index is set and differs from the current one; otherwise they are left as they are.
		If SSHz.iIdxRsys > 0 AndAlso SSHz.iIdxRsys <> SSHz.iRsys Then
			For iK = 9 To 10
				SSHblds(SSHz.iRsys).eckptr(iK) = SSHblds(SSHz.iIdxRsys).eckptr(iK)
			Next 
		End If
		
		
		
		csFehlerzeile = csAlterFehler
		
	End Sub
	Public Function STDH_systemlesen(ByVal psRahmenSystem As String, Optional ByVal pbSystemUmsetzenBeiSpiegelPostion As Boolean = False, Optional ByVal pbPlausi As Boolean = False) As Short
		' ***********************************************************************************************
		' *
		' * Proc/Fktn    : STDH_systemlesen
		' * Kurzbeschr.  : Lesen System und abgeleitete Daten in SSHblds uebertragen
		' *
		' * Parameter    : psRahmenSystem i s   Systemname (Rahmensystemname)
		' *
		' * Rückgabewert : Index innerhalb SSHblds
		' *
		' * Bemerkung    : wird aufgerufen aus STDH_LiesRahmensystem;
		' *                Stammdatenzugriff;
		' *                globale Variablen gtSSHblds  i/o
		' *
		' **********************************************************************************************
		Dim csAlterFehler As Integer
		Dim iSh4 As Short
		Dim iFehler As Short
		Dim iBtrFehler As Short
		Dim iLaenge As Integer
		Dim iRec_Len As Short
		Dim Sys As Short
		Dim yDatensatz() As Byte
		Dim yKeyPuffer As Byte14
		
		csAlterFehler = csFehlerzeile
		csFehlerzeile = 6028010
		
		ReDim yDatensatz(500)
		
		' The stored name is trimmed, but psRahmenSystem is compared as given. A name passed with
		' surrounding blanks is never found here and is read from the file again.
		For iSh4 = 1 To SSHz.iRsys
			If Trim(SSHblds(iSh4).sKbez.ToString) = psRahmenSystem Then
				STDH_systemlesen = iSh4
				csFehlerzeile = csAlterFehler
				Exit Function
			End If
		Next iSh4
		
		STDH_systemlesen = 0
		
		If TPoffen(4) = False Then
			iSh4 = -1
			STDH_OeffneSH4(iSh4)
			If TPoffen(4) = False Then
				csFehlerzeile = csAlterFehler
				Exit Function
			End If
		End If
		
		iBtrFehler = 1
		iRec_Len = 255 ' Aus Sicherheitsgruenden 255, da Satzlaenge in ?H4K nur 31 Bytes lang
		iLaenge = 0
		iLaenge = UBound(yDatensatz, 1)
		
		csanzeige = psRahmenSystem
		
		' Kopplung zur DLL: Aufbau Such- und Key-Puffer fuer das Lesen von Hoeheposition (SSH4) des Systems
		AufbauBtrKeyAllg(psRahmenSystem, 0, True, 12, 0, False, 0, 0, False, "", 0, yKeyPuffer.y)
		
		' Operation 5 (Get Equal) returns only a record whose key matches the system name exactly.
		' A nonzero status leaves SSHblds unchanged and returns 0.
		iFehler = BTRCALL(5, gtTPblk(4).y, yDatensatz, iLaenge, yKeyPuffer.y, iRec_Len, iBtrFehler)
		If iFehler = 0 Then
			SSHz.iRsys = SSHz.iRsys + 1
			ReDim Preserve SSHblds(SSHz.iRsys)
			Initialize(SSHblds)
			
			SSHblds(SSHz.iRsys).sKbez = psRahmenSystem
			
			STDH_systemlesen = SSHz.iRsys
			' STDH_systemauswerten and the corner-joint readers it calls all write into
			' SSHblds(SSHz.iRsys). The new entry must therefore be appended and its sKbez set
			' before this call. csanzeige must also still hold the system name here, because those
			' readers use it in their error texts.
			STDH_systemauswerten(yDatensatz)
			
			Sys = ALLG_ByteInInteger(1, yDatensatz)
			
			STDRU_Texte(1, 4, Sys, psRahmenSystem, vbNullString, SSHblds(SSHz.iRsys).sDruckText)
			
		Else
			' Plausibility callers get only message 500. Normal callers get 1001, plus a second
			' entry at level 4 when xiProgramm is 1 and xbLesenPos is set.
			If pbPlausi Then
				ALLG_FEHL_aufnehmen(2, 500, 8, csanzeige, iFehler + 100)
			Else
				ALLG_FEHL_aufnehmen(2, 1001, 8, csanzeige, iFehler + 100)
				If xiProgramm = 1 And xbLesenPos Then
					ALLG_FEHL_aufnehmen(4, 1001, 8, csanzeige, iFehler + 100)
				End If
			End If
		End If
		' Cleared on every path past the cache check, so later messages do not carry this system
		' name.
		csanzeige = vbNullString
		
		' A cache hit returns earlier, so this conversion runs only after a fresh read or a failed
		' one.
		If pbSystemUmsetzenBeiSpiegelPostion Then
			STD_UmsetzenSystemeBeiSpiegelPosition(False)
		End If
		
		csFehlerzeile = csAlterFehler
		
	End Function
	
	''' <summary>
	''' Reads the three variant kinds whose numbers are set in gtVarAllg.sVarNr(1..3), then the four
	''' rebate variants named in psNutFalz(1..4). psNutFalz must have an upper bound of at least 4.
	''' </summary>
	Public Sub STDH_Variantendaten(ByRef psNutFalz() As String)
		
		' ***********************************************************************************************
		' Kurzbeschreibung:
		'     Setzen Variantendaten in den Bereich SSHvar und setzen verschiedener Hilfspointer
		'
		' Parameter   :  psNutFalz() i s Array mit den Namen der Nut-Falz-Kombinationen
		' ***********************************************************************************************
		Dim csAlterfehler As Integer
		Dim iVar, jVar As Short
		Dim aVarSort(4) As Short
		Dim sVar As String
		
		csAlterfehler = csFehlerzeile
		csFehlerzeile = 6028012
		
		ReDim aVarSort(4)
		sVar = vbNullString
		
		' Setzen Struktur SSHvar und gtSSBldEinl zu Varianten BldEiInnnenanschlag, FlgaussAnschlag und Bildinnenanschlag, 'Daten aus Datei xxx
		' Bildanschlaege
		For iVar = 1 To 3
			With gtVarAllg
				' A blank or empty variant number does not compare greater than 11 blanks and is
				' skipped.
				If .sVarNr(iVar) > Space(11) Then
					' Set once any variant is present and never cleared here.
					.bVarianteAktiv = True
					
					Select Case iVar
						' Lesen Variantendaten zu Bildinnenanschlag und Inneneinleger
						Case kiVarHFluegelInnen
							STDH_Variantendaten_Fi()
						' Lesen Variantendaten zu Bildaussenanschlag und Aussenabschluesse
						Case kiVarHFluegelAussen
							STDH_Variantendaten_Fa()
						Case kiVarHRahmenInnen
							' Lesen Daten von Bildinnenanschlag und Bildeinleger
							STDH_Variantendaten_Bi()
					End Select
				End If
			End With
		Next iVar
		' Array aVarSort nun umspeichern, da ja bei BtrFile die Variantendaten jeweils Rahmeninnen, Rahmenaussen, Flügelinnen, Flügelaussen
		' abgehandelt worden sind
		aVarSort(1) = 2 ' kiVarFi
		' psNutFalz is in a different order from iPtrNF: psNutFalz(1) goes to iPtrNF(2), (2) to
		' (4), (3) to (1) and (4) to (3).
		aVarSort(2) = 4 '& kiVarFa
		aVarSort(3) = 1 '& kiVarBi
		aVarSort(4) = 3 '& kiVarBa
		
		' Lesen zu den Variantendaten die Nut-Falz-Konstellationen und Übernahme von Artr und Preis
		For iVar = 1 To 4
			' A blank name or a failed read gives 0, and that 0 is stored as the pointer.
			jVar = STDH_Variantendaten_NutFalz(psNutFalz(iVar))
			gtVarAllg.iPtrNF(aVarSort(iVar)) = jVar
		Next iVar
		
		csFehlerzeile = csAlterfehler
		
	End Sub
	''' <summary>
	''' Reads the kind-502 variant for sVarNr(3): first the header record with the allowed systems,
	''' then every following kind-502 record, appending its slots to gtVarBi, gtVarBiFw,
	''' gtVarBldEinl or gtVarBldEinlFw. The counters in gtVarAllg are only ever increased, so a
	''' second call appends to what is already there.
	''' </summary>
	Public Sub STDH_Variantendaten_Bi()
		
		' ***********************************************************************************************
		' *
		' * Proc/Fktn    : STDH_Variantendaten_Bi
		' * Kurzbeschr.  : Lesen der Variantendaten zu Bi
		' *                Bi =>Bildinnenanschlag; Bildeinlaeger
		' *
		' * Parameter    : keine
		' *
		' * Bemerkung    : aufgerufen aus STDH_Variantendaten;
		' *                Lesen Stammdateien;
		' *
		' **********************************************************************************************
		Dim csAlterFehler As Integer
		Dim iV, kV, kK, lV As Short
		Dim iFehler As Short
		Dim iBtrFehler As Short
		Dim iLaenge As Integer
		Dim iRec_Len As Short
		Dim yStatus As Byte
		Dim sFehler As String
		Dim sHoelza As String
		Dim sZwi, sStr As String
		Dim asPos(5) As String
		Dim yDatensatz() As Byte
		Dim yKeyPuffer As Byte16
		Dim iStatus() As Short
		Dim bBi() As Boolean
		Dim bBiIF() As Boolean
		Dim bSysOk As Boolean
		
		
		csAlterFehler = csFehlerzeile
		csFehlerzeile = 6028014
		
		ReDim iStatus(3)
		ReDim bBi(3)
		ReDim bBiIF(3)
		sZwi = vbNullString
		sStr = vbNullString
		ReDim asPos(5)
		Initialize(asPos, vbNullString)
		
		ReDim yDatensatz(2000)
		
		If TPoffen(1) = False Then
			iV = 0
			STDH_OeffneSH1(iV)
			If TPoffen(1) = False Then
				csFehlerzeile = csAlterFehler
				Exit Sub
			End If
		End If
		
		sHoelza = RTrim(CSaftmerk.bldholz.Value)
		
		iRec_Len = 255 ' Aus Sicherheitsgruenden 255, da Satzlaenge in ?H1K nur 81 Bytes lang
		iBtrFehler = 0
		iLaenge = 0
		iLaenge = UBound(yDatensatz, 1)
		
		' Kopplung zur DLL: Aufbau Such- und Key-Puffer fuer das Lesen von Holzarten
		AufbauBtrKeyAllg("  " & gtVarAllg.sVarNr(3).ToString(), 0, True, 1, 502, False, 0, 0, True, "B", 16, yKeyPuffer.y)
		MkiInByte(0, 14, yKeyPuffer.y)
		
		iFehler = BTRCALL(5, gtTPblk(1).y, yDatensatz, iLaenge, yKeyPuffer.y, iRec_Len, iBtrFehler)
		If iFehler = 0 Then
			ALLG_ByteInString(sFehler, 17, 31, yDatensatz)
			gtVarAllg.sVarBez(3) = Trim(Left(sFehler, 30))
			If ALLG_angeXt(Right(sFehler, 1)) Then gtVarAllg.bMitBeschlagBi = True
			
			bSysOk = False
			' Scans 22-char pairs from offset 48 up to half of iLaenge as it stands after the
			' read. With iLaenge at 2000 that gives kV = 48, 70, …, 994.
			For kV = 48 To iLaenge / 2 Step 22
				ALLG_ByteInString(sFehler, kV, 22, yDatensatz)
				asPos(1) = Left(sFehler, 11)
				asPos(2) = Right(sFehler, 11)
				' A pair whose first field starts with "1" names a wood, and the variant applies
				' when it equals the current wood or is "*". Any other pair with a non-blank
				' second field is added to gsZulSysB.
				If Left(asPos(1), 1) = "1" Then
					If RTrim(asPos(2)) = sHoelza Or Trim(asPos(2)) = "*" Then
						bSysOk = True
					End If
				Else
					' Aufnahme Bildinnen- bzw Rahmeneinleger im Internen Feld
					If asPos(2) > Space(11) Then
						gtVarAllg.iZulSysBi = gtVarAllg.iZulSysBi + 1
						ReDim Preserve gsZulSysB(gtVarAllg.iZulSysBi)
						Initialize(gsZulSysB, vbNullString)
						gsZulSysB(gtVarAllg.iZulSysBi) = Trim(asPos(2))
					End If
				End If
			Next kV
			
			' Without a matching wood the variant is not applied: iZulSysBi is reset and the rows
			' are not read. gsZulSysB keeps its size.
			If bSysOk = False Then
				gtVarAllg.iZulSysBi = 0
				csFehlerzeile = csAlterFehler
				Exit Sub
			End If
			
		Else
			ALLG_FEHL_aufnehmen(2, 1017, 5, gtVarAllg.sVarNr(3).Value, iFehler + 100)
			' Sets the shared failure flag, which the Fa and Fi readers also set.
			gtSchalter.bFehlerVarianteHolz = True
			If xiProgramm = 1 And xbLesenPos Then
				ALLG_FEHL_aufnehmen(4, 1017, 5, gtVarAllg.sVarNr(3).Value, iFehler + 100)
			End If
			csFehlerzeile = csAlterFehler
			Exit Sub
		End If
		
		' Operation 6 (Get Next) continues from the last record found, using the same key buffer.
		' The loop ends only on a nonzero status, so records of other kinds are skipped rather
		' than ending the read.
		Do Until iFehler <> 0
			
			ReDim yDatensatz(2000)
			iRec_Len = 255
			iBtrFehler = 0
			iLaenge = UBound(yDatensatz, 1)
			
			iFehler = BTRCALL(6, gtTPblk(1).y, yDatensatz, iLaenge, yKeyPuffer.y, iRec_Len, iBtrFehler)
			If iFehler = 0 Then
				
				' A record counts only when its kind is 502 and the integer at offset 14 is
				' positive.
				If (ALLG_ByteInInteger(1, yDatensatz) = 502) And (ALLG_ByteInInteger(14, yDatensatz) > 0) Then
					
					For iV = 1 To 3
						
						bBi(iV) = False
						bBiIF(iV) = False
						iStatus(iV) = 0
						' Three 62-char slots at 17, 79 and 141, ending at 202. Within a slot:
						' 1–11 insert, 12–22 frame inner stop, 23–40 fitting with blanks removed,
						' 41–51 insert variant, 52–62 stop variant.
						ALLG_ByteInString(sFehler, 17 + (iV - 1) * 62, 62, yDatensatz)
						
						For kV = 1 To 2
							asPos(kV) = Trim(Mid(sFehler, 1 + (kV - 1) * 11, 11))
						Next kV
						asPos(3) = Trim(Mid(sFehler, 23, 18))
						If asPos(3) <> vbNullString Then
							asPos(3) = Replace(asPos(3), " ", vbNullString)
						End If
						For kV = 1 To 2
							asPos(3 + kV) = Trim(Mid(sFehler, 41 + (kV - 1) * 11, 11))
						Next kV
						
						' A slot counts only when its second field is filled. An empty first field
						' selects gtVarBi or gtVarBiFw; a filled one selects gtVarBldEinl or
						' gtVarBldEinlFw.
						If asPos(2) <> vbNullString Then
							
							' The flag character at 242, 254 or 266 selects the Fw list.
							ALLG_ByteInString(False, False, sFehler, 242 + (iV - 1) * 12, 1, yDatensatz)
							
							If ALLG_angeXt(sFehler) Then bBiIF(iV) = True
							
							If asPos(1) = vbNullString Then
								bBi(iV) = True
								
								If bBiIF(iV) Then
									gtVarAllg.iBldIFw = gtVarAllg.iBldIFw + 1
									ReDim Preserve gtVarBiFw(gtVarAllg.iBldIFw)
									Initialize(gtVarBiFw)
									gtVarBiFw(gtVarAllg.iBldIFw).sBldI = asPos(2)
									gtVarBiFw(gtVarAllg.iBldIFw).sBeschlag = asPos(3)
									gtVarBiFw(gtVarAllg.iBldIFw).sBldIVar = asPos(5)
									' iStatus keeps the index in the chosen list, so the two later
									' loops write to the same entry.
									iStatus(iV) = gtVarAllg.iBldIFw
								Else
									gtVarAllg.iBldI = gtVarAllg.iBldI + 1
									ReDim Preserve gtVarBi(gtVarAllg.iBldI)
									Initialize(gtVarBi)
									gtVarBi(gtVarAllg.iBldI).sBldI = asPos(2)
									gtVarBi(gtVarAllg.iBldI).sBeschlag = asPos(3)
									gtVarBi(gtVarAllg.iBldI).sBldIVar = asPos(5)
									iStatus(iV) = gtVarAllg.iBldI
								End If
							Else
								If bBiIF(iV) Then
									gtVarAllg.iBldEinlFw = gtVarAllg.iBldEinlFw + 1
									ReDim Preserve gtVarBldEinlFw(gtVarAllg.iBldEinlFw)
									Initialize(gtVarBldEinlFw)
									gtVarBldEinlFw(gtVarAllg.iBldEinlFw).sEinlA = asPos(1)
									gtVarBldEinlFw(gtVarAllg.iBldEinlFw).sBldI = asPos(2)
									gtVarBldEinlFw(gtVarAllg.iBldEinlFw).sBeschlag = asPos(3)
									gtVarBldEinlFw(gtVarAllg.iBldEinlFw).sEinlAVar = asPos(4)
									gtVarBldEinlFw(gtVarAllg.iBldEinlFw).sBldIVar = asPos(5)
									iStatus(iV) = gtVarAllg.iBldEinlFw
								Else
									gtVarAllg.iBldEinl = gtVarAllg.iBldEinl + 1
									ReDim Preserve gtVarBldEinl(gtVarAllg.iBldEinl)
									Initialize(gtVarBldEinl)
									gtVarBldEinl(gtVarAllg.iBldEinl).sEinlA = asPos(1)
									gtVarBldEinl(gtVarAllg.iBldEinl).sBldI = asPos(2)
									gtVarBldEinl(gtVarAllg.iBldEinl).sBeschlag = asPos(3)
									gtVarBldEinl(gtVarAllg.iBldEinl).sEinlAVar = asPos(4)
									gtVarBldEinl(gtVarAllg.iBldEinl).sBldIVar = asPos(5)
									iStatus(iV) = gtVarAllg.iBldEinl
								End If
							End If
						End If
					Next iV
					
					For iV = 1 To 3
						' Lesen zu jeder Bi-Variante Profiltyp und Bi-Querschnitt
						ALLG_ByteInString(True, False, sFehler, 203 + (iV - 1) * 13, 13, yDatensatz)
						asPos(1) = Trim(Mid(sFehler, 1, 2)) 'hier steht der Profiltyp und die Profilnummer
						asPos(2) = Trim(Mid(sFehler, 3, 11))
						yStatus = 0
						If asPos(1) <> vbNullString Then
							' yStatus is a Byte. Two digits fit in 0–99, but a negative value
							' would fail the conversion with an overflow.
							yStatus = Val(asPos(1))
						End If
						
						If bBi(iV) Then
							If bBiIF(iV) Then
								gtVarBiFw(iStatus(iV)).yProfilTyp = yStatus
								gtVarBiFw(iStatus(iV)).sQuer = asPos(2)
								gtVarBiFw(iStatus(iV)).iQuerLg = Len(asPos(2))
							Else
								gtVarBi(iStatus(iV)).yProfilTyp = yStatus
								gtVarBi(iStatus(iV)).sQuer = asPos(2)
								gtVarBi(iStatus(iV)).iQuerLg = Len(asPos(2))
							End If
						Else
							If bBiIF(iV) Then
								gtVarBldEinlFw(iStatus(iV)).yProfilTyp = yStatus
								gtVarBldEinlFw(iStatus(iV)).sQuer = asPos(2)
								gtVarBldEinlFw(iStatus(iV)).iQuerLg = Len(asPos(2))
							Else
								gtVarBldEinl(iStatus(iV)).yProfilTyp = yStatus
								gtVarBldEinl(iStatus(iV)).sQuer = asPos(2)
								gtVarBldEinl(iStatus(iV)).iQuerLg = Len(asPos(2))
							End If
						End If
						
					Next iV
					
					For iV = 1 To 3
						' Lesen, falls vorhanden, die Bildinnenanschlaege fuer die Fluegel als Werte fuer Fw
						If bBiIF(iV) = True Then
							' Twelve characters at 242, 254 and 266: the flag read above, followed
							' by the 11-char Fw value.
							ALLG_ByteInString(True, False, sFehler, 242 + (iV - 1) * 12, 12, yDatensatz)
							sFehler = Trim(Mid(sFehler, 2)) ' vorderes Flag abschneiden
							If bBi(iV) = True Then
								gtVarBiFw(iStatus(iV)).sBldIFw = sFehler
							Else
								gtVarBldEinlFw(iStatus(iV)).sBldIFw = sFehler
							End If
						End If
					Next iV
					
				End If
			End If
		Loop 
		
		' Umsortierung bei gtVarBiFw und gtVarBldEinlFw
		For iV = 1 To gtVarAllg.iBldIFw - 1
			For kV = iV + 1 To gtVarAllg.iBldIFw
				If gtVarBiFw(iV).sBldIFw = "" Then
					If gtVarBiFw(kV).sBldIFw <> "" Then Swap(gtVarBiFw(iV), gtVarBiFw(kV))
				End If
			Next kV
		Next iV
		For iV = 1 To gtVarAllg.iBldEinlFw - 1
			For kV = iV + 1 To gtVarAllg.iBldEinlFw
				If gtVarBldEinlFw(iV).sBldIFw = "" Then
					If gtVarBldEinlFw(kV).sBldIFw <> "" Then Swap(gtVarBldEinlFw(iV), gtVarBldEinlFw(kV))
				End If
			Next kV
		Next iV
		
		csFehlerzeile = csAlterFehler
		
	End Sub
	''' <summary>
	''' Follows the same scheme as STDH_Variantendaten_Bi, for kind 501 and sVarNr(2), with 66-char
	''' slots and a position code in each slot. Results go to gtVarFa, gtVarFaBi or gtVarFaBiFw.
	''' </summary>
	Public Sub STDH_Variantendaten_Fa()
		
		' ***********************************************************************************************
		' *
		' * Proc/Fktn    : STDH_Variantendaten_Fa
		' * Kurzbeschr.  : Lesen der Variantendaten zu Fa:
		' *                Fa = Fluegelaussenanschlag; Fluegeleinlaeger
		' *
		' * Parameter    : keine
		' *
		' * Bemerkung    : aufgerufen aus STDH_Variantendaten;
		' *                Lesen Stammdateien;
		' *
		' **********************************************************************************************
		Dim csAlterFehler As Integer
		Dim iK, kK, iR, lK As Short
		Dim iFehler As Short
		Dim iBtrFehler As Short
		Dim iLaenge As Integer
		Dim iRec_Len As Short
		Dim yStatus As Byte
		Dim sFehler As String
		Dim sZwi As String
		Dim asPos(6) As String
		Dim yDatensatz() As Byte
		Dim yKeyPuffer As Byte16
		Dim iStatus() As Short
		Dim bFa() As Boolean
		Dim bFaIF() As Boolean
		
		csAlterFehler = csFehlerzeile
		csFehlerzeile = 6028016
		
		ReDim iStatus(3)
		ReDim bFa(3)
		ReDim bFaIF(3)
		sFehler = vbNullString
		sZwi = vbNullString
		ReDim asPos(6)
		Initialize(asPos, vbNullString)
		
		ReDim yDatensatz(1200)
		
		If TPoffen(1) = False Then
			iK = 0
			STDH_OeffneSH1(iK)
			If TPoffen(1) = False Then
				csFehlerzeile = csAlterFehler
				Exit Sub
			End If
		End If
		
		iRec_Len = 255
		iLaenge = 0
		iBtrFehler = 0
		iLaenge = UBound(yDatensatz, 1)
		
		' Kopplung zur DLL: Aufbau Such- und Key-Puffer fuer das Lesen von Varianten-Rahmenfluegelaussen
		AufbauBtrKeyAllg("  " & gtVarAllg.sVarNr(2).ToString(), 0, True, 1, 501, False, 0, 0, True, "F", 16, yKeyPuffer.y)
		MkiInByte(0, 14, yKeyPuffer.y)
		
		iFehler = BTRCALL(5, gtTPblk(1).y, yDatensatz, iLaenge, yKeyPuffer.y, iRec_Len, iBtrFehler)
		If iFehler = 0 Then
			ALLG_ByteInString(sFehler, 17, 31, yDatensatz)
			gtVarAllg.sVarBez(2) = Trim(Left(sFehler, 30))
			If ALLG_angeXt(Right(sFehler, 1)) Then gtVarAllg.bMitBeschlagFa = True
			
			' Allowed systems are single 11-char fields from offset 48; with iLaenge at 1200, kK
			' runs 48, 59, …, 598. Every non-blank field is added, with no wood check as in the Bi
			' reader.
			For kK = 48 To iLaenge / 2 Step 11
				ALLG_ByteInString(sFehler, kK, 11, yDatensatz)
				If sFehler > Space(11) Then
					gtVarAllg.iZulSysFa = gtVarAllg.iZulSysFa + 1
					ReDim Preserve gsZulSysA(gtVarAllg.iZulSysFa)
					Initialize(gsZulSysA, vbNullString)
					gsZulSysA(gtVarAllg.iZulSysFa) = Trim(sFehler)
				End If
			Next kK
			
		Else
			ALLG_FEHL_aufnehmen(2, 1016, 5, gtVarAllg.sVarNr(2).Value, iFehler + 100)
			gtSchalter.bFehlerVarianteHolz = True
			
			If xiProgramm = 1 And xbLesenPos Then
				ALLG_FEHL_aufnehmen(4, 1016, 5, gtVarAllg.sVarNr(2).Value, iFehler + 100)
			End If
			csFehlerzeile = csAlterFehler
			Exit Sub
		End If
		
		Do Until iFehler <> 0
			
			ReDim yDatensatz(1200)
			iRec_Len = 255
			iBtrFehler = 0
			iLaenge = UBound(yDatensatz, 1)
			
			iFehler = BTRCALL(6, gtTPblk(1).y, yDatensatz, iLaenge, yKeyPuffer.y, iRec_Len, iBtrFehler)
			If iFehler = 0 Then
				
				If (ALLG_ByteInInteger(1, yDatensatz) = 501) And (ALLG_ByteInInteger(14, yDatensatz) > 0) Then
					
					For iK = 1 To 3
						
						bFa(iK) = False
						bFaIF(iK) = False
						iStatus(iK) = 0
						' Profiltyp und BildinnenanschlagH und BildinnenanschlagF auswerten
						ALLG_ByteInString(sFehler, 17 + (iK - 1) * 66, 66, yDatensatz)
						' Lesen zu Fa-Variante die Artikel-Nr, eventuell die Ar-Tiefe, Prifiltyp, Profilnummer und den Flügelaussenanschlag
						' Flügeleinleger, Anschlag BildInnen
						For kK = 1 To 2
							' Slots sit at 17, 83 and 149 and end at 214. Fields: 1–11 wing stop,
							' 12–22 frame inner stop, 23–40 fitting without blanks, 41–44 position
							' code, then 45–55 and 56–66 for the two variant names.
							asPos(kK) = Trim(Mid(sFehler, 1 + (kK - 1) * 11, 11))
						Next kK
						asPos(3) = Trim(Mid(sFehler, 23, 18))
						If asPos(3) <> vbNullString Then
							asPos(3) = Replace(asPos(3), " ", vbNullString)
						End If
						asPos(4) = Trim(Mid(sFehler, 41, 4))
						For kK = 1 To 2
							asPos(4 + kK) = Trim(Mid(sFehler, 45 + (kK - 1) * 11, 11))
						Next kK
						
						' The wing stop must be filled. An empty second field makes a plain
						' gtVarFa entry whatever the Fw flag says.
						If asPos(1) <> vbNullString Then
							
							ALLG_ByteInString(True, False, sFehler, 254 + (iK - 1) * 12, 1, yDatensatz)
							
							If ALLG_angeXt(sFehler) Then bFaIF(iK) = True
							
							bFa(iK) = False
							If asPos(2) = vbNullString Then
								gtVarAllg.iFlgA = gtVarAllg.iFlgA + 1
								ReDim Preserve gtVarFa(gtVarAllg.iFlgA)
								Initialize(gtVarFa)
								gtVarFa(gtVarAllg.iFlgA).sFlgA = asPos(1)
								gtVarFa(gtVarAllg.iFlgA).sFlgAVar = asPos(5)
								gtVarFa(gtVarAllg.iFlgA).sBeschlag = asPos(3)
								gtVarFa(gtVarAllg.iFlgA).yLage = STDH_Variantendaten_Fa_Lage(asPos(4))
								bFa(iK) = True
								iStatus(iK) = gtVarAllg.iFlgA
							Else
								If bFaIF(iK) Then
									gtVarAllg.iFlgABldIFw = gtVarAllg.iFlgABldIFw + 1
									ReDim Preserve gtVarFaBiFw(gtVarAllg.iFlgABldIFw)
									Initialize(gtVarFaBiFw)
									gtVarFaBiFw(gtVarAllg.iFlgABldIFw).sFlgA = asPos(1)
									gtVarFaBiFw(gtVarAllg.iFlgABldIFw).sBldI = asPos(2)
									gtVarFaBiFw(gtVarAllg.iFlgABldIFw).sBeschlag = asPos(3)
									gtVarFaBiFw(gtVarAllg.iFlgABldIFw).yLage = STDH_Variantendaten_Fa_Lage(asPos(4))
									gtVarFaBiFw(gtVarAllg.iFlgABldIFw).sFlgAVar = asPos(5)
									gtVarFaBiFw(gtVarAllg.iFlgABldIFw).sBldIVar = asPos(6)
									iStatus(iK) = gtVarAllg.iFlgABldIFw
								Else
									gtVarAllg.iFlgABldI = gtVarAllg.iFlgABldI + 1
									ReDim Preserve gtVarFaBi(gtVarAllg.iFlgABldI)
									Initialize(gtVarFaBi)
									gtVarFaBi(gtVarAllg.iFlgABldI).sFlgA = asPos(1)
									gtVarFaBi(gtVarAllg.iFlgABldI).sBldI = asPos(2)
									gtVarFaBi(gtVarAllg.iFlgABldI).sBeschlag = asPos(3)
									gtVarFaBi(gtVarAllg.iFlgABldI).yLage = STDH_Variantendaten_Fa_Lage(asPos(4))
									gtVarFaBi(gtVarAllg.iFlgABldI).sFlgAVar = asPos(5)
									gtVarFaBi(gtVarAllg.iFlgABldI).sBldIVar = asPos(6)
									iStatus(iK) = gtVarAllg.iFlgABldI
								End If
							End If
							
						End If
					Next iK
					
					For iK = 1 To 3
						' Lesen zu jeder Fa-Variante Profiltyp und Fa-Querschnitt
						ALLG_ByteInString(True, False, sFehler, 215 + (iK - 1) * 13, 13, yDatensatz)
						asPos(1) = Trim(Mid(sFehler, 1, 2)) 'hier steht der Profiltyp und die Profilnummer
						asPos(2) = Trim(Mid(sFehler, 3, 11))
						yStatus = 0
						If asPos(1) <> vbNullString Then
							yStatus = Val(asPos(1))
						End If
						If bFa(iK) Then
							gtVarFa(iStatus(iK)).yProfilTyp = yStatus
							gtVarFa(iStatus(iK)).sQuer = asPos(2)
							gtVarFa(iStatus(iK)).iQuerLg = Len(asPos(2))
						Else
							If bFaIF(iK) Then
								gtVarFaBiFw(iStatus(iK)).yProfilTyp = yStatus
								gtVarFaBiFw(iStatus(iK)).sQuer = asPos(2)
								gtVarFaBiFw(iStatus(iK)).iQuerLg = Len(asPos(2))
							Else
								gtVarFaBi(iStatus(iK)).yProfilTyp = yStatus
								gtVarFaBi(iStatus(iK)).sQuer = asPos(2)
								gtVarFaBi(iStatus(iK)).iQuerLg = Len(asPos(2))
							End If
						End If
					Next iK
					
					For iK = 1 To 3
						' Only gtVarFaBiFw entries get an Fw value; gtVarFa entries never do.
						If bFa(iK) = False Then
							' Lesen, falls vorhanden, die Aussenanschlaege fuer die Fluegel als Werte fuer Fw
							If bFaIF(iK) = True Then
								' Flag plus value at 254, 266 and 278.
								ALLG_ByteInString(True, False, sFehler, 254 + (iK - 1) * 12, 12, yDatensatz)
								sFehler = Trim(Mid(sFehler, 2)) ' vorderes Flag abschneiden
								gtVarFaBiFw(iStatus(iK)).sBldIFw = sFehler
							End If
						End If
					Next iK
					
				End If
			End If
		Loop 
		
		
		' Umsortierung bei gtVarFaBiFw
		For iK = 1 To gtVarAllg.iFlgABldIFw - 1
			For kK = iK + 1 To gtVarAllg.iFlgABldIFw
				If gtVarFaBiFw(iK).sBldIFw = "" Then
					If gtVarFaBiFw(kK).sBldIFw <> "" Then Swap(gtVarFaBiFw(iK), gtVarFaBiFw(kK))
				End If
			Next kK
		Next iK
		
		csFehlerzeile = csAlterFehler
		
	End Sub
	''' <summary>
	''' Maps old position codes to new ones: 1→11, 2→13, 3→31, 4→33, 5→35, 6→53, 7→55, 8→57, 9→75,
	''' 10→77, 11→71, 12→17. Anything else returns 0, including a blank (Val gives 0) or a fraction
	''' such as "2.5".
	''' </summary>
	Public Function STDH_Variantendaten_Fa_Lage(ByRef psLage As String) As Byte
		
		' ***********************************************************************************************
		' *
		' * Proc/Fktn    : STDH_Variantendaten_Fa_Lage
		' * Kurzbeschr.  : Belegung einer alten Lage-Kz (1 - 12) auf eine neue Kz (11, 13, .... )
		' *
		' * Parameter    : psLage  i  L   Lagewert (1 - 11) als String zu Fa
		' *
		' * Rückgabewert : neue Lage (11, 13, ...)
		' *
		' **********************************************************************************************
		Dim csAlterFehler As Integer
		Dim yWk As Byte
		Dim dLage As Double
		
		csAlterFehler = csFehlerzeile
		csFehlerzeile = 6028018
		
		dLage = Val(psLage)
		Select Case dLage
			Case 1
				yWk = 11
			Case 2
				yWk = 13
			Case 3
				yWk = 31
			Case 4
				yWk = 33
			Case 5
				yWk = 35
			Case 6
				yWk = 53
			Case 7
				yWk = 55
			Case 8
				yWk = 57
			Case 9
				yWk = 75
			Case 10
				yWk = 77
			Case 11
				yWk = 71
			Case 12
				yWk = 17
			Case Else
				yWk = 0
		End Select
		STDH_Variantendaten_Fa_Lage = yWk
		
		csFehlerzeile = csAlterFehler
		
	End Function
	
	''' <summary>
	''' Reads kind 500 for sVarNr(1) into gtVarFi when the first field is empty, or gtVarEinlI when
	''' it is filled. There is no Fw list and no wood check.
	''' </summary>
	Public Sub STDH_Variantendaten_Fi()
		
		' ***********************************************************************************************
		' *
		' * Proc/Fktn    : STDH_Variantendaten_Fi
		' * Kurzbeschr.  : Lesen der Variantendaten zu Fi:
		' *                 Fi => Fluegelinnenanschlaege, Fluegeleinlaeger
		' *
		' * Parameter    : keine
		' *
		' * Bemerkung    : aufgerufen aus STDH_Variantendaten;
		' *                Lesen Stammdateien;
		' *
		' **********************************************************************************************
		Dim csAlterFehler As Integer
		Dim iK, kK, iR, lK As Short
		Dim iFehler As Short
		Dim iBtrFehler As Short
		Dim iLaenge As Integer
		Dim iRec_Len As Short
		Dim yStatus As Byte
		Dim sFehler As String
		Dim sZwi As String
		Dim asPos(6) As String
		Dim yDatensatz() As Byte
		Dim yKeyPuffer As Byte16
		Dim iStatus() As Short
		Dim bFi() As Boolean
		
		csAlterFehler = csFehlerzeile
		csFehlerzeile = 6028020
		
		ReDim iStatus(3)
		ReDim bFi(3)
		sFehler = vbNullString
		sZwi = vbNullString
		ReDim asPos(6)
		Initialize(asPos, vbNullString)
		
		ReDim yDatensatz(2000)
		
		If TPoffen(1) = False Then
			iK = 0
			STDH_OeffneSH1(iK)
			If TPoffen(1) = False Then
				csFehlerzeile = csAlterFehler
				Exit Sub
			End If
		End If
		
		iRec_Len = 255
		iLaenge = 0
		iBtrFehler = 0
		iLaenge = UBound(yDatensatz, 1)
		
		' Kopplung zur DLL: Aufbau Such- und Key-Puffer fuer das Lesen von Varianten-Rahmenfluegelinnen
		AufbauBtrKeyAllg("  " & gtVarAllg.sVarNr(1).ToString(), 0, True, 1, 500, False, 0, 0, True, "G", 16, yKeyPuffer.y)
		MkiInByte(0, 14, yKeyPuffer.y)
		
		iFehler = BTRCALL(5, gtTPblk(1).y, yDatensatz, iLaenge, yKeyPuffer.y, iRec_Len, iBtrFehler)
		If iFehler = 0 Then
			' The 32 characters at 17 hold the name (17–46), the glass-thickness flag at 47 and
			' the glass index digit at 48.
			ALLG_ByteInString(sFehler, 17, 32, yDatensatz)
			gtVarAllg.sVarBez(1) = Trim(Left(sFehler, 30)) 'hier ist diese Farbbez als Text
			If ALLG_angeXt(Mid(sFehler, 31, 1)) Then gtVarAllg.bMitGlasDicke = True
			gtVarAllg.yIdxGlas = Val(Right(sFehler, 1))
			' A glass index of 0, including a non-digit read as 0, switches the thickness flag off
			' even when the flag is set.
			If gtVarAllg.yIdxGlas = 0 Then gtVarAllg.bMitGlasDicke = False
			
			' gtZulSysI aufbauen
			For kK = 59 To iLaenge / 2 Step 22
				ALLG_ByteInString(sFehler, kK, 22, yDatensatz)
				
				asPos(1) = Left(sFehler, 11)
				asPos(2) = Right(sFehler, 11)
				
				'* gtZulSysF aufnehmen
				If (asPos(1) > Space(11)) And (asPos(2) > Space(11)) Then
					gtVarAllg.iZulSysFi = gtVarAllg.iZulSysFi + 1
					ReDim Preserve gtZulSysI(gtVarAllg.iZulSysFi)
					Initialize(gtZulSysI)
					gtZulSysI(gtVarAllg.iZulSysFi).yWas = Val(asPos(1))
					gtZulSysI(gtVarAllg.iZulSysFi).sSystem = Trim(asPos(2))
				End If
				
			Next kK
			
		Else
			ALLG_FEHL_aufnehmen(2, 1015, 5, gtVarAllg.sVarNr(1).Value, iFehler + 100)
			gtSchalter.bFehlerVarianteHolz = True
			If xiProgramm = 1 And xbLesenPos Then
				ALLG_FEHL_aufnehmen(4, 1015, 5, gtVarAllg.sVarNr(1).Value, iFehler + 100)
			End If
			csFehlerzeile = csAlterFehler
			Exit Sub
		End If
		
		Do Until iFehler <> 0
			
			ReDim yDatensatz(2000)
			iRec_Len = 255
			iBtrFehler = 0
			iLaenge = UBound(yDatensatz, 1)
			
			iFehler = BTRCALL(6, gtTPblk(1).y, yDatensatz, iLaenge, yKeyPuffer.y, iRec_Len, iBtrFehler)
			If iFehler = 0 Then
				
				If (ALLG_ByteInInteger(1, yDatensatz) = 500) And (ALLG_ByteInInteger(14, yDatensatz) > 0) Then
					
					For iK = 1 To 3
						
						bFi(iK) = False
						iStatus(iK) = 0
						' Profiltyp und BildinnenanschlagH auswerten
						ALLG_ByteInString(sFehler, 17 + (iK - 1) * 66, 66, yDatensatz)
						' Lesen zu Fi-Variante die Artikel-Nr, eventuell die Ar-Tiefe, Prifiltyp, Profilnummer, Flügeleinleger und Ansclag Bild
						For kK = 1 To 6
							' Six 11-char fields per 66-char slot at 17, 83 and 149. Fields 3 and
							' 4 are read as numbers into yOp and eDicke.
							asPos(kK) = Trim(Mid(sFehler, 1 + (kK - 1) * 11, 11))
						Next kK
						
						' Fi-Variante aufnehmen falls vorhanden
						If asPos(2) <> vbNullString Then
							bFi(iK) = False
							If asPos(1) = vbNullString Then
								gtVarAllg.iFlgI = gtVarAllg.iFlgI + 1
								ReDim Preserve gtVarFi(gtVarAllg.iFlgI)
								Initialize(gtVarFi)
								gtVarFi(gtVarAllg.iFlgI).sProfI = asPos(2)
								gtVarFi(gtVarAllg.iFlgI).sProfIVar = asPos(6)
								gtVarFi(gtVarAllg.iFlgI).yOp = Val(asPos(3))
								gtVarFi(gtVarAllg.iFlgI).eDicke = Val(asPos(4))
								bFi(iK) = True
								iStatus(iK) = gtVarAllg.iFlgI
							Else
								gtVarAllg.iEinlI = gtVarAllg.iEinlI + 1
								ReDim Preserve gtVarEinlI(gtVarAllg.iEinlI)
								Initialize(gtVarEinlI)
								gtVarEinlI(gtVarAllg.iEinlI).sEinlA = asPos(1)
								gtVarEinlI(gtVarAllg.iEinlI).sProfI = asPos(2)
								gtVarEinlI(gtVarAllg.iEinlI).yOp = Val(asPos(3))
								gtVarEinlI(gtVarAllg.iEinlI).eDicke = Val(asPos(4))
								gtVarEinlI(gtVarAllg.iEinlI).sEinlAVar = asPos(5)
								gtVarEinlI(gtVarAllg.iEinlI).sProfIVar = asPos(6)
								iStatus(iK) = gtVarAllg.iEinlI
							End If
						End If
					Next iK
					
					For iK = 1 To 3
						' Lesen zu jeder Fi-Variante Profiltyp und Fi-Querschnitt
						ALLG_ByteInString(True, False, sFehler, 215 + (iK - 1) * 13, 13, yDatensatz)
						
						' Profile type and cross section come from 13-char fields at 215, 228 and
						' 241.
						asPos(1) = Trim(Mid(sFehler, 1, 2)) 'hier steht der Profiltyp und die Profilnummer
						
						asPos(2) = Trim(Mid(sFehler, 3, 11))
						yStatus = 0
						If asPos(1) <> vbNullString Then
							yStatus = Val(asPos(1))
						End If
						If bFi(iK) Then
							gtVarFi(iStatus(iK)).yProfilTyp = yStatus
							gtVarFi(iStatus(iK)).sQuer = asPos(2)
							gtVarFi(iStatus(iK)).iQuerLg = Len(asPos(2))
						Else
							gtVarEinlI(iStatus(iK)).yProfilTyp = yStatus
							gtVarEinlI(iStatus(iK)).sQuer = asPos(2)
							gtVarEinlI(iStatus(iK)).iQuerLg = Len(asPos(2))
						End If
					Next iK
					
				End If
			End If
		Loop 
		
		csFehlerzeile = csAlterFehler
		
	End Sub
	
	
	''' <summary>
	''' Returns the index of rebate variant psVar in SSHnfvar, reading it from file 7 on first use.
	''' It returns 0 for a blank name, an unopened file or a failed read.
	''' </summary>
	Public Function STDH_Variantendaten_NutFalz(ByRef psVar As String) As Short
		
		' ***********************************************************************************************
		' *
		' * Proc/Fktn    : STDH_Variantendaten_NutFalz
		' * Kurzbeschr.  : Lesen der Nut-Falzzeilen fuer eine Variante
		' *                (Speichern in SSHnfvar; kontrolliertes Nachladen aus DB, falls SSHnfvar
		' *                 noch nicht definiert ist
		' *
		' * Parameter    : psVar     i s  Variante
		' *
		' * Rückgabewert : Index (> 0 = ok / 0 = nicht vorhanden)
		' *
		' * Bemerkung    : Aufruf aus STDH_Variantendaten;
		' *                Stammdatenzugriff;
		' *
		' **********************************************************************************************
		Dim csAlterFehler As Integer
		Dim iFehler As Short
		Dim sVar As String
		Dim k As Short
		Dim m As Short
		Dim o As Short
		Dim iRec_Len As Short
		Dim iBtrFehler As Short
		Dim iLaenge As Integer
		Dim i As Short
		Dim iStand As Short
		Dim yDat(500) As Byte
		Dim sAnzeige As String
		Dim yKeyPuffer As Byte16
		
		csAlterFehler = csFehlerzeile
		csFehlerzeile = 6028022
		
		sAnzeige = vbNullString
		STDH_Variantendaten_NutFalz = 0
		
		If TPoffen(7) = False Then
			o = 0
			STDH_OeffneXH0(o)
		End If
		
		' True for an empty name as well as for one made only of blanks.
		If (TPoffen(7) = False) Or (psVar <= Space(Len(psVar))) Then
			csFehlerzeile = csAlterFehler
			Exit Function
		End If
		
		o = SSHz.iNFvar
		
		For k = 1 To o
			
			' Stored names are trimmed before the comparison; psVar is not.
			If Trim(SSHnfvar(k).sKbez.Value) = psVar Then
				
				STDH_Variantendaten_NutFalz = k
				
				csFehlerzeile = csAlterFehler
				Exit Function
				
			End If
			
		Next k
		
		iRec_Len = 255
		i = 0
		iBtrFehler = 0
		iLaenge = UBound(yDat, 1)
		
		' Kopplung zur DLL: Aufbau Such- und Key-Puffer fuer das Lesen von Nutfalzvarianten
		AufbauBtrKeyAllg("  " & psVar, 0, True, 1, 220, False, 0, 0, False, "", 0, yKeyPuffer.y)
		MkiInByte(0, 14, yKeyPuffer.y)
		
		iFehler = BTRCALL(5, gtTPblk(7).y, yDat, iLaenge, yKeyPuffer.y, iRec_Len, iBtrFehler)
		
		If iFehler = 0 Then
			SSHz.iNFvar = SSHz.iNFvar + 1
			ReDim Preserve SSHnfvar(SSHz.iNFvar)
			Initialize(SSHnfvar)
			SSHnfvar(SSHz.iNFvar).sKbez = psVar
			
			ALLG_ByteInString(sAnzeige, 17, 30, yDat) 'Bezeichnung als Anzeige
			SSHnfvar(SSHz.iNFvar).sBez = sAnzeige
			
			m = 0
			
			For k = 1 To 4
				ALLG_ByteInString(sAnzeige, 47 + (k - 1) * 46, 46, yDat)
				' Four 46-char rows sit at 47, 93, 139 and 185. A row is used only when its first
				' two characters sort at or above "11", so a blank row or one starting "0" is
				' skipped. Used rows are packed from tNutFalz(1) onwards.
				If Left(sAnzeige, 2) >= "11" Then ' gültige NF-Eingabe
					m = m + 1
					' Row layout: position digit, type digit, three 8-char measures at 3, 11 and
					' 19, then text at 27–46.
					SSHnfvar(SSHz.iNFvar).tNutFalz(m).yLage = Val(Left(sAnzeige, 1))
					SSHnfvar(SSHz.iNFvar).tNutFalz(m).yArt = Val(Mid(sAnzeige, 2, 1))
					SSHnfvar(SSHz.iNFvar).tNutFalz(m).eMass(1) = Val(Mid(sAnzeige, 3, 8))
					SSHnfvar(SSHz.iNFvar).tNutFalz(m).eMass(2) = Val(Mid(sAnzeige, 11, 8))
					SSHnfvar(SSHz.iNFvar).tNutFalz(m).eMass(3) = Val(Mid(sAnzeige, 19, 8))
					SSHnfvar(SSHz.iNFvar).tNutFalz(m).sText = RTrim(Mid(sAnzeige, 27, 20))
				End If
			Next k
			
			SSHnfvar(SSHz.iNFvar).iAnzNF = m
			
			STDH_Variantendaten_NutFalz = SSHz.iNFvar
			
			iStand = ALLG_ByteInInteger(1, yDat) ' Stand der NF-Daten (1 = roh; 2= edit)
			
			STDRU_Texte(1, 0, iStand, psVar, vbNullString, SSHnfvar(SSHz.iNFvar).sDruckText)
			
		Else
			ALLG_FEHL_aufnehmen(2, 3523, 11, psVar, iFehler + 100)
			
			' Unless messages are suppressed, the recorded error is evaluated at once here,
			' whereas the other readers only record it.
			If gtSchalter.bKeineMeldung = False Then
				o = 0
				ALLG_FEHL_auswerten(o)
			End If
			
		End If
		
		csFehlerzeile = csAlterFehler
		
	End Function
	
	'***** STMP ************************************************************************************
	'*                                Lesen Standardpreise                                         *
	'*                                --------------------                                         *
	'*                                                                                             *
	'* Allgemeine Grundlagen                                                                       *
	'* gtDaten67.sSprache2 enthaelt die Sprache des aktuellen Bearbeiters                          *
	'* gtSpezDat enthaelt den Preisstand fuer die Preisberechnung (Jahr, Monat, Tag)              *
	'*                                                                                             *
	'*                                                                                             *
	'* Konventionen                                                                                *
	'* In einem einzelnen Service kann es mehrere Listen geben                                     *
	'*                                                                                             *
	'*                                                                                             *
	'* Allgemeiner Aufruf fuer Services                                                            *
	'* -------------------------------------------------                                            *
	'*                                                                                             *
	'*    Parameter:                                                                               *
	'*    (1) Service-Nr.  (siehe Service Pal.44: Konstruktion)                                    *
	'*               1   Grundmaterialien (Holzarten, Anstriche, Zeiten, Sprossen                  *
	'*                   u.s.w.); Ein Aufruf liefert alle Preise fuer alle Holzarten              *
	'*               2   Preise je Holzart (Grundmaterialien, Zeiten)                              *
	'*                   Preisliste, Datumswerte und Standard-Holzart mitzuegeben                 *
	'*               3   Sprossen-Typen fuer alle (Artikel-Liste)                                  *
	'*               4   Farben  fuer alle (Artikel-Liste)                                         *
	'*               5   Anstriche (in gtSSMdb)                                                    *
	'*    (2) Datum (1 = mit Datum / 0 = ohne Datum)                                               *
	'*    (3) Anzahl der Uebergabeparameter                                                        *
	'*    (4) Uebergabeparameter (max. 2)                                                          *
	'*    (5) Ausgabepuffer   (Handles und zugehoerige Puffer sowie Datum sind als                 *
	'*        globale Variable zu fuehren)                                                         *
	'*                                                                                             *
	'*                                                                                             *
	'* allgemeine Rutine zum Bereitstellen der Datei und des Serviceaufrufs                        *
	'*   Exclusiv-Modus fuer Oeffnen war nicht funktional und ist a.d. 1.8.98 auskommentiert       *
	'*   uebergeben an Procs:  piServiceNr, pbMitDatum, piAnzPara, psPara                          *
	'*   aufgerufen aus                                                                            *
	'*   STMP_Allgemein                                                                            *
	'*   STMP_Holzart:  Aufruf 2 oder 3                                                            *
	'*   STMP_Palatte:  Aufruf 4                                                                   *
	'*                                                                                             *
	Public Sub STMP_Service_Open(ByRef piServiceNr As Short, ByRef pbMitDatum As Boolean, ByRef piAnzPara As Short, ByRef psPara() As String, ByRef psDatei As String, ByRef piFehler As Short)
		
		' Writes the request file (.mmi), runs the price service and, on success, opens its answer
		' (.mmo) for input. Callers then read it with Input_C and EOF_C and close it with
		' STDK_Service_Close. piFehler is written only on failure (95 for the service call, 94 for
		' a missing answer), so callers must pass a variable holding 0.
		Dim csAlterFehler As Integer
		Dim iFehl As Short
		
		Dim sAnzeige As String
		Dim sPfad As String
		
		Dim sDateiE As String
		Dim asSuchw(1) As String
		
		csAlterFehler = csFehlerzeile
		csFehlerzeile = 6028028
		
		' * Festlegung aktueller Dateinamen
		sPfad = vbNullString
		sAnzeige = vbNullString
		sDateiE = vbNullString
		Initialize(asSuchw, vbNullString)
		
		AufrufService_Datei(sPfad, sAnzeige) ' Erzeugen Dateinamen aus 'Siehe die Datei mit der Serviceanforderung
		sDateiE = sAnzeige & ".mmi"
		
		STMP_Service_Input(piServiceNr, pbMitDatum, piAnzPara, psPara, sPfad & sDateiE)
		If gtSchalter.bServiceCopy Then
			' Dateikopie ablegen im aktuellen Verzeichnis  'für Testwecke bei der Analyse des Eingabefile .in
			giAnzService = giAnzService + 1
			' Debug copies are numbered by the global giAnzService, so the third request is kept
			' as 3.mii and its answer as 3.moo.
			FileCopy(sPfad & sDateiE, sPfad & CStr(giAnzService) & ".mii")
		End If
		
		AufrufService(7, "matpreis32", "konstruktion", vbNullString, sPfad & sDateiE, sPfad & sAnzeige & ".mmo", iFehl) ' Aufruf Service 'die out-Datei ist die Matpreisliste
		If iFehl <> 0 Then
			' No answer file is opened on this path, so callers must not read after a nonzero
			' piFehler.
			piFehler = 95
			csFehlerzeile = csAlterFehler
			Exit Sub 'und raus
		End If
		
		psDatei = sPfad & sAnzeige & ".mmo" 'hier wird der Pfad .'Siehe die Datei mit der Serviceantwort
		If ALLG_DIR(psDatei) Then 'und stehen tun in der eine Datei
			If gtSchalter.bServiceCopy Then
				'Dateikopie ablegen im aktuellen Verzeichnis  'für Testwecke bei der Analyse des Ausgabe file .out
				FileCopy(psDatei, sPfad & CStr(giAnzService) & ".moo")
			End If
			Open_I(psDatei, 0, 3)
		Else
			piFehler = 94
			ALLG_FEHL_aufnehmen(2, 1, 0, gsFehlerService(6), piFehler)
			
			If xiProgramm = 1 Then
				ALLG_FEHL_aufnehmen(2, 550, 0, vbNullString, 1012)
			Else
				ALLG_FEHL_aufnehmen(2, 550, 0, vbNullString, 1013)
			End If
			
			iFehl = 0
			ALLG_FEHL_auswerten(iFehl)
			If xiProgramm = 1 Then
				' With xiProgramm 1, a missing answer raises error 210 after the recorded errors
				' have been evaluated. Otherwise the routine returns with piFehler 94.
				Err.Raise(210)
			End If
		End If
		
		csFehlerzeile = csAlterFehler
		
	End Sub
	'*** Oeffnen Eingabedatei fuer Service *****************************************************************
	'*                                                                                             *
	'***********************************************************************************************
	Public Sub STMP_Service_Input(ByRef piServiceNr As Short, ByRef pbMitDatum As Boolean, ByRef piAnzPara As Short, ByRef psPara() As String, ByRef psDatei As String)
		
		' Writes one tag per line, for example <ServiceNr>2</ServiceNr>. Then come the price list,
		' the language for service 2, month, day and year when pbMitDatum is set, and <Suchwert1>…
		' for each parameter. psPara must reach index piAnzPara; index 0 is never written.
		Dim csAlterFehler As Integer
		Dim iK As Short
		Dim sAusgabe As String
		Dim sZwi As String
		
		csAlterFehler = csFehlerzeile
		csFehlerzeile = 6028030
		
		sAusgabe = vbNullString
		sZwi = vbNullString
		
		Open_O(psDatei, 1, False, True)
		' Service- und Variantennummer
		sAusgabe = "<ServiceNr>" & CStr(piServiceNr) & "</ServiceNr>" '    ' ausgeben Aufruf-Nr. (ServiceNr)
		Print_C(sAusgabe)
		
		' Preisliste
		If piServiceNr <> 50 Then ' ausser bei Service 50  (Bestell- und Formularblatt)
			' Service 50 is the only one sent without a price list line.
			sZwi = CSaftmerk.matpreis.ToString()
			sAusgabe = "<MatPrListe>" & sZwi & "</MatPrListe>"
			Print_C(sAusgabe)
		End If
		
		' Sprache
		If piServiceNr = 2 Then  ' Holzarten (siehe oeverlappende Nummerierung)
			sAusgabe = "<Sprache>" & gtDaten67.sSprache2 & "</Sprache>"
			Print_C(sAusgabe)
		End If
		
		If pbMitDatum Then
			' Datum (Monat, Tag, Jahr)
			sZwi = CStr(gtSpezDat.iMonatPreisMatPr)
			sAusgabe = "<Monat>" & sZwi & "</Monat>"
			Print_C(sAusgabe)
			sZwi = CStr(gtSpezDat.iTagPreisMatPr)
			sAusgabe = "<Tag>" & sZwi & "</Tag>"
			Print_C(sAusgabe)
			sZwi = CStr(gtSpezDat.iJahrPreisMatPr)
			sAusgabe = "<Jahr>" & sZwi & "</Jahr>"
			Print_C(sAusgabe)
		End If
		
		For iK = 1 To piAnzPara
			
			'  Parameterliste
			sZwi = CStr(iK)
			sAusgabe = "<Suchwert" & sZwi & ">" & psPara(iK) & "</Suchwert" & sZwi & ">"
			Print_C(sAusgabe)
			
		Next iK
		
		Close_O()
		
		csFehlerzeile = csAlterFehler
		
	End Sub
	'*                                                                                             *
	'***********************************************************************************************
	Public Sub STMP_Allgemein()
		
		' ***********************************************************************************************
		' *
		' *  Konventionen:  READ/STORE   (vorderer Codeteil)
		' *                 PRICE READ   (Code wird aufgerufen)
		' *
		' *  Generelles: seit Einfuehrung der Preisliste 32 ist in der Preliste vermerkt, ob es sich
		' *              bei beschlaegen, Lamellen und Sonderteilen um MM- bzw. ST-Artikel handelt;
		' *              wesentliche Folge:  vorher gesetzte Preise werden ueberschrieben (siehe
		' *              Preisermittlung unten)
		' *
		' ***********************************************************************************************
		
		Dim csAlterfehler As Integer
		Dim o As Short
		Dim p As Short
		Dim sAnzeige As String
		Dim sZ As String
		Dim sKenn As String
		Dim sServiceDatei As String
		Dim asPara(1) As String
		
		csAlterfehler = csFehlerzeile
		csFehlerzeile = 6028032
		
		sServiceDatei = vbNullString
		ReDim asPara(1)
		Initialize(asPara, vbNullString)
		
		' p is never assigned, so service 1 is called with the date and no parameters.
		STMP_Service_Open(1, True, p, asPara, sServiceDatei, o)
		
		If o <> 0 Then
			ALLG_FEHL_aufnehmen(2, 4100, 35, vbNullString, o)
			csFehlerzeile = csAlterfehler
			Exit Sub
		End If
		
		' Servicedatei wird eingelesen, Daten werden generiert; normalerweise sollte die Servicdatei
		' ausgewertet werden duerfen, daher Prfung auf Servicefehler unterbleibt ausnahmsweise
		
		Do Until EOF_C()
			
			' The nested readers below consume the same input stream up to their own closing tag,
			' so this loop resumes after the block they have read.
			sAnzeige = Input_C()
			STDK_HoleDaten(sAnzeige, sKenn, sZ)
			
			Select Case sKenn
				
					'*  Grundmaterial einlesen, SSMgrdmat fuellen
				Case "Grundmaterial"
					STMP_Allgemein_GrundMaterial()
					
				Case "Zeiten"
					' * Defaultzeiten einlesen, SSMzeit fuellen
					With SSMallg
						' Time pointers for the general block are stored in SSMallg.
						STMP_Zeiten(.iTptr, .iTanz)
					End With
					
			End Select
			
		Loop 
		
		STDK_Service_Close(sServiceDatei) ' und tschuess
		
		csFehlerzeile = csAlterfehler
		
	End Sub
	Public Sub STMP_Allgemein_GrundMaterial()
		
		' ***********************************************************************************************
		' *
		' * Proc/Fktn    : STMP_Allgemein_GrundMaterial
		' * Kurzbeschreibung:
		' *   Preisservice liefern die Grundmaterialliste; wird hier in die SSMgrdmat uebertragen
		' *   Artikelliste mit typischen artikeln je grundmaterial wird uebertragen in SSMarnr
		' *   alles wird eingelesen aus Analysedaten
		' *
		' * Bemerkung    : Lesen aller Daten aller Holzarten
		' *                Setzt als globale Variable gtSSMdb,Einfuegen der Daten hierin
		' *                globale Variable gtSSMdb  o
		' **********************************************************************************************
		Dim csAlterFehler As Integer
		Dim sAnzeige As String
		Dim sZ As String
		Dim sKenn As String
		
		csAlterFehler = csFehlerzeile
		csFehlerzeile = 6028034
		
		' Daten an Holzcode eines bestehenden Datensatzes uebertragen,
		' ansonsten neuen Datensatz anfuegen
		
		Do Until EOF_C()
			
			sAnzeige = Input_C()
			STDK_HoleDaten(sAnzeige, sKenn, sZ)
			
			Select Case sKenn
				
				Case "Grundzeile"
					' Each Grundzeile appends an entry before its fields are read, and all the
					' fields go to that last entry.
					SSMz.iGrdMat = SSMz.iGrdMat + 1
					ReDim Preserve SSMgrdmat(SSMz.iGrdMat)
					Initialize(SSMgrdmat)
					
					STMP_Allgemein_GrundMaterial_Grundzeile()
					
				Case "/Grundmaterial"
					Exit Do
					
			End Select
		Loop 
		
		csFehlerzeile = csAlterFehler
		
	End Sub
	Public Sub STMP_Allgemein_GrundMaterial_Grundzeile()
		
		' ***********************************************************************************************
		' *
		' * Proc/Fktn    :STMP_Allgemein_GrundMaterial_Grundzeile
		' * Kurzbeschreibung:
		' *   Preisservice liefern die Grundmaterialliste; wird hier in die SSMgrdmat uebertragen
		' *   Artikelliste mit typischen artikeln je grundmaterial wird uebertragen in SSMarnr
		' *   alles wird eingelesen aus Analysedaten
		' *
		' * Bemerkung    : Lesen aller Daten aller Holzarten
		' *                Setzt als globale Variable gtSSMdb,Einfuegen der Daten hierin
		' *                globale Variable gtSSMdb  o
		' **********************************************************************************************
		Dim csAlterFehler As Integer
		Dim sAnzeige As String
		Dim sZ As String
		Dim sKenn As String
		Dim dZw As Double
		
		csAlterFehler = csFehlerzeile
		csFehlerzeile = 6028036
		
		Do Until EOF_C()
			
			sAnzeige = Input_C()
			STDK_HoleDaten(sAnzeige, sKenn, sZ)
			
			Select Case sKenn
				
					' Bereich extrahieren
				Case "Bez"
					SSMgrdmat(SSMz.iGrdMat).sBez = sZ
					
				Case "FensterArt"
					dZw = Val(sZ)
					
					' FensterArt 0–3 becomes a single bit (1, 2, 4, 8), and any other value gives
					' 31, all five low bits set. A blank value reads as 0 and so gives 1.
					If dZw = 0 Then
						SSMgrdmat(SSMz.iGrdMat).iForm = 1
					ElseIf dZw = 1 Then 
						SSMgrdmat(SSMz.iGrdMat).iForm = 2
					ElseIf dZw = 2 Then 
						SSMgrdmat(SSMz.iGrdMat).iForm = 4
					ElseIf dZw = 3 Then 
						SSMgrdmat(SSMz.iGrdMat).iForm = 8
					Else
						SSMgrdmat(SSMz.iGrdMat).iForm = 31
					End If
					
				Case "Einheit"
					SSMgrdmat(SSMz.iGrdMat).iEinheit = Val(sZ)
					
				Case "Preis"
					SSMgrdmat(SSMz.iGrdMat).dPreis = Val(sZ)
					
				Case "MinPreis"
					SSMgrdmat(SSMz.iGrdMat).dMinPreis = Val(sZ)
					
				Case "Bezug"
					SSMgrdmat(SSMz.iGrdMat).iBezug = Val(sZ)
					
				Case "MinMass"
					SSMgrdmat(SSMz.iGrdMat).eMinMass = Val(sZ)
					
				Case "ArtNr"
					'Grundmaterial mit typisch eingrenzendem Element sind typisch; die anderen auch; aber halt unscharf
					If sZ <> vbNullString Then 'Beim letzten Artikel ist der ArtNr leer
						' Only a non-empty ArtNr adds an article. With several ArtNr lines, iAptr
						' points at the last one.
						SSMz.iArtNr = SSMz.iArtNr + 1
						ReDim Preserve SSMartnr(SSMz.iArtNr)
						Initialize(SSMartnr)
						
						' Verbindung Artikel-Grundmaterial
						SSMgrdmat(SSMz.iGrdMat).iAptr = SSMz.iArtNr
						
						' iArt copies iForm as it stands now, so FensterArt must come before ArtNr
						' in the block to take effect.
						SSMartnr(SSMz.iArtNr).iArt = SSMgrdmat(SSMz.iGrdMat).iForm
						
						SSMartnr(SSMz.iArtNr).sArtNr = sZ
					End If
					
				Case "Formel"
					' A Formel that comes before any ArtNr is dropped, because iAptr is still 0.
					If SSMgrdmat(SSMz.iGrdMat).iAptr > 0 Then
						' Commas become dots, so "1,5*L" is stored as "1.5*L".
						sZ = Replace(sZ, ",", ".") ' Problem mit Debugger, der Ausdruck mit , als Trennzeichen nicht akzeptiert
						SSMartnr(SSMgrdmat(SSMz.iGrdMat).iAptr).sFormel = sZ
					End If
					
				Case "/Grundzeile"
					Exit Do
					
			End Select
		Loop 
		
		csFehlerzeile = csAlterFehler
		
	End Sub
	Public Sub STMP_Zeiten(ByRef piPtr As Short, ByRef piAnz As Short)
		
		' ***********************************************************************************************
		' *
		' * Proc/Fktn    :STMP_Zeiten
		' * Kurzbeschreibung:
		' *
		' *   Leser liefern Zeiten je Arbeitsgang als Liste (Verweis vom aufrufenden Satz bzw. Procedure)
		' *   Zeitenliste wird angelegt, solange noch nicht waehrend eines Programmaufrufs geschehen
		' *   bei mehrfachem Aufruf (z.B. mit anderem Anstrich, wird 2xzugeordnet)
		' *
		' *
		' * Bemerkung    : Lesen aller Daten aller Holzarten
		' *                Setzt als globale Variable gtSSMdb,Einfuegen der Daten hierin
		' *                globale Variable gtSSMdb  o
		' **********************************************************************************************
		Dim csAlterFehler As Integer
		Dim sAnzeige As String
		Dim sZ As String
		Dim sKenn As String
		
		csAlterFehler = csFehlerzeile
		csFehlerzeile = 6028038
		
		' piPtr is the index the first new time will get. The block runs from piPtr to piPtr +
		' piAnz − 1, since nothing else appends to SSMzeit while it is read. With no time line,
		' piPtr becomes 0.
		piPtr = SSMz.iZeit + 1
		piAnz = 0
		Do Until EOF_C()
			
			sAnzeige = Input_C()
			STDK_HoleDaten(sAnzeige, sKenn, sZ)
			
			Select Case sKenn
				
				Case "Zeitzeile"
					piAnz = piAnz + 1
					SSMz.iZeit = SSMz.iZeit + 1
					ReDim Preserve SSMzeit(SSMz.iZeit)
					Initialize(SSMzeit)
					
					STMP_Zeiten_Zeitzeile()
					
				Case "/Zeiten"
					Exit Do
					
			End Select
		Loop 
		
		If piAnz = 0 Then piPtr = 0
		
		csFehlerzeile = csAlterFehler
		
	End Sub
	Public Sub STMP_Zeiten_Zeitzeile()
		
		' ***********************************************************************************************
		' *
		' * Proc/Fktn    :STMP_Zeiten_Zeitzeile
		' * Kurzbeschreibung:
		' *   Leser liefern Zeiten je Arbeitsgang als Liste (Verweis vom aufrufenden Satz bzw. Procedure)
		' * Bemerkung    : Lesen aller Daten aller Holzarten
		' *                Setzt als globale Variable gtSSMdb,Einfuegen der Daten hierin
		' *                globale Variable gtSSMdb  o
		' **********************************************************************************************
		Dim csAlterFehler As Integer
		Dim sAnzeige As String
		Dim sZ As String
		Dim sKenn As String
		
		csAlterFehler = csFehlerzeile
		csFehlerzeile = 6028040
		
		Do Until EOF_C()
			
			sAnzeige = Input_C()
			STDK_HoleDaten(sAnzeige, sKenn, sZ)
			
			Select Case sKenn
				
				' Bez is read past and not stored.
				Case "Bez"
					
				Case "Formel"
					sZ = Replace(sZ, ",", ".") ' Problem mit Debugger, der Ausdruck mit , als Trennzeichen nicht akzeptiert
					SSMzeit(SSMz.iZeit).sFormel = sZ
					
				Case "Zeit"
					SSMzeit(SSMz.iZeit).eZeit = Val(sZ)
					
				Case "Platz"
					SSMzeit(SSMz.iZeit).iPlatz = Val(sZ)
					
				Case "/Zeitzeile"
					Exit Do
					
			End Select
		Loop 
		
		csFehlerzeile = csAlterFehler
		
	End Sub
	''' <summary>
	''' Returns the index of wood psHolzart in SSMholzart, fetching it from service 2 on first use.
	''' It returns 0 for an empty name, a failed service call or an Exist of "0".
	''' </summary>
	Public Function STMP_Holzart(ByRef psHolzart As String, Optional ByVal pbZusatzMeldungAusgeben As Boolean = False) As Short
		
		Dim csAlterFehler As Integer
		Dim k As Short
		Dim iFehl As Short
		Dim sDat As String
		Dim sAnzeige As String
		Dim sKenn As String
		Dim sZ As String
		Dim asPara(1) As String
		Dim iIn As Short
		Dim bError As Boolean
		
		csAlterFehler = csFehlerzeile
		csFehlerzeile = 6028042
		
		sDat = vbNullString
		sAnzeige = vbNullString
		sKenn = vbNullString
		sZ = vbNullString
		STMP_Holzart = 0
		
		If psHolzart = vbNullString Then ' Schnellbearbeitung
			csFehlerzeile = csAlterFehler
			Exit Function
		End If
		
		For k = 1 To SSMz.iHolzArt
			
			' Exact comparison, with no trimming.
			If SSMholzart(k).sKbez = psHolzart Then ' uebergebener Holzart SSMholzart zuordnen
				
				STMP_Holzart = k
				csFehlerzeile = csAlterFehler
				Exit Function
				
			End If
			
		Next k
		
		ReDim asPara(1)
		Initialize(asPara, vbNullString)
		STDK_ParameterHinzu(psHolzart, iIn, asPara) ' Fuegt die Standard-Parameter (Auftrag, EMnr, Fensterart) hinzu
		
		STMP_Service_Open(2, True, iIn, asPara, sDat, iFehl)
		
		' Servicedatei wird eingelesen, Daten werden generiert
		If iFehl <> 0 Then
			ALLG_FEHL_aufnehmen(2, 8010, 35, psHolzart, iFehl)
			csFehlerzeile = csAlterFehler
			Exit Function
		End If
		
		Do Until EOF_C()
			
			sAnzeige = Input_C()
			
			' After an Exist of "0", the rest of the file is still read to the end, so it is fully
			' consumed before it is closed.
			If Not bError Then ' nach Fehler wird der Rest der Datei ueberlesen
				STDK_HoleDaten(sAnzeige, sKenn, sZ)
				
				Select Case sKenn
					
					Case "Exist"
						' Holzarttext
						If sZ = "0" Then 'hat der gesuchte Code den Datei kein Datensatz
							ALLG_FEHL_aufnehmen(2, 8010, 35, psHolzart, 104)
							
							' zusaetzliche Plausimeldung ausgeben
							If pbZusatzMeldungAusgeben = True Then
								ALLG_FEHL_aufnehmen(2, 550, 0, "", 8317) 'Preisliste für Systemteile vorhanden, Preisliste für Scheiben nicht vorhanden!
							End If
							
							If xiProgramm = 1 And xbLesenPos Then
								ALLG_FEHL_aufnehmen(2, 8010, 35, psHolzart, 104)
							End If
							
							bError = True
						Else
							' The fields below go to the last appended entry, so Exist must come
							' before them.
							SSMz.iHolzArt = SSMz.iHolzArt + 1
							ReDim Preserve SSMholzart(SSMz.iHolzArt)
							Initialize(SSMholzart)
							STMP_Holzart = SSMz.iHolzArt
						End If
						
					Case "Kbez"
						' Holzartkbez
						SSMholzart(SSMz.iHolzArt).sKbez = sZ
						' The base wood defaults to the wood itself. GrundHolz and GrundHolzBez
						' overwrite it only when non-empty.
						SSMholzart(SSMz.iHolzArt).sGrdHolzArt = sZ
						
					Case "Bez"
						' Holzartkbez
						SSMholzart(SSMz.iHolzArt).sBez = sZ
						SSMholzart(SSMz.iHolzArt).sGrdHolzArtBez = sZ
						
					Case "Drucktext1"
						'Vergleich anschliessend
						SSMholzart(SSMz.iHolzArt).sDruckText(0) = sZ
						
					Case "Drucktext2"
						'Vergleich anschliessend
						' Artikelnummer und Artikelbezeichnung
						SSMholzart(SSMz.iHolzArt).sDruckText(1) = sZ
						
					Case "Ufwert"
						SSMholzart(SSMz.iHolzArt).dUf = Val(sZ)
						
					Case "Gewicht"
						SSMholzart(SSMz.iHolzArt).dGewicht = Val(sZ)
						
					Case "Preis"
						SSMholzart(SSMz.iHolzArt).dPreis = Val(sZ)
						
					Case "Farbe"
						' Ausgabe als Datenbankformat, RGB Werte kodiert untereinander mit "-" getrennt
						If sZ <> "--" AndAlso InStr(sZ, "-") > 0 Then
							Dim asHilf() As String = Split(sZ, "-")
							For k = 0 To 2
								SSMholzart(SSMz.iHolzArt).iRGB(k) = CShort(Val(asHilf(k)))
							Next k
							SSMholzart(SSMz.iHolzArt).bRGBda = True
						End If
						
					Case "GrundHolz"
						If sZ <> vbNullString Then
							SSMholzart(SSMz.iHolzArt).sGrdHolzArt = sZ
						End If
						
					Case "GrundHolzBez"
						If sZ <> vbNullString Then
							SSMholzart(SSMz.iHolzArt).sGrdHolzArtBez = sZ
						End If
						
						' Zugehoerige Artkel einlesen
					Case "Artikel"
						STMP_Artikel(SSMholzart(SSMz.iHolzArt).iAptr, SSMholzart(SSMz.iHolzArt).iAanz)
						
						' Default-Zeiten einlesen
					Case "Zeiten"
						STMP_Zeiten(SSMholzart(SSMz.iHolzArt).iTptr, SSMholzart(SSMz.iHolzArt).iTanz)
						
				End Select
			End If
			
		Loop 
		
		STDK_Service_Close(sDat)
		
		csFehlerzeile = csAlterFehler
		
	End Function
	
	Public Sub STMP_Artikel(ByRef piPtr As Short, ByRef piAnz As Short)
		
		' ***********************************************************************************************
		' *
		' * Proc/Fktn    :STMP_Artikel
		' * Kurzbeschreibung:
		' *   Leser liefern bevorzugte Artikel je Arbeitsgang-Kombi; hier gespeicherten Artikel einlesen
		' *   Verweis vom aufrufenden Satz bzw. Procedure per piPtr und piAnz
		' *   Artikelliste wird angelegt, solange noch nicht waehrend eines Programmaufrufs geschehen
		' *   bei mehrfachem Aufruf (z.B. mit anderem Anstrich, wird 2xzugeordnet)
		' * Bemerkung    :
		' **********************************************************************************************
		
		Dim csAlterFehler As Integer
		Dim sAnzeige As String
		Dim sZ As String
		Dim sKenn As String
		
		csAlterFehler = csFehlerzeile
		csFehlerzeile = 6028044
		
		' Same pointer scheme as STMP_Zeiten, over SSMartnr.
		piPtr = SSMz.iArtNr + 1
		piAnz = 0
		Do Until EOF_C()
			
			sAnzeige = Input_C()
			STDK_HoleDaten(sAnzeige, sKenn, sZ)
			
			Select Case sKenn
				
				Case "Artikelzeile"
					piAnz = piAnz + 1
					SSMz.iArtNr = SSMz.iArtNr + 1
					ReDim Preserve SSMartnr(SSMz.iArtNr)
					Initialize(SSMartnr)
					
					STMP_Artikel_Artikelzeile()
					
				Case "/Artikel"
					Exit Do
					
			End Select
		Loop 
		
		If piAnz = 0 Then piPtr = 0
		
		csFehlerzeile = csAlterFehler
		
	End Sub
	Public Sub STMP_Artikel_Artikelzeile()
		
		' ***********************************************************************************************
		' *
		' * Proc/Fktn    : STMP_Artikel_Artikelzeile
		' * Kurzbeschreibung:
		' *   Leser liefern bevorzugte Artikel je Arbeitsgang-Kombi ; hier gespeicherten Artikel einlesen
		' * Bemerkung    :   erwartet wird neue Datenzeile in AM
		' *
		' **********************************************************************************************
		
		Dim csAlterFehler As Integer
		Dim sAnzeige As String
		Dim sZ As String
		Dim sKenn As String
		Dim dZw As Double
		
		csAlterFehler = csFehlerzeile
		csFehlerzeile = 6028046
		
		Do Until EOF_C()
			
			sAnzeige = Input_C()
			STDK_HoleDaten(sAnzeige, sKenn, sZ)
			
			Select Case sKenn
				
				Case "ArtNr"
					SSMartnr(SSMz.iArtNr).sArtNr = sZ
					
				Case "Formel"
					sZ = Replace(sZ, ",", ".") ' Problem mit Debugger, der Ausdruck mit , als Trennzeichen nicht akzeptiert
					SSMartnr(SSMz.iArtNr).sFormel = sZ
					
				Case "FensterArt"
					dZw = Val(sZ)
					' Same bit mapping as for the base materials.
					If dZw = 0 Then
						SSMartnr(SSMz.iArtNr).iArt = 1
					ElseIf dZw = 1 Then 
						SSMartnr(SSMz.iArtNr).iArt = 2
					ElseIf dZw = 2 Then 
						SSMartnr(SSMz.iArtNr).iArt = 4
					ElseIf dZw = 3 Then 
						SSMartnr(SSMz.iArtNr).iArt = 8
					Else
						SSMartnr(SSMz.iArtNr).iArt = 31
					End If
					
				Case "SprossenArt"
					' SprossenArt and FensterArt both write iArt, so whichever line comes last
					' wins.
					SSMartnr(SSMz.iArtNr).iArt = Val(sZ)
					
				Case "/Artikelzeile"
					Exit Do
					
			End Select
			
		Loop 
		
		csFehlerzeile = csAlterFehler
		
	End Sub
	
	Public Sub STMP_SprossenTypen()
		' ***********************************************************************************************
		' *
		' * Proc/Fktn    : STMP_SprossenTypen
		' * Kurzbeschreibung:
		' *   ProB75: Daten einlesen
		' *
		' * Bemerkung    :
		' ***********************************************************************************************
		Dim csAlterFehler As Integer
		Dim sAnzeige, sZ As String
		Dim sKenn, sDatei As String
		Dim asPara(1) As String
		Dim iFehl As Short
		
		csAlterFehler = csFehlerzeile
		csFehlerzeile = 6028048
		
		sZ = vbNullString
		sKenn = vbNullString
		sDatei = vbNullString
		ReDim asPara(1)
		Initialize(asPara, vbNullString)
		
		' Service 3, called with the date and no parameters.
		STMP_Service_Open(3, True, 0, asPara, sDatei, iFehl)
		If iFehl <> 0 Then
			ALLG_FEHL_aufnehmen(2, 4101, 35, vbNullString, iFehl)
			csFehlerzeile = csAlterFehler
			Exit Sub
		End If
		
		Do Until EOF_C()
			sAnzeige = Input_C()
			STDK_HoleDaten(sAnzeige, sKenn, sZ)
			Select Case sKenn
				' Each SprossenTyp line starts a new entry. No closing tag is checked, so the loop
				' runs to the end of the file.
				Case "SprossenTyp"
					SSMz.iSprTyp = SSMz.iSprTyp + 1
					ReDim Preserve SSMsprtyp(SSMz.iSprTyp)
					Initialize(SSMsprtyp)
				Case "Kbez"
					SSMsprtyp(SSMz.iSprTyp).sKbez = sZ
				Case "Typ"
					' Stored one higher, so "0" gives 1.
					SSMsprtyp(SSMz.iSprTyp).iTyp = Val(sZ) + 1
				Case "Bez"
				Case "Preise"
					STMP_Preise(SSMsprtyp(SSMz.iSprTyp).iPptr, SSMsprtyp(SSMz.iSprTyp).iPanz)
				Case "Artikel"
					STMP_Artikel(SSMsprtyp(SSMz.iSprTyp).iAptr, SSMsprtyp(SSMz.iSprTyp).iAanz)
				Case "Zeiten"
					STMP_Zeiten(SSMsprtyp(SSMz.iSprTyp).iTptr, SSMsprtyp(SSMz.iSprTyp).iTanz)
			End Select
		Loop 
		
		STDK_Service_Close(sDatei)
		
		csFehlerzeile = csAlterFehler
		
	End Sub
	Public Sub STMP_Preise(ByRef piPtr As Short, ByRef piAnz As Short)
		' ***********************************************************************************************
		' * Proc/Fktn    : STMP_Preise
		' * Kurzbeschreibung:
		' *   Leser liefern Preise je Arbeitsgang-Kombi; hier gespeicherten Preise einlesen
		' *   Verweis vom aufrufenden Satz bzw. Procedure per piPtr und piAnz
		' *   Preisliste wird angelegt, solange noch nicht waehrend eines Programmaufrufs geschehen
		' *
		' * Bemerkung    :
		' ***********************************************************************************************
		Dim csAlterFehler As Integer
		Dim sAnzeige, sZ As String
		Dim sKenn As String
		
		csAlterFehler = csFehlerzeile
		csFehlerzeile = 6028044
		
		sZ = vbNullString
		sKenn = vbNullString
		
		' Same pointer scheme as STMP_Zeiten, over SSMsprpr.
		piPtr = SSMz.iSprPreis + 1
		piAnz = 0
		Do Until EOF_C()
			sAnzeige = Input_C()
			STDK_HoleDaten(sAnzeige, sKenn, sZ)
			Select Case sKenn
				Case "Preiszeile"
					piAnz = piAnz + 1
					SSMz.iSprPreis = SSMz.iSprPreis + 1
					ReDim Preserve SSMsprpr(SSMz.iSprPreis)
					Initialize(SSMsprpr)
					STMP_Preise_Preiszeile()
				Case "/Preise"
					Exit Do
			End Select
		Loop 
		
		If piAnz = 0 Then piPtr = 0
		
		csFehlerzeile = csAlterFehler
	End Sub
	Public Sub STMP_Preise_Preiszeile()
		' ***********************************************************************************************
		' *
		' * Proc/Fktn    : STMP_Preise_Preiszeile
		' * Kurzbeschreibung:
		' *   Leser liefern Preise je Arbeitsgang-Kombi; hier gespeicherten Preise einlesen
		' * Bemerkung    :   erwartet wird neue Datenzeile in AM
		' *
		' ***********************************************************************************************
		Dim csAlterFehler As Integer
		Dim sAnzeige, sZ As String
		Dim sKenn As String
		
		csAlterFehler = csFehlerzeile
		csFehlerzeile = 6028046
		
		sZ = vbNullString
		sKenn = vbNullString
		
		Do Until EOF_C()
			sAnzeige = Input_C()
			STDK_HoleDaten(sAnzeige, sKenn, sZ)
			Select Case sKenn
				Case "Bez"
					SSMsprpr(SSMz.iSprPreis).sBez = sZ
				Case "PreisBasis"
					SSMsprpr(SSMz.iSprPreis).iPreisBasis = Val(sZ)
				Case "SprossenArt"
					SSMsprpr(SSMz.iSprPreis).iArt = Val(sZ)
				Case "Preis"
					SSMsprpr(SSMz.iSprPreis).dPreis = Val(sZ)
				Case "/Preiszeile"
					Exit Do
			End Select
		Loop 
		
		csFehlerzeile = csAlterFehler
	End Sub
	
	Public Function STMP_Palette(ByRef psPalette As String) As Short
		
		' ***********************************************************************************************
		' *
		' * Proc/Fktn    : STMP_Palette
		' *
		' * Parameter    :
		' *  Rückgabewert: Index (> 0 = ok / 0 = nicht vorhanden)
		' *     aufgerufen aus
		' *        ALLG_ProfilUp
		' *  Parameter    : keine
		' * Bemerkung    : gtSSHblds  i  (globale Variable)
		' ***********************************************************************************************
		Dim csAlterFehler As Integer
		Dim k As Short
		Dim iFehl As Short
		Dim sDat As String
		Dim sAnzeige As String
		Dim sKenn As String
		Dim sZ As String
		Dim asPara(1) As String
		Dim iIn As Short
		Dim bError As Boolean
		
		csAlterFehler = csFehlerzeile
		csFehlerzeile = 6028048
		
		sDat = vbNullString
		sAnzeige = vbNullString
		sKenn = vbNullString
		sZ = vbNullString
		
		STMP_Palette = 0
		
		If psPalette = vbNullString Then ' Schnellbearbeitung
			csFehlerzeile = csAlterFehler
			Exit Function
		End If
		
		' Looked up by exact name; otherwise fetched from service 4 as in STMP_Holzart, with the
		' same Exist and colour rules.
		For k = 1 To SSMz.iFarbe
			If SSMpalette(k).sKbez = psPalette Then ' uebergebener Holzart SSMholzart zuordnen
				STMP_Palette = k
				csFehlerzeile = csAlterFehler
				Exit Function
			End If
		Next k
		
		ReDim asPara(1)
		Initialize(asPara, vbNullString)
		STDK_ParameterHinzu(psPalette, iIn, asPara) ' Fuegt die Standard-Parameter (Auftrag, EMnr, Fensterart) hinzu
		
		STMP_Service_Open(4, True, iIn, asPara, sDat, iFehl)
		
		' Servicedatei wird eingelesen, Daten werden generiert
		If iFehl <> 0 Then
			ALLG_FEHL_aufnehmen(2, 8010, 35, psPalette, iFehl)
			csFehlerzeile = csAlterFehler
			Exit Function
		End If
		
		Do Until EOF_C()
			sAnzeige = Input_C()
			If Not bError Then
				STDK_HoleDaten(sAnzeige, sKenn, sZ)
				Select Case sKenn
					Case "Exist"
						If sZ = "0" Then
							ALLG_FEHL_aufnehmen(2, 8010, 35, psPalette, 104)
							If xiProgramm = 1 And xbLesenPos Then
								ALLG_FEHL_aufnehmen(2, 8010, 35, psPalette, 104)
							End If
							bError = True
						Else
							SSMz.iFarbe = SSMz.iFarbe + 1
							ReDim Preserve SSMpalette(SSMz.iFarbe)
							Initialize(SSMpalette)
							STMP_Palette = SSMz.iFarbe
						End If
					Case "Kbez"
						SSMpalette(SSMz.iFarbe).sKbez = sZ
					Case "Bez"
						SSMpalette(SSMz.iFarbe).sBez = sZ
					Case "Farbe"
						If sZ <> "--" AndAlso InStr(sZ, "-") > 0 Then
							Dim asHilf() As String = Split(sZ, "-")
							For k = 0 To 2
								SSMpalette(SSMz.iFarbe).iRGB(k) = CShort(Val(asHilf(k)))
							Next k
							SSMpalette(SSMz.iFarbe).bRGBda = True
						End If
					Case "Artikel"
						STMP_Artikel(SSMpalette(SSMz.iFarbe).iAptr, SSMpalette(SSMz.iFarbe).iAanz)
				End Select
			End If
		Loop 
		
		STDK_Service_Close(sDat)
		
		csFehlerzeile = csAlterFehler
		
	End Function
	
	Public Function STMP_Anstrich(ByRef psAnstrich As String) As Short
		
		' ***********************************************************************************************
		' *
		' * Proc/Fktn    : STMP_Anstrich
		' *
		' * Parameter    :
		' *  Rückgabewert: Index (> 0 = ok / 0 = nicht vorhanden)
		' *     aufgerufen aus
		' *        STD_OberflListe       , Abruf bis 20 mal
		' *        STMP_Detail
		' *  Parameter    : keine
		' * Bemerkung    : gtSSHblds  i  (globale Variable)
		' ***********************************************************************************************
		Dim csAlterFehler As Integer
		Dim k As Short
		Dim iFehl As Short
		Dim sDat As String
		Dim sAnzeige As String
		Dim sKenn As String
		Dim sZ As String
		Dim asPara(1) As String
		Dim iIn As Short
		Dim bError As Boolean
		
		csAlterFehler = csFehlerzeile
		csFehlerzeile = 6028050
		
		sDat = vbNullString
		sAnzeige = vbNullString
		sKenn = vbNullString
		sZ = vbNullString
		
		' Returns the index in SSManstrich, fetching the entry from service 5 on first use.
		STMP_Anstrich = 0
		If psAnstrich = vbNullString Then ' weiter keine Detailzeilen gefunden
			csFehlerzeile = csAlterFehler
			Exit Function
		End If
		
		For k = 1 To SSMz.iAnstr
			If SSManstrich(k).sKbez = psAnstrich Then ' uebergebener Anstrich SSManstrich zuordnen
				STMP_Anstrich = k
				csFehlerzeile = csAlterFehler
				Exit Function
			End If
		Next k
		
		ReDim asPara(1)
		Initialize(asPara, vbNullString)
		STDK_ParameterHinzu(psAnstrich, iIn, asPara) ' Fuegt die Standard-Parameter (Auftrag, EMnr, Fensterart) hinzu
		
		STMP_Service_Open(5, True, iIn, asPara, sDat, iFehl)
		
		' Servicedatei wird eingelesen, Daten werden generiert
		If iFehl <> 0 Then
			ALLG_FEHL_aufnehmen(2, 8010, 35, psAnstrich, iFehl)
			csFehlerzeile = csAlterFehler
			Exit Function
		End If
		
		Do Until EOF_C()
			sAnzeige = Input_C()
			If Not bError Then
				STDK_HoleDaten(sAnzeige, sKenn, sZ)
				Select Case sKenn
					Case "Exist"
						If sZ = "0" Then
							ALLG_FEHL_aufnehmen(2, 8010, 35, psAnstrich, 104)
							If xiProgramm = 1 And xbLesenPos Then
								ALLG_FEHL_aufnehmen(2, 8010, 35, psAnstrich, 104)
							End If
							bError = True
						Else
							SSMz.iAnstr = SSMz.iAnstr + 1
							ReDim Preserve SSManstrich(SSMz.iAnstr)
							Initialize(SSManstrich)
							STMP_Anstrich = SSMz.iAnstr
						End If
					Case "Kbez"
						SSManstrich(SSMz.iAnstr).sKbez = sZ
					Case "AnstrGrp"
						SSManstrich(SSMz.iAnstr).iAnstrGrp = Val(sZ)
					Case "FarbMengeAussen"
						SSManstrich(SSMz.iAnstr).eFarbMenge(0) = Val(sZ)
					Case "MitArtikelA"
						' Only "1" counts as true. Index 0 is outside, index 1 inside.
						SSManstrich(SSMz.iAnstr).bMitArtikel(0) = sZ = "1"
					Case "FarbMengeInnen"
						SSManstrich(SSMz.iAnstr).eFarbMenge(1) = Val(sZ)
					Case "MitArtikelI"
						SSManstrich(SSMz.iAnstr).bMitArtikel(1) = sZ = "1"
					Case "TrennKz"
						SSManstrich(SSMz.iAnstr).sTrennKz = sZ
					Case "SortKz"
						SSManstrich(SSMz.iAnstr).sSortKz = sZ
					Case "PreisGruppe"
						' STMP_PreisGruppe reads the group's data lines from the same stream up to
						' its closing tag, so this loop carries on after that block.
						SSManstrich(SSMz.iAnstr).iPrGrp = STMP_PreisGruppe(sZ)
					Case "PreisGruppePrf"
						SSManstrich(SSMz.iAnstr).iPrGrpPrf = STMP_PreisGruppe(sZ)
					Case "Oberflaeche"
						SSManstrich(SSMz.iAnstr).iOberFl = STMP_OberFlaeche(sZ)
					Case "Detail"
						STMP_Detail(SSManstrich(SSMz.iAnstr).iDptr, SSManstrich(SSMz.iAnstr).iDanz)
					Case "Zeiten"
						STMP_Zeiten(SSManstrich(SSMz.iAnstr).iTptr, SSManstrich(SSMz.iAnstr).iTanz)
				End Select
			End If
		Loop 
		
		STDK_Service_Close(sDat)
		
		csFehlerzeile = csAlterFehler
		
	End Function
	
	Public Function STMP_PreisGruppe(ByRef psPreisGrp As String) As Short
		' ***********************************************************************************************
		' *
		' * Proc/Fktn    : STMP_PreisGruppe
		' *
		' * Kurzbeschr.  : Bereitstellung der Preisgruppe
		' *
		' * Parameter    :
		' *  Rückgabewert: Index (> 0 = ok / 0 = nicht vorhanden)
		' *   aufgerufen aus
		' *    STMP_Anstrich
		' *    STMP_Detail
		' *
		' * Grundsaetzliches: Zuordnungstabelle PreisgruppeprofiltypapozeilenKz wird gepflegt in
		' *                   der Service-Menuefuehrung (LeisteModellwerte:  459 Zuordnung
		' *                   Profiltyp-Preisgruppe
		' *                   Nummerncode, sollte sprachneutral sein
		' *
		' * Parameter    : keine
		' *
		' **********************************************************************************************
		
		Dim bTreffer As Boolean
		Dim csAlterFehler As Integer
		Dim k As Short
		Dim sAnzeige, sZ As String
		Dim sKenn As String
		
		csAlterFehler = csFehlerzeile
		csFehlerzeile = 6028052
		
		sAnzeige = vbNullString
		sZ = vbNullString
		sKenn = vbNullString
		STMP_PreisGruppe = 0 ' nicht vorhanden/problematisch
		
		' An empty name returns 0 without reading the data block that follows. Its lines are then
		' seen by the caller's loop instead.
		If psPreisGrp = vbNullString Then
			' weiter keine Preisgruppensuche gefunden
			csFehlerzeile = csAlterFehler
			Exit Function
		End If
		
		With SSMprgrp
			
			With SSMz
				
				For k = 1 To .iPrGrp
					
					If SSMprgrp(k).sKbez = psPreisGrp Then
						
						' uebergebene Preisgruppe SSMprgrp zuordnen
						STMP_PreisGruppe = k
						bTreffer = True
						Exit For
						
					End If
					
				Next k
				
				If bTreffer = False Then
					
					.iPrGrp = .iPrGrp + 1
					
					ReDim Preserve SSMprgrp(.iPrGrp)
					Initialize(SSMprgrp)
					
					SSMprgrp(.iPrGrp).sKbez = psPreisGrp
					
					STMP_PreisGruppe = .iPrGrp
					
				End If
				
				' For a group already known, the data lines are skipped up to the closing tag, so
				' the values from the first delivery stay.
				Do Until EOF_C()
					
					sAnzeige = Input_C()
					STDK_HoleDaten(sAnzeige, sKenn, sZ)
					
					' neuer Kennzeichen
					If bTreffer Then
						
						If (sKenn = "/DatenPreisGruppe") Or (sKenn = "/DatenPreisGruppePrf") Then Exit Do ' raus aus der letzten do while-Schleife
						
					Else
						Select Case sKenn
							Case "Bez"
								
								'Keine weitere Verwendung
								
							Case "Einheit"
								SSMprgrp(.iPrGrp).iEinheit = Val(sZ)
								
							Case "Preis"
								SSMprgrp(.iPrGrp).dPreis = Val(sZ)
								
							Case "MinPreis"
								SSMprgrp(.iPrGrp).dMinPreis = Val(sZ)
								
							Case "/DatenPreisGruppe", "/DatenPreisGruppePrf"
								Exit Do ' raus aus der letzten do while-Schleife
						End Select
					End If
				Loop 
				
			End With
		End With
		
		csFehlerzeile = csAlterFehler
		
	End Function
	
	Public Function STMP_OberFlaeche(ByRef psOberfl As String) As Short
		
		' ***********************************************************************************************
		' *
		' * Proc/Fktn    : STMP_OberFlaeche
		' * Kurzbeschr.  : Bereitstellung der OberflaechenKz
		' *
		' * Parameter    :
		' *  Rückgabewert: Index (> 0 = ok / 0 = nicht vorhanden)
		' *     aufgerufen aus
		' *        STMP_Anstrich
		' *        STMP_Detail
		' *
		' * Grundsaetzliches:  die Bedeutung der Oberflaechenkennzeichen ist ueber die Servicemenues
		' *              (Stammlisten pflegen
		' * Bemerkung    : gtSSMdb    o
		' **********************************************************************************************
		Dim bFound As Boolean
		Dim csAlterfehler As Integer
		Dim k As Short
		Dim sAnzeige, sKenn, sZ As String
		
		csAlterfehler = csFehlerzeile
		csFehlerzeile = 6028054
		
		sAnzeige = vbNullString
		sKenn = vbNullString
		sZ = vbNullString
		STMP_OberFlaeche = 0 ' nicht vorhanden/problematisch
		If psOberfl = vbNullString Then ' weiter keine Detailzeilen gefunden
			csFehlerzeile = csAlterfehler
			Exit Function
		End If
		
		With SSMoberfl
			With SSMz
				
				For k = 1 To .iOberFl
					If SSMoberfl(k).sKbez = psOberfl Then ' uebergebene Holzart SSMholzart zuordnen
						STMP_OberFlaeche = k
						bFound = True
						Exit For
					End If
				Next k
				
				' A new surface is appended with its name before its data lines are read. A known
				' one skips them up to /DatenOberflaeche.
				If Not bFound Then
					.iOberFl = .iOberFl + 1
					ReDim Preserve SSMoberfl(.iOberFl)
					Initialize(SSMoberfl)
					SSMoberfl(.iOberFl).sKbez = psOberfl
					STMP_OberFlaeche = .iOberFl
				End If
				
				Do Until EOF_C()
					sAnzeige = Input_C()
					STDK_HoleDaten(sAnzeige, sKenn, sZ)
					' neuer Kennzeichen
					If bFound Then
						If (sKenn = "/DatenOberflaeche") Then
							Exit Do ' raus aus der letzten do while-Schleife
						End If
					Else
						Select Case sKenn
							Case "Bez"
							Case "Aufbau"
								' Each of flags 1–4 is set only by the value "1".
								SSMoberfl(.iOberFl).bDetail(1) = sZ = "1"
							Case "Tauchen"
								SSMoberfl(.iOberFl).bDetail(2) = sZ = "1"
							Case "Grund"
								SSMoberfl(.iOberFl).bDetail(3) = sZ = "1"
							Case "Deck"
								SSMoberfl(.iOberFl).bDetail(4) = sZ = "1"
							Case "Zeiten"
								STMP_Zeiten(SSMoberfl(.iOberFl).iTptr, SSMoberfl(.iOberFl).iTanz)
							Case "/DatenOberflaeche"
								Exit Do ' raus aus der letzten do while-Schleife
						End Select
					End If
				Loop 
				
			End With
		End With
		
		csFehlerzeile = csAlterfehler
		
	End Function
	
	Public Sub STMP_Detail(ByRef piPtr As Short, ByRef piAnz As Short)
		' ***********************************************************************************************
		' *
		' * Proc/Fktn    : STMP_Detail
		' * Kurzbeschreibung:
		' *   Leser liefern Zuordnung Detailbeschreibung je Anstrich; hier gespeicherte Zoordnungen einlesen
		' *   Verweis vom aufrufenden Satz bzw. Procedure per piPtr und piAnz
		' *   Detailliste wird angelegt, solange noch nicht waehrend eines Programmaufrufs geschehen
		' *
		' * Bemerkung    :
		' ***********************************************************************************************
		Dim csAlterfehler As Integer
		Dim sAnzeige, sZ As String
		Dim sKenn As String
		
		csAlterfehler = csFehlerzeile
		csFehlerzeile = 6028056
		
		sZ = vbNullString
		sKenn = vbNullString
		
		' Same pointer scheme as STMP_Zeiten. The price-group lookups inside detail lines do not
		' append to SSMdetail, so the block stays contiguous.
		piPtr = SSMz.iDetail + 1
		piAnz = 0
		Do Until EOF_C()
			sAnzeige = Input_C()
			STDK_HoleDaten(sAnzeige, sKenn, sZ)
			Select Case sKenn
				Case "Detailzeile"
					piAnz = piAnz + 1
					SSMz.iDetail = SSMz.iDetail + 1
					ReDim Preserve SSMdetail(SSMz.iDetail)
					Initialize(SSMdetail)
					STMP_Detail_Detailzeile()
				Case "/Detail"
					Exit Do
			End Select
		Loop 
		
		If piAnz = 0 Then piPtr = 0
		
		csFehlerzeile = csAlterfehler
	End Sub
	Public Sub STMP_Detail_Detailzeile()
		
		' ***********************************************************************************************
		' *
		' * Proc/Fktn    : STMP_Detail_Detailzeile
		' * Kurzbeschreibung:
		' *   Leser liefern Zuordnung Detailbeschreibung je Anstrich; hier gespeicherte Zoordnungen einlesen
		' *   erwartet wird neue Datenzeile in AM
		' **********************************************************************************************
		Dim csAlterfehler As Integer
		Dim sAnzeige, sZ As String
		Dim sKenn As String
		
		csAlterfehler = csFehlerzeile
		csFehlerzeile = 6028058
		
		sZ = vbNullString
		sKenn = vbNullString
		
		Do Until EOF_C()
			sAnzeige = Input_C()
			STDK_HoleDaten(sAnzeige, sKenn, sZ)
			Select Case sKenn
				Case "Bereich"
					SSMdetail(SSMz.iDetail).iBereich = Val(sZ)
				Case "Lage"
					SSMdetail(SSMz.iDetail).iLage = Val(sZ)
				Case "AnstrGrp"
					SSMdetail(SSMz.iDetail).iAnstrGrp = Val(sZ)
				Case "FarbMenge"
					SSMdetail(SSMz.iDetail).eFarbMenge = Val(sZ)
				Case "MitArtikel"
					SSMdetail(SSMz.iDetail).bMitArtikel = sZ = "1"
				Case "PreisGruppe"
					SSMdetail(SSMz.iDetail).iPrGrp = STMP_PreisGruppe(sZ)
				Case "PreisGruppePrf"
					SSMdetail(SSMz.iDetail).iPrGrpPrf = STMP_PreisGruppe(sZ)
				Case "/Detailzeile"
					Exit Do
			End Select
		Loop 
		
		csFehlerzeile = csAlterfehler
	End Sub
	
	Public Function STMP_DatumZeit() As String
		' ***********************************************************************************************
		' *
		' * Proc/Fktn    : STMP_DatumZeit
		' * Kurzbeschreibung:
		' *  Sprache1 und Sprache2 sind einstellbar ueber STK_SprachwahlBearbeiter
		' * Parameter    : keine
		' *
		' * Bemerkung    :   gtDaten67.sSprache(1) ist die des Auftraggebers
		' *                  gtDaten67.sSprache(2) ist die des Bearbeiters
		' * Protokollierung oder Dialogprozesse passen gewoehnlich zu Sprache 2
		' *
		' * Parameter    : keine
		' *
		' **********************************************************************************************
		Dim csAlterfehler As Integer
		Dim iFehl As Short
		Dim sDat As String
		Dim sAnzeige As String
		Dim sKenn As String
		Dim sZ As String
		Dim asPara(1) As String
		
		csAlterfehler = csFehlerzeile
		csFehlerzeile = 6028060
		
		sDat = vbNullString
		sAnzeige = vbNullString
		sKenn = vbNullString
		sZ = vbNullString
		STMP_DatumZeit = vbNullString
		
		ReDim asPara(1)
		Initialize(asPara, vbNullString)
		' Service 50 is called without date or parameters. The function returns the last Zeitpunkt
		' value, or an empty string when the call fails or none arrives.
		STMP_Service_Open(50, False, 0, asPara, sDat, iFehl)
		
		' Servicedatei wird eingelesen, Daten werden generiert
		If iFehl <> 0 Then
			csFehlerzeile = csAlterfehler
			Exit Function
		End If
		
		Do Until EOF_C()
			sAnzeige = Input_C()
			STDK_HoleDaten(sAnzeige, sKenn, sZ)
			If sKenn = "Zeitpunkt" Then
				STMP_DatumZeit = sZ
			End If
		Loop 
		
		STDK_Service_Close(sDat)
		
		csFehlerzeile = csAlterfehler
		
	End Function
	
	
	Public Sub STDH_Falzwechseltabelle()
		' ***********************************************************************************************
		'*
		'* Proc/Fktn    : STDH_Falzwechseltabelle
		'* Kurzbeschr.  : Lesen der Datei WechselPR und weiteren Falz-Wechselprofile
		'*                schieben der Profile in die Tabelle SSHFalewechsel
		'*
		'* Bemerkung    : Klasse: Stammdatenleser WinKon
		'*                Aufruf aus STDH_Rahmenprofillesenbtr inVorbereitung der Rahmenprofile
		'*                Zugriff gtSSHfalzw   o
		'*                Aufruf von STDH_GueltigerFalzwechsel
		'*
		'**********************************************************************************************
		Dim csAlterFehler As Integer
		Dim iINr As Short
		Dim iFehler As Short
		Dim iBtrFehler As Short
		Dim iLaenge As Integer
		Dim iRec_Len As Short
		Dim sAnzeige As String
		Dim yDatensatz() As Byte
		Dim yKeyPuffer As Byte16
		
		csAlterFehler = csFehlerzeile
		csFehlerzeile = 6028062
		
		sAnzeige = vbNullString
		ReDim yDatensatz(300)
		
		If TPoffen(1) = False Then
			iINr = -1
			STDH_OeffneSH1(iINr)
			If TPoffen(1) = False Then
				csFehlerzeile = csAlterFehler
				Exit Sub
			End If
		End If
		
		iRec_Len = 255 ' Aus Sicherheitsgruenden 255, da Satzlaenge in ?H1K nur 32 Bytes lang
		iBtrFehler = 0
		iLaenge = 0
		iLaenge = UBound(yDatensatz, 1)
		csanzeige = "WECHSELPRF"
		
		' Kopplung zur DLL: Aufbau Such- und Key-Puffer fuer das Lesen der Falzwechsel
		AufbauBtrKeyAllg("  " & "WECHSELPRF" & Chr(1), 0, True, 1, 4, False, 0, 0, False, "", 0, yKeyPuffer.y)
		MkiInByte(0, 14, yKeyPuffer.y)
		
		' Get Greater or Equal from the start key. Each kind-4 record gives a pair of profile
		' names from the 22 characters at 47.
		iFehler = BTRCALL(9, gtTPblk(1).y, yDatensatz, iLaenge, yKeyPuffer.y, iRec_Len, iBtrFehler)
		If iFehler = 0 Then
			' A first record of another kind adds nothing, but the Get Next loop still runs.
			If ALLG_ByteInInteger(1, yDatensatz) = 4 Then ' Super-Satzart
				ALLG_ByteInString(sAnzeige, 47, 22, yDatensatz)
				SSHz.iFalzW = SSHz.iFalzW + 1
				ReDim SSHfalzw(SSHz.iFalzW)
				Initialize(SSHfalzw)
				SSHfalzw(SSHz.iFalzW).sProf1 = Trim(Left(sAnzeige, 11))
				SSHfalzw(SSHz.iFalzW).sProf2 = Trim(Right(sAnzeige, 11))
			End If
		Else
			ALLG_FEHL_aufnehmen(2, 7009, 5, csanzeige, iFehler + 100)
			csFehlerzeile = csAlterFehler
			Exit Sub
		End If
		' Reading stops at the first record of another kind or at any nonzero status. Only the
		' unbroken run of kind-4 records after the start key is taken.
		Do Until iFehler <> 0
			ReDim yDatensatz(300)
			iRec_Len = 255
			iBtrFehler = 0
			iLaenge = UBound(yDatensatz, 1)
			iFehler = BTRCALL(6, gtTPblk(1).y, yDatensatz, iLaenge, yKeyPuffer.y, iRec_Len, iBtrFehler)
			If iFehler = 0 Then
				If (ALLG_ByteInInteger(1, yDatensatz) = 4) Then ' Super-Satzart
					ALLG_ByteInString(sAnzeige, 47, 22, yDatensatz)
					SSHz.iFalzW = SSHz.iFalzW + 1
					ReDim Preserve SSHfalzw(SSHz.iFalzW)
					Initialize(SSHfalzw)
					SSHfalzw(SSHz.iFalzW).sProf1 = Trim(Left(sAnzeige, 11))
					SSHfalzw(SSHz.iFalzW).sProf2 = Trim(Right(sAnzeige, 11))
				Else
					Exit Do
				End If
			End If
		Loop 
		
		csFehlerzeile = csAlterFehler
		
	End Sub
	
	Public Function STDH_GueltigerFalzwechsel(ByVal psProf1 As String, ByVal psProf2 As String) As Boolean
		' ***********************************************************************************************
		'*
		'* Proc/Fktn    : STDH_GueltigerFalzwechsel
		'* Kurzbeschr.  : Lesen der Datei WechselPr and Resturchen Wechselprofile
		'*                schieben der Profile in die Tabelle SSHFalewechsel
		'*
		'* Parameter    : psProf1     i s Erstes Profil
		'*                psProf1     i s Zweites Profil
		'* Rückgabewert : ist gültiger Falzwechsel true/false
		'*
		'* Bemerkung    : Klasse: Stammdatenleser WinKon
		'*                Aufruf aus STDH_Rahmenprofillesenbtr inVorbereitung der Rahmenprofile
		'*                Zugriff gtSSHfalzw   a
		'*
		'**********************************************************************************************
		
		Dim csAlterFehler As Integer
		Dim k As Short
		
		csAlterFehler = csFehlerzeile
		csFehlerzeile = 6028064
		
		' A pair is valid in either order, so (A, B) matches a stored (B, A). The arguments are
		' compared exactly against the trimmed stored names, and an empty table gives False.
		STDH_GueltigerFalzwechsel = False
		
		With SSHz
			For k = 1 To .iFalzW
				
				If (SSHfalzw(k).sProf1 = psProf1) AndAlso (SSHfalzw(k).sProf2 = psProf2) Then
					STDH_GueltigerFalzwechsel = True
					Exit For
				ElseIf (SSHfalzw(k).sProf1 = psProf2) AndAlso (SSHfalzw(k).sProf2 = psProf1) Then 
					STDH_GueltigerFalzwechsel = True
					Exit For
				End If
				
			Next k
		End With
		
		csFehlerzeile = csAlterFehler
		
	End Function
	
End Module
