' Reads tagged blocks from a line-oriented input stream into shared global tables: diagram
' categories with their selections, Stulp profiles and segment lines, glass thickness entries,
' reinforcement build-ups with their profiles, and delivery variants. Each routine pulls lines
' through Input_C and splits them with STDK_HoleDaten into a tag and its data. It stops at its
' closing tag or at end of input. New records are appended with ReDim Preserve, and the matching
' counter in SSKz or SSAz is advanced. An owner record stores the index of its first child and a
' child count, so its children form one contiguous run. Each routine saves csFehlerzeile, sets its
' own title code, and puts the saved value back before returning.
Imports Telbetra.Construction.Text.StringTools

Partial Public Module erf110n

  ''' <summary>
  ''' piPtr and piAnz describe the run of categories the caller owns; piPtr is set only when piAnz
  ''' is 0 on entry, so repeated calls keep extending one run.
  ''' </summary>
  Public Sub STDK_Fluegel_Diagramm_WindlastLinie(ByRef piPtr As Short, ByRef piAnz As Short)

    Dim iAnzBr As Short
    Dim iAnzHoe As Short
    Const csTitle As Integer = 6023328
    Dim iFehlerzeile As Integer = csFehlerzeile
    csFehlerzeile = csTitle
    Dim iLinie As Short
    Dim iLinieAb As Short
    ' Point arrays are 1-based; index 0 stays unused because the _Mass reader increments the count
    ' before storing.
    Dim eMassBr(0) As Single
    Dim eMassHoe(0) As Single
    Dim sBez As String = String.Empty
    Dim sInpLine As String = String.Empty
    Dim sDaten As String = String.Empty

    Do While Not EOF_C()
      sInpLine = Input_C
      Call STDK_HoleDaten(sInpLine, sBez, sDaten)
      Select Case sBez
        Case "Kategorie"
          ' Tags that follow, up to the next Kategorie, fill the category most recently appended
          ' at index SSKz.iFlgGrDiaLz.
          If piAnz = 0 Then piPtr = SSKz.iFlgGrDiaLz + 1
          piAnz += 1
          SSKz.iFlgGrDiaLz += 1
          ReDim Preserve SSKflgdialz(SSKz.iFlgGrDiaLz)
          Initialize(SSKflgdialz)

        Case "MaxglasDicke"
          SSKflgdialz(SSKz.iFlgGrDiaLz).eMaxGlasdicke = Val(sDaten)

        Case "OhneVst"
          SSKflgdialz(SSKz.iFlgGrDiaLz).bOhneVerstaerkung = sDaten = "1"

        Case "OhneVstStulp"
          SSKflgdialz(SSKz.iFlgGrDiaLz).bOhneVerstaerkungStulp = sDaten = "1"

        Case "FilterArt"
          SSKflgdialz(SSKz.iFlgGrDiaLz).iArt = Val(sDaten)

        Case "AusfGruppe"
          ' AusfGruppe and TechKennung share one selection table and one count, so each selection
          ' entry carries either a group name or a technical id.
          If SSKflgdialz(SSKz.iFlgGrDiaLz).iAanz = 0 Then SSKflgdialz(SSKz.iFlgGrDiaLz).iAptr = SSKz.iFlgGrDiaLzWahl + 1
          SSKz.iFlgGrDiaLzWahl += 1
          ReDim Preserve SSKflgdialzwahl(SSKz.iFlgGrDiaLzWahl)
          Initialize(SSKflgdialzwahl)
          SSKflgdialzwahl(SSKz.iFlgGrDiaLzWahl).sAusfGrp = sDaten
          SSKflgdialz(SSKz.iFlgGrDiaLz).iAanz += 1
        Case "TechKennung"
          If SSKflgdialz(SSKz.iFlgGrDiaLz).iAanz = 0 Then SSKflgdialz(SSKz.iFlgGrDiaLz).iAptr = SSKz.iFlgGrDiaLzWahl + 1
          SSKz.iFlgGrDiaLzWahl += 1
          ReDim Preserve SSKflgdialzwahl(SSKz.iFlgGrDiaLzWahl)
          Initialize(SSKflgdialzwahl)
          SSKflgdialzwahl(SSKz.iFlgGrDiaLzWahl).iTechKenn = Val(sDaten)
          SSKflgdialz(SSKz.iFlgGrDiaLz).iAanz += 1

        Case "MasspunkteBreite"
          ' A repeated MasspunkteBreite section appends to the points already read, because iAnzBr
          ' is not reset.
          Call STDK_Fluegel_Diagramm_WindlastLinie_Mass(iAnzBr, eMassBr)

        Case "MasspunkteHoehe"
          Call STDK_Fluegel_Diagramm_WindlastLinie_Mass(iAnzHoe, eMassHoe)

        Case "Verstaerkung"
          SSKflgdialz(SSKz.iFlgGrDiaLz).iVerst = Val(sDaten)

        Case "VerstaerkungStufe"
          SSKflgdialz(SSKz.iFlgGrDiaLz).iVerstStufe = Val(sDaten)

        Case "StulpleistenProfil"
          If SSKflgdialz(SSKz.iFlgGrDiaLz).iSanz = 0 Then SSKflgdialz(SSKz.iFlgGrDiaLz).iSptr = SSKz.iFlgGrDiaLzStulp + 1
          SSKz.iFlgGrDiaLzStulp += 1
          ReDim Preserve SSKflgdialzstulp(SSKz.iFlgGrDiaLzStulp)
          Initialize(SSKflgdialzstulp, String.Empty)
          SSKflgdialzstulp(SSKz.iFlgGrDiaLzStulp) = sDaten
          SSKflgdialz(SSKz.iFlgGrDiaLz).iSanz += 1

        Case "StulpFaktor"
          SSKflgdialz(SSKz.iFlgGrDiaLz).eStulpFaktor = Val(sDaten)

        Case "/WindlastLinie"
          Exit Do

      End Select

    Loop

    ' Segments are built only after the block ends and only for the last category; n width points
    ' give n-1 segments, and the height array must hold at least iAnzBr points.
    If iAnzBr > 1 Then

      ' A category gets its line pointer only on its first segments; later segments must stay
      ' contiguous with that run.
      If SSKflgdialz(SSKz.iFlgGrDiaLz).iLanz = 0 Then
        SSKflgdialz(SSKz.iFlgGrDiaLz).iLptr = SSKz.iFlgGrDiaLzLinie + 1
      End If
      SSKz.iFlgGrDiaLzLinie = SSKz.iFlgGrDiaLzLinie + iAnzBr - 1
      ReDim Preserve SSKflgdialzlinie(SSKz.iFlgGrDiaLzLinie)
      Initialize(SSKflgdialzlinie)

      ' iLinieAb is the category's existing segment count, so new segments land after the old ones
      ' at iLptr + iLinie - 1. Example: with no old lines, widths 500, 1000, 1500 and heights
      ' 2000, 1800, 1600 give segments 500–1000/2000–1800 and 1000–1500/1800–1600.
      iLinieAb = SSKflgdialz(SSKz.iFlgGrDiaLz).iLanz
      SSKflgdialz(SSKz.iFlgGrDiaLz).iLanz = SSKflgdialz(SSKz.iFlgGrDiaLz).iLanz + iAnzBr - 1

      For iLinie = iLinieAb + 1 To iLinieAb + iAnzBr - 1
        SSKflgdialzlinie(SSKflgdialz(SSKz.iFlgGrDiaLz).iLptr + iLinie - 1).eBrVon = eMassBr(iLinie - iLinieAb)
        SSKflgdialzlinie(SSKflgdialz(SSKz.iFlgGrDiaLz).iLptr + iLinie - 1).eBrBis = eMassBr(iLinie - iLinieAb + 1)
        SSKflgdialzlinie(SSKflgdialz(SSKz.iFlgGrDiaLz).iLptr + iLinie - 1).eHoeVon = eMassHoe(iLinie - iLinieAb)
        SSKflgdialzlinie(SSKflgdialz(SSKz.iFlgGrDiaLz).iLptr + iLinie - 1).eHoeBis = eMassHoe(iLinie - iLinieAb + 1)
        ' When the widths of a segment run downward, both pairs are swapped together, so widths
        ' ascend and each height stays paired with its own end point; width 1000–500 with height
        ' 1800–2000 becomes 500–1000 with 2000–1800.
        If SSKflgdialzlinie(SSKflgdialz(SSKz.iFlgGrDiaLz).iLptr + iLinie - 1).eBrVon > SSKflgdialzlinie(SSKflgdialz(SSKz.iFlgGrDiaLz).iLptr + iLinie - 1).eBrBis Then
          Swap(SSKflgdialzlinie(SSKflgdialz(SSKz.iFlgGrDiaLz).iLptr + iLinie - 1).eBrVon, SSKflgdialzlinie(SSKflgdialz(SSKz.iFlgGrDiaLz).iLptr + iLinie - 1).eBrBis)
          Swap(SSKflgdialzlinie(SSKflgdialz(SSKz.iFlgGrDiaLz).iLptr + iLinie - 1).eHoeVon, SSKflgdialzlinie(SSKflgdialz(SSKz.iFlgGrDiaLz).iLptr + iLinie - 1).eHoeBis)
        End If
      Next iLinie
    End If

    csFehlerzeile = iFehlerzeile

  End Sub

  ''' <summary>
  ''' Appends each Masspunkt value after the piAnz entries already present. Either closing tag ends
  ''' the read, whichever section opened it.
  ''' </summary>
  Public Sub STDK_Fluegel_Diagramm_WindlastLinie_Mass(ByRef piAnz As Short, ByRef peMass() As Single)

    Const csTitle As Integer = 6023330
    Dim iFehlerzeile As Integer = csFehlerzeile
    csFehlerzeile = csTitle
    Dim sBez As String = String.Empty
    Dim sInpLine As String = String.Empty
    Dim sDaten As String = String.Empty

    Do While Not EOF_C()
      sInpLine = Input_C
      Call STDK_HoleDaten(sInpLine, sBez, sDaten)
      Select Case sBez
        Case "Masspunkt"
          piAnz += 1
          ReDim Preserve peMass(piAnz)
          peMass(piAnz) = Val(sDaten)

        Case "/MasspunkteBreite", "/MasspunkteHoehe"
          Exit Do

      End Select
    Loop

    csFehlerzeile = iFehlerzeile

  End Sub

  Public Sub STDK_Fluegel_Diagramm_GlasDicke(ByRef piPtr As Short, ByRef piAnz As Short)

    Const csTitle As Integer = 6023332
    Dim iFehlerzeile As Integer = csFehlerzeile
    csFehlerzeile = csTitle
    Dim sBez As String = String.Empty
    Dim sInpLine As String = String.Empty
    Dim sDaten As String = String.Empty

    Do While Not EOF_C()
      sInpLine = Input_C
      Call STDK_HoleDaten(sInpLine, sBez, sDaten)
      Select Case sBez
        Case "Glasdicke"
          ' Same run pattern as the categories; a Bemerkung applies to the thickness entry most
          ' recently added.
          If piAnz = 0 Then piPtr = SSKz.iFlgGrDiaGlasDicke + 1
          piAnz += 1
          SSKz.iFlgGrDiaGlasDicke += 1
          ReDim Preserve SSKflgdiaglasdicke(SSKz.iFlgGrDiaGlasDicke)
          Initialize(SSKflgdiaglasdicke)
          SSKflgdiaglasdicke(SSKz.iFlgGrDiaGlasDicke).eDicke = Val(sDaten)

        Case "Bemerkung"
          SSKflgdiaglasdicke(SSKz.iFlgGrDiaGlasDicke).sBem = sDaten


        Case "/GlasdickenBegrenzung"
          Exit Do

      End Select
    Loop

    csFehlerzeile = iFehlerzeile

  End Sub

  Public Sub STDK_VerstaerkungsAufbau(ByRef piPtr As Short, ByRef piAnz As Short)

    Const csTitle As Integer = 6023334
    Dim iFehlerzeile As Integer = csFehlerzeile
    csFehlerzeile = csTitle
    Dim sBez As String = String.Empty
    Dim sInpLine As String = String.Empty
    Dim sDaten As String = String.Empty

    ' A zero pointer starts a new run at the next free slot; a nonzero pointer keeps the caller's
    ' run and count, so new build-ups extend it.
    If piPtr = 0 Then
      piPtr = SSKz.iVstAuf + 1
      piAnz = 0
    End If

    Do While Not EOF_C()
      sInpLine = Input_C
      Call STDK_HoleDaten(sInpLine, sBez, sDaten)
      Select Case sBez
        Case "AufbauNr"
          piAnz += 1
          SSKz.iVstAuf += 1
          ReDim Preserve SSKhpvstaufbau(SSKz.iVstAuf)
          Initialize(SSKhpvstaufbau)
          SSKhpvstaufbau(SSKz.iVstAuf).iNr = Val(sDaten)

        Case "Aktiv"
          SSKhpvstaufbau(SSKz.iVstAuf).bAktiv = sDaten = "1"

        Case "IxWert"
          SSKhpvstaufbau(SSKz.iVstAuf).eIx = Val(sDaten)

        Case "IyWert"
          SSKhpvstaufbau(SSKz.iVstAuf).eIy = Val(sDaten)

        Case "Gewicht"
          SSKhpvstaufbau(SSKz.iVstAuf).eGewicht = Val(sDaten)

        Case "Bez"
          SSKhpvstaufbau(SSKz.iVstAuf).sBez = sDaten

        Case "VstProfil"
          ' The profile list is attached through the current build-up's own iPptr and iPanz, which
          ' the nested reader fills.
          Call STDK_VerstaerkungsAufbauProfil(SSKhpvstaufbau(SSKz.iVstAuf).iPptr, SSKhpvstaufbau(SSKz.iVstAuf).iPanz)

        Case "/Aufbau"
          Exit Do

      End Select
    Loop

    ' If no entry was read, the pointer goes back to 0 so the owner shows no run.
    If piAnz = 0 Then
      piPtr = 0
    End If

    csFehlerzeile = iFehlerzeile

  End Sub

  Public Sub STDK_VerstaerkungsAufbauProfil(ByRef piPtr As Short, ByRef piAnz As Short)

    Const csTitle As Integer = 6023336
    Dim iFehlerzeile As Integer = csFehlerzeile
    csFehlerzeile = csTitle
    Dim sBez As String = String.Empty
    Dim sInpLine As String = String.Empty
    Dim sDaten As String = String.Empty
    Dim sVerst As String = String.Empty

    If piPtr = 0 Then
      piPtr = SSKz.iVstAufP + 1
      piAnz = 0
    End If

    Do While Not EOF_C()
      sInpLine = Input_C
      Call STDK_HoleDaten(sInpLine, sBez, sDaten)
      Select Case sBez
        Case "VstProfilKbz"
          piAnz += 1
          SSKz.iVstAufP += 1
          ReDim Preserve SSKhpvstaufbauprof(SSKz.iVstAufP)
          Initialize(SSKhpvstaufbauprof)
          ' Each profile records the index of the build-up most recently appended as its owner.
          SSKhpvstaufbauprof(SSKz.iVstAufP).iPtrAufbau = SSKz.iVstAuf
          ' The short name is kept until a Verstaerkung tag arrives; that tag's own data is
          ' ignored, and the saved name is resolved through STDK_Verstaerkung instead.
          sVerst = sDaten

        Case "Lage"
          SSKhpvstaufbauprof(SSKz.iVstAufP).yLage = Val(sDaten)

        Case "BezugKammer"
          SSKhpvstaufbauprof(SSKz.iVstAufP).yLageKammer = Val(sDaten)

        Case "Verstaerkung"
          SSKhpvstaufbauprof(SSKz.iVstAufP).iPtrV = STDK_Verstaerkung(sVerst, False)


        Case "/VstProfil"
          Exit Do

      End Select
    Loop

    If piAnz = 0 Then
      piPtr = 0
    End If

    csFehlerzeile = iFehlerzeile

  End Sub

  ''' <summary>
  ''' Returns the index of the delivery variant with short name psLiefVar. A known variant keeps its
  ''' data, and the lines up to the closing tag are skipped. An unknown name is appended and its
  ''' values are filled from the tags that follow.
  ''' </summary>
  Public Function STDK_Hauptprofil_Allg_Liefervariante(psLiefVar As String) As Short

    Dim iGefunden As Short
    Dim bGefunden As Boolean
    Const csTitle As Integer = 6023338
    Dim iFehlerzeile As Integer = csFehlerzeile
    csFehlerzeile = csTitle
    Dim iLiefVar As Short
    Dim sBez As String = String.Empty
    Dim sInpLine As String = String.Empty
    Dim sDaten As String = String.Empty

    ' The loop body runs once because of Loop While False; Exit Do serves as an early exit when
    ' the name is already present.
    Do
      For iLiefVar = 1 To SSAz.iLieferVar
        If SSAliefervar(iLiefVar).sKbez = psLiefVar Then
          iGefunden = iLiefVar
          bGefunden = True
          Exit For
        End If
      Next iLiefVar

      If bGefunden = True Then Exit Do

      ' The new variant becomes the last entry, which is why the tag handlers below write to
      ' SSAz.iLieferVar.
      SSAz.iLieferVar += 1
      ReDim Preserve SSAliefervar(SSAz.iLieferVar)
      Initialize(SSAliefervar)
      SSAliefervar(SSAz.iLieferVar).sKbez = psLiefVar
      iGefunden = SSAz.iLieferVar

    Loop While False


    Do While Not EOF_C()
      sInpLine = Input_C
      Call STDK_HoleDaten(sInpLine, sBez, sDaten)
      If bGefunden = True Then
        If sBez = "/LiefervarianteDaten" Then
          Exit Do
        End If
      Else
        Select Case sBez
          Case "Standard1farbig"
            ' In iLieferArt the first index is 0 for one colour and 1 for two colours; the second
            ' is 0, 1 or 2 for Standard, Sonder and Fremd.
            SSAliefervar(SSAz.iLieferVar).iLieferArt(0, 0) = Val(sDaten)
          Case "Standard2farbig"
            SSAliefervar(SSAz.iLieferVar).iLieferArt(1, 0) = Val(sDaten)
          Case "Sonder1farbig"
            SSAliefervar(SSAz.iLieferVar).iLieferArt(0, 1) = Val(sDaten)
          Case "Sonder2farbig"
            SSAliefervar(SSAz.iLieferVar).iLieferArt(1, 1) = Val(sDaten)
          Case "Fremd1farbig"
            SSAliefervar(SSAz.iLieferVar).iLieferArt(0, 2) = Val(sDaten)
          Case "Fremd2farbig"
            SSAliefervar(SSAz.iLieferVar).iLieferArt(1, 2) = Val(sDaten)
          Case "/LiefervarianteDaten"
            Exit Do
        End Select
      End If
    Loop

    csFehlerzeile = iFehlerzeile
    ' The result is either the index that was found or the index of the newly appended entry, so
    ' it is never 0 on return.
    STDK_Hauptprofil_Allg_Liefervariante = iGefunden

  End Function
End Module
