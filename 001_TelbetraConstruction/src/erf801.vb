Option Strict On
Option Explicit On

Imports System
Imports System.Math
Imports Telbetra.Framework
Imports Telbetra.Framework.Licensing
Imports Telbetra.Construction.Types
Imports Telbetra.Construction.Gateways

Public Module erf801
	''' <summary>
	''' Every routine here saves csFehlerzeile, sets it to klModulID plus its own even step
	''' (6262002, 6262004, …), and restores the caller's value on every exit path.
	''' </summary>
	Private Const klModul As Short = 6262
	Private Const klModulID As Integer = klModul * 1000

	'===========================================================================
	Public Sub MBRO_BestimmeDifferenzmasse(ByRef piDummy As Short)
'---------------------------------------------------------------------------
' Beschreibung	: Bestimmung der DifferenzmaËe
'                 Verschiebung der Differenz auf die Panzerzugabe
'                 (mathematisch wird die Differenz von dem Rollladen abgezogen und
'                 zu der Panzerzugabe addiert - die Auswirkung kommt einer
'                 Verschiebung der Differenzskizze auf die Panzerzugabe gleich)
'---------------------------------------------------------------------------
'stand    :    07.02.91
'letzte ÷nderung:  30.03.2004 - Panzerzugabe entspricht Nennma·
'                               Differenzskizze an die Panzerzugabe angehÑngt
'                             - keine Differenz zwischen Katalog- und
'                               Auftragswert bei Panzerzugabe
'---------------------------------------------------------------------------
		Dim h As Integer
		' eSichtKasten and eSichtPanzer stay 0 when their branch is not taken, so the differences
		' below then subtract from 0.
		Dim eSichtKasten As Single
		Dim QS_kastenhoehe As Single
		Dim eSichtPanzer As Single
		'
		h = csFehlerzeile
		csFehlerzeile = klModulID + 2
		'
' nur Differenzmaﬂ
		QS_kastenhoehe = BSrollallg(1).eKastenhoehe253 - BSrollallg(1).eEinstandKasten253

' Detailprofilangabe
		If BSrollallg(1).iPtrKasten > 0 Then
			' Passed ByRef only because the called function wants a variable; its value is never
			' read.
			Dim nichtVorhanden As Short = 0
			eSichtKasten = _
			  MBRO_sichtbareKastenhoehe(nichtVorhanden)
		End If

' DifferenzmaﬂverschiebungfÅr Detailprofil und RollmaﬂedaÑnderung 
		If BSrollallg(1).sKastenBezug253 <> BSrollallg(1).sKastenBezug Then
			' The references differ. Reference "I" gives the box height less its inset, e.g. 250 −
			' 30 = 220. Any other reference gives minus the visible box height.
			If BSrollallg(1).sKastenBezug253 = "I" Then
				BSrollallg(1).eDiffKastenHoehe = _
				  QS_kastenhoehe
			Else ' Kasten_hoehe < Panzer_hoehe -->
				BSrollallg(1).eDiffKastenHoehe = _
				  -eSichtKasten
			End If

		Else ' Differenz setzt sich aus zwei oder Maﬂbezugswechsel zusammen -->
			' Same reference on both sides: only "I" sets the value, e.g. 220 − 180 = 40. For any
			' other reference eDiffKastenHoehe keeps whatever it held before.
			If BSrollallg(1).sKastenBezug = "I" Then
				BSrollallg(1).eDiffKastenHoehe = _
				  QS_kastenhoehe - eSichtKasten
			End If
		End If

		' The box entry wins. The system entry is used only when no box is assigned, a system
		' pointer is set and neither roller shutter licence flag is set.
		If BSrollallg(1).iPtrKasten > 0 Then
			eSichtPanzer = _
			 SRSkasten(BSrollallg(1).iPtrKasten).ePanzerZugabe
		ElseIf CSaftmerk.iPtrRolladensystem > 0 _
			   And Not LicenseData.Instance.RollerShutterDetailProfile _
			   And Not LicenseData.Instance.RollerShutter Then
			eSichtPanzer = _
			 SRSsys(CSaftmerk.iPtrRolladensystem).ePanzerZugabe
		End If

		' Example: an allowance of 35 from the table and 20 stored for the order give a curtain
		' difference of 15.
		BSrollallg(1).eDiffPanzerHoehe = _
		  eSichtPanzer _
			- BSrollallg(1).ePanzerZugabe253  ' StÅrzverschiebung

		csFehlerzeile = h

	End Sub
	'===========================================================================
	'
	Public Function MBRO_EinstandKasten() As Single
'------------------------------------------------------------------------------------------------------------------
' Beschreibung	: Bestimmung des Einstandes/AuÔenkastens abhÑngig vom Einstand der Schiene, Einstand des Kastens
'
'---------------------------------------------------------------------------
		Dim ziel As Single
		Dim h As Integer
		Dim iPtr As Short

		h = csFehlerzeile
		csFehlerzeile = klModulID + 4

		iPtr = BSrollallg(1).iPtrKasten

		' iPtrKasten must index a valid SRSkasten entry; the caller shown checks that it is above
		' 0.
		ziel = SRSkasten(iPtr).eEinstandKasten

		' Bit 2048 lets the order's own inset replace the catalogue value, but only while the box
		' is still the one that inset was stored for.
		If (BSrollallg(1).iRolladenKz And 2048) > 0 Then
			If BSrollallg(1).iPtrKasten = BSrollallg(1).iEinstPtrKasten Then
				ziel = BSrollallg(1).eEinstandKasten
			End If
		End If

		MBRO_EinstandKasten = ziel

		csFehlerzeile = h

	End Function


	'===========================================================================
	'---------------------------------------------------------------------------
	'
	Public Function MBRO_KastenDarstellen() As Boolean
'------------------------------------------------------------------------------------------------------------------
' Beschreibung	: Bestimmung darstellung des Kastens
'                 wird immer dann Ausgeschaltet, wenn Detailprofil zugewiesen ist,
'                 aber diese Kombination im Rollladensystem NICHT 'KZ_DARGES_KASTEN' ist
'                 oder der IDValue.KASTEN_AUSBLENDEN gesetzt ist
' Return        : TRUE/FALSE
'------------------------------------------------------------------------------------------------------------------
		Dim h As Integer
		Dim erg As Boolean

		h = csFehlerzeile
		csFehlerzeile = klModulID + 6

		erg = False
    ' The box is shown only with a roller shutter licence, bit 4 of merkmal5 and a system
    ' assigned. Program 2 reads display bit 2, all others read bit 1. If this test fails, an
    ' active external shutter with bAufsatz still shows the box.
    If (LicenseData.Instance.RollerShutterDetailProfile Or LicenseData.Instance.RollerShutter) And
      (Asc_C(CSaftmerk.merkmal5) And 4) = 4 And
      CSaftmerk.iPtrRolladensystem > 0 Then

      If xiProgramm = 2 Then ' richte ab
        If (Asc_C(SRSsys(CSaftmerk.iPtrRolladensystem).sDarstellung) And 2) > 0 Then
          erg = True
        End If
      Else
        If (Asc_C(SRSsys(CSaftmerk.iPtrRolladensystem).sDarstellung) And 1) > 0 Then
          erg = True
        End If
      End If
    ElseIf gtFremdRol.bAktiv Then  ' Wenn nichts, dann kann nur gesetzt sein, dass eine neue Gruppe
      ' gebildet wurde, aber noch kein Rollladen berechnet wurde
      ' Dann liegt die Zentrale î oberhalb des Meueraufsatzes
      If gtFremdRol.bAufsatz Then erg = True
		End If

		MBRO_KastenDarstellen = erg

		csFehlerzeile = h

	End Function

	Public Sub MBRO_NurKastenteilbarePfosten(ByRef piAnzOrd As Short, ByRef piBerOrd() As Short, ByRef piAnz As Short, ByRef ptTab() As TnurKastenteilbar, ByRef BS0prs() As Tprs)
'------------------------------------------------------------------------------------------------------------------
' Beschreibung	: PrÅfung, ob der Rollladenkasten soweit teilbar ist, dass die Teilung innerhalb der ùffnung des öußeren Pfostens unterzubringen ist, ohne den Kasten zu teilen
'
' InputValues	:
'			piAnzOrd		:	Anzahl der geordneten BedienbereiuckeRollladengruppen
'			piBerOrd(...)	:	Ordnung der BedienbereiuckeRollladengruppen
'			BSroll(x).
'				  .iPtrHersteller	:	Zeiger auf den Hersteller in der Herstellertabelle
'      .iPtrRolladensystem :	Zeiger auf das Rollladensystem der Gruppe(x) in der Rollladensystemtabelle
'			BSroll(x,1)	:  Rollladenbeschreibung des ersten (oder einzigen)
'      .iPtrKasten  : Zeiger auf den Kasten in der Kastentabelle
'		BSrollallg(1)
'     .iRolladenKz   : CodekZ
'                      kzEinstandStcFix      : Standardeinstand ist fix eingestellt
'      .iEinstPtrKasten  : Zeiger auf Kasten, auf den bei fixem Standardeinstand der voreingestellte Einstand bezogen wird
'							Datenfeld fÅr 2-dimensionale Prs-Struktur

'			SRSkasten

' Externals			:

' OutputValues:
'			piAnz	: Anzahl der teilbaren Pfosten
'			ptTabRaum(...) : Ausgabedatenfeld fÅr die Liste der teilbaren Pfosten
'									.iPfNr 	 : Pfostennr.
'									.iBerNr: Bedienbereich (ausfÅhrend, da nur einer Åbrig)

'
'--------------------------------------------------------------------------------------------------------------------
		Dim h As Integer
		Dim ii As Short
		Dim iPfNr As Short

		h = csFehlerzeile
		csFehlerzeile = klModulID + 8

		' ptTab is rebuilt from index 1; piAnz is both the count and the last used index.
		piAnz = 0
		' Suche nach zwei direkt benachbarten Pfosten
		For ii = 1 To CShort(piAnzOrd - 1)
			' An iIdR from 1001 to 1999 refers to post iIdR − 1000, e.g. 1003 is post 3.
			If (BSrollber(piBerOrd(ii)).iIdR > 1000) And (BSrollber(piBerOrd(ii)).iIdR < 2000) Then

				iPfNr = CShort(BSrollber(piBerOrd(ii)).iIdR - 1000)
				' A post is listed only if bit 8 or 16 is set in kz and both neighbouring ranges
				' have the same iIdO.
				If (Asc_C(BS0prs(iPfNr).kz) And 24) > 0 Then
					If BSrollber(piBerOrd(ii)).iIdO = BSrollber(piBerOrd(ii + 1)).iIdO Then
						piAnz = CShort(piAnz + 1)
						ReDim Preserve ptTab(piAnz)
						Utility.Initialize(Of TnurKastenteilbar)(ptTab)
						ptTab(piAnz).iPfNr = iPfNr
						' iBerNr is the position in piBerOrd, not the range number. The neighbour
						' with the smaller tAufd.ay wins, and a tie goes to the second one.
						If BSrollber(piBerOrd(ii)).tAufd.ay < BSrollber(piBerOrd(ii + 1)).tAufd.ay Then
							ptTab(piAnz).iBerNr = ii
						Else
							ptTab(piAnz).iBerNr = CShort(ii + 1)
						End If
					End If
				End If
			End If
		Next ii

		csFehlerzeile = h

	End Sub

	Public Function MBRO_PanzerhoeheDifferenz( _
	  ByRef piGrenzbezug As Short) As Single
	'=================================================================
	' Beschreibung:   Die PanzerhÅhe wird mit der BerÅcksichtigung
	'                der Nennpanzerhoehe bestimmt
	'                Wird mit der DifferenzmaÔverschiebung gearbeitet
	'                meint man i.d.R den Kasten; ist das Auftragsmaß aber
	'                direkt ·ber den Kasten bzw. unterhalb des Kastens so
	'                entspricht Panzer-OK bzw. Panzer-UK dem Kasten-OK bzw. -UK
	'
	' Returnvalue   : ErgÉnzungsmaß der Panzerhöhe
	'
	' InputValues	:  piGrenzbezug :  passiver Parameter: 1 = Grenzbezug Panzer-OK
	'                                                     2 = Grenzbezug Panzer-UK
	'                                                     3 = Grenzbezug Kasten-OK
	'                                                     4 = Grenzbezug Kasten-UK
'								            (war Sichtmaß)
	'
	' Globals    :	BSrollallg(1)
	'               .eDiffPanzerHoehe
	'
	' Locals     : ezwErgÉnzungsmaß
	'
	'-----------------------------------------------------------------
	' Datum          2.1.2001
	' letzte ÷nderung 20.8.2001
	'-----------------------------------------------------------------
		Dim ezwErgaenzungsmass As Single
		Dim h As Integer

		h = csFehlerzeile
		csFehlerzeile = klModulID + 10

		' References 1 and 3 subtract the stored allowance; 2, 4 and any other value add the
		' curtain difference. Example: box difference 40, allowance 20 and curtain difference 15
		' give 20 or 55.
		If piGrenzbezug = 3 Or piGrenzbezug = 1 Then
			ezwErgaenzungsmass = BSrollallg(1).eDiffKastenHoehe _
			  - BSrollallg(1).ePanzerZugabe253
		Else
			ezwErgaenzungsmass = BSrollallg(1).eDiffKastenHoehe _
			  + BSrollallg(1).eDiffPanzerHoehe
		End If
		MBRO_PanzerhoeheDifferenz = ezwErgaenzungsmass

		csFehlerzeile = h

	End Function

	Public Sub MBRO_PruefwerteBedienbereich(ByRef piBerOrd() As Short, _
	 ByRef piRollberVon As Short, _
	 ByRef piRollberBis As Short, _
	 ByRef ptPruefWerte() As PruefWerte)
	'----------------------------------------------------------------------------
	' Beschreibung	: Bestimmung der Prueferte fuer einen Bedienbereich
	'                 dazu gehoeren:
	'                   Breite,Hoehe,Filaeche,Gewicht
	'                 Alles PANZER- MAsse
	'----------------------------------------------------------------------------
	' Date      : 27.2.01
	'----------------------------------------------------------------------------
		Dim h As Integer
		Dim iRollber As Short
		Dim ePanzerhoeheZw As Single
		Dim ePanzerFlaeche As Single

		h = csFehlerzeile
		csFehlerzeile = klModulID + 12

		' Results add onto ptPruefWerte(1) without resetting it, so the caller must clear it
		' first. Nothing happens when piRollberVon exceeds piRollberBis.
		With ptPruefWerte(1)
			For iRollber = piRollberVon To piRollberBis
				.eBreite = .eBreite + BSrollber(piBerOrd(iRollber)).ePanzerBreite

				ePanzerhoeheZw = _
				  BSrollber(piBerOrd(iRollber)).ePanzerHoehe _
				  + MBRO_PanzerhoeheDifferenz(2)

				' Width and area add up across ranges; height takes the largest value.
				If .eHoehe < ePanzerhoeheZw Then
					.eHoehe = ePanzerhoeheZw
				End If
				' Divided by 1 000 000, e.g. 1200 × 1500 gives 1.8.
				ePanzerFlaeche = BSrollber( _
				  piBerOrd(iRollber)).ePanzerBreite _
				  * ePanzerhoeheZw / 1000000


				.eFlaeche = .eFlaeche + _
				  ePanzerFlaeche

				' Weight is added only for ranges with a curtain type, as area times that type's
				' eGewicht.
				If BSrollber(piBerOrd(iRollber)).iPtrPanzer > 0 Then
					.eGewicht = .eGewicht + _
					 ePanzerFlaeche * SRSpanzer(BSrollber( _
					  piBerOrd(iRollber)).iPtrPanzer).eGewicht
				End If
			Next
		End With

		csFehlerzeile = h

	End Sub
	Public Function MBRO_sichtbareKastenhoehe _
	 (ByRef piDummy As Short) As Single
	'------------------------------------------------------------------------------------------------------------------
	' Beschreibung	: Bestimmung der Kastenhoehe als sichtbarem Mass
	'
	' InputValues	:	piDummy ist Dummy und ohne Wert
	'
	' Globals		: BSrollallg
	'               SRSkasten		(nur lesend)
	'               Isystem			(nur lesend)
	' Returnwert	:	sKastenhoehe
	'
	'--------------------------------------------------------------------------------------------------------------------
		Dim ho As Single
		Dim h As Integer
		Dim iOrigPtr As Short

		h = csFehlerzeile

		csFehlerzeile = klModulID + 14
		'
		ho = 0

		' An external shutter set on top returns its own box height before any licence check.
		If gtFremdRol.bAktiv = True Then
			If gtFremdRol.bAufsatz Then
				ho = gtFremdRol.eKastenHoehe
				csFehlerzeile = h
				Return ho
			End If
		End If

    ' Detailprofile oder RollmaﬂedaÑnderung liegen nur in Verbindung mit
    ' der Lizenz Rollladen
    If (Not LicenseData.Instance.RollerShutterDetailProfile And _
      Not LicenseData.Instance.RollerShutter) Then
      ' Without a licence flag, or without bit 4 of merkmal5, the visible height is 0.
      csFehlerzeile = h
			Return ho
		End If

		If (Asc_C(CSaftmerk.merkmal5) And 4) = 0 Then
			csFehlerzeile = h
			Return ho
		End If

		' Visible height is table height less inset, e.g. 300 − 40 = 260; with no box assigned it
		' stays 0.
		If BSrollallg(1).iPtrKasten > 0 Then
			iOrigPtr = BSrollallg(1).iPtrKasten
			ho = SRSkasten(iOrigPtr).eHoehe _
			  - MBRO_EinstandKasten()
		End If

		csFehlerzeile = h
		Return ho
	End Function
End Module
