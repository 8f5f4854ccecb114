Imports Telbetra.Construction.Types

Partial Public Module erf290



	'**** lokale Konstanten ****
	Private Const klModul As Short = 6037			'Modulnummer für Fehlermeldungen
	Private Const klModulID As Integer = 6037000
	Private Const kiVerstaerkenDurchPf As Short = 1
	Private Const kiVerstaerkenDurchSpr As Short = 2
	Private Const kiVerstaerkenDurchKopplung As Short = 4
	Private Const kiVerstaerkenDurchRolladen As Short = 8
	Private Const kiVerstaerkenIx As Short = 1
	Private Const kiVerstaerkenIy As Short = 2
	Private Const kiFlgGrDiaUnten As Short = 1
	Private Const kiFlgGrDiaHorizontal As Short = 1
	Private Const kiFlgGrDiaVertikal As Short = 2
	Private Const kiLageLinks As Short = 0
	Private Const kiLageRechts As Short = 1

	'ende lokale Deklarationen

	Private mtZugabeLg() As Types.VstBerechnungLgZugabe

#Region "VSTI"

	Public Sub VSTI_Gesamt(Optional ByVal pbFehlerAusgeben As Boolean = True)
		Dim ialterFz As Integer

		' Without profiles nothing is done. This exit comes before csFehlerzeile is changed, so
		' nothing needs restoring.
		If Publicg.VSTz.iProfile = 0 Then
			Exit Sub
		End If

		' Each routine here saves csFehlerzeile, sets its own number and restores the old one on
		' every exit, including early Exit Sub paths.
		ialterFz = csFehlerzeile									'vorhergehende Fehlerzeile retten
		csFehlerzeile = 6037002

		'DestroyBS - nur das Notwendigste nachbilden
		Initialize(Of Types.VstAnliegendeFelder)(New Types.VstAnliegendeFelder(0) {})
		Initialize(Of Types.VstAnliegendeScheiben)(New Types.VstAnliegendeScheiben(0) {})
		Initialize(Of Types.VstListe)(New Types.VstListe(0) {})
		Initialize(Of Types.VstProfilZuordnung)(New Types.VstProfilZuordnung(0) {})
		Initialize(Of Types.VstListe)(New Types.VstListe(0) {})
		Initialize(Of Types.VstProfilZuordnung)(New Types.VstProfilZuordnung(0) {})
		Initialize(Of Types.VstListe)(New Types.VstListe(0) {})

		' VSTz is replaced by a fresh counter set, so the Aufnehmen routines below start their
		' lists again from index 1. iProfile is carried over because it is the entry condition
		' checked above.
		Dim saVfTeil As Short = Publicg.VSTz.iProfile
		Publicg.VSTz = New Telbetra.Construction.Types.VstZaehler()
		Publicg.VSTz.iProfile = saVfTeil

		'Glasdicke ohne Füllung, Luft => in BSglas
		VSTI_GlasdickeOhneLuft()

		'aus Modul erf253
		Dim bmerkLg As Boolean					'wichtig für Dialog: Alle Längenangaben sind bekannt
		' Lengths are computed with allowances switched on for the steps up to
		' VSTI_DatenErmittlung. bmerkLg keeps the previous state.
		bmerkLg = Publicg.gtSchalter.bLgAufdEvMitZugabe
		If Not (Publicg.gtSchalter.bLgAufdEvMitZugabe) Then
			Publicg.gtSchalter.bLgAufdEvMitZugabe = True
			MBEV_Laenge(1, BS1kz, BS1koppueb, BS1koppteil, BS1koppkoord, BS1z, BS1zwbld, BS1bldueb, BS1bld, BS1prs, BS1aufdf, BS1aufd, BS1zusaufd, BS1kpmaufd, BS1iverb, BS1zkverb, BS1bldupd)
		End If

		' The field and glass lists are filled along each profile before VSTI_DatenErmittlung runs
		' the per-side checks.
		VSTI_ProfilDaten()						'Verstärkungsdaten für Profile

		VSTI_FelderEntlangProfil()
		VSTI_GlasEntlangProfil()

		VSTI_DatenErmittlung()					'notwendige Daten aus dem Bestand ermitteln

		'beim Löschen aller Längenangaben auch die Längeninfo löschen (wie vorher)
		If Not (bmerkLg) Then
			Publicg.gtSchalter.bLgAufdEvMitZugabe = False
			MBEV_Laenge(1, BS1kz, BS1koppueb, BS1koppteil, BS1koppkoord, BS1z, BS1zwbld, BS1bldueb, BS1bld, BS1prs, BS1aufdf, BS1aufd, BS1zusaufd, BS1kpmaufd, BS1iverb, BS1zkverb, BS1bldupd)
		End If

		' AluPlus material skips reading the sash reinforcement type and building the
		' reinforcement setup.
		If Not (CSaftmerk.material.IsAluPlus) Then
			VSTI_LeseVerstaerkungsArtFluegel()
			VSTI_VerstaerkungsAufbau(pbFehlerAusgeben)
		End If

		If BSz.iVstProf > 0 Then
			VSTI_UpdateVstAufbauNr()
		End If

		' Ix and Iy are calculated only when wind load is active. Sash profiles are adapted only
		' for non-AluPlus material with yFlgVstAusw = No.
		If (SSKvorbeleg(1).bWindlastAktiv) Then
			VSTI_IxBerechnung()
			VSTI_IyBerechnung()

			If Not CSaftmerk.material.IsAluPlus Then
				If SSKvorbeleg(1).yFlgVstAusw = No0Ja1.No Then
					VSTI_FlgProfileAnpassen()
				End If
			End If
		End If

		csFehlerzeile = ialterFz									'vorhergehende Fehlerzeile wieder herstellen

	End Sub

	''' <summary>
	''' Walks every field, pane and glass side of type l and runs the reinforcement checks on each.
	''' </summary>
	Public Sub VSTI_DatenErmittlung()
		Dim richtung, idx, fg As Short
		Dim mbFibFeld As Boolean
		Dim saptr, gptr, aptr, gsptr As Short
		Dim saInfoAusGlasseite As Types.VstInfoAusGlasseite
		Dim ialterFz As Integer

		ialterFz = csFehlerzeile									'vorhergehende Fehlerzeile retten
		csFehlerzeile = 6037004


		'alle für Verstärkungsberechnung notwendigen Informationen eintragen
		'- an jedem anliegendem Feld alles wo und was der Einflüsse aufnehmen
		'- Information zu jedem was (einige auch Wo)
		'-- für Views
		'--- 1. wo und was, ...: Seite - Element
		'--- 2. was, ...: Element
		'-- auch für die Anlage einer Verstärkung

		For a_ As Short = 1 To BSz.feldueb Step 1							'alle Felder/Flügel

			mbFibFeld = (Asc_C(BSfeldueb(a_).hz) And 64) = 64

			' A kz code above 90 marks a multi-part field with two glass chains, gptr(1) and
			' gptr(2). Otherwise only gptr(1) is read.
			If Asc_C(BSfeldueb(a_).kz) > 90 Then					'mehrteiliges Feld
				saptr = 2
			Else
				saptr = 1
			End If
			For richtung = 1 To saptr Step 1
				'anliegende Gläser, erf290
				gptr = BSfeldueb(a_).gptr(richtung)
				idx = gptr										'anliegende Scheibe
				If gptr > 0 Then									'es liegt min. ein Glas an
					' Panes form a ring through wptr. The loop ends only when the ring leads back
					' to gptr.
					Do
						If BSglasupd(idx).fuptr > 0 Then						'Scheibe vorhanden: Bestand abfragen
							fg = Asc_C(BSfuellDaten(BSglasupd(idx).fuptr).sFuellkz) And 15
						End If

						aptr = BSglas(idx).aptr

						If aptr > 0 Then
							gsptr = aptr
							' Glass sides form a second ring starting at aptr; only sides of type
							' l are evaluated.
							Do
								If BSglasseite(gsptr).typ = "l" Then			'nur Seite mit Lage
									'alle Einflüsse durchsuchen und prüfen ob es
									'gültiger Einfluss ist


									saInfoAusGlasseite = New Types.VstInfoAusGlasseite
									Call VSTI_InfoAusGlasseite(a_, mbFibFeld, gsptr, saInfoAusGlasseite)
									If (Not CSaftmerk.material.IsAluPlus) Then
										' The general reinforcement check is skipped for AluPlus
										' material, but the Ix and Iy checks always run.
										Call VSTI_PruefeGenerelleVerstaerkung(mbFibFeld, saInfoAusGlasseite)
									End If
									Call VSTI_PruefeIx(mbFibFeld, saInfoAusGlasseite)
									Call VSTI_PruefeIy(mbFibFeld, saInfoAusGlasseite)

								End If
								gsptr = BSglasseite(gsptr).wptr
							Loop Until gsptr = aptr
						End If
						idx = BSglas(idx).wptr
					Loop Until idx = gptr					'alle Scheiben oder bis zur ersten Scheibe am Flügel
				End If
			Next richtung
		Next a_													'alle Felder/Flügel

		csFehlerzeile = ialterFz									'vorhergehende Fehlerzeile wieder herstellen

	End Sub

	Public Function VSTI_Senkrecht(ByVal psKurs As String, ByRef ptKoord As echtkoord, ByRef piLageLO As Short) As Boolean
		Dim bSenkrecht As Boolean
		Dim iSave As Integer

		iSave = csFehlerzeile
		csFehlerzeile = 6037006


		' piLageLO is 1 when ALLG_LinksOben holds for the coordinates, otherwise 2. It is set
		' independently of the direction result.
		If ALLG_LinksOben(psKurs, ptKoord, 0, False) Then
			piLageLO = 1
		Else
			piLageLO = 2
		End If

		Select Case psKurs
			Case "1", "5"
				bSenkrecht = True
			Case "3", "7"
				bSenkrecht = False
			Case Else
				' Courses other than 1, 3, 5 and 7 are classed by slope. If abs(dy/dx), rounded to
				' three places, is below 1, the profile is horizontal, so 45 degrees counts as
				' vertical. Example: dy 100, dx 100 gives 1.0 (vertical); dy 99, dx 100 gives 0.99
				' (horizontal).
				If ALLG_Runden(Math.Abs((ptKoord.ey - ptKoord.ay) / (ptKoord.ex - ptKoord.ax)), 3) < 1.0! Then
					bSenkrecht = False
				Else
					bSenkrecht = True
				End If
		End Select


		VSTI_Senkrecht = bSenkrecht
		csFehlerzeile = iSave
	End Function

	''' <summary>
	''' i.A. ist es egal, ob Lage ein oder ausgehend defniet, es sollen nur keine doppelten einträge vorkommen
	''' </summary>
	Public Sub VSTI_GlasAufnehmen(ByVal piGlasNr As Short, ByVal piGlasArt As Short, ByVal piWas As Short, ByVal piIdx As Short, ByVal piLage As Short)
		Dim a_ As Short
		Dim ialterFz As Integer

		ialterFz = csFehlerzeile									'vorhergehende Fehlerzeile retten
		csFehlerzeile = 6037008

		' Duplicates are matched on iWas, iIdx and iGlasNr only. A later call with another glass
		' kind or Lage is dropped, and the first entry stays.
		For a_ = 1 To Publicg.VSTz.iGlas Step 1							'aufzunehmendes Feld schon in Liste?
			If Publicg.VSTanlglas(a_).iWas = piWas Then
				If Publicg.VSTanlglas(a_).iIdx = piIdx Then
					If Publicg.VSTanlglas(a_).iGlasNr = piGlasNr Then
						csFehlerzeile = ialterFz							'vorhergehende Fehlerzeile wieder herstellen
						Exit Sub
					End If
				End If
			End If
		Next a_


		Publicg.VSTz.iGlas = Publicg.VSTz.iGlas + 1						'noch nicht in Liste: jetzt aufnehmen
		ReDim Preserve Publicg.VSTanlglas(Publicg.VSTz.iGlas)
		Call Initialize(Of Types.VstAnliegendeScheiben)(Publicg.VSTanlglas)

		Publicg.VSTanlglas(Publicg.VSTz.iGlas).iGlasNr = piGlasNr
		Publicg.VSTanlglas(Publicg.VSTz.iGlas).iGlasArt = piGlasArt
		Publicg.VSTanlglas(Publicg.VSTz.iGlas).iWas = piWas
		Publicg.VSTanlglas(Publicg.VSTz.iGlas).iIdx = piIdx
		Publicg.VSTanlglas(Publicg.VSTz.iGlas).iLage = piLage

		csFehlerzeile = ialterFz									'vorhergehende Fehlerzeile wieder herstellen
	End Sub

	Public Sub VSTI_FeldAufnehmen(ByVal piFeldNr As Short, ByVal piFeldSeite As Short, ByVal piWas As Short, ByVal piIdx As Short, ByVal piLage As Short, ByVal piBldSeite As Short)
		Dim ialterFz As Integer

		ialterFz = csFehlerzeile									'vorhergehende Fehlerzeile retten
		csFehlerzeile = 6037010

		' Entries are appended without a duplicate check. The same field and side appear again if
		' recorded again.
		Publicg.VSTz.iFeld = Publicg.VSTz.iFeld + 1						'noch nicht in Liste: jetzt aufnehmen
		ReDim Preserve Publicg.VSTanlfeld(Publicg.VSTz.iFeld)
		Initialize(Of Types.VstAnliegendeFelder)(Publicg.VSTanlfeld)

		Publicg.VSTanlfeld(Publicg.VSTz.iFeld).iFeldNr = piFeldNr
		' Bit 64 of hz marks a Fib field. Bits 1 and 2 set the Stulp flag only when bit 64 is
		' clear, so a field never gets both flags here.
		If ((Asc_C(BSfeldueb(piFeldNr).hz) And 64) > 0) Then
			Publicg.VSTanlfeld(Publicg.VSTz.iFeld).bFibFeld = True
		ElseIf ((Asc_C(BSfeldueb(piFeldNr).hz) And 3) > 0) Then
			Publicg.VSTanlfeld(Publicg.VSTz.iFeld).bStulpfluegel = True
		End If
		Publicg.VSTanlfeld(Publicg.VSTz.iFeld).iFeldSeite = piFeldSeite

		Publicg.VSTanlfeld(Publicg.VSTz.iFeld).iWas = piWas
		Publicg.VSTanlfeld(Publicg.VSTz.iFeld).iIdx = piIdx
		Publicg.VSTanlfeld(Publicg.VSTz.iFeld).iLage = piLage
		Publicg.VSTanlfeld(Publicg.VSTz.iFeld).iBldSeite = piBldSeite

		csFehlerzeile = ialterFz									'vorhergehende Fehlerzeile wieder herstellen
	End Sub

	''' <summary>
	''' Records the fields lying along each frame profile, then along each mullion and transom for
	''' both directions.
	''' </summary>
	Public Sub VSTI_FelderEntlangProfil()
		Dim a_, b_ As Short

		Dim wo As Short
		Dim nextptr, vers As Short
		Dim wofuer As Short
		Dim richtung, lage, ueber As Short
		Dim ptKoord As Types.echtkoord
		Dim wostart As Short
		Dim losWoStart As Short
		Dim ialterFz As Integer

		ialterFz = csFehlerzeile								'vorhergehende Fehlerzeile retten
		csFehlerzeile = 6037012

		For richtung = 1 To BS1z.bldueb Step 1									'alle Blendrahmen
			'1. Prüfung: Koppelprofil?
			wo = BS1bldueb(richtung).ptr
			wostart = wo
			' For a coupling profile (bit 1 of kz), the walk starts at its successor. The loop
			' ends only when Nachfolgerbld leads back to wostart, so the chain must close.
			If (Asc_C(BS1bld(wo).kz) And 1) = 1 Then								'Koppelprofil
				wo = Nachfolgerbld(wo, 1, BS1bld)					'Nachfolger
				wostart = wo
			End If
			Do
				'vorhanden wenn kein Fremdprofil und Art = Laibung
				If (Asc_C(BS1bld(wo).kz) And 64) = 0 Then
					If (BS1bld(wo).typ = "l") Then
						ptKoord = BS1bld(wo).aussen
						If ALLG_LinksOben(BS1bld(wo).kurs, ptKoord, 0, False) Then
							lage = 1
						Else
							lage = 2
						End If
						' A snr above 1000 holds a frame number plus 1000, so snr 1003 looks for
						' pnr 3. The matching BS1koppueb index becomes the start, and ueber keeps
						' the profile itself.
						If BS1bld(wo).snr > 1000 Then					'Traverse-Profilnummer BlendrahmenNr
							wofuer = BS1bld(wo).snr - 1000
							vers = 1
							ueber = wo
							For a_ = 1 To BS1kz.kpu
								If BS1koppueb(a_).pnr = wofuer Then
									losWoStart = a_
									Exit For
								End If
							Next
						Else											'für das Profil ist kein Bild gezeichnet
							vers = 2
							losWoStart = wo
							ueber = 0
						End If
						For a_ = 1 To BS1AnlfIdxBld(wo).iAnzFeld Step 1
							' BS1AnlfIdxBld(wo) gives a start index and a count into BS1AnlfBld.
							' With iPtrDaten = 10 and iAnzFeld = 3, entries 10, 11 and 12 are
							' recorded under kind vers (1 or 2).
							Call VSTI_FeldAufnehmen(BS1AnlfBld(BS1AnlfIdxBld(wo).iPtrDaten + a_ - 1).iFeldNr, BS1AnlfBld(BS1AnlfIdxBld(wo).iPtrDaten + a_ - 1).iFeldSeite, vers, losWoStart, lage, ueber)
						Next
					End If
				End If
				nextptr = 1
				wo = Nachfolgerbld(wo, nextptr, BS1bld)
			Loop While wo <> wostart
		Next

		nextptr = BS1z.PRS												'alle Pfosten oben/links
		For a_ = 1 To nextptr Step 1
			' Profiles with any of the bits 1, 4 or 32 set in kz are skipped.
			If (Asc_C(BS1prs(a_).kz) And 37) = 0 Then
				' A stdptr above 5000 gives kind 3, indexed by the BS1pfueb entry with this pnr.
				' Otherwise the kind is 4, indexed by the BS1prs entry itself.
				If BS1prs(a_).stdptr > 5000 Then			'Pfosten
					vers = 3
					For richtung = 1 To BS1z.pfu Step 1
						If BS1pfueb(richtung).pnr = a_ Then
							losWoStart = richtung
							Exit For
						End If
					Next
				Else
					vers = 4
					losWoStart = a_
				End If
				For b_ = 1 To 2
					If b_ = kiVerstaerkenIx Then					'oben/links
						wofuer = kiVerstaerkenIx										'in x-Richtung verstärken
					Else
						wofuer = kiVerstaerkenIy										'in y-Richtung verstärken
					End If
					' Each entry in BS1prs owns two slots in BS1AnlfIdxPf: (a_ - 1) * 2 + 1 for
					' the top/left side (x) and (a_ - 1) * 2 + 2 for y. Example: a_ = 3 uses slots
					' 5 and 6.
					For richtung = 1 To BS1AnlfIdxPf((a_ - 1) * 2 + b_).iAnzFeld Step 1
						' The direction (1 = x, 2 = y) is passed as piLage. So for these profiles
						' iLage holds the direction, not the side from ALLG_LinksOben as it does
						' for frames.
						Call VSTI_FeldAufnehmen(BS1AnlfPf(BS1AnlfIdxPf((a_ - 1) * 2 + b_).iPtrDaten + richtung - 1).iFeldNr, BS1AnlfPf(BS1AnlfIdxPf((a_ - 1) * 2 + b_).iPtrDaten + richtung - 1).iFeldSeite, vers, losWoStart, wofuer, 0)
					Next
				Next
			End If
		Next

		csFehlerzeile = ialterFz								'vorhergehende Fehlerzeile wieder herstellen
	End Sub

	Public Sub VSTI_IxAufnehmen(ByVal piWas As Short, ByVal piIdx As Short)
		Dim a_, saptr, sprvptr, sprbptr, vz_ As Short
		Dim ialterFz As Integer

		ialterFz = csFehlerzeile									'vorhergehende Fehlerzeile retten
		csFehlerzeile = 6037014

		' Duplicates are matched on iWas and iIdx. A repeated call keeps the first entry and its
		' iStdPtr.
		For a_ = 1 To Publicg.VSTz.iDoIx Step 1									'aufzunehmendes Profil schon in Liste?
			If Publicg.VSTdoIx(a_).iWas = piWas Then
				If Publicg.VSTdoIx(a_).iIdx = piIdx Then
					csFehlerzeile = ialterFz							'vorhergehende Fehlerzeile wieder herstellen
					Exit Sub
				End If
			End If
		Next

		Publicg.VSTz.iDoIx = Publicg.VSTz.iDoIx + 1						'noch nicht in Liste: jetzt aufnehmen
		ReDim Preserve Publicg.VSTdoIx(Publicg.VSTz.iDoIx)
		Initialize(Of Types.VstListe)(Publicg.VSTdoIx)
		Publicg.VSTdoIx(Publicg.VSTz.iDoIx).iWas = piWas
		Publicg.VSTdoIx(Publicg.VSTz.iDoIx).iIdx = piIdx
		' piWas selects the table that supplies stdptr; a kind not listed leaves iStdPtr at 0.
		' These cases mirror VSTI_IyAufnehmen and must stay in step with it.
		Select Case piWas
			Case 2								'wenn  in Verstärkungsdaten blender
				saptr = BS1bld(piIdx).stdptr
			Case 4, 5							'wenn pfosten oder riegel in verstärkungsdaten
				saptr = BS1prs(piIdx).stdptr
			Case 6							'wenn Flügel in Verstärkungsdaten
				saptr = BS1felds(piIdx).stdptr
			Case 7							'wenn sprosse in Verstärkungsdaten
				'aktuellen Datensatz zu BSspr ermitteln
				If (Asc_C(BSspr(piIdx).kztyp) And 128) = 128 Then
					vz_ = 2					   'immer Variante benutzer in Struktur
				Else
					vz_ = 1
				End If
				sprbptr = SPR_IndexBenutzerAusBSspr(piIdx)
				'Abmessungen aus Datenstruktur der  (noch nicht exisitierenden) Anlage

				'Datensatz aus BSspr verwenden
				'ist vorhanden
				sprvptr = BSsprbenutzer(sprbptr).daten.variante(vz_)
				' With no variant pointer, iStdPtr stays 0. With a variant but qptr 0, the first
				' iStdPtr of the SSKsprvar entry is used.
				If sprvptr > 0 Then
					saptr = BSsprbenutzer(sprbptr).daten.qptr(vz_)
					If saptr = 0 Then
						saptr = SSKsprvar(sprvptr).iStdPtr(1)
					End If
				End If								'Datensatz wird vom ersten Aufruf der Standardsprossen in Anlage aus bestehender Anlage erzeugt
			Case 8							   		 'wenn Aufdoppelung in Verstärkungsdaten
				saptr = BS1aufd(piIdx).stdptr
			Case 9							   		 'wenn Kämpfer in Verstärkungsdaten
				saptr = BS1einl(piIdx).stdptr
			Case 10							   		'wenn U-Koppeltraverse in Verstärkungsdaten
				saptr = BS1koppteil(piIdx).stdptr
			Case 12								'wenn Zusatzaufdoppelung in Verstärkungsdaten
				saptr = BS1zusaufd(piIdx).stdptr
			Case 14								'wenn Feldausstellung in Verstärkungsdaten
				saptr = BSvssprfeldseite(piIdx).stdptr
		End Select
		Publicg.VSTdoIx(Publicg.VSTz.iDoIx).iStdPtr = saptr

		csFehlerzeile = ialterFz									'vorhergehende Fehlerzeile wieder herstellen
	End Sub

	Public Sub VSTI_IyAufnehmen(ByVal piWas As Short, ByVal piIdx As Short)
		Dim a_, saptr, sprvptr, sprbptr, svz As Short
		Dim ialterFz As Integer

		ialterFz = csFehlerzeile									'vorhergehende Fehlerzeile retten
		csFehlerzeile = 6037016

		For a_ = 1 To Publicg.VSTz.iDoIy Step 1									'aufzunehmendes Profil schon in Liste?
			If Publicg.VSTdoIy(a_).iWas = piWas Then
				If Publicg.VSTdoIy(a_).iIdx = piIdx Then
					csFehlerzeile = ialterFz							'vorhergehende Fehlerzeile wieder herstellen
					Exit Sub
				End If
			End If
		Next

		Publicg.VSTz.iDoIy = Publicg.VSTz.iDoIy + 1						'noch nicht in Liste: jetzt aufnehmen
		ReDim Preserve Publicg.VSTdoIy(Publicg.VSTz.iDoIy)
		Initialize(Of VstListe)(Publicg.VSTdoIy)
		Publicg.VSTdoIy(Publicg.VSTz.iDoIy).iWas = piWas
		Publicg.VSTdoIy(Publicg.VSTz.iDoIy).iIdx = piIdx

		' Same cases as VSTI_IxAufnehmen; a change here must be made there too.
		Select Case piWas
			Case 2								'wenn  in Verstärkungsdaten blender
				saptr = BS1bld(piIdx).stdptr
			Case 4, 5							'wenn pfosten oder riegel in verstärkungsdaten
				saptr = BS1prs(piIdx).stdptr
			Case 6							'wenn Flügel in Verstärkungsdaten
				saptr = BS1felds(piIdx).stdptr
			Case 7							'wenn sprosse in Verstärkungsdaten
				'aktuellen Datensatz zu BSspr ermitteln
				If (Asc_C(BSspr(piIdx).kztyp) And 128) = 128 Then
					svz = 2										   'immer Variante benutzer in Struktur
				Else
					svz = 1
				End If
				sprbptr = SPR_IndexBenutzerAusBSspr(piIdx)
				'Abmessungen aus Datenstruktur der  (noch nicht exisitierenden) Anlage

				'Datensatz aus BSspr verwenden
				'ist vorhanden
				sprvptr = BSsprbenutzer(sprbptr).daten.variante(svz)
				If sprvptr > 0 Then
					saptr = BSsprbenutzer(sprbptr).daten.qptr(svz)
					If saptr = 0 Then
						saptr = SSKsprvar(sprvptr).iStdPtr(1)
					End If
				End If								'Datensatz wird vom ersten Aufruf der Standardsprossen in Anlage aus bestehender Anlage erzeugt
			Case 8							   		 'wenn Aufdoppelung in Verstärkungsdaten
				saptr = BS1aufd(piIdx).stdptr
			Case 9							   		 'wenn Kämpfer in Verstärkungsdaten
				saptr = BS1einl(piIdx).stdptr
			Case 10							   		'wenn U-Koppeltraverse in Verstärkungsdaten
				saptr = BS1koppteil(piIdx).stdptr
			Case 12								'wenn Zusatzaufdoppelung in Verstärkungsdaten
				saptr = BS1zusaufd(piIdx).stdptr
			Case 14								'wenn Feldausstellung in Verstärkungsdaten
				saptr = BSvssprfeldseite(piIdx).stdptr
		End Select
		Publicg.VSTdoIy(Publicg.VSTz.iDoIy).iStdPtr = saptr

		csFehlerzeile = ialterFz									'vorhergehende Fehlerzeile wieder herstellen
	End Sub

	Public Sub VSTI_IxProfilAufnehmen(ByVal piWo As Short, ByVal piIdxWo As Short, ByVal piWas As Short, ByVal piIdxWas As Short, ByVal piStdPtrWas As Short, Optional ByVal piStufe As Short = 0)
		Dim a_ As Short
		Dim ialterFz As Integer

		ialterFz = csFehlerzeile									'vorhergehende Fehlerzeile retten
		csFehlerzeile = 6037018

		' The key is iWo, iIdxWo, iWas and iIdxWas. On a repeat call, piStdPtrWas and piStufe are
		' ignored.
		For a_ = 1 To Publicg.VSTz.iProfIx Step 1									'aufzunehmendes Profil schon in Liste?
			If Publicg.VSTprofIx(a_).iWo = piWo Then
				If Publicg.VSTprofIx(a_).iIdxWo = piIdxWo Then
					If Publicg.VSTprofIx(a_).iWas = piWas Then
						If Publicg.VSTprofIx(a_).iIdxWas = piIdxWas Then
							csFehlerzeile = ialterFz							'vorhergehende Fehlerzeile wieder herstellen
							Exit Sub
						End If
					End If
				End If
			End If
		Next

		Publicg.VSTz.iProfIx = Publicg.VSTz.iProfIx + 1						'noch nicht in Liste: jetzt aufnehmen
		ReDim Preserve Publicg.VSTprofIx(Publicg.VSTz.iProfIx)
		Initialize(Of Types.VstProfilZuordnung)(Publicg.VSTprofIx)
		Publicg.VSTprofIx(Publicg.VSTz.iProfIx).iWo = piWo
		Publicg.VSTprofIx(Publicg.VSTz.iProfIx).iIdxWo = piIdxWo
		Publicg.VSTprofIx(Publicg.VSTz.iProfIx).iWas = piWas
		Publicg.VSTprofIx(Publicg.VSTz.iProfIx).iIdxWas = piIdxWas
		Publicg.VSTprofIx(Publicg.VSTz.iProfIx).iStdPtrWas = piStdPtrWas
		Publicg.VSTprofIx(Publicg.VSTz.iProfIx).iStufe = piStufe

		csFehlerzeile = ialterFz									'vorhergehende Fehlerzeile wieder herstellen
	End Sub

	Public Sub VSTI_IyProfilAufnehmen(ByVal piWo As Short, ByVal piIdxWo As Short, ByVal piWas As Short, ByVal piIdxWas As Short, ByVal piStdPtrWas As Short, Optional ByVal piStufe As Short = 0)
		Dim a_ As Short
		Dim ialterFz As Integer

		ialterFz = csFehlerzeile									'vorhergehende Fehlerzeile retten
		csFehlerzeile = 6037020

		' Same key as VSTI_IxProfilAufnehmen. The first stored iStdPtrWas and iStufe are kept.
		For a_ = 1 To Publicg.VSTz.iProfIy Step 1									'aufzunehmendes Profil schon in Liste?
			If Publicg.VSTprofIy(a_).iWo = piWo Then
				If Publicg.VSTprofIy(a_).iIdxWo = piIdxWo Then
					If Publicg.VSTprofIy(a_).iWas = piWas Then
						If Publicg.VSTprofIy(a_).iIdxWas = piIdxWas Then
							csFehlerzeile = ialterFz							'vorhergehende Fehlerzeile wieder herstellen
							Exit Sub
						End If
					End If
				End If
			End If
		Next

		Publicg.VSTz.iProfIy = Publicg.VSTz.iProfIy + 1						'noch nicht in Liste: jetzt aufnehmen
		ReDim Preserve Publicg.VSTprofIy(Publicg.VSTz.iProfIy)
		Initialize(Of Types.VstProfilZuordnung)(Publicg.VSTprofIy)
		Publicg.VSTprofIy(Publicg.VSTz.iProfIy).iWo = piWo
		Publicg.VSTprofIy(Publicg.VSTz.iProfIy).iIdxWo = piIdxWo
		Publicg.VSTprofIy(Publicg.VSTz.iProfIy).iWas = piWas
		Publicg.VSTprofIy(Publicg.VSTz.iProfIy).iIdxWas = piIdxWas
		Publicg.VSTprofIy(Publicg.VSTz.iProfIy).iStdPtrWas = piStdPtrWas
		Publicg.VSTprofIy(Publicg.VSTz.iProfIy).iStufe = piStufe

		csFehlerzeile = ialterFz									'vorhergehende Fehlerzeile wieder herstellen
	End Sub

	Public Sub VSTI_PruefeGenerelleVerstaerkung(ByVal pbFib As Boolean, ByRef ptInfo As Types.VstInfoAusGlasseite)
		Dim ialterFz As Integer

		Dim nextWas, wofuer As Short


		ialterFz = csFehlerzeile								'vorhergehende Fehlerzeile retten
		csFehlerzeile = 6037022


		'generelle Verstärkung durch Sprosse zur Standardverstärkung
		If ptInfo.iWas(0) = 6 Then
			If Not (pbFib) Then
				' Glazing bars count as general reinforcement only outside Fib fields, with bit
				' kiVerstaerkenDurchSpr set in iVerb and the default switch on.
				If (ptInfo.iVerb And kiVerstaerkenDurchSpr) > 0 Then
					If SSKvorbeleg(1).bSprVerstaerktFlg Then
						Call VSTI_GenerelleVerstaerkungAufnehmen(6, ptInfo.iIdx(0))
					End If
				End If
			End If


			'Aufnahme der Verstärkung

			'Prüft ist generelle Verstärkung gewünscht
			'zu was soll evtl. generell in Glas als Standard verstärkt werden
			'Was soll verstärkt werden? Pfosten, Blendrahmen, Riegel

			'Var = Profil einer Flügelseite
			'wenn Pfosten oder RP => dann durch RP in Abhängigkeit der Höhe des Glases
			'oder Kämpfer
			If ptInfo.iWas(1) = 4 Then
				'Auch für Kämpferplattendaten tätig. Rechteckige Kämpferplatten werden als ersatzweise als Sprosse erfasst.
				If ptInfo.iWas(2) = 3 Then													'Kämpferplatte
					' For a transom plate, the item is one of the anzt transoms starting at tptr:
					' the first for iLageLO = 1, else the last. Example: tptr 7, anzt 3 gives 7 or
					' 9.
					nextWas = 11											  'neue Selektion
					If ptInfo.iLageLO = 1 Then						   'links oben oder oben rechts
						wofuer = BS1pfueb(ptInfo.iIdx(2)).tptr
					Else
						wofuer = BS1pfueb(ptInfo.iIdx(2)).tptr + BS1pfueb(ptInfo.iIdx(2)).anzt - 1
					End If
				Else
					nextWas = 4
					wofuer = ptInfo.iIdx(1)
				End If
			ElseIf ptInfo.iWas(1) = 5 Then
				nextWas = 5
				wofuer = ptInfo.iIdx(1)
			Else
				' Any neighbour other than 4 or 5 is treated as frame (kind 2).
				nextWas = 2
				wofuer = ptInfo.iIdx(1)
			End If
			If VSTI_GenerelleVerstaerkung(pbFib, nextWas, wofuer, ptInfo) Then
				Call VSTI_GenerelleVerstaerkungAufnehmen(nextWas, wofuer)
			End If
		End If


		csFehlerzeile = ialterFz								'vorhergehende Fehlerzeile wieder herstellen
	End Sub

	''' <summary>
	''' Records the panes, and for sashes and transoms the fields, along each profile, keyed by the
	''' kind of neighbouring profile.
	''' </summary>
	Public Sub VSTI_GlasEntlangProfil()
		Dim a_, ha_, richtung, saptr, fuell, sabms, gsptr As Short
		Dim mbFibFeld As Boolean
		Dim saInfoAusGlasseite As Types.VstInfoAusGlasseite
		Dim ialterFz As Integer

		Dim sagptr, saaptr As Short				'Scheibenprofil muss nicht geteilt sein

		ialterFz = csFehlerzeile									'vorhergehende Fehlerzeile retten
		csFehlerzeile = 6037024


		'alle für Verstärkungsberechnung notwendigen Informationen eintragen
		'- an jedem anliegendem Feld alles wo und was der Einflüsse aufnehmen
		'- Information zu jedem was (einige auch Wo)
		'-- für Views
		'--- 1. wo und was, ...: Seite - Element
		'--- 2. was, ...: Element
		'-- auch für die Anlage einer Verstärkung

		For a_ = 1 To BSz.feldueb Step 1						 		  'alle Felder/Flügel
			mbFibFeld = (Asc_C(BSfeldueb(a_).hz) And 64) = 64
			If Asc_C(BSfeldueb(a_).kz) > 90 Then
				ha_ = 2
			Else
				ha_ = 1
			End If													   'anliegende Glasleisten, erf290
			For richtung = 1 To ha_ Step 1									'mehrteiliges Feld
				sagptr = BSfeldueb(a_).gptr(richtung)
				saaptr = sagptr								   'anliegende Scheibe
				If sagptr > 0 Then								'es liegt min. ein Glas an
					Do
						'Scheibe vorhanden: Bestand abfragen
						If BSglasupd(saaptr).fuptr > 0 Then
							' Only the low four bits of the fill code are kept. 0 is replaced by
							' 16, so the glass kind passed on is never 0.
							sabms = Asc_C(BSfuellDaten(BSglasupd(saaptr).fuptr).sFuellkz) And 15
							If sabms = 0 Then
								fuell = 16							 'kein Füllung 16
							Else
								fuell = sabms
							End If
						Else
							fuell = 16								 'kein Füllung 16
						End If			  					'aptr = Adresse des ersten Elementes aus Glasseitenliste
						saptr = BSglas(saaptr).aptr
						If saptr > 0 Then
							gsptr = saptr
							Do
								If BSglasseite(gsptr).typ = "l" Then			'nur Seite mit Lage
									'alle Einflüsse durchsuchen und prüfen ob es
									'gültiger Einfluss ist


									saInfoAusGlasseite = New Types.VstInfoAusGlasseite
									Call VSTI_InfoAusGlasseite(a_, mbFibFeld, gsptr, saInfoAusGlasseite)
									With saInfoAusGlasseite

										' Glazing bar sides are recorded only in Fib fields;
										' elsewhere they add nothing.
										If .iWas(0) = 7 Then
											If mbFibFeld Then
												Call VSTI_GlasAufnehmen(saaptr, fuell, 7, .iIdx(0), .iLageLO)					'immer prüfen (auch unabhängig vom Profil)
											End If
										Else
											If mbFibFeld Then
												' In Fib fields the glass is tied to: the transom
												' plate (3) or the mullion (4) when iWas(1) = 4; the
												' Fib profile (1) when iWas(2) = 1; otherwise the
												' frame (2).
												If .iWas(1) = 4 Then		 '1 = Standardvers (oben oder links)
													If .iWas(2) = 3 Then '3 = INFO.NUM Kämpfer-Zeile
														Call VSTI_GlasAufnehmen(saaptr, fuell, 3, .iIdx(2), .iLageLO)	'Kämpfer und Profil nebeneinander
													Else
														Call VSTI_GlasAufnehmen(saaptr, fuell, 4, .iIdx(1), .iLageLO)
													End If
												ElseIf .iWas(2) = 1 Then			'Fib
													Call VSTI_GlasAufnehmen(saaptr, fuell, 1, .iIdx(2), .iLageLO)
												Else
													Call VSTI_GlasAufnehmen(saaptr, fuell, 2, .iIdx(1), .iLageLO)
												End If
											Else
												' Outside Fib fields, a transom neighbour records
												' the field against the transom. Otherwise the field
												' is recorded against the sash side only when bit 1
												' of iZusatz is set.
												If .iWas(1) = 5 Then		 '2= Riegel
													Call VSTI_FeldAufnehmen(a_, .iIdx(0), 5, .iIdx(1), .iLageLO, 0)
												ElseIf ((.iZusatz) And 1) > 0 Then
													Call VSTI_FeldAufnehmen(a_, .iIdx(0), 6, .iIdx(0), .iLageLO, 0)
												End If
												' Outside Fib fields, glass is recorded only when
												' bit 1 of iZusatz is set, against the transom (5)
												' or else the sash side (6).
												If ((.iZusatz) And 1) > 0 Then
													If .iWas(1) = 5 Then
														'y-Richtung senkrecht
														Call VSTI_GlasAufnehmen(saaptr, fuell, 5, .iIdx(1), .iLageLO)
													Else
														'x-Richtung waagerecht
														Call VSTI_GlasAufnehmen(saaptr, fuell, 6, .iIdx(0), .iLageLO)
													End If
												End If
											End If
										End If

									End With
								End If
								gsptr = BSglasseite(gsptr).wptr
							Loop Until gsptr = saptr
						End If
						saaptr = BSglas(saaptr).wptr
					Loop Until saaptr = sagptr					   'alle Scheiben an dieser oder bis zur ersten Scheibe am Flügel
				End If
			Next richtung
		Next a_


		csFehlerzeile = ialterFz									'vorhergehende Fehlerzeile wieder herstellen
	End Sub

#End Region

End Module
