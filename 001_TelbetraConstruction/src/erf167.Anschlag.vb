Imports Telbetra.Construction.Types
Imports Telbetra.Construction.Text

Partial Public Module erf167

#Region " Threadsicherheit: Moduldaten und Moduloperationen als private deklariert "

#End Region

  ''' <summary>
  ''' Draws the opening symbol for pane piFeldNr inside ptRechteck. The branch is chosen from the
  ''' first three characters of the upper-cased code, and the first matching branch wins. The one
  ''' exception is the final Else, where an X or K shape can be combined with one HS, PS, VS or D
  ''' symbol. All offsets are counted from ax/ay in steps of 1/24 of the pane size.
  ''' </summary>
  Public Sub SKO_anschlag(ByRef piFeldNr As Short, ByRef psKbez As String, ByRef psStil As String, ByRef ptRechteck As echtkoord, ByRef ptGesamt As echtkoord, ByRef peUmdreh As Single, ByRef ptPkopf As pufferheader)

    ' bwhkennung starts at zero and collects bit flags only in the final Else branch. The K shape
    ' sets bit 1 and the D shape with L or R sets bit 2, and only the D branch reads the result
    ' afterwards.
    Dim bwhkennung As Byte
    Dim Seite As Integer

    ' The caller's csFehlerzeile value is kept here and put back at the end. This only happens if
    ' the method runs to its last line.
    Seite = csFehlerzeile
    ' The shared csFehlerzeile holds this fixed value while every drawing call below runs, in
    ' place of the caller's value.
    csFehlerzeile = 6050002

    ' vKennung is passed unchanged as the fourth argument of every drawing call in this method,
    ' including the placeholder calls.
    Dim vKennung As Short
    ' vLi and vRe are the third arguments for the two halves of a shape. The KLA, X, K and D
    ' shapes and the P bars pass only vRe, while the PV, PHM and SCH shapes use both.
    Dim vLi, vRe As Short
    ' tSymbolNew is one scratch rectangle reused by every call. Each step sets only the fields it
    ' changes, so a later line inherits the start or end point of the line before it, and the
    ' order of the assignments decides the shape.
    Dim tSymbolNew As echtkoord
    Dim sKbez As String
    ' Left on an untrimmed code means leading spaces push letters out of the three-character
    ' prefix. A code shorter than three characters is taken whole. An empty code matches no branch
    ' and draws nothing.
    Dim sKbezL3 As String
    ' The trimmed full code is used only for exact matches: the PV cases and PHM. A longer code
    ' such as "PVGHLX" matches no case.
    Dim sKbez3 As String
    ' vEbene stays 1 and is the third argument for the small hook drawn by each PV case.
    Dim vEbene As Short

    vEbene = 1

    Dim vBogen As Short
    Dim eBreite As Single
    Dim eHoehe As Single
    Dim eRadius As Single
    Dim eMx, eMy As Single

    ' Style "G" swaps the values passed for the two halves of each symbol. Every other style,
    ' including an empty one, takes the second pair.
    If StringTools.UCase(psStil) = "G" Then                          '09.03.04
      ' Example: style "g" is upper-cased to G, so PVGHL draws its ax-side pair with 1 instead of
      ' 14 and its ex-side pair with 14 instead of 1.
      vRe = 14
      vLi = 1
    Else
      vRe = 1
      vLi = 14
    End If
    ' The value is fixed here and never changes later in the method.
    vKennung = 2004

    sKbez = StringTools.UCase(psKbez)
    sKbezL3 = Left(sKbez, 3)
    sKbez3 = Trim(sKbez)

    ' Abs keeps both steps positive even if ex < ax or ey < ay. Example: a pane 1200 wide and 2400
    ' high gives eBreite 50 and eHoehe 100, so eBreite * 12 is the horizontal centre.
    eBreite = System.Math.Abs(ptRechteck.ex - ptRechteck.ax) / 24
    ' A zero-height or zero-width pane gives a zero step, so every offset in that direction
    ' collapses onto ax or ay.
    eHoehe = System.Math.Abs(ptRechteck.ey - ptRechteck.ay) / 24

    ' Vollblatt: 
    With BSfeldupd(piFeldNr)
      ' The placeholder is drawn only when the pane flag and the global switch are both set.
      If (.bVollblatt And gbSKO_Vollblatt_Platzhalter_Erzeugen) Then
        ' Querarc-Bogen:
        eRadius = Minimum(eBreite, eHoehe)
        ' The smaller step is used on both axes, so the circle stays round in a narrow pane.
        ' Example: 1200 by 2400 gives eRadius 50, a centre at ax + 450 and ay + 450, and a radius
        ' of 400.
        eMx = ptRechteck.ax + (3 * 3 * eRadius)
        eMy = ptRechteck.ay + (3 * 3 * eRadius)
        ' A slot is taken from BOG_zeigerholen, and its centre and radius are filled in before the
        ' "k9" call that is handed the slot index. kz is written into the same slot only after
        ' that call.
        vBogen = BOG_zeigerholen(0)
        BSbogen(vBogen).mpx = eMx
        BSbogen(vBogen).mpy = eMy
        BSbogen(vBogen).radius = 8 * eRadius
        SKO_LinieBogenKreis(ptGesamt, peUmdreh, 1, vKennung, 0, "k9", vBogen, tSymbolNew, 0, ptPkopf, 0)
        BSbogen(vBogen).kz = "F"c
        '' Hilfs-Arc-Bogen:
        tSymbolNew.ax = eMx - (8 * eRadius)
        tSymbolNew.ay = eMy - (8 * eRadius)
        tSymbolNew.ex = eMx + (8 * eRadius)
        tSymbolNew.ey = eMy + (8 * eRadius)
        SKO_Rechteck(ptGesamt, peUmdreh, 11, vKennung, tSymbolNew.ax, tSymbolNew.ay, tSymbolNew.ex, tSymbolNew.ey, ptPkopf)
        ' Hilfs-Kreuz:
        tSymbolNew.ax = eMx - (8 * eRadius)
        tSymbolNew.ay = eMy - (8 * eRadius)
        tSymbolNew.ex = eMx + (8 * eRadius)
        tSymbolNew.ey = eMy + (8 * eRadius)
        SKO_LinieBogenKreis(ptGesamt, peUmdreh, 1, vKennung, 0, "l", 0, tSymbolNew, 0, ptPkopf, 0)
        tSymbolNew.ax = eMx - (8 * eRadius)
        tSymbolNew.ay = eMy + (8 * eRadius)
        tSymbolNew.ex = eMx + (8 * eRadius)
        tSymbolNew.ey = eMy - (8 * eRadius)
        SKO_LinieBogenKreis(ptGesamt, peUmdreh, 1, vKennung, 0, "l", 0, tSymbolNew, 0, ptPkopf, 0)
      End If
    End With

    ' sKbez is already upper-case, so the binary compare matches input in any case. Any code with
    ' "PV" in its first three characters stops here and skips every later branch, even when no
    ' Case below matches.
    If InStr(sKbezL3, "PV", CompareMethod.Binary) > 0 Then
      ' Any "PV" in the prefix enters this branch, including a code such as "XPV" whose prefix
      ' holds PV later on. After that, only the exact trimmed codes below draw anything.
      Select Case sKbez3

        ' The ax-side pair runs from the middle of the ax edge to the point 16 steps across on
        ' both the ey and ay edges. Example: with ax = ay = 0 and a 1200 by 2400 pane, the first
        ' line goes from (0, 1200) to (800, 2400).
        Case "PVGHL"
          tSymbolNew.ax = ptRechteck.ax
          tSymbolNew.ay = ptRechteck.ay + (eHoehe * 12)
          tSymbolNew.ex = ptRechteck.ax + (eBreite * 16)
          tSymbolNew.ey = ptRechteck.ey
          SKO_LinieBogenKreis(ptGesamt, peUmdreh, vLi, vKennung, 0, "l", 0, tSymbolNew, 0, ptPkopf, 0)
          tSymbolNew.ey = ptRechteck.ay
          SKO_LinieBogenKreis(ptGesamt, peUmdreh, vLi, vKennung, 0, "l", 0, tSymbolNew, 0, ptPkopf, 0)
          ' The ex-side pair starts at the same point 16 steps across on the ey edge. The second
          ' line keeps that start and only its end moves to ay.
          tSymbolNew.ax = ptRechteck.ax + (eBreite * 16)
          tSymbolNew.ay = ptRechteck.ey
          tSymbolNew.ex = ptRechteck.ex
          tSymbolNew.ey = ptRechteck.ay + (eHoehe * 12)
          SKO_LinieBogenKreis(ptGesamt, peUmdreh, vRe, vKennung, 0, "l", 0, tSymbolNew, 0, ptPkopf, 0)
          tSymbolNew.ey = ptRechteck.ay
          SKO_LinieBogenKreis(ptGesamt, peUmdreh, vRe, vKennung, 0, "l", 0, tSymbolNew, 0, ptPkopf, 0)
          ' The hook near the ex edge is a short horizontal bar at height 13, from 4 to 2 steps
          ' inside ex. A vertical stroke then runs from the bar's start down to height 11, because
          ' ax and ay are kept from the bar.
          tSymbolNew.ax = ptRechteck.ex - (eBreite * 4)
          tSymbolNew.ay = ptRechteck.ay + (eHoehe * 13)
          tSymbolNew.ex = ptRechteck.ex - (eBreite * 2)
          tSymbolNew.ey = ptRechteck.ay + (eHoehe * 13)
          SKO_LinieBogenKreis(ptGesamt, peUmdreh, vEbene, vKennung, 0, "l", 0, tSymbolNew, 0, ptPkopf, 0)
          tSymbolNew.ex = ptRechteck.ex - (eBreite * 4)
          tSymbolNew.ey = ptRechteck.ay + (eHoehe * 11)
          SKO_LinieBogenKreis(ptGesamt, peUmdreh, vEbene, vKennung, 0, "l", 0, tSymbolNew, 0, ptPkopf, 0)
        ' PVGWL repeats PVGHL with the split point at 8 steps across instead of 16.
        Case "PVGWL"
          tSymbolNew.ax = ptRechteck.ax
          tSymbolNew.ay = ptRechteck.ay + (eHoehe * 12)
          tSymbolNew.ex = ptRechteck.ax + (eBreite * 8)
          tSymbolNew.ey = ptRechteck.ey
          SKO_LinieBogenKreis(ptGesamt, peUmdreh, vLi, vKennung, 0, "l", 0, tSymbolNew, 0, ptPkopf, 0)
          tSymbolNew.ey = ptRechteck.ay
          SKO_LinieBogenKreis(ptGesamt, peUmdreh, vLi, vKennung, 0, "l", 0, tSymbolNew, 0, ptPkopf, 0)
          tSymbolNew.ax = ptRechteck.ax + (eBreite * 8)
          tSymbolNew.ay = ptRechteck.ey
          tSymbolNew.ex = ptRechteck.ex
          tSymbolNew.ey = ptRechteck.ay + (eHoehe * 12)
          SKO_LinieBogenKreis(ptGesamt, peUmdreh, vRe, vKennung, 0, "l", 0, tSymbolNew, 0, ptPkopf, 0)
          tSymbolNew.ey = ptRechteck.ay
          SKO_LinieBogenKreis(ptGesamt, peUmdreh, vRe, vKennung, 0, "l", 0, tSymbolNew, 0, ptPkopf, 0)
          tSymbolNew.ax = ptRechteck.ex - (eBreite * 4)
          tSymbolNew.ay = ptRechteck.ay + (eHoehe * 13)
          tSymbolNew.ex = ptRechteck.ex - (eBreite * 2)
          tSymbolNew.ey = ptRechteck.ay + (eHoehe * 13)
          SKO_LinieBogenKreis(ptGesamt, peUmdreh, vEbene, vKennung, 0, "l", 0, tSymbolNew, 0, ptPkopf, 0)
          tSymbolNew.ex = ptRechteck.ex - (eBreite * 4)
          tSymbolNew.ey = ptRechteck.ay + (eHoehe * 11)
          SKO_LinieBogenKreis(ptGesamt, peUmdreh, vEbene, vKennung, 0, "l", 0, tSymbolNew, 0, ptPkopf, 0)
        ' PVML puts the split point at the centre, 12 steps across, and otherwise matches PVGHL.
        Case "PVML"
          tSymbolNew.ax = ptRechteck.ax
          tSymbolNew.ay = ptRechteck.ay + (eHoehe * 12)
          tSymbolNew.ex = ptRechteck.ax + (eBreite * 12)
          tSymbolNew.ey = ptRechteck.ey
          SKO_LinieBogenKreis(ptGesamt, peUmdreh, vLi, vKennung, 0, "l", 0, tSymbolNew, 0, ptPkopf, 0)
          tSymbolNew.ey = ptRechteck.ay
          SKO_LinieBogenKreis(ptGesamt, peUmdreh, vLi, vKennung, 0, "l", 0, tSymbolNew, 0, ptPkopf, 0)
          tSymbolNew.ax = ptRechteck.ax + (eBreite * 12)
          tSymbolNew.ay = ptRechteck.ey
          tSymbolNew.ex = ptRechteck.ex
          tSymbolNew.ey = ptRechteck.ay + (eHoehe * 12)
          SKO_LinieBogenKreis(ptGesamt, peUmdreh, vRe, vKennung, 0, "l", 0, tSymbolNew, 0, ptPkopf, 0)
          tSymbolNew.ey = ptRechteck.ay
          SKO_LinieBogenKreis(ptGesamt, peUmdreh, vRe, vKennung, 0, "l", 0, tSymbolNew, 0, ptPkopf, 0)
          tSymbolNew.ax = ptRechteck.ex - (eBreite * 4)
          tSymbolNew.ay = ptRechteck.ay + (eHoehe * 13)
          tSymbolNew.ex = ptRechteck.ex - (eBreite * 2)
          tSymbolNew.ey = ptRechteck.ay + (eHoehe * 13)
          SKO_LinieBogenKreis(ptGesamt, peUmdreh, vEbene, vKennung, 0, "l", 0, tSymbolNew, 0, ptPkopf, 0)
          tSymbolNew.ex = ptRechteck.ex - (eBreite * 4)
          tSymbolNew.ey = ptRechteck.ay + (eHoehe * 11)
          SKO_LinieBogenKreis(ptGesamt, peUmdreh, vEbene, vKennung, 0, "l", 0, tSymbolNew, 0, ptPkopf, 0)
        ' Each R case swaps vLi and vRe between the two pairs compared with its L case and moves
        ' the hook to the ax side. PVGHR splits at 8 steps, where PVGHL splits at 16.
        Case "PVGHR"
          tSymbolNew.ax = ptRechteck.ax
          tSymbolNew.ay = ptRechteck.ay + (eHoehe * 12)
          tSymbolNew.ex = ptRechteck.ax + (eBreite * 8)
          tSymbolNew.ey = ptRechteck.ey
          SKO_LinieBogenKreis(ptGesamt, peUmdreh, vRe, vKennung, 0, "l", 0, tSymbolNew, 0, ptPkopf, 0)
          tSymbolNew.ey = ptRechteck.ay
          SKO_LinieBogenKreis(ptGesamt, peUmdreh, vRe, vKennung, 0, "l", 0, tSymbolNew, 0, ptPkopf, 0)
          tSymbolNew.ax = ptRechteck.ax + (eBreite * 8)
          tSymbolNew.ay = ptRechteck.ey
          tSymbolNew.ex = ptRechteck.ex
          tSymbolNew.ey = ptRechteck.ay + (eHoehe * 12)
          SKO_LinieBogenKreis(ptGesamt, peUmdreh, vLi, vKennung, 0, "l", 0, tSymbolNew, 0, ptPkopf, 0)
          tSymbolNew.ey = ptRechteck.ay
          SKO_LinieBogenKreis(ptGesamt, peUmdreh, vLi, vKennung, 0, "l", 0, tSymbolNew, 0, ptPkopf, 0)
          ' The hook mirrors the L cases: the bar at height 13 runs from 4 to 2 steps from ax, and
          ' the stroke goes down to height 11 at 4 steps.
          tSymbolNew.ax = ptRechteck.ax + (eBreite * 4)
          tSymbolNew.ay = ptRechteck.ay + (eHoehe * 13)
          tSymbolNew.ex = ptRechteck.ax + (eBreite * 2)
          tSymbolNew.ey = ptRechteck.ay + (eHoehe * 13)
          SKO_LinieBogenKreis(ptGesamt, peUmdreh, vEbene, vKennung, 0, "l", 0, tSymbolNew, 0, ptPkopf, 0)
          tSymbolNew.ex = ptRechteck.ax + (eBreite * 4)
          tSymbolNew.ey = ptRechteck.ay + (eHoehe * 11)
          SKO_LinieBogenKreis(ptGesamt, peUmdreh, vEbene, vKennung, 0, "l", 0, tSymbolNew, 0, ptPkopf, 0)
        ' PVGWR splits at 16 steps, the mirror of PVGWL's 8.
        Case "PVGWR"
          tSymbolNew.ax = ptRechteck.ax
          tSymbolNew.ay = ptRechteck.ay + (eHoehe * 12)
          tSymbolNew.ex = ptRechteck.ax + (eBreite * 16)
          tSymbolNew.ey = ptRechteck.ey
          SKO_LinieBogenKreis(ptGesamt, peUmdreh, vRe, vKennung, 0, "l", 0, tSymbolNew, 0, ptPkopf, 0)
          tSymbolNew.ey = ptRechteck.ay
          SKO_LinieBogenKreis(ptGesamt, peUmdreh, vRe, vKennung, 0, "l", 0, tSymbolNew, 0, ptPkopf, 0)
          tSymbolNew.ax = ptRechteck.ax + (eBreite * 16)
          tSymbolNew.ay = ptRechteck.ey
          tSymbolNew.ex = ptRechteck.ex
          tSymbolNew.ey = ptRechteck.ay + (eHoehe * 12)
          SKO_LinieBogenKreis(ptGesamt, peUmdreh, vLi, vKennung, 0, "l", 0, tSymbolNew, 0, ptPkopf, 0)
          tSymbolNew.ey = ptRechteck.ay
          SKO_LinieBogenKreis(ptGesamt, peUmdreh, vLi, vKennung, 0, "l", 0, tSymbolNew, 0, ptPkopf, 0)
          tSymbolNew.ax = ptRechteck.ax + (eBreite * 4)
          tSymbolNew.ay = ptRechteck.ay + (eHoehe * 13)
          tSymbolNew.ex = ptRechteck.ax + (eBreite * 2)
          tSymbolNew.ey = ptRechteck.ay + (eHoehe * 13)
          SKO_LinieBogenKreis(ptGesamt, peUmdreh, vEbene, vKennung, 0, "l", 0, tSymbolNew, 0, ptPkopf, 0)
          tSymbolNew.ex = ptRechteck.ax + (eBreite * 4)
          tSymbolNew.ey = ptRechteck.ay + (eHoehe * 11)
          SKO_LinieBogenKreis(ptGesamt, peUmdreh, vEbene, vKennung, 0, "l", 0, tSymbolNew, 0, ptPkopf, 0)
        ' PVMR splits at the centre, like PVML, with the R-side argument order and hook.
        Case "PVMR"
          tSymbolNew.ax = ptRechteck.ax
          tSymbolNew.ay = ptRechteck.ay + (eHoehe * 12)
          tSymbolNew.ex = ptRechteck.ax + (eBreite * 12)
          tSymbolNew.ey = ptRechteck.ey
          SKO_LinieBogenKreis(ptGesamt, peUmdreh, vRe, vKennung, 0, "l", 0, tSymbolNew, 0, ptPkopf, 0)
          tSymbolNew.ey = ptRechteck.ay
          SKO_LinieBogenKreis(ptGesamt, peUmdreh, vRe, vKennung, 0, "l", 0, tSymbolNew, 0, ptPkopf, 0)
          tSymbolNew.ax = ptRechteck.ax + (eBreite * 12)
          tSymbolNew.ay = ptRechteck.ey
          tSymbolNew.ex = ptRechteck.ex
          tSymbolNew.ey = ptRechteck.ay + (eHoehe * 12)
          SKO_LinieBogenKreis(ptGesamt, peUmdreh, vLi, vKennung, 0, "l", 0, tSymbolNew, 0, ptPkopf, 0)
          tSymbolNew.ey = ptRechteck.ay
          SKO_LinieBogenKreis(ptGesamt, peUmdreh, vLi, vKennung, 0, "l", 0, tSymbolNew, 0, ptPkopf, 0)
          tSymbolNew.ax = ptRechteck.ax + (eBreite * 4)
          tSymbolNew.ay = ptRechteck.ay + (eHoehe * 13)
          tSymbolNew.ex = ptRechteck.ax + (eBreite * 2)
          tSymbolNew.ey = ptRechteck.ay + (eHoehe * 13)
          SKO_LinieBogenKreis(ptGesamt, peUmdreh, vEbene, vKennung, 0, "l", 0, tSymbolNew, 0, ptPkopf, 0)
          tSymbolNew.ex = ptRechteck.ax + (eBreite * 4)
          tSymbolNew.ey = ptRechteck.ay + (eHoehe * 11)
          SKO_LinieBogenKreis(ptGesamt, peUmdreh, vEbene, vKennung, 0, "l", 0, tSymbolNew, 0, ptPkopf, 0)
      End Select

    ElseIf sKbez3 = "PHM" Then
      tSymbolNew.ax = ptRechteck.ax
      tSymbolNew.ay = ptRechteck.ay + (eHoehe * 12)
      tSymbolNew.ex = ptRechteck.ax + (eBreite * 12)
      tSymbolNew.ey = ptRechteck.ey
      SKO_LinieBogenKreis(ptGesamt, peUmdreh, vRe, vKennung, 0, "l", 0, tSymbolNew, 0, ptPkopf, 0)
      tSymbolNew.ax = ptRechteck.ex
      tSymbolNew.ay = ptRechteck.ay + (eHoehe * 12)
      SKO_LinieBogenKreis(ptGesamt, peUmdreh, vRe, vKennung, 0, "l", 0, tSymbolNew, 0, ptPkopf, 0)
      tSymbolNew.ex = ptRechteck.ax + (eBreite * 12)
      tSymbolNew.ey = ptRechteck.ay
      SKO_LinieBogenKreis(ptGesamt, peUmdreh, vLi, vKennung, 0, "l", 0, tSymbolNew, 0, ptPkopf, 0)
      tSymbolNew.ax = ptRechteck.ax
      tSymbolNew.ay = ptRechteck.ay + (eHoehe * 12)
      SKO_LinieBogenKreis(ptGesamt, peUmdreh, vLi, vKennung, 0, "l", 0, tSymbolNew, 0, ptPkopf, 0)

    ElseIf InStr(sKbezL3, "KLA", CompareMethod.Binary) > 0 Then
      tSymbolNew.ax = ptRechteck.ax
      tSymbolNew.ay = ptRechteck.ey
      tSymbolNew.ex = ptRechteck.ax + (eBreite * 12)
      tSymbolNew.ey = ptRechteck.ay
      SKO_LinieBogenKreis(ptGesamt, peUmdreh, vRe, vKennung, 0, "l", 0, tSymbolNew, 0, ptPkopf, 0)
      tSymbolNew.ax = ptRechteck.ex
      tSymbolNew.ay = ptRechteck.ey
      SKO_LinieBogenKreis(ptGesamt, peUmdreh, vRe, vKennung, 0, "l", 0, tSymbolNew, 0, ptPkopf, 0)

    ElseIf InStr(sKbezL3, "FIB") > 0 Then
      ' FIB draws a small plus sign centred in the pane, each arm running from step 10 to step 14.
      ' With the 1200 by 2400 example, the horizontal arm spans 500 to 700 at height 1200.
      tSymbolNew.ax = ptRechteck.ax + (eBreite * 10)
      tSymbolNew.ay = ptRechteck.ay + (eHoehe * 12)
      tSymbolNew.ex = ptRechteck.ax + (eBreite * 14)
      tSymbolNew.ey = tSymbolNew.ay
      SKO_LinieBogenKreis(ptGesamt, peUmdreh, 1, vKennung, 0, "l", 0, tSymbolNew, 0, ptPkopf, 0) ' FIB-Querlinie
      tSymbolNew.ax = ptRechteck.ax + (eBreite * 12)
      tSymbolNew.ay = ptRechteck.ay + (eHoehe * 10)
      tSymbolNew.ex = tSymbolNew.ax
      tSymbolNew.ey = ptRechteck.ay + (eHoehe * 14)
      SKO_LinieBogenKreis(ptGesamt, peUmdreh, 1, vKennung, 0, "l", 0, tSymbolNew, 0, ptPkopf, 0) ' FIB-Längslinie

    ElseIf InStr(sKbezL3, "SCH") > 0 Then
      ' Any code with SCH in its prefix draws the same edge-midpoint diamond as PHM, with the same
      ' split of vRe and vLi.
      tSymbolNew.ax = ptRechteck.ax
      tSymbolNew.ay = ptRechteck.ay + (eHoehe * 12)
      tSymbolNew.ex = ptRechteck.ax + (eBreite * 12)
      tSymbolNew.ey = ptRechteck.ey
      SKO_LinieBogenKreis(ptGesamt, peUmdreh, vRe, vKennung, 0, "l", 0, tSymbolNew, 0, ptPkopf, 0)
      tSymbolNew.ax = ptRechteck.ex
      tSymbolNew.ay = ptRechteck.ay + (eHoehe * 12)
      SKO_LinieBogenKreis(ptGesamt, peUmdreh, vRe, vKennung, 0, "l", 0, tSymbolNew, 0, ptPkopf, 0)
      tSymbolNew.ex = ptRechteck.ax + (eBreite * 12)
      tSymbolNew.ey = ptRechteck.ay
      SKO_LinieBogenKreis(ptGesamt, peUmdreh, vLi, vKennung, 0, "l", 0, tSymbolNew, 0, ptPkopf, 0)
      tSymbolNew.ax = ptRechteck.ax
      tSymbolNew.ay = ptRechteck.ay + (eHoehe * 12)
      SKO_LinieBogenKreis(ptGesamt, peUmdreh, vLi, vKennung, 0, "l", 0, tSymbolNew, 0, ptPkopf, 0)

    ElseIf InStr(sKbezL3, "SFL") > 0 Then
      ' SFL draws one diagonal from the ax/ay corner to the ex/ey corner, with a fixed third
      ' argument of 1.
      tSymbolNew.ax = ptRechteck.ax
      tSymbolNew.ay = ptRechteck.ay
      tSymbolNew.ex = ptRechteck.ex
      tSymbolNew.ey = ptRechteck.ey
      SKO_LinieBogenKreis(ptGesamt, peUmdreh, 1, vKennung, 0, "l", 0, tSymbolNew, 0, ptPkopf, 0)

    ElseIf InStr(sKbezL3, "SFR") > 0 Then
      ' SFR draws the other diagonal, from (ax, ey) to (ex, ay).
      tSymbolNew.ax = ptRechteck.ax
      tSymbolNew.ay = ptRechteck.ey
      tSymbolNew.ex = ptRechteck.ex
      tSymbolNew.ey = ptRechteck.ay
      SKO_LinieBogenKreis(ptGesamt, peUmdreh, 1, vKennung, 0, "l", 0, tSymbolNew, 0, ptPkopf, 0)


    ElseIf InStr(sKbezL3, "PO") > 0 OrElse InStr(sKbezL3, "PSO") > 0 Then
      ' "PSO" does not contain "PO", so the second test is needed to bring PSO codes here. Both
      ' kinds first draw the PO symbol with vRe as its argument.
      SKO_anschlagPO(eBreite, eHoehe, ptRechteck, ptGesamt, peUmdreh, ptPkopf, vRe)
      If InStr(sKbezL3, "PSO") > 0 Then
        ' The L and R letters are searched in the whole code, so "PSOLR" gets PL. Unlike the PS
        ' branch below, a PSO code with neither letter gets no added symbol and no fallback to
        ' SKO_rechtesFeld.
        If InStr(sKbez, "L") > 0 Then
          SKO_anschlagHSPS("PL", eBreite, eHoehe, ptRechteck, ptGesamt, peUmdreh, ptPkopf)
        ElseIf InStr(sKbez, "R") > 0 Then
          SKO_anschlagHSPS("PR", eBreite, eHoehe, ptRechteck, ptGesamt, peUmdreh, ptPkopf)
        End If
      End If

    Else
      ' X is tested before K, so a code containing both gets only the X shape. This has the same V
      ' form as KLA.
      If InStr(sKbezL3, "X") > 0 Then
        tSymbolNew.ax = ptRechteck.ax
        tSymbolNew.ay = ptRechteck.ey
        tSymbolNew.ex = ptRechteck.ax + (eBreite * 12)
        tSymbolNew.ey = ptRechteck.ay
        SKO_LinieBogenKreis(ptGesamt, peUmdreh, vRe, vKennung, 0, "l", 0, tSymbolNew, 0, ptPkopf, 0)
        tSymbolNew.ax = ptRechteck.ex
        tSymbolNew.ay = ptRechteck.ey
        SKO_LinieBogenKreis(ptGesamt, peUmdreh, vRe, vKennung, 0, "l", 0, tSymbolNew, 0, ptPkopf, 0)

      ElseIf InStr(sKbezL3, "K") > 0 Then
        ' Bit 1 marks the K shape. It is only a V with its apex at the middle of the ey edge, and
        ' on its own it does not satisfy the >= 2 test below.
        bwhkennung = bwhkennung Or 1
        tSymbolNew.ax = ptRechteck.ax
        tSymbolNew.ay = ptRechteck.ay
        tSymbolNew.ex = ptRechteck.ax + (eBreite * 12)
        tSymbolNew.ey = ptRechteck.ey
        SKO_LinieBogenKreis(ptGesamt, peUmdreh, vRe, vKennung, 0, "l", 0, tSymbolNew, 0, ptPkopf, 0)
        tSymbolNew.ax = ptRechteck.ex
        tSymbolNew.ay = ptRechteck.ay
        SKO_LinieBogenKreis(ptGesamt, peUmdreh, vRe, vKennung, 0, "l", 0, tSymbolNew, 0, ptPkopf, 0)
      End If

      'Öffnung schliessen 
      If InStr(sKbezL3, "HS") > 0 Then
        ' The HS symbol is added on top of any X or K shape above. For example, "KHS" draws the K
        ' shape and then an HS symbol.
        If InStr(sKbez, "L") > 0 Then
          SKO_anschlagHSPS("HL", eBreite, eHoehe, ptRechteck, ptGesamt, peUmdreh, ptPkopf)
        ElseIf InStr(sKbez, "R") > 0 Then
          SKO_anschlagHSPS("HR", eBreite, eHoehe, ptRechteck, ptGesamt, peUmdreh, ptPkopf)
        ElseIf SKO_rechtesFeld(piFeldNr) Then
          ' With neither L nor R in the code, SKO_rechtesFeld on the pane number picks the side:
          ' HR when it returns True, HL otherwise.
          SKO_anschlagHSPS("HR", eBreite, eHoehe, ptRechteck, ptGesamt, peUmdreh, ptPkopf)
        Else
          SKO_anschlagHSPS("HL", eBreite, eHoehe, ptRechteck, ptGesamt, peUmdreh, ptPkopf)
        End If
      ElseIf InStr(sKbezL3, "PS") > 0 Then
        ' B takes precedence over L and R for PS codes.
        If InStr(sKbez, "B") > 0 Then
          ' PSO codes were taken by the earlier branch, so only other codes with PS in the prefix
          ' reach this one.
          SKO_anschlagPSB(eBreite, eHoehe, ptRechteck, ptGesamt, peUmdreh, ptPkopf)
        ElseIf InStr(sKbez, "L") > 0 Then
          ' The order for PS codes is B, then L, then R, then the pane-based fallback. For
          ' example, "PSBL" gets SKO_anschlagPSB and no PL symbol.
          SKO_anschlagHSPS("PL", eBreite, eHoehe, ptRechteck, ptGesamt, peUmdreh, ptPkopf)
        ElseIf InStr(sKbez, "R") > 0 Then
          SKO_anschlagHSPS("PR", eBreite, eHoehe, ptRechteck, ptGesamt, peUmdreh, ptPkopf)
        ElseIf SKO_rechtesFeld(piFeldNr) Then
          SKO_anschlagHSPS("PR", eBreite, eHoehe, ptRechteck, ptGesamt, peUmdreh, ptPkopf)
        Else
          SKO_anschlagHSPS("PL", eBreite, eHoehe, ptRechteck, ptGesamt, peUmdreh, ptPkopf)
        End If
      ElseIf InStr(sKbezL3, "VS") > 0 Then
        ' O is checked before U. If the code has neither, no symbol is drawn.
        If InStr(sKbez, "O") > 0 Then
          ' Because the HS and PS tests come first, a prefix holding both VS and HS or PS gets
          ' only the earlier symbol.
          SKO_anschlagVS("O", eBreite, eHoehe, ptRechteck, ptGesamt, peUmdreh, ptPkopf)
        ElseIf InStr(sKbez, "U") > 0 Then
          SKO_anschlagVS("U", eBreite, eHoehe, ptRechteck, ptGesamt, peUmdreh, ptPkopf)
        End If
      ElseIf InStr(sKbezL3, "D") > 0 Then
        ' With L, the apex sits at the middle of the ex edge. With R the shape is mirrored, with
        ' its apex at the middle of the ax edge. With neither letter, nothing is drawn and bit 2
        ' stays clear.
        If InStr(sKbez, "L") > 0 Then
          ' The D branch is reached only when HS, PS and VS are all absent from the prefix. A code
          ' such as "KDL" draws the K shape and this shape, leaving bwhkennung at 3.
          bwhkennung = bwhkennung Or 2
          tSymbolNew.ax = ptRechteck.ax
          tSymbolNew.ay = ptRechteck.ay
          tSymbolNew.ex = ptRechteck.ex
          tSymbolNew.ey = ptRechteck.ay + (eHoehe * 12)
          SKO_LinieBogenKreis(ptGesamt, peUmdreh, vRe, vKennung, 0, "l", 0, tSymbolNew, 0, ptPkopf, 0)
          tSymbolNew.ax = ptRechteck.ax
          tSymbolNew.ay = ptRechteck.ey
          SKO_LinieBogenKreis(ptGesamt, peUmdreh, vRe, vKennung, 0, "l", 0, tSymbolNew, 0, ptPkopf, 0)
        ElseIf InStr(sKbez, "R") > 0 Then
          bwhkennung = bwhkennung Or 2
          ' The R shape swaps the x values: both lines start on the ex edge and end at the middle
          ' of the ax edge.
          tSymbolNew.ax = ptRechteck.ex
          tSymbolNew.ay = ptRechteck.ay
          tSymbolNew.ex = ptRechteck.ax
          tSymbolNew.ey = ptRechteck.ay + (eHoehe * 12)
          SKO_LinieBogenKreis(ptGesamt, peUmdreh, vRe, vKennung, 0, "l", 0, tSymbolNew, 0, ptPkopf, 0)
          tSymbolNew.ax = ptRechteck.ex
          tSymbolNew.ay = ptRechteck.ey
          SKO_LinieBogenKreis(ptGesamt, peUmdreh, vRe, vKennung, 0, "l", 0, tSymbolNew, 0, ptPkopf, 0)
        End If
        ' This is true for values 2 or 3, which means only when the D branch found L or R. The K
        ' bit alone (value 1) does not count.
        If bwhkennung >= 2 Then
          ' The P letter is searched in the whole code, so "DLP" draws the bars, while "DP" has
          ' neither L nor R and draws nothing at all.
          If InStr(sKbez, "P") > 0 Then
            ' Two short bars at heights 11 and 13 of 24, each running from step 8 to step 16
            ' across.
            tSymbolNew.ax = ptRechteck.ax + (eBreite * 8)
            tSymbolNew.ay = ptRechteck.ay + (eHoehe * 11)
            tSymbolNew.ex = ptRechteck.ax + (eBreite * 16)
            tSymbolNew.ey = tSymbolNew.ay
            SKO_LinieBogenKreis(ptGesamt, peUmdreh, vRe, vKennung, 0, "l", 0, tSymbolNew, 0, ptPkopf, 0)
            tSymbolNew.ay = ptRechteck.ay + (eHoehe * 13)
            tSymbolNew.ey = tSymbolNew.ay
            SKO_LinieBogenKreis(ptGesamt, peUmdreh, vRe, vKennung, 0, "l", 0, tSymbolNew, 0, ptPkopf, 0)
          End If
        End If
      End If
    End If

    ' Puts back the value saved on entry.
    csFehlerzeile = Seite

  End Sub

End Module ' erf167
