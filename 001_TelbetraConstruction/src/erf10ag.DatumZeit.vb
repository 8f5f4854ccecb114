' Reads date/time stamps for several groups of master data into gtVerglGrdDat.sDatumZeit (slot 2
' for XH0, 4 for Kantel, 8 to 13 for the six Holz files, 14 and 15 for the two Glas files).
' Whenever a stamp differs from the one stored before, it sets the matching
' bStammdatenInitialisieren flag. InitialisiereHolzCache acts on flag 1, so the Holz stamp reader
' has to run before it. The module also looks up and records paint details, fetches print texts
' through a service, and loads message texts once into global arrays. It copies door fillings that
' belong to another document and maps a wind load identifier to a zone index. Each routine saves
' csFehlerzeile, sets its own code and restores the saved value on its normal exit paths.
Option Strict Off
Option Explicit On

Imports Telbetra.Construction.Types
Imports Telbetra.Construction.Utility
Imports Telbetra.Construction.Text.StringTools
Imports Telbetra.Construction.Services.Outgoing
Imports Telbetra.Framework

Partial Public Module erf10ag
    ' Anzahl der Uf-Wert-Meldungstexte (gsUfWertFehlerTexte).
    Private Const MAXTEXTE As Short = 17
	
	''' <summary>
	''' Reads one stamp from each of six files under the StdPath setting. Each file name is built
	''' from sProfGrpH and the file number: for number 3 it is sProfGrpH &amp; "3.SH3_U". The stamps
	''' are compared against slots 8 to 13, and any difference sets flag 1.
	''' </summary>
	Public Sub STDH_DatumZeit()
		
		Dim iDatei As Short
		Dim iZeit As Short
		Dim iSatz As Integer
		Dim bDat(100) As Byte
		Dim bIndex(128) As Byte
		Dim sPfad As String = String.Empty
		Dim sDatei As String = String.Empty
		Dim sHDt(6) As String
		
		Dim buffer As Byte()
		Dim fullFileName As String
		
		Dim iFehlerzeile_ALT As Integer = csFehlerzeile
		csFehlerzeile = 6401022
		
		' The entries are initialised first, so a file whose read fails keeps its initial value,
		' and that value is what gets compared and stored.
		Initialize(sHDt, String.Empty)
		
		
		For iDatei = 1 To 6
			
			sDatei = CSaftmerk.sProfGrpH & iDatei & ".SH" & iDatei & "_U"
			
			' The trailing Chr(0) makes the byte buffer handed to BTRCALL zero-terminated.
			fullFileName = System.IO.Path.Combine(SingletonBase(Of SystemSettings, Lazy(Of SystemSettings)).Instance.StdPath, sDatei) & Chr(0)
			buffer = GetBytes(fullFileName)
			
			' bDat is converted into the string, with iSatz passed along, only when BTRCALL
			' returns 0.
			If BTRCALL(3010, bIndex, bDat, iSatz, buffer, 0, 0) = 0 Then
				ALLG_ByteInString(False, False, sHDt(iDatei), 1, iSatz, bDat)
			End If
			
			Loggen("Holz k zeit" & iDatei & "/" & sHDt(iDatei))
			
		Next 
		
		For iZeit = 1 To 6
			
			' The offset 7 maps files 1 to 6 onto slots 8 to 13. If file 2 changed, slot 9 differs
			' and flag 1 is set. The slot is overwritten either way, so the next call compares
			' against this read. The flag is never cleared here.
			If gtVerglGrdDat.sDatumZeit(7 + iZeit) <> sHDt(iZeit) Then
				Loggen("Holz k <>" & iZeit)
				gtVerglGrdDat.bStammdatenInitialisieren(1) = True
			End If
			gtVerglGrdDat.sDatumZeit(7 + iZeit) = sHDt(iZeit)
			
		Next 
		
		csFehlerzeile = iFehlerzeile_ALT
		
	End Sub
	
	''' <summary>
	''' Same pattern as the Holz reader, but for two files. Their names come from the trimmed glas
	''' value, for example glas &amp; "1.gl1_U". The stamps go to slots 14 and 15, and a difference
	''' sets flag 3.
	''' </summary>
	Public Sub STGL_DatumZeit()
		Dim iDatei As Short
		Dim iZeit As Short
		Dim iSatz As Integer
		Dim bDat(100) As Byte
		Dim bIndex(128) As Byte
		Dim sPfad As String = String.Empty
		Dim sDatei As String = String.Empty
		Dim sGlas(2) As String
		Dim iFehlerzeile_ALT As Integer = csFehlerzeile
		csFehlerzeile = 6401024
		
		Dim buffer As Byte()
		Dim fullFileName As String
		
		Initialize(sGlas, String.Empty)
		
		For iDatei = 1 To 2
			
			sDatei = Trim(CSaftmerk.glas.ToString) & iDatei & ".gl" & iDatei & "_U"
			
			fullFileName = System.IO.Path.Combine(SingletonBase(Of SystemSettings, Lazy(Of SystemSettings)).Instance.StdPath, sDatei) & Chr(0)
			buffer = GetBytes(fullFileName)
			
			If BTRCALL(3010, bIndex, bDat, iSatz, buffer, 0, 0) = 0 Then
				ALLG_ByteInString(False, False, sGlas(iDatei), 1, iSatz, bDat)
			End If
			
			Loggen("Glas k zeit" & iDatei & "/" & sGlas(iDatei))
			
		Next 
		
		For iZeit = 1 To 2
			
			If gtVerglGrdDat.sDatumZeit(13 + iZeit) <> sGlas(iZeit) Then
				Loggen("Glas k <>" & iZeit)
				gtVerglGrdDat.bStammdatenInitialisieren(3) = True
			End If
			gtVerglGrdDat.sDatumZeit(13 + iZeit) = sGlas(iZeit)
			
		Next 
		
		csFehlerzeile = iFehlerzeile_ALT
		
	End Sub
	
	''' <summary>
	''' Reads the stamp of the single fixed file STD.XH0_U. It is compared with slot 2, and a
	''' difference sets flag 2.
	''' </summary>
	Public Sub XH0_DatumZeit()
		Dim iSatz As Integer
		Dim bDat(100) As Byte
		Dim bIndex(128) As Byte
		
		Dim sPfad As String = String.Empty
		Dim sDatei As String = String.Empty
		Dim sXH0 As String = String.Empty
		
		
		Dim iFehlerzeile_ALT As Integer = csFehlerzeile
		csFehlerzeile = 6401026
		
		Dim buffer As Byte()
		Dim fullFileName As String
		
		sDatei = "STD.XH0_U"
		
		fullFileName = System.IO.Path.Combine(SingletonBase(Of SystemSettings, Lazy(Of SystemSettings)).Instance.StdPath, sDatei) & Chr(0)
		buffer = GetBytes(fullFileName)
		
		If BTRCALL(3010, bIndex, bDat, iSatz, buffer, 0, 0) = 0 Then
			ALLG_ByteInString(False, False, sXH0, 1, iSatz, bDat)
		End If
		
		Loggen("XH0 zeit/" & sXH0)
		
		If gtVerglGrdDat.sDatumZeit(2) <> sXH0 Then
			Loggen("XH0 <>")
			gtVerglGrdDat.bStammdatenInitialisieren(2) = True
		End If
		gtVerglGrdDat.sDatumZeit(2) = sXH0
		
		csFehlerzeile = iFehlerzeile_ALT
		
	End Sub
	
	''' <summary>
	''' The Kantel stamp comes from a service call rather than a file and is trimmed before
	''' comparing.
	''' </summary>
	Public Sub KANTEL_DatumZeit()
		Dim iFehlerzeile_ALT As Integer = csFehlerzeile
		csFehlerzeile = 6401030
		
		Dim sKantel As String = String.Empty
		
		sKantel = Trim(Std2DGetKantelDateTimeService.Execute().DatumZeit)
		
		Loggen("Kantel zeit/" & sKantel)
		
		' On a change, this sets flag 4 and also resets bKantelGelesen.
		If gtVerglGrdDat.sDatumZeit(4) <> sKantel Then
			Loggen("Kantel <>")
			gtVerglGrdDat.bStammdatenInitialisieren(4) = True
			gtVerglGrdDat.bKantelGelesen = False
		End If
		gtVerglGrdDat.sDatumZeit(4) = sKantel
		
		csFehlerzeile = iFehlerzeile_ALT
	End Sub
	
	''' <summary>
	''' Searches the details of the paint entry referenced by CSaftmerk.iAnstrich(piIdx). These are
	''' iDanz consecutive SSMdetail entries starting at iDptr. The function returns the absolute
	''' index of the first entry whose Bereich and Lage both match, or 0 when none matches. Example:
	''' with iDptr 10 and iDanz 3, it checks 10, 11 and 12, and a match on the second returns 11.
	''' </summary>
	Public Function STMP_DetailVorhanden(ByRef piIdx As Short, ByRef piBereich As Short, ByRef piLage As Short) As Short
		Dim iLauf As Short
		
		Dim iFehlerzeile_ALT As Integer = csFehlerzeile
		csFehlerzeile = 6401032
		STMP_DetailVorhanden = 0
		
		' When iDanz is 0 the loop does not run and the result stays 0.
		For iLauf = 1 To SSManstrich(CSaftmerk.iAnstrich(piIdx)).iDanz
			
			With SSMdetail(SSManstrich(CSaftmerk.iAnstrich(piIdx)).iDptr + iLauf - 1)
				
				If .iBereich = piBereich And .iLage = piLage Then
					
					STMP_DetailVorhanden = SSManstrich(CSaftmerk.iAnstrich(piIdx)).iDptr + iLauf - 1
					
					Exit For
					
				End If
				
			End With
			
		Next 
		
		csFehlerzeile = iFehlerzeile_ALT
		
	End Function
	
	''' <summary>
	''' Appends one entry to SSMdetailAkt. SSMz.iDetailAkt is the count and also the index of the
	''' new entry. ReDim Preserve keeps the earlier entries. The per-position counter
	''' iAnstrichDanz(piIdx) is raised as well.
	''' </summary>
	Public Sub STMP_DetailAktAufnehmen(ByRef piIdx As Short, ByRef piBereich As Short, ByRef piLage As Short, ByRef piPalette As Short, ByRef piMawiHand As Short, ByRef psRalTon As String)
		Dim iLauf As Short
		Dim bErsteBearbeitung As Boolean
		
		Dim iFehlerzeile_ALT As Integer = csFehlerzeile
		csFehlerzeile = 6401034
		
		CSaftmerk.iAnstrichDanz(piIdx) = CSaftmerk.iAnstrichDanz(piIdx) + 1
		SSMz.iDetailAkt = SSMz.iDetailAkt + 1
		ReDim Preserve SSMdetailAkt(SSMz.iDetailAkt)
		
		Initialize(SSMdetailAkt)
		
		SSMdetailAkt(SSMz.iDetailAkt).iBereich = piBereich
		
		' When xiProgramm is 2, eWert(7 + Bereich) of the paint entry is counted up only for the
		' first position that uses this paint number. With iAnstrich = 5, 7, 5, position 3 finds
		' position 1 already using 5, so nothing is counted. Position 2 has no earlier 7, so it
		' counts; with Bereich 1 that is eWert(8).
		If xiProgramm = 2 Then
			bErsteBearbeitung = True
			For iLauf = 1 To piIdx - 1
				If CSaftmerk.iAnstrich(iLauf) = CSaftmerk.iAnstrich(piIdx) Then
					bErsteBearbeitung = False
					Exit For
				End If
			Next 
			If bErsteBearbeitung = True Then
				SSManstrich(CSaftmerk.iAnstrich(piIdx)).eWert(7 + SSMdetailAkt(SSMz.iDetailAkt).iBereich) = SSManstrich(CSaftmerk.iAnstrich(piIdx)).eWert(7 + SSMdetailAkt(SSMz.iDetailAkt).iBereich) + 1
			End If
		End If
		
		
		SSMdetailAkt(SSMz.iDetailAkt).iLage = piLage
		
		SSMdetailAkt(SSMz.iDetailAkt).iFarbe = piPalette
		SSMdetailAkt(SSMz.iDetailAkt).sRalNr = psRalTon
		
		SSMdetailAkt(SSMz.iDetailAkt).iMawiHand = piMawiHand
		
		csFehlerzeile = iFehlerzeile_ALT
		
	End Sub
	
	Public Sub STDRU_Texte(ByRef piDateiAuswahl As Short, ByRef piDateiEndung As Short, ByRef psKz As String, ByRef psKey As String, ByRef psZusatzKey As String, ByRef psDruckText() As String)
		
		Dim iFehlerzeile_ALT As Integer = csFehlerzeile
		csFehlerzeile = 6401040
		
		' When xiProgramm is 2, psDruckText is left untouched.
		If xiProgramm = 2 Then
			csFehlerzeile = iFehlerzeile_ALT
			Exit Sub
		End If
		
		' A blank key clears both output lines without calling the service.
		If Trim(psKey) = String.Empty Then
			psDruckText(0) = String.Empty
			psDruckText(1) = String.Empty
			csFehlerzeile = iFehlerzeile_ALT
			Exit Sub
		End If
		' Only slot 1 of the info array is filled, matching the count of 1 passed to the service
		' below.
		Dim ptDruckTextInfo(1) As DruckTextInfo
		
		Initialize(ptDruckTextInfo)
		Dim psDruckTexte(2) As String
		
		Initialize(psDruckTexte, String.Empty)
		
		With ptDruckTextInfo(1)
			.sDruckKz = psKz
			.sDruckKeyKbez = psKey
			.sDruckZusatzKey = psZusatzKey
		End With
		
		
		STDRU_Texte_Service(piDateiAuswahl, piDateiEndung, 1, ptDruckTextInfo, psDruckTexte)
		
		' The service writes the first text's two lines into slots 1 and 2, which are shifted here
		' to the caller's zero-based slots 0 and 1.
		psDruckText(0) = psDruckTexte(1)
		psDruckText(1) = psDruckTexte(2)
		
		csFehlerzeile = iFehlerzeile_ALT
		
	End Sub
	
	'*******************************************************************************************************
	Public Sub STDRU_Texte_Service(ByVal piDateiAuswahl As Short, ByVal piDateiEndung As Short, ByRef piAnz As Short, ByRef ptDruckTextInfo() As DruckTextInfo, ByRef psDruckTexte() As String)
		
		Dim iFehlerzeile_ALT As Integer = csFehlerzeile
		csFehlerzeile = 6401040
		Dim iTextZeilen As Integer
		Dim iTextLauf As Integer
		Dim iStelle As Short
		
		Dim sSchl1 As String = String.Empty
		
		'*******************************************************************************************************
		Select Case piDateiAuswahl
			' The selection chooses the key passed to the service: 1 uses the profile group, 2
			' uses the trimmed glass value, and anything else passes an empty key.
			Case 1
				sSchl1 = CSaftmerk.sProfGrpH
			Case 2
				sSchl1 = Trim(CSaftmerk.glas.ToString)
			Case Else
				sSchl1 = String.Empty
		End Select
		
		Try
			
			' Selection and ending are passed as strings together with the language. Text n fills
			' slots 2n-1 and 2n, so the third text lands in slots 5 and 6. psDruckTexte therefore
			' needs twice as many usable slots as texts returned.
			With GetPrintTextService.Execute(gtDaten67.sSprache2, CStr(piDateiAuswahl), sSchl1, CStr(piDateiEndung), piAnz, ptDruckTextInfo)
				iTextZeilen = 0
				
				For Each tText In .GetTexte()
					iTextZeilen = iTextZeilen + 1
					iTextLauf = (iTextZeilen - 1) * 2 + 1
					psDruckTexte(iTextLauf) = tText.PrintText1
					psDruckTexte(iTextLauf + 1) = tText.PrintText2
				Next tText
			End With
			
		Catch ex As Exchange.ExchangeException
			' Only ExchangeException is caught and recorded. Any lines already written before the
			' failure stay in psDruckTexte.
			ALLG_FEHL_aufnehmen(2, 4100, 35, String.Empty, iStelle, False)
		End Try
		
		csFehlerzeile = iFehlerzeile_ALT
		
		'*******************************************************************************************************
	End Sub
	
	Public Sub AUFT_LesenBesGrdBlob()
		Dim iStatus As Short
		Dim iSatzlaenge As Integer
		Dim bKopf(1) As Byte
		
		Dim iFehlerzeile_ALT As Integer = csFehlerzeile
		csFehlerzeile = 6401042
		
		'Fehler für 2D nicht aufnehmen
		Dim sDateiName As String = "BS"
		' Reads the document entry named "BS" into bKopf.
		PGM_BinaerBelegGet(sDateiName, False, 0, iStatus, iSatzlaenge, bKopf, True)
		
		' Status 0 means the read worked, and bKopf is converted into sGrdBlobBeschlag. Any other
		' status clears the field.
		If iStatus = 0 Then
			With gtSpezDat
				ALLG_ByteInString(False, False, .sGrdBlobBeschlag, 0, 0, bKopf)
			End With
		Else
			With gtSpezDat
				.sGrdBlobBeschlag = String.Empty
			End With
		End If
		
		csFehlerzeile = iFehlerzeile_ALT
		
	End Sub
	
	
	''' <summary>
	''' Runs its body only once, guarded by gbVerstKatTexteDa. Each text line is cut just before its
	''' first "#" and right-trimmed, so "Stufe 1   #x" becomes "Stufe 1". A line without "#", or
	''' with "#" in the first position, gives iPos -1 or 0 and leaves the target unchanged.
	''' </summary>
	Public Sub AUFT_VerstKatTexte()
		Dim iPos As Short
		Dim iZeile As Short
		Dim ptText(MAXTEXTE) As texte
		Dim iFehlerzeile_ALT As Integer = csFehlerzeile
		csFehlerzeile = 6401044
		
		Initialize(ptText)
		
		If Not gbVerstKatTexteDa Then
			Call FuellenText(ptText,"AUFTR000.T1001", False)
			For iZeile = 1 To 1
				iPos = InStr(ptText(1).text(iZeile).Value, "#") - 1
				If iPos > 0 Then gsVerstKatBeschlag(iZeile - 1) = RTrim(Left(ptText(1).text(iZeile).Value, iPos))
			Next 
			FremdTexte("KST_OHNE", gsVerstKatBeschlag(1))
			FremdTexte("KST_STUFE1", gsVerstKatBeschlag(2))
			FremdTexte("KST_STUFE2", gsVerstKatBeschlag(3))
			FremdTexte("KST_STUFE3", gsVerstKatBeschlag(4))
			FremdTexte("KST_STUFE4", gsVerstKatBeschlag(5))
			
			' The flag is set here, before the remaining text groups are loaded.
			gbVerstKatTexteDa = True
			
			Call FuellenText(ptText,"ERFASSNG.T5001", False)
			For iZeile = 1 To 8
				iPos = InStr(ptText(1).text(iZeile).Value, "#") - 1
                If iPos > 0 Then gsFehlerService(iZeile - 1) = RTrim(Left(ptText(1).text(iZeile).Value, iPos))
            Next
            
			Call FuellenText(ptText,"ERFASSNG.T5008", False)
			For iZeile = 1 To 7
				iPos = InStr(ptText(1).text(iZeile).Value, "#") - 1
				If iPos > 0 Then VSTStatusTexte(iZeile - 1) = RTrim(Left(ptText(1).text(iZeile).Value, iPos))
			Next 
			
			Call FuellenText(ptText,"ERFASSNG.T0045", True)
			For iZeile = 11 To 12
				iPos = InStr(ptText(1).text(iZeile).Value, "#") - 1
				If iPos > 0 Then gsFehlerSprossen(iZeile - 11) = RTrim(Left(ptText(1).text(iZeile).Value, iPos))
            Next
            
			Call FuellenText(ptText,"AUFTR000.T0004", True)
			For iZeile = 1 To 14
				iPos = InStr(ptText(1).text(iZeile).Value, "#") - 1
                If iPos > 0 Then gsFertigbreitenProfilart(iZeile - 1) = RTrim(Left(ptText(1).text(iZeile).Value, iPos))
            Next

            FremdTexte(CConst.TEXTMELDUNGUFWERTKOMBIIADRAHMENFIB, gsUfWertFehlerTexte(1))
            FremdTexte(CConst.TEXTMELDUNGUFWERTKOMBIIADRAHMENFLG, gsUfWertFehlerTexte(2))
            FremdTexte(CConst.TEXTMELDUNGUFWERTKOMBIIADDOPPELRAHMENFIB, gsUfWertFehlerTexte(3))
            FremdTexte(CConst.TEXTMELDUNGUFWERTKOMBIIADDOPPELRAHMENFLG, gsUfWertFehlerTexte(4))
            FremdTexte(CConst.TEXTMELDUNGUFWERTKOMBIIAPAKETFLG, gsUfWertFehlerTexte(5))
            FremdTexte(CConst.TEXTMELDUNGUFWERTKOMBIIAPAKETFIB, gsUfWertFehlerTexte(6))
            FremdTexte(CConst.TEXTMELDUNGUFWERTKOMBIIAPAKETRIEGELFIBFLG, gsUfWertFehlerTexte(7))
            FremdTexte(CConst.TEXTMELDUNGUFWERTKOMBIIASTULPFLG, gsUfWertFehlerTexte(8))
            FremdTexte(CConst.TEXTMELDUNGUFWERTKOMBIIAPERFORIERSPROSSE, gsUfWertFehlerTexte(9))
            FremdTexte(CConst.TEXTMELDUNGUFWERTKOMBIIAPERFORIERTRENNCLIPS, gsUfWertFehlerTexte(10))
            FremdTexte(CConst.TEXTMELDUNGUFWERTKOMBIIAKASSETTENDOPPELRAHMEN, gsUfWertFehlerTexte(11))
            Call FuellenText(ptText,"ERFASSNG.T5010", False)
            For iZeile = 1 To 5
                iPos = InStr(ptText(1).text(iZeile).Value, "#") - 1
                If iPos > 0 Then gsUfWertFehlerTexte(iZeile + 11) = RTrim(Left(ptText(1).text(iZeile).Value, iPos))
            Next iZeile
		End If
		
		csFehlerzeile = iFehlerzeile_ALT
		
	End Sub
	
	''' <summary>
	''' Resets the Holz caches only when flag 1 was set by the Holz stamp reader. The counters
	''' shrink to a single zeroed entry, and the system and profile caches shrink to two entries.
	''' The flag itself is left set.
	''' </summary>
	Public Sub InitialisiereHolzCache()
		
		Dim iFehlerzeile_ALT As Integer = csFehlerzeile
		csFehlerzeile = 6401050
		
		'Wenn Grunddaten neu, dann auch Cache neu aufsetzen
		If gtVerglGrdDat.bStammdatenInitialisieren(1) Then
			ReDim gtZaehlerErfHC(0)
			Initialize(gtZaehlerErfHC)
			gtZaehlerErfHC(0).iZusSystem = 0
			gtZaehlerErfHC(0).iZusProfil = 0
			
			ReDim gtZusSystemHC(1)
			Initialize(gtZusSystemHC)
			ReDim gtZusProfHC(1)
			Initialize(gtZusProfHC)
		End If
		
		csFehlerzeile = iFehlerzeile_ALT
		
	End Sub
	
	''' <summary>
	''' For each field group, checks whether its door filling belongs to another document or
	''' position. If so, it asks the producer's web service to copy the filling under new keys. On
	''' success, the filling object is rebound to the current document, bProgrammAenderung is set,
	''' and bit 128 of gstatus is set.
	''' </summary>
	Sub FertigfuellungAufIdentitaetPruefen()
		Dim iOld_Fehlerzeile As Integer = csFehlerzeile
		csFehlerzeile = 6401052
		
		Dim iABgrupp As Short
		Dim iFuellungsObj As Short
		Dim iFuellungsFLG As Short
		Dim bInsert As Boolean
		Dim sGUIDNeu As String = String.Empty
		Dim sPositionNeu As String = String.Empty
		
		For iABgrupp = 1 To BSz.feldueb
			
			' Only groups whose kz character code is below &H5A and whose anzsch(1) equals 1 are
			' considered.
			If Asc_C(BSfeldueb(iABgrupp).kz) < &H5A AndAlso BSfeldupd(iABgrupp).anzsch(1) = 1 Then
				
				If BSfeldueb(iABgrupp).gptr(1) > 0 Then ' erste AB-Gruppe hat einen Füllungsanteil
					If BSglasupd(BSfeldueb(iABgrupp).gptr(1)).bHatTuerFuellung Then
						' Belegkopf.bHatTuerfuellung = TRUE bedeutet, diese GS-Gruppe hat Tür- und Fertigfüllung
						
						iFuellungsObj = FLLG_SucheTuerFuellungsObjekt(CStr(BSfeldueb(iABgrupp).ebene) & CStr(BSfeldueb(iABgrupp).rang))
						
						' The filling object was found with a key made by joining ebene and rang
						' as strings, so 1 and 2 give "12". A copy is needed when document type,
						' document number or position differs from the current one.
						If BSfuellobj(iFuellungsObj).sBelegArt <> gtDaten67.sBelegArt Or BSfuellobj(iFuellungsObj).sBelegNr <> gtDaten67.sBelegNr Or BSfuellobj(iFuellungsObj).sPosNr <> CSaftmerk.posnr Then
							
							iFuellungsFLG = FLLG_SucheTuerFuellungsFeld(CStr(BSfeldueb(iABgrupp).ebene) & CStr(BSfeldueb(iABgrupp).rang))
							
							' Two fresh GUIDs become the new transaction key and position. They
							' are written back only if the copy succeeds.
							sGUIDNeu = Guid.NewGuid.ToString
							sPositionNeu = Guid.NewGuid.ToString
							bInsert = False
							
							' UCase makes the producer match case-insensitive. An unmatched
							' producer leaves bInsert False, so nothing is changed.
							Select Case UCase(BSfuellobj(iFuellungsObj).sProduzent)
								
								Case "NORVIVEX"
									bInsert = WebNorvivex.ROD_CopyFF(BSfuellobj(iFuellungsObj).sToken, BSfuellobj(iFuellungsObj).sTransKey, BSfuellflg(iFuellungsFLG).sPos, sGUIDNeu, sPositionNeu)
								Case "DORMENIA"
									bInsert = WebDormenia.DORMENIA_CopyFF(BSfuellobj(iFuellungsObj).sTransKey, BSfuellflg(iFuellungsFLG).sPos, sGUIDNeu, sPositionNeu)
								Case "DPI"
									bInsert = WebDpi.DPI_CopyFF(BSfuellobj(iFuellungsObj).sToken, BSfuellobj(iFuellungsObj).sTransKey, BSfuellflg(iFuellungsFLG).sPos, sGUIDNeu, sPositionNeu)
								Case "TORVAVIK"
									bInsert = WebTorvavik.TORVAVIK_CopyFF(BSfuellobj(iFuellungsObj).sToken, BSfuellobj(iFuellungsObj).sTransKey, BSfuellflg(iFuellungsFLG).sPos, sGUIDNeu, sPositionNeu)
									
							End Select
							
							If bInsert Then
								
								BSfuellobj(iFuellungsObj).sTransKey = sGUIDNeu
								
								BSfuellobj(iFuellungsObj).sBelegArt = gtDaten67.sBelegArt
								BSfuellobj(iFuellungsObj).sBelegNr = gtDaten67.sBelegNr
								BSfuellobj(iFuellungsObj).sPosNr = CSaftmerk.posnr
								
								BSfuellflg(iFuellungsFLG).sPos = sPositionNeu
								
								gtSchalter.bProgrammAenderung = True
								
								With CSaftmerk
									ALLG_SetzeBit(.gstatus, 128, 1)
								End With
								
							End If
						End If
						
					End If
				End If
			End If
		Next iABgrupp
		
		csFehlerzeile = iOld_Fehlerzeile
	End Sub
	
	''' <summary>
	''' Linear search of SSKwindzone entries 1 to SSKz.iWindZone for the first sKennung equal to
	''' sWindlastKennung. It stores that entry's index, for example 3 when the third entry matches.
	''' The zone stays 0 when nothing matches or the list is empty.
	''' </summary>
	Sub WindzoneZuordnen()
		
		Dim iOld_Fehlerzeile As Integer = csFehlerzeile
		csFehlerzeile = 6401054
		
		Dim iZone As Short
		
		gtSpezDat.iWindZone = 0
		
		For iZone = 1 To SSKz.iWindZone
			If SSKwindzone(iZone).sKennung = gtSpezDat.sWindlastKennung Then
				gtSpezDat.iWindZone = iZone
				Exit For
			End If
		Next 
		
		csFehlerzeile = iOld_Fehlerzeile
		
	End Sub
	
End Module
