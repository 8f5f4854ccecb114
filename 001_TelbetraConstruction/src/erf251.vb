' Builds the outer geometry of the segment array BSurbld and its arc records in BSbogen from the
' raster tables. MBUR_blendrahmen drives it in a fixed order: MBUR_PruefeRolladenfaehig sets the
' CSaftmerk flag bits, the previous run's arcs are marked free, and then MBUR_berechnung,
' MBUR_schrbogen and MBUR_verpointerung run, stopping as soon as xiFehlanz reports an error.
' MBUR_berechnung turns grid coordinates into accumulated offsets, derives horizontal and vertical
' arcs from the step tables and lets MBUR_Korbbogen split marked corners into three arcs;
' MBUR_schrbogen then places arcs on diagonal segments. A segment refers to its arc through ptr;
' arc records come from BOG_zeigerholen and are released by setting kz to "F". Every routine saves
' csFehlerzeile, writes its own module ID into it and restores the saved value on each exit.
Imports Telbetra.Construction.Text
Imports Telbetra.Construction.Types

Public Module erf251

  '**************************************************************
  'ALLGEMEIN *
  '**************************************************************

  '*** Modulkonstante ***
  'Modulnummer 'x 1000 + ID
  Const klModul As Short = 6081
  ''' <summary>
  ''' Each routine adds its own small offset to this base, so MBUR_berechnung writes 6081000 + 4 =
  ''' 6081004 into csFehlerzeile while it runs.
  ''' </summary>
  Const klModulID As Integer = klModul * 1000

  '#####################################################################################
  '#####################################################################################
  Public Sub ALLG_AufGeradeStreckeAbtragen(ByRef peAnfx As Single, ByRef peAnfy As Single, ByRef peEndx As Single, ByRef peEndy As Single, ByRef peStrecke As Single, ByRef peGefx As Single, ByRef peGefy As Single)
    'Funktion : Von einem Punkt P1 auf der Geraden P1-P2 wird die Strecke peStrecke in Richtung P2 abgetragen.
    '           Ergebnis ist der gesuchte Punkt (peGefx, peGefy).

    '*** Fehlermodulidentifikation ***
    Const erfModulID As Integer = klModulID + 2
    Dim erfsavfz As Integer = csFehlerzeile
    csFehlerzeile = erfModulID

    '*** verzweigen nach senkrechten / waagerechten Linien ***
    If Math.Abs(peAnfx - peEndx) < 0.01 Then
      peGefx = peAnfx
      peGefy = peAnfy + peStrecke * System.Math.Sign(peEndy - peAnfy)
    ElseIf Math.Abs(peAnfy - peEndy) < 0.01 Then
      peGefx = peAnfx + peStrecke * System.Math.Sign(peEndx - peAnfx)
      peGefy = peAnfy
    Else
      Dim rAbstand, rDeltaX, rDeltaY As Single

      ' Otherwise the direction vector is scaled by peStrecke / distance: P1 (0,0), P2 (3,4) and
      ' peStrecke 10 give distance 5 and the point (6,8), so a distance longer than P1-P2 goes
      ' past P2 and a negative one goes the opposite way.
      rAbstand = AbstandAnachB(peAnfx, peAnfy, peEndx, peEndy)
      rDeltaX = (peEndx - peAnfx) * peStrecke / rAbstand
      peGefx = peAnfx + rDeltaX
      rDeltaY = (peEndy - peAnfy) * peStrecke / rAbstand
      peGefy = peAnfy + rDeltaY

    End If

    csFehlerzeile = erfsavfz

  End Sub

  '$Enter MBUR_berechnung                  7.8.89
  '$Ereignis berechnen der lichten Maße der Blendrahmen
  Public Sub MBUR_berechnung()

    '*** lokale Variablen ***
    Dim i, j, x, y, xh, index As Short
    ' gb/kb hold the horizontal merge result: gb(j) is a grid coordinate, kb(j) the width
    ' accumulated up to it, and gv their count; gbV/kbV/gvV do the same vertically. All four
    ' arrays have indices up to 30.
    Dim gv, gvV As Short
    Dim iScheitelX, iScheitelY, iAbst, iMinAbst, iKorbNr As Short
    Dim sFertunglinks As Boolean
    Dim gb(30), gbV(30) As Short
    Dim kb(30), kbV(30) As Single
    Dim rbreite, rhoehe, rRadius, rSehne, rStich As Single
    Dim rWertAnf, rWertScheitel, rWertAnfV, rWertScheitelV As Single
    Dim bsurbldkat() As String
    Dim sKatLaenge As Short
    Dim iLage As Short 'Iwz: 16.10.06 (Rolladenkasten variabel)

    '*** Fehlermodulidentifikation ***
    Const erfModulID As Integer = klModulID + 4
    Dim erfsavfz As Integer = csFehlerzeile
    csFehlerzeile = erfModulID

    'Lage
    If (Asc_C(CSaftmerk.merkmal1) And 128) = 0 Then
      iLage = 5
    Else
      iLage = 5
    End If

    'Iwz: 18.05.06
    '*** Fix für alte Fußdeckengruppen vom 18.5.2006
    BSzurbld = btz

    ReDim bsurbldkat(btz)
    Utility.Initialize(bsurbldkat, String.Empty)

    ' If an earlier run left more than one entry, the kz values of the first Minimum(btz, UBound)
    ' entries are kept, because the ReDim below clears the array and kz carries flags used later,
    ' such as bit 1 tested in MBUR_schrbogen.
    If UBound(BSurbld) > 1 Then
      sFertunglinks = True
      sKatLaenge = Minimum(btz, UBound(BSurbld))
      For i = 1 To sKatLaenge
        bsurbldkat(i) = BSurbld(i).kz
      Next
    End If

    '*** beginne Blendrahmen wieder von vorn ***
    ReDim BSurbld(BSzurbld)
    ' Reinitialized entries also lose their ptr, which is why MBUR_blendrahmen releases the old
    ' arcs before calling this routine.
    Utility.Initialize(BSurbld)

    For i = 1 To BSzurbld
      If sFertunglinks = True Then
        BSurbld(i).kz = bsurbldkat(i)
      End If
    Next

    '*** (Unter)gruppenberechnung ***

    '*** Unterrasterabtreppung sofern vorhanden auf datei übertragen ***
    '*** Erweiterung -1 = Fenster 0 = Blendrahmen ***

    vbldrutab(0).koord2 = 32000 'Iwz 07/06:geaendert anstatt 0 (=Tuerstock)
    ' The horizontal list always starts at the start coordinate of vbldrutab(1) with offset 0;
    ' with no steps it only adds the end coordinate with the full width wert.
    gv = 1
    gb(1) = vbldrutab(1).koord1
    kb(1) = 0
    If CSvugr(1, 0) = 0 And CSvugr(3, 0) = 0 Then
      gb(2) = vbldrutab(1).koord2
      kb(2) = vbldrutab(1).wert
      gv = 2
    Else  'es stehen abtreppungswerte im blendrahmenunterraster
      ' Merges the step lists CSvugr(1,0)..CSvugr(1,1) and CSvugr(3,0)..CSvugr(3,1) by koord2,
      ' with separate running sums, until both are past their end or absent. If only the first is
      ' present with koord2 10/wert 500 and 20/wert 300, y stays 0 and meets the sentinel, so gb
      ' gets 10 and 20 with kb 500 and 800.
      x = CSvugr(1, 0)
      y = CSvugr(3, 0)
      rbreite = 0
      rhoehe = 0
      Do
        If (x > CSvugr(1, 1) Or CSvugr(1, 0) = 0) And (y > CSvugr(3, 1) Or CSvugr(3, 0) = 0) Then
          Exit Do
        Else

          Select Case vbldrutab(x).koord2 - vbldrutab(y).koord2
            Case Is < 0
              rbreite = rbreite + vbldrutab(x).wert
              gv = gv + 1
              gb(gv) = vbldrutab(x).koord2
              kb(gv) = rbreite
              x = x + 1
            ' On equal coordinates both lists advance, but kb records the running sum of the first
            ' list.
            Case 0
              rbreite = rbreite + vbldrutab(x).wert
              rhoehe = rhoehe + vbldrutab(y).wert
              gv = gv + 1
              gb(gv) = vbldrutab(x).koord2
              kb(gv) = rbreite
              x = x + 1
              y = y + 1

            Case Is > 0
              rhoehe = rhoehe + vbldrutab(y).wert
              gv = gv + 1
              gb(gv) = vbldrutab(y).koord2
              kb(gv) = rhoehe
              y = y + 1

          End Select
        End If
      Loop
    End If

    '*** schreibe die kreuzbeträge in die datei ***
    For i = 1 To btz

      ' ken is split into its first character as typ and its last as kurs, so "i3" gives typ 'i'
      ' and kurs '3'.
      BSurbld(i).typ = Left(bldraster(i).ken.ToString, 1)(0)
      BSurbld(i).kurs = Right(bldraster(i).ken.ToString, 1)(0)

      ' A typ "k" entry becomes a full circle spanning kb(2): width 1000 gives start (0,500), end
      ' (1000,500) and an arc of radius 500 centred at (500,500) with stich 500. The routine then
      ' returns at once, so no later segment, vertical pass or Korbbogen is processed.
      If BSurbld(i).typ = "k" Then
        BSurbld(i).aussen.ax = 0
        BSurbld(i).aussen.ex = kb(2)
        BSurbld(i).aussen.ay = kb(2) / 2
        BSurbld(i).aussen.ey = BSurbld(i).aussen.ay

        If BSurbld(i).ptr = 0 Then
          index = BOG_zeigerholen(Nothing)
          BSurbld(i).ptr = index
        End If
        rRadius = ALLG_Runden(CSng(BSurbld(i).aussen.ex / 2), 3)
        BSbogen(BSurbld(i).ptr).radius = rRadius
        BSbogen(BSurbld(i).ptr).mpx = rRadius
        BSbogen(BSurbld(i).ptr).mpy = rRadius
        BSbogen(BSurbld(i).ptr).stich = rRadius

        csFehlerzeile = erfsavfz
        Exit Sub
      End If

      ' Neighbours wrap around, so the last segment's successor is 1; a segment's end x and its
      ' successor's start x take the offset of the grid point that matches bldraster ex.
      xh = i + 1
      If i = btz Then xh = 1

      For j = 1 To gv
        If bldraster(i).ex = gb(j) Then
          BSurbld(i).aussen.ex = kb(j)
          BSurbld(xh).aussen.ax = kb(j)
          Exit For
        End If
      Next
    Next

    '*** (Unter)gruppenberechnung senkrecht ***
    gvV = 1
    gbV(1) = vbldrutab(2).koord1
    kbV(1) = vbldrutab(2).wert
    If CSvugr(2, 0) = 0 And CSvugr(4, 0) = 0 Then
      gbV(2) = vbldrutab(2).koord2
      kbV(2) = 0
      gvV = 2
    Else  'es sind abtreppungswerte vorhanden
      ' Same merge as above over the CSvugr(2,...) and CSvugr(4,...) lists, with the index-0
      ' sentinel again covering an absent list.
      x = CSvugr(2, 0)
      y = CSvugr(4, 0)
      rbreite = 0
      rhoehe = 0
      Do
        If (x > CSvugr(2, 1) Or CSvugr(2, 0) = 0) And (y > CSvugr(4, 1) Or CSvugr(4, 0) = 0) Then Exit Do

        Select Case vbldrutab(x).koord2 - vbldrutab(y).koord2
          Case Is < 0
            rbreite = rbreite + vbldrutab(x).wert
            gvV = gvV + 1
            gbV(gvV) = vbldrutab(x).koord2
            kbV(gvV) = vbldrutab(2).wert - rbreite
            x = x + 1
          Case 0
            rbreite = rbreite + vbldrutab(x).wert
            rhoehe = rhoehe + vbldrutab(y).wert
            gvV = gvV + 1
            gbV(gvV) = vbldrutab(x).koord2
            kbV(gvV) = vbldrutab(2).wert - rbreite
            x = x + 1
            y = y + 1
          Case Is > 0
            rhoehe = rhoehe + vbldrutab(y).wert
            gvV = gvV + 1
            gbV(gvV) = vbldrutab(y).koord2
            kbV(gvV) = vbldrutab(2).wert - rhoehe
            y = y + 1
        End Select
      Loop
    End If

    '*** schreibe die kreuzbeträge in die datei ***
    For i = 1 To btz
      xh = i + 1
      If i = btz Then xh = 1

      For j = 1 To gvV
        If bldraster(i).ey = gbV(j) Then
          BSurbld(i).aussen.ey = kbV(j)
          BSurbld(xh).aussen.ay = kbV(j)
          Exit For
        End If
      Next
    Next

    '*** stich und radius der senkrechten bögen aus der abtreppung ***
    For i = 1 To btz
      ' Vertical arcs (ken i1, i5, a1, a5) whose vorrang has neither bit 2 nor bit 4 set take
      ' their stich from the steps: rWertAnf is the offset at the arc's start x, rWertScheitel the
      ' offset of the grid point nearest the apex x (mpx minus or plus radius) within iLage.
      If (Asc_C(bldraster(i).vorrang) And 6) = 0 And InStr("i1i5a1a5", bldraster(i).ken.ToString) > 0 Then
        rSehne = Math.Abs(BSurbld(i).aussen.ay - BSurbld(i).aussen.ey)
        Select Case bldraster(i).ken
          Case "i1", "a5"
            iScheitelX = bldraster(i).mpx - bldraster(i).radius
          Case "i5", "a1"
            iScheitelX = bldraster(i).mpx + bldraster(i).radius
        End Select
        ' Starting at 100 lets any point within iLage win; a later point replaces it only when
        ' strictly closer, so on a tie the first grid point stays.
        iMinAbst = 100
        For j = 1 To gv
          If bldraster(i).ax = gb(j) Then
            rWertAnf = kb(j)
          End If
          iAbst = Math.Abs(iScheitelX - gb(j))
          If iAbst <= iLage AndAlso iAbst < iMinAbst Then
            rWertScheitel = kb(j)
            iMinAbst = iAbst
          End If
        Next
        ' The radius follows from chord s and stich h as s²/(8h) + h/2: chord 1000 and stich 100
        ' give 1250 + 50 = 1300.
        rStich = Math.Abs(rWertAnf - rWertScheitel)
        If BSurbld(i).ptr = 0 Then
          index = BOG_zeigerholen(Nothing)
          BSurbld(i).ptr = index
        End If
        BSbogen(BSurbld(i).ptr).stich = rStich
        BSbogen(BSurbld(i).ptr).radius = rSehne * rSehne / 8 / rStich + rStich / 2
        BSbogen(BSurbld(i).ptr).mpy = ALLG_Runden((BSurbld(i).aussen.ay + BSurbld(i).aussen.ey) / 2, 3)
        ' The centre lies at the chord's middle in y and, in x, the radius minus the stich away
        ' from the start offset, on the side that ken selects.
        Select Case bldraster(i).ken
          Case "i1", "a5"
            BSbogen(BSurbld(i).ptr).mpx = ALLG_Runden(rWertAnf - rStich + BSbogen(BSurbld(i).ptr).radius, 3)
          Case "i5", "a1"
            BSbogen(BSurbld(i).ptr).mpx = ALLG_Runden(rWertAnf + rStich - BSbogen(BSurbld(i).ptr).radius, 3)
        End Select
      End If
    Next

    '*** stich und radius der waagerechten bögen aus der abtreppung ***
    For i = 1 To btz
      ' Horizontal arcs (i3, i7, a3, a7) mirror the vertical case using the vertical list; the
      ' apex y is rounded to a whole number because iScheitelY is a Short.
      If (Asc_C(bldraster(i).vorrang) And 6) = 0 And InStr("i3i7a3a7", bldraster(i).ken.ToString) > 0 Then
        rSehne = Math.Abs(BSurbld(i).aussen.ax - BSurbld(i).aussen.ex)
        Select Case bldraster(i).ken
          Case "i3", "a7"
            iScheitelY = ALLG_Runden(bldraster(i).mpy - bldraster(i).radius, 0)
          Case "i7", "a3"
            iScheitelY = ALLG_Runden(bldraster(i).mpy + bldraster(i).radius, 0)
        End Select
        iMinAbst = 100
        For j = 1 To gvV
          If bldraster(i).ay = gbV(j) Then
            rWertAnfV = kbV(j)
          End If
          iAbst = Math.Abs(iScheitelY - gbV(j))
          If iAbst <= iLage AndAlso iAbst < iMinAbst Then
            rWertScheitelV = kbV(j)
            iMinAbst = iAbst
          End If
        Next
        If BSurbld(i).ptr = 0 Then
          index = BOG_zeigerholen(Nothing)
          BSurbld(i).ptr = index
        End If
        rStich = Math.Abs(rWertAnfV - rWertScheitelV)
        BSbogen(BSurbld(i).ptr).stich = rStich
        BSbogen(BSurbld(i).ptr).radius = rSehne * rSehne / 8 / rStich + rStich / 2
        BSbogen(BSurbld(i).ptr).mpx = ALLG_Runden((BSurbld(i).aussen.ax + BSurbld(i).aussen.ex) / 2, 3)
        Select Case bldraster(i).ken
          Case "i3", "a7"
            ' For i3/a7 the centre is measured from the smaller of the two offsets, and for i7/a3
            ' from the larger: offsets 900 and 1000 with stich 100 and radius 1300 put an i3
            ' centre at 900 + 100 - 1300 = -300.
            BSbogen(BSurbld(i).ptr).mpy = ALLG_Runden(Minimum(rWertAnfV, rWertScheitelV) + rStich - BSbogen(BSurbld(i).ptr).radius, 3)
          Case "i7", "a3"
            BSbogen(BSurbld(i).ptr).mpy = ALLG_Runden(Maximum(rWertAnfV, rWertScheitelV) - rStich + BSbogen(BSurbld(i).ptr).radius, 3)
        End Select
      End If
    Next

    '*** korbbögen berechnen ***
    iKorbNr = 0
    ' Entries with both low vorrang bits set (value 3) are split into three arcs. MBUR_Korbbogen
    ' raises iKorbNr ByRef, so successive corners get the numbers 1, 2, and so on, and the loop
    ' stops at the first reported error.
    For i = 1 To btz
      If (Asc_C(bldraster(i).vorrang) And 3) = 3 Then
        MBUR_Korbbogen(i, iKorbNr)
        If xiFehlanz > 0 Then Exit For
      End If
    Next

    csFehlerzeile = erfsavfz

  End Sub

  '$Enter MBUR_blendrahmen
  '$Ereignis Blendrahmen berechnen
  Public Sub MBUR_blendrahmen()

    '*** lokale Variablen ***
    Dim bauf As Short

    '*** Fehlermodulidentifikation ***
    Const erfModulID As Integer = klModulID + 6
    Dim erfsavfz As Integer = csFehlerzeile
    csFehlerzeile = erfModulID

    ' The flag check runs first, before any segment data is rebuilt.
    MBUR_PruefeRolladenfaehig()

    '*** bisherige bögen freigeben ***
    If BSzurbld > 0 Then
      ' Old arcs must be marked free here because MBUR_berechnung reinitializes BSurbld and every
      ' ptr with it; after that these BSbogen records could no longer be reached.
      For bauf = 1 To BSzurbld
        If BSurbld(bauf).ptr > 0 Then
          BSbogen(BSurbld(bauf).ptr).kz = "F"c
        End If
      Next
    End If

    ' Each step builds on the previous one, so after an error in berechnung or schrbogen all later
    ' steps are skipped.
    MBUR_berechnung()
    If xiFehlanz > 0 Then
      csFehlerzeile = erfsavfz
      Exit Sub
    End If

    MBUR_schrbogen()
    If xiFehlanz > 0 Then
      csFehlerzeile = erfsavfz
      Exit Sub
    End If

    ' Links and luft values are set last, once all segments exist.
    MBUR_verpointerung()

    csFehlerzeile = erfsavfz

  End Sub

  '$Enter MBUR_bogenkorrektur
  '$Ereignis schnittpunkte aneinanderstoßender bögen korrigieren
  Public Sub MBUR_bogenkorrektur()

    '*** lokale Variablen ***
    Dim bauf, bnach, iPtr1, iPtr2 As Short
    Dim sx(2), sy(2), sWinkel(2) As Single
    Dim sTypen As String

    '*** Fehlermodulidentifikation ***
    Const erfModulID As Integer = klModulID + 8
    Dim erfsavfz As Integer = csFehlerzeile
    csFehlerzeile = erfModulID

    ' Walks every pair of neighbours, with the last segment paired with the first.
    For bauf = 1 To BSzurbld
      bnach = bauf + 1
      If bauf = BSzurbld Then bnach = 1

      sTypen = BSurbld(bauf).typ.ToString & BSurbld(bnach).typ.ToString
      Select Case sTypen
        ' Only two arcs of the same typ ("ii" or "aa") are corrected, and only when at least one
        ' has a stich greater than its radius; mixed pairs fall through to the empty case.
        Case "ii", "aa"
          iPtr1 = BSurbld(bauf).ptr
          iPtr2 = BSurbld(bnach).ptr
          If BSbogen(iPtr1).stich > BSbogen(iPtr1).radius Or BSbogen(iPtr2).stich > BSbogen(iPtr2).radius Then
            ' When the circles cross in two points, the one with the smaller opening angle from
            ' the first arc's start becomes the shared corner, written as the first segment's end
            ' and the second's start.
            If Schnittkreiskreis(BSbogen(iPtr1).mpx, BSbogen(iPtr1).mpy, BSbogen(iPtr1).radius, BSbogen(iPtr2).mpx, BSbogen(iPtr2).mpy, BSbogen(iPtr2).radius, sx(1), sy(1), sx(2), sy(2), 1, False, 0.5) = 2 Then
              '*** der schnittpunkt mit dem kleineren öffnungswinkel gilt ***
              sWinkel(1) = BOG_oeffnungswinkel(BSurbld(bauf).typ.ToString, BSbogen(iPtr1).mpx, BSbogen(iPtr1).mpy, BSurbld(bauf).aussen.ax, BSurbld(bauf).aussen.ay, sx(1), sy(1))
              sWinkel(2) = BOG_oeffnungswinkel(BSurbld(bauf).typ.ToString, BSbogen(iPtr1).mpx, BSbogen(iPtr1).mpy, BSurbld(bauf).aussen.ax, BSurbld(bauf).aussen.ay, sx(2), sy(2))
              If sWinkel(1) < sWinkel(2) Then
                BSurbld(bauf).aussen.ex = sx(1)
                BSurbld(bauf).aussen.ey = sy(1)
                BSurbld(bnach).aussen.ax = sx(1)
                BSurbld(bnach).aussen.ay = sy(1)
              Else
                BSurbld(bauf).aussen.ex = sx(2)
                BSurbld(bauf).aussen.ey = sy(2)
                BSurbld(bnach).aussen.ax = sx(2)
                BSurbld(bnach).aussen.ay = sy(2)
              End If
            End If
            ' Both kurs values are recomputed from the endpoints even when no pair of intersection
            ' points was found.
            BSurbld(bauf).kurs = Richtung(BSurbld(bauf).aussen.ax, BSurbld(bauf).aussen.ay, BSurbld(bauf).aussen.ex, BSurbld(bauf).aussen.ey, 0)
            BSurbld(bnach).kurs = Richtung(BSurbld(bnach).aussen.ax, BSurbld(bnach).aussen.ay, BSurbld(bnach).aussen.ex, BSurbld(bnach).aussen.ey, 0)
          End If
        Case "ia", "ai"
      End Select
    Next

    csFehlerzeile = erfsavfz

  End Sub

  '$Enter MBUR_Korbbogen                   20.11.00
  '$Ereignis löst berechnunsaufgabe
  Public Sub MBUR_Korbbogen(ByRef piIdx As Short, ByRef piKorbBogenNr As Short)
    'Berechnet das nächste "geknickte" Eck (= gekappter Bogen = Korbbogen).
    'Über den Parameter piIdx wird der Eckindex definiert.
    'piKorbBogenNr kennzeichnet die Trapezecke. Die Nr. wird in das <kz> Feld geschrieben.

    'deklaration lokaler Variablen
    Dim iIdx_k, iIdx_b, iIdx_bt As Short
    Dim peAx, peAy, peEx, peEy As Single  'Eck koordinaten
    Dim skxm, skym, stx, sty As Single 'Sehnenmitte und Stichpunkt
    Dim bogenradius, bogenstich As Single 'Bogen deklaration
    Dim mittx, midy As Single
    Dim BG1sek, BG2sek As Single
    Dim vange0, vangl0 As Single
    Dim gxs1, gys1, gxs2, gys2 As Single
    Dim eckx, ecky, lotx, loty, eck2x, eck2y As Single
    Dim bogenmpx(3), bogenmpy(3), bogenrad(3) As Single
    Dim Richtungskurs As String = ""          'Ecken Kurs
    Dim strecke As New echtkoord 'Rechteck diagonale
    Dim l As Short

    '*** Fehlermodulidentifikation ***
    Const erfModulID As Integer = klModulID + 10
    Dim erfsavfz As Integer = csFehlerzeile
    csFehlerzeile = erfModulID

    ' The corner number is raised first, so the first call turns 0 into 1; it then goes into the
    ' kz of all three arc records.
    piKorbBogenNr = piKorbBogenNr + 1

    '*** ermittle indices ***
    iIdx_b = piIdx + 1
    ' The corner spans three segments: piIdx, its successor iIdx_b (the middle one) and iIdx_k two
    ' ahead, wrapping past btz, so btz 4 and piIdx 4 give 4, 1 and 2.
    If iIdx_b > btz Then iIdx_b = 1

    ' The middle segment must already own an arc because its stich seeds the construction; without
    ' one, error 226 is recorded and nothing is changed.
    If BSurbld(iIdx_b).ptr = 0 Then
      '*** fehlermeldung: fehlerhafte tabelle bei blendrahmen
      ALLG_FEHL_aufnehmen(2, 400, 0, "", 226, False)
      csFehlerzeile = erfsavfz
      Exit Sub
    End If

    iIdx_k = piIdx + 2
    If iIdx_k > btz Then iIdx_k = iIdx_k - btz

    ' The three arcs replace the corner from the first segment's start A to the last segment's end
    ' E; the chord midpoint (skxm, skym) is the mirror centre used further on.
    peAx = BSurbld(piIdx).aussen.ax
    peAy = BSurbld(piIdx).aussen.ay
    peEx = BSurbld(iIdx_k).aussen.ex
    peEy = BSurbld(iIdx_k).aussen.ey

    strecke.ax = peAx : strecke.ay = peAy : strecke.ex = peEx : strecke.ey = peEy
    skxm = (peAx + peEx) / 2 : skym = (peAy + peEy) / 2

    bogenstich = BSbogen(BSurbld(iIdx_b).ptr).stich
    ' For a middle segment with kurs 3 or 7 the stich grows by its y offset from A, and for kurs 1
    ' or 5 by its x offset, so that it is measured from chord A-E.
    If InStr("37", BSurbld(iIdx_b).kurs) > 0 Then
      bogenstich = bogenstich + Math.Abs(BSurbld(iIdx_b).aussen.ay - BSurbld(piIdx).aussen.ay)
    ElseIf InStr("15", BSurbld(iIdx_b).kurs) > 0 Then
      bogenstich = bogenstich + Math.Abs(BSurbld(iIdx_b).aussen.ax - BSurbld(piIdx).aussen.ax)
    End If
    Richtungskurs = Richtung(peAx, peAy, peEx, peEy, Nothing)
    ' The switch is set only around each AuftreffpunktRadius call in this routine and cleared
    ' right after.
    gtSchalter.bKorbbogenBerechnung = True

    ' The point returned in stx/sty acts as the apex of the middle arc; the middle arc's stich is
    ' later measured to it.
    AuftreffpunktRadius(BSurbld(piIdx).typ, Richtungskurs, skxm, skym, bogenstich, _
                        strecke, stx, sty, False, False)
    gtSchalter.bKorbbogenBerechnung = False
    '*** Bogengröße finden
    bogenradius = AbstandAnachB(peAx, peAy, skxm, skym) - bogenstich

    ' The first arc's radius is the distance from A to the chord midpoint minus the stich; the
    ' point that far from the apex toward A, together with A, gives a chord whose perpendicular
    ' bisector is built next.
    ALLG_AufGeradeStreckeAbtragen(stx, sty, peAx, peAy, bogenradius, mittx, midy)

    '*** Mittelsenkrechte ***
    BG1sek = (peAx + mittx) / 2
    BG2sek = (peAy + midy) / 2
    '*** teste auf gerade waagerechte / senkrechte linien           ***
    If Math.Abs(peAy - midy) < 0.01 Then
      vange0 = BG1sek
      vangl0 = BG2sek + 100
    Else
      vange0 = BG1sek + 100
      vangl0 = (-(peAx - mittx) / (peAy - midy)) * 100 + BG2sek
    End If

    ' The bisector meets chord A-E at the centre of the first arc, whose radius is the distance to
    ' A.
    Schnittlinielinie(BG1sek, BG2sek, vange0, vangl0, peAx, peAy, peEx, peEy, _
                      bogenmpx(1), bogenmpy(1), False)
    '*** radius berechnen
    bogenrad(1) = ALLG_Runden(AbstandAnachB(peAx, peAy, bogenmpx(1), bogenmpy(1)), 3)

    '*** gespiegelter Mittelpunkt ***
    bogenmpx(2) = bogenmpx(1) + 2 * (skxm - bogenmpx(1))
    bogenmpy(2) = bogenmpy(1) + 2 * (skym - bogenmpy(1))
    bogenrad(2) = bogenrad(1)

    '*** Mittelpunkt des mittleren Bogens ***
    Schnittlinielinie(BG1sek, BG2sek, vange0, vangl0, skxm, skym, stx, sty, _
                      bogenmpx(3), bogenmpy(3), False)
    ' The bisector meets the midpoint-apex line at the centre of the middle arc, whose radius
    ' reaches the apex.
    bogenrad(3) = ALLG_Runden(AbstandAnachB(stx, sty, bogenmpx(3), bogenmpy(3)), 3)

    ' Intersecting the bisector with the middle circle gives two candidate transition points; gxs1
    ' is taken when Vonrechtsoderlinks reports -1 for a typ other than "a" or 1 for typ "a",
    ' otherwise gxs2.
    Schnittkreislinie(BG1sek, BG2sek, vange0, vangl0, bogenmpx(3), bogenmpy(3), bogenrad(3), _
                      gxs1, gys1, gxs2, gys2, 1, 0, 0, 0, 0, False, 0.01)

    l = Vonrechtsoderlinks("O", Nothing, peAx, peAy, peEx, peEy, gxs1, gys1) 'linkswert
    If (BSurbld(piIdx).typ <> "a" And l = -1) Or _
     (BSurbld(piIdx).typ = "a" And l = 1) Then
      eckx = gxs1 : ecky = gys1
    Else
      eckx = gxs2 : ecky = gys2
    End If
    '*** Lot auf gerade ***
    Lot(skxm, skym, stx, sty, eckx, ecky, lotx, loty)
    'gespiegelte Ecke
    eck2x = eckx + 2 * (lotx - eckx) : eck2y = ecky + 2 * (loty - ecky)

    '*** wo ist der tiefpunkt? ***
    ALLG_SetzeBit(BSurbld(piIdx).kz, 1, 1)

    ' The second transition point eck2 is eck mirrored across the midpoint-apex line through its
    ' foot point; the first segment now runs from A to eck.
    BSurbld(piIdx).aussen.ex = eckx
    BSurbld(piIdx).aussen.ey = ecky

    BSurbld(piIdx).kurs = Richtung(BSurbld(piIdx).aussen.ax, BSurbld(piIdx).aussen.ay, BSurbld(piIdx).aussen.ex, BSurbld(piIdx).aussen.ey, Nothing)
    '*** Trage Radius ein ***
    If BSurbld(piIdx).ptr = 0 Then
      iIdx_bt = BOG_zeigerholen(Nothing)
      BSurbld(piIdx).ptr = iIdx_bt
    End If
    BSbogen(BSurbld(piIdx).ptr).mpx = ALLG_Runden(bogenmpx(1), 3)
    BSbogen(BSurbld(piIdx).ptr).mpy = ALLG_Runden(bogenmpy(1), 3)
    BSbogen(BSurbld(piIdx).ptr).radius = ALLG_Runden(bogenrad(1), 3)

    ' vorrang 3, 1 and 5 mark the first, middle and last arc of the three.
    BSbogen(BSurbld(piIdx).ptr).kz = StringTools.Chr(piKorbBogenNr) '*** Kennzeichnung der <nr>
    BSbogen(BSurbld(piIdx).ptr).vorrang = StringTools.Chr(3)

    gtSchalter.bKorbbogenBerechnung = True
    AuftreffpunktRadius(BSurbld(piIdx).typ, BSurbld(piIdx).kurs, bogenmpx(1), bogenmpy(1), bogenrad(1), _
                        BSurbld(piIdx).aussen, gxs1, gys1, False, False)
    gtSchalter.bKorbbogenBerechnung = False

    ' The first arc's stich runs from its chord midpoint to the point AuftreffpunktRadius returns
    ' for that arc; the last arc copies this value, since the two are mirror images.
    BSbogen(BSurbld(piIdx).ptr).stich = AbstandAnachB((BSurbld(piIdx).aussen.ax + BSurbld(piIdx).aussen.ex) / 2, (BSurbld(piIdx).aussen.ay + BSurbld(piIdx).aussen.ey) / 2, gxs1, gys1)

    '*** mittlerer Bogen ***
    BSurbld(iIdx_b).luft = BSurbld(piIdx).luft 'Luftmaße erben
    ' Middle and last segments inherit the first one's luft and get bit 1 of kz set, the same bit
    ' MBUR_schrbogen tests to skip a segment.
    ALLG_SetzeBit(BSurbld(iIdx_b).kz, 1, 1)

    BSurbld(iIdx_b).aussen.ax = eckx
    BSurbld(iIdx_b).aussen.ay = ecky
    BSurbld(iIdx_b).aussen.ex = eck2x
    BSurbld(iIdx_b).aussen.ey = eck2y

    BSurbld(iIdx_b).kurs = Richtung(BSurbld(iIdx_b).aussen.ax, BSurbld(iIdx_b).aussen.ay, BSurbld(iIdx_b).aussen.ex, BSurbld(iIdx_b).aussen.ey, Nothing)
    ' All three segments take the first segment's typ.
    BSurbld(iIdx_b).typ = BSurbld(piIdx).typ
    '*** Trage Radius ein ***
    If BSurbld(iIdx_b).ptr = 0 Then
      iIdx_bt = BOG_zeigerholen(Nothing)
      BSurbld(iIdx_b).ptr = iIdx_bt
    End If
    BSbogen(BSurbld(iIdx_b).ptr).mpx = ALLG_Runden(bogenmpx(3), 3)
    BSbogen(BSurbld(iIdx_b).ptr).mpy = ALLG_Runden(bogenmpy(3), 3)
    BSbogen(BSurbld(iIdx_b).ptr).radius = ALLG_Runden(bogenrad(3), 3)

    BSbogen(BSurbld(iIdx_b).ptr).stich = AbstandAnachB((BSurbld(iIdx_b).aussen.ax + BSurbld(iIdx_b).aussen.ex) / 2, (BSurbld(iIdx_b).aussen.ay + BSurbld(iIdx_b).aussen.ey) / 2, stx, sty)
    '*** Kennzeichnung der <nr>
    BSbogen(BSurbld(iIdx_b).ptr).kz = StringTools.Chr(piKorbBogenNr)
    BSbogen(BSurbld(iIdx_b).ptr).vorrang = StringTools.Chr(1)

    '*** letzter Bogen ***
    BSurbld(iIdx_k).luft = BSurbld(piIdx).luft 'Luftmaße erben
    ALLG_SetzeBit(BSurbld(iIdx_k).kz, 1, 1)

    BSurbld(iIdx_k).aussen.ax = eck2x
    BSurbld(iIdx_k).aussen.ay = eck2y
    BSurbld(iIdx_k).aussen.ex = peEx
    BSurbld(iIdx_k).aussen.ey = peEy

    BSurbld(iIdx_k).kurs = Richtung(BSurbld(iIdx_k).aussen.ax, BSurbld(iIdx_k).aussen.ay, BSurbld(iIdx_k).aussen.ex, BSurbld(iIdx_k).aussen.ey, Nothing)
    BSurbld(iIdx_k).typ = BSurbld(piIdx).typ

    If BSurbld(iIdx_k).ptr = 0 Then
      iIdx_bt = BOG_zeigerholen(Nothing)
      BSurbld(iIdx_k).ptr = iIdx_bt
    End If

    '*** Trage Radius ein ***
    BSbogen(BSurbld(iIdx_k).ptr).mpx = ALLG_Runden(bogenmpx(2), 3)
    BSbogen(BSurbld(iIdx_k).ptr).mpy = ALLG_Runden(bogenmpy(2), 3)
    BSbogen(BSurbld(iIdx_k).ptr).radius = ALLG_Runden(bogenrad(2), 3)
    BSbogen(BSurbld(iIdx_k).ptr).stich = BSbogen(BSurbld(piIdx).ptr).stich 'Stichmaße erben
    '*** Kennzeichnung der <nr>
    BSbogen(BSurbld(iIdx_k).ptr).kz = StringTools.Chr(piKorbBogenNr)
    BSbogen(BSurbld(iIdx_k).ptr).vorrang = StringTools.Chr(5)

    csFehlerzeile = erfsavfz

  End Sub

  '$Enter MBUR_PruefeRolladenfaehig        07.03.96
  '$Ereignis Blendrahmen auf rolladenfähigkeit hin prüfen
  'S2G-886: 21.02.07: Sonderschalter nimmt sich den Blendrahmenrolladen aus der Berechnung raus
  Public Sub MBUR_PruefeRolladenfaehig()

    'deklaration lokaler Variablen
    Dim i As Short
    Dim rolloep, booo, rolloe, rohne As Boolean
    Dim anzlaeng As Short
    Dim s As String = ""

    '*** Fehlermodulidentifikation ***
    Const erfModulID As Integer = klModulID + 12
    Dim erfsavfz As Integer = csFehlerzeile
    csFehlerzeile = erfModulID

    'Sonderschalter: Rolladenkasten richtig rechnen S2G-886: 21.02.07
    rolloep = gtSonder.bRolladenSonder

    booo = False
    rohne = False
    rolloe = True

    ' With exactly four entries the ken values are joined and searched in patterns that repeat
    ' their start, so any rotation matches: "l5l7l1l3" is found in "l1l3l5l7l1l3l5" at position 5.
    ' The variants allow i3 or a3, and l2 or l4, in place of l3.
    If btz = 4 Then
      s = ""
      For i = 1 To btz
        s = s & bldraster(i).ken.ToString
      Next i
      'Ic: 04.05.05 UMGESTELLT
      If InStr("l1l3l5l7l1l3l5", s) = 0 And InStr("l1i3l5l7l1i3l5", s) = 0 And InStr("l1a3l5l7l1a3l5", s) = 0 Then
        If InStr("l1l2l5l7l1l2l5", s) = 0 And InStr("l1l4l5l7l1l4l5", s) = 0 Then
          rolloe = False
        End If
      End If
      ' booo marks an i3/a3 variant and rohne an l2/l4 variant; they only take effect when rolloe
      ' stays true, and booo takes precedence.
      If InStr(s, "i3") > 0 Or InStr(s, "a3") > 0 Then booo = True
      If InStr(s, "l2") > 0 Or InStr(s, "l4") > 0 Then rohne = True
    Else
      ' Other counts pass only if every ken is l1, l3, l5 or l7 and at most one ends in 3.
      anzlaeng = 0
      For i = 1 To btz
        If Right(bldraster(i).ken.ToString, 1) = "3" Then
          anzlaeng = anzlaeng + 1
          If anzlaeng > 1 Then rolloe = False : Exit For
        End If
        If InStr("l1,l3,l5,l7", bldraster(i).ken.ToString) = 0 Then rolloe = False : Exit For
      Next i
    End If

    '*** setze merkmalsflag bestimmte bits zurück! ***
    ALLG_SetzeBit(CSaftmerk.merkmal1, 8, 0)
    ' Clearing these bits first means only the branch taken below can leave any of them set.
    ALLG_SetzeBit(CSaftmerk.merkmal4, 128, 0)
    ALLG_SetzeBit(CSaftmerk.merkmal7, 8, 0)

    ' merkmal5 bit 4 ends up set for a passing shape or for the switch, and cleared otherwise.
    If rolloe = True Then
      ALLG_SetzeBit(CSaftmerk.merkmal5, 4, 1)
      If booo = True Then
        ALLG_SetzeBit(CSaftmerk.merkmal1, 8, 1)
      ElseIf rohne = True Then
        ALLG_SetzeBit(CSaftmerk.merkmal4, 128, 1)
      End If
    ElseIf rolloep = True Then
      'Iwz:S2G-18: 01.10.96 neu eingebaut
      ALLG_SetzeBit(CSaftmerk.merkmal7, 8, 1)
      ALLG_SetzeBit(CSaftmerk.merkmal5, 4, 1)
    Else
      ALLG_SetzeBit(CSaftmerk.merkmal5, 4, 0)
      ' Only when the shape fails and the switch is off: if bit 1 of iVorhAnbaute is set while bit
      ' 4 of merkmal3 is clear, error 780 is recorded and evaluated at once, and iStartIndex is
      ' reset to 0.
      If (gtDaten67.iVorhAnbaute And 1) > 0 And (Asc_C(CSaftmerk.merkmal3) And 4) = 0 Then
        '*** fehlerhafte rolladeneinstellung
        ALLG_FEHL_aufnehmen(2, 550, 0, "", 780, False)
        Call ALLG_FEHL_auswerten(0)
        '*** Fehler aktivieren
        gtSchalter.iStartIndex = 0
      End If
    End If

    csFehlerzeile = erfsavfz
  End Sub

  '$Enter MBUR_ReihenfolgeUmsetzen
  '$Ereignis Welche Reihenfolge im Blendrahmen
  Public Sub MBUR_ReihenfolgeUmsetzen()

    'deklaration lokaler Variablen
    Dim bauf, koauf, wptr, zptr As Short
    Dim tbauf() As Turblendrahmen
    Dim tkauf() As Short

    '*** Fehlermodulidentifikation ***
    Const erfModulID As Integer = klModulID + 14
    Dim erfsavfz As Integer = csFehlerzeile
    csFehlerzeile = erfModulID

    '*** rücksortieren im blendrahmen ***
    ReDim tbauf(BSzurbld)
    ReDim tkauf(BSzurbld)

    ' Follows wptr from entry 1 until it returns to 1, copying each entry in visiting order; the
    ' links must form such a ring of at most BSzurbld entries, and entries off the ring are not
    ' carried over.
    bauf = 1
    koauf = 0
    Do
      koauf = koauf + 1
      'Iwz: 18.05.06
      tbauf(koauf) = BSurbld(bauf).Clone
      bauf = BSurbld(bauf).wptr
    Loop Until bauf = 1

    '*** alles wieder zurückkopieren, aber mit geänderten zeigern ***
    ReDim BSurbld(BSzurbld)
    Utility.Initialize(BSurbld)
    ' Copies back in consecutive order and relinks as a ring: with koauf 3 the wptr values are 2,
    ' 3, 1 and the zptr values 3, 1, 2.
    For bauf = 1 To koauf
      BSurbld(bauf) = tbauf(bauf).Clone
      wptr = bauf + 1
      If bauf = koauf Then wptr = 1
      zptr = bauf - 1
      If bauf = 1 Then zptr = koauf
      BSurbld(bauf).wptr = wptr
      BSurbld(bauf).zptr = zptr
    Next bauf

    csFehlerzeile = erfsavfz

  End Sub

  '$Enter MBUR_schrbogen
  '$Ereignis schräge bögen berechnen
  Public Sub MBUR_schrbogen()

    '*** lokale Variablen ***
    Dim bauf, besbau, iVorg, iNachf, iVorz, index, anpo0, somoweiter As Short
    Dim bNachbar As Boolean
    Dim sSehne, sStich, xm, ym, sWinkel, dx, dy As Single
    Dim x1, y1, x2, y2, x3, y3, sSteigung, sAbstand As Single
    Dim mittelsenkrechte As New echtkoord
    Dim nachbarsenkrechte As New echtkoord
    Dim tangente As New echtkoord

    '*** Fehlermodulidentifikation ***
    Const erfModulID As Integer = klModulID + 16
    Dim erfsavfz As Integer = csFehlerzeile
    csFehlerzeile = erfModulID

    ' Passes repeat until one places no arc: an arc tangent to a neighbour may need that
    ' neighbour's arc first, and a segment given up in one pass is tried again in the next.
    anpo0 = BSzurbld
    Do
      somoweiter = 0

      '***  Mögliche Bögen suchen
      For bauf = 1 To anpo0
        ' Candidates have kz bit 1 clear, a diagonal kurs (2, 4, 6 or 0) and no arc yet; typ plus
        ' kurs, such as "i2", is looked up in the list.
        If (Asc_C(BSurbld(bauf).kz) And 1) = 0 And InStr("i2i4i6i0a2a4a6a0", BSurbld(bauf).typ.ToString & BSurbld(bauf).kurs.ToString) > 0 Then
          If BSurbld(bauf).ptr = 0 Then
            somoweiter = somoweiter + 1
            index = BOG_zeigerholen(Nothing)
            BSurbld(bauf).ptr = index
            sSehne = CSng(Math.Sqrt((BSurbld(bauf).aussen.ax - BSurbld(bauf).aussen.ex) * (BSurbld(bauf).aussen.ax - BSurbld(bauf).aussen.ex) + (BSurbld(bauf).aussen.ay - BSurbld(bauf).aussen.ey) * (BSurbld(bauf).aussen.ay - BSurbld(bauf).aussen.ey)))
            '*** Mitte der Sehne
            xm = (BSurbld(bauf).aussen.ax + BSurbld(bauf).aussen.ex) / 2
            ym = (BSurbld(bauf).aussen.ay + BSurbld(bauf).aussen.ey) / 2
            besbau = bldraster(bauf).iIdxBogen

            ' Unless bogentab marks the arc "E", the arc is made tangent to a neighbour: its
            ' centre is where the chord's perpendicular bisector meets the normal to the neighbour
            ' at the shared point.
            If bogentab(besbau).sSperre <> "E" Then
              bNachbar = False
              '*** Mittelsenkrechte der Sehne
              mittelsenkrechte.ax = xm
              mittelsenkrechte.ay = ym
              ' A near-level chord (under 0.1) gets a vertical bisector, which avoids dividing by
              ' zero in the slope.
              If Math.Abs(BSurbld(bauf).aussen.ay - BSurbld(bauf).aussen.ey) < 0.1 Then
                mittelsenkrechte.ex = mittelsenkrechte.ax
                mittelsenkrechte.ey = mittelsenkrechte.ay + 100
              Else
                sSteigung = -(BSurbld(bauf).aussen.ax - BSurbld(bauf).aussen.ex) / (BSurbld(bauf).aussen.ay - BSurbld(bauf).aussen.ey)
                mittelsenkrechte.ex = mittelsenkrechte.ax + 100
                mittelsenkrechte.ey = sSteigung * 100 + mittelsenkrechte.ay
              End If

              iVorg = Vorgaengerbldraster(bauf)
              iNachf = Nachfolgerbldraster(bauf)

              '*** tangentialer Übergang zum Nachbarn?
              If (Asc_C(bldraster(iVorg).vorrang) And 192) = 192 And (BSurbld(iVorg).typ = "l" Or BSurbld(iVorg).ptr > 0) Then
                bNachbar = True
                If BSurbld(iVorg).typ = "l" Then
                  tangente = BSurbld(iVorg).aussen.Clone
                Else
                  ALLG_tangente(2, BSurbld(iVorg).typ, BSbogen(BSurbld(iVorg).ptr).mpx, BSbogen(BSurbld(iVorg).ptr).mpy, BSurbld(iVorg).aussen.ex, BSurbld(iVorg).aussen.ey, tangente)
                End If
                nachbarsenkrechte.ax = BSurbld(iVorg).aussen.ex
                nachbarsenkrechte.ay = BSurbld(iVorg).aussen.ey
              ElseIf (Asc_C(bldraster(bauf).vorrang) And 192) = 192 And (BSurbld(iNachf).typ = "l" Or BSurbld(iNachf).ptr > 0) Then
                bNachbar = True
                If BSurbld(iNachf).typ = "l" Then
                  tangente = BSurbld(iNachf).aussen.Clone
                Else
                  ALLG_tangente(1, BSurbld(iNachf).typ, BSbogen(BSurbld(iNachf).ptr).mpx, BSbogen(BSurbld(iNachf).ptr).mpy, BSurbld(iNachf).aussen.ax, BSurbld(iNachf).aussen.ay, tangente)
                End If
                nachbarsenkrechte.ax = BSurbld(iNachf).aussen.ax
                nachbarsenkrechte.ay = BSurbld(iNachf).aussen.ay
              End If

              If bNachbar Then
                '*** Senkrechte zur Tangente im Übergangspunkt
                If Math.Abs(tangente.ay - tangente.ey) < 0.1 Then
                  nachbarsenkrechte.ex = nachbarsenkrechte.ax
                  nachbarsenkrechte.ey = nachbarsenkrechte.ay + 100
                Else
                  sSteigung = -(tangente.ax - tangente.ex) / (tangente.ay - tangente.ey)
                  nachbarsenkrechte.ex = nachbarsenkrechte.ax + 100
                  nachbarsenkrechte.ey = sSteigung * 100 + nachbarsenkrechte.ay
                End If
                Schnittlinielinie(mittelsenkrechte.ax, mittelsenkrechte.ay, mittelsenkrechte.ex, mittelsenkrechte.ey, _
                                  nachbarsenkrechte.ax, nachbarsenkrechte.ay, nachbarsenkrechte.ex, nachbarsenkrechte.ey, _
                                  BSbogen(BSurbld(bauf).ptr).mpx, BSbogen(BSurbld(bauf).ptr).mpy, False)
                BSbogen(BSurbld(bauf).ptr).radius = ALLG_Runden(AbstandAnachB(BSurbld(bauf).aussen.ax, BSurbld(bauf).aussen.ay, BSbogen(BSurbld(bauf).ptr).mpx, BSbogen(BSurbld(bauf).ptr).mpy), 3)
              Else
                '*** kein Nachbar: Bogen wieder freigeben
                BSbogen(index).kz = "F"c
                BSurbld(bauf).ptr = 0
                somoweiter = somoweiter - 1
              End If
            Else
              ' With an "E" entry the arc comes from bogentab: a stich value gives the radius by
              ' the chord formula; otherwise a radius gives the stich through
              ' MBUR_schrbogen_StichAusBogenOk; failing both, three points define the arc.
              If StringTools.Val(bogentab(besbau).stich) > 0 Or ALLG_ByteInSingle(2, bogentab(besbau).radius.y) > 0 Then
                If StringTools.Val(bogentab(besbau).stich) > 0 Then
                  sStich = CSng(StringTools.Val(bogentab(besbau).stich))
                  BSbogen(BSurbld(bauf).ptr).radius = sSehne * sSehne / 8 / sStich + sStich / 2
                Else
                  BSbogen(BSurbld(bauf).ptr).radius = ALLG_ByteInSingle(2, bogentab(besbau).radius.y)
                  If Not MBUR_schrbogen_StichAusBogenOk(bauf, sSehne, sStich) Then
                    csFehlerzeile = erfsavfz
                    Exit Sub
                  End If
                End If
                BSbogen(BSurbld(bauf).ptr).stich = sStich
                ' The centre sits |radius - stich| from the chord midpoint along the chord's
                ' normal, split into dx and dy by the chord's angle to the x axis. Radius 1300,
                ' stich 100 and a 45° chord give 1200 and dx = dy ≈ 848.5, so for "i2" the centre
                ' is (xm + 848.5, ym - 848.5).
                sWinkel = CSng(Math.Abs(Math.Atan((BSurbld(bauf).aussen.ay - BSurbld(bauf).aussen.ey) / (BSurbld(bauf).aussen.ax - BSurbld(bauf).aussen.ex)) * 180 / 3.141593))
                sAbstand = Math.Abs(BSbogen(BSurbld(bauf).ptr).radius - sStich)
                ' iVorz flips the side when the stich exceeds the radius, that is, for arcs larger
                ' than a half circle.
                iVorz = Math.Sign(BSbogen(BSurbld(bauf).ptr).radius - sStich)
                dx = CSng(sAbstand * Math.Sin(sWinkel * 3.141593 / 180))
                dy = CSng(sAbstand * Math.Cos(sWinkel * 3.141593 / 180))
                Select Case BSurbld(bauf).typ.ToString & BSurbld(bauf).kurs.ToString
                  Case "i2", "a6"
                    BSbogen(BSurbld(bauf).ptr).mpx = ALLG_Runden(xm + iVorz * dx, 3)
                    BSbogen(BSurbld(bauf).ptr).mpy = ALLG_Runden(ym - iVorz * dy, 3)
                  Case "i4", "a0"
                    BSbogen(BSurbld(bauf).ptr).mpx = ALLG_Runden(xm - iVorz * dx, 3)
                    BSbogen(BSurbld(bauf).ptr).mpy = ALLG_Runden(ym - iVorz * dy, 3)
                  Case "i6", "a2"
                    BSbogen(BSurbld(bauf).ptr).mpx = ALLG_Runden(xm - iVorz * dx, 3)
                    BSbogen(BSurbld(bauf).ptr).mpy = ALLG_Runden(ym + iVorz * dy, 3)
                  Case "i0", "a4"
                    BSbogen(BSurbld(bauf).ptr).mpx = ALLG_Runden(xm + iVorz * dx, 3)
                    BSbogen(BSurbld(bauf).ptr).mpy = ALLG_Runden(ym + iVorz * dy, 3)
                End Select
              Else
                '*** Bogen aus 3 Punkten
                x1 = BSurbld(bauf).aussen.ax
                y1 = BSurbld(bauf).aussen.ay
                ' The middle point is read from the bogentab k3p text fields; the outer two are
                ' the segment's ends.
                x2 = CSng(StringTools.Val(bogentab(besbau).k3p(1)))
                y2 = CSng(StringTools.Val(bogentab(besbau).k3p(2)))
                x3 = BSurbld(bauf).aussen.ex
                y3 = BSurbld(bauf).aussen.ey
                ' Two equal points give error 202; three points on one vertical or horizontal
                ' line, or a third point within 0.1 in y of the line through the first two, give
                ' error 203.
                If x1 = x2 And y1 = y2 Or x1 = x3 And y1 = y3 Or x2 = x3 And y2 = y3 Then
                  ALLG_FEHL_aufnehmen(2, 400, 0, "", 202, False)
                  csFehlerzeile = erfsavfz
                  Exit Sub
                End If
                If x1 = x2 And x2 = x3 Or y1 = y2 And y2 = y3 Then
                  ALLG_FEHL_aufnehmen(2, 400, 0, "", 203, False)
                  csFehlerzeile = erfsavfz
                  Exit Sub
                End If
                If x1 <> x2 Then
                  sSteigung = (y2 - y1) / (x2 - x1)
                  If Math.Abs(y3 - sSteigung * (x3 - x1) - y1) < 0.1 Then
                    ALLG_FEHL_aufnehmen(2, 400, 0, "", 203, False)
                    csFehlerzeile = erfsavfz
                    Exit Sub
                  End If
                End If
                ' Kreisaus3Punkten writes centre and radius straight into the arc record; the
                ' stich then follows from that radius.
                Kreisaus3Punkten(x1, y1, x2, y2, x3, y3, BSbogen(BSurbld(bauf).ptr).mpx, BSbogen(BSurbld(bauf).ptr).mpy, BSbogen(BSurbld(bauf).ptr).radius)
                If Not MBUR_schrbogen_StichAusBogenOk(bauf, sSehne, sStich) Then
                  csFehlerzeile = erfsavfz
                  Exit Sub
                End If
                BSbogen(BSurbld(bauf).ptr).stich = sStich
              End If
            End If
          End If
        End If
      Next
    Loop Until somoweiter = 0

    csFehlerzeile = erfsavfz

  End Sub

  ''' <summary>
  ''' Derives the stich peRh of segment piIdx's arc from its radius r and chord peRs via d = sqrt(r²
  ''' - (peRs/2)²), giving r - d or r + d; it returns False after recording error 204 when r is
  ''' below half the chord. For r 1300 and chord 1000, d is 1200, so the stich is 100 or 2500.
  ''' </summary>
  Public Function MBUR_schrbogen_StichAusBogenOk(ByRef piIdx As Short, ByRef peRs As Single, ByRef peRh As Single) As Boolean

    'deklaration lokaler Variablen
    Dim xprechenb As Single

    '*** Fehlermodulidentifikation ***
    Const erfModulID As Integer = klModulID + 17
    Dim erfsavfz As Integer = csFehlerzeile
    csFehlerzeile = erfModulID

    MBUR_schrbogen_StichAusBogenOk = False

    xprechenb = BSbogen(BSurbld(piIdx).ptr).radius * BSbogen(BSurbld(piIdx).ptr).radius - (peRs * peRs) / 4

    If xprechenb < 0 Then
      '*** FEHLER: Schrägbögen: Radius zu klein => Berechnung nicht möglich.
      ALLG_FEHL_aufnehmen(2, 400, 0, "", 204, False)
    Else
      ' Whether the short or the long arc is taken depends on whether the raster centre mpx lies
      ' left of the raster chord's midpoint x, combined with typ plus kurs being in the group i2,
      ' i0, a6, a4 or not.
      If bldraster(piIdx).mpx < ((bldraster(piIdx).ex + bldraster(piIdx).ax) / 2) Then
        '*** Wenn der arc nach rechts geht
        If InStr("i2i0a6a4", BSurbld(piIdx).typ.ToString & BSurbld(piIdx).kurs.ToString) > 0 Then
          peRh = BSbogen(BSurbld(piIdx).ptr).radius + Math.Sqrt(xprechenb)
        Else
          peRh = BSbogen(BSurbld(piIdx).ptr).radius - Math.Sqrt(xprechenb)
        End If
      Else
        '*** Wenn der arc nach links geht
        If InStr("i2i0a6a4", BSurbld(piIdx).typ.ToString & BSurbld(piIdx).kurs.ToString) > 0 Then
          peRh = BSbogen(BSurbld(piIdx).ptr).radius - Math.Sqrt(xprechenb)
        Else
          peRh = BSbogen(BSurbld(piIdx).ptr).radius + Math.Sqrt(xprechenb)
        End If
      End If
      MBUR_schrbogen_StichAusBogenOk = True
    End If 'RadiusZuKlein

    csFehlerzeile = erfsavfz

  End Function

  ''' <summary>
  ''' Closes the segment ring and sets luft: bldr 1 gives factor 0, bldr 2 gives -1 and any other
  ''' value 1, multiplied by the numeric vlutab entry, so bldr 2 with input "15" gives luft -15.
  ''' Only the first CSanzl segments get a luft value.
  ''' </summary>
  Public Sub MBUR_verpointerung()
    '*** lokale Variablen ***
    Dim koauf, wptr, zptr, zueiner As Short

    '*** Fehlermodulidentifikation ***
    Const erfModulID As Integer = klModulID + 18
    Dim erfsavfz As Integer = csFehlerzeile
    csFehlerzeile = erfModulID

    '*** luftberechnung ***
    Select Case CSaftmerk.bldr
      Case 1
        zueiner = 0
      Case 2
        zueiner = -1
      Case Else
        zueiner = 1

    End Select

    '*** zeigerberechnung im rahmen ***
    For koauf = 1 To BSzurbld
      wptr = koauf + 1
      If koauf = BSzurbld Then wptr = 1
      zptr = koauf - 1
      If koauf = 1 Then zptr = BSzurbld

      BSurbld(koauf).wptr = wptr
      BSurbld(koauf).zptr = zptr
      If CSanzl > 0 And koauf <= CSanzl Then
        BSurbld(koauf).luft = zueiner * StringTools.Val(vlutab(koauf).eingabe.ToString)
      End If
    Next

    csFehlerzeile = erfsavfz

  End Sub

End Module
