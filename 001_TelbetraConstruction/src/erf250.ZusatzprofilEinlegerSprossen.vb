' Builds and looks up cross-reference chains that tie inserts, additional inserts, glazing bars
' and variant subdivision bars to ranges of standard profile records. Each chain is keyed by a
' kind code (iWas) and a seven-number identity key. Each assignment routine first searches the
' existing pool with ZPPR_ZuordnungIndex_Suchen. When properties have changed and
' ZPPR_ZuordnungIndex_Variantenwechsel reports True, the found entry is released; when nothing
' usable remains, ZPPR_ZuordnungIndex_ZuordnungSTD builds a fresh chain from a standard table
' range. Chains live in BS1zpIdx for pass 1 and BS2zpIdx for any other pass, linked forward by
' iWptr and backward by iZptr, with slots handed out by ZPPR_HoleZusatzProfilIndex. Every routine
' saves csFehlerzeile, sets its own marker and restores the caller's value before it returns.
Imports Telbetra.Construction.Types
Imports Telbetra.Construction.Utility

Partial Module erf250

   '*****************************************************************************
   Sub ZPPR_ZuordnungIndex_Einl(ByVal piDurchlauf As Short, ByRef BS0fz As Tfzaehler, ByRef BS0einlf() As Short, ByRef BS0einl() As Teinleger, ByRef BS0felds() As Tfeldseite, ByRef BS0zuseinl() As Teinleger)

      '---------------------------------------------------------------------------
      ' Beschreibung  Zuordnungszeiger fuer Einlegebaender und Zusatzeinlegebaender
      ' Parameter     piDurchlauf : 1 = Standardpositionierung
      '                             2 = Alu-Positionierung
      '               BS0fz       : Daten
      '               BS0einlf    : Daten
      '               BS0einl     : Daten
      '               BS0felds    : Daten
      '               BS0zuseinl  : Daten
      ' Returnwert    -
      '---------------------------------------------------------------------------

      Dim i As Short
      ' Handles each undivided insert reached through BS0einlf, then each undivided additional
      ' insert, and stores the resulting chain head in its iPtrZP. The shared iId array has all
      ' seven elements rewritten for every insert before the search, so no value carries over from
      ' the previous one.
      Dim iFeld As Short
      Dim iWas As Short
      Dim iId(6) As Short
      Dim lAlt As Integer
      ' The caller's marker is kept in lAlt and written back at the end, so nested routines that
      ' set their own marker leave this one intact.
      lAlt = csFehlerzeile
      csFehlerzeile = 6080168

      '-------------------------------------------------------------------------
      'Zuordnungszeiger fuer die Einlegebaender 
      '-------------------------------------------------------------------------

      For i = 1 To BS0fz.einlf
         ' Zero entries in BS0einlf are skipped, so the list may contain gaps.
         If BS0einlf(i) > 0 Then

            If Not BS0einl(BS0einlf(i)).bGeteilt Then

               ' Kind 10 needs bit value 1 set and bit value 8 clear in kz. A code of 1 gives 10,
               ' while 8 or 9 give 11, and such inserts are keyed by their start and end corners.
               If (Asc_C(BS0einl(BS0einlf(i)).kz) And 9) = 1 Then
                  iWas = 10
               Else
                  iWas = 11
               End If

               'Standardpositionierung (Fenster/Fensterelemente)
               iId(0) = Asc_C(BS0einl(BS0einlf(i)).ebene)
               iId(1) = Asc_C(BS0einl(BS0einlf(i)).rang)
               iId(2) = BS0einl(BS0einlf(i)).zwnr

               If iWas = 11 Then ' Eckband
                  iId(3) = Asc_C(BS0einl(BS0einlf(i)).anfecke)
                  iId(4) = Asc_C(BS0einl(BS0einlf(i)).endecke)
               Else
                  ' For non-corner inserts, key elements 3 and 4 come from the field returned by
                  ' ZPPR_ZuordnungIndex_Einl_Gegenfeld. That function returns the input field
                  ' unchanged unless it detects a split, and the pass number given as its first
                  ' argument selects the fptr slot it reads.
                  iFeld = ALLG_FeldAusEbeneRang(BS0einl(BS0einlf(i)).ebene, BS0einl(BS0einlf(i)).rang)
                  iFeld = ZPPR_ZuordnungIndex_Einl_Gegenfeld(piDurchlauf, BS0einl(BS0einlf(i)).zwnr, iFeld, BS0felds)

                  iId(3) = Asc_C(BSfeldueb(iFeld).ebene)
                  iId(4) = Asc_C(BSfeldueb(iFeld).rang)
               End If
               iId(5) = BS0einl(BS0einlf(i)).iSchicht

               ' Element 6 mirrors bit 128 of kz, so the same insert is keyed differently
               ' depending on this bit.
               If (Asc_C(BS0einl(BS0einlf(i)).kz) And 128) > 0 Then    '128 = Verlegt in Verlegesystem
                  iId(6) = 1
               Else
                  iId(6) = 0
               End If

               ' Suchen returns 0 when no occupied entry has this kind and exactly this key; on a
               ' hit it marks the entry bZugeordnet.
               BS0einl(BS0einlf(i)).iPtrZP = ZPPR_ZuordnungIndex_Suchen(piDurchlauf, iWas, iId)

               ' The variant check runs only while gtDaten67.bEigenschaftenChange is set.
               ' Releasing clears bZugeordnet but leaves bBelegt set, so the old chain keeps its
               ' slots, and the zeroed pointer forces a rebuild just below.
               If gtDaten67.bEigenschaftenChange Then
                  If BS0einl(BS0einlf(i)).iPtrZP > 0 Then
                     If ZPPR_ZuordnungIndex_Variantenwechsel(BS0einl(BS0einlf(i)).stdptr, BS0einl(BS0einlf(i)).iPtrZP) = True Then
                        BS1zpIdx(BS0einl(BS0einlf(i)).iPtrZP).bZugeordnet = False
                        BS0einl(BS0einlf(i)).iPtrZP = 0
                     End If
                  End If
               End If

               If BS0einl(BS0einlf(i)).iPtrZP = 0 Then
                  ' Builds the chain from the insert's own stdptr; the pointer stays 0 when that
                  ' standard range is empty.
                  BS0einl(BS0einlf(i)).iPtrZP = ZPPR_ZuordnungIndex_ZuordnungSTD(piDurchlauf, iWas, iId, _
                    BS0einl(BS0einlf(i)).stdptr)
               End If

            End If

         End If

      Next i

      '-------------------------------------------------------------------------
      'Zuordnungszeiger fuer die Zusatzeinlegebaender 
      '-------------------------------------------------------------------------

      For i = 1 To BS0fz.iEinlZus
         ' Additional inserts always use kind 23 and take key elements 3 and 4 straight from
         ' iEckNr(1) and iEckNr(2), with no field lookup.
         If Not BS0zuseinl(i).bGeteilt Then
            iWas = 23
            'Standardpositionierung (Fenster/Fensterelemente)
            iId(0) = Asc_C(BS0zuseinl(i).ebene)
            iId(1) = Asc_C(BS0zuseinl(i).rang)
            iId(2) = BS0zuseinl(i).zwnr
            iId(3) = BS0zuseinl(i).iEckNr(1)
            iId(4) = BS0zuseinl(i).iEckNr(2)
            iId(5) = BS0zuseinl(i).iSchicht

            If (Asc_C(BS0zuseinl(i).kz) And 128) > 0 Then    '128 = Verlegt in Verlegesystem
               iId(6) = 1
            Else
               iId(6) = 0
            End If

            BS0zuseinl(i).iPtrZP = ZPPR_ZuordnungIndex_Suchen(piDurchlauf, iWas, iId)

            ' Same release rule as for normal inserts: a True variant check drops the found entry
            ' so the stdptr-based chain below replaces it.
            If gtDaten67.bEigenschaftenChange Then
               If BS0zuseinl(i).iPtrZP > 0 Then
                  If ZPPR_ZuordnungIndex_Variantenwechsel(BS0zuseinl(i).stdptr, BS0zuseinl(i).iPtrZP) = True Then
                     BS1zpIdx(BS0zuseinl(i).iPtrZP).bZugeordnet = False
                     BS0zuseinl(i).iPtrZP = 0
                  End If
               End If
            End If

            If BS0zuseinl(i).iPtrZP = 0 Then
               BS0zuseinl(i).iPtrZP = ZPPR_ZuordnungIndex_ZuordnungSTD(piDurchlauf, iWas, iId, _
                 BS0zuseinl(i).stdptr)
            End If

         End If
      Next i

      csFehlerzeile = lAlt

   End Sub

   '******************************************************************************************
   Function ZPPR_ZuordnungIndex_Einl_Gegenfeld(ByVal piFeldIdx As Short, _
                                               ByVal piZwNr As Short, _
                                               ByVal piFeldNr As Short, _
                                               ByRef BS0felds() As Tfeldseite) As Short

      ' Beschreibung:  Liefert einen alternativen Feldpointer,falls im aktuellen Punkt (Einl) 
      '                evtl. Geschosstrennung vorliegt
      ' Parameter:     piZwnr    : interne Fensternummer
      '                piFeldr:   : Eingangsfeldpointer
      '                BS0felds  : Daten
      ' Returnwert     alternativer Feldpointer

      Dim iSprAlleFeldIdx As Short
      ' Returns piFeldNr unchanged unless two things hold: its hz code has bit value 1 or 2 set,
      ' and the ring walk finds the side matching piZwNr with both neighbours' original sides
      ' carrying kz bit 128. In that case it follows the fflg links from piFeldNr to their end and
      ' returns the last field.
      Dim iFFeldIdx As Short
      Dim iVorFeldIdx As Short
      Dim iNachFeldIdx As Short
      Dim iVorZwNr As Short
      Dim iNachzwnr As Short
      Dim iModulo As Short

      Dim bGesprengt As Boolean
      Dim iAlteFeldIdx As Short

      Dim lAlt As Integer
      lAlt = csFehlerzeile
      csFehlerzeile = 6080169

      iFFeldIdx = piFeldNr

      bGesprengt = False
      ' The start side comes from the fptr entry selected by piFeldIdx. If that side has kz bit 4
      ' set, the walk starts and stops at its successor instead.
      If (Asc_C(BSfeldueb(iFFeldIdx).hz) And 3) > 0 Then
         iAlteFeldIdx = BSfeldueb(iFFeldIdx).fptr(piFeldIdx)
         iSprAlleFeldIdx = iAlteFeldIdx
         'Spr-Geschosstrennung am Fuss beachten
         If (Asc_C(BS0felds(iSprAlleFeldIdx).kz) And 4) = 4 Then
            'Spr-Geschosstrennung
            iSprAlleFeldIdx = Nachfolgerflg(iSprAlleFeldIdx, 4, BS0felds, False)
            iAlteFeldIdx = iSprAlleFeldIdx
         End If

         ' Walks the ring of field sides through Nachfolgerflg in mode 4 until it is back at the
         ' start side. The first side whose number equals piZwNr ends the walk either way, so only
         ' that side decides bGesprengt.
         Do   'Suchen Sprosse, die an Einleger ueberstehen
            ' Numbers above 1000 are compared as they stand; smaller ones are first mapped through
            ' BS1bld before the comparison with piZwNr.
            If BSurfelds(BS0felds(iSprAlleFeldIdx).snr).snr > 1000 Then
               'Feld ist eine ALU-Aussengalerie
               iModulo = BSurfelds(BS0felds(iSprAlleFeldIdx).snr).snr
            Else
               iModulo = BS1bld(BSurfelds(BS0felds(iSprAlleFeldIdx).snr).snr).snr
            End If

            If iModulo = piZwNr Then
               iVorFeldIdx = Vorgaengerflg(iSprAlleFeldIdx, 4, BS0felds)
               iNachFeldIdx = Nachfolgerflg(iSprAlleFeldIdx, 4, BS0felds, False)
               ' If either neighbour lacks bit 128 the result stays the input field; bGesprengt is
               ' set only when both have it.
               If (Asc_C(BSurfelds(BS0felds(iVorFeldIdx).snr).kz) And 128) <> 128 Or _
                  (Asc_C(BSurfelds(BS0felds(iNachFeldIdx).snr).kz) And 128) <> 128 Then
                  Exit Do
               Else
                  bGesprengt = True
                  Exit Do
               End If
            End If
            iSprAlleFeldIdx = Nachfolgerflg(iSprAlleFeldIdx, 4, BS0felds, False)
         Loop Until iSprAlleFeldIdx = iAlteFeldIdx
      End If

      ' Without a split, iVorFeldIdx stays piFeldNr and is returned as is.
      iVorFeldIdx = piFeldNr
      If bGesprengt Then

         ' The direction is link 1 when fflg(1) is non-zero, otherwise link 2. The loop follows
         ' that link until it reads 0: with field 7 linking to 12, 12 to 15, and 15 to 0, the
         ' result is 15.
         If Asc_C(BSfeldueb(iVorFeldIdx).fflg(1)) > 0 Then
            iVorZwNr = 1
            iNachzwnr = 2
         Else
            iVorZwNr = 2
            iNachzwnr = 1
         End If

         Do While Asc_C(BSfeldueb(iVorFeldIdx).fflg(iVorZwNr)) > 0
            iVorFeldIdx = Asc_C(BSfeldueb(iVorFeldIdx).fflg(iVorZwNr))
         Loop

      End If

      csFehlerzeile = lAlt
      ZPPR_ZuordnungIndex_Einl_Gegenfeld = iVorFeldIdx

   End Function

   '***************************************************************
   'Zuordnungszeiger fuer Sprossen 
   '***************************************************************
   Sub ZPPR_ZuordnungIndex_Spr()

      ' Assigns chains for each glazing bar and then for each side of each variant subdivision
      ' bar, storing heads in BSspr(i).iPtrZP slots 0 to 2 and in BSvssprfeldseite(...).iPtrZP.
      ' Bars marked "F" and bar types 6 and above get no pointer here.
      Dim i As Short
      Dim iSprTyp As Short
      Dim iZzp As Short
      Dim iWas As Short
      Dim iAnz As Short
      Dim iStdptr As Short
      Dim iId(6) As Short
      Dim iSprTeil As Short

      Dim iAlt As Integer

      iAlt = csFehlerzeile
      csFehlerzeile = 6080170

      'Ausgangspaar
      For i = 1 To BSz.sprosse
         If BSspr(i).kz <> "F" Then    'Teilsprosse behandeln wir separat
            iSprTyp = ALLG_SprossenTyp(i)

            If iSprTyp < 6 Then 'Mehrstegsprossen wurden schon vorher behandelt + Rundsprossen
               'Identkriterien fuer die Sprosse aufbauen

               For iZzp = 1 To 5
                  ' Key elements 0 to 4 are the character codes of the first five characters of
                  ' feldnr.
                  iId(iZzp - 1) = Asc_C(Mid(BSspr(i).feldnr.Value, iZzp, 1))
               Next iZzp

               iSprTeil = 0
               ' Element 5 is this bar's ordinal among bars with the same feldnr, counted up to
               ' and including i. If bars 2, 5 and 9 share one, bar 9 gets 3. The count includes
               ' bars marked "F", since this loop does not filter them.
               For iZzp = 1 To i
                  If BSspr(iZzp).feldnr = BSspr(i).feldnr Then iSprTeil = iSprTeil + 1
               Next iZzp
               iId(5) = iSprTeil

               ' Element 6 mirrors bit value 32 of kz.
               If (Asc_C(BSspr(i).kz) And 32) > 0 Then    '32 = Eingeschnittene Sprosse
                  iId(6) = 1
               Else
                  iId(6) = 0
               End If


               ' For wood-aluminium material, slot 0 gets kind 19 from the pass 2 pool and slot 1
               ' a type-dependent kind from the pass 1 pool. This branch does no variant check,
               ' computes the standard pointer only when the search fails, and leaves slot 1
               ' untouched for type 3.
               If CSaftmerk.material.IsWoodAluminum Then
                  'Sonderbehandlung Kunststoff-Holz-Sprosse
                  'Zuerst die Kunststoffsprosse zuordnen 
                  iWas = 19
                  BSspr(i).iPtrZP(0) = ZPPR_ZuordnungIndex_Suchen(2, iWas, iId)
                  If BSspr(i).iPtrZP(0) = 0 Then
                     iStdptr = ZPPR_ZuordnungIndex_Spr_StdPtr(2, i, iSprTyp, 0)
                     BSspr(i).iPtrZP(0) = ZPPR_ZuordnungIndex_ZuordnungSTD(2, iWas, iId, iStdptr)
                  End If

                  'Jetzt die Holzsprosse zuordnen
                  Select Case iSprTyp
                     Case 1
                        'Ovalsprosse (halbrund-halbrund)
                        iWas = 12
                        BSspr(i).iPtrZP(1) = ZPPR_ZuordnungIndex_Suchen(1, iWas, iId)
                        If BSspr(i).iPtrZP(1) = 0 Then
                           iStdptr = ZPPR_ZuordnungIndex_Spr_StdPtr(1, i, iSprTyp, 0)
                           BSspr(i).iPtrZP(1) = ZPPR_ZuordnungIndex_ZuordnungSTD(1, iWas, iId, _
                                                                                 iStdptr)
                        End If
                     Case 2
                        'Kappsprosse
                        iWas = 14
                        BSspr(i).iPtrZP(1) = ZPPR_ZuordnungIndex_Suchen(1, iWas, iId)
                        If BSspr(i).iPtrZP(1) = 0 Then
                           ' Lage 1 makes ZPPR_ZuordnungIndex_Spr_StdPtr read qptr2 when its wood
                           ' branch applies.
                           iStdptr = ZPPR_ZuordnungIndex_Spr_StdPtr(1, i, iSprTyp, 1)
                           BSspr(i).iPtrZP(1) = ZPPR_ZuordnungIndex_ZuordnungSTD(1, iWas, iId, _
                                                                                 iStdptr)
                        End If
                     Case 4, 5
                        'Flachsprosse
                        iWas = 18
                        BSspr(i).iPtrZP(1) = ZPPR_ZuordnungIndex_Suchen(1, iWas, iId)
                        If BSspr(i).iPtrZP(1) = 0 Then
                           iStdptr = ZPPR_ZuordnungIndex_Spr_StdPtr(1, i, iSprTyp, 1)
                           BSspr(i).iPtrZP(1) = ZPPR_ZuordnungIndex_ZuordnungSTD(1, iWas, iId, _
                                                                                 iStdptr)
                        End If
                  End Select
               Else

                  'Standardbehandlung
                  Select Case iSprTyp
                     Case 1
                        'Ovalsprosse (halbrund-halbrund)
                        iWas = 12
                        ' Here the standard pointer is computed before the search, because the
                        ' variant check needs it even when an entry is found.
                        iStdptr = ZPPR_ZuordnungIndex_Spr_StdPtr(1, i, iSprTyp, 0)
                        BSspr(i).iPtrZP(0) = ZPPR_ZuordnungIndex_Suchen(1, iWas, iId)
                        If gtDaten67.bEigenschaftenChange Then
                           If BSspr(i).iPtrZP(0) > 0 Then
                              If ZPPR_ZuordnungIndex_Variantenwechsel(iStdptr, BSspr(i).iPtrZP(0)) = True Then
                                 BS1zpIdx(BSspr(i).iPtrZP(0)).bZugeordnet = False
                                 BSspr(i).iPtrZP(0) = 0
                              End If
                           End If
                        End If
                        If BSspr(i).iPtrZP(0) = 0 Then
                           BSspr(i).iPtrZP(0) = ZPPR_ZuordnungIndex_ZuordnungSTD(1, iWas, iId, iStdptr)
                        End If
                     Case 2
                        'Kappsprosse lange Seite
                        iWas = 13
                        ' Type 2 gets two chains: kind 13 in slot 0 with lage 0, and kind 14 in
                        ' slot 1 with lage 1.
                        iStdptr = ZPPR_ZuordnungIndex_Spr_StdPtr(1, i, iSprTyp, 0)
                        BSspr(i).iPtrZP(0) = ZPPR_ZuordnungIndex_Suchen(1, iWas, iId)
                        If gtDaten67.bEigenschaftenChange Then
                           If BSspr(i).iPtrZP(0) > 0 Then
                              If ZPPR_ZuordnungIndex_Variantenwechsel(iStdptr, BSspr(i).iPtrZP(0)) = True Then
                                 BS1zpIdx(BSspr(i).iPtrZP(0)).bZugeordnet = False
                                 BSspr(i).iPtrZP(0) = 0
                              End If
                           End If
                        End If
                        If BSspr(i).iPtrZP(0) = 0 Then
                           BSspr(i).iPtrZP(0) = ZPPR_ZuordnungIndex_ZuordnungSTD(1, iWas, iId, iStdptr)
                        End If

                        'Kappsprosse kurze Seite
                        iWas = 14
                        iStdptr = ZPPR_ZuordnungIndex_Spr_StdPtr(1, i, iSprTyp, 1)
                        BSspr(i).iPtrZP(1) = ZPPR_ZuordnungIndex_Suchen(1, iWas, iId)
                        If gtDaten67.bEigenschaftenChange Then
                           If BSspr(i).iPtrZP(1) > 0 Then
                              If ZPPR_ZuordnungIndex_Variantenwechsel(iStdptr, BSspr(i).iPtrZP(1)) = True Then
                                 BS1zpIdx(BSspr(i).iPtrZP(1)).bZugeordnet = False
                                 BSspr(i).iPtrZP(1) = 0
                              End If
                           End If
                        End If
                        If BSspr(i).iPtrZP(1) = 0 Then
                           BSspr(i).iPtrZP(1) = ZPPR_ZuordnungIndex_ZuordnungSTD(1, iWas, iId, iStdptr)
                        End If
                     Case 3
                        'Dreieckssprosse
                        iWas = 16
                        iStdptr = ZPPR_ZuordnungIndex_Spr_StdPtr(1, i, iSprTyp, 0)
                        BSspr(i).iPtrZP(0) = ZPPR_ZuordnungIndex_Suchen(1, iWas, iId)
                        If gtDaten67.bEigenschaftenChange Then
                           If BSspr(i).iPtrZP(0) > 0 Then
                              If ZPPR_ZuordnungIndex_Variantenwechsel(iStdptr, BSspr(i).iPtrZP(0)) = True Then
                                 BS1zpIdx(BSspr(i).iPtrZP(0)).bZugeordnet = False
                                 BSspr(i).iPtrZP(0) = 0
                              End If
                           End If
                        End If
                        If BSspr(i).iPtrZP(0) = 0 Then
                           BSspr(i).iPtrZP(0) = ZPPR_ZuordnungIndex_ZuordnungSTD(1, iWas, iId, iStdptr)
                        End If
                     Case 4, 5
                        'Flachsprosse
                        iWas = 17
                        ' Types 4 and 5 likewise get two chains: kind 17 in slot 0 with lage 0,
                        ' and kind 18 in slot 1 with lage 1.
                        iStdptr = ZPPR_ZuordnungIndex_Spr_StdPtr(1, i, iSprTyp, 0)
                        BSspr(i).iPtrZP(0) = ZPPR_ZuordnungIndex_Suchen(1, iWas, iId)
                        If gtDaten67.bEigenschaftenChange Then
                           If BSspr(i).iPtrZP(0) > 0 Then
                              If ZPPR_ZuordnungIndex_Variantenwechsel(iStdptr, BSspr(i).iPtrZP(0)) = True Then
                                 BS1zpIdx(BSspr(i).iPtrZP(0)).bZugeordnet = False
                                 BSspr(i).iPtrZP(0) = 0
                              End If
                           End If
                        End If
                        If BSspr(i).iPtrZP(0) = 0 Then
                           BSspr(i).iPtrZP(0) = _
                             ZPPR_ZuordnungIndex_ZuordnungSTD(1, iWas, iId, iStdptr)
                        End If
                        iWas = 18
                        iStdptr = ZPPR_ZuordnungIndex_Spr_StdPtr(1, i, iSprTyp, 1)
                        BSspr(i).iPtrZP(1) = ZPPR_ZuordnungIndex_Suchen(1, iWas, iId)
                        If gtDaten67.bEigenschaftenChange Then
                           If BSspr(i).iPtrZP(1) > 0 Then
                              If ZPPR_ZuordnungIndex_Variantenwechsel(iStdptr, BSspr(i).iPtrZP(1)) = True Then
                                 BS1zpIdx(BSspr(i).iPtrZP(1)).bZugeordnet = False
                                 BSspr(i).iPtrZP(1) = 0
                              End If
                           End If
                        End If
                        If BSspr(i).iPtrZP(1) = 0 Then
                           BSspr(i).iPtrZP(1) = _
                             ZPPR_ZuordnungIndex_ZuordnungSTD(1, iWas, iId, iStdptr)
                        End If
                  End Select
               End If

               ' Type 2 bars also get kind 15 in slot 2. The lage 2 standard pointer is computed,
               ' and a new chain built, only for aluminium, plastics or alu-plus material; for
               ' other materials slot 2 keeps a found entry or 0.
               If iSprTyp = 2 Then
                  'Kappsprosse
                  iWas = 15
                  BSspr(i).iPtrZP(2) = 0
                  If BSspr(i).iPtrZP(2) = 0 Then
                     If CSaftmerk.material.IsAluminumOrPlasticsOrAluPlus Then iStdptr = ZPPR_ZuordnungIndex_Spr_StdPtr(1, i, iSprTyp, 2)
                  End If
                  BSspr(i).iPtrZP(2) = ZPPR_ZuordnungIndex_Suchen(1, iWas, iId)
                  If gtDaten67.bEigenschaftenChange Then
                     If BSspr(i).iPtrZP(2) > 0 Then
                        If ZPPR_ZuordnungIndex_Variantenwechsel(iStdptr, BSspr(i).iPtrZP(2)) = True Then
                           BS1zpIdx(BSspr(i).iPtrZP(2)).bZugeordnet = False
                           BSspr(i).iPtrZP(2) = 0
                        End If
                     End If
                  End If
                  If BSspr(i).iPtrZP(2) = 0 Then
                     If CSaftmerk.material.IsAluminumOrPlasticsOrAluPlus Then _
                       BSspr(i).iPtrZP(2) = ZPPR_ZuordnungIndex_ZuordnungSTD(1, iWas, iId, iStdptr)
                  End If
               End If
            End If
         End If
      Next i


      'Varianten-Varianten
      For iZzp = 4 To 6
         iId(iZzp) = 0
      Next iZzp
      iWas = 20
      For i = 1 To BSz.vssprueb
         ' iStdptr feeds only the variant check and is set only for alu-plus material; the rebuilt
         ' chain uses each side's own stdptr.
         If CSaftmerk.material.IsAluPlus Then _
           iStdptr = SSKsprvar(BSvssprfeld(i).sysptr).iStdPtr(3)
         iId(0) = Asc_C(BSvssprfeld(i).ebene)
         iId(1) = Asc_C(BSvssprfeld(i).rang)
         iId(2) = BSvssprfeld(i).rnr
         iAnz = BSvssprfeld(i).fptr

         ' The sides form a ring entered at fptr, and the walk advances before it processes a
         ' side. So the side after fptr gets element 3 = 1 and fptr itself comes last: a ring 5 →
         ' 7 → 9 → 5 numbers 7, 9 and 5 as 1, 2 and 3. A zero fptr skips the bar.
         iZzp = iAnz

         If iAnz > 0 Then
            iSprTeil = 0
            Do
               iSprTeil = iSprTeil + 1
               iId(3) = iSprTeil
               iZzp = BSvssprfeldseite(iZzp).wptr
               BSvssprfeldseite(iZzp).iPtrZP = ZPPR_ZuordnungIndex_Suchen(1, iWas, iId)
               If gtDaten67.bEigenschaftenChange Then
                  If BSvssprfeldseite(iZzp).iPtrZP > 0 Then
                     If ZPPR_ZuordnungIndex_Variantenwechsel(iStdptr, BSvssprfeldseite(iZzp).iPtrZP) = True Then
                        BS1zpIdx(BSvssprfeldseite(iZzp).iPtrZP).bZugeordnet = False
                        BSvssprfeldseite(iZzp).iPtrZP = 0
                     End If
                  End If
               End If
               If BSvssprfeldseite(iZzp).iPtrZP = 0 Then
                  BSvssprfeldseite(iZzp).iPtrZP = _
                    ZPPR_ZuordnungIndex_ZuordnungSTD(1, iWas, iId, BSvssprfeldseite(iZzp).stdptr)
               End If
            Loop While iZzp <> iAnz
         End If
      Next i

      csFehlerzeile = iAlt

   End Sub

   ''' <summary>
   ''' Returns the standard pointer for one bar and layer (piLage 0, 1 or 2), or 0 when the bar's
   ''' variant is not positive or no case applies. The variant is read from the bar's user record at
   ''' entry 2 when kztyp has bit 128 set, otherwise entry 1; the same choice picks the qptr used in
   ''' the fallback below.
   ''' </summary>
   Function ZPPR_ZuordnungIndex_Spr_StdPtr(ByVal piDurchlauf As Short, ByVal piIdx As Short, _
        ByVal piSprTyp As Short, ByVal piLage As Short) As Short

      'Beschreibung       : Statushandling fuer einzelne Einleger im Modul
      'Parameter          : piDurchlauf = 1 Standardpositionierung
      '                   :             = 2 Aluminiumpositionierung
      '                   :  piIdx      = Einlegerpointer
      '                   :  piSprTyp   = Sprossentyp
      'Returnwert         : Standardpointer

      Dim iUbir As Short
      Dim iVarIdx As Short
      Dim iSstat As Short
      Dim iVariante As Short

      Dim bMatWood As Boolean
      Dim iAlt As Integer
      iAlt = csFehlerzeile

      csFehlerzeile = 6080172

      ' The wood table SSHsprvar is read only for wood or wood-aluminium material in pass 1; every
      ' other case reads SSKsprvar or the user record.
      If CSaftmerk.material.IsWoodOrWoodAluminum AndAlso piDurchlauf = 1 Then
            bMatWood = True
      End If

      If (Asc_C(BSspr(piIdx).kztyp) And 128) = 128 Then
         'Flügelrahmen
         iUbir = 2
      Else
         iUbir = 1
      End If

      'Index auf die Sprossenbenutzung aus BSspr
      iVarIdx = SPR_IndexBenutzerAusBSspr(piIdx)
      iVariante = BSsprbenutzer(iVarIdx).daten.variante(iUbir)

      If iVariante > 0 Then
         If bMatWood Then
            Select Case piSprTyp
               Case 1
                  'Ovalsprosse (halbrund-halbrund)
                  ZPPR_ZuordnungIndex_Spr_StdPtr = SSHsprvar(iVariante).qptr1
               Case 2
                  'Kappsprosse    Spezialkappe linke Seite siehe auch spr31b2.mAluSprosse ...
                  If piLage = 1 Then 'untere Lage
                     ZPPR_ZuordnungIndex_Spr_StdPtr = SSHsprvar(iVariante).qptr2
                  Else
                     ZPPR_ZuordnungIndex_Spr_StdPtr = SSHsprvar(iVariante).qptr1
                  End If
               Case 3
                  'Dreiecksprosse
                  ZPPR_ZuordnungIndex_Spr_StdPtr = SSHsprvar(iVariante).qptr1
               Case 4, 5
                  'Flachsprosse
                  If piLage = 1 Then 'untere Lage
                     ZPPR_ZuordnungIndex_Spr_StdPtr = SSHsprvar(iVariante).qptr2
                  Else
                     ZPPR_ZuordnungIndex_Spr_StdPtr = SSHsprvar(iVariante).qptr1
                  End If
            End Select

         Else
            Select Case piDurchlauf
               Case 2 'ALU-Positionierung
                  ' In pass 2 the value from STDH_HoleAluVariante must be positive, otherwise 0 is
                  ' returned. Lage 2 still reads iStdPtr(3) of the original variant, while other
                  ' layers read iStdPtr(1) of the returned variant.
                  iSstat = STDH_HoleAluVariante(iVariante)
                  If iSstat > 0 Then   'Aluvariante in Aluliste vorhanden
                     If piLage = 2 Then 'obere Lage
                        ZPPR_ZuordnungIndex_Spr_StdPtr = SSKsprvar(iVariante).iStdPtr(3)
                     Else
                        'Aluvariante liegt oben  + unten
                        'Standardpositionierungsaluvariante = iStdPtr(1)
                        ZPPR_ZuordnungIndex_Spr_StdPtr = SSKsprvar(iSstat).iStdPtr(1)
                     End If
                  End If
               Case Else
                  If piLage = 2 Then 'GFS obere Lage
                     ZPPR_ZuordnungIndex_Spr_StdPtr = SSKsprvar(iVariante).iStdPtr(3)
                  ElseIf piLage = 1 Then 'Fliegenglas obere Lage
                     ZPPR_ZuordnungIndex_Spr_StdPtr = SSKsprvar(iVariante).iStdPtr(2)
                  Else
                     ' Lage 0 prefers the user record's qptr for the chosen frame and falls back
                     ' to the variant's iStdPtr(1) only when that is 0.
                     ZPPR_ZuordnungIndex_Spr_StdPtr = BSsprbenutzer(iVarIdx).daten.qptr(iUbir)
                     If ZPPR_ZuordnungIndex_Spr_StdPtr = 0 Then 'Nicht ausgrenzen/belegt
                        'normale untere Sprosse mit Nut
                        ZPPR_ZuordnungIndex_Spr_StdPtr = SSKsprvar(iVariante).iStdPtr(1)
                     End If
                  End If
            End Select
         End If
      End If

      csFehlerzeile = iAlt

   End Function

   '-----------------------------------------------------------------------------------------
   Function ZPPR_ZuordnungIndex_Suchen(ByVal piDurchlauf As Short, ByVal piWas As Short, _
                                                                    ByRef piId() As Short) As Short

      ' Linear search through BS1zpIdx for pass 1, or BS2zpIdx otherwise, for the first occupied
      ' entry with this kind and all seven key values. Only a chain's first entry receives kind
      ' and key from ZPPR_ZuordnungIndex_Aufnehmen, so a hit is a chain head, and it is marked
      ' bZugeordnet.
      Dim i As Short
      Dim iZz As Short
      Dim bOk As Boolean
      Dim iAlt As Integer
      iAlt = csFehlerzeile
      csFehlerzeile = 6080174

      'Standardbehandlung
      If piDurchlauf = 1 Then
         For i = 1 To BS1z.iZpIdx
            If BS1zpIdx(i).bBelegt Then
               If BS1zpIdx(i).iWas = piWas Then
                  bOk = True
                  ' The first differing element ends the compare; all seven must be equal.
                  For iZz = 0 To 6
                     If BS1zpIdx(i).iId(iZz) <> piId(iZz) Then
                        bOk = False
                        Exit For
                     End If
                  Next iZz
                  If bOk Then
                     ZPPR_ZuordnungIndex_Suchen = i
                     BS1zpIdx(i).bZugeordnet = True
                     csFehlerzeile = iAlt
                     Exit Function
                  End If
               End If
            End If
         Next i
      Else
         For i = 1 To BS2z.iZpIdx
            If BS2zpIdx(i).bBelegt = True And _
               BS2zpIdx(i).iWas = piWas Then
               bOk = True
               For iZz = 0 To 6
                  If BS2zpIdx(i).iId(iZz) <> piId(iZz) Then
                     bOk = False
                     Exit For
                  End If
               Next iZz
               If bOk = True Then
                  ZPPR_ZuordnungIndex_Suchen = i
                  BS2zpIdx(i).bZugeordnet = True
                  csFehlerzeile = iAlt
                  Exit Function
               End If
            End If
         Next i
      End If

      ' No match leaves the pool unchanged and returns 0, which callers treat as a request to
      ' build a chain.
      ZPPR_ZuordnungIndex_Suchen = 0
      csFehlerzeile = iAlt

   End Function

   '---------------------------------------------------------------------------------------
   Function ZPPR_ZuordnungIndex_ZuordnungSTD(ByVal piDurchlauf As Short, _
                                             ByVal piWas As Short, _
                                             ByRef piId() As Short, _
                                             ByVal piStdPtr As Short) As Short

      ' Builds a new chain whose entries reference each record from iZptr to iZptr + iZanz - 1,
      ' marks its head bZugeordnet and returns the head index. It returns 0 when the count is 0 or
      ' less. For wood or wood-aluminium in pass 1 the range comes from the SSH table chosen by
      ' piWas; otherwise it always comes from SSKhpv.
      Dim i As Short
      Dim iLastIdx As Short
      Dim iAnzahl As Short
      Dim iZptr As Short
      Dim iModus As Short
      Dim bALU As Boolean
      Dim iAlt As Integer
      iAlt = csFehlerzeile
      csFehlerzeile = 6080176

      'Standardbehandlung
      If CSaftmerk.material.IsWoodOrWoodAluminum AndAlso piDurchlauf = 1 Then
             bALU = True
      End If

      ' A piWas with no case here, such as 23, leaves iZptr and iAnzahl at 0, so no chain is built
      ' and 0 is returned.
      If bALU Then
         Select Case piWas
            Case 1, 2   'Fenster, Haustuer
               iZptr = SSHaufd(piStdPtr).iZptr
               iAnzahl = SSHaufd(piStdPtr).iZanz
            Case 3, 22  'Einleger, Abdeckleisten
               iZptr = SSHevq(piStdPtr).iZptr
               iAnzahl = SSHevq(piStdPtr).iZanz
            Case 4, 5, 6, 7, 21   'Fenster, Fensterrahmen, Stulp, Aufnahme, Fuellung
               iZptr = SSHbldq(piStdPtr).iZptr
               iAnzahl = SSHbldq(piStdPtr).iZanz
            Case 8, 10, 11  'Gewaehr,   Gewaehrlage, Scheiben
               iZptr = SSHflgq(piStdPtr).iZptr
               iAnzahl = SSHflgq(piStdPtr).iZanz
            Case 12 'Sprosse
               iZptr = SSHsprgq(piStdPtr).iZptr
               iAnzahl = SSHsprgq(piStdPtr).iZanz
            Case 13, 14    'Sprosse
               iZptr = SSHsprgq(piStdPtr).iZptr
               iAnzahl = SSHsprgq(piStdPtr).iZanz
            Case 16, 17, 18      'Sprosse
               iZptr = SSHsprq(piStdPtr).iZptr
               iAnzahl = SSHsprq(piStdPtr).iZanz
            Case 20            'Unterteilungssprossen
               iZptr = SSHsprrq(piStdPtr).iZptr
               iAnzahl = SSHsprrq(piStdPtr).iZanz
         End Select
      Else
         iZptr = SSKhpv(piStdPtr).iZptr
         iAnzahl = SSKhpv(piStdPtr).iZanz
      End If

      If iAnzahl > 0 Then
         ' Example: iZptr 40 with a count of 3 appends entries referencing 40, 41 and 42. iLastIdx
         ' starts at 0, so the first call writes the key, and the slot it returns is kept in
         ' iModus as the head.
         For i = iZptr To iZptr + iAnzahl - 1
            If piDurchlauf = 1 Then
               Call ZPPR_ZuordnungIndex_Aufnehmen(iLastIdx, i, piWas, piId, BS1z, BS1zpIdx)
            Else
               Call ZPPR_ZuordnungIndex_Aufnehmen(iLastIdx, i, piWas, piId, BS2z, BS2zpIdx)
            End If
            If i = iZptr Then iModus = iLastIdx
         Next i

         If piDurchlauf = 1 Then
            BS1zpIdx(iModus).bZugeordnet = True
         Else
            BS2zpIdx(iModus).bZugeordnet = True
         End If

      End If

      ZPPR_ZuordnungIndex_ZuordnungSTD = iModus
      csFehlerzeile = iAlt

   End Function

   '-------------------------------------------------------------------------------
   Sub ZPPR_ZuordnungIndex_Aufnehmen(ByRef piLastIdx As Short, _
                                     ByVal piIdx As Short, _
                                     ByVal piWas As Short, _
                                     ByRef piId() As Short, _
                                     ByRef BS0z As Tzaehler, _
                                     ByRef BS0zpIdx() As TZusatzZumProfilIndex)

      'Beschreibung       : erzeugt eine Querverweisliste
      'Parameter          : piIdx         = referenzierender Index
      '                     piWas         = Konstruktionsmerkmal
      '                     piId          = Identifizierungsfelder
      '                     piLastIdx     = letzter Index
      'Returnwert         : piLastIdx     = neuer letzter Index

      Dim i As Short
      ' Appends one entry to a chain. It takes a slot from ZPPR_HoleZusatzProfilIndex, stores the
      ' referenced record in iIdx, links it after piLastIdx, and hands the new slot back through
      ' piLastIdx for the next call. Only when piLastIdx is 0, at the start of a chain, are the
      ' kind and key copied in.
      Dim iidx As Short

      Dim iAlt As Integer
      iAlt = csFehlerzeile
      csFehlerzeile = 6080178

      iidx = ZPPR_HoleZusatzProfilIndex(BS0z, BS0zpIdx)

      If piLastIdx = 0 Then
         BS0zpIdx(iidx).iWas = piWas

         For i = 0 To 6
            BS0zpIdx(iidx).iId(i) = piId(i)
         Next i

      End If

      BS0zpIdx(iidx).iIdx = piIdx
      ' The new entry becomes the tail, so its forward link is 0; a head keeps a backward link of
      ' 0.
      BS0zpIdx(iidx).iWptr = 0

      If piLastIdx = 0 Then
         BS0zpIdx(iidx).iZptr = 0
      Else
         ' Links both ways: the previous tail points forward to the new slot, and the new slot
         ' points back to it.
         BS0zpIdx(piLastIdx).iWptr = iidx
         BS0zpIdx(iidx).iZptr = piLastIdx
      End If

      piLastIdx = iidx
      csFehlerzeile = iAlt

   End Sub

   '-----------------------------------------------------------------------------
   Function ZPPR_HoleZusatzProfilIndex(ByRef BS0z As Tzaehler, ByRef BS0zpIdx() As TZusatzZumProfilIndex) As Short
      'Beschreibung       : Anzahl an Index-Zusatzprofil-Eintraegen fuer ein Profil 
      'Parameter          : -
      'Returnwert         : Laenge

      Dim i As Short
      ' Hands out a slot in the given pool. The first entry from 1 to the count with bBelegt False
      ' is reinitialised with TypeInit and reused; otherwise the array grows by one, the counter
      ' rises, and the new last index is returned. Index 0 is never handed out, and released
      ' entries that keep bBelegt set are not reused.
      Dim iAlt As Integer
      iAlt = csFehlerzeile
      csFehlerzeile = 6080180

      For i = 1 To BS0z.iZpIdx
         If BS0zpIdx(i).bBelegt = False Then
            TypeInit(Of TZusatzZumProfilIndex)(i, BS0zpIdx)
            BS0zpIdx(i).bBelegt = True

            ZPPR_HoleZusatzProfilIndex = i
            csFehlerzeile = iAlt
            Exit Function
         End If
      Next i

      ' Example: with a count of 4 and all four occupied, the count becomes 5, the array is
      ' resized to 0..5 keeping existing entries, and 5 is returned.
      BS0z.iZpIdx = BS0z.iZpIdx + 1
      ReDim Preserve BS0zpIdx(BS0z.iZpIdx)

      Initialize(BS0zpIdx)
      BS0zpIdx(BS0z.iZpIdx).bBelegt = True

      ZPPR_HoleZusatzProfilIndex = BS0z.iZpIdx
      csFehlerzeile = iAlt

   End Function

   '-----------------------------------------------------------------------------
   Function ZPPR_HoleZusatzProfil(ByRef BS0z As Tzaehler, ByRef BS0zpProf() As TZusatzZumProfil) As Short

      'Beschreibung       : Anzahl an Zusatzprofil-Eintraegen fuer ein Profil
      'Parameter          : -
      'Returnwert         : Laenge

      Dim i As Short
      ' Same slot allocation as ZPPR_HoleZusatzProfilIndex, applied to the TZusatzZumProfil pool
      ' counted by iZpProf: a free slot is reused first, otherwise the array grows by one.
      Dim iAlt As Integer
      iAlt = csFehlerzeile
      csFehlerzeile = 6080182

      For i = 1 To BS0z.iZpProf
         If BS0zpProf(i).bBelegt = False Then
            TypeInit(Of TZusatzZumProfil)(i, BS0zpProf)
            BS0zpProf(i).bBelegt = True

            ZPPR_HoleZusatzProfil = i
            csFehlerzeile = iAlt
            Exit Function
         End If
      Next i

      ' The counter is raised before the resize, so the new upper bound equals the count and the
      ' returned index is the last element.
      BS0z.iZpProf = BS0z.iZpProf + 1
      ReDim Preserve BS0zpProf(BS0z.iZpProf)

      Initialize(BS0zpProf)
      BS0zpProf(BS0z.iZpProf).bBelegt = True

      ZPPR_HoleZusatzProfil = BS0z.iZpProf
      csFehlerzeile = iAlt

   End Function

End Module
