' Checks, builds and records ventilation openings placed on an element, a mullion, a picture field
' or a sash. Vent_Pruefen calls Vent_Info_Aufnehmen, which in turn calls the M, F and S
' collectors, to read the mullions, fields and sashes currently attached to an encoded element
' index, and reconciles the caller's lists against them. Vent_Berechnung takes such lists, derives
' one axis line per element or attached part and hands each axis to Vent_Berechnung_Einzel.
' Vent_Berechnung_Einzel appends a four-corner record to the shared BSvent array and raises
' BSz.iVent, and Vent_Vorhanden searches that array. Every routine saves the module-wide
' csFehlerzeile on entry, sets its own code and restores the saved value before leaving.
Imports Telbetra.Construction.Types
Imports System.Math

Partial Module erf260
	
	'%Vent_Pruefen= Ist die Ventilationsöffnung in einem Mullion, Field oder Sash vorhanden.
	Public Sub Vent_Pruefen(ByRef piWas As Int16, ByRef piIdx As Int16, ByRef piPtrVent As Int16, _
							ByRef piAnzM As Int16, ByRef piMullion() As Int16, ByRef piAnzF As Int16, ByRef piField() As Int16, ByRef piFieldS() As Int16, _
							ByRef piAnzS As Int16, ByRef piSash() As Int16, ByRef piSashS() As Int16, _
							ByRef piFehler As Int16)
		
		' The outer value is saved so it can be put back at Ende; the GoTo exits also jump there,
		' so every path restores it.
		Dim viFehlerzeile As Integer = csFehlerzeile
		csFehlerzeile = 6093060
		
		Dim viM As Int16
		Dim viF As Int16
		Dim viS As Int16
		
		Dim vii As Int16
		Dim vij As Int16
		
		' Keep flags, one per caller entry, marking which entries survive the compaction at the
		' end; index 0 is unused because all loops start at 1.
		Dim vbIdxM(1) As Boolean
		Dim vbIdxF(1) As Boolean
		Dim vbIdxS(1) As Boolean
		
		viM = 0
		viF = 0
		viS = 0
		
		' Vent_Info_Aufnehmen fills these with what is currently attached: mullion ids, field ids
		' with their side values, and sash numbers with their side values. viM, viF and viS start
		' at 0 because the collectors append to the count they are given.
		Dim viIdFP(1) As Int16
		Dim viIdLF(1) As Int16
		Dim viAnlFs(1) As Int16
		Dim viIdFelS(1) As Int16
		Dim viAnlFsS(1) As Int16

		Dim viAnzSn As Int16 'Anzahl Senkrechte
		Dim viAnzSnF As Int16
		
		Call Vent_Info_Aufnehmen(piIdx, viM, viIdFP, viF, viIdLF, viAnlFs, viS, viIdFelS, viAnlFsS)
		
		' When the caller's list already holds an id (first entry > 0), each entry is looked up
		' among the collected ids. Otherwise the list is replaced by all collected ids. A count of
		' 0 skips this block, so no mullions are taken over.
		If piAnzM > 0 Then
			If piMullion(1) > 0 Then
				ReDim vbIdxM(piAnzM)
				For vii = 1 To piAnzM
					For vij = 1 To viM
						If piMullion(vii) = viIdFP(vij) Then
							vbIdxM(vii) = True
							Exit For
						End If
					Next vij
				Next vii
				
				For vii = 1 To piAnzM
					' An entry that is no longer attached sets error 8075. With piWas = 1 the
					' routine stops at once and leaves counts and arrays uncompacted; otherwise
					' the entry is only dropped by the compaction below.
					If vbIdxM(vii) = False Then
						'Pfosten nicht mehr im Objekt
						piFehler = 8075
						If piWas = 1 Then
							GoTo Ende
						End If
					End If
				Next vii
			Else
				piAnzM = viM
				ReDim piMullion(piAnzM)
				ReDim vbIdxM(piAnzM)
				For vii = 1 To piAnzM
					piMullion(vii) = viIdFP(vii)
					vbIdxM(vii) = True
				Next vii
			End If
		End If
		
		' Fields follow the same pattern, but a matched entry also has its side value refreshed
		' from the collected data; a missing field gives 8076.
		If piAnzF > 0 Then
			If piField(1) > 0 Then
				ReDim vbIdxF(piAnzF)
				For vii = 1 To piAnzF
					For vij = 1 To viF
						If piField(vii) = viIdLF(vij) Then
							piFieldS(vii) = viAnlFs(vij)
							vbIdxF(vii) = True
							Exit For
						End If
					Next vij
				Next vii
				
				For vii = 1 To piAnzF
					If vbIdxF(vii) = False Then
						'Feld nicht mehr im Objekt
						piFehler = 8076
						If piWas = 1 Then
							GoTo Ende
						End If
					End If
				Next vii
			Else
				piAnzF = viF
				ReDim piField(piAnzF)
				ReDim piFieldS(piAnzF)
				ReDim vbIdxF(piAnzF)
				For vii = 1 To piAnzF
					piField(vii) = viIdLF(vii)
					piFieldS(vii) = viAnlFs(vii)
					vbIdxF(vii) = True
				Next vii
			End If
		End If
		
		' Sashes follow the same pattern, refreshing side values; a missing sash gives 8077.
		If piAnzS > 0 Then
			If piSash(1) > 0 Then
				ReDim vbIdxS(piAnzS)
				For vii = 1 To piAnzS
					For vij = 1 To viS
						If piSash(vii) = viIdFelS(vij) Then
							piSashS(vii) = viAnlFsS(vij)
							vbIdxS(vii) = True
							Exit For
						End If
					Next vij
				Next vii
				
				For vii = 1 To piAnzS
					If vbIdxS(vii) = False Then
						'Flügel nicht mehr im Objekt
						piFehler = 8077
						If piWas = 1 Then
							GoTo Ende
						End If
					End If
				Next vii
			Else 
				piAnzS = viS
				ReDim piSash(piAnzS)
				ReDim piSashS(piAnzS)
				ReDim vbIdxS(piAnzS)
				For vii = 1 To piAnzS
					piSash(vii) = viIdFelS(vii)
					piSashS(vii) = viAnlFsS(vii)
					vbIdxS(vii) = True
				Next vii
			End If
		End If
		
		' Sash openings that sit too close horizontally to a field opening are dropped. Centre X
		' values are taken only from entries that are still flagged, and piSash_Idx_EBreit maps
		' each sash centre back to its position in piSash.
		If piAnzS > 0 And piAnzF > 0 Then
			'Nur die Senkrechten Mittellinien prüfen
			Dim eAchsSash() As Single
			Dim piSash_Idx_EBreit() As Int16
			
			
			Dim eAchsFiled() As Single
			
			ReDim eAchsSash(1)
			ReDim piSash_Idx_EBreit(1)
			
			'Senkrechte Teileckfelder zusammenbauen
			For vii = 1 To piAnzS
				If vbIdxS(vii) Then
					'Mittlerer X Wert
					viAnzSn = viAnzSn + 1
					
					ReDim Preserve eAchsSash(viAnzSn)
					' The centre is the absolute value of the summed start and end X, halved; for
					' example, ax 400 and ex 600 give 500. The side value serves as the index into
					' BS1felds.
					eAchsSash(viAnzSn) = Abs(BS1felds(piSashS(vii)).aussen.ax + BS1felds(piSashS(vii)).aussen.ex) / 2
					
					ReDim Preserve piSash_Idx_EBreit(viAnzSn)
					piSash_Idx_EBreit(viAnzSn) = vii
				End If
			Next 
			
			ReDim eAchsFiled(1)
			
			'Senkrechte Bildfelder zusammenbauen
			For vii = 1 To piAnzF
				If vbIdxF(vii) Then
					'Mittlerer X Wert
					viAnzSnF = viAnzSnF + 1
					
					ReDim Preserve eAchsFiled(viAnzSnF)
					eAchsFiled(viAnzSnF) = Abs(BS1bldfelds(piFieldS(vii)).tEinlg.ax + BS1bldfelds(piFieldS(vii)).tEinlg.ex) / 2
				End If
			Next 
			
			For vij = 1 To viAnzSn
				For vii = 1 To viAnzSnF
					' Example: a sash centre of 500, a field centre of 520 and an opening width of
					' 50 give 20 < 50, so the sash is unflagged with error 8078. When piWas is not
					' 1, the inner loop ends after the first hit and the next sash is tested.
					If Abs(eAchsSash(vij) - eAchsFiled(vii)) < SSvent(piPtrVent).eBreite Then
						vbIdxS(piSash_Idx_EBreit(vij)) = False
						piFehler = 8078
						If piWas = 1 Then
							GoTo Ende
						Else 
							Exit For
						End If
					End If
				Next 
			Next 
		End If
		
		' Compaction moves the flagged entries forward in order and cuts the count to their
		' number; slots past the new count keep their old values. For example, flags T,F,T over
		' ids 7,8,9 leave 7,9 with a count of 2.
		vij = 0
		For vii = 1 To piAnzM
			If vbIdxM(vii) Then
				vij = vij + 1
				piMullion(vij) = piMullion(vii)
			End If
		Next 
		piAnzM = vij
		
		vij = 0
		For vii = 1 To piAnzF
			If vbIdxF(vii) Then
				vij = vij + 1
				piField(vij) = piField(vii)
				piFieldS(vij) = piFieldS(vii)
			End If
		Next 
		piAnzF = vij
		
		vij = 0
		For vii = 1 To piAnzS
			If vbIdxS(vii) Then
				vij = vij + 1
				piSash(vij) = piSash(vii)
				piSashS(vij) = piSashS(vii)
			End If
		Next 
		piAnzS = vij
		
Ende: 
		csFehlerzeile = viFehlerzeile
	End Sub
	
	'% Vent_Info_Aufnehmen: Es werden alle IDX-Nummer, FeldNummer und Seitennummer aufgenommen.
	Public Sub Vent_Info_Aufnehmen(ByRef piIdx As Int16, _
								   ByRef piAnzM As Int16, ByRef piMullion() As Int16, _
								   ByRef piAnzF As Int16, ByRef piField() As Int16, ByRef piFieldS() As Int16, _
								   ByRef piAnzS As Int16, ByRef piSash() As Int16, ByRef piSashS() As Int16)
		
		Dim viFehlerzeile As Integer = csFehlerzeile
		csFehlerzeile = 6093062
		
		' The range of piIdx carries its kind: values above 3000, 2000 and 1000 select different
		' source arrays with the offset removed, while the collectors receive the full encoded
		' value. Nothing is collected unless the source entry passes its test, which is either bit
		' 64 of the kz character code or typ plus kurs being found inside the list text by InStr.
		If piIdx > 3000 Then
			' Nachlaufstrang
			If (erfz25.Asc_C(BSpfaustlg(piIdx - 3000).kz) And 64) = 64 Then
				Call Vent_Info_AufnehmenM(piIdx, piAnzM, piMullion)
				Call Vent_Info_AufnehmenF(piIdx, piAnzF, piField, piFieldS)
				Call Vent_Info_AufnehmenS(piIdx, piAnzS, piSash, piSashS)
			End If
		ElseIf piIdx > 2000 Then 
			' Beschlagsystemstrang
			If InStr("l2,l3,l4", BSblaustlg(piIdx - 2000).typ & BSblaustlg(piIdx - 2000).kurs) > 0 Then
				Call Vent_Info_AufnehmenM(piIdx, piAnzM, piMullion)
				Call Vent_Info_AufnehmenF(piIdx, piAnzF, piField, piFieldS)
				Call Vent_Info_AufnehmenS(piIdx, piAnzS, piSash, piSashS)
			End If
		ElseIf piIdx > 1000 Then 
			' Einlagen-Strang
			If (erfz25.Asc_C(BS1prs(piIdx - 1000).kz) And 64) = 64 Then
				Call Vent_Info_AufnehmenM(piIdx, piAnzM, piMullion)
				Call Vent_Info_AufnehmenF(piIdx, piAnzF, piField, piFieldS)
				Call Vent_Info_AufnehmenS(piIdx, piAnzS, piSash, piSashS)
			End If
		ElseIf InStr("l2,l3,l4", BS1bld(piIdx).typ & BS1bld(piIdx).kurs) > 0 Then 
			Call Vent_Info_AufnehmenM(piIdx, piAnzM, piMullion)
			Call Vent_Info_AufnehmenF(piIdx, piAnzF, piField, piFieldS)
			Call Vent_Info_AufnehmenS(piIdx, piAnzS, piSash, piSashS)
		End If
		
		csFehlerzeile = viFehlerzeile
	End Sub
	
	'% aufnehmen der Anlage für den Mullion.
	Public Sub Vent_Info_AufnehmenM(ByRef piIdx As Int16, ByRef piAnz As Int16, ByRef piMullion() As Int16)
		
		Dim viFehlerzeile As Integer = csFehlerzeile
		csFehlerzeile = 6093064
		
		Dim viAnlBldfeld As Int16
		
		' Scans every BSanlPfosten entry up to the count held in BSstpz(1) and appends each iIdFP
		' whose iIdx equals the full encoded piIdx. The array grows by one per hit, and piAnz
		' continues from its incoming value.
		For viAnlBldfeld = 1 To BSstpz(1).iAnlPfosten
			If BSanlPfosten(viAnlBldfeld).iIdx = piIdx Then
				piAnz = piAnz + 1
				ReDim Preserve piMullion(piAnz)
				piMullion(piAnz) = BSanlPfosten(viAnlBldfeld).iIdFP
			End If
		Next viAnlBldfeld
		
		csFehlerzeile = viFehlerzeile
	End Sub
	
	'% aufnehmen der Anlage für die Bildfelder.
	Public Sub Vent_Info_AufnehmenF(ByRef piIdx As Int16, ByRef piAnz As Int16, ByRef piField() As Int16, ByRef piFieldS() As Int16)
		
		Dim viFehlerzeile As Integer = csFehlerzeile
		csFehlerzeile = 6093066
		
		Dim viAnlBldfeld As Int16
		
		' Runs the same scan over BSanlBldfeld; the field number and side value are appended at
		' the same index so both arrays stay parallel.
		For viAnlBldfeld = 1 To BSstpz(1).iAnlBldFelder
			If BSanlBldfeld(viAnlBldfeld).iIdx = piIdx Then
				piAnz = piAnz + 1
				'Bildfeldnummer im gleichen Index, Seitenzahl
				ReDim Preserve piField(piAnz)
				piField(piAnz) = BSanlBldfeld(viAnlBldfeld).iIdFP
				ReDim Preserve piFieldS(piAnz)
				piFieldS(piAnz) = BSanlBldfeld(viAnlBldfeld).iIdSL
			End If
		Next viAnlBldfeld
		
		csFehlerzeile = viFehlerzeile
	End Sub
	
	'% aufnehmen der Anlage für die Flügel.
	Public Sub Vent_Info_AufnehmenS(ByRef piIdx As Int16, ByRef piAnz As Int16, ByRef piSash() As Int16, ByRef piSashS() As Int16)
		
		Dim viFehlerzeile As Integer = csFehlerzeile
		csFehlerzeile = 6093068
		
		Dim viAnlFsz As Int16
		Dim viIdx As Int16
		
		' Each index entry gives a count, iAnzFeld, and a start, iPtrDaten, into its data array.
		' Entries iPtrDaten through iPtrDaten + iAnzFeld - 1 are appended in order, with number
		' and side kept in parallel.
		If piIdx > 3000 Then
			viIdx = piIdx - 3000
			'Die ParentIndexe für die Nachlaufstränge sind
			'auf den geraden Arrayplätzen.
			For viAnlFsz = 1 To BSanlfIdxPf(((viIdx - 1) * 2) + 2).iAnzFeld
				piAnz = piAnz + 1
				ReDim Preserve piSash(piAnz)
				piSash(piAnz) = BSAnlfPf(BSanlfIdxPf(((viIdx - 1) * 2) + 2).iPtrDaten + viAnlFsz - 1).iFeldNr
				ReDim Preserve piSashS(piAnz)
				piSashS(piAnz) = BSAnlfPf(BSanlfIdxPf(((viIdx - 1) * 2) + 2).iPtrDaten + viAnlFsz - 1).iFeldSeite
			Next viAnlFsz
		ElseIf piIdx > 2000 Then 
			viIdx = piIdx - 2000
			' This range reads its index table directly at viIdx, with no doubling.
			For viAnlFsz = 1 To BSanlfIdxBld(viIdx).iAnzFeld
				piAnz = piAnz + 1
				ReDim Preserve piSash(piAnz)
				piSash(piAnz) = BSanlfBld(BSanlfIdxBld(viIdx).iPtrDaten + viAnlFsz - 1).iFeldNr
				ReDim Preserve piSashS(piAnz)
				piSashS(piAnz) = BSanlfBld(BSanlfIdxBld(viIdx).iPtrDaten + viAnlFsz - 1).iFeldSeite
			Next viAnlFsz
		ElseIf piIdx > 1000 Then 
			viIdx = piIdx - 1000
			' Uses the same doubled slot as the first branch, but on the BS1 tables.
			For viAnlFsz = 1 To BS1AnlfIdxPf(((viIdx - 1) * 2) + 2).iAnzFeld
				piAnz = piAnz + 1
				ReDim Preserve piSash(piAnz)
				piSash(piAnz) = BS1AnlfPf(BS1AnlfIdxPf(((viIdx - 1) * 2) + 2).iPtrDaten + viAnlFsz - 1).iFeldNr
				ReDim Preserve piSashS(piAnz)
				piSashS(piAnz) = BS1AnlfPf(BS1AnlfIdxPf(((viIdx - 1) * 2) + 2).iPtrDaten + viAnlFsz - 1).iFeldSeite
			Next viAnlFsz
		Else 
			' At 1000 and below, the undecoded piIdx indexes BS1AnlfIdxBld directly.
			For viAnlFsz = 1 To BS1AnlfIdxBld(piIdx).iAnzFeld
				piAnz = piAnz + 1
				ReDim Preserve piSash(piAnz)
				piSash(piAnz) = BS1AnlfBld(BS1AnlfIdxBld(piIdx).iPtrDaten + viAnlFsz - 1).iFeldNr
				ReDim Preserve piSashS(piAnz)
				piSashS(piAnz) = BS1AnlfBld(BS1AnlfIdxBld(piIdx).iPtrDaten + viAnlFsz - 1).iFeldSeite
			Next viAnlFsz
		End If
		
		csFehlerzeile = viFehlerzeile
	End Sub
	
	'% Berechnung der Ventilationsöffnung. Dient zur Berechnung
	'% des ersten Aufrufes und Berechnung wo der Pfosten sich befindet.
	Public Sub Vent_Berechnung(ByRef piWas As Int16, ByRef piIdx As Int16, ByRef piPtrVent As Int16, _
							   ByRef piAnzM As Int16, ByRef piMullion() As Int16, ByRef piAnzF As Int16, ByRef piField() As Int16, ByRef piFieldS() As Int16, _
							   ByRef piAnzS As Int16, ByRef piSash() As Int16, ByRef piSashS() As Int16)
		
		Dim viFehlerzeile As Integer = csFehlerzeile
		csFehlerzeile = 6093070
		
		Dim viM As Int16
		Dim viF As Int16
		Dim viS As Int16
		
		Dim pfX As Single
		Dim pfY As Single
		Dim pfSteigung As Single
		
		Dim pfDistanz As Single
		
		Dim psKurs As String = ""
		
		Dim vtKoord As New echtkoord
		Dim vtVentKoord As New echtkoord
		
		' piWas picks the source line vtKoord and its direction psKurs, and here piIdx indexes the
		' source array directly. For 6, 7 or any other value, vtKoord stays a new echtkoord and
		' psKurs stays empty.
		Select Case piWas
			'Also welches Element wurde angewählt.
			Case 4
				vtKoord = BS1bld(piIdx).innen.Clone()
				psKurs = BS1bld(piIdx).kurs
			Case 5
				vtKoord = BSblaustlg(piIdx).innen.Clone()
				psKurs = BSblaustlg(piIdx).kurs
			Case 8
				psKurs = Richtung(BS1prs(piIdx).koord.ax, BS1prs(piIdx).koord.ay, BS1prs(piIdx).koord.ex, BS1prs(piIdx).koord.ey)
				' For profiles, the line is shifted parallel to the stored axis: by the full width
				' if kz bit 8 is set, else by nothing if bit 16 is set, else by half the width.
				' Bit 8 wins when both bits are set.
				If (erfz25.Asc_C(BS1prs(piIdx).kz) And 8) = 8 Then
					pfDistanz = BS1prs(piIdx).breite
				ElseIf (erfz25.Asc_C(BS1prs(piIdx).kz) And 16) = 16 Then 
					pfDistanz = 0
				Else 
					pfDistanz = BS1prs(piIdx).breite / 2
				End If
				Call ParallelPunkt(psKurs, BS1prs(piIdx).koord, pfDistanz, pfX, pfY)
				
				vtKoord.ax = BS1prs(piIdx).koord.ax + pfX
				vtKoord.ex = BS1prs(piIdx).koord.ex + pfX
				vtKoord.ay = BS1prs(piIdx).koord.ay + pfY
				vtKoord.ey = BS1prs(piIdx).koord.ey + pfY
			Case 9
				psKurs = Richtung(BSpfaustlg(piIdx).koord.ax, BSpfaustlg(piIdx).koord.ay, BSpfaustlg(piIdx).koord.ex, BSpfaustlg(piIdx).koord.ey)
				If (erfz25.Asc_C(BSpfaustlg(piIdx).kz) And 8) = 8 Then
					pfDistanz = BSpfaustlg(piIdx).breite
				ElseIf (erfz25.Asc_C(BSpfaustlg(piIdx).kz) And 16) = 16 Then 
					pfDistanz = 0
				Else 
					pfDistanz = BSpfaustlg(piIdx).breite / 2
				End If
				Call ParallelPunkt(psKurs, BSpfaustlg(piIdx).koord, pfDistanz, pfX, pfY)
				
				vtKoord.ax = BSpfaustlg(piIdx).koord.ax + pfX
				vtKoord.ex = BSpfaustlg(piIdx).koord.ex + pfX
				vtKoord.ay = BSpfaustlg(piIdx).koord.ay + pfY
				vtKoord.ey = BSpfaustlg(piIdx).koord.ey + pfY
			Case 15
				vtKoord = BS1felds(piIdx).einlg.Clone()
				psKurs = BS1felds(piIdx).kurs
			Case 6 'Glasleisten und Doppelte Bildfelder
			Case 7 'Glasleisten und Doppelte Bildfelder
		End Select
		
		' With no attached parts, a single opening goes on the element, with its axis through the
		' midpoint of vtKoord.
		If piAnzM = 0 And piAnzF = 0 And piAnzS = 0 Then
			'Von der Mitte des Elementes aus nach Aussen den Normalvektor
			vtVentKoord.ax = (vtKoord.ex + vtKoord.ax) / 2
			vtVentKoord.ay = (vtKoord.ey + vtKoord.ay) / 2
			
			'Erzeugen einer Menülinienorientierung, welche sich im Ursprung schneidet
			'für die Vent_Berechnung_Einzel Routine
			If Abs(vtKoord.ay - vtKoord.ey) < 0.1 Then
				vtVentKoord.ex = vtVentKoord.ax
				vtVentKoord.ey = vtVentKoord.ay + 100
			Else 
				pfSteigung = -(vtKoord.ax - vtKoord.ex) / (vtKoord.ay - vtKoord.ey)
				vtVentKoord.ex = vtVentKoord.ax + 100
				vtVentKoord.ey = pfSteigung * 100 + vtVentKoord.ay
			End If
			
			Call Vent_Berechnung_Einzel(piWas, piIdx, piPtrVent, psKurs, vtKoord, vtVentKoord, True)
			'D.h. da einlagenrahmen, ganzes Element
		Else 
			' Each mullion line is passed unchanged with False, so Vent_Berechnung_Einzel places
			' the axis where the mullion crosses the element line.
			For viM = 1 To piAnzM
				vtVentKoord = BS1prs(piMullion(viM)).koord.Clone()
				Call Vent_Berechnung_Einzel(piWas, piIdx, piPtrVent, psKurs, vtKoord, vtVentKoord, False)
			Next 
			
			' Each field and each sash gets its own opening, with the axis perpendicular at the
			' midpoint of the field's tEinlg line or the sash's aussen line, selected through the
			' side value.
			For viF = 1 To piAnzF
				'Von der Mitte des Bildfeldes aus, die Normale aufs Einlage nach Aussen. Aber nur wenn Feldeinlagenrahmen ausgeschaltet ist.
				vtVentKoord.ax = (BS1bldfelds(piFieldS(viF)).tEinlg.ex + BS1bldfelds(piFieldS(viF)).tEinlg.ax) / 2
				vtVentKoord.ay = (BS1bldfelds(piFieldS(viF)).tEinlg.ey + BS1bldfelds(piFieldS(viF)).tEinlg.ay) / 2
				
				'Erzeugen einer Menülinienorientierung, welche sich im Ursprung schneidet
				'für die Vent_Berechnung_Einzel Routine
				If Abs(BS1bldfelds(piFieldS(viF)).tEinlg.ay - BS1bldfelds(piFieldS(viF)).tEinlg.ey) < 0.1 Then
					vtVentKoord.ex = vtVentKoord.ax
					vtVentKoord.ey = vtVentKoord.ay + 100
				Else 
					pfSteigung = -(BS1bldfelds(piFieldS(viF)).tEinlg.ax - BS1bldfelds(piFieldS(viF)).tEinlg.ex) / (BS1bldfelds(piFieldS(viF)).tEinlg.ay - BS1bldfelds(piFieldS(viF)).tEinlg.ey)
					vtVentKoord.ex = vtVentKoord.ax + 100
					vtVentKoord.ey = pfSteigung * 100 + vtVentKoord.ay
				End If
				
				Call Vent_Berechnung_Einzel(piWas, piIdx, piPtrVent, psKurs, vtKoord, vtVentKoord, True)
			Next 
			
			For viS = 1 To piAnzS
				'Von der Mitte des Flügels aus, die Normale aufs Aussenkoord nach innen. Aber nur wenn Feldeinlagenrahmen ausgeschaltet ist.
				'von Aussen nach Innen bis zur Mittellinie.
				vtVentKoord.ax = (BS1felds(piSashS(viS)).aussen.ex + BS1felds(piSashS(viS)).aussen.ax) / 2
				vtVentKoord.ay = (BS1felds(piSashS(viS)).aussen.ey + BS1felds(piSashS(viS)).aussen.ay) / 2
				
				'Erzeugen einer Menülinienorientierung, welche sich im Ursprung schneidet
				'für die Vent_Berechnung_Einzel Routine
				If Abs(BS1felds(piSashS(viS)).aussen.ay - BS1felds(piSashS(viS)).aussen.ey) < 0.1 Then
					'Senkrechte Linie, weil Steigung in y-Richtung unendlich
					vtVentKoord.ex = vtVentKoord.ax
					vtVentKoord.ey = vtVentKoord.ay + 100
				Else 
					'Geneigte Linie, dann die Steigung der Normalen berechnen
					pfSteigung = -(BS1felds(piSashS(viS)).aussen.ax - BS1felds(piSashS(viS)).aussen.ex) / (BS1felds(piSashS(viS)).aussen.ay - BS1felds(piSashS(viS)).aussen.ey)
					vtVentKoord.ex = vtVentKoord.ax + 100
					vtVentKoord.ey = pfSteigung * 100 + vtVentKoord.ay
				End If
				
				'Senkrechte Mitte vom Flügel von Aussen nach Innen auf Norm
				Call Vent_Berechnung_Einzel(piWas, piIdx, piPtrVent, psKurs, vtKoord, vtVentKoord, True)
			Next 
		End If
		
		csFehlerzeile = viFehlerzeile
	End Sub
	
	'% Berechnung der Ventilationsöffnung. Dient zur Berechnung
	'% des ersten Aufrufes und Berechnung wo der Pfosten sich befindet.
	Public Sub Vent_Berechnung_Einzel(ByRef piWas As Int16, ByRef piIdx As Int16, ByRef piPtrVent As Int16, ByRef psKurs As String, ByRef ptKoord As echtkoord, ByRef ptNormale As echtkoord, ByRef pbEchteNormale As Boolean)
		
		Dim viFehlerzeile As Integer = csFehlerzeile
		csFehlerzeile = 6093072
		
		Dim psLage As String = ""
		
		Dim pfSX As Single
		Dim pfSY As Single
		Dim pfX As Single
		Dim pfY As Single
		
		Dim pfDistanz As Single
		Dim pfSteigung As Single
		
		Dim vtKoord As New echtkoord
		Dim vtVentKoord As New echtkoord
		Dim vtVentTmpKoord As New echtkoord
		
		' A width or height of zero or less records nothing, so no BSvent entry is added.
		If SSvent(piPtrVent).eBreite > 0 And SSvent(piPtrVent).eHoehe > 0 Then
			
			If pbEchteNormale Then
				'Wenn Normale schon richtig und echt ist. Nicht löschen
				vtVentKoord = ptNormale.Clone()
			Else 
				' For a mullion, the axis starts where both lines cross and runs perpendicular to
				' the element line, using the same slope rule as Vent_Berechnung. If no crossing
				' is reported (a result other than 1), the axis keeps the values of the new
				' echtkoord.
				If Schnittlinielinie(ptKoord.ax, ptKoord.ay, ptKoord.ex, ptKoord.ey, ptNormale.ax, ptNormale.ay, ptNormale.ex, ptNormale.ey, pfSX, pfSY) = 1 Then
					vtVentKoord.ax = pfSX
					vtVentKoord.ay = pfSY
					
					'Erzeugen einer Menülinienorientierung, welche sich im Ursprung schneidet
					'für die Vent_Berechnung_Einzel Routine
					If Abs(ptKoord.ay - ptKoord.ey) < 0.1 Then
						vtVentKoord.ex = vtVentKoord.ax
						vtVentKoord.ey = vtVentKoord.ay + 100
					Else 
						pfSteigung = -(ptKoord.ax - ptKoord.ex) / (ptKoord.ay - ptKoord.ey)
						vtVentKoord.ex = vtVentKoord.ax + 100
						vtVentKoord.ey = pfSteigung * 100 + vtVentKoord.ay
					End If
				End If
			End If
			
			' A new entry is appended whenever both sizes are positive, even if some of the corner
			' crossings below fail. It records the source kind and index, which Vent_Vorhanden
			' matches on, plus the SSvent pointer.
			BSz.iVent = BSz.iVent + 1
			ReDim Preserve BSvent(BSz.iVent)
			Call Utility.Initialize(BSvent)
			BSvent(BSz.iVent).iPtrVent = piPtrVent
			BSvent(BSz.iVent).iWas = piWas
			BSvent(BSz.iVent).iIdx = piIdx
			
			'Um die Abstand vom Licht verschieben.
			pfDistanz = -SSvent(piPtrVent).eAbstLicht
			' Moving the element line by -eAbstLicht along psKurs gives the near edge of the
			' opening.
			Call ParallelPunkt(psKurs, ptKoord, pfDistanz, pfX, pfY)
			
			vtKoord.ax = ptKoord.ax + pfX
			vtKoord.ex = ptKoord.ex + pfX
			vtKoord.ay = ptKoord.ay + pfY
			vtKoord.ey = ptKoord.ey + pfY
			
			'von der Mitte des Punktes plus Bruch von Breite nach oben
			psLage = Richtung(vtVentKoord.ax, vtVentKoord.ay, vtVentKoord.ex, vtVentKoord.ey)
			
			'Erste Punkt erzeugen
			pfDistanz = -SSvent(piPtrVent).eBreite / 2
			Call ParallelPunkt(psLage, vtVentKoord, pfDistanz, pfX, pfY)
			vtVentTmpKoord.ax = vtVentKoord.ax + pfX
			vtVentTmpKoord.ex = vtVentKoord.ex + pfX
			vtVentTmpKoord.ay = vtVentKoord.ay + pfY
			vtVentTmpKoord.ey = vtVentKoord.ey + pfY
			'Erster oberer Punkt
			If Schnittlinielinie(vtKoord.ax, vtKoord.ay, vtKoord.ex, vtKoord.ey, vtVentTmpKoord.ax, vtVentTmpKoord.ay, vtVentTmpKoord.ex, vtVentTmpKoord.ey, pfSX, pfSY) = 1 Then
				BSvent(BSz.iVent).tPunkt(3).ePx = pfSX
				BSvent(BSz.iVent).tPunkt(3).ePy = pfSY
			End If
			
			pfDistanz = SSvent(piPtrVent).eBreite / 2
			Call ParallelPunkt(psLage, vtVentKoord, pfDistanz, pfX, pfY)
			vtVentTmpKoord.ax = vtVentKoord.ax + pfX
			vtVentTmpKoord.ex = vtVentKoord.ex + pfX
			vtVentTmpKoord.ay = vtVentKoord.ay + pfY
			vtVentTmpKoord.ey = vtVentKoord.ey + pfY
			'Zweiter oberer Punkt
			If Schnittlinielinie(vtKoord.ax, vtKoord.ay, vtKoord.ex, vtKoord.ey, vtVentTmpKoord.ax, vtVentTmpKoord.ay, vtVentTmpKoord.ex, vtVentTmpKoord.ey, pfSX, pfSY) = 1 Then
				BSvent(BSz.iVent).tPunkt(2).ePx = pfSX
				BSvent(BSz.iVent).tPunkt(2).ePy = pfSY
			End If
			
			'Die anderen Punkte, welche die Breite plus Bruch von Breite nach oben liegen
			'von der Mitte des Punktes nach oben
			pfDistanz = -SSvent(piPtrVent).eAbstLicht - SSvent(piPtrVent).eHoehe
			' The far edge lies eHoehe beyond the near one. Example: eAbstLicht 20, eHoehe 100 and
			' eBreite 50 give edges at -20 and -120 from the element line and sides 25 each way of
			' the axis. Corners 3 and 2 lie on the near edge and 0 and 1 on the far edge, so
			' 0-1-2-3 runs around the rectangle.
			Call ParallelPunkt(psKurs, ptKoord, pfDistanz, pfX, pfY)
			vtKoord.ax = ptKoord.ax + pfX
			vtKoord.ex = ptKoord.ex + pfX
			vtKoord.ay = ptKoord.ay + pfY
			vtKoord.ey = ptKoord.ey + pfY
			
			'Erster unterer Punkt
			pfDistanz = -SSvent(piPtrVent).eBreite / 2
			Call ParallelPunkt(psLage, vtVentKoord, pfDistanz, pfX, pfY)
			vtVentTmpKoord.ax = vtVentKoord.ax + pfX
			vtVentTmpKoord.ex = vtVentKoord.ex + pfX
			vtVentTmpKoord.ay = vtVentKoord.ay + pfY
			vtVentTmpKoord.ey = vtVentKoord.ey + pfY
			
			If Schnittlinielinie(vtKoord.ax, vtKoord.ay, vtKoord.ex, vtKoord.ey, vtVentTmpKoord.ax, vtVentTmpKoord.ay, vtVentTmpKoord.ex, vtVentTmpKoord.ey, pfSX, pfSY) = 1 Then
				BSvent(BSz.iVent).tPunkt(0).ePx = pfSX
				BSvent(BSz.iVent).tPunkt(0).ePy = pfSY
			End If
			
			
			'Zweiter unterer Punkt
			pfDistanz = SSvent(piPtrVent).eBreite / 2
			Call ParallelPunkt(psLage, vtVentKoord, pfDistanz, pfX, pfY)
			vtVentTmpKoord.ax = vtVentKoord.ax + pfX
			vtVentTmpKoord.ex = vtVentKoord.ex + pfX
			vtVentTmpKoord.ay = vtVentKoord.ay + pfY
			vtVentTmpKoord.ey = vtVentKoord.ey + pfY
			
			If Schnittlinielinie(vtKoord.ax, vtKoord.ay, vtKoord.ex, vtKoord.ey, vtVentTmpKoord.ax, vtVentTmpKoord.ay, vtVentTmpKoord.ex, vtVentTmpKoord.ey, pfSX, pfSY) = 1 Then
				BSvent(BSz.iVent).tPunkt(1).ePx = pfSX
				BSvent(BSz.iVent).tPunkt(1).ePy = pfSY
			End If
		End If
		
		csFehlerzeile = viFehlerzeile
	End Sub
	
	'% ermitteln ob die Ventilationsöffnung vorhanden ist oder nicht.
	Public Function Vent_Vorhanden(ByVal piWas As Int16, ByVal piIdx As Int16) As Boolean
		
		Dim viVent As Int16
		
		Dim viFehlerzeile As Integer = csFehlerzeile
		csFehlerzeile = 6093074
		
		' Linear search over all recorded openings; it returns True on the first entry whose iWas
		' and iIdx both match, regardless of iPtrVent.
		Vent_Vorhanden = False
		For viVent = 1 To BSz.iVent
			If BSvent(viVent).iWas = piWas And BSvent(viVent).iIdx = piIdx Then
				Vent_Vorhanden = True
				Exit For
			End If
		Next 
		
		csFehlerzeile = viFehlerzeile
	End Function
End Module
