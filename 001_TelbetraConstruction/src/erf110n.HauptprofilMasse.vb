Imports Telbetra.Construction.Text

Partial Module erf110n
	'--- 30.01.2002 - IniDatei: Masse Hauptprofil einlesen. 
Public Sub STDK_Hauptprofil_Masse(ByVal pbUeberlesen As Boolean _
								, ByVal piPtrHp As Short)
	Dim lFehlerzeileAlt As Integer
	Dim sZeile As String = ""
	Dim sbez As String = ""
	Dim wert As String = ""
	Dim bUeberlesen As Boolean
	Dim iFalzKz As Short
	Dim sFalzKz As String = ""
	Dim sVgTab As String = ""
	Dim sVerbinder As String = ""
	Dim iZaehler As Short

	' The previous error line marker is kept here and restored once the loop ends, so callers get
	' their own marker back.
	lFehlerzeileAlt = csFehlerzeile
	csFehlerzeile = 6023146

'   Konstante Zuweisungen
	iZaehler = 1

	' Reading also stops at the end of the file if no closing "/Masse" line is found.
	While Not erfz99.EOF_C
		sZeile = erfz99.Input_C

		STDK_HoleDaten(sZeile, sbez, wert)

		'   Ueberlesen?
		If pbUeberlesen Then

			' In skip mode only the connector keys fall through to the reading branch below.
			' Without pbUeberlesen, bUeberlesen stays False, so every line is read.
			bUeberlesen = True
			Select Case sbez
			Case "VerbinderKz"		'   Verbinderkennzeichen
				bUeberlesen = False
			Case "VerbinderDaten"	'   Verbinderdaten
				bUeberlesen = False
			Case "Masse"			'   Masse
				' Nested sections are counted so that only the closing tag of this section ends
				' skipping. Example: counter 1, then "Masse" makes 2, and two "/Masse" lines bring
				' it to 0.
				iZaehler = iZaehler + 1
			Case "/Masse"
				iZaehler = iZaehler - 1
			End Select

		End If

		If bUeberlesen Then
			If sbez = "/Masse" Then
				If iZaehler = 0 Then
					Exit While
				End If
			End If
		Else
			Select Case sbez
			Case "Breite"			'   Ansichtsbreite
				' All values go to record SSKz.iHp; piPtrHp is only passed on to the connector
				' data.
				SSKhp(SSKz.iHp).eBreite = StringTools.Val(wert)
			Case "InnenBreite"		'   Breite BEARBEITUNGSEBENE
				SSKhp(SSKz.iHp).eBrI = StringTools.Val(wert)
			Case "Dicke"			'   Dicke Bearbeitungsebene
				SSKhp(SSKz.iHp).eDicke = StringTools.Val(wert)
			Case "RedGlas"			'   Abzug bei roter Glasend., umgerechnet aus Profaufbaudaten.
				SSKhp(SSKz.iHp).eRedGlasAb = StringTools.Val(wert)
			Case "TechAbw"			'   Technische Abweichung 
				SSKhp(SSKz.iHp).eTechAbw = StringTools.Val(wert)
			Case "MechAbw"			'   Mechanische Abweichung
				SSKhp(SSKz.iHp).eMechAbw = StringTools.Val(wert)
			Case "TechAbwBeschichtungI"
				' The first index follows the I/A suffix (0 inner, 1 outer). The second index is 0
				' for coating, 1 for anodising and 2 for mechanical coating.
				SSKhp(SSKz.iHp).eTechMechAbw(0, 0) = StringTools.Val(wert)
			Case "TechAbwEloxalI"
				SSKhp(SSKz.iHp).eTechMechAbw(0, 1) = StringTools.Val(wert)
			Case "MechAbwBeschichtungI"
				SSKhp(SSKz.iHp).eTechMechAbw(0, 2) = StringTools.Val(wert)
			Case "TechAbwBeschichtungA"
				SSKhp(SSKz.iHp).eTechMechAbw(1, 0) = StringTools.Val(wert)
			Case "TechAbwEloxalA"
				SSKhp(SSKz.iHp).eTechMechAbw(1, 1) = StringTools.Val(wert)
			Case "MechAbwBeschichtungA"
				SSKhp(SSKz.iHp).eTechMechAbw(1, 2) = StringTools.Val(wert)
			Case "Gewicht"			'   Gewicht Hauptprofil
				SSKhp(SSKz.iHp).eKgLfm = StringTools.Val(wert)
			Case "IxWert"			'   Ix-Wert (Querschnitt)
				SSKhp(SSKz.iHp).eIx = StringTools.Val(wert)
			Case "IyWert"			'   Iy-Wert (Querschnitt)
				SSKhp(SSKz.iHp).eIy = StringTools.Val(wert)
			Case "BreiteProfildaemmzone"
				SSKhp(SSKz.iHp).eBrDz = StringTools.Val(wert)
			Case "TiefenFeldLeft"	'   TUERBAND Tiefenfeld left
				' The depth field is kept as text, with a decimal point instead of a comma.
				wert = Replace(wert, ",", ".")
				SSKhp(SSKz.iHp).sTiefenfeld(0) = wert
			Case "TiefenFeldRight"	'   TUERBAND Tiefenfeld right
				wert = Replace(wert, ",", ".")
				SSKhp(SSKz.iHp).sTiefenfeld(1) = wert
			Case "MaterialFeldLeft"	'   TUERBAND Material der Stahlprofile Left
				SSKhp(SSKz.iHp).sMaterialfeld(0) = wert
			Case "MaterialFeldRight"	'   TUERBAND Material der Stahlprofile Right
				SSKhp(SSKz.iHp).sMaterialfeld(1) = wert
			Case "TuerBandMassLeft"		'   TUERBAND Abzug Tuerband left
				SSKhp(SSKz.iHp).eTuerband(0) = StringTools.Val(wert)
			Case "TuerBandMassRight"	'   TUERBAND Abzug Tuerband Right
				SSKhp(SSKz.iHp).eTuerband(1) = StringTools.Val(wert)
			Case "TuerBandFreiMassInnen"	'   TUERBAND freies Mass (THF) innen
				SSKhp(SSKz.iHp).eTuerbandFrei(0) = StringTools.Val(wert)
			Case "TuerBandFreiMassAussen"	'   TUERBAND freies Mass (THF) aussen
				SSKhp(SSKz.iHp).eTuerbandFrei(1) = StringTools.Val(wert)
			Case "FlgVersatzMassLeft"	'   TUERBAND Versatzmass Left
				SSKhp(SSKz.iHp).eFlgVersatz(0) = StringTools.Val(wert)
			Case "FlgVersatzMassRight"	'   TUERBAND Versatzmass Right
				SSKhp(SSKz.iHp).eFlgVersatz(1) = StringTools.Val(wert)
			Case "FlgAufdeckMass"		'   TUERBAND Aufdeckmass
				SSKhp(SSKz.iHp).eFlgAufdeck = StringTools.Val(wert)
			Case "AbzFlgLORaussen"	'   Abzug andruecken - Fuehrungsgruppe ohne Rollo - oberster ABSCHNITT - Aussen
				SSKhp(SSKz.iHp).eAbzugAussenFG(0) = StringTools.Val(wert)
			Case "AbzFlgUaussen"	'   Abzug andruecken - Fuehrungsgruppe ohne Rollo - unterster ABSCHNITT - Aussen
				SSKhp(SSKz.iHp).eAbzugAussenFG(1) = StringTools.Val(wert)
			Case "AbzFlgS1aussen"	'   Abzug andruecken - Fuehrungsgruppe ohne Rollo - weitere ABSCHNITTE - Aussen
				SSKhp(SSKz.iHp).eAbzugAussenFG(2) = StringTools.Val(wert)
			Case "AbzFlgS2aussen"	'   Abzug andruecken - Fuehrungsgruppe ohne Rollo - erste und letzte ABSCHNITTE aussen - Aussen
				SSKhp(SSKz.iHp).eAbzugAussenFG(3) = StringTools.Val(wert)
			Case "AbzFlgLORinnen"	'   Zugabe   andruecken - Fuehrungsgruppe ohne Rollo - oberster ABSCHNITT - Innen
				' Inner values are stored negated, e.g. 1.5 in the file becomes -1.5.
				SSKhp(SSKz.iHp).eZugabeInnenFG(0) = -CSng(StringTools.Val(wert))
			Case "AbzFlgUinnen"		'   Zugabe   andruecken - Fuehrungsgruppe ohne Rollo - unterster ABSCHNITT - Innen
				SSKhp(SSKz.iHp).eZugabeInnenFG(1) = -CSng(StringTools.Val(wert))
			Case "AbzFlgS1innen"	'   Zugabe   andruecken - Fuehrungsgruppe ohne Rollo - weitere ABSCHNITTE - Innen	
				SSKhp(SSKz.iHp).eZugabeInnenFG(2) = -CSng(StringTools.Val(wert))
			Case "AbzFlgS2innen"	'   Zugabe   andruecken - Fuehrungsgruppe ohne Rollo - erste und letzte ABSCHNITTE aussen - Innen
				SSKhp(SSKz.iHp).eZugabeInnenFG(3) = -CSng(StringTools.Val(wert))
			Case "AbzBldrU"			'   Abzug oberer Blendrahmen unten
				SSKhp(SSKz.iHp).eAbzugBldrUnten = StringTools.Val(wert)
			Case "ZulEinsatz"	'   Zulaessiger EINSATZ fuer Hauptprofil 	
				' These keys set bits 1, 2 and 4 only when the value is exactly "1". They never
				' clear a bit.
				If wert = "1" Then SSKhp(SSKz.iHp).iZulFuellVar = SSKhp(SSKz.iHp).iZulFuellVar Or 1
			Case "ZulAufsatz1"	'   Zulaessiger AUFSATZ fuer Hauptprofil 	
				If wert = "1" Then SSKhp(SSKz.iHp).iZulFuellVar = SSKhp(SSKz.iHp).iZulFuellVar Or 2
			Case "ZulAufsatz2"	'   Zulaessiger AUFSATZ fuer Hauptprofil 	
				If wert = "1" Then SSKhp(SSKz.iHp).iZulFuellVar = SSKhp(SSKz.iHp).iZulFuellVar Or 4
			Case "BauArtPf"		'   Baukasten Bauart
				SSKhp(SSKz.iHp).yBauArtPR = CByte(StringTools.Val(wert))
				If SSKhp(SSKz.iHp).yVerw(9) <> 0 Then
					'   nix 
				Else
					' This applies only when yVerw(9) is zero: 1 becomes 2 and 2 becomes 255, and
					' other values stay as read.
					Select Case SSKhp(SSKz.iHp).yBauArtPR
					Case 1
						SSKhp(SSKz.iHp).yBauArtPR = 2
					Case 2
						SSKhp(SSKz.iHp).yBauArtPR = 255
					Case Else
					End Select
				End If
			Case "VerwendungLage"	'   Verwendunglage
				SSKhp(SSKz.iHp).iVerwLage = CShort(StringTools.Val(wert))
			Case "FalzKzILO"
				sFalzKz = wert
				iFalzKz = 1
			Case "FalzKzARU"
				sFalzKz = wert
				iFalzKz = 2
			Case "Falzkennzeichen"
				' The FalzKzILO or FalzKzARU line must come first. Otherwise index 0 and the last
				' stored code are used.
				SSKhp(SSKz.iHp).iPtrFalzKz(iFalzKz) = STDK_FalzKz(sFalzKz)
			Case "BaugruppenProfil"	'   BAUGRUPPE
				STDK_Hauptprofil_Masse_BaugruppenProfil(False)
			Case "VGT"	'<ArtNr> <BauVarNr> <FalzkennzeIrg> <FalzkennzeAussen> .... FalkennzeIrg <FalzkennzeAUssen> 
				sVgTab = wert
			Case "Verglasungstabelle"	'   Verglasungstabelle
				' The VGT line must come before this one, just as VerbinderKz must come before
				' VerbinderDaten.
				SSKhp(SSKz.iHp).iPtrVgTab = STDK_Verglasung(sVgTab, False)
			Case "VerbinderKz"
				sVerbinder = wert
			Case "VerbinderDaten"	'   Verbinderdaten
				STDK_Hauptprofil_Masse_VerbinderDaten(sVerbinder, piPtrHp)
			Case "/Masse"
				' When reading, the first "/Masse" ends the section, and no nesting is counted.
				Exit While
			Case Else
			End Select
		End If
	End While

	csFehlerzeile = lFehlerzeileAlt

End Sub


End Module
