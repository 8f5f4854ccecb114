' Computes where the two long edges of each post meet the surrounding frame members, frame arcs
' and other posts, and stores the chosen hit point for each post side in the connection table.
' MBPF_nichtgekoppelt drives the work: for each eligible post it builds an offset edge line, gets
' a hint point from MBPF_VergleichsPunkt, and calls MBPF_berechneSchnitte once for side "L" and
' once for side "R". That routine tests every frame through MBPF_berechneSchnitteBld and every
' listed post, and passes each candidate to MBPF_hilfnrfuellen, which keeps the nearest acceptable
' hit for the start and the end of the edge in a two-slot array. Hit numbers below 1000 are frame
' indices, and numbers from 1000 up are a post index plus 1000. Every routine saves the global
' csFehlerzeile on entry, sets its own value and restores the saved value on each exit path.
Imports Telbetra.Construction.Text
Imports Telbetra.Construction.Types

Public Module erf25c
  ''' <summary>
  ''' klModulID is klModul times 1000; the csFehlerzeile values set below are this number plus even
  ''' offsets from 2 to 40.
  ''' </summary>
  Private Const klModul As Short = 6092S
  Private Const klModulID As Integer = 6092000

  ''' <summary>
  ''' Collects candidate hits for one edge line ptPkoord: first against every frame entry, then
  ''' against each post listed in piPfschnitt, all fed into MBPF_hilfnrfuellen, which fills
  ''' ptHilfNr(1) for the start and ptHilfNr(2) for the end. psKz chooses the edge side ("L" or
  ''' "R"), and peHx/peHy is the hint point that splits hits into start and end. In mode "B", frames
  ''' linked to unwanted posts are left out first.
  ''' </summary>
  Public Sub MBPF_berechneSchnitte(ByRef psKz As String,
                                   ByRef pbSpitze As Boolean,
                                   ByRef psModus As String,
                                   ByRef piAusgPnr As Short,
                                   ByVal piVglRi As Integer,
                                   ByRef ptPkoord As echtkoord,
                                   ByRef peHx As Single,
                                   ByRef peHy As Single,
                                   ByRef ptHilfNr() As hilfnr25C,
                                   ByRef piAlternativ() As Short,
                                   ByRef piAnzPf As Short,
                                   ByRef piPfschnitt() As Short,
                                   ByRef pbAnfangInEcke As Boolean,
                                   ByRef piZwnra1 As Short,
                                   ByRef piZwnra2 As Short,
                                   ByRef pbEndeInEcke As Boolean,
                                   ByRef piZwnre1 As Short,
                                   ByRef piZwnre2 As Short,
                                   ByRef BS0zbld As Short,
                                   ByRef BS0bld() As Tblendrahmen,
                                   ByRef BS0prs() As Tprs,
                                   ByRef BS0averb() As Taverbindung,
                                   ByRef BS0iverb() As Tiverbindung)

    ' Restoring klAltzeile before both exits, including the early exit on error, leaves the
    ' caller's csFehlerzeile unchanged after this call.
    Dim klAltzeile As Integer = csFehlerzeile
    csFehlerzeile = 6092002
    ' Die AltZeile muss so gesetzt werden, da bei der (optionalen)
    ' Pfostenschnittbeachtung Probleme auftreten, da die AltZeile sehr oft
    ' übersteuert wird

    Dim ix, iy, iy1, iy2, ik, ik1, j As Short
    Dim liSchnittNr As Short
    Dim liAnzEG As Short
    Dim lbOk As Boolean
    Dim lsPfLage1 As Single
    Dim lsPfLage2 As Single
    Dim leLage1 As Single
    Dim leLage2 As Single
    Dim letnx As Single
    Dim letny As Single
    Dim lsKurs As String = String.Empty
    Dim leMx As Single
    Dim leMy As Single
    Dim leAx As Single
    Dim leAy As Single
    Dim liBOut() As Short = New Short(1) {}
    Dim bildZLI_fx() As Short

    ' Mode "B" builds the exclusion list liBOut before any frame is tested, so the frame loop
    ' below can skip those members.
    If psModus = "B" Then
      ' erst einmal feststellen welche Blendrahmen nicht berechnet werden sollen
      j = 1
      ReDim bildZLI_fx(1)
      bildZLI_fx(1) = piAusgPnr
      For ix = 1 To BSiz.idpp
        If BSidpp(ix).pnr2 = piAusgPnr Then
          j = j + 1
          ReDim Preserve bildZLI_fx(j)
          bildZLI_fx(j) = BSidpp(ix).pnr1
        End If
      Next ix
      liAnzEG = 0
      ' Only corners with more than two entries are checked, because the test reads entry 3 and
      ' then entries 1 and 2. The third entry must be a post from bildZLI_fx whose Sitz is "F" or
      ' "S".
      For ix = 1 To anzeck
        If eckentab(ix).anz > 2 Then
          For iy1 = 1 To j
            If eckentab(ix).Zutr(3).Kenn = "P" And eckentab(ix).Zutr(3).Nr = bildZLI_fx(iy1) _
            And (eckentab(ix).Zutr(3).Sitz = "F" Or eckentab(ix).Zutr(3).Sitz = "S") Then
              For iy2 = 1 To 2
                ' A neighbour in entry 1 or 2 is excluded only when
                ' MBPF_keinVorkommeninandererEcke finds it absent from the post's other corner, so
                ' members that also touch that corner stay in.
                If MBPF_keinVorkommeninandererEcke(ix, bildZLI_fx(iy1), eckentab(ix).Zutr(iy2).Nr) Then
                  liAnzEG = liAnzEG + 1
                  ReDim Preserve liBOut(liAnzEG)
                  liBOut(liAnzEG) = eckentab(ix).Zutr(iy2).Nr
                  ' erst einmal alle Bld. auf die Ausschlussliste setzen, die eine
                  ' Beziehung zu ungewünschten Pf. haben
                  For ik = 1 To BSiz.idbp
                    ' When BSidbp maps the excluded frame to a post, the stored value becomes that
                    ' post number plus 1000, matching the Snr of frame entries that stand for
                    ' posts.
                    If BSidbp(ik).bldnr = eckentab(ix).Zutr(iy2).Nr Then
                      liBOut(liAnzEG) = BSidbp(ik).pnr + 1000
                      Exit For
                    End If
                  Next
                End If
              Next
            End If
          Next iy1

        End If
      Next
    End If


    ' Both slots start at 1.0E+20 squared distance, so the first candidate for either slot is
    ' always closer and is taken.
    ptHilfNr(1).Entf = 1.0E+20F
    ptHilfNr(2).Entf = 1.0E+20F

    ' Frames with Fz "F" are never tested. In mode "B" a frame is also skipped when its Snr is in
    ' liBOut(1..liAnzEG).
    For ik = 1 To BS0zbld
      If BS0bld(ik).Fz <> "F" Then
        lbOk = True
        If psModus = "B" Then
          For ik1 = 1 To liAnzEG
            If BS0bld(ik).Snr = liBOut(ik1) Then
              lbOk = False
              Exit For
            End If
          Next
        End If
        ' The mask 65 makes the test false only when bit 1 is set and bit 64 is clear; values 0,
        ' 64 and 65 all go through.
        If lbOk And (Asc_C(BS0bld(ik).Kz) And 65) <> 1 Then
          MBPF_berechneSchnitteBld(psKz,
                                   pbSpitze,
                                   ik,
                                   piAusgPnr,
                                   piVglRi,
                                   ptPkoord,
                                   peHx,
                                   peHy,
                                   ptHilfNr,
                                   pbAnfangInEcke,
                                   piZwnra1,
                                   piZwnra2,
                                   pbEndeInEcke,
                                   piZwnre1,
                                   piZwnre2,
                                   BS0bld,
                                   BS0prs,
                                   BS0iverb)
          ' A positive xiFehlanz after a frame test ends the whole search at once, and the caller
          ' checks it as well.
          If xiFehlanz > 0 Then
            csFehlerzeile = klAltzeile
            Exit Sub
          End If
        End If
      End If
    Next ik

    ' Entries below 1000 are post indices tested against the end point of ptPkoord; entries of
    ' 1000 or more are tested against the start point after subtracting 1000, as
    ' MBPF_zuschneidendePfosten encodes them.
    For ik = 1 To piAnzPf
      If piPfschnitt(ik) < 1000 Then
        iy = piPfschnitt(ik)
        leMx = ptPkoord.ex
        leMy = ptPkoord.ey
      Else
        iy = piPfschnitt(ik) - 1000
        leMx = ptPkoord.ax
        leMy = ptPkoord.ay
      End If
      ' The side of the reference point relative to the listed post's axis becomes the letter
      ' passed to MBPF_pfostenparallele, which returns the edge of that post facing the point.
      lsKurs = StringTools.Chr(Vonrechtsoderlinks("O", 32, BS0prs(iy).koord.ax, BS0prs(iy).koord.ay, BS0prs(iy).koord.ex, BS0prs(iy).koord.ey, leMx, leMy))
      Call MBPF_pfostenparallele(lsKurs,
                                 iy,
                                 leLage1,
                                 lsPfLage1,
                                 leLage2,
                                 lsPfLage2,
                                 BS0prs)
      ' Only result 1 from Schnittlinielinie is used further; the hit at leAx/leAy is stored as
      ' 1000 plus the post index.
      iy1 = Schnittlinielinie(ptPkoord.ax, ptPkoord.ay, ptPkoord.ex, ptPkoord.ey, leLage1, lsPfLage1,
                              leLage2, lsPfLage2, leAx, leAy, False)
      If iy1 = 1 Then
        ' With Hz bits 64 and 128 both clear, the hit is accepted without a range check, so it
        ' counts even beyond the post's drawn length.
        If (Asc_C(BS0prs(iy).Hz) And 192) = 0 Then
          liSchnittNr = 1000 + iy
          Call MBPF_hilfnrfuellen(psKz,
                                  " ",
                                  piVglRi,
                                  peHx,
                                  peHy,
                                  ptHilfNr,
                                  leAx,
                                  leAy,
                                  liSchnittNr,
                                  pbAnfangInEcke,
                                  piZwnra1,
                                  piZwnra2,
                                  pbEndeInEcke,
                                  piZwnre1,
                                  piZwnre2,
                                  BS0bld,
                                  piAlternativ(1),
                                  piAlternativ(2))
        Else
          ' For each of the two Hz bits, the edge end is moved to one of the two connection points
          ' of that side. Lot projects point 1 onto the edge; if it lies within half the post
          ' width of the edge, point 1 is used, otherwise point 2.
          If (Asc_C(BS0prs(iy).Hz) And 64) > 0 Then
            Lot(leLage1, lsPfLage1, leLage2, lsPfLage2, BS0averb(BS0prs(iy).vbptr(1)).x(1), BS0averb(BS0prs(iy).vbptr(1)).y(1), letnx, letny)
            If AbstandAnachB(BS0averb(BS0prs(iy).vbptr(1)).x(1), BS0averb(BS0prs(iy).vbptr(1)).y(1), letnx, letny) < BS0prs(iy).breite / 2 Then
              leLage1 = BS0averb(BS0prs(iy).vbptr(1)).x(1)
              lsPfLage1 = BS0averb(BS0prs(iy).vbptr(1)).y(1)
            Else
              leLage1 = BS0averb(BS0prs(iy).vbptr(1)).x(2)
              lsPfLage1 = BS0averb(BS0prs(iy).vbptr(1)).y(2)
            End If
          End If
          If (Asc_C(BS0prs(iy).Hz) And 128) > 0 Then
            Lot(leLage1, lsPfLage1, leLage2, lsPfLage2, BS0averb(BS0prs(iy).vbptr(2)).x(1), BS0averb(BS0prs(iy).vbptr(2)).y(1), letnx, letny)
            If AbstandAnachB(BS0averb(BS0prs(iy).vbptr(2)).x(1), BS0averb(BS0prs(iy).vbptr(2)).y(1), letnx, letny) < BS0prs(iy).breite / 2 Then
              leLage2 = BS0averb(BS0prs(iy).vbptr(2)).x(1)
              lsPfLage2 = BS0averb(BS0prs(iy).vbptr(2)).y(1)
            Else
              leLage2 = BS0averb(BS0prs(iy).vbptr(2)).x(2)
              lsPfLage2 = BS0averb(BS0prs(iy).vbptr(2)).y(2)
            End If
          End If
          ' A vertical edge (equal x) is checked on y, any other edge on x, so the hit must lie
          ' between the clipped ends inclusive.
          If leLage1 = leLage2 Then
            If Minimum(lsPfLage1, lsPfLage2) <= leAy And leAy <= Maximum(lsPfLage1, lsPfLage2) Then
              liSchnittNr = 1000 + iy
              Call MBPF_hilfnrfuellen(psKz,
                                      " ",
                                      piVglRi,
                                      peHx,
                                      peHy,
                                      ptHilfNr,
                                      leAx,
                                      leAy,
                                      liSchnittNr,
                                      pbAnfangInEcke,
                                      piZwnra1,
                                      piZwnra2,
                                      pbEndeInEcke,
                                      piZwnre1,
                                      piZwnre2,
                                      BS0bld,
                                      piAlternativ(1),
                                      piAlternativ(2))

            End If
          Else
            If Minimum(leLage1, leLage2) <= leAx And leAx <= Maximum(leLage1, leLage2) Then
              liSchnittNr = 1000 + iy
              Call MBPF_hilfnrfuellen(psKz,
                                      " ",
                                      piVglRi,
                                      peHx,
                                      peHy,
                                      ptHilfNr,
                                      leAx,
                                      leAy,
                                      liSchnittNr,
                                      pbAnfangInEcke,
                                      piZwnra1,
                                      piZwnra2,
                                      pbEndeInEcke,
                                      piZwnre1,
                                      piZwnre2,
                                      BS0bld,
                                      piAlternativ(1),
                                      piAlternativ(2))
            End If
          End If
        End If
      End If
    Next ik

    csFehlerzeile = klAltzeile
  End Sub

  ''' <summary>
  ''' Tests one frame entry piIdx against edge line ptPkoord and hands each accepted hit to
  ''' MBPF_hilfnrfuellen with the frame type plus a side letter as psKurs. Straight members use a
  ''' line-line intersection, arcs a circle-line intersection, and each hit must also pass
  ''' MBPF_FallSpitzeOkay and the matching in-corner check.
  ''' </summary>
  Public Sub MBPF_berechneSchnitteBld(ByRef psKz As String,
                                      ByRef pbSpitze As Boolean,
                                      ByRef piIdx As Short,
                                      ByRef piAusgPnr As Short,
                                      ByVal piVglRi As Integer,
                                      ByRef ptPkoord As echtkoord,
                                      ByRef peHx As Single,
                                      ByRef peHy As Single,
                                      ByRef ptHilfNr() As hilfnr25C,
                                      ByRef pbAnfangInEcke As Boolean,
                                      ByRef piZwnra1 As Short,
                                      ByRef piZwnra2 As Short,
                                      ByRef pbEndeInEcke As Boolean,
                                      ByRef piZwnre1 As Short,
                                      ByRef piZwnre2 As Short,
                                      ByRef BS0bld() As Tblendrahmen,
                                      ByRef BS0prs() As Tprs,
                                      ByRef BS0iverb() As Tiverbindung)

    Dim Altzeile As Integer = csFehlerzeile
    csFehlerzeile = 6092004
    ' Die AltZeile muss so gesetzt werden, da bei der (optionalen)
    ' Pfostenschnittbeachtung Probleme auftreten, da die AltZeile sehr oft
    ' übersteuert wird

    Dim liPnr As Short
    Dim liBldnr As Short
    Dim iy As Short
    Dim bfm01 As String = String.Empty
    Dim bfm02 As String = String.Empty
    Dim leAeInx, leAeIny, leAeEnx, leAeEny, mpx, mpy, leBr As Single
    Dim leXselletab(2), leYselletab(2) As Single

    ' With Kz bit 64 set, the entry stands for a post: Snr minus 1000 is the post index, and the
    ' tested line is that post's axis shifted to one of its faces instead of the frame's Innen
    ' line.
    If (Asc_C(BS0bld(piIdx).Kz) And 64) = 64 Then
      liBldnr = BS0bld(piIdx).Snr
      liPnr = liBldnr - 1000
      ' Posts that MBPF_PfostenNichtPruefen marks for the output post are skipped entirely, and no
      ' hit is recorded.
      If MBPF_PfostenNichtPruefen(liPnr, piAusgPnr) Then
        csFehlerzeile = Altzeile
        Exit Sub
      End If
      bfm01 = Richtung(BS0prs(liPnr).koord.ax, BS0prs(liPnr).koord.ay, BS0prs(liPnr).koord.ex, BS0prs(liPnr).koord.ey, 0)
      bfm02 = StringTools.Chr(Vonrechtsoderlinks("O", 32, BS0prs(liPnr).koord.ax, BS0prs(liPnr).koord.ay, BS0prs(liPnr).koord.ex, BS0prs(liPnr).koord.ey, peHx, peHy))
      ' The shift depends on Kz bit 8 and on the side of the hint point. With bit 8 set, side "L"
      ' keeps the axis and the other side shifts by the full width; with bit 8 clear, "L" shifts
      ' by minus the width and the other side keeps the axis.
      If (Asc_C(BS0prs(liPnr).Kz) And 8) = 8 Then
        If bfm02 = "L" Then
          leBr = 0
        Else
          leBr = BS0prs(liPnr).breite
        End If
      Else
        If bfm02 = "L" Then
          leBr = -BS0prs(liPnr).breite
        Else
          leBr = 0
        End If
      End If
      mpx = 0 : mpy = 0
      If leBr <> 0 Then
        ' ParallelPunkt is called only for a nonzero shift; otherwise mpx and mpy stay 0 and the
        ' axis itself is used.
        ParallelPunkt(bfm01, BS0prs(liPnr).koord, leBr, mpx, mpy, False)
      End If
      leAeInx = BS0prs(liPnr).koord.ax + mpx : leAeIny = BS0prs(liPnr).koord.ay + mpy
      leAeEnx = BS0prs(liPnr).koord.ex + mpx : leAeEny = BS0prs(liPnr).koord.ey + mpy
    Else
      ' Normal frames use their Innen line, and the hit is recorded under the frame index piIdx
      ' instead of a post number.
      liBldnr = piIdx
      leAeInx = BS0bld(piIdx).Innen.ax : leAeIny = BS0bld(piIdx).Innen.ay
      leAeEnx = BS0bld(piIdx).Innen.ex : leAeEny = BS0bld(piIdx).Innen.ey
    End If

    ' For straight members the side letter is recomputed from the line actually tested, replacing
    ' any letter taken from the post axis.
    If BS0bld(piIdx).Typ = "l" Then
      bfm02 = StringTools.Chr(Vonrechtsoderlinks("O", 32, leAeInx, leAeIny, leAeEnx, leAeEny, peHx, peHy))
    End If

    If BS0bld(piIdx).sTypER = "l" Then
      ' Feststellung, ob sich die Randelemente schneiden (gerade Elemente)

      iy = Schnittlinielinie(ptPkoord.ax, ptPkoord.ay, ptPkoord.ex, ptPkoord.ey, leAeInx, leAeIny, leAeEnx, leAeEny, leXselletab(1), leYselletab(1), False)
      If iy = 1 Then
        ' The hit is rounded to 3 decimals and the range test allows 0.01 beyond either end, so
        ' hits landing exactly on a frame corner are not lost to float error.
        leXselletab(1) = ALLG_Runden(leXselletab(1), 3)
        leYselletab(1) = ALLG_Runden(leYselletab(1), 3)
        If leAeInx = leAeEnx Then
          If Minimum(leAeIny, leAeEny) <= leYselletab(1) + 0.01 And leYselletab(1) - 0.01 <= Maximum(leAeIny, leAeEny) Then
            ' MBPF_GeradeGenauInEckeOkay returns a Short, -1 or 0, which AndAlso reads as True or
            ' False.
            If MBPF_FallSpitzeOkay(pbSpitze,
                                   BS0bld(piIdx).Typ.ToString(),
                                   BS0bld(piIdx).Fz.ToString(),
                                   leAeInx,
                                   leAeIny,
                                   leAeEnx,
                                   leAeEny,
                                   leXselletab(1),
                                   leYselletab(1)) AndAlso MBPF_GeradeGenauInEckeOkay(psKz,
                                                                                      leAeInx,
                                                                                      leAeIny,
                                                                                      leAeEnx,
                                                                                      leAeEny,
                                                                                      leXselletab(1),
                                                                                      leYselletab(1),
                                                                                      ptPkoord) Then
              Call MBPF_hilfnrfuellen(psKz,
                                      BS0bld(piIdx).Typ.ToString() + bfm02,
                                      piVglRi,
                                      peHx,
                                      peHy,
                                      ptHilfNr,
                                      leXselletab(1),
                                      leYselletab(1),
                                      liBldnr,
                                      pbAnfangInEcke,
                                      piZwnra1,
                                      piZwnra2,
                                      pbEndeInEcke,
                                      piZwnre1,
                                      piZwnre2,
                                      BS0bld)
            End If
          End If
        Else
          If Minimum(leAeInx, leAeEnx) <= leXselletab(1) + 0.01 And leXselletab(1) - 0.01 <= Maximum(leAeInx, leAeEnx) Then
            If MBPF_FallSpitzeOkay(pbSpitze,
                                   BS0bld(piIdx).Typ.ToString(),
                                   BS0bld(piIdx).Fz.ToString(),
                                   leAeInx,
                                   leAeIny,
                                   leAeEnx,
                                   leAeEny,
                                   leXselletab(1),
                                   leYselletab(1)) AndAlso MBPF_GeradeGenauInEckeOkay(psKz,
                                                                                      leAeInx,
                                                                                      leAeIny,
                                                                                      leAeEnx,
                                                                                      leAeEny,
                                                                                      leXselletab(1),
                                                                                      leYselletab(1),
                                                                                      ptPkoord) Then
              Call MBPF_hilfnrfuellen(psKz,
                                      BS0bld(piIdx).Typ.ToString() + bfm02,
                                      piVglRi,
                                      peHx,
                                      peHy,
                                      ptHilfNr,
                                      leXselletab(1),
                                      leYselletab(1),
                                      liBldnr,
                                      pbAnfangInEcke,
                                      piZwnra1,
                                      piZwnra2,
                                      pbEndeInEcke,
                                      piZwnre1,
                                      piZwnre2,
                                      BS0bld)
            End If
          End If
        End If
      End If
    Else
      '       Kreisbogen werden behandelt
      mpx = BSbogen(BS0bld(piIdx).Ptr).mpx : mpy = BSbogen(BS0bld(piIdx).Ptr).mpy
      ' The circle radius is the arc radius plus the frame width for sTypER "a", otherwise the
      ' radius minus eBreiteER. Example: radius 500 and width 60 give 560 for "a"; radius 500 and
      ' eBreiteER 40 give 460 otherwise.
      If BS0bld(piIdx).sTypER = "a" Then
        leBr = BSbogen(BS0bld(piIdx).Ptr).radius + BS0bld(piIdx).breite
      Else
        leBr = BSbogen(BS0bld(piIdx).Ptr).radius - BS0bld(piIdx).eBreiteER
      End If
      ' When CSaftmerk.achsmass is set, the bare arc radius overrides both width-adjusted values.
      If CSaftmerk.achsmass Then leBr = BSbogen(BS0bld(piIdx).Ptr).radius
      iy = Schnittkreislinie(ptPkoord.ax, ptPkoord.ay, ptPkoord.ex, ptPkoord.ey, mpx, mpy, leBr, leXselletab(1), leYselletab(1), leXselletab(2), leYselletab(2))
      '
      ' Die Schnittpunkte werden mit beiden Eckpunkten des Bogenelements verglichen.
      ' Nur im Fall eines Kurs = 9 wird der Kreisbogen nicht verglichen. Dieser
      ' Fall tritt bei der Eingabe von Drehkreisen auf.
      '
      Select Case iy
        ' A single tangent or crossing point must lie on the arc between its ends and pass the tip
        ' and corner checks in that order; any failure exits the Select without recording.
        Case 1
          ' Genau ein Schnittpunkt
          If Not PunktinBogen("O", BS0bld(piIdx).sTypER.ToString(), mpx, mpy, leAeInx, leAeIny,
                              leAeEnx, leAeEny, leXselletab(1), leYselletab(1)) Then Exit Select
          If Not MBPF_FallSpitzeOkay(pbSpitze,
                                     BS0bld(piIdx).sTypER.ToString(),
                                     BS0bld(piIdx).Fz.ToString(),
                                     leAeInx,
                                     leAeIny,
                                     leAeEnx,
                                     leAeEny,
                                     leXselletab(1),
                                     leYselletab(1)) Then Exit Select
          If Not MBPF_BogenGenauInEckeOkay(psKz,
                                           BS0bld(piIdx).sTypER.ToString(),
                                           mpx,
                                           mpy,
                                           leAeInx,
                                           leAeIny,
                                           leAeEnx,
                                           leAeEny,
                                           leXselletab(1),
                                           leYselletab(1),
                                           ptPkoord) Then Exit Select
          Call MBPF_hilfnrfuellen(psKz,
                                  BS0bld(piIdx).sTypER.ToString() + bfm02,
                                  piVglRi,
                                  peHx,
                                  peHy,
                                  ptHilfNr,
                                  leXselletab(1),
                                  leYselletab(1),
                                  liBldnr,
                                  pbAnfangInEcke,
                                  piZwnra1,
                                  piZwnra2,
                                  pbEndeInEcke,
                                  piZwnre1,
                                  piZwnre2,
                                  BS0bld)
        ' Each of the two crossing points is checked and recorded independently, so both, one or
        ' neither may reach MBPF_hilfnrfuellen.
        Case 2
          ' Zwei Schnittpunkte
          If BS0bld(piIdx).kurs <> "9" Then
            If PunktinBogen("O", BS0bld(piIdx).sTypER.ToString(), mpx, mpy,
                            leAeInx, leAeIny, leAeEnx, leAeEny, leXselletab(1), leYselletab(1)) Then
              If MBPF_FallSpitzeOkay(pbSpitze,
                                     BS0bld(piIdx).sTypER.ToString(),
                                     BS0bld(piIdx).Fz.ToString(),
                                     leAeInx,
                                     leAeIny,
                                     leAeEnx,
                                     leAeEny,
                                     leXselletab(1),
                                     leYselletab(1)) Then
                If MBPF_BogenGenauInEckeOkay(psKz,
                                             BS0bld(piIdx).sTypER.ToString(),
                                             mpx,
                                             mpy,
                                             leAeInx,
                                             leAeIny,
                                             leAeEnx,
                                             leAeEny,
                                             leXselletab(1),
                                             leYselletab(1),
                                             ptPkoord) Then
                  Call MBPF_hilfnrfuellen(psKz,
                                          BS0bld(piIdx).sTypER.ToString() + bfm02,
                                          piVglRi,
                                          peHx,
                                          peHy,
                                          ptHilfNr,
                                          leXselletab(1),
                                          leYselletab(1),
                                          liBldnr,
                                          pbAnfangInEcke,
                                          piZwnra1,
                                          piZwnra2,
                                          pbEndeInEcke,
                                          piZwnre1,
                                          piZwnre2,
                                          BS0bld)
                End If
              End If
            End If
            If PunktinBogen("O", BS0bld(piIdx).sTypER.ToString(), mpx, mpy,
                            leAeInx, leAeIny, leAeEnx, leAeEny, leXselletab(2), leYselletab(2)) Then
              If MBPF_FallSpitzeOkay(pbSpitze,
                                     BS0bld(piIdx).sTypER.ToString(),
                                     BS0bld(piIdx).Fz.ToString(),
                                     leAeInx,
                                     leAeIny,
                                     leAeEnx,
                                     leAeEny,
                                     leXselletab(2),
                                     leYselletab(2)) Then
                If MBPF_BogenGenauInEckeOkay(psKz,
                                             BS0bld(piIdx).sTypER.ToString(),
                                             mpx,
                                             mpy,
                                             leAeInx,
                                             leAeIny,
                                             leAeEnx,
                                             leAeEny,
                                             leXselletab(2),
                                             leYselletab(2),
                                             ptPkoord) Then
                  Call MBPF_hilfnrfuellen(psKz,
                                          BS0bld(piIdx).sTypER.ToString() + bfm02,
                                          piVglRi,
                                          peHx,
                                          peHy,
                                          ptHilfNr,
                                          leXselletab(2),
                                          leYselletab(2),
                                          liBldnr,
                                          pbAnfangInEcke,
                                          piZwnra1,
                                          piZwnra2,
                                          pbEndeInEcke,
                                          piZwnre1,
                                          piZwnre2,
                                          BS0bld)
                End If
              End If
            End If
          Else
            ' Beide Schnittpunkte werden als Ecke behandelt
            Call MBPF_hilfnrfuellen(psKz,
                                    BS0bld(piIdx).sTypER.ToString() + bfm02,
                                    piVglRi,
                                    peHx,
                                    peHy,
                                    ptHilfNr,
                                    leXselletab(1),
                                    leYselletab(1),
                                    liBldnr,
                                    pbAnfangInEcke,
                                    piZwnra1,
                                    piZwnra2,
                                    pbEndeInEcke,
                                    piZwnre1,
                                    piZwnre2,
                                    BS0bld)
            Call MBPF_hilfnrfuellen(psKz,
                                    BS0bld(piIdx).sTypER.ToString() + bfm02,
                                    piVglRi,
                                    peHx,
                                    peHy,
                                    ptHilfNr,
                                    leXselletab(2),
                                    leYselletab(2),
                                    liBldnr,
                                    pbAnfangInEcke,
                                    piZwnra1,
                                    piZwnra2,
                                    pbEndeInEcke,
                                    piZwnre1,
                                    piZwnre2,
                                    BS0bld)
          End If
      End Select
    End If

    csFehlerzeile = Altzeile
  End Sub

  ''' <summary>
  ''' Fallback used when the intersection search found no member for a post side (Snr 0): sets
  ''' ptHilfNr to the shifted end point of the post edge and picks a frame attached at that end.
  ''' piLage 1 uses the start point and aptr, otherwise the end point and eptr.
  ''' </summary>
  Public Sub MBPF_Bockeckeauswerten(ByVal piDurchlauf As Short,
                                    ByRef psKurs As String,
                                    ByRef psKz As String,
                                    ByRef piPnr As Short,
                                    ByRef piLage As Short,
                                    ByRef ptHilfNr As hilfnr25C,
                                    ByRef BS0z As Tzaehler,
                                    ByRef BS0bld() As Tblendrahmen,
                                    ByRef BS0prs() As Tprs,
                                    ByRef BS0zwnb() As Tzwbldnachbld)

    Dim Altzeile As Integer = csFehlerzeile
    csFehlerzeile = 6092006
    ' bei der eventuellen Neuberechnung der Schnittpunkte wird der
    ' Pfostenschnittvermerk berücksichtigt !
    Dim lsEZulieAE As Short
    Dim iy1 As Short
    Dim ik, ixh As Short
    Dim lbOk As Boolean
    Dim leLage2 As Single
    Dim leBreite As echtkoord
    Dim ZEC(1) As Short
    Dim Bbih As Single
    Dim LBRIdummy As Single
    leBreite = New echtkoord
    ' The edge shift follows Kz: with bit 8 set, "L" stays on the axis and "R" shifts by the full
    ' width; with bit 16 set, "L" shifts by minus the width; with neither bit, the shift is half
    ' the width. Example: width 60 and neither bit give -30 for "L" and +30 for "R".
    If (Asc_C(BS0prs(piPnr).Kz) And 8) = 8 Then
      ' versetzte Pf. Linke Kante fluchtrecht
      If psKz = "L" Then
        Bbih = 0
      Else
        Bbih = BS0prs(piPnr).breite
      End If
    Else
      If (Asc_C(BS0prs(piPnr).Kz) And 16) = 16 Then
        If psKz = "L" Then
          Bbih = -(BS0prs(piPnr).breite)
        Else
          Bbih = 0
        End If
      Else
        If psKz = "L" Then
          Bbih = -(BS0prs(piPnr).breite / 2)
        Else
          Bbih = +(BS0prs(piPnr).breite / 2)
        End If
      End If
    End If
    LBRIdummy = 0
    leLage2 = 0
    If Bbih <> 0 Then
      ParallelPunkt(psKurs, BS0prs(piPnr).koord, Bbih, LBRIdummy, leLage2, False)
    End If
    If piLage = 1 Then
      lsEZulieAE = BS0prs(piPnr).aptr
      ptHilfNr.x = BS0prs(piPnr).koord.ax + LBRIdummy : ptHilfNr.y = BS0prs(piPnr).koord.ay + leLage2
    Else
      lsEZulieAE = BS0prs(piPnr).eptr
      ptHilfNr.x = BS0prs(piPnr).koord.ex + LBRIdummy : ptHilfNr.y = BS0prs(piPnr).koord.ey + leLage2
    End If
    iy1 = 0
    ' Candidates are all frames whose Snr equals the post's aptr or eptr, skipping Fz "F";
    ' ZEC(1..iy1) keeps their indices in table order.
    For ik = 1 To BS0z.bld
      If BS0bld(ik).Fz <> "F" Then
        If BS0bld(ik).Snr = lsEZulieAE Then
          iy1 = iy1 + 1
          ReDim Preserve ZEC(iy1)
          ZEC(iy1) = ik
        End If
      End If
    Next ik
    lbOk = False
    For ixh = 1 To iy1
      leBreite.ax = BS0bld(ZEC(ixh)).Aussen.ax
      leBreite.ay = BS0bld(ZEC(ixh)).Aussen.ay
      leBreite.ex = BS0bld(ZEC(ixh)).Aussen.ex
      leBreite.ey = BS0bld(ZEC(ixh)).Aussen.ey
      ' In pass 2 any candidate qualifies; otherwise the point must lie within the Aussen span of
      ' the candidate, on y for vertical members and on x for the rest.
      If piDurchlauf = 2 Then
        lbOk = True
      Else
        If leBreite.ax = leBreite.ex Then
          ' Senkrechtes Bauteil untersuchen
          If Minimum(leBreite.ay, leBreite.ey) <= ptHilfNr.y And ptHilfNr.y <= Maximum(leBreite.ay, leBreite.ey) Then
            lbOk = True
          End If
        Else
          If Minimum(leBreite.ax, leBreite.ex) <= ptHilfNr.x And ptHilfNr.x <= Maximum(leBreite.ax, leBreite.ex) Then
            lbOk = True
          End If
        End If
      End If
      If lbOk Then
        ' A qualifying frame is taken only if its Kz bit allows this side and end: "L" at the
        ' start and "R" at the end need bit 32 clear, while "L" at the end and "R" at the start
        ' need bit 128 clear. The first frame that passes sets Snr and ends the search.
        If psKz = "L" And piLage = 1 And (Asc_C(BS0bld(ZEC(ixh)).Kz) And 32) = 0 Then
          ptHilfNr.Snr = ZEC(ixh)
          Exit For
        Else
          If psKz = "L" And piLage = 2 And (Asc_C(BS0bld(ZEC(ixh)).Kz) And 128) = 0 Then
            ptHilfNr.Snr = ZEC(ixh)
            Exit For
          Else
            If psKz = "R" And piLage = 1 And (Asc_C(BS0bld(ZEC(ixh)).Kz) And 128) = 0 Then
              ptHilfNr.Snr = ZEC(ixh)
              Exit For
            Else
              If psKz = "R" And piLage = 2 And (Asc_C(BS0bld(ZEC(ixh)).Kz) And 32) = 0 Then
                ptHilfNr.Snr = ZEC(ixh)
                Exit For
              End If
            End If
          End If
        End If
      End If
    Next
    csFehlerzeile = Altzeile
  End Sub

  ''' <summary>
  ''' Rejects an arc hit that lies on an arc end when the arc's tangent at that end points to the
  ''' psKz side of the edge line. Hits away from both ends always return True.
  ''' </summary>
  Public Function MBPF_BogenGenauInEckeOkay(ByRef psKz As String,
                                            ByVal psTyp As String,
                                            ByRef peZmx As Single,
                                            ByRef peZmy As Single,
                                            ByRef peZax As Single,
                                            ByRef peZay As Single,
                                            ByRef peZex As Single,
                                            ByRef peZey As Single,
                                            ByRef peXs As Single,
                                            ByRef peYs As Single,
                                            ByRef ptPkoord As echtkoord) As Boolean

    Dim Altzeile As Integer = csFehlerzeile
    csFehlerzeile = 6092008

    Dim Bfm01, Bfm02 As Single
    Dim Bfm03, Bber As Short
    Dim LeAeKo As echtkoord
    LeAeKo = New echtkoord

    MBPF_BogenGenauInEckeOkay = True
    ' Vonrechtsoderlinks with mode 0 returns a number that is compared with -1 for side "L" and 1
    ' otherwise; a match means the tangent leaves toward the edge's own side.
    If psKz = "L" Then Bber = -1 Else Bber = 1
    ' An end counts as hit when both coordinates differ by less than 0.01. At the start,
    ' ALLG_tangente mode 1 gives a tangent whose end point is tested; at the end, mode 2 gives one
    ' whose start point is tested.
    If Math.Abs(peZax - peXs) < 0.01 And Math.Abs(peZay - peYs) < 0.01 Then
      Bfm03 = 1
      Call ALLG_tangente(Bfm03, psTyp, peZmx, peZmy, peZax, peZay, LeAeKo)
      Bfm01 = LeAeKo.ex : Bfm02 = LeAeKo.ey
      If Vonrechtsoderlinks("O", 0, ptPkoord.ax, ptPkoord.ay, ptPkoord.ex, ptPkoord.ey, Bfm01, Bfm02) = Bber Then
        MBPF_BogenGenauInEckeOkay = False
      End If
    Else
      If Math.Abs(peZex - peXs) < 0.01 And Math.Abs(peZey - peYs) < 0.01 Then
        Bfm03 = 2
        Call ALLG_tangente(Bfm03, psTyp, peZmx, peZmy, peZex, peZey, LeAeKo)
        Bfm01 = LeAeKo.ax : Bfm02 = LeAeKo.ay
        If Vonrechtsoderlinks("O", 0, ptPkoord.ax, ptPkoord.ay, ptPkoord.ex, ptPkoord.ey, Bfm01, Bfm02) = Bber Then
          MBPF_BogenGenauInEckeOkay = False
        End If
      End If
    End If

    csFehlerzeile = Altzeile
  End Function

  ''' <summary>
  ''' Returns half the width to allow for a post given as 1000 plus its index. Without Kz bit 4 this
  ''' is half the post's own width; with the bit, it is half the width of the first BS0koppueb entry
  ''' for the post, and 0 if no entry matches.
  ''' </summary>
  Public Function MBPF_BreiteBeachten(ByRef piPnr As Short,
                                      ByRef BS0prs() As Tprs,
                                      ByRef BS0koppueb() As Tkopplungueberblick) As Single

    Dim Altzeile As Integer = csFehlerzeile
    csFehlerzeile = 6092010

    Dim Bdrh As Integer
    Dim Page As Short
    Page = piPnr - 1000
    If (Asc_C(BS0prs(Page).Kz) And 4) = 0 Then
      MBPF_BreiteBeachten = BS0prs(Page).breite / 2
    Else
      For Bdrh = 1 To UBound(BS0koppueb)
        If BS0koppueb(Bdrh).pnr = Page Then
          MBPF_BreiteBeachten = BS0koppueb(Bdrh).breite / 2
          Exit For
        End If
      Next
    End If

    csFehlerzeile = Altzeile
  End Function

  ''' <summary>
  ''' Looks up post pnr in corner ecknr and reports where it sits. For each matching entry it copies
  ''' Sitz to sitz and may set inEcke and the two neighbour numbers zwnr1/zwnr2. Other Sitz values
  ''' leave the outputs as they were.
  ''' </summary>
  Public Sub MBPF_eckeauswerten(ByRef sitz As String,
                                ByRef pnr As Short,
                                ByRef ecknr As Short,
                                ByRef inEcke As Boolean,
                                ByRef zwnr1 As Short,
                                ByRef zwnr2 As Short)


    Dim Altzeile As Integer = csFehlerzeile
    csFehlerzeile = 6092012

    Dim lbhilf As Short
    Dim lbhilf1, lbhilf2 As Short
    Dim lsV1, lsV2 As String
    For lbhilf = 1 To eckentab(ecknr).anz
      If eckentab(ecknr).Zutr(lbhilf).Kenn = "P" And eckentab(ecknr).Zutr(lbhilf).Nr = pnr Then
        sitz = eckentab(ecknr).Zutr(lbhilf).Sitz.ToString()
        Select Case sitz
          Case StringTools.Chr(1) To StringTools.Chr(15)
            ' For Sitz codes 1 to 15, the character code of Zwischen holds two entry indices as
            ' tens and units digits. Example: code 23 means entries 2 and 3; a post neighbour is
            ' returned as its number plus 1000, and a frame neighbour as its plain number.
            lbhilf1 = (Asc_C(eckentab(ecknr).Zutr(lbhilf).Zwischen) \ 10)
            lbhilf2 = (Asc_C(eckentab(ecknr).Zutr(lbhilf).Zwischen) Mod 10)
            lsV1 = eckentab(ecknr).Zutr(lbhilf1).Kenn.ToString()
            lsV2 = eckentab(ecknr).Zutr(lbhilf2).Kenn.ToString()
            inEcke = True
            If lsV1 = "P" Then zwnr1 = eckentab(ecknr).Zutr(lbhilf1).Nr + 1000 Else zwnr1 = eckentab(ecknr).Zutr(lbhilf1).Nr
            If lsV2 = "P" Then zwnr2 = eckentab(ecknr).Zutr(lbhilf2).Nr + 1000 Else zwnr2 = eckentab(ecknr).Zutr(lbhilf2).Nr
          ' Sitz "M" takes the numbers of corner entries 1 and 2 as they are, without adding 1000
          ' and without setting inEcke.
          Case "M"
            zwnr1 = eckentab(ecknr).Zutr(1).Nr
            zwnr2 = eckentab(ecknr).Zutr(2).Nr
        End Select
      End If
    Next lbhilf

    csFehlerzeile = Altzeile
  End Sub

  ''' <summary>
  ''' Decides whether a hit is allowed when the tip check pbSpitze is active, based on bits 2 and 4
  ''' of the frame's Fz. The function returns True whenever it is not rejected.
  ''' </summary>
  Public Function MBPF_FallSpitzeOkay(ByRef pbSpitze As Boolean,
                                      ByVal psTyp As String,
                                      ByVal psFz As String,
                                      ByRef peZax As Single,
                                      ByRef peZay As Single,
                                      ByRef peZex As Single,
                                      ByRef peZey As Single,
                                      ByRef peXs As Single,
                                      ByRef peYs As Single) As Boolean

    Dim Altzeile As Integer = csFehlerzeile
    csFehlerzeile = 6092014

    Dim Bfm01, Bfm02 As Single

    MBPF_FallSpitzeOkay = True

    ' No tip check is active, or neither bit is set: the hit is accepted at once.
    If Not pbSpitze Or (Asc_C(psFz) And 6) = 0 Then
      csFehlerzeile = Altzeile
      Exit Function
    End If
    ' Both bits set rejects every hit; for straight members (type "l") either bit alone also
    ' rejects.
    If (Asc_C(psFz) And 6) = 6 Then
      MBPF_FallSpitzeOkay = False
      csFehlerzeile = Altzeile
      Exit Function
    End If

    If psTyp = "l" And (Asc_C(psFz) And 6) > 0 Then
      MBPF_FallSpitzeOkay = False
      csFehlerzeile = Altzeile
      Exit Function
    End If

    ' For arcs with one bit set, the nearer arc end decides: bit 2 rejects hits nearer the start,
    ' bit 4 hits nearer the end. Example: bit 2 only, with distances 10 to the start and 50 to the
    ' end, gives False; equal distances are never rejected.
    Bfm01 = AbstandAnachB(peZax, peZay, peXs, peYs)
    Bfm02 = AbstandAnachB(peZex, peZey, peXs, peYs)
    If Bfm01 < Bfm02 And (Asc_C(psFz) And 2) = 2 Or
    Bfm02 < Bfm01 And (Asc_C(psFz) And 4) = 4 Then
      MBPF_FallSpitzeOkay = False
    End If

    csFehlerzeile = Altzeile
  End Function

  ''' <summary>
  ''' Same end test as MBPF_BogenGenauInEckeOkay for straight members, but the other end of the
  ''' member replaces the tangent, and the result is -1 for accept or 0 for reject.
  ''' </summary>
  Public Function MBPF_GeradeGenauInEckeOkay(ByRef psKz As String,
                                             ByRef peZax As Single,
                                             ByRef peZay As Single,
                                             ByRef peZex As Single,
                                             ByRef peZey As Single,
                                             ByRef peXs As Single,
                                             ByRef peYs As Single,
                                             ByRef ptPkoord As echtkoord) As Short

    Dim Altzeile As Integer = csFehlerzeile
    csFehlerzeile = 6092016
    ' Diese Funktion ermittelt, ob das Schnittstück, da wo kein Kreisbogen ist, in der
    ' Ecke liegt und gibt dann gegebenenfalls die Kennung zur Behandlung zurück

    Dim Bfm01, Bfm02 As Single
    Dim Bber As Short

    ' Starts at -1 and becomes 0 only when the hit sits within 0.01 of one end and the opposite
    ' end lies on the psKz side of the edge line (-1 for "L", 1 otherwise).
    MBPF_GeradeGenauInEckeOkay = -1
    If psKz = "L" Then Bber = -1 Else Bber = 1
    If Math.Abs(peZax - peXs) < 0.01 And Math.Abs(peZay - peYs) < 0.01 Then
      Bfm01 = peZex : Bfm02 = peZey
      If Vonrechtsoderlinks("O", 0, ptPkoord.ax, ptPkoord.ay, ptPkoord.ex, ptPkoord.ey, Bfm01, Bfm02) = Bber Then
        MBPF_GeradeGenauInEckeOkay = 0
      End If
    Else
      If Math.Abs(peZex - peXs) < 0.01 And Math.Abs(peZey - peYs) < 0.01 Then
        Bfm01 = peZax : Bfm02 = peZay
        If Vonrechtsoderlinks("O", 0, ptPkoord.ax, ptPkoord.ay, ptPkoord.ex, ptPkoord.ey, Bfm01, Bfm02) = Bber Then
          MBPF_GeradeGenauInEckeOkay = 0
        End If
      End If
    End If

    csFehlerzeile = Altzeile
  End Function

  ''' <summary>
  ''' Decides whether one candidate hit replaces the current start or end entry of ptHilfNr. Each
  ''' slot keeps Snr, the coordinates and the squared distance to the hint point (peSax, peSay).
  ''' In-corner cases only accept members related to the corner neighbours given in piZwnra1/2 or
  ''' piZwnre1/2.
  ''' </summary>
  Public Sub MBPF_hilfnrfuellen(ByRef psKz As String,
                                ByRef psKurs As String,
                                ByVal piVglRi As Integer,
                                ByRef peSax As Single,
                                ByRef peSay As Single,
                                ByRef ptHilfNr() As hilfnr25C,
                                ByRef peXkoord As Single,
                                ByRef peYkoord As Single,
                                ByRef piSnr As Short,
                                ByRef pbAnfangInEcke As Boolean,
                                ByRef piZwnra1 As Short,
                                ByRef piZwnra2 As Short,
                                ByRef pbEndeInEcke As Boolean,
                                ByRef piZwnre1 As Short,
                                ByRef piZwnre2 As Short,
                                ByRef BS0bld() As Tblendrahmen,
                                Optional ByRef piAlternativA As Short = 0,
                                Optional ByRef piAlternativE As Short = 0)

    Dim Altzeile As Integer = csFehlerzeile
    csFehlerzeile = 6092018

    Dim RIAT, Ulab, RIA1 As Short
    Dim leEntf As Single

    ' RIA1 is the direction from the candidate to the hint point; within one sector of piVglRi,
    ' counted modulo 8, the candidate is treated as a start hit, otherwise as an end hit. Example:
    ' piVglRi 0 accepts 0, 7 and 1.
    RIA1 = Richtung(peXkoord, peYkoord, peSax, peSay, 0)
    ' Squared distances are compared, so the tie tolerance of 1 below is in squared units.
    leEntf = (peSax - peXkoord) * (peSax - peXkoord) + (peSay - peYkoord) * (peSay - peYkoord)
    If RIA1 = piVglRi Or RIA1 = (piVglRi + 7) Mod 8 Or RIA1 = (piVglRi + 1) Mod 8 Then
      'Anfangspunkt
      If Math.Abs(leEntf - ptHilfNr(1).Entf) < 1 Then
        ' Gleicher Abstand
        If pbAnfangInEcke Then
          ' Eine Anfangsecke
          If piSnr < 1000 Then Ulab = BS0bld(piSnr).Snr Else Ulab = piSnr : piAlternativA = piSnr
          ' On a tie in a start corner, side "L" accepts a member related to piZwnra2 and side "R"
          ' one related to piZwnra1.
          If psKz = "L" And MBPF_SeiteInEcke(Ulab, piZwnra2) Or psKz = "R" And MBPF_SeiteInEcke(Ulab, piZwnra1) Then
            RIAT = -1
          End If
        Else
          ' On a tie outside a corner, any candidate wins unless its psKurs begins with "l" and
          ' does not end in "R". Posts pass " " as psKurs and so always win a tie.
          If Left(psKurs, 1) <> "l" Or Right(psKurs, 1) = "R" Then
            RIAT = -1
          End If
        End If
      Else
        ' A strictly closer candidate wins outside a corner; inside a start corner it must relate
        ' to either corner neighbour.
        If leEntf < ptHilfNr(1).Entf Then
          If pbAnfangInEcke Then
            If piSnr < 1000 Then Ulab = BS0bld(piSnr).Snr Else Ulab = piSnr
            If MBPF_SeiteInEcke(Ulab, piZwnra2) Or MBPF_SeiteInEcke(Ulab, piZwnra1) Then
              RIAT = -1
            End If
          Else
            RIAT = -1
          End If
        End If
      End If
      ' RIAT starts at 0 each call and is set to -1 only by an accepting branch; the slot is then
      ' overwritten with the candidate.
      If RIAT Then
        ptHilfNr(1).Snr = piSnr : ptHilfNr(1).x = peXkoord : ptHilfNr(1).y = peYkoord
        ptHilfNr(1).Entf = leEntf
      End If
      'Endpunkt
    Else
      ' End-side mirror of the start logic: ties store post candidates in piAlternativE, and "L"
      ' checks piZwnre1 while "R" checks piZwnre2.
      If Math.Abs(leEntf - ptHilfNr(2).Entf) < 1 Then
        ' Gleicher Abstand
        If pbEndeInEcke Then
          ' Eine Endecke
          If piSnr < 1000 Then Ulab = BS0bld(piSnr).Snr Else Ulab = piSnr : piAlternativE = piSnr
          If psKz = "L" And MBPF_SeiteInEcke(Ulab, piZwnre1) Or psKz = "R" And MBPF_SeiteInEcke(Ulab, piZwnre2) Then
            RIAT = -1
          End If
        Else
          If Left(psKurs, 1) <> "l" Or Right(psKurs, 1) = "R" Then
            RIAT = -1
          End If
        End If
      Else
        If leEntf < ptHilfNr(2).Entf Then
          If pbEndeInEcke Then
            If piSnr < 1000 Then Ulab = BS0bld(piSnr).Snr Else Ulab = piSnr
            If MBPF_SeiteInEcke(Ulab, piZwnre1) Or MBPF_SeiteInEcke(Ulab, piZwnre2) Then
              RIAT = -1
            End If
          Else
            RIAT = -1
          End If
        End If
      End If
      If RIAT Then
        ptHilfNr(2).Snr = piSnr : ptHilfNr(2).x = peXkoord : ptHilfNr(2).y = peYkoord
        ptHilfNr(2).Entf = leEntf
      End If
    End If
    csFehlerzeile = Altzeile
  End Sub

  ''' <summary>
  ''' Returns True (-1) unless frame bnr appears as a "B" entry in the other corner of post pfnr.
  ''' The other corner is whichever of nr1 and nr2 in prstab is not ecknr.
  ''' </summary>
  Public Function MBPF_keinVorkommeninandererEcke(ByRef ecknr As Short,
                                                  ByRef pfnr As Short,
                                                  ByRef bnr As Short) As Short

    Dim Altzeile As Integer = csFehlerzeile
    csFehlerzeile = 6092020
    ' Diese Funktion dient dazu, die Bauteile, die nicht mit ihrer Beziehung für die
    ' Pfostenschnitte erwünscht sind, auszuschließen.
    ' Sie wird nur im Bockmodus gebraucht.
    Dim lbPfNr As Short
    Dim lbhilf As Short
    MBPF_keinVorkommeninandererEcke = True

    If prstab(pfnr).nr1 = ecknr Then
      lbPfNr = prstab(pfnr).nr2
    Else
      lbPfNr = prstab(pfnr).nr1
    End If
    For lbhilf = 1 To eckentab(lbPfNr).anz
      If eckentab(lbPfNr).Zutr(lbhilf).Kenn = "B" And
      eckentab(lbPfNr).Zutr(lbhilf).Nr = bnr Then
        MBPF_keinVorkommeninandererEcke = False
        Exit For
      End If
    Next

    csFehlerzeile = Altzeile
  End Function

  ''' <summary>
  ''' Main pass over all posts: computes both edge hits for every post side whose flag equals
  ''' vglwert and writes them into the connection entries of BS0iverb. With vglwert 0, it also
  ''' reconciles start and end hits and then rebuilds BS0pfupd from the results, stopping with an
  ''' error if any open side lacks a member.
  ''' </summary>
  Public Sub MBPF_nichtgekoppelt(ByRef durchlauf As Short,
                                 ByRef vglwert As Short,
                                 ByRef BS0z As Tzaehler,
                                 ByRef BS0zwbld() As Tzwblendrahmen,
                                 ByRef BS0bld() As Tblendrahmen,
                                 ByRef BS0zwnb() As Tzwbldnachbld,
                                 ByRef BS0prs() As Tprs,
                                 ByRef BS0iverb() As Tiverbindung,
                                 ByRef BS0averb() As Taverbindung,
                                 ByRef BS0pfupd() As Tpfostensuchkriterien,
                                 ByRef BS0koppueb() As Tkopplungueberblick)


    Dim Altzeile As Integer = csFehlerzeile
    csFehlerzeile = 6092022

    Dim ix, ibrii, ike, ipv, ileaaa2, ilabbbb As Short
    Dim ihg, ihg1, ihg2, Izws, fls1 As Short
    Dim Ibirit(2), zukein(2), ein212(2) As Short
    Dim Pz, Pzz, ZaZeaa, ZaZee, pauo As Short
    Dim bUe1, bUe2, bZurueckB, bZurueckE As Boolean
    Dim Bsvr As Single
    Dim leSchLinX(2), leSchLinY(2) As Single
    Dim Bdunk, Btin, velojsk, verschubasse, leKorr As Single
    Dim leKoord As New echtkoord
    Dim lstypen(2) As String
    Utility.Initialize(lstypen, String.Empty)
    Dim ileaaa1(2), Ileaa1(2) As Short
    Dim lsKurs3 As String = String.Empty
    Dim lsv3 As String = String.Empty
    Dim lsv4 As String = String.Empty
    Dim Bildstriche As String = String.Empty
    Dim lipfzw() As Short
    Dim BS0hilf() As hilfnr25C
    Dim Tempaz As Integer

    ' Pfostenbeziehungen
    ' Wichtig ist die Berücksichtigung des Pfostenschnittvermerkes !!!!!!
    For ix = 1 To BS0z.PRS
      ' Pfosten wird gewünscht, ist aber kein Sonderpfosten
      If (Asc_C(BS0prs(ix).Kz) And 5) = 0 Then
        ' Kz bit 64 of the post chooses which coordinate of the hint point MBPF_VergleichsPunkt
        ' computes: x when set, y when clear.
        bZurueckB = (Asc_C(BS0prs(ix).Kz) And 64) > 0
        bZurueckE = False
        bUe1 = False : bUe2 = False
        Bsvr = 0
        Pz = 0 : ZaZeaa = 0 : Pzz = 0 : ZaZee = 0
        '
        lsKurs3 = Richtung(BS0prs(ix).koord.ax, BS0prs(ix).koord.ay, BS0prs(ix).koord.ex, BS0prs(ix).koord.ey, 0)
        '
        If (Asc_C(BS0prs(ix).Kz) And 2) = 0 Then
          Call MBPF_eckeauswerten(lsv3, ix, prstab(ix).nr1, bUe1, Pz, Pzz)
          Call MBPF_eckeauswerten(lsv4, ix, prstab(ix).nr2, bUe2, ZaZeaa, ZaZee)
          ' A Sitz "S" at either end turns on the tip check in MBPF_FallSpitzeOkay for both
          ' passes.
          If lsv3 = "S" OrElse lsv4 = "S" Then
            bZurueckE = True
            ' Wenn der jeweilige Anfang oder Ende im Mittelpunkt liegt
          ElseIf lsv3 = "M" OrElse lsv4 = "M" Then
            If lsv3 = "M" Then
              ' Wenn der Anfangspfostenanteil im Mittelpunkt liegt
              ein212(1) = Pz
              ein212(2) = Pzz
            Else
              ' Wenn der Endpfostenanteil im Mittelpunkt liegt
              ein212(1) = ZaZeaa
              ein212(2) = ZaZee
            End If
            pauo = 0
            ' For a mid-seated end, the first of the two neighbouring intermediate frames whose
            ' inner line returns 0 or -1 against the post axis becomes pauo, and its width sets
            ' the axis shift Bsvr. If neither qualifies, pauo stays 0.
            For ike = 1 To 2
              ' Diese Schleife prüft eine Anfangs- und End-Seite
              Dim riek As Short
              riek = Schnittlinielinie(BS0prs(ix).koord.ax,
                                       BS0prs(ix).koord.ay,
                                       BS0prs(ix).koord.ex,
                                       BS0prs(ix).koord.ey,
                                       BS0zwbld(ein212(ike)).innen.ax,
                                       BS0zwbld(ein212(ike)).innen.ay,
                                       BS0zwbld(ein212(ike)).innen.ex,
                                       BS0zwbld(ein212(ike)).innen.ey,
                                       leSchLinX(1),
                                       leSchLinY(1),
                                       False)
              If riek = 0 Or riek = -1 Then
                pauo = ein212(ike) : Exit For
              End If
            Next ike
            Bsvr = MBPF_nichtgekoppelt_VerschiebeAchse(lsKurs3, ix, pauo)
            ' The shift is stored in eVschM, where MBPF_pfostenparallele reads it when other posts
            ' cut against this one.
            BS0prs(ix).eVschM = Bsvr

          End If

        End If

        ' Hier wird jetzt die zugehörige Inbindungstabelle mit der Pfostentabelle bekannt gemacht
        ReDim lipfzw(1)
        ileaaa2 = 0
        For ibrii = 1 To BS0z.pfupd
          ' ilabbbb receives the index of the BS0pfupd entry for this post, used for the side
          ' flags below.
          If BS0pfupd(ibrii).pnr = ix Then
            ilabbbb = ibrii
            Exit For
          End If
        Next ibrii
        For ibrii = 1 To 2
          If ilabbbb > 0 Then
            ' Side flags are -1 or 0. With a BS0pfupd entry they come from its Kz bits 1 and 2; on
            ' a first run without entries, a side is flagged when its corner connection type is
            ' "7".
            If (Asc_C(BS0pfupd(ilabbbb).Kz) And ibrii) = ibrii Then
              Ibirit(ibrii) = -1
            Else
              Ibirit(ibrii) = 0
            End If
          ElseIf BS0z.pfupd = 0 And (Asc_C(BS0prs(ix).Hz) And 64 * ibrii) = 0 Then
            ' Es gibt keine Zuordnungstabelle (erster Durchlauf)
            Ibirit(ibrii) = 0
            ' For wood or wood-aluminium in pass 1 the type is read from SSHeckvb, otherwise from
            ' SSKeckvb.
            If CSaftmerk.material.IsWoodOrWoodAluminum And durchlauf = 1 Then
              If BS0iverb(BS0prs(ix).vbptr(ibrii)).ptr > 0 Then
                If SSHeckvb(BS0iverb(BS0prs(ix).vbptr(ibrii)).ptr).typ = "7" Then
                  Ibirit(ibrii) = -1
                End If
              End If
            Else
              If BS0iverb(BS0prs(ix).vbptr(ibrii)).ptr > 0 Then
                If SSKeckvb(BS0iverb(BS0prs(ix).vbptr(ibrii)).ptr).sTyp = "7" Then
                  Ibirit(ibrii) = -1
                End If
              End If
            End If
          End If
          ' An open side without a connection entry gets one: the index from SuchinType_BSiverb is
          ' reinitialised and reused, and when it returns 0 a new entry is appended and BS0z.iverb
          ' grows by one.
          If BS0prs(ix).vbptr(ibrii) = 0 And (Asc_C(BS0prs(ix).Hz) And 64 * ibrii) = 0 Then
            ' Behandlung einer Pf.verbindung (Versätze) pauschal als Bd
            BS0prs(ix).vbptr(ibrii) = SuchinType_BSiverb(BS0iverb, BS0z.iverb)
            If BS0prs(ix).vbptr(ibrii) = 0 Then
              BS0z.iverb = BS0z.iverb + 1
              ReDim Preserve BS0iverb(BS0z.iverb)
              Call Utility.Initialize(BS0iverb)
              BS0prs(ix).vbptr(ibrii) = BS0z.iverb
            Else
              Call TypeInit(BS0prs(ix).vbptr(ibrii), BS0iverb)
            End If
          End If
        Next ibrii

        ' Bewegungswerte für die nachfolgende Berechnung der Grenzen vorbereiten
        If Ibirit(1) = vglwert Or Ibirit(2) = vglwert Then
          ' Anfang und End-Seite vorbereiten
          ein212(1) = ix
          ' Default corners come from prstab with type "P"; a BSidpe entry for the post overrides
          ' corner, reference number and type for both ends.
          zukein(1) = prstab(ix).nr1
          lstypen(1) = "P"
          ein212(2) = ix
          zukein(2) = prstab(ix).nr2
          lstypen(2) = "P"
          For ibrii = 1 To BSiz.idpe
            If BSidpe(ibrii).pnr = ix Then
              ein212(1) = BSidpe(ibrii).snr1
              zukein(1) = BSidpe(ibrii).enr1
              lstypen(1) = BSidpe(ibrii).typ1.ToString()
              ein212(2) = BSidpe(ibrii).snr2
              zukein(2) = BSidpe(ibrii).enr2
              lstypen(2) = BSidpe(ibrii).typ2.ToString()
              Exit For
            End If
          Next ibrii

          ' Only flagged sides add posts to lipfzw; the list and its count ileaaa2 then serve both
          ' the "L" and the "R" pass.
          For ibrii = 1 To 2
            If Ibirit(ibrii) = vglwert Then
              Call MBPF_zuschneidendePfosten(ibrii,
                                             zukein(ibrii),
                                             lstypen(ibrii),
                                             ein212(ibrii),
                                             ileaaa2,
                                             lipfzw,
                                             BS0prs)
            End If
          Next ibrii

          ' The other hint coordinate is the midpoint of the post axis, y when bit 64 is set and x
          ' otherwise.
          If bZurueckB Then
            Btin = (BS0prs(ix).koord.ay + BS0prs(ix).koord.ey) / 2
          Else
            Bdunk = (BS0prs(ix).koord.ax + BS0prs(ix).koord.ex) / 2
          End If

          ' Kz bit 8 or 16 switches MBPF_berechneSchnitte into mode "B" and its frame exclusion.
          Bildstriche = " "
          If (Asc_C(BS0prs(ix).Kz) And 24) > 0 Then
            Bildstriche = "B"
          End If

          ' For the left pass, the edge is the axis itself with Kz bit 8, otherwise the axis
          ' shifted by minus the full width (bit 16) or minus half the width. Example: width 80
          ' without bit 16 gives a shift of -40.
          If (Asc_C(BS0prs(ix).Kz) And 8) = 8 Then
            leKoord = BS0prs(ix).koord.Clone()
          Else
            If (Asc_C(BS0prs(ix).Kz) And 16) = 16 Then leKorr = BS0prs(ix).breite Else leKorr = BS0prs(ix).breite / 2
            ParallelPunkt(lsKurs3, BS0prs(ix).koord, -leKorr, verschubasse, velojsk, False)
            leKoord.ax = BS0prs(ix).koord.ax + verschubasse : leKoord.ay = BS0prs(ix).koord.ay + velojsk
            leKoord.ex = BS0prs(ix).koord.ex + verschubasse : leKoord.ey = BS0prs(ix).koord.ey + velojsk
          End If

          If Bsvr <> 0 Then
            ParallelPunkt(lsKurs3, leKoord, Bsvr, verschubasse, velojsk, False)
            leKoord.ax = leKoord.ax + verschubasse : leKoord.ay = leKoord.ay + velojsk
            leKoord.ex = leKoord.ex + verschubasse : leKoord.ey = leKoord.ey + velojsk
          End If
          ' The hint point must be computed after leKoord is final, because MBPF_VergleichsPunkt
          ' measures along this shifted edge.
          Call MBPF_VergleichsPunkt(bZurueckB, ix, leKoord, Bdunk, Btin, BS0prs, BS0zwbld, BS0koppueb)
          ReDim BS0hilf(2)
          Utility.Initialize(BS0hilf)
          Tempaz = CInt(StringTools.Val(lsKurs3))
          ' peHx and peHy add the last offsets left in verschubasse and velojsk to the hint point,
          ' so the hint moves with the edge.
          Call MBPF_berechneSchnitte(psKz:="L",
                                     pbSpitze:=bZurueckE,
                                     psModus:=Bildstriche,
                                     piAusgPnr:=ix,
                                     piVglRi:=Tempaz,
                                     ptPkoord:=leKoord,
                                     peHx:=Bdunk + verschubasse,
                                     peHy:=Btin + velojsk,
                                     ptHilfNr:=BS0hilf,
                                     piAlternativ:=Ileaa1,
                                     piAnzPf:=ileaaa2,
                                     piPfschnitt:=lipfzw,
                                     pbAnfangInEcke:=bUe1,
                                     piZwnra1:=Pz,
                                     piZwnra2:=Pzz,
                                     pbEndeInEcke:=bUe2,
                                     piZwnre1:=ZaZeaa,
                                     piZwnre2:=ZaZee,
                                     BS0zbld:=BS0z.bld,
                                     BS0bld:=BS0bld,
                                     BS0prs:=BS0prs,
                                     BS0averb:=BS0averb,
                                     BS0iverb:=BS0iverb)

          If xiFehlanz > 0 Then
            csFehlerzeile = Altzeile
            Exit Sub
          End If
          For ipv = 1 To 2
            If Ibirit(ipv) = vglwert And (Asc_C(BS0prs(ix).Hz) And 64 * ipv) = 0 Then
              ' A side without a hit member falls back to MBPF_Bockeckeauswerten, which also sets
              ' the point; results go to slot 1 of the connection entry, rounded to 3 decimals.
              If BS0hilf(ipv).snr = 0 Then Call MBPF_Bockeckeauswerten(durchlauf, lsKurs3, "L", ix, ipv, BS0hilf(ipv), BS0z, BS0bld, BS0prs, BS0zwnb)
              BS0iverb(BS0prs(ix).vbptr(ipv)).x(1) = ALLG_Runden(BS0hilf(ipv).x, 3)
              BS0iverb(BS0prs(ix).vbptr(ipv)).y(1) = ALLG_Runden(BS0hilf(ipv).y, 3)
              BS0iverb(BS0prs(ix).vbptr(ipv)).Tnr(1) = BS0hilf(ipv).Snr
            End If
          Next ipv

          ' The right pass mirrors the left one: bit 16 keeps the axis, otherwise the shift is
          ' plus the full width (bit 8) or plus half the width, and results go to slot 2.
          If (Asc_C(BS0prs(ix).Kz) And 16) = 16 Then
            leKoord = BS0prs(ix).koord.Clone()
          Else
            If (Asc_C(BS0prs(ix).Kz) And 8) = 8 Then leKorr = BS0prs(ix).breite Else leKorr = BS0prs(ix).breite / 2
            ParallelPunkt(lsKurs3, BS0prs(ix).koord, leKorr, verschubasse, velojsk, False)
            leKoord.ax = BS0prs(ix).koord.ax + verschubasse : leKoord.ay = BS0prs(ix).koord.ay + velojsk
            leKoord.ex = BS0prs(ix).koord.ex + verschubasse : leKoord.ey = BS0prs(ix).koord.ey + velojsk
          End If
          If Bsvr <> 0 Then
            ParallelPunkt(lsKurs3, leKoord, Bsvr, verschubasse, velojsk, False)
            leKoord.ax = leKoord.ax + verschubasse : leKoord.ay = leKoord.ay + velojsk
            leKoord.ex = leKoord.ex + verschubasse : leKoord.ey = leKoord.ey + velojsk
          End If
          Call MBPF_VergleichsPunkt(bZurueckB, ix, leKoord, Bdunk, Btin, BS0prs, BS0zwbld, BS0koppueb)
          ' mit dem Ergebnis werden die Hilfsnummern behandelt
          ReDim BS0hilf(2)
          Utility.Initialize(BS0hilf)
          Tempaz = CInt(StringTools.Val(lsKurs3))
          Call MBPF_berechneSchnitte(psKz:="R",
                                     pbSpitze:=bZurueckE,
                                     psModus:=Bildstriche,
                                     piAusgPnr:=ix,
                                     piVglRi:=Tempaz,
                                     ptPkoord:=leKoord,
                                     peHx:=Bdunk + verschubasse,
                                     peHy:=Btin + velojsk,
                                     ptHilfNr:=BS0hilf,
                                     piAlternativ:=ileaaa1,
                                     piAnzPf:=ileaaa2,
                                     piPfschnitt:=lipfzw,
                                     pbAnfangInEcke:=bUe1,
                                     piZwnra1:=Pz,
                                     piZwnra2:=Pzz,
                                     pbEndeInEcke:=bUe2,
                                     piZwnre1:=ZaZeaa,
                                     piZwnre2:=ZaZee,
                                     BS0zbld:=BS0z.bld,
                                     BS0bld:=BS0bld,
                                     BS0prs:=BS0prs,
                                     BS0averb:=BS0averb,
                                     BS0iverb:=BS0iverb)
          If xiFehlanz > 0 Then
            csFehlerzeile = Altzeile
            Exit Sub
          End If
          For ipv = 1 To 2
            If Ibirit(ipv) = vglwert And (Asc_C(BS0prs(ix).Hz) And 64 * ipv) = 0 Then
              If BS0hilf(ipv).snr = 0 Then Call MBPF_Bockeckeauswerten(durchlauf, lsKurs3, "R", ix, ipv, BS0hilf(ipv), BS0z, BS0bld, BS0prs, BS0zwnb)
              BS0iverb(BS0prs(ix).vbptr(ipv)).x(2) = ALLG_Runden(BS0hilf(ipv).x, 3)
              BS0iverb(BS0prs(ix).vbptr(ipv)).y(2) = ALLG_Runden(BS0hilf(ipv).y, 3)
              BS0iverb(BS0prs(ix).vbptr(ipv)).Tnr(2) = BS0hilf(ipv).Snr
            End If
          Next ipv
        End If ' Bewegungswerte
        ' Erkennung, wenn am Anfang und Ende unterschiedliche Bauteile getroffen werden
        If vglwert = 0 Then
          ' When the two passes hit different members on one side, a post alternative recorded on
          ' a tie decides. If the left pass's alternative equals the right hit, slot 1 takes it;
          ' else if the right pass's alternative equals the left hit, slot 2 takes it.
          For ibrii = 1 To 2
            If (Asc_C(BS0prs(ix).Hz) And 64 * ibrii) = 0 Then
              If BS0iverb(BS0prs(ix).vbptr(ibrii)).Tnr(1) <> BS0iverb(BS0prs(ix).vbptr(ibrii)).Tnr(2) Then
                If Ileaa1(ibrii) > 0 And Ileaa1(ibrii) = BS0iverb(BS0prs(ix).vbptr(ibrii)).Tnr(2) Then
                  ' Wenn zum Anfangspunkt richtiggestellt werden muss
                  BS0iverb(BS0prs(ix).vbptr(ibrii)).Tnr(1) = BS0iverb(BS0prs(ix).vbptr(ibrii)).Tnr(2)
                Else
                  If ileaaa1(ibrii) > 0 And ileaaa1(ibrii) = BS0iverb(BS0prs(ix).vbptr(ibrii)).Tnr(1) Then
                    BS0iverb(BS0prs(ix).vbptr(ibrii)).Tnr(2) = BS0iverb(BS0prs(ix).vbptr(ibrii)).Tnr(1)
                  End If
                End If
              End If
            End If
          Next ibrii ' Anfangs/Endecke
        End If ' Vglwert
      End If ' Pfosten wird gewünscht, ist aber kein Sonderpfosten
    Next ix

    ' Rebuilding BS0pfupd happens only when vglwert is 0, after all posts have their hits.
    If vglwert = 0 Then
      ' A) Inbindungsgraphen aufbauen
      BS0z.pfupd = 0
      ReDim BS0pfupd(1)
      Call Utility.Initialize(BS0pfupd)
      For ihg = 1 To BS0z.PRS
        ' Auf Sonderpfosten abfragen !!!!!
        If (Asc_C(BS0prs(ihg).Kz) And 5) = 0 Then
          ' Erst einmal die Puffer leeren und auffüllen
          BS0z.pfupd = BS0z.pfupd + 1
          ReDim Preserve BS0pfupd(BS0z.pfupd)
          Call Utility.Initialize(BS0pfupd)
          BS0pfupd(BS0z.pfupd).kz = StringTools.Chr(0)
          ' Hz bits 16 and 32 of the post become bits 1 and 2 of the entry's kz, the same bits
          ' read back as side flags at the start of the next run.
          If (Asc_C(BS0prs(ihg).Hz) And 16) = 16 Then
            ALLG_SetzeBit(BS0pfupd(BS0z.pfupd).kz, 1, 1)
          End If
          If (Asc_C(BS0prs(ihg).Hz) And 32) = 32 Then
            ALLG_SetzeBit(BS0pfupd(BS0z.pfupd).kz, 2, 1)
          End If
          BS0pfupd(BS0z.pfupd).pnr = ihg
          For ihg1 = 1 To 2 ' Anfang/Endseite
            If (Asc_C(BS0prs(ihg).Hz) And (64 * ihg1)) = 0 Then
              For ihg2 = 1 To 2 ' Anfang/Endseite
                ' Izws numbers the four search slots as (side - 1) * 2 + hit. Example: end side
                ' (2) and left hit (1) give slot 3.
                Izws = (ihg1 - 1) * 2 + ihg2
                fls1 = BS0iverb(BS0prs(ihg).vbptr(ihg1)).Tnr(ihg2)
                ' A missing member on an open side records an error through ALLG_FEHL_aufnehmen
                ' and ends the routine, leaving BS0pfupd partly built.
                If fls1 = 0 Then
                  ' Es ist eine Pf.verbindung noch offen
                  Call ALLG_FEHL_aufnehmen(2, 400, 0, String.Empty, 230, False)
                  csFehlerzeile = Altzeile
                  Exit Sub
                Else
                  ' Only frame hits below 1000 fill the slot, with the frame's Snr and its
                  ' anfecke/endecke limits; post hits leave it as initialised.
                  If fls1 < 1000 Then
                    BS0pfupd(BS0z.pfupd).such(Izws).Snr = BS0bld(fls1).Snr
                    BS0pfupd(BS0z.pfupd).such(Izws).Lgrz = BS0bld(fls1).anfecke
                    BS0pfupd(BS0z.pfupd).such(Izws).Rgrz = BS0bld(fls1).endecke
                  End If
                End If

              Next ihg2
            End If
          Next ihg1
        End If
      Next ihg
    End If  '(der Aufstellung der BS0pfupd)
    csFehlerzeile = Altzeile
  End Sub

  ''' <summary>
  ''' Returns True when either corner of post piPnr (from prstab, or from BSidpe if listed) holds an
  ''' entry for post piAusgPnr with vb "D"; MBPF_berechneSchnitteBld then skips that post.
  ''' </summary>
  Public Function MBPF_PfostenNichtPruefen(ByRef piPnr As Short,
                                           ByRef piAusgPnr As Short) As Boolean

    Dim Altzeile As Integer = csFehlerzeile
    csFehlerzeile = 6092024

    Dim lbhilf As Short
    Dim Page As Short
    Dim VgPf(2) As Short

    MBPF_PfostenNichtPruefen = False
    VgPf(1) = prstab(piPnr).nr1 : VgPf(2) = prstab(piPnr).nr2
    For lbhilf = 1 To BSiz.idpe
      If BSidpe(lbhilf).pnr = piPnr Then
        VgPf(1) = BSidpe(lbhilf).enr1 : VgPf(2) = BSidpe(lbhilf).enr2
        Exit For
      End If
    Next lbhilf
    For lbhilf = 1 To 2
      For Page = 1 To eckentab(VgPf(lbhilf)).anz
        If eckentab(VgPf(lbhilf)).Zutr(Page).Kenn = "P" And
        eckentab(VgPf(lbhilf)).Zutr(Page).Nr = piAusgPnr And
        eckentab(VgPf(lbhilf)).Zutr(Page).vb = "D" Then
          MBPF_PfostenNichtPruefen = True
          csFehlerzeile = Altzeile
          Exit Function
        End If
      Next
    Next
    csFehlerzeile = Altzeile
  End Function

  ''' <summary>
  ''' Returns in ax..ey the axis of post pnr shifted to the face named by m ("L" or "R"), using Kz
  ''' bit 8 or 16 and the stored axis shift eVschM.
  ''' </summary>
  Public Sub MBPF_pfostenparallele(ByRef m As String,
                                   ByRef pnr As Short,
                                   ByRef ax As Single,
                                   ByRef ay As Single,
                                   ByRef ex As Single,
                                   ByRef ey As Single,
                                   ByRef BS0prs() As Tprs)

    Dim Altzeile As Integer = csFehlerzeile
    csFehlerzeile = 6092026

    Dim bfm01 As String = String.Empty
    Dim bfm02 As String = String.Empty
    Dim lAusO As Single
    Dim Ilap, Ile As Single
    Dim llStv As Single


    Ilap = 0 : Ile = 0
    lAusO = 0
    llStv = BS0prs(pnr).eVschM

    bfm01 = Richtung(BS0prs(pnr).koord.ax, BS0prs(pnr).koord.ay, BS0prs(pnr).koord.ex, BS0prs(pnr).koord.ey, 0)

    bfm02 = " "
    If (Asc_C(BS0prs(pnr).Kz) And 8) = 8 Then
      bfm02 = "1"
    ElseIf (Asc_C(BS0prs(pnr).Kz) And 16) = 16 Then
      bfm02 = "2"
    End If

    ' With bit 8 ("1") or bit 16 ("2") the face lies at 0 or the full width, plus eVschM;
    ' otherwise it is half the width to either side without eVschM. Example: width 60 and neither
    ' bit give -30 for "L" and +30 for "R". Bit 8 wins if both bits are set.
    Select Case (m + bfm02)
      Case "L1"
        lAusO = llStv
      Case "L2"
        lAusO = -(BS0prs(pnr).breite) + llStv
      Case "R1"
        lAusO = BS0prs(pnr).breite + llStv
      Case "R2"
        lAusO = llStv
      Case Else
        If m = "L" Then
          lAusO = -(BS0prs(pnr).breite) / 2
        Else
          lAusO = BS0prs(pnr).breite / 2
        End If
    End Select

    If lAusO <> 0 Then
      ParallelPunkt(bfm01, BS0prs(pnr).koord, lAusO, Ilap, Ile, False)
    End If
    ax = BS0prs(pnr).koord.ax + Ilap : ay = BS0prs(pnr).koord.ay + Ile
    ex = BS0prs(pnr).koord.ex + Ilap : ey = BS0prs(pnr).koord.ey + Ile

    csFehlerzeile = Altzeile
  End Sub

  ''' <summary>
  ''' True when both numbers are equal, or when piZwNr is a frame mapped in BSidbp to a post whose
  ''' number plus 1000 equals piSnr; this lets a post hit match a frame neighbour.
  ''' </summary>
  Public Function MBPF_SeiteInEcke(ByRef piSnr As Short,
                                   ByRef piZwNr As Short) As Boolean

    Dim Altzeile As Integer = csFehlerzeile
    csFehlerzeile = 6092028

    ' Diese Funktion dient dazu festzustellen, ob eine Seite in einer Ecke
    ' in Beziehung steht oder nicht. Beides Anfang- und Endecke
    Dim lbhilf As Short
    MBPF_SeiteInEcke = False
    'ob die SeitenNr. identisch sind. Anfang und Endecke
    If piSnr = piZwNr Then
      MBPF_SeiteInEcke = True
    Else
      For lbhilf = 1 To BSiz.idbp
        If BSidbp(lbhilf).bldnr = piZwNr And piSnr = 1000 + BSidbp(lbhilf).pnr Then
          MBPF_SeiteInEcke = True
          Exit For
        End If
      Next lbhilf
    End If
    csFehlerzeile = Altzeile
  End Function

  ''' <summary>
  ''' Appends to piSchnitt the posts in corner piEckNr that the edge must be cut against, encoded
  ''' for MBPF_berechneSchnitte (plain for piLage 1, plus 1000 otherwise). piAnzPf is the running
  ''' count and is increased in place.
  ''' </summary>
  Public Sub MBPF_zuschneidendePfosten(ByRef piLage As Short,
                                       ByRef piEckNr As Short,
                                       ByRef psVglTyp As String,
                                       ByRef piVglNr As Short,
                                       ByRef piAnzPf As Short,
                                       ByRef piSchnitt() As Short,
                                       ByRef BS0prs() As Tprs)


    Dim Altzeile As Integer = csFehlerzeile
    csFehlerzeile = 6092030

    Dim ibr As Short
    Dim Upnwirtna As Short
    Dim SpDrehung1nk, lbDRennr As Short
    Dim leAy, leAyh, leAxh As Short
    Dim Asx, Asy, Ahx, Ahy As Short
    Dim LbneP, Bthi As Short
    Dim WQ0 As Short
    Dim stats() As Short
    Dim PfofrdRi() As Boolean
    Upnwirtna = eckentab(piEckNr).anz
    ' Zuerst muss der Spitzenabschrägungs-Pf. festgestellt werden.
    For ibr = 1 To Upnwirtna
      If eckentab(piEckNr).Zutr(ibr).Kenn = "P" And
      eckentab(piEckNr).Zutr(ibr).Nr <> piVglNr And
      eckentab(piEckNr).Zutr(ibr).vb = "D" Then
        ' vorsichtig, es kann mehr als einen solchen Pfosten geben.
        Bthi = ibr
        Asx = prstab(eckentab(piEckNr).Zutr(ibr).Nr).ax
        Asy = prstab(eckentab(piEckNr).Zutr(ibr).Nr).ay
        Ahx = prstab(eckentab(piEckNr).Zutr(ibr).Nr).ex
        Ahy = prstab(eckentab(piEckNr).Zutr(ibr).Nr).ey
        Exit For
      End If
    Next
    ReDim stats(eckentab(piEckNr).anz), PfofrdRi(eckentab(piEckNr).anz)
    If Bthi > 0 Then
      For ibr = 1 To eckentab(piEckNr).anz
        If eckentab(piEckNr).Zutr(ibr).Kenn = "P" And
        ibr <> Bthi Then
          LbneP = eckentab(piEckNr).Zutr(ibr).Nr
          ' The far end of each other post is used: the end point when the corner is the post's
          ' nr1, otherwise the start point.
          If prstab(LbneP).nr1 = piEckNr Then
            leAxh = prstab(LbneP).ex : leAyh = prstab(LbneP).ey
          Else
            leAxh = prstab(LbneP).ax : leAyh = prstab(LbneP).ay
          End If
          stats(ibr) = Vonrechtsoderlinks("P", 0, Asx, Asy, Ahx, Ahy, leAxh, leAyh)
          If LbneP = piVglNr Then
            SpDrehung1nk = stats(ibr)
          End If
        End If
      Next ibr
      ' Posts whose far end lies on the other side of the dividing line from piVglNr are marked in
      ' PfofrdRi and never added.
      For ibr = 1 To eckentab(piEckNr).anz
        If ibr <> Bthi And eckentab(piEckNr).Zutr(ibr).Kenn = "P" And eckentab(piEckNr).Zutr(ibr).Nr <> piVglNr Then
          If stats(ibr) <> SpDrehung1nk Then
            PfofrdRi(ibr) = True
          End If
        End If
      Next ibr
    End If
    For ibr = 1 To eckentab(piEckNr).anz

      ' Once the entry for the reference member is reached, WQ0 becomes -1 and from then on only
      ' posts with vb "D" are added. Because this check runs first, the reference entry itself is
      ' added only if it has vb "D".
      If eckentab(piEckNr).Zutr(ibr).Kenn = psVglTyp And eckentab(piEckNr).Zutr(ibr).Nr = piVglNr Then
        WQ0 = -1
      End If
      If eckentab(piEckNr).Zutr(ibr).Kenn = "P" And Not PfofrdRi(ibr) AndAlso (WQ0 = 0 Or WQ0 <> 0 And eckentab(piEckNr).Zutr(ibr).vb = "D") Then
        piAnzPf = piAnzPf + 1
        ReDim Preserve piSchnitt(piAnzPf)
        leAy = eckentab(piEckNr).Zutr(ibr).Nr
        ' One pass over BSidpp in table order replaces the number with pnr2 wherever pnr1 matches,
        ' so a chain of helper posts is followed only as far as its entries appear in that order.
        For lbDRennr = 1 To BSiz.idpp
          If BSidpp(lbDRennr).pnr1 = leAy Then
            leAy = BSidpp(lbDRennr).pnr2
          End If

        Next lbDRennr
        ' leAy = die Nr. des Hilfspfostens, von dem aus man den Pfosten sucht;
        ' man geht über die Hilfspfosten weiter, bis man das Ende der Pfostenbeziehung
        ' erreicht
        If piLage = 1 Then
          piSchnitt(piAnzPf) = leAy
        Else
          piSchnitt(piAnzPf) = leAy + 1000
        End If
      End If
    Next ibr


    csFehlerzeile = Altzeile

  End Sub

#Region "XXX"

  ''' <summary>
  ''' Returns the top y of post piPnr: with a round top recorded in gtAeIr, the higher of the two
  ''' intersections with the arc reduced by eBreiteBogen, otherwise the post's end y.
  ''' </summary>
  Public Function MBPF_Oben(ByRef piPnr As Short,
                            ByRef BS0prs() As Tprs) As Single

    Dim Altzeile As Integer = csFehlerzeile
    csFehlerzeile = 6092032

    Dim leAeAy As Single
    Dim SchnX(2), SchnY(2) As Single

    If gtAeIr.yWoEckigRund >= 1 And gtAeIr.iBogPtrEckigRund > 0 Then
      Call Schnittkreislinie(
        BS0prs(piPnr).koord.ax, BS0prs(piPnr).koord.ay, BS0prs(piPnr).koord.ex, BS0prs(piPnr).koord.ey,
        BSbogen(gtAeIr.iBogPtrEckigRund).mpx, BSbogen(gtAeIr.iBogPtrEckigRund).mpy, BSbogen(gtAeIr.iBogPtrEckigRund).radius - gtAeIr.eBreiteBogen,
        SchnX(1), SchnY(1), SchnX(2), SchnY(2))
      leAeAy = Maximum(SchnY(1), SchnY(2))
    Else
      leAeAy = BS0prs(piPnr).koord.ey
    End If
    MBPF_Oben = leAeAy

    csFehlerzeile = Altzeile
  End Function

  ''' <summary>
  ''' Returns the left ("L") or right limit in x along ptKoord, starting from its start x or end x.
  ''' A straight frame with vb "D" as first entry of the matching corner narrows it, and so does a
  ''' round top above the arc centre.
  ''' </summary>
  Public Function MBPF_LinksRechts(ByRef psWo As String,
                                   ByRef piPnr As Short,
                                   ByRef ptKoord As echtkoord,
                                   ByRef BS0zwbld() As Tzwblendrahmen) As Single

    Dim Altzeile As Integer = csFehlerzeile
    csFehlerzeile = 6092034

    Dim Ileab As Short
    Dim liAnz As Short

    Dim leOZbl, leUZbl As Single
    Dim SchnX(2), SchnY(2) As Single

    If psWo = "L" Then
      leOZbl = ptKoord.ax
      '      Linke Seite:
      If eckentab(prstab(piPnr).nr1).Zutr(1).Kenn = "B" And eckentab(prstab(piPnr).nr1).Zutr(1).vb = "D" Then
        Ileab = eckentab(prstab(piPnr).nr1).Zutr(1).Nr
        If BS0zwbld(Ileab).Typ = "l" Then
          ' With Kz bit 16 of the intermediate frame, the limit is its Aussen.ax moved in by its
          ' width; otherwise it is the intersection with its Innen line, kept only for result 1.
          If (Asc_C(BS0zwbld(Ileab).Kz) And 16) > 0 Then
            leOZbl = BS0zwbld(Ileab).Aussen.ax + BS0zwbld(Ileab).breite
          Else
            If Schnittlinielinie(ptKoord.ax, ptKoord.ay, ptKoord.ex, ptKoord.ey,
            BS0zwbld(Ileab).Innen.ax, BS0zwbld(Ileab).Innen.ay,
            BS0zwbld(Ileab).Innen.ex, BS0zwbld(Ileab).Innen.ey,
            SchnX(1), SchnY(1), False) = 1 Then leOZbl = SchnX(1)
          End If
        End If
      End If
    Else
      leOZbl = ptKoord.ex
      '      Rechte Seite:
      If eckentab(prstab(piPnr).nr2).Zutr(1).Kenn = "B" And eckentab(prstab(piPnr).nr2).Zutr(1).vb = "D" Then
        Ileab = eckentab(prstab(piPnr).nr2).Zutr(1).Nr
        If BS0zwbld(Ileab).Typ = "l" Then
          If (Asc_C(BS0zwbld(Ileab).Kz) And 16) > 0 Then
            leOZbl = BS0zwbld(Ileab).Aussen.ax - BS0zwbld(Ileab).breite
          Else
            If Schnittlinielinie(ptKoord.ax, ptKoord.ay, ptKoord.ex, ptKoord.ey,
            BS0zwbld(Ileab).Innen.ax, BS0zwbld(Ileab).Innen.ay,
            BS0zwbld(Ileab).Innen.ex, BS0zwbld(Ileab).Innen.ey,
            SchnX(1), SchnY(1), False) = 1 Then leOZbl = SchnX(1)
          End If
        End If
      End If
    End If

    ' Fallweise Ergänzung, falls AR Bld vorhanden sind:
    If gtAeIr.yWoEckigRund >= 1 And gtAeIr.iBogPtrEckigRund > 0 Then
      If (psWo = "L" And ptKoord.ay >= BSbogen(gtAeIr.iBogPtrEckigRund).mpy) _
      Or (psWo = "R" And ptKoord.ey >= BSbogen(gtAeIr.iBogPtrEckigRund).mpy) Then
        liAnz = Schnittkreislinie(ptKoord.ax, ptKoord.ay, ptKoord.ex, ptKoord.ey,
        BSbogen(gtAeIr.iBogPtrEckigRund).mpx, BSbogen(gtAeIr.iBogPtrEckigRund).mpy, BSbogen(gtAeIr.iBogPtrEckigRund).radius - gtAeIr.eBreiteBogen,
        SchnX(1), SchnY(1), SchnX(2), SchnY(2))
        ' With one or two arc intersections, the limit is tightened: on the left to the smaller x
        ' if that is larger, on the right to the larger x if that is smaller.
        If liAnz = 1 Or liAnz = 2 Then
          If psWo = "L" Then
            leUZbl = Minimum(SchnX(1), SchnX(2))
            If leUZbl > leOZbl Then
              leOZbl = leUZbl
            End If
          Else
            leUZbl = Maximum(SchnX(1), SchnX(2))
            If leUZbl < leOZbl Then
              leOZbl = leUZbl
            End If
          End If
        End If
      End If
    End If

    MBPF_LinksRechts = leOZbl

    csFehlerzeile = Altzeile
  End Function

  ''' <summary>
  ''' Returns the bottom y of post piPnr: its start y, or the intersection with the Aussen line of a
  ''' straight frame that is the first entry, with vb "D", of its start corner.
  ''' </summary>
  Public Function MBPF_Unten(ByRef piPnr As Short,
                             ByRef BS0prs() As Tprs,
                             ByRef BS0zwbld() As Tzwblendrahmen) As Single

    Dim Altzeile As Integer = csFehlerzeile
    csFehlerzeile = 6092036

    Dim Ileab As Short
    Dim EndX, EndY As Single

    MBPF_Unten = BS0prs(piPnr).koord.ay

    '      Untere Seite:
    If eckentab(prstab(piPnr).nr1).Zutr(1).Kenn = "B" And eckentab(prstab(piPnr).nr1).Zutr(1).vb = "D" Then
      Ileab = eckentab(prstab(piPnr).nr1).Zutr(1).Nr
      If BS0zwbld(Ileab).Typ = "l" Then
        If Schnittlinielinie(BS0prs(piPnr).koord.ax, BS0prs(piPnr).koord.ay,
        BS0prs(piPnr).koord.ex, BS0prs(piPnr).koord.ey,
        BS0zwbld(Ileab).Aussen.ax, BS0zwbld(Ileab).Aussen.ay,
        BS0zwbld(Ileab).Aussen.ex, BS0zwbld(Ileab).Aussen.ey,
        EndX, EndY, False) = 1 Then MBPF_Unten = EndY
      End If
    End If

    csFehlerzeile = Altzeile
  End Function

  ''' <summary>
  ''' Computes one hint coordinate for the post edge, x when pbRiegel is set and y otherwise, as the
  ''' middle of the free span between the members at both ends. It works by how each end is
  ''' attached: aptr or eptr above 1000 is a post, below 1000 an intermediate frame.
  ''' </summary>
  Public Sub MBPF_VergleichsPunkt(ByRef pbRiegel As Boolean,
                                  ByRef piIdx As Short,
                                  ByRef ptKoord As echtkoord,
                                  ByRef peX As Single,
                                  ByRef peY As Single,
                                  ByRef BS0prs() As Tprs,
                                  ByRef BS0zwbld() As Tzwblendrahmen,
                                  ByRef BS0koppueb() As Tkopplungueberblick)

    ' BS0prs       hier lebt der Pfosten mit seinen Ecken
    ' BS0prs.aptr  = wenn Zahl < 1000 = Bl. ist am Anfang angeschlossen
    '                wenn Zahl > 1000 = PF. ist am Anfang angeschlossen
    ' BS0prs.eptr  = wenn Zahl < 1000 = Bl. ist am Ende angeschlossen
    '                wenn Zahl > 1000 = PF. ist am Ende angeschlossen
    ' BS0zwbld() = Zwischenbildst.
    ' BS0zwbld().aussen   = Aussenmaß der Bldst.
    ' BS0zwbld().breite   = Br. des Bld.

    Dim Altzeile As Integer = csFehlerzeile
    csFehlerzeile = 6092038

    Dim Ilab As Short
    Dim LeAgy, leAhx, letany, Asy, Ahy, leBrt, leBrt1, leBrt2 As Single
    Dim Bfm01 As String
    Dim SchnX, SchnY As Single

    ' With posts at both ends, x is the middle of the left and right limits, and y the middle of
    ' the intersections with the two end posts, each falling back to that post's start y.
    If BS0prs(piIdx).aptr > 1000 And BS0prs(piIdx).eptr > 1000 Then
      If pbRiegel Then
        Bfm01 = "L" : leAhx = MBPF_LinksRechts(Bfm01, piIdx, ptKoord, BS0zwbld)
        Bfm01 = "R" : letany = MBPF_LinksRechts(Bfm01, piIdx, ptKoord, BS0zwbld)
        peX = (leAhx + letany) / 2
      Else
        Ilab = BS0prs(piIdx).eptr - 1000
        If Schnittlinielinie(BS0prs(piIdx).koord.ax, BS0prs(piIdx).koord.ay, BS0prs(piIdx).koord.ex, BS0prs(piIdx).koord.ey,
        BS0prs(Ilab).koord.ax, BS0prs(Ilab).koord.ay, BS0prs(Ilab).koord.ex, BS0prs(Ilab).koord.ey,
        SchnX, SchnY, False) = 1 Then
          Asy = SchnY
        Else
          Asy = BS0prs(Ilab).koord.ay
        End If


        Ilab = BS0prs(piIdx).aptr - 1000
        If Schnittlinielinie(BS0prs(piIdx).koord.ax, BS0prs(piIdx).koord.ay, BS0prs(piIdx).koord.ex, BS0prs(piIdx).koord.ey,
        BS0prs(Ilab).koord.ax, BS0prs(Ilab).koord.ay, BS0prs(Ilab).koord.ex, BS0prs(Ilab).koord.ey,
        SchnX, SchnY, False) = 1 Then
          Ahy = SchnY
        Else
          Ahy = BS0prs(Ilab).koord.ay
        End If
        peY = (Ahy + Asy) / 2
      End If
    Else
      ' With a post at the start, its half width leBrt is skipped before halving the rest.
      ' Example: ax 0, right limit 1000 and leBrt 30 give leBrt2 485 and peX 515. The y case also
      ' subtracts the end frame width from the top.
      If BS0prs(piIdx).aptr > 1000 And BS0prs(piIdx).eptr < 1000 Then
        leBrt = MBPF_BreiteBeachten(BS0prs(piIdx).aptr, BS0prs, BS0koppueb)
        leBrt1 = BS0zwbld(BS0prs(piIdx).eptr).breite
        If pbRiegel Then
          Bfm01 = "R" : letany = MBPF_LinksRechts(Bfm01, piIdx, ptKoord, BS0zwbld)
          leBrt2 = (letany - (ptKoord.ax) - leBrt) / 2
          peX = ptKoord.ax + leBrt + leBrt2
        Else
          Asy = MBPF_Oben(piIdx, BS0prs)
          leBrt2 = (Asy - leBrt1 - (ptKoord.ay) - leBrt) / 2
          peY = ptKoord.ay + leBrt + leBrt2
        End If
      Else
        ' Mirror case with a post at the end: the span is measured from the left limit or bottom,
        ' and the start frame width is added to the bottom for y.
        If BS0prs(piIdx).aptr < 1000 And BS0prs(piIdx).eptr > 1000 Then
          leBrt = MBPF_BreiteBeachten(BS0prs(piIdx).eptr, BS0prs, BS0koppueb)
          leBrt1 = BS0zwbld(BS0prs(piIdx).aptr).breite
          If pbRiegel Then
            Bfm01 = "L" : leAhx = MBPF_LinksRechts(Bfm01, piIdx, ptKoord, BS0zwbld)
            leBrt2 = (ptKoord.ex - leAhx - leBrt) / 2
            peX = leAhx + leBrt2
          Else
            LeAgy = MBPF_Unten(piIdx, BS0prs, BS0zwbld)
            leBrt2 = (ptKoord.ey - LeAgy - leBrt1 - leBrt) / 2
            peY = LeAgy + leBrt1 + leBrt2
          End If
        Else ' beide Seiten sind Blendrahmen
          ' Both ends not above 1000 (including an exact 1000) fall here and use the plain middle
          ' of the limits or of MBPF_Oben and MBPF_Unten.
          If pbRiegel Then
            Bfm01 = "L" : leAhx = MBPF_LinksRechts(Bfm01, piIdx, ptKoord, BS0zwbld)
            Bfm01 = "R" : letany = MBPF_LinksRechts(Bfm01, piIdx, ptKoord, BS0zwbld)
            peX = (leAhx + letany) / 2
          Else
            Asy = MBPF_Oben(piIdx, BS0prs) : Ahy = MBPF_Unten(piIdx, BS0prs, BS0zwbld)
            peY = (Ahy + Asy) / 2
          End If
        End If
      End If
    End If

    csFehlerzeile = Altzeile
  End Sub

#End Region

  ''' <summary>
  ''' Returns the axis shift for a post seated mid-corner: the difference between the intermediate
  ''' frame width and the post width, read from the BS1 tables instead of the BS0 arrays used
  ''' elsewhere.
  ''' </summary>
  Public Function MBPF_nichtgekoppelt_VerschiebeAchse(ByVal psKurs As String,
                                                      ByVal piPnr As Short,
                                                      ByVal piZwNr As Short) As Single

    Dim Altzeile As Integer = csFehlerzeile
    csFehlerzeile = 6092040

    Dim vbl As New Datenausbldupdate

    vbl.breite = BS1zwbld(piZwNr).breite
    ' Rahmenaenderungensuchen may replace vbl.breite with a changed width for frame piZwNr found
    ' in BS1bldupd, so the shift uses the current width.
    Call Rahmenaenderungensuchen(vbl, 7, 1, -1, "B", piZwNr, StringTools.Chr(0), StringTools.Chr(255), 0, BS1z.rahmupd, BS1bldupd)
    ' With Kz bit 8 the shift is frame width minus post width, otherwise its negative. Example:
    ' frame 70 and post 60 give 10 with the bit and -10 without.
    If (Asc_C(BS1prs(piPnr).Kz) And 8) = 8 Then
      MBPF_nichtgekoppelt_VerschiebeAchse = vbl.breite - BS1prs(piPnr).breite
    Else
      MBPF_nichtgekoppelt_VerschiebeAchse = -vbl.breite + BS1prs(piPnr).breite
    End If

    csFehlerzeile = Altzeile
  End Function

End Module
