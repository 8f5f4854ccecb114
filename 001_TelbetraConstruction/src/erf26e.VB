Imports Telbetra.Construction.Text
Imports Telbetra.Construction.Types

Public Module erf26e
   Private Const klModul As Short = 6403
   Private Const klModulID As Integer = klModul * 1000
   Private Const kyFormelGSGS As Short = 1
   Private Const kyFormelSDwSZs As Short = 2
   Private Const kyFormelSZwSDs As Short = 3
   Private Const kyFormelSZwSZs As Short = 4

   ' -----------------------------------------------------------------------------
   ' BGLL_AnschlussScheibe
   ' -----------------------------------------------------------------------------
   '  Aufgabe : naechstgelegene Glasseite einer anderen Scheibe mit Gegenkurs suchen
   ' -----------------------------------------------------------------------------
   Public Sub BGLL_AnschlussScheibe(ByRef psKurs As String, ByRef piPruefSnr As Short, ByRef piAktIdx As Short, ByRef piSnr As Short, ByRef piAnzOrd As Short, ByRef piOrdGlas() As Short)
      Dim iFehlerzeileAlt As Integer = csFehlerzeile
      csFehlerzeile = klModulID + 2
      Dim iGlas, iSeite, iStart, iAktIdx As Short
      Dim eX, eY, eMin, eAbst As Single
      Dim sGegenKurs As String = String.Empty

      If psKurs = "V" Then
         eX = BSglasseite(piPruefSnr).tKoord.ex
         eY = BSglasseite(piPruefSnr).tKoord.ey
      Else
         eX = BSglasseite(piPruefSnr).tKoord.ax
         eY = BSglasseite(piPruefSnr).tKoord.ay
      End If
      sGegenKurs = CStr((StringTools.Val(CStr(BSglasseite(piPruefSnr).sKurs)) + 4) Mod 8)
      eMin = 100000
      iAktIdx = piAktIdx
      For iGlas = 1 To piAnzOrd
         If iGlas <> iAktIdx Then
            iStart = BSglas(piOrdGlas(iGlas)).aptr
            iSeite = iStart
            Do
               If CStr(BSglasseite(iSeite).sKurs) = sGegenKurs And BSglasseite(iSeite).urseite = BSglasseite(piPruefSnr).urseite Then
                  If psKurs = "V" Then
                     eAbst = AbstandAnachB(eX, eY, BSglasseite(iSeite).tKoord.ax, BSglasseite(iSeite).tKoord.ay)
                  Else
                     eAbst = AbstandAnachB(eX, eY, BSglasseite(iSeite).tKoord.ex, BSglasseite(iSeite).tKoord.ey)
                  End If
                  If eAbst < eMin Then
                     eMin = eAbst
                     piAktIdx = iGlas
                     piSnr = iSeite
                  End If
               End If
               iSeite = BSglasseite(iSeite).wptr
            Loop While iSeite <> iStart
         End If
      Next
      If psKurs = "V" Then
         piSnr = VorgaengerGlasseite(piSnr)
      Else
         piSnr = BSglasseite(piSnr).wptr
      End If
      csFehlerzeile = iFehlerzeileAlt
   End Sub

   ' -----------------------------------------------------------------------------
   ' BGLL_Felder
   ' -----------------------------------------------------------------------------
   '  Aufgabe : Glasleistenfelder eines Feldes aus den Glasseiten bilden
   ' -----------------------------------------------------------------------------
   Public Sub BGLL_Felder(ByRef pbHolz As Boolean, ByRef piFeldNr As Short, ByRef pbVerbund As Boolean)
      Dim iIdxKreis, iGlasKreis As Short
      Dim iFehlerzeileAlt As Integer = csFehlerzeile
      csFehlerzeile = klModulID + 4
      Dim iNach, iIdx, iLauf, iVorg, iVg As Short
      Dim iAnzGlas As Short = 0
      Dim iAnzSeite, iStart As Short
      Dim bFertig, bNurKreis, bErste, bVerl As Boolean
      Dim iGlasNr(1) As Short

      If pbVerbund Then
         iVg = 2
      Else
         iVg = 1
      End If
      iStart = BSfeldueb(piFeldNr).gptr(iVg)
      iIdx = iStart
      If iStart > 0 Then
         Do
            iAnzGlas += 1
            ReDim Preserve iGlasNr(iAnzGlas)
            iGlasNr(iAnzGlas) = iIdx
            iIdx = BSglas(iIdx).wptr
         Loop While iIdx <> iStart
      End If
      If iAnzGlas = 0 Then
         csFehlerzeile = iFehlerzeileAlt
         Exit Sub
      End If

      Dim tSeite() As SeiteOhneTyp2
      If BSfeldueb(piFeldNr).anz = 1 Then
         ' Pruefen, ob nur ein Kreis vorliegt
         bErste = True
         bNurKreis = True
         For iLauf = 1 To iAnzGlas
            iStart = BSglas(iGlasNr(iLauf)).aptr
            iIdx = iStart
            Do
               If BSglasseite(iIdx).urseite > 5000 And Not GLAS_SprosseHolzAlu(pbHolz, iIdx) Then
                  bNurKreis = False
                  Exit For
               End If
               If BSglasseite(iIdx).urseite < 5000 Then
                  If bErste Then
                     iGlasKreis = iGlasNr(iLauf)
                     iIdxKreis = iIdx
                     bErste = False
                  End If
               End If
               iIdx = BSglasseite(iIdx).wptr
            Loop While iIdx <> iStart
         Next
         If bNurKreis Then
            BGLL_Felder_Kreis(pbVerbund, iIdxKreis, iGlasKreis)
            csFehlerzeile = iFehlerzeileAlt
            Exit Sub
         End If
      End If

      iAnzSeite = 0
      ReDim tSeite(1)
      Utility.Initialize(tSeite)
      For iLauf = 1 To iAnzGlas
         iStart = BSglas(iGlasNr(iLauf)).aptr
         iIdx = iStart
         Do
            If Not GLAS_SprosseHolzAlu(pbHolz, iIdx) Then
               iAnzSeite += 1
               ReDim Preserve tSeite(iAnzSeite)
               Utility.Initialize(tSeite)
               tSeite(iAnzSeite).iGlasNr = iGlasNr(iLauf)
               tSeite(iAnzSeite).iIdx = iIdx
               iVorg = VorgaengerGlasseite(iIdx)
               If GLAS_SprosseHolzAlu(pbHolz, iVorg) Then
                  tSeite(iAnzSeite).bOffen(1) = True
               End If
               iNach = BSglasseite(iIdx).wptr
               If GLAS_SprosseHolzAlu(pbHolz, iNach) Then
                  tSeite(iAnzSeite).bOffen(2) = True
               End If
            End If
            iIdx = BSglasseite(iIdx).wptr
         Loop While iIdx <> iStart
      Next

      Do
         bFertig = True
         For iLauf = 1 To iAnzSeite
            If Not tSeite(iLauf).bSperre And Not tSeite(iLauf).bOffen(1) Then
               bFertig = False
               iStart = iLauf
               Exit For
            End If
         Next
         If bFertig Then
            For iLauf = 1 To iAnzSeite
               If Not tSeite(iLauf).bSperre Then
                  bFertig = False
                  iStart = iLauf
                  Exit For
               End If
            Next
            If bFertig Then
               Exit Do
            End If
         End If
         iLauf = iStart
         BGLL_Felder_FeldHinzu(pbVerbund, tSeite(iLauf).iGlasNr)
         BGLL_Felder_SeiteHinzu(tSeite(iLauf).iIdx)
         tSeite(iLauf).bSperre = True
         BGLL_Felder_TeilHinzu(tSeite(iLauf).iGlasNr)
         Do
            If tSeite(iLauf).bOffen(2) Then
               iNach = BGLL_OffenesGegenStueck(iLauf, iAnzSeite, tSeite)
               If iNach = iStart Or iNach = 0 Then
                  Exit Do
               End If
               tSeite(iNach).bSperre = True
               bVerl = BGLL_VerlaengerteSprosse(tSeite(iNach).iIdx, tSeite(iLauf).iIdx)
               If BSglasseite(tSeite(iNach).iIdx).urseite = BSglasseite(tSeite(iLauf).iIdx).urseite Or bVerl Then
                  BGLL_Felder_TeilHinzu(tSeite(iNach).iGlasNr)
                  BSgllfelds(BSz.iGllfelds).tKoord.ex = BSglasseite(tSeite(iNach).iIdx).tKoord.ex
                  BSgllfelds(BSz.iGllfelds).tKoord.ey = BSglasseite(tSeite(iNach).iIdx).tKoord.ey
                  iLauf = iNach
               Else
                  iLauf = iNach
                  BGLL_Felder_SeiteHinzu(tSeite(iLauf).iIdx)
                  BGLL_Felder_TeilHinzu(tSeite(iLauf).iGlasNr)
               End If
            Else
               iNach = BSglasseite(tSeite(iLauf).iIdx).wptr
               iLauf = BGLL_IdxInSeite(iNach, iAnzSeite, tSeite)
               If iLauf = iStart Then
                  Exit Do
               End If
               BGLL_Felder_SeiteHinzu(tSeite(iLauf).iIdx)
               tSeite(iLauf).bSperre = True
               BGLL_Felder_TeilHinzu(tSeite(iLauf).iGlasNr)
            End If
         Loop
      Loop

      ' Zeiger auf Nachfolger und Vorgaenger setzen
      For iLauf = 1 To BSz.iGllfeld
         iStart = BSgllfeld(iLauf).iPtrSeite
         For iIdx = 1 To BSgllfeld(iLauf).iAnz
            If iIdx = BSgllfeld(iLauf).iAnz Then
               BSgllfelds(iStart + iIdx - 1).iWptr = iStart
            Else
               BSgllfelds(iStart + iIdx - 1).iWptr = iStart + iIdx
            End If
         Next
         For iIdx = 1 To BSgllfeld(iLauf).iAnz
            If iIdx = 1 Then
               BSgllfelds(iStart + iIdx - 1).iZptr = iStart + BSgllfeld(iLauf).iAnz - 1
            Else
               BSgllfelds(iStart + iIdx - 1).iZptr = iStart + iIdx - 2
            End If
         Next
      Next
      csFehlerzeile = iFehlerzeileAlt
   End Sub

   Public Sub BGLL_Felder_FeldHinzu(ByRef pbVerbund As Boolean, ByRef piGlasNr As Short)
      Dim iFehlerzeileAlt As Integer = csFehlerzeile
      csFehlerzeile = klModulID + 6
      BSz.iGllfeld += 1
      ReDim Preserve BSgllfeld(BSz.iGllfeld)
      Utility.Initialize(BSgllfeld)
      BSgllfeld(BSz.iGllfeld).iGlasNr = piGlasNr
      BSgllfeld(BSz.iGllfeld).iFeldNr = BSglas(piGlasNr).feldnr
      BSgllfeld(BSz.iGllfeld).bFib = (Asc_C(BSfeldueb(BSgllfeld(BSz.iGllfeld).iFeldNr).hz) And 64) > 0
      BSgllfeld(BSz.iGllfeld).bVerbund = pbVerbund
      BSgllfeld(BSz.iGllfeld).iPtrSeite = BSz.iGllfelds + 1
      BSgllfeld(BSz.iGllfeld).iAnz = 0
      csFehlerzeile = iFehlerzeileAlt
   End Sub

   Public Sub BGLL_Felder_Kreis(ByRef pbVerbund As Boolean, ByRef piIdx As Short, ByRef piGlasNr As Short)
      Dim iFehlerzeileAlt As Integer = csFehlerzeile
      csFehlerzeile = klModulID + 8
      BSz.iGllfeld = 1
      ReDim Preserve BSgllfeld(BSz.iGllfeld)
      Utility.Initialize(BSgllfeld)
      BSgllfeld(BSz.iGllfeld).iGlasNr = piGlasNr
      BSgllfeld(BSz.iGllfeld).iFeldNr = BSglas(piGlasNr).feldnr
      BSgllfeld(BSz.iGllfeld).bFib = (Asc_C(BSfeldueb(BSgllfeld(BSz.iGllfeld).iFeldNr).hz) And 64) > 0
      BSgllfeld(BSz.iGllfeld).bVerbund = pbVerbund
      BSgllfeld(BSz.iGllfeld).iPtrSeite = 1
      BSgllfeld(BSz.iGllfeld).iAnz = 1
      BSz.iGllfelds = 1
      ReDim Preserve BSgllfelds(BSz.iGllfelds)
      Utility.Initialize(BSgllfelds)
      BSgllfelds(BSz.iGllfelds).sTyp = "k"c
      BSgllfelds(BSz.iGllfelds).sKurs = "9"c
      BSgllfelds(BSz.iGllfelds).tKoord.ax = BSbogen(BSglasseite(piIdx).bptr).mpx - BSbogen(BSglasseite(piIdx).bptr).radius
      BSgllfelds(BSz.iGllfelds).tKoord.ay = BSbogen(BSglasseite(piIdx).bptr).mpy
      BSgllfelds(BSz.iGllfelds).tKoord.ex = BSbogen(BSglasseite(piIdx).bptr).mpx + BSbogen(BSglasseite(piIdx).bptr).radius
      BSgllfelds(BSz.iGllfelds).tKoord.ey = BSgllfelds(BSz.iGllfelds).tKoord.ay
      BSgllfelds(BSz.iGllfelds).iPtr = BSglasseite(piIdx).bptr
      BSgllfelds(BSz.iGllfelds).iUrSeite = BSglasseite(piIdx).urseite
      BSgllfelds(BSz.iGllfelds).iWptr = 1
      BSgllfelds(BSz.iGllfelds).iZptr = 1
      BSz.iGllfeldsteil = 1
      ReDim Preserve BSgllfeldsteil(BSz.iGllfeldsteil)
      Utility.Initialize(BSgllfeldsteil)
      BSgllfeldsteil(BSz.iGllfeldsteil).iGlasNr = piGlasNr
      BSgllfeldsteil(BSz.iGllfeldsteil).iIdxGllfelds = BSz.iGllfelds
      csFehlerzeile = iFehlerzeileAlt
   End Sub

   Public Sub BGLL_Felder_SeiteHinzu(ByRef piIdx As Short)
      Dim iFehlerzeileAlt As Integer = csFehlerzeile
      csFehlerzeile = klModulID + 10
      BSz.iGllfelds += 1
      ReDim Preserve BSgllfelds(BSz.iGllfelds)
      Utility.Initialize(BSgllfelds)
      BSgllfelds(BSz.iGllfelds).sTyp = BSglasseite(piIdx).typ
      BSgllfelds(BSz.iGllfelds).sKurs = BSglasseite(piIdx).sKurs
      If BSgllfelds(BSz.iGllfelds).sTyp = "k" And BSgllfelds(BSz.iGllfelds).sKurs <> "9" Then
         BSgllfelds(BSz.iGllfelds).sTyp = "i"c
      End If
      BSgllfelds(BSz.iGllfelds).tKoord = BSglasseite(piIdx).tKoord.Clone()
      BSgllfelds(BSz.iGllfelds).iPtr = BSglasseite(piIdx).bptr
      If BSgllfelds(BSz.iGllfelds).iPtr > 0 Then
         Dim iBogen As Short
         iBogen = BOG_zeigerholen(0)
         BSgllfelds(BSz.iGllfelds).iPtr = iBogen
         BSbogen(iBogen) = BSbogen(BSglasseite(piIdx).bptr).Clone()
      End If
      BSgllfelds(BSz.iGllfelds).iUrSeite = BSglasseite(piIdx).urseite
      BSgllfeld(BSz.iGllfeld).iAnz += 1
      csFehlerzeile = iFehlerzeileAlt
   End Sub

   Public Sub BGLL_Felder_TeilHinzu(ByRef piGlasNr As Short)
      Dim iFehlerzeileAlt As Integer = csFehlerzeile
      csFehlerzeile = klModulID + 12
      BSz.iGllfeldsteil += 1
      ReDim Preserve BSgllfeldsteil(BSz.iGllfeldsteil)
      Utility.Initialize(BSgllfeldsteil)
      BSgllfeldsteil(BSz.iGllfeldsteil).iGlasNr = piGlasNr
      BSgllfeldsteil(BSz.iGllfeldsteil).iIdxGllfelds = BSz.iGllfelds
      csFehlerzeile = iFehlerzeileAlt
   End Sub

   ' -----------------------------------------------------------------------------
   ' BGLL_Gesamt
   ' -----------------------------------------------------------------------------
   '  Aufgabe : alle Glasleisten neu bestimmen
   '  Ergebnis: pbNeueGlasDicke - True, wenn sich eine Glasdicke geaendert hat
   ' -----------------------------------------------------------------------------
   Public Sub BGLL_Gesamt(Optional ByRef pbNeueGlasDicke As Boolean = False)
      Dim iFehlerzeileAlt As Integer = csFehlerzeile
      csFehlerzeile = klModulID + 14
      pbNeueGlasDicke = False
      Dim iLauf, iObergrenze As Short
      Dim bHolz As Boolean = CSaftmerk.material.IsWoodOrWoodAluminum
      Dim eDickeAlt(1) As Single

      If BSz.iGllfelds > 0 Then
         iObergrenze = UBound(BSgllfelds, 1)
         If BSz.iGllfelds > iObergrenze Then
            BSz.iGllfelds = iObergrenze
         End If
         ReDim eDickeAlt(BSz.iGllfelds)
         For iLauf = 1 To BSz.iGllfelds
            eDickeAlt(iLauf) = BSgllfelds(iLauf).eGlasdicke
         Next
      End If
      BSz.iGllfeld = 0
      ReDim BSgllfeld(1)
      Utility.Initialize(BSgllfeld)
      BSz.iGllfelds = 0
      ReDim BSgllfelds(1)
      Utility.Initialize(BSgllfelds)
      BSz.iGllfeldsteil = 0
      ReDim BSgllfeldsteil(1)
      Utility.Initialize(BSgllfeldsteil)
      BSz.iAnlGll = 0
      ReDim BSanlGebGll(1)
      Utility.Initialize(BSanlGebGll)

      ALLG_SetzeHoleSchalterBldeinleger(1, False)
      For iLauf = 1 To BSz.feldueb
         BGLL_Felder(bHolz, iLauf, False)
         If Asc_C(BSfeldueb(iLauf).kz) > 90 Then
            BGLL_Felder(bHolz, iLauf, True)
         End If
      Next
      BGLL_Klickbereich()
      BGLL_GlasdickeVgltab(bHolz)
      If xiFehlanz > 0 Then
         ALLG_FEHL_auswerten(0)
      End If
      BGLL_GlasLeisten(bHolz)
      ALLG_SetzeHoleSchalterBldeinleger(2, True)
      If BSz.glas > 0 Then
         BGLL_GlasBereiche()
      End If
      If SPR_GlasteilendeSprossenDa(bHolz) AndAlso UBound(eDickeAlt, 1) = BSz.iGllfelds Then
         For iLauf = 1 To BSz.iGllfelds
            If eDickeAlt(iLauf) <> BSgllfelds(iLauf).eGlasdicke Then
               pbNeueGlasDicke = True
               Exit For
            End If
         Next
      End If
      If bHolz Then
         BGLL_AnliegendeGebogeneGlasleisten()
      End If
      csFehlerzeile = iFehlerzeileAlt
   End Sub

   ' -----------------------------------------------------------------------------
   ' BGLL_GlasdickeVgltab
   ' -----------------------------------------------------------------------------
   '  Aufgabe : Glasdicke, Profil und Verglasungstabelle je Glasleistenseite
   ' -----------------------------------------------------------------------------
   Public Sub BGLL_GlasdickeVgltab(ByRef pbHolz As Boolean)
      Dim iFehlerzeileAlt As Integer = csFehlerzeile
      csFehlerzeile = klModulID + 16
      Dim iSeite, iTeil, iAnz, iFuPtr, iPtrProfil, iFeldNr, iIdxFalzKz, iGlasNr, iKennIdx, iIdxVar As Short
      Dim bVerbund, bFib, bLinksOben As Boolean
      Dim ySperreLose As Byte
      Dim eMaxDicke, eDicke As Single
      Dim sProfNr As String = String.Empty
      Dim iGlaeser(1) As Short

      For iSeite = 1 To BSz.iGllfelds
         ReDim iGlaeser(1)
         iAnz = 0
         For iTeil = 1 To BSz.iGllfeldsteil
            If BSgllfeldsteil(iTeil).iIdxGllfelds = iSeite Then
               iAnz += 1
               ReDim Preserve iGlaeser(iAnz)
               iGlaeser(iAnz) = BSgllfeldsteil(iTeil).iGlasNr
            End If
         Next
         eMaxDicke = 0
         If iAnz > 0 Then
            iGlasNr = iGlaeser(1)
         End If
         For iTeil = 1 To iAnz
            iFuPtr = BSglasupd(iGlaeser(iTeil)).fuptr
            If iFuPtr > 0 Then
               eDicke = FLLG_HoleGlasDicke(BSglas(iGlaeser(iTeil)).feldnr, iFuPtr, True)
               If eDicke > eMaxDicke Then
                  eMaxDicke = eDicke
                  iGlasNr = iGlaeser(iTeil)
               End If
            End If
         Next
         BSgllfelds(iSeite).eGlasdicke = eMaxDicke
         BSgllfelds(iSeite).iGlasNr = iGlasNr
         BSgllfelds(iSeite).iKennNr = BSgllfelds(iSeite).iUrSeite
         iFeldNr = BSglas(iGlaeser(1)).feldnr
         bVerbund = (Asc_C(BSglas(iGlaeser(1)).kz) And 64) > 0
         bFib = (Asc_C(BSfeldueb(iFeldNr).hz) And 64) > 0
         bLinksOben = ALLG_LinksOben(BSgllfelds(iSeite).sKurs.ToString(), BSgllfelds(iSeite).tKoord, 0, False)
         GLAS_ProfilSeite(pbHolz, bFib, iFeldNr, bVerbund, BSgllfelds(iSeite).iKennNr, bLinksOben, sProfNr, iPtrProfil, iIdxFalzKz, 0, ySperreLose, BSgllfelds(iSeite).iKennNrLSE)
         If pbHolz Then
            iKennIdx = Math.Abs(BSgllfelds(iSeite).iUrSeite)
            If iKennIdx > 5000 Then
               If (Asc_C(HSspr(iKennIdx - 5000).kz) And 128) = 128 Then
                  iIdxVar = 2
               Else
                  iIdxVar = 1
               End If
            End If
            BSgllfelds(iSeite).iPtrProfil = STD_ProfilHolz(bFib, iFeldNr, bVerbund, sProfNr, iPtrProfil, BSgllfelds(iSeite).eGlasdicke, False, iKennIdx, iIdxVar)
            BSfeldueb(iFeldNr).iPtrVgltab = gtProfilSeite(BSgllfelds(iSeite).iPtrProfil).iPtrVgltab
         Else
            BSgllfelds(iSeite).iPtrProfil = STD_ProfilKunst(bFib, iFeldNr, bVerbund, bLinksOben, BSgllfelds(iSeite).iKennNr, iPtrProfil, iIdxFalzKz, BSgllfelds(iSeite).iUrSeite, ySperreLose)
            BSfeldueb(iFeldNr).iPtrVgltab = SSKvgseite(BSgllfelds(iSeite).iPtrProfil).iPtrVgTab
         End If
      Next
      csFehlerzeile = iFehlerzeileAlt
   End Sub

   ' -----------------------------------------------------------------------------
   ' BGLL_GlasLeisten
   ' -----------------------------------------------------------------------------
   '  Aufgabe : Glasleisten aussen, innen und Eckverbindungen bestimmen
   ' -----------------------------------------------------------------------------
   Public Sub BGLL_GlasLeisten(ByRef pbHolz As Boolean)
      Dim iFehlerzeileAlt As Integer = csFehlerzeile
      csFehlerzeile = klModulID + 18
      Dim iLauf, iGll, iMaxBogen As Short
      Dim iBitFehler(3) As Short
      iBitFehler(1) = 3
      iBitFehler(2) = 12
      iBitFehler(3) = 48

      If pbHolz Then
         gtSpezDat.iAnzGll = 2
      Else
         gtSpezDat.iAnzGll = 3
      End If
      iMaxBogen = UBound(BSbogen, 1)
      For iLauf = 1 To CShort(Minimum(BSz.iGllseite, UBound(BSglasleiste, 1)))
         For iGll = 1 To gtSpezDat.iAnzGll
            If BSglasleiste(iLauf).iPtr(iGll) > 0 AndAlso BSglasleiste(iLauf).iPtr(iGll) <= iMaxBogen Then
               BSbogen(BSglasleiste(iLauf).iPtr(iGll)).kz = "F"c
            End If
         Next
      Next
      BGLL_GlasLeisten_Aussen(pbHolz)
      For iLauf = 1 To BSz.iGllfeld
         If (Asc_C(BSgllfeld(iLauf).sKz) And 1) = 0 Then
            For iGll = 1 To gtSpezDat.iAnzGll
               BGLL_GlasLeisten_AussenKorrektur(iGll, iLauf)
            Next
         End If
      Next
      For iLauf = 1 To gtSpezDat.iAnzGll
         BGLL_GlasLeisten_Innen(iLauf)
      Next
      For iLauf = 1 To BSz.iGllfeld
         If (Asc_C(BSgllfeld(iLauf).sKz) And 1) = 0 Then
            For iGll = 1 To gtSpezDat.iAnzGll
               BGLL_GlasLeisten_InnenKorrektur(iGll, iLauf)
            Next
         End If
      Next
      For iLauf = 1 To BSz.iGllfeld
         If (Asc_C(BSgllfeld(iLauf).sKz) And 1) > 0 Then
            If (Asc_C(CSaftmerk.aktion) And 6) = 0 And BSz.feldueb > 0 Then
               ALLG_FEHL_aufnehmen(2, 400, 0, String.Empty, 579, False)
               ALLG_FEHL_auswerten(0)
            End If
            Exit For
         End If
      Next
      If BSz.iGllseite > 1 Then
         BGLL_GlasLeisten_Ofw()
         For iLauf = 1 To BSz.iGllfeld
            If (Asc_C(BSgllfeld(iLauf).sKz) And 1) = 0 Then
               For iGll = 1 To gtSpezDat.iAnzGll
                  BGLL_GlasLeisten_EckVb(pbHolz, iGll, iLauf)
               Next
            End If
         Next
      End If
      If xiProgramm = 1 Then
         For iGll = 1 To gtSpezDat.iAnzGll
            For iLauf = 1 To BSz.iGllseite
               If (Asc_C(BSglasleiste(iLauf).sJz) And iBitFehler(iGll)) > 0 Then
                  ALLG_FEHL_aufnehmen(2, 410, 0, Str(iGll), 565, False)
                  ALLG_FEHL_auswerten(0)
                  Exit For
               End If
            Next
         Next
      End If
      csFehlerzeile = iFehlerzeileAlt
   End Sub

   Public Sub BGLL_GlasLeisten_Aussen(ByRef pbHolz As Boolean)
      Dim iFehlerzeileAlt As Integer = csFehlerzeile
      csFehlerzeile = klModulID + 20
      Dim iGll, iSeite, iFeld, iNach, iUrSeite, iIdxVar, iStart, iErgebnis, iAnzSchnitt As Short
      Dim iSchnittArt(2) As Short
      Dim eAbzug, eAbzugNach, eEinstGll, eKorrDicke As Single
      Dim eSchnittX(3) As Single
      Dim eSchnittY(3) As Single

      BSz.iGllseite = BSz.iGllfelds
      If BSz.iGllseite > 0 Then
         ReDim BSglasleiste(BSz.iGllseite)
         Utility.Initialize(BSglasleiste)
      End If
      For iSeite = 1 To BSz.iGllfelds
         BSglasleiste(iSeite).iSnr = iSeite
         BSglasleiste(iSeite).iWptr = BSgllfelds(iSeite).iWptr
         BSglasleiste(iSeite).iZptr = BSgllfelds(iSeite).iZptr
         BSglasleiste(iSeite).sTyp = BSgllfelds(iSeite).sTyp
         BSglasleiste(iSeite).sKurs = BSgllfelds(iSeite).sKurs
         If CSaftmerk.bAluGlasDickeKorrektur Then
            Dim iFeldNr As Short = BSglas(BSgllfelds(iSeite).iGlasNr).feldnr
            iUrSeite = BSgllfelds(iSeite).iUrSeite
            If iUrSeite > 5000 Then
               If (Asc_C(HSspr(iUrSeite - 5000).kz) And 128) = 128 Then
                  iIdxVar = 2
               Else
                  iIdxVar = 1
               End If
            End If
            eKorrDicke = STDK_KorrekturGlasdickeBeiHolzAlu(iFeldNr, iUrSeite, iIdxVar, 0, True)
         End If
         For iGll = 1 To gtSpezDat.iAnzGll
            If pbHolz Then
               iErgebnis = STDH_VglTab(gtVergl(gtProfilSeite(BSgllfelds(iSeite).iPtrProfil).iPtrVgltab).sProfNr.Value, BSgllfelds(iSeite).eGlasdicke - eKorrDicke, True)
               BSglasleiste(iSeite).iStdPtr(iGll) = STD_GLAS_PtrAusVergl(2, iGll, gtProfilSeite(BSgllfelds(iSeite).iPtrProfil).iPtrVgltab, BSgllfelds(iSeite).eGlasdicke, eKorrDicke)
               If BSglasleiste(iSeite).iStdPtr(iGll) > 10000 AndAlso Not gtVergl(gtProfilSeite(BSgllfelds(iSeite).iPtrProfil).iPtrVgltab).bGlashalteUmlaufend AndAlso Not BGLL_GlasLeisten_Unten(iSeite) Then
                  BSglasleiste(iSeite).iStdPtr(iGll) = 0
               End If
               BSglasleiste(iSeite).iPtrDicht(iGll) = STD_GLAS_PtrAusVergl(1, iGll, gtProfilSeite(BSgllfelds(iSeite).iPtrProfil).iPtrVgltab, BSgllfelds(iSeite).eGlasdicke, eKorrDicke)
            Else
               BSglasleiste(iSeite).iStdPtr(iGll) = STDK_DatenAusVglTab(2, iGll, SSKvgseite(BSgllfelds(iSeite).iPtrProfil).iPtrVgTab, BSgllfelds(iSeite).eGlasdicke, True)
               BSglasleiste(iSeite).iPtrDicht(iGll) = STDK_DatenAusVglTab(1, iGll, SSKvgseite(BSgllfelds(iSeite).iPtrProfil).iPtrVgTab, BSgllfelds(iSeite).eGlasdicke, True)
            End If
            If BSglasleiste(iSeite).iStdPtr(iGll) > 0 Then
               If pbHolz Then
                  If BSglasleiste(iSeite).iStdPtr(iGll) > 10000 Then
                     BSglasleiste(iSeite).eBreite(iGll) = SSHgh(BSglasleiste(iSeite).iStdPtr(iGll) - 10000).eBreite
                  Else
                     BSglasleiste(iSeite).eBreite(iGll) = gtGlasLeiste(BSglasleiste(iSeite).iStdPtr(iGll)).eBreiteFertig
                  End If
               Else
                  BSglasleiste(iSeite).eBreite(iGll) = SSKgll(BSglasleiste(iSeite).iStdPtr(iGll)).eBreite
               End If
            End If
         Next
      Next

      For iGll = 1 To gtSpezDat.iAnzGll
         If BSz.iGllseite = 1 Then
            ' Kreis
            If pbHolz Then
               eAbzug = gtProfilSeite(BSgllfelds(1).iPtrProfil).eEinstGlas - gtProfilSeite(BSgllfelds(1).iPtrProfil).eEinstGlasleiste
               If iGll < 3 Then
                  BSglasleiste(1).eEinstGll(iGll) = gtProfilSeite(BSgllfelds(1).iPtrProfil).eEinstGlasleiste
               End If
            Else
               eAbzug = BGLL_GlasLeisten_Aussen_Abzug(iGll, 1, BSgllfelds(1).iPtrProfil, eEinstGll)
               If iGll < 3 Then
                  BSglasleiste(1).eEinstGll(iGll) = eEinstGll
               End If
            End If
            BSglasleiste(1).iPtr(iGll) = MBFL_neuerbogen(BSgllfelds(1).iPtr, eAbzug, "i")
            BSglasleiste(1).tAussen(iGll) = BSgllfelds(1).tKoord.Clone()
            BSglasleiste(1).tAussen(iGll).ax = BSgllfelds(1).tKoord.ax + eAbzug
            BSglasleiste(1).tAussen(iGll).ex = BSgllfelds(1).tKoord.ex - eAbzug
         Else
            For iFeld = 1 To BSz.iGllfeld
               iStart = BSgllfeld(iFeld).iPtrSeite
               iSeite = iStart
               Do
                  If pbHolz Then
                     If BSglasleiste(iSeite).iStdPtr(iGll) > 10000 Then
                        eEinstGll = SSHgh(BSglasleiste(iSeite).iStdPtr(iGll) - 10000).eEinstLp
                     Else
                        eEinstGll = gtProfilSeite(BSgllfelds(iSeite).iPtrProfil).eEinstGlasleiste
                     End If
                     eAbzug = gtProfilSeite(BSgllfelds(iSeite).iPtrProfil).eEinstGlas - eEinstGll
                     If iGll < 3 Then
                        BSglasleiste(iSeite).eEinstGll(iGll) = eEinstGll
                     End If
                  Else
                     eAbzug = BGLL_GlasLeisten_Aussen_Abzug(iGll, iSeite, BSgllfelds(iSeite).iPtrProfil, eEinstGll)
                     If iGll < 3 Then
                        BSglasleiste(iSeite).eEinstGll(iGll) = eEinstGll
                     End If
                  End If
                  iNach = BSgllfelds(iSeite).iWptr
                  If pbHolz Then
                     If BSglasleiste(iNach).iStdPtr(iGll) > 10000 Then
                        eEinstGll = SSHgh(BSglasleiste(iNach).iStdPtr(iGll) - 10000).eEinstLp
                     Else
                        eEinstGll = gtProfilSeite(BSgllfelds(iNach).iPtrProfil).eEinstGlasleiste
                     End If
                     eAbzugNach = gtProfilSeite(BSgllfelds(iNach).iPtrProfil).eEinstGlas - eEinstGll
                     If iGll < 3 Then
                        BSglasleiste(iNach).eEinstGll(iGll) = eEinstGll
                     End If
                  Else
                     eAbzugNach = BGLL_GlasLeisten_Aussen_Abzug(iGll, iNach, BSgllfelds(iNach).iPtrProfil, eEinstGll)
                     If iGll < 3 Then
                        BSglasleiste(iNach).eEinstGll(iGll) = eEinstGll
                     End If
                  End If
                  iErgebnis = Verschiebungsschnitt(" ", CStr(BSgllfelds(iSeite).sTyp), CStr(BSgllfelds(iSeite).sKurs), BSgllfelds(iSeite).tKoord, BSgllfelds(iSeite).iPtr, eAbzug, CStr(BSgllfelds(iNach).sTyp), CStr(BSgllfelds(iNach).sKurs), BSgllfelds(iNach).tKoord, BSgllfelds(iNach).iPtr, eAbzugNach, 0, eSchnittX, eSchnittY, iAnzSchnitt, iSchnittArt)
                  eSchnittX(1) = ALLG_Runden(eSchnittX(1), 3)
                  eSchnittY(1) = ALLG_Runden(eSchnittY(1), 3)
                  If iErgebnis = 1 Then
                     BSglasleiste(iSeite).tAussen(iGll).ex = eSchnittX(1)
                     BSglasleiste(iSeite).tAussen(iGll).ey = eSchnittY(1)
                     BSglasleiste(iNach).tAussen(iGll).ax = eSchnittX(1)
                     BSglasleiste(iNach).tAussen(iGll).ay = eSchnittY(1)
                  Else
                     ALLG_SetzeBit(BSgllfeld(iFeld).sKz, 1, 1)
                     Exit Do
                  End If
                  If BSgllfelds(iSeite).sTyp <> "l" Then
                     BSglasleiste(iSeite).iPtr(iGll) = MBFL_neuerbogen(BSgllfelds(iSeite).iPtr, eAbzug, BSgllfelds(iSeite).sTyp.ToString())
                  End If
                  iSeite = iNach
               Loop While iSeite <> iStart
            Next
         End If
      Next
      csFehlerzeile = iFehlerzeileAlt
   End Sub

   Public Function BGLL_GlasLeisten_Aussen_Abzug(ByRef piWas As Short, ByRef piIdx As Short, ByRef piPtrProfil As Short, ByRef peEinstGll As Single) As Single
      Dim iFehlerzeileAlt As Integer = csFehlerzeile
      csFehlerzeile = klModulID + 22
      Dim iIdxL As Short
      Dim eAbzug As Single

      If SSKvgseite(piPtrProfil).bRedGlasEinstand Then
         eAbzug = SSKhpfakz(SSKhp(SSKhpv(SSKvgseite(piPtrProfil).iPtrHp).iPtrHP).iPtrFalzKz(SSKvgseite(piPtrProfil).iIdxFalzKz)).eVgGlasRed
      Else
         eAbzug = SSKhpfakz(SSKhp(SSKhpv(SSKvgseite(piPtrProfil).iPtrHp).iPtrHP).iPtrFalzKz(SSKvgseite(piPtrProfil).iIdxFalzKz)).eVgGlas
      End If
      If piWas = 3 Then
         iIdxL = 1
      Else
         iIdxL = piWas
      End If
      Dim eEinstGll As Single = SSKhpfakz(SSKhp(SSKhpv(SSKvgseite(piPtrProfil).iPtrHp).iPtrHP).iPtrFalzKz(SSKvgseite(piPtrProfil).iIdxFalzKz)).eVgGlasL(iIdxL)
      eAbzug -= eEinstGll
      Select Case piWas
         Case 1
            If BSglasleiste(piIdx).iStdPtr(3) > 0 Then
               eAbzug += SSKgll(BSglasleiste(piIdx).iStdPtr(3)).eKorrGlasL
               eEinstGll -= SSKgll(BSglasleiste(piIdx).iStdPtr(3)).eKorrGlasL
            End If
         Case 3
            eAbzug = eAbzug - SSKgll(BSglasleiste(piIdx).iStdPtr(3)).eBreite + SSKgll(BSglasleiste(piIdx).iStdPtr(3)).eBrI
      End Select
      If BSglasleiste(piIdx).iStdPtr(3) > 0 Then
         eAbzug += SSKgll(BSglasleiste(piIdx).iStdPtr(3)).eKorrGlas
      End If
      peEinstGll = eEinstGll
      BGLL_GlasLeisten_Aussen_Abzug = eAbzug
      csFehlerzeile = iFehlerzeileAlt
   End Function

   Public Sub BGLL_GlasLeisten_AussenKorrektur(ByRef piIdx As Short, ByRef piFeldNr As Short)
      Dim iFehlerzeileAlt As Integer = csFehlerzeile
      csFehlerzeile = klModulID + 24
      Dim iNach, iSeite, iVor, iAnzSchnitt As Short
      Dim iSchnittArt(2) As Short
      Dim iStart, iErgebnis As Short
      Dim iBitAus(3) As Short
      Dim iBitKorr(3) As Short
      Dim bFertig As Boolean
      Dim eSchnittX(3) As Single
      Dim eSchnittY(3) As Single

      If BSz.iGllseite = 1 Then
         csFehlerzeile = iFehlerzeileAlt
         Exit Sub
      End If
      iBitKorr(1) = 1
      iBitKorr(2) = 2
      iBitKorr(3) = 4
      iBitAus(1) = 8
      iBitAus(2) = 16
      iBitAus(3) = 32
      iStart = BSgllfeld(piFeldNr).iPtrSeite
      Do
         bFertig = True
         iSeite = iStart
         If (Asc_C(BSglasleiste(iSeite).sKz) And iBitAus(piIdx)) > 0 Then
            iSeite = NachfolgerGlasleiste(iSeite, iBitAus(piIdx))
            iStart = iSeite
         End If
         Do
            If (Asc_C(BSglasleiste(iSeite).sKz) And iBitAus(piIdx)) = 0 Then
               If Richtungumgekehrt(BSgllfelds(iSeite).tKoord, BSglasleiste(iSeite).tAussen(piIdx), 1) Then
                  bFertig = False
                  ALLG_SetzeBit(BSglasleiste(iSeite).sKz, iBitAus(piIdx), 1)
                  ALLG_SetzeBit(BSglasleiste(iSeite).sKz, iBitKorr(piIdx), 1)
                  iNach = NachfolgerGlasleiste(iSeite, iBitAus(piIdx))
                  iVor = VorgaengerGlasleiste(iSeite, iBitAus(piIdx))
                  iErgebnis = Verschiebungsschnitt(" ", CStr(BSglasleiste(iVor).sTyp), CStr(BSglasleiste(iVor).sKurs), BSglasleiste(iVor).tAussen(piIdx), BSglasleiste(iVor).iPtr(piIdx), 0, CStr(BSglasleiste(iNach).sTyp), CStr(BSglasleiste(iNach).sKurs), BSglasleiste(iNach).tAussen(piIdx), BSglasleiste(iNach).iPtr(piIdx), 0, 0, eSchnittX, eSchnittY, iAnzSchnitt, iSchnittArt)
                  eSchnittX(1) = ALLG_Runden(eSchnittX(1), 3)
                  eSchnittY(1) = ALLG_Runden(eSchnittY(1), 3)
                  If iErgebnis = 1 Then
                     BSglasleiste(iVor).tAussen(piIdx).ex = eSchnittX(1)
                     BSglasleiste(iVor).tAussen(piIdx).ey = eSchnittY(1)
                     BSglasleiste(iNach).tAussen(piIdx).ax = eSchnittX(1)
                     BSglasleiste(iNach).tAussen(piIdx).ay = eSchnittY(1)
                     Exit Do
                  End If
                  ALLG_SetzeBit(BSgllfeld(piFeldNr).sKz, 1, 1)
                  csFehlerzeile = iFehlerzeileAlt
                  Exit Sub
               End If
            End If
            iSeite = NachfolgerGlasleiste(iSeite, iBitAus(piIdx))
         Loop While iSeite <> iStart
      Loop While Not bFertig
      csFehlerzeile = iFehlerzeileAlt
   End Sub

   ' -----------------------------------------------------------------------------
   ' BGLL_GlasLeisten_EckVb
   ' -----------------------------------------------------------------------------
   '  Aufgabe : Eckverbindungen der Glasleisten (Gehrung, Durchlauf, Kurz) bestimmen
   ' -----------------------------------------------------------------------------
   Public Sub BGLL_GlasLeisten_EckVb(ByRef pbHolz As Boolean, ByRef piIdx As Short, ByRef piFeldNr As Short)
      Dim iAnzSchnitt As Short
      Dim iFehlerzeileAlt As Integer = csFehlerzeile
      csFehlerzeile = klModulID + 26
      Dim iSeite, iLage, iDurchlauf As Short
      Dim iSchnittArt(2) As Short
      Dim iAnr, iFormel, iKzVb, iStart As Short
      Dim iBitAus(3) As Short
      Dim iBitFehler(3) As Short
      Dim bAluErst, bAluZweit, bSenkrecht As Boolean
      Dim eAbst(2) As Single
      Dim eSchnittX(3) As Single
      Dim eSchnittY(3) As Single
      Dim sSchnittwaag As String = String.Empty
      Dim sEckart As String = String.Empty
      Dim iAluFehler(BSz.iGllseite) As Integer

      iBitAus(1) = 1
      iBitAus(2) = 2
      iBitAus(3) = 4
      iBitFehler(1) = 3
      iBitFehler(2) = 12
      iBitFehler(3) = 48
      For iDurchlauf = 1 To 2
         bAluErst = CSaftmerk.material.IsAluminum And iDurchlauf = 1
         bAluZweit = CSaftmerk.material.IsAluminum And iDurchlauf = 2
         iStart = BSgllfeld(piFeldNr).iPtrSeite
         iSeite = iStart
         If (Asc_C(BSglasleiste(iSeite).sKz) And iBitAus(piIdx)) > 0 Then
            iSeite = NachfolgerGlasleiste(iSeite, iBitAus(piIdx))
            iStart = iSeite
         End If
         Do
            If (Asc_C(BSglasleiste(iSeite).sKz) And iBitAus(piIdx)) = 0 Then
               If pbHolz AndAlso BSglasleiste(iSeite).iStdPtr(piIdx) < 10000 Then
                  sSchnittwaag = Left(gtGlasLeiste(BSglasleiste(iSeite).iStdPtr(piIdx)).sSchnittwaag.ToString(), 1)
               End If
               For iLage = 1 To 2
                  If CSaftmerk.material.IsAluPlus Then
                     If BSglasleiste(iSeite).bOfw90(iLage) Then
                        iKzVb = 0
                     Else
                        iKzVb = 1
                     End If
                     iKzVb = SSKvorbeleg(1).iKzGllFormel(iKzVb)
                     BSglasleiste(iSeite).iEckVb(piIdx, iLage) = BGLL_EckverbindungHolen(iKzVb, iSeite, piIdx, iLage)
                     If BSglasleiste(iSeite).iEckVb(piIdx, iLage) = 0 Then
                        If SSKgll(BSglasleiste(iSeite).iStdPtr(piIdx)).iPtrFormel > 0 Then
                           BSglasleiste(iSeite).iEckVb(piIdx, iLage) = SSKgllf(SSKgll(BSglasleiste(iSeite).iStdPtr(piIdx)).iPtrFormel).iKz
                        Else
                           BSglasleiste(iSeite).iEckVb(piIdx, iLage) = 1
                        End If
                     End If
                  Else
                     iKzVb = 0
                  End If
                  If iLage = 1 Then
                     iAnr = VorgaengerGlasleiste(iSeite, iBitAus(piIdx))
                     bSenkrecht = ALLG_SeiteSenkrechtbzglSeite(BSglasleiste(iAnr).sTyp.ToString(), BSglasleiste(iAnr).sKurs.ToString(), BSglasleiste(iAnr).tAussen(piIdx), BSglasleiste(iSeite).sTyp.ToString(), BSglasleiste(iSeite).sKurs.ToString(), BSglasleiste(iSeite).tAussen(piIdx))
                     BSglasleiste(iSeite).bSenkrecht(iLage) = Not bSenkrecht
                  Else
                     iAnr = NachfolgerGlasleiste(iSeite, iBitAus(piIdx))
                     bSenkrecht = ALLG_SeiteSenkrechtbzglSeite(BSglasleiste(iSeite).sTyp.ToString(), BSglasleiste(iSeite).sKurs.ToString(), BSglasleiste(iSeite).tAussen(piIdx), BSglasleiste(iAnr).sTyp.ToString(), BSglasleiste(iAnr).sKurs.ToString(), BSglasleiste(iAnr).tAussen(piIdx))
                     BSglasleiste(iSeite).bSenkrecht(iLage) = bSenkrecht
                  End If
                  sEckart = String.Empty
                  If (iLage = 1 AndAlso bSenkrecht) OrElse (iLage = 2 AndAlso Not bSenkrecht) Then
                     ' waagerecht
                     If pbHolz Then
                        If BSglasleiste(iSeite).iStdPtr(piIdx) < 10000 Then
                           sEckart = StringTools.UCase(gtGlasLeiste(BSglasleiste(iSeite).iStdPtr(piIdx)).sLaengewaag.ToString())
                        End If
                     ElseIf bAluZweit And (iAluFehler(iSeite) And iLage) > 0 Then
                        sEckart = "GS"
                     Else
                        If CSaftmerk.material.IsAluPlus Then
                           iKzVb = BSglasleiste(iSeite).iEckVb(piIdx, iLage)
                        End If
                        iFormel = STDK_IdxGlasleisteFormel(SSKgll(BSglasleiste(iSeite).iStdPtr(piIdx)).iPtrFormel, iKzVb)
                        If SSKgllf(iFormel).iEckePtr > 0 AndAlso BSglasleiste(iSeite).iPtrGussEcke(piIdx, iLage - 1) = 0 Then
                           BSglasleiste(iSeite).iPtrGussEcke(piIdx, iLage - 1) = SSKgllf(iFormel).iEckePtr
                           BSglasleiste(iAnr).iPtrGussEcke(piIdx, 2 - iLage) = -1
                        End If
                        Select Case SSKgllf(iFormel).yFormel
                           Case kyFormelGSGS
                              sEckart = "GS"
                           Case kyFormelSDwSZs
                              sEckart = "SD"
                           Case kyFormelSZwSDs, kyFormelSZwSZs
                              sEckart = "SZ"
                        End Select
                     End If
                  Else
                     ' senkrecht
                     If pbHolz Then
                        If BSglasleiste(iSeite).iStdPtr(piIdx) < 10000 Then
                           sEckart = StringTools.UCase(gtGlasLeiste(BSglasleiste(iSeite).iStdPtr(piIdx)).sLaengesenk.ToString())
                        End If
                     ElseIf bAluZweit And (iAluFehler(iSeite) And iLage) > 0 Then
                        sEckart = "GS"
                     Else
                        If CSaftmerk.material.IsAluPlus Then
                           iKzVb = BSglasleiste(iSeite).iEckVb(piIdx, iLage)
                        End If
                        iFormel = STDK_IdxGlasleisteFormel(SSKgll(BSglasleiste(iSeite).iStdPtr(piIdx)).iPtrFormel, iKzVb)
                        If SSKgllf(iFormel).iEckePtr > 0 AndAlso BSglasleiste(iSeite).iPtrGussEcke(piIdx, iLage - 1) = 0 Then
                           BSglasleiste(iSeite).iPtrGussEcke(piIdx, iLage - 1) = SSKgllf(iFormel).iEckePtr
                           BSglasleiste(iAnr).iPtrGussEcke(piIdx, 2 - iLage) = -1
                        End If
                        Select Case SSKgllf(iFormel).yFormel
                           Case kyFormelGSGS
                              sEckart = "GS"
                           Case kyFormelSDwSZs, kyFormelSZwSZs
                              sEckart = "SZ"
                           Case kyFormelSZwSDs
                              sEckart = "SD"
                        End Select
                     End If
                  End If

                  If BSglasleiste(iSeite).iStdPtr(piIdx) > 10000 Or BSglasleiste(iAnr).iStdPtr(piIdx) > 10000 Then
                     If BSglasleiste(iSeite).iStdPtr(piIdx) > 10000 And BSglasleiste(iAnr).iStdPtr(piIdx) > 10000 Then
                        BSglasleiste(iSeite).sEckvb(piIdx, iLage) = CType("G", FixedString)
                        BSglasleiste(iSeite).bFalscheGehrung(piIdx) = True
                     ElseIf BSglasleiste(iSeite).iStdPtr(piIdx) > 10000 Then
                        BSglasleiste(iSeite).sEckvb(piIdx, iLage) = CType("D", FixedString)
                     Else
                        BSglasleiste(iSeite).sEckvb(piIdx, iLage) = CType("K", FixedString)
                     End If
                  ElseIf pbHolz And InStr("FG", sSchnittwaag) > 0 Or Not pbHolz And sEckart = "GS" Then
                     BSglasleiste(iSeite).sEckvb(piIdx, iLage) = CType("G", FixedString)
                     If pbHolz And sSchnittwaag = "F" Then
                        BSglasleiste(iSeite).bFalscheGehrung(piIdx) = True
                     End If
                  ElseIf pbHolz And sEckart <> "GP" Or Not pbHolz And sEckart = "SD" Then
                     BSglasleiste(iSeite).sEckvb(piIdx, iLage) = CType("D", FixedString)
                  Else
                     BSglasleiste(iSeite).sEckvb(piIdx, iLage) = CType("K", FixedString)
                  End If
               Next
            End If
            iSeite = NachfolgerGlasleiste(iSeite, iBitAus(piIdx))
         Loop While iSeite <> iStart

         If pbHolz Then
            ' Gehrung gegen Durchlauf wird Kurz
            iStart = BSgllfeld(piFeldNr).iPtrSeite
            iSeite = iStart
            If (Asc_C(BSglasleiste(iSeite).sKz) And iBitAus(piIdx)) > 0 Then
               iSeite = NachfolgerGlasleiste(iSeite, iBitAus(piIdx))
               iStart = iSeite
            End If
            Do
               If (Asc_C(BSglasleiste(iSeite).sKz) And iBitAus(piIdx)) = 0 Then
                  For iLage = 1 To 2
                     If iLage = 1 Then
                        iAnr = VorgaengerGlasleiste(iSeite, iBitAus(piIdx))
                     Else
                        iAnr = NachfolgerGlasleiste(iSeite, iBitAus(piIdx))
                     End If
                     If BSglasleiste(iSeite).sEckvb(piIdx, iLage) = CType("G", FixedString) And BSglasleiste(iAnr).sEckvb(piIdx, iLage) = CType("D", FixedString) Then
                        BSglasleiste(iSeite).sEckvb(piIdx, iLage) = CType("K", FixedString)
                     End If
                  Next
               End If
               iSeite = NachfolgerGlasleiste(iSeite, iBitAus(piIdx))
            Loop While iSeite <> iStart
         End If

         iStart = BSgllfeld(piFeldNr).iPtrSeite
         iSeite = iStart
         If (Asc_C(BSglasleiste(iSeite).sKz) And iBitAus(piIdx)) > 0 Then
            iSeite = NachfolgerGlasleiste(iSeite, iBitAus(piIdx))
            iStart = iSeite
         End If
         Do
            If (Asc_C(BSglasleiste(iSeite).sKz) And iBitAus(piIdx)) = 0 Then
               If piIdx = 1 Then
                  ALLG_SetzeBit(BSglasleiste(iSeite).sJz, iBitFehler(piIdx), 0)
               End If
               For iLage = 1 To 2
                  If iLage = 1 Then
                     iAnr = VorgaengerGlasleiste(iSeite, iBitAus(piIdx))
                  Else
                     iAnr = NachfolgerGlasleiste(iSeite, iBitAus(piIdx))
                  End If
                  If BSglasleiste(iSeite).sEckvb(piIdx, iLage) <> CType("G", FixedString) Then
                     If iLage = 1 Then
                        If BSglasleiste(iSeite).sEckvb(piIdx, iLage) = CType("D", FixedString) Then
                           If BSglasleiste(iSeite).bOfwGr180(1) Then
                              eAbst(1) = BSglasleiste(iAnr).eBreite(piIdx)
                              eAbst(2) = 0
                           Else
                              eAbst(1) = 0
                              eAbst(2) = BSglasleiste(iSeite).eBreite(piIdx)
                           End If
                        ElseIf BSglasleiste(iSeite).bOfwGr180(1) Then
                           eAbst(1) = 0
                           eAbst(2) = BSglasleiste(iSeite).eBreite(piIdx)
                        Else
                           eAbst(1) = BSglasleiste(iAnr).eBreite(piIdx)
                           eAbst(2) = 0
                        End If
                        If Verschiebungsschnitt(" ", CStr(BSglasleiste(iAnr).sTyp), CStr(BSglasleiste(iAnr).sKurs), BSglasleiste(iAnr).tAussen(piIdx), BSglasleiste(iAnr).iPtr(piIdx), eAbst(1), CStr(BSglasleiste(iSeite).sTyp), CStr(BSglasleiste(iSeite).sKurs), BSglasleiste(iSeite).tAussen(piIdx), BSglasleiste(iSeite).iPtr(piIdx), eAbst(2), 0, eSchnittX, eSchnittY, iAnzSchnitt, iSchnittArt) = 1 Then
                           BSglasleiste(iSeite).tVerb(piIdx).ax = ALLG_Runden(eSchnittX(1), 3)
                           BSglasleiste(iSeite).tVerb(piIdx).ay = ALLG_Runden(eSchnittY(1), 3)
                        ElseIf bAluErst Then
                           iAluFehler(iSeite) = iAluFehler(iSeite) Or 1
                           iAluFehler(iAnr) = iAluFehler(iAnr) Or 2
                        Else
                           ALLG_SetzeBit(BSglasleiste(iSeite).sJz, CInt(4 ^ (piIdx - 1)), 1)
                        End If
                     Else
                        If BSglasleiste(iSeite).sEckvb(piIdx, iLage) = CType("D", FixedString) Then
                           If BSglasleiste(iSeite).bOfwGr180(2) Then
                              eAbst(1) = 0
                              eAbst(2) = BSglasleiste(iAnr).eBreite(piIdx)
                           Else
                              eAbst(1) = BSglasleiste(iSeite).eBreite(piIdx)
                              eAbst(2) = 0
                           End If
                        ElseIf BSglasleiste(iSeite).bOfwGr180(2) Then
                           eAbst(1) = BSglasleiste(iSeite).eBreite(piIdx)
                           eAbst(2) = 0
                        Else
                           eAbst(1) = 0
                           eAbst(2) = BSglasleiste(iAnr).eBreite(piIdx)
                        End If
                        If Verschiebungsschnitt(" ", CStr(BSglasleiste(iSeite).sTyp), CStr(BSglasleiste(iSeite).sKurs), BSglasleiste(iSeite).tAussen(piIdx), BSglasleiste(iSeite).iPtr(piIdx), eAbst(1), CStr(BSglasleiste(iAnr).sTyp), CStr(BSglasleiste(iAnr).sKurs), BSglasleiste(iAnr).tAussen(piIdx), BSglasleiste(iAnr).iPtr(piIdx), eAbst(2), 0, eSchnittX, eSchnittY, iAnzSchnitt, iSchnittArt) = 1 Then
                           BSglasleiste(iSeite).tVerb(piIdx).ex = ALLG_Runden(eSchnittX(1), 3)
                           BSglasleiste(iSeite).tVerb(piIdx).ey = ALLG_Runden(eSchnittY(1), 3)
                        ElseIf bAluErst Then
                           iAluFehler(iSeite) = iAluFehler(iSeite) Or 2
                           iAluFehler(iAnr) = iAluFehler(iAnr) Or 1
                        Else
                           ALLG_SetzeBit(BSglasleiste(iSeite).sJz, CInt(2 * 4 ^ (piIdx - 1)), 1)
                        End If
                     End If
                  Else
                     BGLL_GlasLeisten_Gehrung(piIdx, iLage, iSeite, iAnr)
                  End If
               Next
            End If
            iSeite = NachfolgerGlasleiste(iSeite, iBitAus(piIdx))
         Loop While iSeite <> iStart
         If Not CSaftmerk.material.IsAluminum Then
            Exit For
         End If
      Next
      csFehlerzeile = iFehlerzeileAlt
   End Sub

   Public Sub BGLL_GlasLeisten_Gehrung(ByRef piIdxGll As Short, ByRef piLage As Short, ByRef piIdx As Short, ByRef piAnr As Short)
      Dim iFehlerzeileAlt As Integer = csFehlerzeile
      csFehlerzeile = klModulID + 28
      Dim iReihe(2) As Short
      Dim iAnzSchnitt As Short
      Dim iSchnittArt(2) As Short
      Dim bFalscheGehrung, bNachbar As Boolean
      Dim eSchnittX(3) As Single
      Dim eSchnittY(3) As Single
      Dim eAbst(2) As Single

      If BSglasleiste(piIdx).bFalscheGehrung(piIdxGll) And BSglasleiste(piAnr).bFalscheGehrung(piIdxGll) Then
         bFalscheGehrung = True
      End If
      If BSglasleiste(piIdx).eBreite(piIdxGll) = BSglasleiste(piAnr).eBreite(piIdxGll) Or bFalscheGehrung Then
         If BSglasleiste(piIdx).bOfwGr180(piLage) Then
            If piLage = 1 Then
               BSglasleiste(piIdx).tVerb(piIdxGll).ax = BSglasleiste(piIdx).tInnen(piIdxGll).ax
               BSglasleiste(piIdx).tVerb(piIdxGll).ay = BSglasleiste(piIdx).tInnen(piIdxGll).ay
            Else
               BSglasleiste(piIdx).tVerb(piIdxGll).ex = BSglasleiste(piIdx).tInnen(piIdxGll).ex
               BSglasleiste(piIdx).tVerb(piIdxGll).ey = BSglasleiste(piIdx).tInnen(piIdxGll).ey
            End If
         ElseIf piLage = 1 Then
            BSglasleiste(piIdx).tVerb(piIdxGll).ax = BSglasleiste(piIdx).tAussen(piIdxGll).ax
            BSglasleiste(piIdx).tVerb(piIdxGll).ay = BSglasleiste(piIdx).tAussen(piIdxGll).ay
         Else
            BSglasleiste(piIdx).tVerb(piIdxGll).ex = BSglasleiste(piIdx).tAussen(piIdxGll).ex
            BSglasleiste(piIdx).tVerb(piIdxGll).ey = BSglasleiste(piIdx).tAussen(piIdxGll).ey
         End If
         bNachbar = True
         If piLage = 1 Then
            If piAnr <> BSglasleiste(piIdx).iZptr Then
               bNachbar = False
            End If
         ElseIf piAnr <> BSglasleiste(piIdx).iWptr Then
            bNachbar = False
         End If
         If bNachbar Then
            csFehlerzeile = iFehlerzeileAlt
            Exit Sub
         End If
      End If
      If piLage = 1 Then
         iReihe(1) = piAnr
         iReihe(2) = piIdx
         If BSglasleiste(piIdx).bOfwGr180(piLage) Then
            eAbst(1) = BSglasleiste(iReihe(2)).eBreite(piIdxGll)
            eAbst(2) = eAbst(1)
         Else
            eAbst(1) = BSglasleiste(iReihe(1)).eBreite(piIdxGll) - BSglasleiste(iReihe(2)).eBreite(piIdxGll)
            eAbst(2) = 0
         End If
      Else
         iReihe(1) = piIdx
         iReihe(2) = piAnr
         If BSglasleiste(piIdx).bOfwGr180(piLage) Then
            eAbst(1) = BSglasleiste(iReihe(1)).eBreite(piIdxGll)
            eAbst(2) = eAbst(1)
         Else
            eAbst(1) = 0
            eAbst(2) = BSglasleiste(iReihe(2)).eBreite(piIdxGll) - BSglasleiste(iReihe(1)).eBreite(piIdxGll)
         End If
      End If
      Dim iErgebnis As Short
      iErgebnis = Verschiebungsschnitt(" ", CStr(BSglasleiste(iReihe(1)).sTyp), CStr(BSglasleiste(iReihe(1)).sKurs), BSglasleiste(iReihe(1)).tAussen(piIdxGll), BSglasleiste(iReihe(1)).iPtr(piIdxGll), eAbst(1), CStr(BSglasleiste(iReihe(2)).sTyp), CStr(BSglasleiste(iReihe(2)).sKurs), BSglasleiste(iReihe(2)).tAussen(piIdxGll), BSglasleiste(iReihe(2)).iPtr(piIdxGll), eAbst(2), 0, eSchnittX, eSchnittY, iAnzSchnitt, iSchnittArt)
      If iErgebnis = 1 Then
         If piLage = 1 Then
            BSglasleiste(piIdx).tVerb(piIdxGll).ax = ALLG_Runden(eSchnittX(1), 3)
            BSglasleiste(piIdx).tVerb(piIdxGll).ay = ALLG_Runden(eSchnittY(1), 3)
         Else
            BSglasleiste(piIdx).tVerb(piIdxGll).ex = ALLG_Runden(eSchnittX(1), 3)
            BSglasleiste(piIdx).tVerb(piIdxGll).ey = ALLG_Runden(eSchnittY(1), 3)
         End If
      Else
         ALLG_SetzeBit(BSglasleiste(piIdx).sJz, CInt(piLage * 4 ^ (piIdxGll - 1)), 1)
      End If
      csFehlerzeile = iFehlerzeileAlt
   End Sub

   Public Sub BGLL_GlasLeisten_Innen(ByRef piIdx As Short)
      Dim iFehlerzeileAlt As Integer = csFehlerzeile
      csFehlerzeile = klModulID + 30
      Dim iSeite, iFeld, iNach, iStart, iErgebnis, iAnzSchnitt As Short
      Dim iSchnittArt(2) As Short
      Dim iBitAus(3) As Short
      Dim eBreite, eBreiteNach As Single
      Dim eSchnittX(3) As Single
      Dim eSchnittY(3) As Single

      If BSz.iGllseite = 1 Then
         BSglasleiste(1).tInnen(piIdx) = BSglasleiste(1).tAussen(piIdx).Clone()
         BSglasleiste(1).tInnen(piIdx).ax = BSglasleiste(1).tAussen(piIdx).ax + BSglasleiste(1).eBreite(piIdx)
         BSglasleiste(1).tInnen(piIdx).ex = BSglasleiste(1).tAussen(piIdx).ex - BSglasleiste(1).eBreite(piIdx)
         csFehlerzeile = iFehlerzeileAlt
         Exit Sub
      End If
      iBitAus(1) = 8
      iBitAus(2) = 16
      iBitAus(3) = 32
      For iFeld = 1 To BSz.iGllfeld
         If (Asc_C(BSgllfeld(iFeld).sKz) And 1) = 0 Then
            iStart = BSgllfeld(iFeld).iPtrSeite
            iSeite = iStart
            If (Asc_C(BSglasleiste(iSeite).sKz) And iBitAus(piIdx)) > 0 Then
               iSeite = NachfolgerGlasleiste(iSeite, iBitAus(piIdx))
               iStart = iSeite
            End If
            Do
               eBreite = BSglasleiste(iSeite).eBreite(piIdx)
               iNach = NachfolgerGlasleiste(iSeite, iBitAus(piIdx))
               eBreiteNach = BSglasleiste(iNach).eBreite(piIdx)
               iErgebnis = Verschiebungsschnitt(" ", CStr(BSglasleiste(iSeite).sTyp), CStr(BSglasleiste(iSeite).sKurs), BSglasleiste(iSeite).tAussen(piIdx), BSglasleiste(iSeite).iPtr(piIdx), eBreite, CStr(BSglasleiste(iNach).sTyp), CStr(BSglasleiste(iNach).sKurs), BSglasleiste(iNach).tAussen(piIdx), BSglasleiste(iNach).iPtr(piIdx), eBreiteNach, 0, eSchnittX, eSchnittY, iAnzSchnitt, iSchnittArt)
               eSchnittX(1) = ALLG_Runden(eSchnittX(1), 3)
               eSchnittY(1) = ALLG_Runden(eSchnittY(1), 3)
               If iErgebnis = 1 Then
                  BSglasleiste(iSeite).tInnen(piIdx).ex = eSchnittX(1)
                  BSglasleiste(iSeite).tInnen(piIdx).ey = eSchnittY(1)
                  BSglasleiste(iNach).tInnen(piIdx).ax = eSchnittX(1)
                  BSglasleiste(iNach).tInnen(piIdx).ay = eSchnittY(1)
               Else
                  ALLG_SetzeBit(BSgllfeld(iFeld).sKz, 1, 1)
                  Exit Do
               End If
               iSeite = iNach
            Loop While iSeite <> iStart
         End If
      Next
      csFehlerzeile = iFehlerzeileAlt
   End Sub

   Public Sub BGLL_GlasLeisten_InnenKorrektur(ByRef piIdx As Short, ByRef piFeldNr As Short)
      Dim iFehlerzeileAlt As Integer = csFehlerzeile
      csFehlerzeile = klModulID + 32
      Dim iNach, iSeite, iVor, iAnzSchnitt As Short
      Dim iSchnittArt(2) As Short
      Dim iStart, iErgebnis As Short
      Dim iBitKorr(3) As Short
      Dim bFertig As Boolean
      Dim eSchnittX(3) As Single
      Dim eSchnittY(3) As Single

      If BSz.iGllseite = 1 Then
         csFehlerzeile = iFehlerzeileAlt
         Exit Sub
      End If
      iBitKorr(1) = 1
      iBitKorr(2) = 2
      iBitKorr(3) = 4
      iStart = BSgllfeld(piFeldNr).iPtrSeite
      Do
         bFertig = True
         iSeite = iStart
         If (Asc_C(BSglasleiste(iSeite).sKz) And iBitKorr(piIdx)) > 0 Then
            iSeite = NachfolgerGlasleiste(iSeite, iBitKorr(piIdx))
            iStart = iSeite
         End If
         Do
            If (Asc_C(BSglasleiste(iSeite).sKz) And iBitKorr(piIdx)) = 0 AndAlso Richtungumgekehrt(BSglasleiste(iSeite).tAussen(piIdx), BSglasleiste(iSeite).tInnen(piIdx), 1) Then
               bFertig = False
               ALLG_SetzeBit(BSglasleiste(iSeite).sKz, iBitKorr(piIdx), 1)
               iNach = NachfolgerGlasleiste(iSeite, iBitKorr(piIdx))
               iVor = VorgaengerGlasleiste(iSeite, iBitKorr(piIdx))
               iErgebnis = Verschiebungsschnitt(" ", CStr(BSglasleiste(iVor).sTyp), CStr(BSglasleiste(iVor).sKurs), BSglasleiste(iVor).tAussen(piIdx), BSglasleiste(iVor).iPtr(piIdx), BSglasleiste(iVor).eBreite(piIdx), CStr(BSglasleiste(iNach).sTyp), CStr(BSglasleiste(iNach).sKurs), BSglasleiste(iNach).tAussen(piIdx), BSglasleiste(iNach).iPtr(piIdx), BSglasleiste(iNach).eBreite(piIdx), 0, eSchnittX, eSchnittY, iAnzSchnitt, iSchnittArt)
               eSchnittX(1) = ALLG_Runden(eSchnittX(1), 3)
               eSchnittY(1) = ALLG_Runden(eSchnittY(1), 3)
               If iErgebnis = 1 Then
                  BSglasleiste(iVor).tInnen(piIdx).ex = eSchnittX(1)
                  BSglasleiste(iVor).tInnen(piIdx).ey = eSchnittY(1)
                  BSglasleiste(iNach).tInnen(piIdx).ax = eSchnittX(1)
                  BSglasleiste(iNach).tInnen(piIdx).ay = eSchnittY(1)
                  Exit Do
               End If
               ALLG_SetzeBit(BSgllfeld(piFeldNr).sKz, 1, 1)
               csFehlerzeile = iFehlerzeileAlt
               Exit Sub
            End If
            iSeite = NachfolgerGlasleiste(iSeite, iBitKorr(piIdx))
         Loop While iSeite <> iStart
      Loop While Not bFertig
      iStart = BSgllfeld(piFeldNr).iPtrSeite
      iSeite = NachfolgerGlasleiste(iStart, iBitKorr(piIdx))
      If iSeite = iStart Then
         ALLG_SetzeBit(BSgllfeld(piFeldNr).sKz, 1, 1)
      End If
      csFehlerzeile = iFehlerzeileAlt
   End Sub

   Public Sub BGLL_GlasLeisten_Ofw()
      Dim iFehlerzeileAlt As Integer = csFehlerzeile
      csFehlerzeile = klModulID + 34
      Dim iSeite, iFeld, iNach, iStart As Short
      For iFeld = 1 To BSz.iGllfeld
         If (Asc_C(BSgllfeld(iFeld).sKz) And 1) = 0 Then
            iStart = BSgllfeld(iFeld).iPtrSeite
            iSeite = iStart
            If (Asc_C(BSglasleiste(iSeite).sKz) And 1) > 0 Then
               iSeite = NachfolgerGlasleiste(iSeite, 1)
               iStart = iSeite
            End If
            Do
               If (Asc_C(BSglasleiste(iSeite).sKz) And 1) = 0 Then
                  iNach = NachfolgerGlasleiste(iSeite, 1)
                  BSglasleiste(iSeite).bOfwGr180(2) = BGLL_GlasLeisten_OfwGr180(1, iSeite, iNach)
                  BSglasleiste(iNach).bOfwGr180(1) = BSglasleiste(iSeite).bOfwGr180(2)
               Else
                  iNach = NachfolgerGlasleiste(iSeite, 1)
               End If
               iSeite = iNach
            Loop While iSeite <> iStart
         End If
      Next
      csFehlerzeile = iFehlerzeileAlt
   End Sub

   ' -----------------------------------------------------------------------------
   ' BGLL_GlasLeisten_OfwGr180
   ' -----------------------------------------------------------------------------
   '  Ergebnis: True, wenn der Winkel zwischen piK und piW groesser 180 Grad ist
   ' -----------------------------------------------------------------------------
   Public Function BGLL_GlasLeisten_OfwGr180(ByRef piIdxGll As Short, ByRef piK As Short, ByRef piW As Short) As Boolean
      Dim iFehlerzeileAlt As Integer = csFehlerzeile
      csFehlerzeile = klModulID + 36
      Dim eX(3) As Single
      Dim eY(3) As Single
      Dim eMpx, eMpy, eWinkel As Single
      Dim tTangente As New echtkoord()

      BGLL_GlasLeisten_OfwGr180 = False
      eX(2) = BSglasleiste(piK).tAussen(piIdxGll).ex
      eY(2) = BSglasleiste(piK).tAussen(piIdxGll).ey
      If BSglasleiste(piK).sTyp = "l" Then
         eX(1) = BSglasleiste(piK).tAussen(piIdxGll).ax
         eY(1) = BSglasleiste(piK).tAussen(piIdxGll).ay
      Else
         eMpx = BSbogen(BSglasleiste(piK).iPtr(piIdxGll)).mpx
         eMpy = BSbogen(BSglasleiste(piK).iPtr(piIdxGll)).mpy
         ALLG_tangente(2, BSglasleiste(piK).sTyp.ToString(), eMpx, eMpy, eX(2), eY(2), tTangente)
         eX(1) = tTangente.ax
         eY(1) = tTangente.ay
      End If
      If BSglasleiste(piW).sTyp = "l" Then
         eX(3) = BSglasleiste(piW).tAussen(piIdxGll).ex
         eY(3) = BSglasleiste(piW).tAussen(piIdxGll).ey
      Else
         eMpx = BSbogen(BSglasleiste(piW).iPtr(piIdxGll)).mpx
         eMpy = BSbogen(BSglasleiste(piW).iPtr(piIdxGll)).mpy
         ALLG_tangente(1, BSglasleiste(piW).sTyp.ToString(), eMpx, eMpy, eX(2), eY(2), tTangente)
         eX(3) = tTangente.ex
         eY(3) = tTangente.ey
      End If
      eWinkel = ALLG_Winkel("X", eX(2), eY(2), eX(1), eY(1), eX(3), eY(3), 3.141593)
      If eWinkel > 180 Then
         BGLL_GlasLeisten_OfwGr180 = True
      ElseIf eWinkel = 90 Then
         BSglasleiste(piK).bOfw90(2) = True
         BSglasleiste(piW).bOfw90(1) = True
      End If
      csFehlerzeile = iFehlerzeileAlt
   End Function

   Public Function BGLL_GlasLeisten_Unten(ByRef piIdx As Short) As Boolean
      Dim iFehlerzeileAlt As Integer = csFehlerzeile
      csFehlerzeile = klModulID + 38
      BGLL_GlasLeisten_Unten = False
      If BSgllfelds(piIdx).sTyp = "l" Then
         If InStr("067", BSgllfelds(piIdx).sKurs.ToString()) > 0 AndAlso (BSgllfelds(piIdx).tKoord.ey - BSgllfelds(piIdx).tKoord.ay) / (BSgllfelds(piIdx).tKoord.ex - BSgllfelds(piIdx).tKoord.ax) < 1 Then
            BGLL_GlasLeisten_Unten = True
         End If
      End If
      csFehlerzeile = iFehlerzeileAlt
   End Function

   Public Sub BGLL_PruefeVorgaenger(ByRef pbHolz As Boolean, ByRef piAktIdx As Short, ByRef piSnr As Short, ByRef piAnzGlas As Short, ByRef piOrdGlas() As Short)
      Dim iFehlerzeileAlt As Integer = csFehlerzeile
      csFehlerzeile = klModulID + 40
      Dim iVorg As Short
      Dim iAktIdx As Short = piAktIdx
      Dim iSnr As Short = piSnr
      Do
         iVorg = VorgaengerGlasseite(iSnr)
         If Not GLAS_SprosseHolzAlu(pbHolz, iVorg) Then
            Exit Do
         End If
         BGLL_AnschlussScheibe("V", iVorg, iAktIdx, iSnr, piAnzGlas, piOrdGlas)
         If BSglasseite(iSnr).urseite <> BSglasseite(piSnr).urseite Then
            Exit Do
         End If
         piAktIdx = iAktIdx
         piSnr = iSnr
      Loop
      csFehlerzeile = iFehlerzeileAlt
   End Sub

   ' -----------------------------------------------------------------------------
   ' GLAS_ProfilSeite
   ' -----------------------------------------------------------------------------
   '  Aufgabe : Profil, Falzkennzeichen, Dichtsystem und Sperre einer Glasseite
   '            ermitteln
   ' -----------------------------------------------------------------------------
   '  Parameter: pbHolz          I  - Holz
   '             pbFib           I  - Feld im Blendrahmen
   '             piFeldNr        I  - Feldnummer
   '             pbVerbund       I  - Verbund-Kz
   '             piSeite         I/O- Urseite / Kennnummer der Seite
   '             pbLinksOben     I  - True/False
   '             psLaengsProfil  O  - Profilnummer (Holz)
   '             piPtrProfil     O  - Zeiger auf Profil
   '             piIdxFalzKz     O  - Index Falzkennzeichen
   '             piIdxDichtSys   O  - Index Dichtsystem
   '             pySperreLose    O  - Sperre
   '             piSeiteLSE      O  - Kennnummer fuer den Vergleich
   ' -----------------------------------------------------------------------------
   Public Sub GLAS_ProfilSeite(ByRef pbHolz As Boolean, _
                               ByRef pbFib As Boolean, _
                               ByRef piFeldNr As Short, _
                               ByRef pbVerbund As Boolean, _
                               ByRef piSeite As Short, _
                               ByRef pbLinksOben As Boolean, _
                               ByRef psLaengsProfil As String, _
                               ByRef piPtrProfil As Short, _
                               ByRef piIdxFalzKz As Short, _
                               ByRef piIdxDichtSys As Short, _
                               ByRef pySperreLose As Byte, _
                               Optional ByRef piSeiteLSE As Short = 0)
      Dim iFehlerzeileAlt As Integer = csFehlerzeile
      csFehlerzeile = klModulID + 42
      Dim iLauf, iAnzWechsel, iVariante, iSpr, iPtrBen, iStdI, iQptr, iIdxVar, iWechsel, iPrs, iKennNr, iSprosse As Short
      Dim iStdPtrLR(2) As Short
      Dim bTyp2 As Boolean
      Dim iWechselteile(1) As Short
      Dim iFeldNrn(1) As Short

      psLaengsProfil = String.Empty
      If Math.Abs(piSeite) > 5000 Then
         ' Sprosse
         iSpr = Math.Abs(piSeite) - 5000
         If (Asc_C(HSspr(iSpr).kz) And 128) = 128 Then
            iIdxVar = 2
         Else
            iIdxVar = 1
         End If
         iPtrBen = SPR_IndexBenutzerAusHSspr(iSpr)
         iVariante = BSsprbenutzer(iPtrBen).daten.variante(iIdxVar)
         iSprosse = GLAS_SprausHSpr(iSpr, iPtrBen)
         If pbHolz Then
            iQptr = SSHsprvar(iVariante).qptr1
            If SSHsprvar(iVariante).typ = "2" Then
               bTyp2 = True
            End If
            If pbLinksOben Then
               If bTyp2 Then
                  psLaengsProfil = SSHflgi(SSHsprgq(iQptr).loptr).profnr.ToString()
                  piPtrProfil = SSHsprgq(iQptr).loptr + 1000
               Else
                  piPtrProfil = BSsprbenutzer(iPtrBen).iStdI(iIdxVar, 1)
                  psLaengsProfil = SSHflgi(piPtrProfil).profnr.ToString()
                  piPtrProfil += 1000
               End If
            ElseIf bTyp2 Then
               psLaengsProfil = SSHflgi(SSHsprgq(iQptr).ruptr).profnr.ToString()
               piPtrProfil = SSHsprgq(iQptr).ruptr + 1000
            Else
               piPtrProfil = BSsprbenutzer(iPtrBen).iStdI(iIdxVar, 2)
               psLaengsProfil = SSHflgi(piPtrProfil).profnr.ToString()
               piPtrProfil += 1000
            End If
            If bTyp2 Then
               piPtrProfil += 1000
               If iSprosse > 0 Then
                  iKennNr = 11000 + iSprosse
               Else
                  iKennNr = 0
               End If
            ElseIf iSprosse > 0 Then
               iKennNr = 8000 + iSprosse
            Else
               iKennNr = 0
            End If
         Else
            ' Aluminium / Kunststoff
            If pbFib Then
               piIdxDichtSys = 4
            Else
               piIdxDichtSys = 6
            End If
            If pbLinksOben Then
               piIdxFalzKz = 1
               pySperreLose = BSspr(iSprosse).ySperreLose(1)
            Else
               piIdxFalzKz = 2
               pySperreLose = BSspr(iSprosse).ySperreLose(2)
            End If
            iQptr = BSsprbenutzer(iPtrBen).daten.qptr(iIdxVar)
            If iQptr = 0 Then
               iQptr = SSKsprvar(iVariante).iStdPtr(1)
            End If
            piPtrProfil = iQptr
            If SSKsprvar(iVariante).sTyp = "2" Then
               If iSprosse > 0 Then
                  iKennNr = 11000 + iSprosse
               Else
                  iKennNr = 0
               End If
            ElseIf iSprosse > 0 Then
               iKennNr = 8000 + iSprosse
            Else
               iKennNr = 0
            End If
         End If
      Else
         ' Scheibenfenster oder normales Fenster
         iFeldNrn(1) = piFeldNr
         If BS1felds(piSeite).anzeinl > 0 Then
            ' Einleger
            If pbFib Then
               piIdxDichtSys = 3
            Else
               piIdxDichtSys = 5
            End If
            ALLG_SetzeHoleSchalterBldeinleger(1, False)
            For iLauf = BS1fz.einlf To 1 Step -1
               If ALLG_EINL_Aktiv(7, BS1einlf(iLauf), pbVerbund, 1, iFeldNrn, piSeite, BS1bld, BS1felds, BS1einl, False) Then
                  iKennNr = 6000 + BS1einlf(iLauf)
                  If pbHolz Then
                     If pbFib Then
                        psLaengsProfil = SSHbldi(BS1einl(BS1einlf(iLauf)).iStdI).profnr.ToString()
                        piPtrProfil = BS1einl(BS1einlf(iLauf)).iStdI
                     Else
                        psLaengsProfil = SSHflgi(BS1einl(BS1einlf(iLauf)).iStdI).profnr.ToString()
                        piPtrProfil = BS1einl(BS1einlf(iLauf)).iStdI + 1000
                     End If
                  Else
                     piPtrProfil = BS1einl(BS1einlf(iLauf)).stdptr
                     piIdxFalzKz = 1
                     pySperreLose = BS1einl(BS1einlf(iLauf)).ySperreLose
                  End If
                  Exit For
               End If
            Next
            ALLG_SetzeHoleSchalterBldeinleger(2, True)
         Else
            If pbFib Then
               piIdxDichtSys = 1
               If BSurfelds(BS1felds(piSeite).snr).snr > 0 Then
                  If BSurfelds(BS1felds(piSeite).snr).snr > 1000 Then
                     ' Pfosten
                     iPrs = BSurfelds(BS1felds(piSeite).snr).snr - 1000
                     If pbLinksOben Then
                        pySperreLose = BS1prs(iPrs).ySperreLose(1)
                     Else
                        pySperreLose = BS1prs(iPrs).ySperreLose(2)
                     End If
                     If BS1prs(iPrs).stdptr > 5000 Then
                        ' Kopplung
                        For iLauf = 1 To BS1z.pfu
                           If BS1pfueb(iLauf).pnr = iPrs Then
                              If pbHolz Then
                                 If pbLinksOben Then
                                    iKennNr = 2000 + BS1pfueb(iLauf).tptr
                                 Else
                                    iKennNr = 2000 + BS1pfueb(iLauf).tptr + BS1pfueb(iLauf).anzt - 1
                                 End If
                              Else
                                 iKennNr = 2000 + iLauf
                              End If
                              Exit For
                           End If
                        Next
                        If Not pbHolz Then
                           piIdxFalzKz = 1
                           ALLG_PRS_KUNST_SystemStdPtrLR(iPrs, BS1z, BS1pfueb, BS1pfteil, iStdPtrLR, 0, 0, 0)
                           If pbLinksOben Then
                              piPtrProfil = iStdPtrLR(1)
                           Else
                              piPtrProfil = iStdPtrLR(2)
                           End If
                        End If
                     Else
                        iKennNr = 1000 + iPrs
                        piSeiteLSE = iKennNr
                        If (Asc_C(BS1prs(iPrs).jz) And 2) = 2 Then
                           ' Wechselteile
                           STDK_Wechselteile(iPrs, iAnzWechsel, iWechselteile, BSstpz(1).iAnzTpf, BSteiltpf)
                           iWechsel = STDK_WechselteilAmFeld_Pf(piFeldNr, iAnzWechsel, iWechselteile)
                           If iWechsel > 0 Then
                              iKennNr = 15000 + iWechsel
                              piPtrProfil = BSpfaustlg(iWechsel).stdptr
                              If pbLinksOben Then
                                 piIdxFalzKz = BSpfaustlg(iWechsel).yIdxFaKz(1)
                                 pySperreLose = BSpfaustlg(iWechsel).ySperreLose(1)
                              Else
                                 piIdxFalzKz = BSpfaustlg(iWechsel).yIdxFaKz(2)
                                 pySperreLose = BSpfaustlg(iWechsel).ySperreLose(2)
                              End If
                           End If
                        ElseIf Not pbHolz Then
                           piPtrProfil = BS1prs(iPrs).stdptr
                           If pbLinksOben Then
                              piIdxFalzKz = BS1prs(iPrs).yIdxFaKz(1)
                           Else
                              piIdxFalzKz = BS1prs(iPrs).yIdxFaKz(2)
                           End If
                        End If
                     End If
                  Else
                     ' Blendrahmen
                     iKennNr = BSurfelds(BS1felds(piSeite).snr).snr
                     piSeiteLSE = iKennNr
                     piPtrProfil = BS1bld(iKennNr).stdptr
                     piIdxFalzKz = 1
                     If (Asc_C(BS1bld(iKennNr).jz) And 1) = 1 Then
                        STDK_Wechselteile(iKennNr, iAnzWechsel, iWechselteile, BSstpz(1).iAnzTbl, BSteiltbl)
                        iWechsel = STDK_WechselteilAmFeld_Bld(piFeldNr, iAnzWechsel, iWechselteile)
                        If iWechsel > 0 Then
                           iKennNr = 14000 + iWechsel
                           piPtrProfil = BSblaustlg(iWechsel).stdptr
                           pySperreLose = BSblaustlg(iWechsel).ySperreLose
                        End If
                     Else
                        pySperreLose = BS1bld(iKennNr).ySperreLose
                     End If
                  End If
               Else
                  iKennNr = -1
                  piPtrProfil = 0
               End If
            Else
               ' Fluegel
               piIdxDichtSys = 2
               iKennNr = 3000 + piSeite
               If Not pbHolz Then
                  piPtrProfil = BS1felds(piSeite).stdptr
                  piIdxFalzKz = 1
                  pySperreLose = BS1felds(piSeite).ySperreLose
               End If
            End If
            If pbHolz Then
               ' Standardprofil aus der Feldseite holen
               iStdI = BS1felds(piSeite).iStdI
               If iStdI > 0 Then
                  If pbFib Then
                     psLaengsProfil = SSHbldi(iStdI).profnr.ToString()
                     piPtrProfil = iStdI
                  Else
                     psLaengsProfil = SSHflgi(iStdI).profnr.ToString()
                     piPtrProfil = iStdI + 1000
                  End If
               End If
            End If
         End If
      End If
      piSeite = iKennNr
      If piSeiteLSE = 0 Then
         piSeiteLSE = piSeite
      End If
      csFehlerzeile = iFehlerzeileAlt
   End Sub

   ' -----------------------------------------------------------------------------
   ' GLAS_SprausHSpr
   ' -----------------------------------------------------------------------------
   '  Aufgabe : zu einer Hilfssprosse die zugehoerige Sprosse ermitteln
   ' -----------------------------------------------------------------------------
   Public Function GLAS_SprausHSpr(ByRef piSprNr As Short, ByRef piPtrBen As Short) As Short
      Dim iFehlerzeileAlt As Integer = csFehlerzeile
      csFehlerzeile = klModulID + 44
      Dim iLauf, iAnzBS, iAnzHS, iLetzter As Short
      Dim bSenkrecht, bGefunden As Boolean
      Dim eMitteX, eMitteY, eToleranz As Single
      Dim tMinmax As New echtkoord()

      If CSaftmerk.achsmass = -1 Then
         eToleranz = 1
      End If
      GLAS_SprausHSpr = 0
      If BSsprbenutzer(piPtrBen).daten.typeingabe = 500 Then
         If Math.Abs(HSspr(piSprNr).seite.ax - HSspr(piSprNr).seite.ex) < 0.1 Then
            bSenkrecht = True
         End If
         eMitteX = (HSspr(piSprNr).seite.ax + HSspr(piSprNr).seite.ex) / 2
         eMitteY = (HSspr(piSprNr).seite.ay + HSspr(piSprNr).seite.ey) / 2
         For iLauf = 1 To BSz.sprosse
            If SPR_IndexBenutzerAusBSspr(iLauf) = piPtrBen Then
               GLAS_SprausHSpr_Minmax(bSenkrecht, iLauf, tMinmax)
               If bSenkrecht Then
                  If tMinmax.ay < eMitteY AndAlso tMinmax.ey > eMitteY AndAlso BSspr(iLauf).seiteLiRe(1).ax - eToleranz < eMitteX AndAlso BSspr(iLauf).seiteLiRe(2).ax + eToleranz > eMitteX Then
                     GLAS_SprausHSpr = iLauf
                     Exit For
                  End If
               ElseIf tMinmax.ax < eMitteX AndAlso tMinmax.ex > eMitteX AndAlso BSspr(iLauf).seiteLiRe(2).ay - eToleranz < eMitteY AndAlso BSspr(iLauf).seiteLiRe(1).ay + eToleranz > eMitteY Then
                  GLAS_SprausHSpr = iLauf
                  Exit For
               End If
            End If
         Next
      ElseIf (Asc_C(BSsprbenutzer(piPtrBen).daten.kz) And 1) = 1 Then
         If BSsprbenutzer(piPtrBen).daten.typeingabe >= 600 AndAlso BSsprbenutzer(piPtrBen).daten.typeingabe < 630 Then
            For iLauf = 1 To BSz.sprosse
               If SPR_IndexBenutzerAusBSspr(iLauf) = piPtrBen AndAlso BSspr(iLauf).kurs = HSspr(piSprNr).kurs Then
                  GLAS_SprausHSpr = iLauf
                  Exit For
               End If
            Next
         Else
            For iLauf = 1 To BSz.sprosse
               If SPR_IndexBenutzerAusBSspr(iLauf) = piPtrBen Then
                  If BSsprbenutzer(piPtrBen).daten.typeingabe = 704 Then
                     eMitteX = (HSspr(piSprNr).seite.ax + HSspr(piSprNr).seite.ex) / 2
                     eMitteY = (HSspr(piSprNr).seite.ay + HSspr(piSprNr).seite.ey) / 2
                     tMinmax.ax = (BSspr(iLauf).seiteLiRe(1).ax + BSspr(iLauf).seiteLiRe(2).ax) / 2
                     tMinmax.ay = (BSspr(iLauf).seiteLiRe(1).ay + BSspr(iLauf).seiteLiRe(2).ay) / 2
                     tMinmax.ex = (BSspr(iLauf).seiteLiRe(1).ex + BSspr(iLauf).seiteLiRe(2).ex) / 2
                     tMinmax.ey = (BSspr(iLauf).seiteLiRe(1).ey + BSspr(iLauf).seiteLiRe(2).ey) / 2
                     If PunktinStrecke(tMinmax.ax, tMinmax.ay, tMinmax.ex, tMinmax.ey, eMitteX, eMitteY, False, 0, False) Then
                        GLAS_SprausHSpr = iLauf
                        Exit For
                     End If
                  Else
                     GLAS_SprausHSpr = iLauf
                     Exit For
                  End If
               End If
            Next
         End If
      Else
         For iLauf = 1 To piSprNr
            If SPR_IndexBenutzerAusHSspr(iLauf) = piPtrBen Then
               iAnzHS += 1
            End If
         Next
         bGefunden = False
         For iLauf = 1 To BSz.sprosse
            If SPR_IndexBenutzerAusBSspr(iLauf) = piPtrBen Then
               iLetzter = iLauf
               iAnzBS += 1
               If iAnzBS = iAnzHS Then
                  bGefunden = True
                  GLAS_SprausHSpr = iLauf
                  Exit For
               End If
            End If
         Next
         If Not bGefunden Then
            GLAS_SprausHSpr = iLetzter
         End If
      End If
      csFehlerzeile = iFehlerzeileAlt
   End Function

   Public Sub GLAS_SprausHSpr_Minmax(ByRef pbSenkrecht As Boolean, ByRef piIdx As Short, ByRef ptMinmax As echtkoord)
      Dim iFehlerzeileAlt As Integer = csFehlerzeile
      csFehlerzeile = klModulID + 46
      If pbSenkrecht Then
         ptMinmax.ay = BSspr(piIdx).seiteLiRe(1).ay
         If BSspr(piIdx).seiteLiRe(2).ay < ptMinmax.ay Then
            ptMinmax.ay = BSspr(piIdx).seiteLiRe(2).ay
         End If
         ptMinmax.ey = BSspr(piIdx).seiteLiRe(1).ey
         If BSspr(piIdx).seiteLiRe(2).ey > ptMinmax.ey Then
            ptMinmax.ey = BSspr(piIdx).seiteLiRe(2).ey
         End If
      Else
         ptMinmax.ax = BSspr(piIdx).seiteLiRe(1).ax
         If BSspr(piIdx).seiteLiRe(2).ax < ptMinmax.ax Then
            ptMinmax.ax = BSspr(piIdx).seiteLiRe(2).ax
         End If
         ptMinmax.ex = BSspr(piIdx).seiteLiRe(1).ex
         If BSspr(piIdx).seiteLiRe(2).ex > ptMinmax.ex Then
            ptMinmax.ex = BSspr(piIdx).seiteLiRe(2).ex
         End If
      End If
      csFehlerzeile = iFehlerzeileAlt
   End Sub

   ' -----------------------------------------------------------------------------
   ' STD_GLAS_PtrAusVergl
   ' -----------------------------------------------------------------------------
   '  Aufgabe : Zeiger aus den Verglasungsdaten holen
   '            piAktion 0 - Satz, 1 - Dichtung, 2 - Glasleiste, 3 - Versiegelung,
   '                     4 - Vorlegeband
   ' -----------------------------------------------------------------------------
   Public Function STD_GLAS_PtrAusVergl(ByRef piAktion As Short, ByRef piIndex As Short, ByRef piPtrVergl As Short, ByRef peDickeGlas As Single, Optional peKorrGlasDicke As Single = 0) As Short
      Dim iFehlerzeileAlt As Integer = csFehlerzeile
      csFehlerzeile = klModulID + 48
      Dim iLauf, iGl, iPtrGh As Short
      Dim eDicke As Single
      Dim sKbez As String = String.Empty

      If CSaftmerk.bAluGlasDickeKorrektur Then
         eDicke = ALLG_Runden(peDickeGlas - peKorrGlasDicke, 1)
      Else
         eDicke = ALLG_Runden(peDickeGlas, 1)
      End If
      STD_GLAS_PtrAusVergl = 0
      For iLauf = 1 To gtZaeAuswTab(1).iVglDat
         If gtVerglDaten(iLauf).iPtrVgltab = piPtrVergl AndAlso Math.Abs(gtVerglDaten(iLauf).eDicke - eDicke) < 0.01 Then
            Select Case piAktion
               Case 0
                  For iGl = 1 To 2
                     If gtVerglDaten(iLauf).iPtrGlasl(iGl) > 10000 Then
                        iPtrGh = gtVerglDaten(iLauf).iPtrGlasl(iGl) - 10000
                        sKbez = SSHgh(iPtrGh).sKbez
                        gtVerglDaten(iLauf).iPtrGlasl(iGl) = STDH_Glashalteprofil(sKbez)
                        If gtVerglDaten(iLauf).iPtrGlasl(iGl) > 0 Then
                           gtVerglDaten(iLauf).iPtrGlasl(iGl) += 10000
                        End If
                     End If
                  Next
                  STD_GLAS_PtrAusVergl = iLauf
               Case 1
                  STD_GLAS_PtrAusVergl = gtVerglDaten(iLauf).iPtrDicht(piIndex)
               Case 2
                  STD_GLAS_PtrAusVergl = gtVerglDaten(iLauf).iPtrGlasl(piIndex)
               Case 3
                  STD_GLAS_PtrAusVergl = gtVerglDaten(iLauf).iPtrVersieg(piIndex)
               Case 4
                  STD_GLAS_PtrAusVergl = gtVerglDaten(iLauf).iPtrVorlege(piIndex)
            End Select
            Exit For
         End If
      Next
      csFehlerzeile = iFehlerzeileAlt
   End Function

   Public Function STD_ProfilHolz(ByRef pbFib As Boolean, ByRef piFeldNr As Short, ByRef pbVerbund As Boolean, ByRef psProfNr As String, ByRef piPtrProfil As Short, ByRef peDickeGlas As Single, Optional pbFehlerDirektAnzeigen As Boolean = True, Optional piKennIdx As Short = 0, Optional piIdxVar As Short = 0) As Short
      Dim iFehlerzeileAlt As Integer = csFehlerzeile
      csFehlerzeile = klModulID + 50
      Dim iLauf As Short
      Dim sProfNr As String = String.Empty
      Dim sKz As String = String.Empty
      Dim sFib As String = String.Empty

      STD_ProfilHolz = 0
      If psProfNr <= Space(Len(psProfNr)) Then
         csFehlerzeile = iFehlerzeileAlt
         Exit Function
      End If
      If piPtrProfil >= 2000 Then
         sKz = "X"
      Else
         sKz = " "
      End If
      If pbFib Then
         sFib = "F"
      Else
         sFib = " "
      End If
      sProfNr = Trim(psProfNr)
      For iLauf = 1 To gtZaeAuswTab(1).iProfil
         If Trim(gtProfilSeite(iLauf).sProfNr.ToString()) & gtProfilSeite(iLauf).sKz.ToString() & gtProfilSeite(iLauf).sFib.ToString() = sProfNr & sKz & sFib Then
            STD_ProfilHolz = iLauf
            If gtProfilSeite(iLauf).iPtrVgltab > 0 Then
               If STD_GLAS_PtrAusVergl(0, 0, gtProfilSeite(iLauf).iPtrVgltab, peDickeGlas, gtProfilSeite(iLauf).eKorrGlasDicke) = 0 Then
                  STDH_VglTab(gtVergl(gtProfilSeite(iLauf).iPtrVgltab).sProfNr.ToString(), peDickeGlas - gtProfilSeite(iLauf).eKorrGlasDicke, pbFehlerDirektAnzeigen)
               End If
            End If
            csFehlerzeile = iFehlerzeileAlt
            Exit Function
         End If
      Next
      STD_ProfilHolz = STDH_Profil(pbFib, piFeldNr, pbVerbund, psProfNr, piPtrProfil, peDickeGlas, piKennIdx, piIdxVar)
      csFehlerzeile = iFehlerzeileAlt
   End Function

   ' -----------------------------------------------------------------------------
   ' STD_ProfilKunst
   ' -----------------------------------------------------------------------------
   '  Aufgabe : Verglasungsseite fuer Kunststoff/Aluminium suchen oder anlegen
   ' -----------------------------------------------------------------------------
   Public Function STD_ProfilKunst(ByRef pbFib As Boolean, ByRef piFeldNr As Short, ByRef pbVerbund As Boolean, ByRef pbLinksOben As Boolean, ByRef piKennNr As Short, ByRef piPtrProfil As Short, ByRef piIdxFalzKz As Short, ByRef piUrseite As Short, ByRef pySperreLose As Byte) As Short
      Dim iArt, iPtrDV, iPtrVgTabDV, iAnzDVBG, iPtrDVBG, iStdPtr, iBgrpPtr As Short
      Dim bTyp2 As Boolean
      Dim iFehlerzeileAlt As Integer = csFehlerzeile
      csFehlerzeile = klModulID + 52
      Dim iLauf, iIdxAusf, iAusfNr, iIdx, iVg, iLfdNr, iRedNr, iPtrVgTab, iPrs, iUrseite, iIdxVar, iPtrBen, iVariante, iPtrProfil As Short
      Dim bRedGlas As Boolean
      Dim sSteuerkode As String = String.Empty

      If pbVerbund Then
         iVg = 2
      Else
         iVg = 1
      End If
      Select Case piKennNr
         Case Is > 15000
            ' Wechselteil Pfosten
            iIdx = piKennNr - 15000
            iArt = 4
            iPtrDV = BSpfaustlg(iIdx).iPtrDV(1)
            iStdPtr = BSpfaustlg(iIdx).stdptr
            iAnzDVBG = BSpfaustlg(iIdx).iAnzDVBG(1)
            iPtrDVBG = BSpfaustlg(iIdx).iPtrDVBG(1)
         Case Is > 14000
            ' Wechselteil Blendrahmen
            iIdx = piKennNr - 14000
            iArt = 1
            iPtrDV = BSblaustlg(iIdx).iPtrDV
            iStdPtr = BSblaustlg(iIdx).stdptr
            iAnzDVBG = BSblaustlg(iIdx).iAnzDVBG
            iPtrDVBG = BSblaustlg(iIdx).iPtrDVBG
         Case Is > 11000
            bTyp2 = True
            If pbFib Then
               iArt = 8
            Else
               iArt = 3
            End If
         Case Is > 8000
            ' Sprosse
            iIdx = piKennNr - 8000
            If pbFib Then
               iArt = 8
            Else
               iArt = 3
            End If
            iPtrDV = BSspr(iIdx).iPtrDV(0)
            If (Asc_C(BSspr(iIdx).kztyp) And 128) = 128 Then
               iIdxVar = 2
            Else
               iIdxVar = 1
            End If
            iPtrBen = SPR_IndexBenutzerAusBSspr(iIdx)
            iVariante = BSsprbenutzer(iPtrBen).daten.variante(iIdxVar)
            If iVariante > 0 Then
               iStdPtr = BSsprbenutzer(iPtrBen).daten.qptr(iIdxVar)
               If iStdPtr = 0 Then
                  iStdPtr = SSKsprvar(iVariante).iStdPtr(1)
               End If
            End If
            iAnzDVBG = BSspr(iIdx).iAnzDVBG(0)
            iPtrDVBG = BSspr(iIdx).iPtrDVBG(0)
         Case Is > 6000
            ' Einleger
            iIdx = piKennNr - 6000
            If pbFib Then
               iUrseite = MBBE_UrSeiteDesEinlegers(piFeldNr, BS1einl(iIdx).zwnr, BS1einl(iIdx).anfecke.ToString(), BS1einl(iIdx).endecke.ToString(), False)
               iArt = STDK_IdxVwFib(iUrseite, BS1felds, BS1prs, True)
            Else
               iArt = 2
            End If
            iPtrDV = BS1einl(iIdx).iPtrDV
            iStdPtr = BS1einl(iIdx).stdptr
            iAnzDVBG = BS1einl(iIdx).iAnzDVBG
            iPtrDVBG = BS1einl(iIdx).iPtrDVBG
         Case Is > 3000
            ' Fluegel
            iIdx = piKennNr - 3000
            iArt = 2
            iPtrDV = BS1felds(iIdx).iPtrDV
            iStdPtr = BS1felds(iIdx).stdptr
            iAnzDVBG = BS1felds(iIdx).iAnzDVBG
            iPtrDVBG = BS1felds(iIdx).iPtrDVBG
         Case Is > 2000
            ' Kopplung
            iIdx = piKennNr - 2000
            iArt = 1
            iPrs = BS1pfueb(iIdx).pnr
            If pbLinksOben Then
               iPtrDV = BS1prs(iPrs).iPtrDV(1)
               iStdPtr = BS1pfteil(BS1pfueb(iIdx).tptr).stdptr
               iAnzDVBG = BS1pfteil(BS1pfueb(iIdx).tptr).iAnzDVBG
               iPtrDVBG = BS1pfteil(BS1pfueb(iIdx).tptr).iPtrDVBG
            Else
               iPtrDV = BS1prs(iPrs).iPtrDV(2)
               iStdPtr = BS1pfteil(BS1pfueb(iIdx).tptr + BS1pfueb(iIdx).anzt - 1).stdptr
               iAnzDVBG = BS1pfteil(BS1pfueb(iIdx).tptr + BS1pfueb(iIdx).anzt - 1).iAnzDVBG
               iPtrDVBG = BS1pfteil(BS1pfueb(iIdx).tptr + BS1pfueb(iIdx).anzt - 1).iPtrDVBG
            End If
         Case Is > 1000
            ' Pfosten
            iIdx = piKennNr - 1000
            iArt = 4
            iPtrDV = BS1prs(iIdx).iPtrDV(1)
            iStdPtr = BS1prs(iIdx).stdptr
            iAnzDVBG = BS1prs(iIdx).iAnzDVBG(1)
            iPtrDVBG = BS1prs(iIdx).iPtrDVBG(1)
         Case Is > 0
            ' Blendrahmen
            iArt = 1
            iPtrDV = BS1bld(piKennNr).iPtrDV
            iStdPtr = BS1bld(piKennNr).stdptr
            iAnzDVBG = BS1bld(piKennNr).iAnzDVBG
            iPtrDVBG = BS1bld(piKennNr).iPtrDVBG
      End Select
      If iPtrDV = 0 AndAlso SSKhpv(iStdPtr).bIstProfilBgrp AndAlso iAnzDVBG > 0 Then
         iLfdNr = STDK_LfdNrBgrpProfilVerglasung(iStdPtr, 0)
         If iLfdNr > 0 Then
            iPtrDV = STDK_BgrpProfilPtrDV(iLfdNr, iAnzDVBG, iPtrDVBG)
         End If
      End If
      If iPtrDV > 0 Then
         iPtrVgTabDV = SSKdivar(iPtrDV).iPtrVgTab
      End If
      iPtrProfil = piPtrProfil
      If SSKhpv(piPtrProfil).bIstProfilBgrp Then
         iLfdNr = STDK_LfdNrBgrpProfilVerglasung(piPtrProfil, iBgrpPtr)
         If iBgrpPtr > 0 Then
            iPtrProfil = iBgrpPtr
         End If
      End If
      iAusfNr = STDK_AusfNrausFarbkz_H(iArt, piFeldNr, iVg, iPtrProfil, False, 0, False, bTyp2, False, 1, "", False, 0, 0, 0, 0).iAusfNr
      iRedNr = VTMF_PruefeRedGlasEinst_Nr(pbVerbund, pbFib, pbLinksOben, piFeldNr, piUrseite)
      bRedGlas = VTMF_ReduzierterGlasEinstand(iRedNr)
      STD_ProfilKunst = 0
      If pbFib And gtSpezDat.iPtrVgTab(2) > 0 Then
         iPtrVgTab = gtSpezDat.iPtrVgTab(2)
      ElseIf Not pbFib And gtSpezDat.iPtrVgTab(1) > 0 Then
         iPtrVgTab = gtSpezDat.iPtrVgTab(1)
      ElseIf iPtrVgTabDV > 0 Then
         iPtrVgTab = iPtrVgTabDV
      Else
         If SSKhpv(piPtrProfil).bIstProfilBgrp Then
            iPtrVgTab = SSKhp(SSKhpv(piPtrProfil).iPtrHP).iPtrVgTab
            If iBgrpPtr > 0 Then
               SSAz.iAusf = 0
               iIdxAusf = STDK_IdxAusfuehrungProfil("H", iBgrpPtr, iAusfNr)
               If iIdxAusf > 0 AndAlso SSKausf(iIdxAusf).iUmAusfNr > 0 Then
                  sSteuerkode = CStr(SSKausf(iIdxAusf).ySteuerkode)
                  If CSaftmerk.material.IsAluPlus OrElse InStr("3568", sSteuerkode) > 0 Then
                     iIdxAusf = STDK_IdxAusfuehrungProfil("H", iBgrpPtr, SSKausf(iIdxAusf).iUmAusfNr)
                  End If
               End If
               iPtrVgTab = SSKausf(iIdxAusf).iPtrVgTab
            End If
         Else
            SSAz.iAusf = 0
            iIdxAusf = STDK_IdxAusfuehrungProfil("H", piPtrProfil, iAusfNr)
            If iIdxAusf > 0 AndAlso SSKausf(iIdxAusf).iUmAusfNr > 0 Then
               sSteuerkode = CStr(SSKausf(iIdxAusf).ySteuerkode)
               If CSaftmerk.material.IsAluPlus OrElse InStr("3568", sSteuerkode) > 0 Then
                  iIdxAusf = STDK_IdxAusfuehrungProfil("H", piPtrProfil, SSKausf(iIdxAusf).iUmAusfNr)
               End If
            End If
            iPtrVgTab = SSKausf(iIdxAusf).iPtrVgTab
         End If
      End If
      BSfeldueb(piFeldNr).iPtrVgltab = iPtrVgTab
      For iLauf = 1 To SSKz.iVglSeite
         If SSKvgseite(iLauf).iKennNr = piKennNr And SSKvgseite(iLauf).iPtrHp = piPtrProfil And SSKvgseite(iLauf).iIdxFalzKz = piIdxFalzKz And SSKvgseite(iLauf).iAusfNr = iAusfNr And SSKvgseite(iLauf).iPtrDV = iPtrDV And SSKvgseite(iLauf).iPtrVgTab = iPtrVgTab Then
            SSKvgseite(iLauf).bRedGlasEinstand = bRedGlas
            STD_ProfilKunst = iLauf
            csFehlerzeile = iFehlerzeileAlt
            Exit Function
         End If
      Next
      SSKz.iVglSeite += 1
      ReDim Preserve SSKvgseite(SSKz.iVglSeite)
      Utility.Initialize(SSKvgseite)
      SSKvgseite(SSKz.iVglSeite).iKennNr = piKennNr
      SSKvgseite(SSKz.iVglSeite).iPtrHp = piPtrProfil
      SSKvgseite(SSKz.iVglSeite).iIdxFalzKz = piIdxFalzKz
      SSKvgseite(SSKz.iVglSeite).ySperreLose = pySperreLose
      SSKvgseite(SSKz.iVglSeite).iAusfNr = iAusfNr
      SSKvgseite(SSKz.iVglSeite).iPtrDV = iPtrDV
      SSKvgseite(SSKz.iVglSeite).iPtrVgTab = iPtrVgTab
      SSKvgseite(SSKz.iVglSeite).bRedGlasEinstand = bRedGlas
      STD_ProfilKunst = SSKz.iVglSeite
      csFehlerzeile = iFehlerzeileAlt
   End Function

   Public Function BGLL_IdxInSeite(ByRef piIdx As Short, ByRef piAnz As Short, ByRef ptSeite() As SeiteOhneTyp2) As Short
      Dim iFehlerzeileAlt As Integer = csFehlerzeile
      csFehlerzeile = klModulID + 54
      Dim iLauf As Short
      For iLauf = 1 To piAnz
         If ptSeite(iLauf).iIdx = piIdx Then
            BGLL_IdxInSeite = iLauf
            Exit For
         End If
      Next
      csFehlerzeile = iFehlerzeileAlt
   End Function

   ' -----------------------------------------------------------------------------
   ' BGLL_OffenesGegenStueck
   ' -----------------------------------------------------------------------------
   '  Aufgabe : zu einer offenen Seite die passende offene Anschlussseite suchen
   ' -----------------------------------------------------------------------------
   Public Function BGLL_OffenesGegenStueck(ByRef piIdx As Short, ByRef piAnz As Short, ByRef ptSeite() As SeiteOhneTyp2) As Short
      Dim iFehlerzeileAlt As Integer = csFehlerzeile
      csFehlerzeile = klModulID + 56
      Dim iNach, iLauf, iVorg, iSeite, iBest As Short
      Dim bPasst, bRichtung, bGleicheRichtung, bNehmen As Boolean
      Dim eAbst, eMin, eMitteX, eMitteY As Single
      Dim sKurse As String = String.Empty

      bGleicheRichtung = False
      iSeite = ptSeite(piIdx).iIdx
      Select Case BSglasseite(iSeite).sKurs
         Case "1"c
            sKurse = "1234"
         Case "2"c
            sKurse = "23456"
         Case "3"c
            sKurse = "3456"
         Case "4"c
            sKurse = "45670"
         Case "5"c
            sKurse = "5670"
         Case "6"c
            sKurse = "67012"
         Case "7"c
            sKurse = "7012"
         Case "0"c
            sKurse = "01234"
      End Select
      eMin = 1000000
      iBest = 0
      For iLauf = 1 To piAnz
         If Not ptSeite(iLauf).bSperre And ptSeite(iLauf).bOffen(1) Then
            bPasst = False
            bRichtung = False
            If BSglasseite(iSeite).urseite = BSglasseite(ptSeite(iLauf).iIdx).urseite Then
               If InStr(sKurse, BSglasseite(ptSeite(iLauf).iIdx).sKurs.ToString()) > 0 Then
                  bPasst = True
                  bRichtung = True
               End If
            Else
               iNach = BSglasseite(iSeite).wptr
               iVorg = VorgaengerGlasseite(ptSeite(iLauf).iIdx)
               If iNach = iVorg Then
                  bPasst = True
               ElseIf BSglasseite(iNach).urseite = BSglasseite(iVorg).urseite Then
                  eMitteX = (BSglasseite(iNach).tKoord.ax + BSglasseite(iNach).tKoord.ex) / 2
                  eMitteY = (BSglasseite(iNach).tKoord.ay + BSglasseite(iNach).tKoord.ey) / 2
                  If PunktinStrecke(BSglasseite(iVorg).tKoord.ax, BSglasseite(iVorg).tKoord.ay, BSglasseite(iVorg).tKoord.ex, BSglasseite(iVorg).tKoord.ey, eMitteX, eMitteY, False, 0, False) Then
                     bPasst = True
                  End If
                  If Not bPasst Then
                     eMitteX = (BSglasseite(iVorg).tKoord.ax + BSglasseite(iVorg).tKoord.ex) / 2
                     eMitteY = (BSglasseite(iVorg).tKoord.ay + BSglasseite(iVorg).tKoord.ey) / 2
                     If PunktinStrecke(BSglasseite(iNach).tKoord.ax, BSglasseite(iNach).tKoord.ay, BSglasseite(iNach).tKoord.ex, BSglasseite(iNach).tKoord.ey, eMitteX, eMitteY, False, 0, False) Then
                        bPasst = True
                     End If
                  End If
               End If
            End If
            If bPasst Then
               eAbst = AbstandAnachB(BSglasseite(iSeite).tKoord.ex, BSglasseite(iSeite).tKoord.ey, BSglasseite(ptSeite(iLauf).iIdx).tKoord.ax, BSglasseite(ptSeite(iLauf).iIdx).tKoord.ay)
               bNehmen = False
               If bRichtung Then
                  If bGleicheRichtung Then
                     If eAbst < eMin Then
                        bNehmen = True
                     End If
                  Else
                     bNehmen = True
                  End If
               ElseIf Not bGleicheRichtung AndAlso eAbst < eMin Then
                  bNehmen = True
               End If
               If bNehmen Then
                  iBest = iLauf
                  eMin = eAbst
                  bGleicheRichtung = bRichtung
               End If
            End If
         End If
      Next
      BGLL_OffenesGegenStueck = iBest
      csFehlerzeile = iFehlerzeileAlt
   End Function

   Public Function BGLL_VerlaengerteSprosse(ByRef piIdx1 As Short, ByRef piIdx2 As Short) As Boolean
      Dim iFehlerzeileAlt As Integer = csFehlerzeile
      csFehlerzeile = klModulID + 58
      BGLL_VerlaengerteSprosse = False
      Dim iSpr1 As Short = Math.Abs(BSglasseite(piIdx1).urseite)
      Dim iSpr2 As Short = Math.Abs(BSglasseite(piIdx2).urseite)
      If iSpr1 > 5000 AndAlso iSpr2 > 5000 Then
         iSpr1 -= 5000
         iSpr2 -= 5000
         If SPR_IndexBenutzerAusHSspr(iSpr1) = SPR_IndexBenutzerAusHSspr(iSpr2) AndAlso HSspr(iSpr1).kurs = HSspr(iSpr2).kurs Then
            If HSspr(iSpr1).kurs = "3" Then
               If HSspr(iSpr1).seite.ay = HSspr(iSpr2).seite.ay Then
                  BGLL_VerlaengerteSprosse = True
               End If
            ElseIf HSspr(iSpr1).kurs = "1" AndAlso HSspr(iSpr1).seite.ax = HSspr(iSpr2).seite.ax Then
               BGLL_VerlaengerteSprosse = True
            End If
         End If
      End If
      csFehlerzeile = iFehlerzeileAlt
   End Function

   Public Sub BGLL_GlasBereiche()
      Dim iFehlerzeileAlt As Integer = csFehlerzeile
      csFehlerzeile = klModulID + 60
      ReDim giGllGlas(BSz.glas)
      Dim iFeld, iLauf, iAnz As Short
      For iFeld = 1 To BSz.feldueb
         If Asc_C(BSfeldueb(iFeld).kz) > 90 Then
            iAnz = 2
         Else
            iAnz = 1
         End If
         For iLauf = 1 To iAnz
            BGLL_GlasBereiche_Feld(iFeld, iLauf = 2)
         Next
      Next
      csFehlerzeile = iFehlerzeileAlt
   End Sub

   Public Sub BGLL_GlasBereiche_Feld(ByRef piFeldNr As Short, ByRef pbVerbund As Boolean)
      Dim iFehlerzeileAlt As Integer = csFehlerzeile
      csFehlerzeile = klModulID + 62
      Dim iFeld, iSeite, iTeil, iVorh, iAnz, iStart As Short
      Dim bNeu As Boolean
      Dim iGlaeser(1) As Short

      For iFeld = 1 To BSz.iGllfeld
         If BSgllfeld(iFeld).iFeldNr = piFeldNr And BSgllfeld(iFeld).bVerbund = pbVerbund Then
            iAnz = 0
            ReDim iGlaeser(1)
            iStart = BSgllfeld(iFeld).iPtrSeite
            iSeite = iStart
            Do
               For iTeil = 1 To BSz.iGllfeldsteil
                  If BSgllfeldsteil(iTeil).iIdxGllfelds = iSeite Then
                     bNeu = True
                     For iVorh = 1 To iAnz
                        If iGlaeser(iVorh) = BSgllfeldsteil(iTeil).iGlasNr Then
                           bNeu = False
                           Exit For
                        End If
                     Next
                     If bNeu Then
                        iAnz += 1
                        ReDim Preserve iGlaeser(iAnz)
                        iGlaeser(iAnz) = BSgllfeldsteil(iTeil).iGlasNr
                     End If
                  End If
               Next
               iSeite = BSgllfelds(iSeite).iWptr
            Loop While iSeite <> iStart
            For iTeil = 1 To iAnz
               If iTeil < iAnz Then
                  giGllGlas(iGlaeser(iTeil)) = iGlaeser(iTeil + 1)
               Else
                  giGllGlas(iGlaeser(iTeil)) = iGlaeser(1)
               End If
            Next
         End If
      Next
      csFehlerzeile = iFehlerzeileAlt
   End Sub

   Public Function BGLL_KorrekturSchnittLageLinksVonKorrSeite(ByRef piSnr1 As Short, ByRef piSnr2 As Short, ByRef piKnr As Short, ByRef piIdxGll As Short) As Boolean
      Dim iFehlerzeileAlt As Integer = csFehlerzeile
      csFehlerzeile = klModulID + 64
      Dim iAnzSchnitt As Short
      Dim iSchnittArt(2) As Short
      Dim eSchnittX(3) As Single
      Dim eSchnittY(3) As Single
      Dim iErgebnis As Short

      BGLL_KorrekturSchnittLageLinksVonKorrSeite = False
      iErgebnis = Verschiebungsschnitt(" ", CStr(BSglasleiste(piSnr1).sTyp), CStr(BSglasleiste(piSnr1).sKurs), BSglasleiste(piSnr1).tAussen(piIdxGll), BSglasleiste(piSnr1).iPtr(piIdxGll), 0, CStr(BSglasleiste(piSnr2).sTyp), CStr(BSglasleiste(piSnr2).sKurs), BSglasleiste(piSnr2).tAussen(piIdxGll), BSglasleiste(piSnr2).iPtr(piIdxGll), 0, 0, eSchnittX, eSchnittY, iAnzSchnitt, iSchnittArt)
      If iErgebnis = 1 AndAlso Vonrechtsoderlinks("O", 0, BSglasleiste(piKnr).tAussen(piIdxGll).ax, BSglasleiste(piKnr).tAussen(piIdxGll).ay, BSglasleiste(piKnr).tAussen(piIdxGll).ex, BSglasleiste(piKnr).tAussen(piIdxGll).ey, eSchnittX(1), eSchnittY(1)) = -1 Then
         BGLL_KorrekturSchnittLageLinksVonKorrSeite = True
      End If
      csFehlerzeile = iFehlerzeileAlt
   End Function

   ' -----------------------------------------------------------------------------
   ' Gll_EinstandImLichten
   ' -----------------------------------------------------------------------------
   '  Aufgabe : groessten Glasleisteneinstand im Lichten einer Seite ermitteln
   ' -----------------------------------------------------------------------------
   Public Function Gll_EinstandImLichten(ByRef psFeld As String, ByRef pbVerbund As Boolean, ByRef piUrseite As Short, psKurs As String, Optional ByRef pbMitPosition As Boolean = False, Optional ByRef psTyp As String = "", Optional ByRef peAX As Single = 0, Optional ByRef peAy As Single = 0, Optional ByRef peEx As Single = 0, Optional ByRef peEy As Single = 0, Optional ByRef piBogPtr As Short = 0) As Single
      Dim iFehlerzeileAlt As Integer = csFehlerzeile
      csFehlerzeile = klModulID + 66
      Dim iFeld, iSeite, iGll, iFeldNr, iStart, iTreffer, iUrSeite, iMaxGll As Short
      Dim eMitteX, eMitteY, eLotX, eLotY, eEinst As Single
      Dim eMaxEinst As Single = 0

      iUrSeite = Math.Abs(piUrseite)
      iMaxGll = UBound(BSglasleiste, 1)
      iFeldNr = Asc_C(Left(psFeld, 1))
      If BSz.iGllfeld > UBound(BSgllfeld, 1) Then
         csFehlerzeile = iFehlerzeileAlt
         Exit Function
      End If
      For iFeld = 1 To BSz.iGllfeld
         If BSgllfeld(iFeld).iFeldNr = iFeldNr And BSgllfeld(iFeld).bVerbund = pbVerbund Then
            iStart = BSgllfeld(iFeld).iPtrSeite
            iSeite = iStart
            Do
               If BSgllfelds(iSeite).iUrSeite = iUrSeite AndAlso Gll_EinstandImLichten_KursOk(psKurs, iSeite) Then
                  iTreffer = 0
                  If pbMitPosition Then
                     eMitteX = (peAX + peEx) / 2
                     eMitteY = (peAy + peEy) / 2
                     If psTyp = "l" Then
                        Lot(BSgllfelds(iSeite).tKoord.ax, BSgllfelds(iSeite).tKoord.ay, BSgllfelds(iSeite).tKoord.ex, BSgllfelds(iSeite).tKoord.ey, eMitteX, eMitteY, eLotX, eLotY)
                        If PunktinStrecke(BSgllfelds(iSeite).tKoord.ax, BSgllfelds(iSeite).tKoord.ay, BSgllfelds(iSeite).tKoord.ex, BSgllfelds(iSeite).tKoord.ey, eLotX, eLotY, False, 0, False) Then
                           iTreffer = iSeite
                        End If
                     Else
                        LotBogen(CStr(BSgllfelds(iSeite).sTyp), BSgllfelds(iSeite).tKoord.ax, BSgllfelds(iSeite).tKoord.ay, BSgllfelds(iSeite).tKoord.ex, BSgllfelds(iSeite).tKoord.ey, BSbogen(BSgllfelds(iSeite).iPtr).mpx, BSbogen(BSgllfelds(iSeite).iPtr).mpy, BSbogen(BSgllfelds(iSeite).iPtr).radius, 0, eMitteX, eMitteY, eLotX, eLotY, False, 0, 0)
                        If PunktinBogenNeu("O", CStr(BSgllfelds(iSeite).sTyp), BSbogen(BSgllfelds(iSeite).iPtr).mpx, BSbogen(BSgllfelds(iSeite).iPtr).mpy, BSgllfelds(iSeite).tKoord.ax, BSgllfelds(iSeite).tKoord.ay, BSgllfelds(iSeite).tKoord.ex, BSgllfelds(iSeite).tKoord.ey, eLotX, eLotY) Then
                           iTreffer = iSeite
                        End If
                     End If
                  Else
                     iTreffer = iSeite
                  End If
                  If iTreffer > 0 AndAlso iTreffer <= iMaxGll Then
                     For iGll = 1 To 2
                        If BSglasleiste(iTreffer).iStdPtr(iGll) > 0 Then
                           eEinst = BSglasleiste(iTreffer).eBreite(iGll) - BSglasleiste(iTreffer).eEinstGll(iGll)
                           If eEinst > eMaxEinst Then
                              eMaxEinst = eEinst
                           End If
                        End If
                     Next
                  End If
               End If
               iSeite = BSgllfelds(iSeite).iWptr
            Loop While iSeite <> iStart
         End If
      Next
      Gll_EinstandImLichten = eMaxEinst
      csFehlerzeile = iFehlerzeileAlt
   End Function

   Public Function Gll_EinstandImLichten_KursOk(psKurs As String, piIdx As Short) As Boolean
      Dim iFehlerzeileAlt As Integer = csFehlerzeile
      csFehlerzeile = klModulID + 68
      Dim bFlach As Boolean
      Dim sKurse As String = String.Empty

      If BSgllfelds(piIdx).sKurs = psKurs Then
         Gll_EinstandImLichten_KursOk = True
         csFehlerzeile = iFehlerzeileAlt
         Exit Function
      End If
      Select Case BSgllfelds(piIdx).sKurs
         Case "0"c, "2"c, "4"c, "6"c
            If Math.Abs(BSgllfelds(piIdx).tKoord.ax - BSgllfelds(piIdx).tKoord.ex) < 0.1 Then
               bFlach = False
            ElseIf Math.Abs((BSgllfelds(piIdx).tKoord.ay - BSgllfelds(piIdx).tKoord.ey) / (BSgllfelds(piIdx).tKoord.ax - BSgllfelds(piIdx).tKoord.ex)) < 1 Then
               bFlach = True
            End If
      End Select
      Select Case BSgllfelds(piIdx).sKurs
         Case "1"c
            sKurse = "012"
         Case "2"c
            If bFlach Then
               sKurse = "234"
            Else
               sKurse = "012"
            End If
         Case "3"c
            sKurse = "234"
         Case "4"c
            If bFlach Then
               sKurse = "234"
            Else
               sKurse = "456"
            End If
         Case "5"c
            sKurse = "456"
         Case "6"c
            If bFlach Then
               sKurse = "670"
            Else
               sKurse = "456"
            End If
         Case "7"c
            sKurse = "670"
         Case "0"c
            If bFlach Then
               sKurse = "670"
            Else
               sKurse = "012"
            End If
      End Select
      If InStr(sKurse, psKurs) > 0 Then
         Gll_EinstandImLichten_KursOk = True
      Else
         Gll_EinstandImLichten_KursOk = False
      End If
      csFehlerzeile = iFehlerzeileAlt
   End Function

   ' -----------------------------------------------------------------------------
   ' BGLL_AnliegendeGebogeneGlasleisten
   ' -----------------------------------------------------------------------------
   '  Aufgabe : gebogene Glasleisten an Rahmen, Fluegel, Einleger oder Sprosse merken
   ' -----------------------------------------------------------------------------
   Public Sub BGLL_AnliegendeGebogeneGlasleisten()
      Dim iFehlerzeileAlt As Integer = csFehlerzeile
      csFehlerzeile = klModulID + 70
      Dim iFeld, iLage, iSeite, iStart, iSumme, iIdxLage, iPtrBen, iWo, iIdxWo, iLageWo, iSpr As Short
      Dim iBitAus(2) As Short
      Dim iBitFehler(2) As Short
      iBitAus(1) = 1
      iBitAus(2) = 2
      iBitFehler(1) = 3
      iBitFehler(2) = 12

      For iFeld = 1 To BSz.iGllfeld
         If (Asc_C(BSgllfeld(iFeld).sKz) And 1) = 0 Then
            iStart = BSgllfeld(iFeld).iPtrSeite
            iSeite = iStart
            Do
               If BSgllfelds(iSeite).sTyp <> "l" Then
                  iSumme = 0
                  For iLage = 1 To 2
                     If ((Asc_C(BSglasleiste(iSeite).sKz) And iBitAus(iLage)) = 0 AndAlso (Asc_C(BSglasleiste(iSeite).sJz) And iBitFehler(iLage)) = 0) And BSglasleiste(iSeite).iStdPtr(iLage) > 0 AndAlso BSglasleiste(iSeite).iStdPtr(iLage) < 10000 Then
                        iSumme += iLage
                     End If
                  Next
                  Select Case iSumme
                     Case 3
                        If BSglasleiste(iSeite).eBreite(2) > BSglasleiste(iSeite).eBreite(1) Then
                           iIdxLage = 2
                        Else
                           iIdxLage = 1
                        End If
                     Case 2
                        iIdxLage = 2
                     Case 1
                        iIdxLage = 1
                  End Select
                  If iSumme > 0 AndAlso BSglasleiste(iSeite).eBreite(iIdxLage) > 0 Then
                     iLageWo = 2
                     Select Case BSgllfelds(iSeite).iKennNr
                        Case Is > 9000
                           iWo = 0
                        Case Is > 8000
                           ' Sprosse
                           iWo = 4
                           iSpr = BSgllfelds(iSeite).iUrSeite - 5000
                           iPtrBen = SPR_IndexBenutzerAusHSspr(iSpr)
                           iIdxWo = GLAS_SprausHSpr(iSpr, iPtrBen)
                           If InStr("1234", CStr(BSgllfelds(iSeite).sKurs)) > 0 Then
                              iLageWo = 2
                           Else
                              iLageWo = 1
                           End If
                        Case Is > 6000
                           ' Einleger
                           iWo = 3
                           iIdxWo = BSgllfelds(iSeite).iKennNr - 6000
                        Case Is > 3000
                           ' Fluegel
                           iWo = 2
                           iIdxWo = BSgllfelds(iSeite).iKennNr - 3000
                        Case Is > 1000
                           iWo = 0
                        Case Is > 0
                           ' Blendrahmen
                           iWo = 1
                           iIdxWo = BSgllfelds(iSeite).iKennNr
                     End Select
                     If iWo > 0 Then
                        BSz.iAnlGll += 1
                        ReDim Preserve BSanlGebGll(BSz.iAnlGll)
                        Utility.Initialize(BSanlGebGll)
                        BSanlGebGll(BSz.iAnlGll).iIdx = iSeite
                        BSanlGebGll(BSz.iAnlGll).iIdxLage = iIdxLage
                        BSanlGebGll(BSz.iAnlGll).iWo = iWo
                        BSanlGebGll(BSz.iAnlGll).iIdxWo = iIdxWo
                        BSanlGebGll(BSz.iAnlGll).iLageWo = iLageWo
                     End If
                  End If
               End If
               iSeite = BSglasleiste(iSeite).iWptr
            Loop While iSeite <> iStart
         End If
      Next
      csFehlerzeile = iFehlerzeileAlt
   End Sub

   Public Function BGLL_EckverbindungHolen(piKzVb As Short, piIdx As Short, piIdxGll As Short, piLage As Short) As Short
      Dim iFehlerzeileAlt As Integer = csFehlerzeile
      csFehlerzeile = klModulID + 72
      BGLL_EckverbindungHolen = piKzVb
      Dim iLauf, iFeldNr As Short
      Dim iGlasNr As Short = BSgllfelds(BSglasleiste(piIdx).iSnr).iGlasNr
      iFeldNr = BSglas(iGlasNr).feldnr
      Dim iLfdGlasNr As Short
      Dim bVerbund As Boolean = (Asc_C(BSglas(iGlasNr).kz) And 64) > 0
      iLfdGlasNr = KonBezug_DefaultAuswerten_Gll_LfNrGlas(iFeldNr, iGlasNr)
      For iLauf = 1 To BSz.iGllseiteupd
         If BSgllupd(iLauf).sEbene & BSgllupd(iLauf).sRang = BSfeldueb(iFeldNr).ebene & BSfeldueb(iFeldNr).rang AndAlso BSgllupd(iLauf).bVerbund = bVerbund AndAlso BSgllupd(iLauf).iLfdGlasNr = iLfdGlasNr AndAlso BSgllupd(iLauf).iIdxGll = piIdxGll AndAlso BSgllupd(iLauf).iLage = piLage AndAlso BSgllupd(iLauf).iKurs = StringTools.Val(CStr(BSglasleiste(piIdx).sKurs)) Then
            BGLL_EckverbindungHolen = BSgllupd(iLauf).iEckVb
            Exit For
         End If
      Next
      csFehlerzeile = iFehlerzeileAlt
   End Function

   Public Sub BGLL_EckverbindungUpdaten(piKzVb As Short, piIdx As Short, piIdxGll As Short, piLage As Short)
      Dim iFehlerzeileAlt As Integer = csFehlerzeile
      csFehlerzeile = klModulID + 74
      Dim iLauf, iTeil, iFeldNr, iGlasNr, iLfdGlasNr, iGefunden As Short
      Dim iSnr As Short = BSglasleiste(piIdx).iSnr
      iGlasNr = BSgllfelds(iSnr).iGlasNr
      iFeldNr = BSglas(iGlasNr).feldnr
      Dim bVerbund As Boolean = (Asc_C(BSglas(iGlasNr).kz) And 64) > 0
      For iTeil = 1 To BSz.iGllfeldsteil
         If BSgllfeldsteil(iTeil).iIdxGllfelds = iSnr Then
            iGlasNr = BSgllfeldsteil(iTeil).iGlasNr
            iLfdGlasNr = KonBezug_DefaultAuswerten_Gll_LfNrGlas(iFeldNr, iGlasNr)
            iGefunden = 0
            For iLauf = 1 To BSz.iGllseiteupd
               If BSgllupd(iLauf).sEbene & BSgllupd(iLauf).sRang = BSfeldueb(iFeldNr).ebene & BSfeldueb(iFeldNr).rang AndAlso BSgllupd(iLauf).bVerbund = bVerbund AndAlso BSgllupd(iLauf).iLfdGlasNr = iLfdGlasNr AndAlso BSgllupd(iLauf).iIdxGll = piIdxGll AndAlso BSgllupd(iLauf).iLage = piLage AndAlso BSgllupd(iLauf).iKurs = StringTools.Val(CStr(BSglasleiste(piIdx).sKurs)) Then
                  BSgllupd(iLauf).iEckVb = piKzVb
                  iGefunden = iLauf
                  Exit For
               End If
            Next
            If iGefunden = 0 Then
               BSz.iGllseiteupd += 1
               ReDim Preserve BSgllupd(BSz.iGllseiteupd)
               Utility.Initialize(BSgllupd)
               BSgllupd(BSz.iGllseiteupd).sEbene = BSfeldueb(iFeldNr).ebene
               BSgllupd(BSz.iGllseiteupd).sRang = BSfeldueb(iFeldNr).rang
               BSgllupd(BSz.iGllseiteupd).bVerbund = bVerbund
               BSgllupd(BSz.iGllseiteupd).iLfdGlasNr = iLfdGlasNr
               BSgllupd(BSz.iGllseiteupd).iIdxGll = piIdxGll
               BSgllupd(BSz.iGllseiteupd).iLage = piLage
               BSgllupd(BSz.iGllseiteupd).iKurs = CShort(StringTools.Val(CStr(BSglasleiste(piIdx).sKurs)))
               BSgllupd(BSz.iGllseiteupd).iEckVb = piKzVb
            End If
         End If
      Next
      csFehlerzeile = iFehlerzeileAlt
   End Sub

   ' -----------------------------------------------------------------------------
   ' BGLL_Klickbereich
   ' -----------------------------------------------------------------------------
   '  Aufgabe : Klickbereich je Glasleistenfeld bestimmen
   ' -----------------------------------------------------------------------------
   Public Sub BGLL_Klickbereich()
      Dim iFehlerzeileAlt As Integer = csFehlerzeile
      csFehlerzeile = klModulID + 76
      Dim iFeld, iSeite, iLauf, iAnz, iAnzRechteck, iStart As Short
      Dim iSeiten(1) As Short
      Dim sTypen As String = String.Empty
      Dim sKurse As String = String.Empty
      Dim tKlick As New echtkoord()
      Dim tRechteck(1) As mausrechteck
      Utility.Initialize(tRechteck)

      For iFeld = 1 To BSz.iGllfeld
         iAnz = 0
         ReDim iSeiten(BSgllfeld(iFeld).iAnz)
         iAnzRechteck = 0
         ReDim tRechteck(1)
         Utility.Initialize(tRechteck)
         iAnz = 0
         ReDim iSeiten(BSgllfeld(iFeld).iAnz)
         iStart = BSgllfeld(iFeld).iPtrSeite
         iSeite = iStart
         Do
            iAnz += 1
            iSeiten(iAnz) = iSeite
            iSeite = BSgllfelds(iSeite).iWptr
         Loop While iSeite <> iStart
         sTypen = ""
         sKurse = ""
         For iLauf = 1 To iAnz
            sTypen &= BSgllfelds(iSeiten(iLauf)).sTyp
            sKurse &= BSgllfelds(iSeiten(iLauf)).sKurs
         Next
         If iAnz = 4 AndAlso sTypen = "llll" AndAlso InStr("1357135", sKurse) > 0 Then
            ' Rechteck
            For iLauf = 1 To iAnz
               If BSgllfelds(iSeiten(iLauf)).sKurs = "1" Then
                  BSgllfeld(iFeld).tKlick.ax = BSgllfelds(iSeiten(iLauf)).tKoord.ax
                  BSgllfeld(iFeld).tKlick.ay = BSgllfelds(iSeiten(iLauf)).tKoord.ay
               ElseIf BSgllfelds(iSeiten(iLauf)).sKurs = "5" Then
                  BSgllfeld(iFeld).tKlick.ex = BSgllfelds(iSeiten(iLauf)).tKoord.ax
                  BSgllfeld(iFeld).tKlick.ey = BSgllfelds(iSeiten(iLauf)).tKoord.ay
               End If
            Next
         Else
            iStart = BSgllfeld(iFeld).iPtrSeite
            iSeite = iStart
            Do
               iAnzRechteck += 1
               ReDim Preserve tRechteck(iAnzRechteck)
               Utility.Initialize(tRechteck)
               tRechteck(iAnzRechteck).ken = CType(BSgllfelds(iSeite).sTyp & BSgllfelds(iSeite).sKurs, FixedString)
               tRechteck(iAnzRechteck).koord = BSgllfelds(iSeite).tKoord.Clone()
               If BSgllfelds(iSeite).iPtr > 0 Then
                  tRechteck(iAnzRechteck).mpx = BSbogen(BSgllfelds(iSeite).iPtr).mpx
                  tRechteck(iAnzRechteck).mpy = BSbogen(BSgllfelds(iSeite).iPtr).mpy
                  tRechteck(iAnzRechteck).radius = BSbogen(BSgllfelds(iSeite).iPtr).radius
               End If
               iSeite = BSgllfelds(iSeite).iWptr
            Loop While iSeite <> iStart
            GMR_mausrechteck(iAnzRechteck, tRechteck, 12, tKlick)
            BSgllfeld(iFeld).tKlick = tKlick.Clone()
         End If
      Next
      csFehlerzeile = iFehlerzeileAlt
   End Sub
End Module
