' Checks whether the profiles around a field allow a given filling type, and provides lookups in
' the filling flag, filling object, filling item and glass product tables, which are keyed by
' Ebene+Rang strings. FLLG_ProfileZulaessig walks the ring of neighbouring fields and chooses the
' profile table by material and by the field's Rollen bit. It passes each disallowed profile
' identifier to FLLG_ProfileZulaessig_KbezHinzu, which builds a bracketed, slash-separated list
' without duplicates. FLLG_BearbeitungsDaten chains the object search, the field expansion and the
' flag search to list the fields to process, each with an opening direction. Every routine saves
' csFehlerzeile, sets its own constant and restores the saved value on every exit path.
Imports Telbetra.Construction.Text.StringTools
Imports Telbetra.Construction.Types

Partial Public Module erf706

  ' Prüfen ob bei der Bestellung aufgrund der Fuellung ein Profil nicht
  ' zugelassen ist. Wenn ja wird eine Fehlermeldung hinzugefügt.
  Public Function FLLG_ProfileZulaessig(ByVal piFeldNr As Short, ByVal piFuellArt As Short, ByRef psFehler As String) As Boolean

    ' The constant stays in csFehlerzeile for the duration of the call. The caller's value is kept
    ' in vsave and written back before returning, so nested calls leave the outer marker
    ' unchanged.
    Const csTHIS_PROC As Integer = 6186032
    Dim vsave As Integer = csFehlerzeile
    csFehlerzeile = csTHIS_PROC

    Dim iFlNr As Short
    Dim iFl As Short
    Dim iSnr As Short
    Dim iSnr2 As Short
    ' Slots 0 to 3 receive the ring fields whose kurs is "1", "3", "5" or "7". A slot keeps 0 if
    ' no field with that kurs appears in the ring.
    Dim aiNachbFls(3) As Short
    Dim bRet As Boolean
    Dim bRollenFeld As Boolean
    Dim iSprossenFeld As Short

    bRet = True
    psFehler = ""

    ' The field counts as a Rollen field when bit &H40 of the character code returned by Asc_C is
    ' set. For example, code &H41 gives True and &H01 gives False.
    bRollenFeld = (Asc_C(BSfeldueb(piFeldNr).hz) And &H40) = &H40

    ' kein Zeileinlegerfeld
    iFlNr = BSfeldueb(piFeldNr).fptr(1)
    ' The walk starts at the first field pointer. If bit 4 of kz is set there, the start moves
    ' once to its Nachfolgerflg successor, and that field becomes the ring's end marker.
    iFl = iFlNr
    If (Asc_C(BS1felds(iFl).kz) And 4) = 4 Then
      ' Zeileinlegerfeld
      iFl = Nachfolgerflg(iFl, 4, BS1felds, False)
      iFlNr = iFl
    End If
    ' The loop follows Nachfolgerflg until it comes back to iFlNr, so the successors must close
    ' into a ring or the loop does not end. A later field with the same kurs overwrites an earlier
    ' one in its slot.
    Do
      ' Profile der 4 möglichen Nachbarfelder (in der richtigen Reihenfolge)
      ' sammeln
      If BS1felds(iFl).kurs = "1" Then
        aiNachbFls(0) = iFl
      ElseIf BS1felds(iFl).kurs = "3" Then
        aiNachbFls(1) = iFl
      ElseIf BS1felds(iFl).kurs = "5" Then
        aiNachbFls(2) = iFl
      ElseIf BS1felds(iFl).kurs = "7" Then
        aiNachbFls(3) = iFl
      End If

      iFl = Nachfolgerflg(iFl, 4, BS1felds, False)
    Loop While iFl <> iFlNr

    ' Baut Sprosse bei Aluminiummaterial
    Dim sBoden As Single
    ' Rollen fields examine only the kurs "7" neighbour in slot 3. All other fields check all four
    ' slots in the Else branch below.
    If bRollenFeld Then
      If CSaftmerk.material.IsWoodAluminum Then
        ' sBoden is the midpoint of ax and ex of the kurs "7" neighbour; for example, ax 40 and ex
        ' 20 give 30. It is computed only for wood-aluminium and is read only inside
        ' wood-aluminium branches.
        sBoden = (BS1felds(aiNachbFls(3)).aussen.ax + BS1felds(aiNachbFls(3)).aussen.ex) / 2
      End If

      ' A BSurfelds snr above 1000 carries an offset: subtracting 1000 gives the prs index, so
      ' 1012 becomes 12.
      If BSurfelds(BS1felds(aiNachbFls(3)).snr).snr > 1000 Then
        ' Seitenkaster Profil-Holz oder Profil bei Aluminium
        iSnr2 = BSurfelds(BS1felds(aiNachbFls(3)).snr).snr - 1000
        If CSaftmerk.material.IsWoodAluminum Then

          ' When bit 4 of the BS2prs kz is set, the check uses the bar entry in BS2bld instead of
          ' the profile itself. That entry is found by its snr, which is 1000 plus the prs index.
          If (Asc_C(BS2prs(iSnr2).kz) And 4) = 4 Then

            iSprossenFeld = 1000 + iSnr2
            ' The first BS2bld entry that has fz other than "F", kurs "7", the matching snr and
            ' sBoden strictly between ex and ax decides the result. The loop stops there whether
            ' the profile is allowed or not.
            For iFl = 1 To BS2z.bld
              If BS2bld(iFl).fz <> "F" And _
                BS2bld(iFl).kurs = "7" _
                AndAlso BS2bld(iFl).snr = iSprossenFeld Then

                If sBoden > BS2bld(iFl).aussen.ex And _
                sBoden < BS2bld(iFl).aussen.ax Then
                  ' A profile is allowed when iZulFuellVar shares at least one bit with
                  ' piFuellArt. For example, 6 And 2 = 2 is allowed, while 6 And 1 = 0 adds sKbez
                  ' to the error list.
                  If (SSKhp(SSKhpv(BS2bld(iFl).stdptr).iPtrHP).iZulFuellVar And piFuellArt) <> 0 Then
                    Exit For
                  Else
                    FLLG_ProfileZulaessig_KbezHinzu(SSKhpv(BS2bld(iFl).stdptr).sKbez, psFehler)
                    Exit For
                  End If
                End If

              End If

            Next iFl


          ElseIf BS2prs(iSnr2).stdptr > 5000 Then
            ' A stdptr above 5000 is resolved through BS2pfueb. The first entry with pnr equal to
            ' iSnr2 decides, and its last part in BS2pfteil (tptr + anzt - 1) supplies the
            ' profile; for example, tptr 10 and anzt 3 select part 12.
            For iFl = 1 To BS2z.pfu
              If BS2pfueb(iFl).pnr = iSnr2 Then
                If (SSKhp(SSKhpv(BS2pfteil(BS2pfueb(iFl).tptr + BS2pfueb(iFl).anzt - 1).stdptr).iPtrHP).iZulFuellVar And piFuellArt) <> 0 Then
                  Exit For
                Else
                  FLLG_ProfileZulaessig_KbezHinzu(SSKhpv(BS2pfteil(BS2pfueb(iFl).tptr + BS2pfueb(iFl).anzt - 1).stdptr).sKbez, psFehler)
                  Exit For
                End If
              End If

            Next iFl

          Else 'falls Profilkaster in Version 2.0 in Alu
            ' Otherwise stdptr points directly into SSKhpv, and SSKhpv's iPtrHP leads to the SSKhp
            ' entry that holds the allowed filling bits.
            If (SSKhp(SSKhpv(BS2prs(iSnr2).stdptr).iPtrHP).iZulFuellVar And piFuellArt) = 0 Then
              FLLG_ProfileZulaessig_KbezHinzu(SSKhpv(BS2prs(iSnr2).stdptr).sKbez, psFehler)
            End If

          End If


        Else

          ' Materials other than wood-aluminium repeat the same pattern on the BS1 tables. Wood
          ' reads SSHbldq and reports profnr as text, while other materials read SSKhp through
          ' SSKhpv and report sKbez.
          If BS1prs(iSnr2).stdptr > 5000 Then
            For iFl = 1 To BS1z.pfu
              If BS1pfueb(iFl).pnr = iSnr2 Then
                If CSaftmerk.material.IsWood Then
                  If (SSHbldq(BS1pfteil(BS1pfueb(iFl).tptr + BS1pfueb(iFl).anzt - 1).stdptr).iZulFuellVar And piFuellArt) <> 0 Then
                    Exit For
                  Else
                    FLLG_ProfileZulaessig_KbezHinzu(SSHbldq(BS1pfteil(BS1pfueb(iFl).tptr + BS1pfueb(iFl).anzt - 1).stdptr).profnr.ToString, psFehler)
                    Exit For
                  End If
                ElseIf (SSKhp(SSKhpv(BS1pfteil(BS1pfueb(iFl).tptr + BS1pfueb(iFl).anzt - 1).stdptr).iPtrHP).iZulFuellVar And piFuellArt) <> 0 Then
                  Exit For
                Else
                  FLLG_ProfileZulaessig_KbezHinzu(SSKhpv(BS1pfteil(BS1pfueb(iFl).tptr + BS1pfueb(iFl).anzt - 1).stdptr).sKbez, psFehler)
                  Exit For
                End If
              End If

            Next iFl

          ElseIf CSaftmerk.material.IsWood Then

            If (SSHbldq(BS1prs(iSnr2).stdptr).iZulFuellVar And piFuellArt) = 0 Then
              FLLG_ProfileZulaessig_KbezHinzu(SSHbldq(BS1prs(iSnr2).stdptr).profnr.ToString, psFehler)
            End If

          ElseIf (SSKhp(SSKhpv(BS1prs(iSnr2).stdptr).iPtrHP).iZulFuellVar And piFuellArt) = 0 Then
            FLLG_ProfileZulaessig_KbezHinzu(SSKhpv(BS1prs(iSnr2).stdptr).sKbez, psFehler)

          End If

        End If

      Else
        ' Without the offset, the BSurfelds snr indexes BS1bld, whose own snr can carry the 1000
        ' offset again.
        iSnr = BSurfelds(BS1felds(aiNachbFls(3)).snr).snr
        If BS1bld(iSnr).snr > 1000 Then

          If CSaftmerk.material.IsWoodAluminum Then

            ' Seitenkaster Profil-Holz oder Profil bei Aluminium
            iSnr2 = BS1bld(iSnr).snr - 1000
            If (Asc_C(BS2prs(iSnr2).kz) And 4) = 4 Then

              iSprossenFeld = 1000 + iSnr2
              For iFl = 1 To BS2z.bld
                If BS2bld(iFl).fz <> "F" And _
                   BS2bld(iFl).kurs = "7" _
                  AndAlso BS2bld(iFl).snr = iSprossenFeld Then


                  If sBoden > BS2bld(iFl).aussen.ex And _
                  sBoden < BS2bld(iFl).aussen.ax Then

                    If (SSKhp(SSKhpv(BS2bld(iFl).stdptr).iPtrHP).iZulFuellVar And piFuellArt) <> 0 Then
                      Exit For
                    Else
                      FLLG_ProfileZulaessig_KbezHinzu(SSKhpv(BS2bld(iFl).stdptr).sKbez, psFehler)
                      Exit For
                    End If
                  End If

                End If

              Next iFl

            ElseIf BS2prs(iSnr2).stdptr > 5000 Then
              For iFl = 1 To BS2z.pfu
                If BS2pfueb(iFl).pnr = iSnr2 Then
                  If (SSKhp(SSKhpv(BS2pfteil(BS2pfueb(iFl).tptr + BS2pfueb(iFl).anzt - 1).stdptr).iPtrHP).iZulFuellVar And piFuellArt) <> 0 Then
                    Exit For
                  Else
                    FLLG_ProfileZulaessig_KbezHinzu(SSKhpv(BS2pfteil(BS2pfueb(iFl).tptr + BS2pfueb(iFl).anzt - 1).stdptr).sKbez, psFehler)
                    Exit For
                  End If
                End If

              Next iFl

            Else 'falls Profilkaster in Version 2.0 in Alu

              If (SSKhp(SSKhpv(BS2prs(iSnr2).stdptr).iPtrHP).iZulFuellVar And piFuellArt) = 0 Then
                FLLG_ProfileZulaessig_KbezHinzu(SSKhpv(BS2prs(iSnr2).stdptr).sKbez, psFehler)
              End If

            End If

          Else

            If CSaftmerk.material.IsWood Then

              ' For wood, only a stdptr below 1000 is looked up in SSHbldq. Larger values add
              ' nothing to the error list.
              If BS1bld(iSnr).stdptr < 1000 Then
                If (SSHbldq(BS1bld(iSnr).stdptr).iZulFuellVar And piFuellArt) = 0 Then
                  FLLG_ProfileZulaessig_KbezHinzu(SSHbldq(BS1bld(iSnr).stdptr).profnr.ToString, psFehler)
                End If
              End If

            ElseIf (SSKhp(SSKhpv(BS1bld(iSnr).stdptr).iPtrHP).iZulFuellVar And piFuellArt) = 0 Then
              FLLG_ProfileZulaessig_KbezHinzu(SSKhpv(BS1bld(iSnr).stdptr).sKbez, psFehler)

            End If

          End If

        Else


          ' Baut Sprosse bei Aluminiummaterial
          If CSaftmerk.material.IsWoodAluminum Then

            ' With no offset on BS1bld, its snr is used unchanged as the bar field number to match
            ' in BS2bld.
            iSprossenFeld = BS1bld(iSnr).snr

            For iFl = 1 To BS2z.bld
              If BS2bld(iFl).fz <> "F" And _
                 BS2bld(iFl).kurs = "7" _
                 AndAlso BS2bld(iFl).snr = iSprossenFeld Then


                If sBoden > BS2bld(iFl).aussen.ex And _
                 sBoden < BS2bld(iFl).aussen.ax Then


                  If (SSKhp(SSKhpv(BS2bld(iFl).stdptr).iPtrHP).iZulFuellVar And piFuellArt) <> 0 Then
                    Exit For
                  Else
                    FLLG_ProfileZulaessig_KbezHinzu(SSKhpv(BS2bld(iFl).stdptr).sKbez, psFehler)
                    Exit For
                  End If
                End If

              End If

            Next iFl

          ElseIf CSaftmerk.material.IsWood Then

            If BS1bld(iSnr).stdptr < 1000 Then

              If (SSHbldq(BS1bld(iSnr).stdptr).iZulFuellVar And piFuellArt) = 0 Then
                FLLG_ProfileZulaessig_KbezHinzu(SSHbldq(BS1bld(iSnr).stdptr).profnr.ToString, psFehler)
              End If
            End If

          ElseIf (SSKhp(SSKhpv(BS1bld(iSnr).stdptr).iPtrHP).iZulFuellVar And piFuellArt) = 0 Then
            FLLG_ProfileZulaessig_KbezHinzu(SSKhpv(BS1bld(iSnr).stdptr).sKbez, psFehler)

          End If

        End If

      End If


    Else

      ' kein Rollen-Feld
      For iFl = 0 To 3
        ' Every slot is checked on its own, so several neighbours can each add an identifier.
        ' Wood-aluminium reads BS2felds at the indices collected from BS1felds.
        If CSaftmerk.material.IsWoodAluminum Then
          If (SSKhp(SSKhpv(BS2felds(aiNachbFls(iFl)).stdptr).iPtrHP).iZulFuellVar And piFuellArt) = 0 Then
            FLLG_ProfileZulaessig_KbezHinzu(SSKhpv(BS2felds(aiNachbFls(iFl)).stdptr).sKbez, psFehler)
          End If
        ElseIf CSaftmerk.material.IsWood Then
          If (SSHflgq(BS1felds(aiNachbFls(iFl)).stdptr).iZulFuellVar And piFuellArt) = 0 Then
            FLLG_ProfileZulaessig_KbezHinzu(SSHflgq(BS1felds(aiNachbFls(iFl)).stdptr).profnr.ToString, psFehler)
          End If
        Else
          If (SSKhp(SSKhpv(BS1felds(aiNachbFls(iFl)).stdptr).iPtrHP).iZulFuellVar And piFuellArt) = 0 Then
            FLLG_ProfileZulaessig_KbezHinzu(SSKhpv(BS1felds(aiNachbFls(iFl)).stdptr).sKbez, psFehler)
          End If
        End If
      Next

    End If

    ' KbezHinzu opens the list with " [" but never closes it, so the bracket is closed here
    ' exactly once. For example, " [A/B" becomes " [A/B]", and any entry makes the result False.
    If psFehler <> "" Then
      psFehler = psFehler & "]"
      bRet = False
    End If

    FLLG_ProfileZulaessig = bRet

    csFehlerzeile = vsave

  End Function

  ''' <summary>
  ''' Appends psKbez to the error text. The first entry starts " [" + identifier, and later ones
  ''' follow a "/". The duplicate check appends "/" to the current text and searches for "[id/" or
  ''' "/id/", so only whole entries match. With " [12/123", adding "12" finds "[12/" and is skipped,
  ''' while adding "1" matches neither and is appended.
  ''' </summary>
  Public Sub FLLG_ProfileZulaessig_KbezHinzu(ByVal psKbez As String, ByRef psFehler As String)

    Const csTHIS_PROC As Integer = 6186033
    Dim vsave As Integer = csFehlerzeile
    csFehlerzeile = csTHIS_PROC

    Dim sFeh As String = String.Empty
    Dim sProd As String = String.Empty
    Dim sSearch As String = String.Empty

    If psFehler = "" Then
      psFehler = psFehler & " [" & psKbez
    Else
      sFeh = psFehler & "/"
      sProd = "[" & psKbez & "/"
      sSearch = "/" & psKbez & "/"
      If InStr(sFeh, sProd) = 0 AndAlso InStr(sFeh, sSearch) = 0 Then
        psFehler = psFehler & "/" & psKbez
      End If
    End If

    csFehlerzeile = vsave

  End Sub

  ' Im Füllungsflaggen-Array suchen. Übergabe: Ebene + Rang, Returniert den
  ' Index des korrespondierenden Feldes, 0 wenn nicht gefunden.
  Public Function FLLG_SucheTuerFuellungsFeld(ByVal psEbeneRang As String) As Short

    Const csTHIS_PROC As Integer = 6186034
    Dim vsave As Integer = csFehlerzeile
    csFehlerzeile = csTHIS_PROC

    Dim i As Short

    ' Linear search in which the first match wins. It returns 0 when no sFeldID equals the key or
    ' when BSz.iFuellFlg is 0.
    FLLG_SucheTuerFuellungsFeld = 0
    For i = 1 To BSz.iFuellFlg

      If BSfuellflg(i).sFeldID = psEbeneRang Then
        FLLG_SucheTuerFuellungsFeld = i
        Exit For
      End If

    Next i

    csFehlerzeile = vsave

  End Function

  ' Im Objektfüllungs-Array suchen und alle zugehörigen Felder checken
  ' Übergabe: Ebene + Rang; Returniert den Index des gefundenen Objektes. Wenn
  ' 0 zurückkommt, wurde nichts gefunden.
  Public Function FLLG_SucheTuerFuellungsObjekt(ByVal psEbeneRang As String) As Short

    Const csTHIS_PROC As Integer = 6186036
    Dim vsave As Integer = csFehlerzeile
    csFehlerzeile = csTHIS_PROC

    Dim i As Short
    Dim k As Short

    ' im Füllungsfelder-Array nachsehen

    FLLG_SucheTuerFuellungsObjekt = 0
    ' Only entries with bBelegt set are searched. sFeldIDs is compared in pairs starting at odd
    ' positions, so "1213" matches "12" and "13" but not "21". The restore happens before the
    ' early exit as well.
    For i = 1 To BSz.iFuellObj

      If BSfuellobj(i).bBelegt Then
        ' nicht leereinträge überprüfen

        For k = 1 To Len(BSfuellobj(i).sFeldIDs) Step 2
          If Mid(BSfuellobj(i).sFeldIDs, k, 2) = psEbeneRang Then
            FLLG_SucheTuerFuellungsObjekt = i
            csFehlerzeile = vsave
            Exit Function
          End If
        Next k

      End If

    Next i

    csFehlerzeile = vsave

  End Function

  ' Für Übergebenen Index aus Füllungs-Objekte-Array die
  ' Feldnummern abholen.
  Public Sub FLLG_HoleTuerFuellungsObjektFelder(ByVal piIdx As Short, ByRef piAnz As Short, ByRef piFeldNr As Short())

    Const csTHIS_PROC As Integer = 6186038
    Dim vsave As Integer = csFehlerzeile
    csFehlerzeile = csTHIS_PROC

    Dim i As Short
    Dim k As Short
    Dim iLen As Short

    ' Each character pair becomes one field number: the first character is passed as Ebene and the
    ' second as Rang. Results are stored from index 1, so "1213" yields piAnz 2 in piFeldNr(1) and
    ' piFeldNr(2).
    iLen = Len(BSfuellobj(piIdx).sFeldIDs)

    piAnz = iLen \ 2

    ReDim piFeldNr(piAnz)
    k = 0
    For i = 1 To iLen Step 2
      k = k + 1
      piFeldNr(k) = ALLG_FeldAusEbeneRang(Mid$(BSfuellobj(piIdx).sFeldIDs, i, 1), Mid$(BSfuellobj(piIdx).sFeldIDs, i + 1, 1))
    Next i

    csFehlerzeile = vsave

  End Sub

  ' Füllungsdatenbereich "aufspannen"
  Public Sub FLLG_HoleTuerFuellungsDatenBereich(ByVal psEbeneRang As String, ByRef piVon As Short, ByRef piBis As Short)

    Const csTHIS_PROC As Integer = 6186040
    Dim vsave As Integer = csFehlerzeile
    csFehlerzeile = csTHIS_PROC

    Dim i As Short

    ' The initial values form an empty range. Entries with iId 1 act as headers holding an
    ' Ebene+Rang key.
    piVon = 1  ' nicht gültige werte
    piBis = 0

    For i = 1 To BSz.iFuellDat

      If BSfuellitem(i).iId = 1 Then
        If BSfuellitem(i).sItem = psEbeneRang Then
          ' The range begins right after the matching header and runs provisionally to the end of
          ' the table.
          piVon = i + 1
          piBis = BSz.iFuellDat
          Exit For
        End If
      End If

    Next i

    ' The range is cut just before the next header. For example, with headers at 3 and 8 and a
    ' match at 3, the result is 4 to 7.
    For i = piVon To BSz.iFuellDat

      If BSfuellitem(i).iId = 1 Then
        piBis = i - 1
        Exit For
      End If

    Next i

    csFehlerzeile = vsave

  End Sub

  ' Splittung der Information eines Füllungsitems in a Array aus strings.
  ' Übergabe: FuellItem, das zerlegt werden soll; Returniert die
  ' informationen in einem Array
  Public Sub FLLG_SplitteTuerFuellungsItem(ByVal psItem As String, ByRef psDaten As String())

    Const csTHIS_PROC As Integer = 6186041
    Dim vsave As Integer = csFehlerzeile
    csFehlerzeile = csTHIS_PROC

    Dim i As Integer
    Dim k As Integer

    Dim aTmp As String()

    ' Splits on Chr(1). psDaten must already be sized by the caller to hold every part and at
    ' least indices 0 to 2. Unfilled positions up to 2 are set empty, so "a" & Chr(1) & "b" gives
    ' "a", "b", "".
    aTmp = Split(psItem, Chr(1), -1, CompareMethod.Binary)
    k = UBound(aTmp)
    For i = 0 To k
      psDaten(i) = aTmp(i)
    Next i

    For i = k + 1 To 2
      psDaten(i) = String.Empty
    Next i

    csFehlerzeile = vsave

  End Sub

  ' Bearbeitungsdaten extrahieren.
  ' Bearbeitung ist immer das ganze Element.
  ' Prod ist der Produzentenkraenzchen-Code. Wenn er übergeben wird, werden
  ' die Bearbeitungsdaten eines Objekts ausgelesen. Dabei wird dann auch
  ' "psProduzent" besetzt. Wenn er nicht übergeben wird, muß "psProduzent"
  ' den Produzentenkraenzchen-Code als Übergabe enthalten
  Public Sub FLLG_BearbeitungsDaten(ByVal piAnz As Short, ByRef piFeldNr As Short(), ByVal psProduzent As String, ByRef piIdxObj As Short, ByRef piAnzBearb As Short, ByRef ptBearb As FuellungsGeneratorBearbeitung())

    Const csTHIS_PROC As Integer = 6186042
    Dim vsave As Integer = csFehlerzeile
    csFehlerzeile = csTHIS_PROC

    Dim i As Short
    Dim iAnzObj As Short
    Dim bFl As Boolean
    Dim bFlw() As Boolean
    Dim iObjekt(1) As Short
    Dim sPos() As String
    Dim iFlNr As Short
    Dim bHolz As Boolean
    Dim iOeffn As Short

    'bei FeldElementen RollenElement oder
    '                        RahmenElement immer beide bearbeiten
    ReDim bFlw(BSz.feldueb)
    ReDim sPos(BSz.feldueb)
    Utility.Initialize(sPos, String.Empty)
    bHolz = CSaftmerk.material.IsWood

    piIdxObj = 0
    piAnzBearb = 0
    ReDim ptBearb(1)
    Utility.Initialize(ptBearb)

    ' With an empty psProduzent, the object is found from the first given field's Ebene+Rang. All
    ' of that object's fields are then marked, each with sPos from its flag entry. Otherwise
    ' exactly the passed fields are marked, and their sPos stays empty.
    If psProduzent = "" Then

      piIdxObj = FLLG_SucheTuerFuellungsObjekt(BSfeldueb(piFeldNr(1)).ebene & BSfeldueb(piFeldNr(1)).rang)

      FLLG_HoleTuerFuellungsObjektFelder(piIdxObj, iAnzObj, iObjekt)
      For i = 1 To iAnzObj
        bFlw(iObjekt(i)) = True

        iFlNr = FLLG_SucheTuerFuellungsFeld(BSfeldueb(iObjekt(i)).ebene & BSfeldueb(iObjekt(i)).rang)
        sPos(iObjekt(i)) = BSfuellflg(iFlNr).sPos

      Next i


    Else

      For i = 1 To piAnz
        bFlw(piFeldNr(i)) = True
      Next i

    End If

    ' DEN REST AUFFÜLLEN
    For i = 1 To BSz.feldueb

      If Not bFlw(i) Then
        If FLLG_FuellungsGeneratorFaehig(i, True, "") Then
          bFlw(i) = True
        End If
      End If

    Next

    ' One ptBearb entry is created per marked field, numbered from 1 in ascending field order.
    For i = 1 To BSz.feldueb
      If bFlw(i) Then
        piAnzBearb = piAnzBearb + 1
        ReDim Preserve ptBearb(piAnzBearb)
        Utility.Initialize(ptBearb)
        ptBearb(piAnzBearb).iFeldNr = i
        ptBearb(piAnzBearb).bChecked = bFlw(i)
        ptBearb(piAnzBearb).sPos = sPos(i)
        bFl = False
        ' The direction starts at 1 and each condition flips it: a fitting with sBildStil "G", and
        ' for non-wood also STDK_Zeinleger and an outward-opening system. For example, "G" plus a
        ' true Zeinleger flips twice and gives 1.
        If BSfeldupd(i).bptr > 0 Then
          If BSbeschlag(BSfeldupd(i).bptr).sBildStil = "G" Then
            bFl = True
          End If
          If Not bHolz Then
            If STDK_Zeinleger(i, 0, "") Then
              bFl = Not bFl
            End If
            If BSfeldueb(i).fsys(1) > 0 Then
              ' neue Form mit Flaggen für außen und innen
              If SSKfsysa(SSKfsysv(BSfeldueb(i).fsys(1)).iPtrAllg).bSystemAussenOeffnend Then
                ' Außenöffnung erwünscht, kehre immer um
                bFl = Not bFl
              End If
            End If
          End If
        End If
        If bFl Then
          iOeffn = 2
        Else
          iOeffn = 1
        End If
        ptBearb(piAnzBearb).iOeffnungsRichtung = iOeffn
      End If
    Next

    csFehlerzeile = vsave

  End Sub

  Public Sub FLLG_LeseGlasProduktAusFuellDaten(ByVal piIdx As Short, ByRef ptUmGlasProdukt As UmGlasProdukt)

    Const csTHIS_PROC As Integer = 6186044
    Dim vsave As Integer = csFehlerzeile
    csFehlerzeile = csTHIS_PROC

    ' Counterpart of FLLG_SchreibeGlasProduktInFuellDaten: the same four members move in the other
    ' direction, with the structured ones going through Clone.
    ptUmGlasProdukt.tFuEin = BSfuellDaten(piIdx).tFuEin.Clone
    ptUmGlasProdukt.tSprosse = BSfuellDaten(piIdx).tSprosse.Clone
    ptUmGlasProdukt.iPtrGPein = BSfuellDaten(piIdx).iPtrGPein
    ptUmGlasProdukt.iPtrGPakt = BSfuellDaten(piIdx).iPtrGPakt

    csFehlerzeile = vsave

  End Sub

  Public Sub FLLG_SchreibeGlasProduktInFuellDaten(ByVal piIdx As Short, ByRef ptUmGlasProdukt As UmGlasProdukt)

    Const csTHIS_PROC As Integer = 6186046
    Dim vsave As Integer = csFehlerzeile
    csFehlerzeile = csTHIS_PROC

    ' Chr(2) is written here, while FLLG_SchreibeFertigFuellungInFuellDaten writes Chr(8).
    BSfuellDaten(piIdx).sFuellkz = Chr(2)
    BSfuellDaten(piIdx).tFuEin = ptUmGlasProdukt.tFuEin.Clone
    BSfuellDaten(piIdx).tSprosse = ptUmGlasProdukt.tSprosse.Clone
    BSfuellDaten(piIdx).iPtrGPein = ptUmGlasProdukt.iPtrGPein
    BSfuellDaten(piIdx).iPtrGPakt = ptUmGlasProdukt.iPtrGPakt
    ' sSortkz and the mode characters are refreshed only when a current product pointer is set.
    ' Otherwise they keep their previous values.
    If BSfuellDaten(piIdx).iPtrGPakt > 0 Then
      BSfuellDaten(piIdx).sSortkz = gtGlasProdukt(ptUmGlasProdukt.iPtrGPakt).sSortKz
      FLLG_FuelleBermodInProduktFuellDaten(piIdx, gtGlasProdukt(ptUmGlasProdukt.iPtrGPakt).bBmodus)
    End If

    csFehlerzeile = vsave

  End Sub

  Public Sub FLLG_FuelleBermodInProduktFuellDaten(ByVal piIdx As Short, ByVal pbBmodus As Boolean())

    Const csTHIS_PROC As Integer = 6186047
    Dim vsave As Integer = csFehlerzeile
    csFehlerzeile = csTHIS_PROC

    Dim i As Short
    Dim sTmp As String = String.Empty

    ' Characters 1 to 3 become "X" or a blank for pbBmodus(0) to (2); for example, True, False,
    ' True gives "X X". The Mid$ statement never lengthens the string, and characters after the
    ' third are kept.
    sTmp = BSfuellDaten(piIdx).sBermodjn.Value

    For i = 0 To 2
      If pbBmodus(i) Then
        Mid$(sTmp, i + 1, 1) = "X"
      Else
        Mid$(sTmp, i + 1, 1) = " "
      End If
    Next

    BSfuellDaten(piIdx).sBermodjn = sTmp

    csFehlerzeile = vsave

  End Sub

  ' Freien Index für Glasprodukt holen und initialisieren, inklusive Array
  ' vergrößern
  Public Function FLLG_HoleGlasProduktIndex() As Short

    Const csTHIS_PROC As Integer = 6186048
    Dim vsave As Integer = csFehlerzeile
    csFehlerzeile = csTHIS_PROC

    Dim i As Short

    ' Reuses the first slot whose bBelegt is False and re-initialises it with TypeInit. Otherwise
    ' the array grows by one and the new last index is returned. Indices start at 1.
    For i = 1 To gtGPz.iProdukt
      If Not gtGlasProdukt(i).bBelegt Then
        TypeInit(i, gtGlasProdukt)
        FLLG_HoleGlasProduktIndex = i
        csFehlerzeile = vsave
        Exit Function
      End If
    Next i

    gtGPz.iProdukt = gtGPz.iProdukt + 1
    ReDim Preserve gtGlasProdukt(gtGPz.iProdukt)
    Utility.Initialize(gtGlasProdukt)
    FLLG_HoleGlasProduktIndex = gtGPz.iProdukt

    csFehlerzeile = vsave

  End Function

  ' Schreiben der GlasProduktInfo in BSfuellDaten unter beachtung der bereits
  ' existierenden Einlegerinfo
  Public Sub FLLG_SchreibeFertigFuellungInFuellDaten(ByVal piIdx As Short, ByRef ptUmFF As FuellungsEingabe)

    Const csTHIS_PROC As Integer = 6186050
    Dim vsave As Integer = csFehlerzeile
    csFehlerzeile = csTHIS_PROC

    ' Only sFuellkz and tFuEin are replaced. The other members of the entry keep their existing
    ' values.
    BSfuellDaten(piIdx).sFuellkz = Chr(8)
    BSfuellDaten(piIdx).tFuEin = ptUmFF.Clone
    csFehlerzeile = vsave

  End Sub

End Module
