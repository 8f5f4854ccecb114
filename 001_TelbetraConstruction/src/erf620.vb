' Computes the geometry of one glazing bar (Sprosse). SPR_B_Einzelsprosse checks the entry, fills
' blank measures with "1/2" and dispatches on typeingabe to an SPR_B_Einzel* routine. That routine
' returns two edge lines or arcs in ptKoord(1) and ptKoord(2) and a glass centre line, after which
' the bar and, if it divides the glass, the glass split are stored. Measures are parsed by
' SPR_B_EingabeAuswerten and turned into points by SPR_B_WerteRelAbsKreis or SPR_WerteRelAbsSeite;
' arcs come from SPR_B_KreisausStich. The Einzel routines read shared BS* tables, return 0 or a
' positive error code, and swap their own marker into csFehlerzeile while running.
#Region "Imports"

Imports Telbetra.Construction.Text

#End Region

Public Module erf620
    ' Fehlerangaben der zuletzt gescheiterten Sprossenberechnung: Fehlercode, Prozedur, Feld.
    Private Fill_B_empty As Short
    ''' <summary>
    ''' Fill_B_text and Fill_B_feld are read by Fill_B_Automatischer_Fehlertext, so a handler must
    ''' set both before calling it, as the error path of SPR_B_Einzel100 does; Fill_B_empty only
    ''' receives the codes 18 or 20 in this module.
    ''' </summary>
    Private Fill_B_text As String = String.Empty
    Private Fill_B_feld As String = String.Empty

    ''' <summary>
    ''' Protokolliert den Laufzeitfehler einer Sprossenberechnung mit Prozedur (Fill_B_text) und
    ''' Feld (Fill_B_feld).
    ''' </summary>
    Private Sub Fill_B_Automatischer_Fehlertext(ByVal psFehler As String)
        ' Builds one log line from the two module fields: with Fill_B_text "SPR_B_Einzel100",
        ' Fill_B_feld "0102" and psFehler "Overflow" it writes "SPR-Fehler SPR_B_Einzel100 Feld
        ' 0102: Overflow".
        Loggen("SPR-Fehler " & Fill_B_text & " Feld " & Fill_B_feld & ": " & psFehler)
    End Sub

    Private Const klModul As Short = 6172
    ''' <summary>
    ''' Base for the markers written to the shared csFehlerzeile: the routines here add their own
    ''' even offset (2 to 40, plus the literal klModulID + 90 in SPR_B_KreisausStich), so the value
    ''' identifies which routine of this module is active.
    ''' </summary>
    Private Const klModulID As Integer = 6172000

    ''' <summary>
    ''' Parses one measure entry into peWert: a text containing "/" is read as a fraction and
    ''' flagged through pbBruch, anything else as a plain number. psWas "S" marks a value that must
    ''' not be zero (error 16) while fractions above 1 are allowed; any other psWas rejects a
    ''' fraction whose numerator exceeds the denominator (error 51). The arc routines pass "S" for
    ''' the rise, the point finders pass " ".
    ''' </summary>
    Public Sub SPR_B_EingabeAuswerten(ByRef psWas As String, _
                                                   ByRef psEingabe As String, _
                                                   ByRef pbBruch As Boolean, _
                                                   ByRef peWert As Single, _
                                                   ByRef piFehler As Short)
        Dim shOS As Integer
        ' The caller's marker is kept in shOS and put back at the end, so nested calls leave the
        ' outer routine's marker intact; the other routines open with the same save, set and
        ' restore steps.
        shOS = csFehlerzeile
       csFehlerzeile = klModulID + 2
    '************************************************************************
    'zuerst wird auf das Vorkommen von Bruch untersucht.
    'handelt es sich um einen Bruch, dann wird dieser ermittelt und zurückge-
    'geben. Ist der Bruch größer als 1, so wird der Fehler 51 gesetzt
    '(Brucheingabe falsch).
    '************************************************************************
       piFehler = 0
        ' Both outputs are reset first, so a plain number reports pbBruch False and piFehler 0
        ' unless one of the rules below fires.
        pbBruch = False
        Dim iEinzug As Int16
        ' InStr is 1-based and returns 0 without a slash; for "3/4" it returns 2, so the numerator
        ' is Mid(...,1,1) = "3" and the denominator Mid(...,3) = "4".
        iEinzug = InStr(psEingabe, "/")
        Dim iLaenge As Short
        ' Numerator and denominator are held as Short, so decimal parts on either side of the
        ' slash are rounded to whole numbers before the division.
        Dim idiv As Short
        If iEinzug > 0 Then 'Bruchzahl
            pbBruch = True
            iLaenge = StringTools.Val(Mid(psEingabe, 1, iEinzug - 1))
            idiv = StringTools.Val(Mid(psEingabe, iEinzug + 1))
           ' A zero denominator gives error 50 and leaves peWert as the caller passed it; "5/0"
           ' ends here.
           If idiv = 0 Then
               piFehler = 50
           Else
                ' The slash operator divides in floating point, so "3/4" yields 0.75 even though
                ' both parts are Short.
                peWert = iLaenge / idiv
               ' For "S" only a zero numerator is refused (error 16), so a rise of "3/2" gives
               ' 1.5; for other entries "5/4" gives error 51, though peWert has already been set
               ' to 1.25.
               If psWas = "S" Then
                   If iLaenge = 0 Then
                      piFehler = 16
                    End If
                Else        'Abstand
                    If iLaenge > idiv Then
                      piFehler = 51
                    End If
                End If
            End If
        Else
            ' Plain number path: the value is taken as it is and pbBruch stays False; for "S" a
            ' value of 0 is error 16, other kinds accept 0.
            peWert = (StringTools.Val(psEingabe))
           If psWas = "S" And peWert = 0 Then
              piFehler = 16
            End If
        End If
        csFehlerzeile = shOS
    End Sub

    ''' <summary>
    ''' Places a bar over an existing bar found from eingabe.mitfeld. For a straight bar both edges
    ''' are the centre line between that bar's two sides, shifted by minus and plus half of
    ''' breite(1); for an arc bar each edge copies the centre and radius of the arc on the matching
    ''' side. Returns 18 when no bar matches and 20 on any runtime error.
    ''' </summary>
    Public Function SPR_B_Einzel100(ByRef eingabe As Types.SprossenEingabe, _
                                     ByRef ptKoord() As Types.neukoord, _
                                     ByRef glaskoord As Types.neukoord _
                                     ) As Short
      ' Any runtime error below jumps to fehler, which records the routine name and field, logs
      ' Err.Description and returns 20.
      On Error GoTo fehler
        Dim lOs As Integer
        lOs = csFehlerzeile
       csFehlerzeile = klModulID + 4

      Dim ptOV(2) As Types.echtkoord
        ' The loops below use indexes 1 and 2 only, matching seiteLiRe(1) and seiteLiRe(2).
        Utility.Initialize(ptOV)

        Dim aWinkel(2) As Single
        Dim x As Single
        Dim y As Single

        Dim IssBef As Short
        Dim SprIndex As Short
        Dim i As Short

        Dim richtung As String = String.Empty
    '*************************************************************************
        IssBef = SPR_sprosseausIdent(eingabe.mitfeld.ToString())

      ' A result of 0 means no bar carries the identifier in mitfeld; the routine returns 18 and
      ' fills the Fill_B_* fields, but writes no log line on this path.
      If IssBef = 0 Then
            Fill_B_empty = 18
            Fill_B_text = "SPR_B_Einzel100"
            Fill_B_feld = eingabe.mitfeld.ToString()
            SPR_B_Einzel100 = 18
          csFehlerzeile = lOs
            Exit Function
        End If
    'bei Glasleisten keine Kombination möglich

      If BSspr(IssBef).typ(2) = "l" Then
            ' A "l" in typ(2) marks a straight bar, and both new edges become straight lines.
            ptKoord(2).typ = "l"
            ptKoord(1).typ = "l"
            For i = 1 To 2
                ptOV(i).ax = BSspr(IssBef).seiteLiRe(i).ax
                ptOV(i).ay = BSspr(IssBef).seiteLiRe(i).ay
                ptOV(i).ex = BSspr(IssBef).seiteLiRe(i).ex
                ptOV(i).ey = BSspr(IssBef).seiteLiRe(i).ey
            Next
            glaskoord.typ = "l"
            ' The centre line is the average of the two side lines endpoint by endpoint; sides
            ' (0,0)-(0,100) and (10,0)-(10,100) give (5,0)-(5,100).
            glaskoord.ax = (ptOV(1).ax + ptOV(2).ax) / 2
            glaskoord.ay = (ptOV(1).ay + ptOV(2).ay) / 2
            glaskoord.ex = (ptOV(1).ex + ptOV(2).ex) / 2
            glaskoord.ey = (ptOV(1).ey + ptOV(2).ey) / 2
            ' Despite the array name these are signed offsets, not angles: breite(1) = 20 gives
            ' -10 and +10, so the edges end up 20 apart around the centre line.
            aWinkel(1) = -eingabe.breite(1) / 2
            aWinkel(2) = eingabe.breite(1) / 2
            richtung = BSspr(IssBef).kurs.ToString()
            ' ptOV(1) is overwritten with the centre line because ParallelPunkt below must measure
            ' from the centre, not from the first side.
            ptOV(1).ax = glaskoord.ax
            ptOV(1).ay = glaskoord.ay
            ptOV(1).ex = glaskoord.ex
            ptOV(1).ey = glaskoord.ey
            For i = 1 To 2
               ' The x,y returned for offset aWinkel(i) is added to both endpoints, so each edge
               ' is the centre line moved by one vector and stays parallel to it.
               ParallelPunkt(richtung, _
                         ptOV(1), _
                         aWinkel(i), _
                         x, _
                         y, _
                         False)
                ptKoord(i).ax = ptOV(1).ax + x
                ptKoord(i).ay = ptOV(1).ay + y
                ptKoord(i).ex = ptOV(1).ex + x
                ptKoord(i).ey = ptOV(1).ey + y
            Next
        Else
           For i = 1 To 2
                ' Arc bar: each edge takes its type letter and the centre and radius of the arc
                ' that ptrbogen(i) points to in BSbogen, plus the endpoints of its side.
                ptKoord(i).typ = StringTools.GetChar(BSspr(IssBef).typ(i))
                ptKoord(i).mpx = BSbogen(BSspr(IssBef).ptrbogen(i)).mpx
                ptKoord(i).mpy = BSbogen(BSspr(IssBef).ptrbogen(i)).mpy
                ptKoord(i).radius = BSbogen(BSspr(IssBef).ptrbogen(i)).radius
                ptOV(i).ax = BSspr(IssBef).seiteLiRe(i).ax
                ptOV(i).ay = BSspr(IssBef).seiteLiRe(i).ay
                ptOV(i).ex = BSspr(IssBef).seiteLiRe(i).ex
                ptOV(i).ey = BSspr(IssBef).seiteLiRe(i).ey
            Next
            glaskoord.typ = StringTools.GetChar(BSspr(IssBef).typ(1))
            glaskoord.mpx = ptKoord(1).mpx
            glaskoord.mpy = ptKoord(1).mpy
            ' The glass line uses the centre of edge 1 and the mean radius, e.g. radii 400 and 420
            ' give 410; its endpoints are the averages of the two sides' endpoints.
            glaskoord.radius = (ptKoord(1).radius + ptKoord(2).radius) / 2
            glaskoord.ax = (ptOV(1).ax + ptOV(2).ax) / 2
            glaskoord.ay = (ptOV(1).ay + ptOV(2).ay) / 2
            glaskoord.ex = (ptOV(1).ex + ptOV(2).ex) / 2
            glaskoord.ey = (ptOV(1).ey + ptOV(2).ey) / 2
        End If
       csFehlerzeile = lOs
        Exit Function
fehler:
       Fill_B_text = "SPR_B_Einzel100"
        Fill_B_feld = eingabe.mitfeld.ToString()
       Fill_B_Automatischer_Fehlertext(Err.Description)

      SPR_B_Einzel100 = 20
      Fill_B_empty = 20
    End Function

    ''' <summary>
    ''' Places a bar between two references whose kind is chosen per end from mitfeld. The first
    ''' edge stays on its reference and the second is moved so the two lie breite(1) apart, measured
    ''' in y when ezlage.lage1 is "W" and in x otherwise. The function never assigns its result, so
    ''' it returns 0.
    ''' </summary>
    Public Function SPR_B_Einzel101(ByRef eingabe As Types.SprossenEingabe, _
                                     ByRef ptKoord() As Types.neukoord, _
                                     ByRef glaskoord As Types.neukoord _
                                     ) As Short
       Dim lOs As Integer
       lOs = csFehlerzeile
       csFehlerzeile = klModulID + 6

      Dim iSeite(2) As Short
   Dim SprIndex As Short
      Dim i As Short

      Dim richtung As String = String.Empty

      Dim vorzeichen As Short

      ' seite1 and seite2 index both BS1felds and BS1zwbld; which table is read for each end
      ' depends on mitfeld below.
      iSeite(1) = (eingabe.ezlage.seite1)
      iSeite(2) = (eingabe.ezlage.seite2)
      For i = 1 To 2
         ptKoord(i).typ = "l"

         ' End i reads two characters of mitfeld: characters 1-2 for end 1 and 3-4 for end 2. For
         ' "0300X" end 1 reads 3 and uses the innen line of BS1felds, end 2 reads 0 and uses the
         ' aufdp line of BS1zwbld.
         If StringTools.GetInt16(Mid(eingabe.mitfeld.ToString(), 1 + (i - 1) * 2, 2)) > 0 Then
               'zur Glasleiste
                ptKoord(i).ax = BS1felds(iSeite(i)).innen.ax
                ptKoord(i).ay = BS1felds(iSeite(i)).innen.ay
                ptKoord(i).ex = BS1felds(iSeite(i)).innen.ex
                ptKoord(i).ey = BS1felds(iSeite(i)).innen.ey
           If i = 1 Then
                    ' Only end 1 sets richtung; it is used below to pick the side when both edges
                    ' coincide.
                    richtung = BS1felds(iSeite(i)).kurs.ToString()
                End If
            Else
                'zum Auflagerand des Feldes
                ptKoord(i).ax = BS1zwbld(iSeite(i)).aufdp.ax
                ptKoord(i).ay = BS1zwbld(iSeite(i)).aufdp.ay
                ptKoord(i).ex = BS1zwbld(iSeite(i)).aufdp.ex
                ptKoord(i).ey = BS1zwbld(iSeite(i)).aufdp.ey
                If i = 1 Then
                    richtung = BS1zwbld(iSeite(i)).kurs.ToString()
                End If
            End If

        Next

        ' A fifth character "X" replaces the entered width by the distance between the two
        ' references, e.g. ay 100 and 160 give breite(1) = 60; eingabe is ByRef, so the caller's
        ' entry keeps that width.
        If Mid(eingabe.mitfeld.ToString(), 5, 1) = "X" Then
            'vom unteren FAlz aus
            If CStr(eingabe.ezlage.lage1) = "W" Then
                'waagerecht (von oben nach unten)
                eingabe.breite(1) = Math.Abs(ptKoord(1).ay - ptKoord(2).ay)
            Else
                'senkrecht (von links nach rechts)
                eingabe.breite(1) = Math.Abs(ptKoord(1).ax - ptKoord(2).ax)
            End If
        End If


        If CStr(eingabe.ezlage.lage1) = "W" Then
            'waagerecht (von oben nach unten)
            vorzeichen = Math.Sign(ptKoord(1).ay - ptKoord(2).ay)
            ' Equal y values give sign 0, so the side comes from richtung instead: "3" gives -1
            ' and places edge 2 at a larger y, any other value gives +1 and a smaller y.
            If vorzeichen = 0 Then
                If richtung = "3" Then
                    vorzeichen = -1
                Else
                    vorzeichen = 1
                End If
            End If
            ' Edge 2 keeps its side but is moved to exactly breite(1) from edge 1: ay1 100, ay2
            ' 160 and width 20 give sign -1 and ay2 = 100 + 20 = 120. Only y values change and ey
            ' is set equal to ay, so edge 2 becomes level even if its reference was sloped.
            ptKoord(2).ay = ptKoord(1).ay - (vorzeichen * eingabe.breite(1))
            ptKoord(2).ey = ptKoord(2).ay
        Else
            'senkrecht (von links nach rechts)
            vorzeichen = Math.Sign(ptKoord(1).ax - ptKoord(2).ax)
            ' Vertical counterpart: equal x values take the side from richtung, "1" giving +1
            ' (edge 2 at a smaller x) and any other value -1.
            If vorzeichen = 0 Then
                If richtung = "1" Then
                    vorzeichen = 1
                Else
                    vorzeichen = -1
                End If
            End If
            ' ax1 50, ax2 10 and width 15 give sign +1 and ax2 = 50 - 15 = 35; ex is set equal to
            ' ax, so edge 2 becomes vertical.
            ptKoord(2).ax = ptKoord(1).ax - (vorzeichen * eingabe.breite(1))
            ptKoord(2).ex = ptKoord(2).ax
        End If

        glaskoord.typ = "l"
        If CStr(eingabe.ezlage.lage1) = "W" Then
            'waagerecht (von oben nach unten)
            glaskoord.ax = ptKoord(1).ax
            glaskoord.ex = ptKoord(1).ex
            glaskoord.ay = (ptKoord(1).ay + ptKoord(2).ay) / 2
            glaskoord.ey = glaskoord.ay
        Else
            'senkrecht (von links nach rechts)
            glaskoord.ay = ptKoord(1).ay
            glaskoord.ey = ptKoord(1).ey
            ' Vertical case: y span of edge 1, x midway between the edges.
            glaskoord.ax = (ptKoord(1).ax + ptKoord(2).ax) / 2
            glaskoord.ex = glaskoord.ax
        End If
       csFehlerzeile = lOs
    End Function

    ''' <summary>
    ''' Vertical bar at an x taken from a measure: a field where SPR_feldseitenanz is 1 uses
    ''' SPR_B_WerteRelAbsKreis, any other SPR_WerteRelAbsSeite on ezlage.seite1. With typeingabe 70
    ''' both helpers stop once x is known, so only AxNeu is read. Edges lie half a width either
    ''' side: AxNeu 500 and breite(1) 20 give 490 and 510.
    ''' </summary>
    Public Function SPR_B_Einzel70(ByRef feldnr As Short, _
                                     ByRef eingabe As Types.SprossenEingabe, _
                                     ByRef ptKoord() As Types.neukoord, _
                                     ByRef glaskoord As Types.neukoord _
                                     ) As Short
       Dim lOs As Integer
       lOs = csFehlerzeile
       csFehlerzeile = klModulID + 8

      Dim rueckabs As Short

      Dim ausgang As Short
      Dim AxNeu As Single
      Dim AyNeu As Single

      Dim vorzeichen As Short
    '*************************************************
      SPR_B_Einzel70 = 0
      If SPR_feldseitenanz(feldnr) = 1 Then
            'Feld ist rechteckig
            rueckabs = SPR_B_WerteRelAbsKreis(feldnr, 1, eingabe, AxNeu, AyNeu)
        Else
            'Feld ist trapezförmig oder allgemein
            rueckabs = SPR_WerteRelAbsSeite(feldnr, 1, eingabe, eingabe.ezlage.seite1, AxNeu, AyNeu)
        End If
        ' A positive code from the point routine is passed straight back and no coordinates are
        ' written.
        If rueckabs > 0 Then
           SPR_B_Einzel70 = rueckabs
           csFehlerzeile = lOs
            Exit Function
        End If
        ptKoord(1).typ = "l"
      ptKoord(2).typ = "l"
      ptKoord(1).ax = AxNeu - eingabe.breite(1) / 2
      ptKoord(1).ex = ptKoord(1).ax
        ptKoord(2).ax = AxNeu + eingabe.breite(1) / 2
      ptKoord(2).ex = ptKoord(2).ax
      ' The fixed y values 0 and 100 give every edge the same vertical direction whatever the size
      ' of the field.
      ptKoord(1).ay = 0
      ptKoord(1).ey = 100
        ptKoord(2).ay = 0
      ptKoord(2).ey = 100

      'grundsätzlich: immer Intervall
      glaskoord.typ = "l"
        ' The glass line is the vertical through AxNeu itself, midway between the edges.
        glaskoord.ax = AxNeu
        glaskoord.ay = 0
        glaskoord.ex = AxNeu
        glaskoord.ey = 100
       csFehlerzeile = lOs
    End Function

    ''' <summary>
    ''' Vertical bar placed against a corner. The start x is a rebate corner from SPR_FALZ_Ecke when
    ''' the lage code is above 3, else the corner point ezlage.ecke1 in BSsprfeldseite; the lage
    ''' code then decides on which side of that x the bar lies.
    ''' </summary>
    Public Function SPR_B_Einzel71(ByRef piFeldNr As Short, _
                                  ByRef ptEingabe As Types.SprossenEingabe, _
                                  ByRef ptKoord() As Types.neukoord, _
                                  ByRef ptGlaskoord As Types.neukoord _
                                  ) As Short

       Dim lOs As Integer
       lOs = csFehlerzeile
       csFehlerzeile = klModulID + 10

      Dim iSeite As Short
      Dim shBez As Short
      Dim StAx As Single
      Dim StAy As Single
      Dim dZuschlag1 As Single
      Dim dZuschlag2 As Single

      Dim dverschieb As Single

      Dim dabstfl As Single


      Dim ausgang As Short
      ' lage1 holds the position as a character code: 1 to 3 use the plain corner, 4 and 5 the
      ' rebate corner with its allowances.
      iSeite = Asc_C(ptEingabe.ezlage.lage1)
      If iSeite > 3 Then
         Dim abf As String
         ' The first character of the field's uf text, read as a character code, is the index into
         ' BSfeldueb.
         abf = Left(BSsprfeld(piFeldNr).uf.ToString(), 1)
         Dim Falz_vorhanden As Boolean
         Dim Sprosse_vorhanden As Boolean
         Dim FalzIndex As Short
         FalzIndex = Asc_C(abf)
         ' Bit 64 of the hz code in BSfeldueb and bit 4 of the bar field's kz code are passed on
         ' as the two flags.
         Falz_vorhanden = (Asc_C(BSfeldueb(FalzIndex).hz) And 64) = 64
         Sprosse_vorhanden = (Asc_C(BSsprfeld(piFeldNr).kz) And 4) = 4
         SPR_FALZ_Ecke(Falz_vorhanden, _
                              Sprosse_vorhanden, _
                              FalzIndex, _
                              ptEingabe.ezlage.ecke1, _
                              0, 0, _
                              StAx, StAy, _
                              ausgang)
         ' dZuschlag1 and dZuschlag2 are only filled on this branch; lage codes 1 to 3 never read
         ' them.
         SPR_FALZ_Sprosse(FalzIndex, (Asc_C(BSsprfeld(piFeldNr).kz) And 4) = 4, _
                                       0, _
                                       ptEingabe.variante(1), _
                                       dZuschlag1, _
                                       dZuschlag2)
      Else
         StAx = BSsprfeldseite(ptEingabe.ezlage.ecke1).ax
         StAy = BSsprfeldseite(ptEingabe.ezlage.ecke1).ay

      End If

      ptKoord(1).typ = "l"
      ptKoord(2).typ = "l"

      ' Shift of edge 1 from the start x, with edge 2 always breite(1) further right: StAx 300 and
      ' width 20 give 280-300 for code 1, 290-310 for code 2 and 300-320 for code 3; code 4 gives
      ' 280 + dZuschlag2, code 5 gives 300 - dZuschlag1, and any other code behaves like 3.
      Select Case iSeite
          Case 1
              dverschieb = -ptEingabe.breite(1)
            Case 2
                dverschieb = -ptEingabe.breite(1) / 2
            Case 3
              dverschieb = 0
            Case 4
                dverschieb = -ptEingabe.breite(1) + dZuschlag2
            Case 5
                dverschieb = -dZuschlag1
            Case Else
                dverschieb = 0
        End Select

        ptKoord(1).ax = StAx + dverschieb
      ptKoord(1).ex = ptKoord(1).ax
        ptKoord(2).ax = ptKoord(1).ax + ptEingabe.breite(1)
      ptKoord(2).ex = ptKoord(2).ax
      ptKoord(1).ay = 0
      ptKoord(1).ey = 100
        ptKoord(2).ay = 0
      ptKoord(2).ey = 100

      'grundsätzlich: immer Intervall
      ptGlaskoord.typ = "l"
        ' The glass line is the midpoint of the two edge x values.
        ptGlaskoord.ax = (ptKoord(1).ax + ptKoord(2).ax) / 2
        ptGlaskoord.ay = 0
        ptGlaskoord.ex = ptGlaskoord.ax
        ptGlaskoord.ey = 100
       csFehlerzeile = lOs
    End Function

    ''' <summary>
    ''' Horizontal counterpart of SPR_B_Einzel70: the y comes from the same helpers, which stop once
    ''' y is known when typeingabe is 72, and edge 1 lies above: AyNeu 800 and width 20 give 810 and
    ''' 790.
    ''' </summary>
    Public Function SPR_B_Einzel72(ByRef feldnr As Short, _
                                     ByRef eingabe As Types.SprossenEingabe, _
                                     ByRef ptKoord() As Types.neukoord, _
                                     ByRef glaskoord As Types.neukoord _
                                     ) As Short
       Dim lOs As Integer
       lOs = csFehlerzeile
       csFehlerzeile = klModulID + 12

      Dim rueckabs As Short

      Dim ausgang As Short
      Dim AxNeu As Single
      Dim AyNeu As Single
        Dim vorzeichen As Short
    '*************************************************
      SPR_B_Einzel72 = 0
      If SPR_feldseitenanz(feldnr) = 1 Then
            'Feld ist rechteckig
            rueckabs = SPR_B_WerteRelAbsKreis(feldnr, 1, eingabe, AxNeu, AyNeu)
        Else
            'Feld ist trapezförmig oder allgemein
            rueckabs = SPR_WerteRelAbsSeite(feldnr, 1, eingabe, eingabe.ezlage.seite1, AxNeu, AyNeu)
        End If
        If rueckabs > 0 Then
            SPR_B_Einzel72 = rueckabs

           csFehlerzeile = lOs
            Exit Function
        End If
        ptKoord(1).typ = "l"
      ptKoord(2).typ = "l"
      ptKoord(1).ay = AyNeu + eingabe.breite(1) / 2
      ptKoord(1).ey = ptKoord(1).ay
      ptKoord(2).ay = AyNeu - eingabe.breite(1) / 2
      ptKoord(2).ey = ptKoord(2).ay
      ' x values 0 and 100 only give the horizontal direction, as the y values do in
      ' SPR_B_Einzel70.
      ptKoord(1).ax = 0
      ptKoord(1).ex = 100
        ptKoord(2).ax = 0
      ptKoord(2).ex = 100

      'grundsätzlich: immer Intervall
      glaskoord.typ = "l"
        glaskoord.ax = 0
        glaskoord.ay = AyNeu
        glaskoord.ex = 100
        glaskoord.ey = AyNeu
       csFehlerzeile = lOs
    End Function

    ''' <summary>
    ''' Horizontal counterpart of SPR_B_Einzel71: same start point and allowances, with y shifts of
    ''' the opposite sign and edge 2 always breite(1) below edge 1.
    ''' </summary>
    Public Function SPR_B_Einzel73(ByRef piFeldNr As Short, _
                                 ByRef ptEingabe As Types.SprossenEingabe, _
                                 ByRef ptKoord() As Types.neukoord, _
                                 ByRef ptGlaskoord As Types.neukoord _
                                 ) As Short
       Dim lOs As Integer
       lOs = csFehlerzeile
       csFehlerzeile = klModulID + 14


      Dim iSeite As Short
      Dim shBez As Short
      Dim StAx As Single
      Dim StAy As Single
      Dim dZuschlag1 As Single
      Dim dZuschlag2 As Single

      Dim dverschieb As Single

      Dim dabstfl As Single


      Dim ausgang As Short
      iSeite = Asc_C(ptEingabe.ezlage.lage1)
      If iSeite > 3 Then
         Dim abf As String
         abf = Left(BSsprfeld(piFeldNr).uf.ToString(), 1)
         Dim Falz_vorhanden As Boolean
         Dim Sprosse_vorhanden As Boolean
         Dim FalzIndex As Short
         FalzIndex = Asc_C(abf)
         Falz_vorhanden = (Asc_C(BSfeldueb(FalzIndex).hz) And 64) = 64
         Sprosse_vorhanden = (Asc_C(BSsprfeld(piFeldNr).kz) And 4) = 4
         SPR_FALZ_Ecke(Falz_vorhanden, _
                              Sprosse_vorhanden, _
                              FalzIndex, _
                              ptEingabe.ezlage.ecke1, _
                              0, 0, _
                              StAx, StAy, _
                              ausgang)
         SPR_FALZ_Sprosse(FalzIndex, (Asc_C(BSsprfeld(piFeldNr).kz) And 4) = 4, _
                                       0, _
                                       ptEingabe.variante(1), _
                                       dZuschlag1, _
                                       dZuschlag2)
      Else
         StAx = BSsprfeldseite(ptEingabe.ezlage.ecke1).ax
         StAy = BSsprfeldseite(ptEingabe.ezlage.ecke1).ay

      End If

      ptKoord(1).typ = "l"
      ptKoord(2).typ = "l"

      ' StAy 300 and width 20 give 320-300 for code 1, 310-290 for code 2 and 300-280 for code 3;
      ' code 4 puts edge 1 at 320 - dZuschlag2, code 5 at 300 + dZuschlag1.
      Select Case iSeite
          Case 1
              dverschieb = ptEingabe.breite(1)
            Case 2
                dverschieb = ptEingabe.breite(1) / 2
            Case 3
              dverschieb = 0
            Case 4
                dverschieb = ptEingabe.breite(1) - dZuschlag2
            Case 5
                dverschieb = dZuschlag1
            Case Else
                dverschieb = 0
        End Select

        ptKoord(1).ay = StAy + dverschieb
      ptKoord(1).ey = ptKoord(1).ay
        ptKoord(2).ay = ptKoord(1).ay - ptEingabe.breite(1)
      ptKoord(2).ey = ptKoord(2).ay
      ptKoord(1).ax = 0
      ptKoord(1).ex = 100
        ptKoord(2).ax = 0
      ptKoord(2).ex = 100

      'grundsätzlich: immer Intervall
      ptGlaskoord.typ = "l"
        ptGlaskoord.ax = 0
        ' The glass line lies at the mean y of the two edges.
        ptGlaskoord.ay = (ptKoord(1).ay + ptKoord(2).ay) / 2
        ptGlaskoord.ex = 100
        ptGlaskoord.ey = ptGlaskoord.ay
       csFehlerzeile = lOs
    End Function

    ''' <summary>
    ''' Straight bar between two corners, ecke1 (lower end) and ecke2 (upper end), each a rebate
    ''' corner when its lage code is above 3 and the plain field corner otherwise.
    ''' SPR_B_Sitzanpassen and SPR_verschiebeSeite then adjust the end points with the rebate
    ''' allowances, and the edges are the resulting line shifted by minus and plus half a width.
    ''' </summary>
    Public Function SPR_B_Einzel74(ByRef piFeldNr As Short, ByRef ptEingabe As Types.SprossenEingabe, ByRef ptKoord() As Types.neukoord, ByRef ptGlaskoord As Types.neukoord) As Short
        Dim lOs As Integer
        lOs = csFehlerzeile
       csFehlerzeile = klModulID + 16
      Dim i, istfld, EzLage1, EzLage2, wptr, iseite As Short
       Dim sRichtung As String = String.Empty
       Dim wst1x, wst1y, wst2x, wst2y, dZuschlag1, dZuschlag2, wst2nx, wst2ny, winkel(2), zx, zy, BrBeruecksUnten, BrBeruecksOben As Single
       Dim ptOriginal As New Types.echtkoord

      Dim mitursprung As Short
        'neu: wegen variablem Sprossenbegin für unteren und oberen Anschluß
        'NICHT wie bisher ü/ders FIXE MASS, sondern ü/ders Sprossenbegin

        'Feld suchen zu Falzzuschlag, falls FAlz vorhanden


        'Falz: Überstand nur im Falz (halber Sprossenbegin)
        istfld = Asc_C(Left(BSsprfeld(piFeldNr).uf.ToString(), 1))
      ' istfld is the character code of the first uf character; the rebate allowances for the two
      ' ends come back in BrBeruecksUnten and BrBeruecksOben.
      SPR_FALZ_Sprosse(istfld, _
                                  (Asc_C(BSsprfeld(piFeldNr).kz) And 4) = 4, _
                                  0, _
                                  ptEingabe.variante(1), _
                                  BrBeruecksUnten, _
                                  BrBeruecksOben)

        'erst mal alle Zuschläge inkl. halber Holzbreite (Holzbreite: Durchmesser)
        'in die Ecken für beide Anschlüsse
        'LAGE1 unten
        EzLage1 = Asc_C(ptEingabe.ezlage.lage1)
        ' Both ends choose their point independently: lage1 decides for ecke1 and lage2 for ecke2.
        If EzLage1 > 3 Then
           SPR_FALZ_Ecke((Asc_C(BSfeldueb(istfld).hz) And 64) = 64, (Asc_C(BSsprfeld(piFeldNr).kz) And 4) = 4, _
                                    istfld, ptEingabe.ezlage.ecke1, 0, 0, wst1x, wst1y, mitursprung)
        Else
            wst1x = BSsprfeldseite(ptEingabe.ezlage.ecke1).ax
            wst1y = BSsprfeldseite(ptEingabe.ezlage.ecke1).ay
        End If
        'LAGE2 oben
        EzLage2 = Asc_C(ptEingabe.ezlage.lage2)
        If EzLage2 > 3 Then
            SPR_FALZ_Ecke((Asc_C(BSfeldueb(istfld).hz) And 64) = 64, (Asc_C(BSsprfeld(piFeldNr).kz) And 4) = 4, _
                                istfld, ptEingabe.ezlage.ecke2, 0, 0, wst2x, wst2y, mitursprung)
        Else
            wst2x = BSsprfeldseite(ptEingabe.ezlage.ecke2).ax
            wst2y = BSsprfeldseite(ptEingabe.ezlage.ecke2).ay

        End If


        'jetzt Sitz anpassen
        'Glasleistenkorrektur
        SPR_B_Sitzanpassen(ptEingabe.breite(1), BrBeruecksUnten, BrBeruecksOben, _
                                      EzLage1, EzLage2, _
                                      wst1x, wst1y, wst2x, wst2y)

        ' The first argument uses integer division, so breite(1) 25 passes 12 while the edge
        ' offsets below use 12.5; SPR_B_Sitzanpassen has already been called with the same end
        ' points.
        SPR_verschiebeSeite(ptEingabe.breite(1) \ 2, _
                                      BrBeruecksUnten, BrBeruecksOben, _
                                      EzLage1, _
                                      wst1x, wst1y, wst2x, wst2y)

      ptKoord(1).typ = "l"
      ptKoord(2).typ = "l"
        ' Offsets of minus and plus half a width, e.g. -10 and +10 for width 20.
        winkel(1) = -ptEingabe.breite(1) / 2
        winkel(2) = ptEingabe.breite(1) / 2
        ptOriginal.ax = wst1x
        ptOriginal.ay = wst1y
        ptOriginal.ex = wst2x
        ptOriginal.ey = wst2y
        ' The direction code of the end-to-end line tells ParallelPunkt which side is which; the
        ' same shift is added to both ends, so each edge is parallel to the corner line.
        sRichtung = CStr(Richtung(wst1x, wst1y, wst2x, wst2y, 0))
        For i = 1 To 2
            'ParallelPunkt rechts und links
           ParallelPunkt(sRichtung, _
                        ptOriginal, _
                        winkel(i), _
                        wst2nx, _
                        wst2ny, _
                        False)

            ptKoord(i).ax = wst1x + wst2nx
            ptKoord(i).ay = wst1y + wst2ny
            ptKoord(i).ex = wst2x + wst2nx
            ptKoord(i).ey = wst2y + wst2ny
        Next
        ptGlaskoord.typ = "l"
        ' The glass line joins the midpoints of the edges' start points and end points.
        ptGlaskoord.ax = (ptKoord(1).ax + ptKoord(2).ax) / 2
        ptGlaskoord.ay = (ptKoord(1).ay + ptKoord(2).ay) / 2
        ptGlaskoord.ex = (ptKoord(1).ex + ptKoord(2).ex) / 2
        ptGlaskoord.ey = (ptKoord(1).ey + ptKoord(2).ey) / 2
       csFehlerzeile = lOs
    End Function

    ''' <summary>
    ''' Straight bar that starts at a corner and runs at a set angle, taken either from an existing
    ''' bar (ezlage.vonseite &gt; 0) or as degrees from mass(3). The start point is the rebate or
    ''' plain corner of ecke1; a second point 100 units away fixes the direction, and the lage code
    ''' places the edges against that base line.
    ''' </summary>
    Public Function SPR_B_Einzel75(ByRef piFeldNr As Short, ByRef ptEingabe As Types.SprossenEingabe, ByRef ptKoord() As Types.neukoord, ByRef ptGlaskoord As Types.neukoord) As Short
      Dim lOs As Integer
      lOs = csFehlerzeile
      csFehlerzeile = klModulID + 18
      Dim i, istfld, EzLage1, wptr As Short
      Dim wst1x, wst1y, wst2x, wst2y, wnx, wny, dZuschlag1, dZuschlag2, winkel(3), zx, zy, BrBeruecksUnten, BrBeruecksOben, sta, sin, stb, sin0, aStegangle As Single
      Dim sRichtung As String = String.Empty

      Dim ptOriginal As New Types.echtkoord

      Dim mitursprung As Short

        'neu: wegen variablem Sprossenbegin für unteren und oberen Anschluß
        'NICHT wie bisher ü/ders FIXE MAß, sondern ü/ders Sprossenbegin

        'Falzzuschlag vorhanden:

      If ptEingabe.ezlage.vonseite > 0 Then
            'Sprosse 1

            'Steg von bestehender Sprosse
            wst1x = BSsprfeldseite(ptEingabe.ezlage.vonseite).ax
            wst1y = BSsprfeldseite(ptEingabe.ezlage.vonseite).ay
            'Sprosse 2
            wptr = BSsprfeldseite(ptEingabe.ezlage.vonseite).wptr
            ' The successor side (wptr) gives the second point of the existing bar; wst1x and
            ' wst1y only serve this angle and are replaced by the corner point below.
            wnx = BSsprfeldseite(wptr).ax
            wny = BSsprfeldseite(wptr).ay
            ' The angle is taken between a horizontal line from the first point and the line to
            ' the second point.
            aStegangle = ALLG_Winkel("O", wst1x, wst1y, wst1x + 100, wst1y, _
                                        wnx, wny, 3.141593)
        Else
            'an der 1. Sprosse wird mit einer absoluten Zahl angeschlossen.
            'mass(3) = Winkel
            aStegangle = StringTools.Val(Trim(ptEingabe.mass(3).ToString()))
        End If

        'Falz: Überstand nur im Falz (halber Sprossenbegin)
        istfld = Asc_C(Left(BSsprfeld(piFeldNr).uf.ToString(), 1))
      SPR_FALZ_Sprosse(istfld, _
                                  (Asc_C(BSsprfeld(piFeldNr).kz) And 4) = 4, _
                                  0, _
                                  ptEingabe.variante(1), _
                                  dZuschlag1, _
                                  dZuschlag2)

        'erst mal alle Zuschläge inkl. halber Holzbreite (Holzbreite: Durchmesser)
        'in die Ecken für UNTEREN Anschluß

        EzLage1 = Asc_C(ptEingabe.ezlage.lage1)
        ' From here wst1x and wst1y hold the start corner of the new bar.
        If EzLage1 > 3 Then
           SPR_FALZ_Ecke((Asc_C(BSfeldueb(istfld).hz) And 64) = 64, (Asc_C(BSsprfeld(piFeldNr).kz) And 4) = 4, _
                                    istfld, ptEingabe.ezlage.ecke1, 0, 0, wst1x, wst1y, mitursprung)
        Else
            wst1x = BSsprfeldseite(ptEingabe.ezlage.ecke1).ax
            wst1y = BSsprfeldseite(ptEingabe.ezlage.ecke1).ay
        End If

        'absoluten Kurs ermitteln (waagerecht, senkrecht, diagonal)
        If aStegangle = 90 Or aStegangle = 270 Then
            'senkrecht
            wnx = wst1x
            ' The angle is compared exactly, so 90 or 270 gives a point 100 above the start and 0
            ' or 180 a point 100 to the right; 89.9 takes the diagonal path.
            wny = wst1y + 100
        ElseIf aStegangle = 0 Or aStegangle = 180 Then
            'waagerecht
            wnx = wst1x + 100
            wny = wst1y
        Else
            'diagonal - wird nur unmittelbar zu einer Sprosse möglich sein
            sta = Math.Tan(aStegangle / 180 * 3.141593)
            ' Diagonal: slope tan(angle) and intercept through the start, so 45 degrees from (0,0)
            ' gives (100,100). The second point is always to the right, so 135 and 315 degrees
            ' give the same point (100,-100).
            stb = wst1y - sta * wst1x
            wnx = wst1x + 100
            wny = sta * wnx + stb
        End If
      ptKoord(1).typ = "l"
      ptKoord(2).typ = "l"
        'zentrier- bzw. randgenaue Lage:
        'aber auch die halbe Sprossenbreite berücksichtigen
        Select Case EzLage1
            ' Offsets of the two edges from the base line; their difference is always breite(1),
            ' e.g. code 4 gives -(b - dZuschlag2) and dZuschlag2. Width 20: code 1 gives -20 and
            ' 0, code 2 gives -10 and 10, code 3 gives 0 and 20. A code outside 1 to 5 leaves both
            ' at 0 and the edges on the base line.
            Case 1
                winkel(1) = -ptEingabe.breite(1)
                winkel(2) = 0
            Case 2
                winkel(1) = -ptEingabe.breite(1) / 2
                winkel(2) = ptEingabe.breite(1) / 2
            Case 3
                winkel(1) = 0
                winkel(2) = ptEingabe.breite(1)
            Case 4
                winkel(1) = -(ptEingabe.breite(1) - dZuschlag2)
                winkel(2) = dZuschlag2
            Case 5
                winkel(1) = -dZuschlag1
                winkel(2) = ptEingabe.breite(1) - dZuschlag1
        End Select

        'Parallelpunkt für alle 4 Punkte der beiden Linien (zwei und zwei)

        'ursprungPunkt als echtkoord
        ptOriginal.ax = wst1x
        ptOriginal.ay = wst1y
        'zweiter Punkt des Ursprungs als echtkoord
        ptOriginal.ex = wnx
        ptOriginal.ey = wny
        'Richtung für Parallelpunkt feststellen
        sRichtung = CStr(Richtung(wst1x, wst1y, wnx, wny, 0))
        For i = 1 To 2
            ' The shift is reset on each pass, so a zero offset leaves that edge exactly on the
            ' base line without calling ParallelPunkt.
            sin = 0
            sin0 = 0

            'ParallelPunkt rechts und links
            If winkel(i) <> 0 Then
               ParallelPunkt(sRichtung, _
                             ptOriginal, _
                             winkel(i), _
                             sin, _
                             sin0, _
                             False)
            End If
            ptKoord(i).ax = wst1x + sin
            ptKoord(i).ay = wst1y + sin0
            ptKoord(i).ex = wnx + sin
            ptKoord(i).ey = wny + sin0
        Next
        ptGlaskoord.typ = "l"
        ' The glass line lies midway between the edges, endpoint by endpoint.
        ptGlaskoord.ax = (ptKoord(1).ax + ptKoord(2).ax) / 2
        ptGlaskoord.ay = (ptKoord(1).ay + ptKoord(2).ay) / 2
        ptGlaskoord.ex = (ptKoord(1).ex + ptKoord(2).ex) / 2
        ptGlaskoord.ey = (ptKoord(1).ey + ptKoord(2).ey) / 2
       csFehlerzeile = lOs
    End Function

    ''' <summary>
    ''' Bar from a corner to a point measured on side seite1. At the corner the edges sit according
    ''' to the lage code; at the far end they are always centred on the point, so the bar turns to
    ''' meet the point while both ends keep a spacing of breite(1).
    ''' </summary>
    Public Function SPR_B_Einzel76(ByRef piFeldNr As Short, ByRef ptEingabe As Types.SprossenEingabe, ByRef ptKoord() As Types.neukoord, ByRef ptGlaskoord As Types.neukoord) As Short
      Dim lOs As Integer
      lOs = csFehlerzeile
      csFehlerzeile = klModulID + 20
      Dim i, istfld, EzLage1, wptr As Short
      Dim rueckabs As Short
      Dim wst1x, wst1y, wst2x, wst2y, wnx, wny, dZuschlag1, dZuschlag2, winkel(2), zx, zy, BrBeruecksUnten, BrBeruecksOben, sta, sin, stb, sin0, stb0, aStegangle As Single
      Dim EzlageVondSeite1 As Short
      Dim ptOriginal As New Types.echtkoord
      Dim sRichtung As String = String.Empty
      Dim wink(2) As Single


      Dim mitursprung As Short


        'neu: wegen variablem Sprossenbegin für unteren und oberen Anschluß
        'NICHT wie bisher ü/ders FIXE MAß, sondern ü/ders Sprossenbegin

        'bis hier ist die erste Wand erfaßt
        SPR_B_Einzel76 = 0
        ' The far end comes first: wnx and wny become the point on seite1, and any error code
        ' returns before other work.
        rueckabs = SPR_WerteRelAbsSeite(piFeldNr, 1, ptEingabe, ptEingabe.ezlage.seite1, wnx, wny)
      If rueckabs > 0 Then
           SPR_B_Einzel76 = rueckabs
          csFehlerzeile = lOs
            Exit Function
        End If
        'Falz: Überstand nur im Falz (halber Sprossenbegin)
        istfld = Asc_C(Left(BSsprfeld(piFeldNr).uf.ToString(), 1))
      SPR_FALZ_Sprosse(istfld, _
                                  (Asc_C(BSsprfeld(piFeldNr).kz) And 4) = 4, _
                                  0, _
                                  ptEingabe.variante(1), _
                                  dZuschlag1, _
                                  dZuschlag2)

        'erst mal alle Zuschläge inkl. halber Holzbreite (Holzbreite: Durchmesser)
        'in die Ecken für UNTEREN Anschluß

        EzLage1 = Asc_C(ptEingabe.ezlage.lage1)
        ' Start corner: rebate corner for lage codes above 3, plain corner of ecke1 otherwise.
        If EzLage1 > 3 Then
            SPR_FALZ_Ecke((Asc_C(BSfeldueb(istfld).hz) And 64) = 64, (Asc_C(BSsprfeld(piFeldNr).kz) And 4) = 4, _
                                     istfld, ptEingabe.ezlage.ecke1, 0, 0, wst1x, wst1y, mitursprung)

        Else
            wst1x = BSsprfeldseite(ptEingabe.ezlage.ecke1).ax
            wst1y = BSsprfeldseite(ptEingabe.ezlage.ecke1).ay
        End If
        'Sprossen nicht als richtung sondern X,Y berechnen

      ptKoord(1).typ = "l"
      ptKoord(2).typ = "l"

        'lage entharen positiver winkel (gegen den uhrzeiger)
        SPR_B_lagekorrigieren(piFeldNr, ptEingabe.ezlage.ecke1, EzLage1)
        '-90 -> 1; -45 -> 2; 0 -> 3; 45 -> 4; 90 -> 5
        wink(1) = ptEingabe.breite(1) / 2
        wink(2) = -ptEingabe.breite(1) / 2

        ' Start offsets have the opposite signs to SPR_B_Einzel75. Width 20: code 1 gives 20 and
        ' 0, code 3 gives 0 and -20, while the far end gives 10 and -10. Code 2 gives -10 and 10
        ' at the start and flips the far-end offsets to -10 and 10, so edge 1 stays on the same
        ' side at both ends.
        Select Case EzLage1
            Case 1
                winkel(1) = ptEingabe.breite(1)
                winkel(2) = 0
            Case 2
                winkel(1) = -ptEingabe.breite(1) / 2
                winkel(2) = ptEingabe.breite(1) / 2
                wink(1) = -wink(1)
                wink(2) = -wink(2)
            Case 3
                winkel(1) = 0
                winkel(2) = -ptEingabe.breite(1)
            Case 4
                winkel(1) = ptEingabe.breite(1) - dZuschlag2
                winkel(2) = -dZuschlag2
            Case 5
                winkel(1) = dZuschlag1
                winkel(2) = -(ptEingabe.breite(1) - dZuschlag1)
        End Select

        'ursprungPunkt als echtkoord
        ptOriginal.ax = wst1x
        ptOriginal.ay = wst1y
        'zweiter Punkt des Ursprungs als echtkoord
        ptOriginal.ex = wnx
        ptOriginal.ey = wny
        'Richtung für Parallelpunkt feststellen
        sRichtung = CStr(Richtung(wst1x, wst1y, wnx, wny, 0))
        For i = 1 To 2
            sin = 0
            sin0 = 0
            stb = 0
            stb0 = 0
            'ParallelPunkt rechts und links
            If winkel(i) <> 0 Then
               ParallelPunkt(sRichtung, _
                            ptOriginal, _
                            winkel(i), _
                            sin, _
                            sin0, _
                            False)
            End If
            ' The far end gets its own shift from wink(i), so the start and end of one edge may
            ' move by different vectors.
            If wink(i) <> 0 Then
               ParallelPunkt(sRichtung, _
                            ptOriginal, _
                            wink(i), _
                            stb, _
                            stb0, _
                            False)

            End If
            ' The start uses the lage-based shift, the end the centred shift.
            ptKoord(i).ax = wst1x + sin
            ptKoord(i).ay = wst1y + sin0
            ptKoord(i).ex = wnx + stb
            ptKoord(i).ey = wny + stb0
        Next
        ptGlaskoord.typ = "l"
        ptGlaskoord.ax = (ptKoord(1).ax + ptKoord(2).ax) / 2
        ptGlaskoord.ay = (ptKoord(1).ay + ptKoord(2).ay) / 2
        ptGlaskoord.ex = (ptKoord(1).ex + ptKoord(2).ex) / 2
        ptGlaskoord.ey = (ptKoord(1).ey + ptKoord(2).ey) / 2
       csFehlerzeile = lOs
    End Function

    ''' <summary>
    ''' Straight bar through a point given by a measure, at an angle from an existing bar or from
    ''' mass(3) in degrees. The edges are the line through that point shifted by half a width to
    ''' each side, and the glass line is that base line itself.
    ''' </summary>
    Public Function SPR_B_Einzel77(ByRef feldnr As Short, ByRef eingabe As Types.SprossenEingabe, ByRef ptKoord() As Types.neukoord, ByRef glaskoord As Types.neukoord) As Short
        Dim lOs As Integer
        lOs = csFehlerzeile
       csFehlerzeile = klModulID + 22
      Dim rueckabs, wptr, i As Short
      Dim wst1x, wst1y, wst2x, wst2y, wnx, wny, zx, zy, steigg, schnitt As Single
       Dim winkel(2) As Single
       Dim sRichtung As String = String.Empty
       Dim ptOriginal As New Types.echtkoord
      Dim aStegangle As Single

        'Steg von bestehender Sprosse
        If eingabe.ezlage.vonseite > 0 Then

            wst1x = BSsprfeldseite(eingabe.ezlage.vonseite).ax
            wst1y = BSsprfeldseite(eingabe.ezlage.vonseite).ay

            'Sprosse 2
            wptr = BSsprfeldseite(eingabe.ezlage.vonseite).wptr
            wnx = BSsprfeldseite(wptr).ax
            wny = BSsprfeldseite(wptr).ay

            ' With an existing bar the angle is read from its start and successor point; the start
            ' values are then replaced by the measured point below.
            aStegangle = ALLG_Winkel("O", wst1x, wst1y, wst1x + 100, wst1y, _
                                        wnx, wny, 3.141593)

        Else
            'mass(3) = Winkel
            aStegangle = StringTools.Val(Trim(eingabe.mass(3).ToString()))
        End If


        ' Point from the circle routine or the side routine, chosen as in SPR_B_Einzel70; a
        ' positive code returns at once.
        If SPR_feldseitenanz(feldnr) = 1 Then
            'Feld ist rechteckig
            rueckabs = SPR_B_WerteRelAbsKreis(feldnr, 1, eingabe, wst1x, wst1y)
        Else
            'Feld ist trapezförmig oder allgemein
            rueckabs = SPR_WerteRelAbsSeite(feldnr, 1, eingabe, eingabe.ezlage.seite1, wst1x, wst1y)
        End If
        If rueckabs > 0 Then
            SPR_B_Einzel77 = rueckabs

           csFehlerzeile = lOs
            Exit Function
        End If

        'absoluten Kurs ermitteln (waagerecht, senkrecht, diagonal)
        If aStegangle = 90 Or aStegangle = 270 Then
            'senkrecht
            wnx = wst1x
            ' Exact comparisons: 90 or 270 give a vertical helper point 100 above, 0 or 180 a
            ' horizontal one 100 to the right.
            wny = wst1y + 100
        ElseIf aStegangle = 0 Or aStegangle = 180 Then
            'waagerecht
            wnx = wst1x + 100
            wny = wst1y
        Else
            'diagonal - wird nur unmittelbar zu einer Sprosse möglich sein
            steigg = Math.Tan(aStegangle / 180 * 3.141593)
            ' Other angles use slope and intercept: 30 degrees from (200,100) gives a slope near
            ' 0.577 and a second point near (300,157.7).
            schnitt = wst1y - steigg * wst1x
            wnx = wst1x + 100
            wny = steigg * wnx + schnitt

        End If

      ptKoord(1).typ = "l"
      ptKoord(2).typ = "l"
      ' Offsets of minus and plus half a width around the base line.
      winkel(1) = -eingabe.breite(1) / 2
      winkel(2) = eingabe.breite(1) / 2

        ptOriginal.ax = wst1x
        ptOriginal.ay = wst1y
        ptOriginal.ex = wnx
        ptOriginal.ey = wny


        sRichtung = CStr(Richtung(wst1x, wst1y, wnx, wny, 0))

        For i = 1 To 2
            'ParallelPunkt rechts und links
           ParallelPunkt(sRichtung, _
                         ptOriginal, _
                         winkel(i), _
                         zx, _
                         zy, _
                         False)

            ptKoord(i).ax = wst1x + zx
            ptKoord(i).ay = wst1y + zy
            ptKoord(i).ex = wnx + zx
            ptKoord(i).ey = wny + zy
        Next

        glaskoord.typ = "l"
        ' Unlike SPR_B_Einzel74, the glass line is the base line through the point rather than an
        ' average of the edges.
        glaskoord.ax = wst1x
        glaskoord.ay = wst1y
        glaskoord.ex = wnx
        glaskoord.ey = wny
       csFehlerzeile = lOs
    End Function

    ''' <summary>
    ''' Straight bar between two measured points, one on seite1 from mass(1) and one on seite2 from
    ''' mass(2), each found with the circle or the side routine. Edges lie half a width either side
    ''' of the line joining them, and the glass line is that line.
    ''' </summary>
    Public Function SPR_B_Einzel78(ByRef feldnr As Short, ByRef eingabe As Types.SprossenEingabe, ByRef ptKoord() As Types.neukoord, ByRef glaskoord As Types.neukoord) As Short
        Dim lOs As Integer
        lOs = csFehlerzeile
       csFehlerzeile = klModulID + 24


      Dim rueckabs As Short
        Dim i As Short
        Dim w1ax As Single
        Dim w1ay As Single
        Dim w2ax As Single
        Dim w2ay As Single

      Dim zx As Single
        Dim zy As Single


        Dim sRichtung As String = String.Empty
        Dim winkel(2) As Single
        Dim ptOriginal As New Types.echtkoord


      SPR_B_Einzel78 = 0
        If SPR_feldseitenanz(feldnr) = 1 Then
            'Feld ist rechteckig
            rueckabs = SPR_B_WerteRelAbsKreis(feldnr, 1, eingabe, w1ax, w1ay)
        Else
            'Feld ist trapezförmig oder allgemein
            rueckabs = SPR_WerteRelAbsSeite(feldnr, 1, eingabe, eingabe.ezlage.seite1, w1ax, w1ay)
        End If
        If rueckabs > 0 Then
           SPR_B_Einzel78 = rueckabs
          csFehlerzeile = lOs
            Exit Function
        End If

        ' Second point; a positive code from either lookup is returned unchanged.
        If SPR_feldseitenanz(feldnr) = 1 Then
            'Feld ist rechteckig
            rueckabs = SPR_B_WerteRelAbsKreis(feldnr, 2, eingabe, w2ax, w2ay)
        Else
            'Feld ist trapezförmig oder allgemein
            rueckabs = SPR_WerteRelAbsSeite(feldnr, 2, eingabe, eingabe.ezlage.seite2, w2ax, w2ay)
        End If
        If rueckabs > 0 Then
           SPR_B_Einzel78 = rueckabs
          csFehlerzeile = lOs
            Exit Function
        End If

      ptKoord(1).typ = "l"
      ptKoord(2).typ = "l"
        winkel(1) = -eingabe.breite(1) / 2
        winkel(2) = eingabe.breite(1) / 2

        ptOriginal.ax = w1ax
        ptOriginal.ay = w1ay
        ptOriginal.ex = w2ax
        ptOriginal.ey = w2ay

        ' The direction code is turned by 4 steps modulo 8 before ParallelPunkt, e.g. 2 becomes 6
        ' and 6 becomes 2, so the offset sides are taken for the reversed line.
        sRichtung = CStr((CShort(Richtung(w1ax, w1ay, w2ax, w2ay, 0)) + 4) Mod 8)
        For i = 1 To 2
            'ParallelPunkt rechts und links
            ParallelPunkt(sRichtung, _
                                          ptOriginal, _
                                          winkel(i), _
                                          zx, _
                                          zy, _
                                          False)

            ptKoord(i).ax = w1ax + zx
            ptKoord(i).ay = w1ay + zy
            ptKoord(i).ex = w2ax + zx
            ptKoord(i).ey = w2ay + zy
        Next


        glaskoord.typ = "l"
        glaskoord.ax = w1ax
        glaskoord.ay = w1ay
        glaskoord.ex = w2ax
        glaskoord.ey = w2ay
       csFehlerzeile = lOs
    End Function

    ''' <summary>
    ''' Arc bar between two corners. The arc comes either from a rise in mass(3) or, when mass(3)
    ''' starts with "-", from the centre of the arc on side ezlage.vonseite. The pair of lage codes
    ''' fixes where the edges lie relative to that arc, and ezlage.stich decides whether edge 2 is
    ''' inside or outside edge 1.
    ''' </summary>
    Public Function SPR_B_Einzel90(ByRef piFeldNr As Short, ByRef ptEingabe As Types.SprossenEingabe, ByRef ptKoord() As Types.neukoord, ByRef ptGlaskoord As Types.neukoord, ByRef ptVorgabe As Types.echtkoord) As Short
        Dim lOs As Integer
        lOs = csFehlerzeile
       csFehlerzeile = klModulID + 26
      Dim idx, iz1, istfld, EzLage1, EzLage2, wptrb As Short

       Dim rad As Single
       Dim richtg As Short
       Dim bogenart As String = String.Empty
       Dim bogenwert As Single


       Dim mitursprung As Short

      Dim wst1x, wst1y, wst2x, wst2y, urwinkel, urradius, zx, zy As Single
      Dim dZuschlag1, dZuschlag2 As Single
       Dim KeControl As Boolean

        'hier wird nur ein Bogen als Feld bewertet!!!!

      SPR_B_Einzel90 = 0
      ' Without a leading "-" the rise is parsed with kind "S", so zero is refused and a fraction
      ' is flagged in KeControl. With "-" the vonseite side must carry an arc pointer, else error
      ' 63; on that path iz1 stays 0 and no rise is read.
      If Left(ptEingabe.mass(3).ToString(), 1) <> "-" Then
            Call SPR_B_EingabeAuswerten("S", RTrim(ptEingabe.mass(3).ToString()), KeControl, bogenwert, iz1)
        ElseIf BSsprfeldseite(ptEingabe.ezlage.vonseite).ptr = 0 Then
            SPR_B_Einzel90 = 63
           csFehlerzeile = lOs
            Exit Function
        End If
        ' A parse error code is returned and nothing is computed.
        If iz1 > 0 Then
           SPR_B_Einzel90 = iz1
            csFehlerzeile = lOs
        Else
            istfld = Asc_C(Left(BSsprfeld(piFeldNr).uf.ToString(), 1))
            SPR_FALZ_Sprosse(istfld, _
                                        (Asc_C(BSsprfeld(piFeldNr).kz) And 4) = 4, _
                                        0, _
                                        ptEingabe.variante(1), _
                                        dZuschlag1, _
                                        dZuschlag2)
            'erst mal alle Zuschläge inkl. halber Holzbreite (Holzbreite: Durchmesser)
            'in die Ecken für beide Anschlüsse
            EzLage1 = Asc_C(ptEingabe.ezlage.lage1)
            EzLage2 = Asc_C(ptEingabe.ezlage.lage2)

            'jetzt die Sprossenlage Verschieben, falls Ezlagen >3 (bei Gfs auf Falz nur immer 2!)
            idx = 10 * EzLage1 + EzLage2
            ' Allowed lage pairs are 13, 22, 31, 45 and 54, built as 10 * lage1 + lage2; lage1 4
            ' with lage2 5 gives 45, while 12 or 44 give error 33.
            Select Case idx
                Case 13, 22, 31, 45, 54 ' 13,22,31 passen auch für Falz!
                Case Else
                    SPR_B_Einzel90 = 33
                   csFehlerzeile = lOs
                    Exit Function
            End Select

            If EzLage1 > 3 Then
               SPR_FALZ_Ecke(Asc_C(BSfeldueb(istfld).hz) And 64, (Asc_C(BSsprfeld(piFeldNr).kz) And 4) = 4, _
                                        istfld, ptEingabe.ezlage.ecke1, 0, 0, wst1x, wst1y, iz1)

            Else
                wst1x = BSsprfeldseite(ptEingabe.ezlage.ecke1).ax
                wst1y = BSsprfeldseite(ptEingabe.ezlage.ecke1).ay
            End If
            If EzLage2 > 3 Then
               SPR_FALZ_Ecke((Asc_C(BSfeldueb(istfld).hz) And 64) = 64, (Asc_C(BSsprfeld(piFeldNr).kz) And 4) = 4, _
                                        istfld, ptEingabe.ezlage.ecke2, 0, 0, wst2x, wst2y, iz1)

            Else
                wst2x = BSsprfeldseite(ptEingabe.ezlage.ecke2).ax
                wst2y = BSsprfeldseite(ptEingabe.ezlage.ecke2).ay

            End If

            'Radiusangabe ergänzend, alte Werte vorhanden:
            ptVorgabe.ax = wst1x
            ' ptVorgabe keeps the chord end points for the caller and for edge 1.
            ptVorgabe.ay = wst1y
            ptVorgabe.ex = wst2x
            ptVorgabe.ey = wst2y
            ' A fractional rise is relative to the chord: chord 1000 and "1/10" give a rise of
            ' 100. A result of 0 or less gives error 54.
            If KeControl = True Then
                bogenwert = AbstandAnachB(ptVorgabe.ax, ptVorgabe.ay, ptVorgabe.ex, ptVorgabe.ey) * bogenwert
                If bogenwert <= 0 Then
                    SPR_B_Einzel90 = 54
                   csFehlerzeile = lOs
                    Exit Function
                End If
            End If

            If Left(ptEingabe.mass(3).ToString(), 1) = "-" Then
                ' Concentric case: the centre of the referenced arc is taken and the radius is the
                ' distance from corner 1 to it; SPR_B_KreisausStich keeps these because mass(3)
                ' starts with "-" and the radius is positive.
                wptrb = BSsprfeldseite(ptEingabe.ezlage.vonseite).ptr
                zx = BSbogen(wptrb).mpx
                zy = BSbogen(wptrb).mpy
                urradius = AbstandAnachB(wst1x, wst1y, zx, zy)
                richtg = Richtung(wst1x, wst1y, wst2x, wst2y, 0).GetDiagonal()
                Call SPR_B_KreisausStich(piFeldNr, ptEingabe, _
                    wst1x, wst1y, wst2x, wst2y, bogenwert, _
                    zx, zy, urradius, richtg, 0)
            Else
                ' Rise case: urradius is still 0, so SPR_B_KreisausStich computes centre, radius
                ' and direction from the chord and the rise.
                Call SPR_B_KreisausStich(piFeldNr, ptEingabe, _
                    wst1x, wst1y, wst2x, wst2y, bogenwert, _
                    zx, zy, urradius, richtg, 0)
            End If

            ' Both edges and the glass line share one centre; only the radii differ.
            ptKoord(1).mpx = zx
            ptKoord(2).mpx = zx
            ptKoord(1).mpy = zy
            ptKoord(2).mpy = zy

            ' Only edge 1 receives the direction code and the chord end points; edge 2 gets
            ' neither here.
            ptKoord(1).urrichtung = richtg
            ptKoord(1).ax = ptVorgabe.ax
            ptKoord(1).ay = ptVorgabe.ay
            ptKoord(1).ex = ptVorgabe.ex
            ptKoord(1).ey = ptVorgabe.ey

            ptGlaskoord.mpx = zx
            ptGlaskoord.mpy = zy

            richtg = Richtung(wst1x, wst1y, wst2x, wst2y, 0)
            If richtg > 4 Or richtg = 0 Then
                Swap(EzLage1, EzLage2)
            End If
            ' stich "L" makes both edges type "i" with edge 2 one width inside edge 1; otherwise
            ' type "a" with edge 2 one width outside. With urradius 500 and width 20 under "L":
            ' pair 13 gives 500/480, 22 gives 510/490, 31 gives 520/500.
            If CStr(ptEingabe.ezlage.stich) = "L" Then
                ptKoord(1).typ = "i"
                ptKoord(2).typ = "i"

                Select Case idx
                    Case 13
                        ptKoord(1).radius = urradius
                    Case 22
                        ' Pair 22 also writes character code 2 back into lage1 and lage2 of the
                        ' caller's entry.
                        ptEingabe.ezlage.lage1 = StringTools.Chr(2)
                        ptEingabe.ezlage.lage2 = StringTools.Chr(2)
                        ptKoord(1).radius = urradius + ptEingabe.breite(1) / 2
                    Case 31
                        ptKoord(1).radius = urradius + ptEingabe.breite(1)
                    Case 45
                        ptKoord(1).radius = urradius + dZuschlag2
                    Case 54
                        ptKoord(1).radius = urradius + ptEingabe.breite(1) - dZuschlag1
                End Select
                ptKoord(2).radius = ptKoord(1).radius - ptEingabe.breite(1)

            Else
                ' Other stich values mirror the radii: with urradius 500 and width 20, pair 13
                ' gives 500/520, 22 gives 490/510, 31 gives 480/500.
                ptKoord(1).typ = "a"
                ptKoord(2).typ = "a"

                Select Case idx
                    Case 13
                        ptKoord(1).radius = urradius
                    Case 22
                        ptEingabe.ezlage.lage1 = StringTools.Chr(2)
                        ptEingabe.ezlage.lage2 = StringTools.Chr(2)
                        ptKoord(1).radius = urradius - ptEingabe.breite(1) / 2
                    Case 31
                        ptKoord(1).radius = urradius - ptEingabe.breite(1)
                    Case 45
                        ptKoord(1).radius = urradius - dZuschlag2
                    Case 54
                        ptKoord(1).radius = urradius - ptEingabe.breite(1) + dZuschlag1
                End Select
                ptKoord(2).radius = ptKoord(1).radius + ptEingabe.breite(1)

            End If
            ptGlaskoord.typ = ptKoord(1).typ
            ptGlaskoord.urrichtung = ptKoord(1).urrichtung
            ' The glass arc uses the mean of the two edge radii, e.g. 510 and 490 give 500.
            ptGlaskoord.radius = (ptKoord(1).radius + ptKoord(2).radius) / 2
        End If
       csFehlerzeile = lOs
    End Function

    ''' <summary>
    ''' Arc bar from corner ecke1 to a point measured on side seite1. The arc comes from a rise in
    ''' mass(3) or from the arc of side vonseite, as in SPR_B_Einzel90, and the single lage1 code
    ''' places the edges against it, with the sign of each step taken from ezlage.stich.
    ''' </summary>
    Public Function SPR_B_Einzel91(ByRef piFeldNr As Short, ByRef ptEingabe As Types.SprossenEingabe, ByRef ptKoord() As Types.neukoord, ByRef ptGlaskoord As Types.neukoord, ByRef ptVorgabe As Types.echtkoord) As Short

        Dim lOs As Integer
        lOs = csFehlerzeile
       csFehlerzeile = klModulID + 28
      Dim iz1, istfld, EzLage1, EzLage2, stianpassg As Short
      Dim KeControl As Boolean

       Dim urradius As Single
       Dim iRichtung As Short

      Dim wst1x, wst1y, wst2x, wst2y, urwinkel As Single
      Dim dZuschlag1, dZuschlag2, stegbreite, zx, zy As Single
       Dim bogenart As String = String.Empty

        'hier wird nur ein Bogen als Feld bewertet!

      SPR_B_Einzel91 = 0
      ' Same rise parsing as SPR_B_Einzel90, here into stegbreite, with error 63 when a "-" entry
      ' finds no arc on the vonseite side.
      If Left(ptEingabe.mass(3).ToString(), 1) <> "-" Then
            Call SPR_B_EingabeAuswerten("S", RTrim(ptEingabe.mass(3).ToString()), KeControl, stegbreite, iz1)
        ElseIf BSsprfeldseite(ptEingabe.ezlage.vonseite).ptr = 0 Then
            SPR_B_Einzel91 = 63
           csFehlerzeile = lOs
            Exit Function
        End If
        If iz1 > 0 Then
           SPR_B_Einzel91 = iz1
            csFehlerzeile = lOs
        Else
            ' The measured point on seite1 becomes the second chord end; a positive code returns.
            iz1 = SPR_WerteRelAbsSeite(piFeldNr, 1, ptEingabe, ptEingabe.ezlage.seite1, wst2x, wst2y)
            If iz1 > 0 Then
               SPR_B_Einzel91 = iz1
                csFehlerzeile = lOs
            Else
                'Falz: Üerstand nur im Falz (halber Sprossenbegin)
                istfld = Asc_C(Left(BSsprfeld(piFeldNr).uf.ToString(), 1))
                SPR_FALZ_Sprosse(istfld, _
                                            (Asc_C(BSsprfeld(piFeldNr).kz) And 4) = 4, _
                                            0, _
                                            ptEingabe.variante(1), _
                                            dZuschlag1, _
                                            dZuschlag2)
                'erst mal alle Zuschläge inkl. halber Holzbreite (Holzbreite: Durchmesser)
                'in die Ecken für BEIDE Seiten

                EzLage1 = Asc_C(ptEingabe.ezlage.lage1)
                If EzLage1 > 3 Then
                  SPR_FALZ_Ecke(Asc_C(BSfeldueb(istfld).hz) And 64, (Asc_C(BSsprfeld(piFeldNr).kz) And 4) = 4, _
                                           istfld, ptEingabe.ezlage.ecke1, 0, 0, wst1x, wst1y, iz1)

                Else
                    wst1x = BSsprfeldseite(ptEingabe.ezlage.ecke1).ax
                    wst1y = BSsprfeldseite(ptEingabe.ezlage.ecke1).ay
                End If
                ' IMMER VOM KLEINEREN WINKELPUNKT zu GRÖßEREN
                ' WIRD BEIM EINGANG DER HILFSGRÖßEN VORGABEN UMGEKEHRT!!!
                If wst1x > wst2x Then
                  Swap(wst1x, wst2x)
                  Swap(wst1y, wst2y)
                End If
                'Radiusangabe ergänzend, alte Werte vorhanden:
                ptVorgabe.ax = wst1x
                ptVorgabe.ay = wst1y
                ptVorgabe.ex = wst2x
                ptVorgabe.ey = wst2y
                ' A fractional rise is relative to the chord length; 0 or less gives error 54.
                If KeControl = True Then
                    stegbreite = AbstandAnachB(ptVorgabe.ax, ptVorgabe.ay, ptVorgabe.ex, ptVorgabe.ey) * stegbreite
                    If stegbreite <= 0 Then
                        SPR_B_Einzel91 = 54
                       csFehlerzeile = lOs
                        Exit Function
                    End If
                End If

                If Left(ptEingabe.mass(3).ToString(), 1) = "-" Then
                    ' The concentric case reads the referenced arc's centre; the radius is the
                    ' distance from the ordered start point.
                    iz1 = BSsprfeldseite(ptEingabe.ezlage.vonseite).ptr
                    zx = BSbogen(iz1).mpx
                    zy = BSbogen(iz1).mpy
                    urradius = AbstandAnachB(wst1x, wst1y, zx, zy)
                    iRichtung = Richtung(wst1x, wst1y, wst2x, wst2y, 0).GetDiagonal()
                    Call SPR_B_KreisausStich(piFeldNr, ptEingabe, _
                                                        wst1x, wst1y, wst2x, wst2y, stegbreite, _
                                                        zx, zy, urradius, iRichtung, 0)
                Else
                    Call SPR_B_KreisausStich(piFeldNr, ptEingabe, _
                                                          wst1x, wst1y, wst2x, wst2y, stegbreite, _
                                                          zx, zy, urradius, iRichtung, 0)
                End If

                ptKoord(1).mpx = zx
                ptKoord(2).mpx = zx
                ptKoord(1).mpy = zy
                ptKoord(2).mpy = zy

                ptKoord(1).urrichtung = iRichtung
                ptKoord(1).ax = ptVorgabe.ax
                ptKoord(1).ay = ptVorgabe.ay
                ptKoord(1).ex = ptVorgabe.ex
                ptKoord(1).ey = ptVorgabe.ey

                ptGlaskoord.mpx = zx
                ptGlaskoord.mpy = zy

                ' stianpassg is +1 for "L" and -1 otherwise and flips the direction of every
                ' radius step below.
                If CStr(ptEingabe.ezlage.stich) = "L" Then
                    ptKoord(1).typ = "i"
                    ptKoord(2).typ = "i"
                    stianpassg = 1
                Else
                    ptKoord(1).typ = "a"
                    ptKoord(2).typ = "a"
                    stianpassg = -1
                End If
                ' With urradius 500, width 20 and "L": code 1 gives 520/500, code 2 gives 510/490,
                ' code 3 gives 500/480; without "L" the steps are subtracted, e.g. code 1 gives
                ' 480/500. A code outside 1 to 5 does not set the radius of edge 1.
                Select Case EzLage1
                    Case 1
                        ptKoord(1).radius = urradius + stianpassg * ptEingabe.breite(1)
                    Case 2
                        ptKoord(1).radius = urradius + stianpassg * ptEingabe.breite(1) / 2
                    Case 3
                        ptKoord(1).radius = urradius
                    Case 4
                        ptKoord(1).radius = urradius + stianpassg * (ptEingabe.breite(1) - dZuschlag2)
                    Case 5
                        ptKoord(1).radius = urradius + stianpassg * dZuschlag1
                End Select
                ' Edge 2 is always one width from edge 1, towards the centre under "L" and away
                ' from it otherwise.
                ptKoord(2).radius = ptKoord(1).radius - stianpassg * ptEingabe.breite(1)
                ptGlaskoord.typ = ptKoord(1).typ
                ptGlaskoord.urrichtung = ptKoord(1).urrichtung
                ptGlaskoord.radius = (ptKoord(1).radius + ptKoord(2).radius) / 2
            End If
        End If
       csFehlerzeile = lOs
    End Function


    ''' <summary>
    ''' Arc bar between two measured points from mass(1) and mass(2). The arc comes from a rise in
    ''' mass(3) or is concentric with the arc of side vonseite, and the edges always lie half a
    ''' width either side of that arc. pbKeineEingabe marks which measures were blank on entry.
    ''' </summary>
    Public Function SPR_B_Einzel92(ByRef feldnr As Short, ByRef eingabe As Types.SprossenEingabe, ByRef ptKoord() As Types.neukoord, ByRef glaskoord As Types.neukoord, ByRef vorgabe As Types.echtkoord, ByRef pbKeineEingabe() As Boolean) As Short
        Dim lOs As Integer
        lOs = csFehlerzeile
       csFehlerzeile = klModulID + 30
      Dim IS1, bogenart1, istfld, wptrb, stianpassg As Short
       Dim bogenwert1, btX, btY, abstandPu As Single

       Dim richtung1 As Short


       Dim ausgang As Short

      Dim wst1x, wst1y, wst2x, wst2y, urwinkel, urradius As Single
      Dim dZuschlag1, dZuschlag2 As Single
       Dim KeControl As Boolean
       Dim bogenart As String = String.Empty
        'hier wird nur ein Bogen als Feld bewertet!!!!

      If Left(eingabe.mass(3).ToString(), 1) <> "-" Then
            Call SPR_B_EingabeAuswerten("S", RTrim(eingabe.mass(3).ToString()), KeControl, bogenwert1, IS1)
        ElseIf eingabe.ezlage.vonseite = 0 Then
            SPR_B_Einzel92 = 63
           csFehlerzeile = lOs
            Exit Function
        ElseIf BSsprfeldseite(eingabe.ezlage.vonseite).ptr = 0 Then
            SPR_B_Einzel92 = 63
           csFehlerzeile = lOs
            Exit Function
        End If
        If IS1 > 0 Then
           SPR_B_Einzel92 = IS1
            csFehlerzeile = lOs
            Exit Function
        End If
        ' Point 1 comes from mass(1) on seite1 and point 2 from mass(2) on seite2; the circle
        ' routine serves fields where SPR_feldseitenanz is 1, the side routine all others.
        If SPR_feldseitenanz(feldnr) = 1 Then
            'Feld ist rechteckig
            IS1 = SPR_B_WerteRelAbsKreis(feldnr, 1, eingabe, wst1x, wst1y)
        Else
            'Feld ist trapezföERMIG oder allgemein
            IS1 = SPR_WerteRelAbsSeite(feldnr, 1, eingabe, eingabe.ezlage.seite1, wst1x, wst1y)
        End If
        If IS1 > 0 Then
           SPR_B_Einzel92 = IS1
            csFehlerzeile = lOs
            Exit Function
        End If
        If SPR_feldseitenanz(feldnr) = 1 Then
            'Feld ist rechteckig
            IS1 = SPR_B_WerteRelAbsKreis(feldnr, 2, eingabe, wst2x, wst2y)
        Else
            'Feld ist trapezföERMIG oder allgemein
            IS1 = SPR_WerteRelAbsSeite(feldnr, 2, eingabe, eingabe.ezlage.seite2, wst2x, wst2y)
        End If
        If IS1 > 0 Then
           SPR_B_Einzel92 = IS1
            csFehlerzeile = lOs
            Exit Function
        End If

        'Radiusangabe ergänzend, alte Werte vorhanden:
        vorgabe.ax = wst1x
        vorgabe.ay = wst1y
        vorgabe.ex = wst2x
        vorgabe.ey = wst2y
        ' A fractional rise is relative to the chord: chord 800 and "1/8" give 100; 0 or less
        ' gives 54.
        If KeControl = True Then
            bogenwert1 = AbstandAnachB(vorgabe.ax, vorgabe.ay, _
                                            vorgabe.ex, vorgabe.ey) * _
                                            bogenwert1
            If bogenwert1 <= 0 Then
                SPR_B_Einzel92 = 54
                csFehlerzeile = lOs
                Exit Function
            End If
        End If


        'hier den Radius ermitteln und in Einzel90 wieder an den kreisausstich111.altersprossen übergeben!!!!!!!!
        If Left(eingabe.mass(3).ToString(), 1) = "-" Then
            wptrb = BSsprfeldseite(eingabe.ezlage.vonseite).ptr
            If wptrb = 0 Then
                SPR_B_Einzel92 = 63
                csFehlerzeile = lOs
                Exit Function
            End If

            btX = BSbogen(wptrb).mpx
            btY = BSbogen(wptrb).mpy
            ' The radius is measured from the point that was really entered: pbKeineEingabe is
            ' True where the measure was blank and set to "1/2". Only (True, False) measures from
            ' point 2; (False, False), (True, True) and (False, True) measure from point 1.
            If pbKeineEingabe(1) = pbKeineEingabe(2) Or pbKeineEingabe(2) Then
                abstandPu = AbstandAnachB(wst1x, wst1y, _
                                                      btX, btY)
            Else
                abstandPu = AbstandAnachB(wst2x, wst2y, _
                                                    btX, btY)
            End If
            ' Mod binds tighter than +, so the code is 1 + (Richtung mod 8): 7 gives 8 and 0 gives
            ' 1.
            richtung1 = 1 + CInt(Richtung(wst1x, wst1y, wst2x, wst2y, 0)) Mod 8


            Call SPR_B_KreisausStich(feldnr, eingabe, _
                wst1x, wst1y, wst2x, wst2y, bogenwert1, _
                btX, btY, abstandPu, richtung1, 0)
        Else
            ' Rise case: abstandPu and richtung1 are still 0, so SPR_B_KreisausStich fills centre,
            ' radius and direction.
            Call SPR_B_KreisausStich(feldnr, eingabe, _
                wst1x, wst1y, wst2x, wst2y, bogenwert1, _
                btX, btY, abstandPu, richtung1, 0)
        End If

        ptKoord(1).mpx = btX
        ptKoord(2).mpx = btX
        ptKoord(1).mpy = btY
        ptKoord(2).mpy = btY

        ptKoord(1).urrichtung = richtung1
        ptKoord(1).ax = vorgabe.ax
        ptKoord(1).ay = vorgabe.ay
        ptKoord(1).ex = vorgabe.ex
        ptKoord(1).ey = vorgabe.ey

        glaskoord.mpx = btX
        glaskoord.mpy = btY

        If CStr(eingabe.ezlage.stich) = "L" Then
            ptKoord(1).typ = "i"
            ptKoord(2).typ = "i"
            stianpassg = 1
        Else
            ptKoord(1).typ = "a"
            ptKoord(2).typ = "a"
            stianpassg = -1
        End If
        ' The edges straddle the arc: radius 500 and width 20 give 510/490 under "L" and 490/510
        ' otherwise, and the glass radius comes back to 500.
        ptKoord(1).radius = abstandPu + stianpassg * eingabe.breite(1) / 2
        ptKoord(2).radius = abstandPu - stianpassg * eingabe.breite(1) / 2
        glaskoord.typ = ptKoord(1).typ
        glaskoord.urrichtung = ptKoord(1).urrichtung
        glaskoord.radius = (ptKoord(1).radius + ptKoord(2).radius) / 2
       csFehlerzeile = lOs
    End Function

    ''' <summary>
    ''' Entry point for one bar in field feldnr: checks the entry, derives typeingabe from kz where
    ''' needed, fills blank measures, computes the edges through the routine for typeingabe, then
    ''' stores the bar and, for glass-dividing bars, the glass split. Returns the first positive
    ''' error code met, else 0.
    ''' </summary>
    Public Function SPR_B_Einzelsprosse(ByRef feldnr As Short, ByRef eingabe As Types.SprossenEingabe) As Short
       Dim lOs As Integer
       lOs = csFehlerzeile
       csFehlerzeile = klModulID + 32

      Dim isp As Short
      Dim i As Short
      Dim isp2 As Short
      Dim fooi As Short
      Dim Axg, Bxg, wst1x, wst1y, dZuschlag1, dZuschlag2 As Single
      Dim KeControl As Boolean
      Dim mengen_control As Boolean() = New Boolean(2) {}
       Dim Ox As String = String.Empty
       Dim wsp1 As New Types.echtkoord
       Dim wsp2 As New Types.echtkoord
       Dim wsp3 As New Types.neukoord
      Dim ptKoord(2) As Types.neukoord
        Utility.Initialize(ptKoord)

        ' KeControl is True only for wood or wood-aluminium material and is passed to
        ' GRZ_Sprossentyp.
        If CSaftmerk.material.IsWoodOrWoodAluminum Then
            KeControl = True
        End If
      ' When that check returns "X", GRZ_KombiSprossenfeld must accept the combination of both
      ' variants first; a positive code stops here.
      If (GRZ_Sprossentyp(KeControl, eingabe.variante(1), 0) = "X") Then
         Call GRZ_KombiSprossenfeld(eingabe.anzahl(1), eingabe.variante(1), eingabe.anzahl(2), eingabe.variante(2), feldnr, wsp2, fooi, BS1felds, False)
            If fooi > 0 Then
               SPR_B_Einzelsprosse = fooi
               csFehlerzeile = lOs
                Exit Function
            End If

        End If
        SPR_B_Einzelsprosse = 0
        ' With bit 4 set in the entry's kz, the first five characters of the field's uf text must
        ' contain Chr(0), else error 20.
        If (Asc_C(eingabe.kz) And 4) = 4 Then
            If InStr(Left(BSsprfeld(feldnr).uf.ToString(), 5), StringTools.Chr(0)) = 0 Then
                SPR_B_Einzelsprosse = 20
               csFehlerzeile = lOs
                Exit Function
            End If
        End If
        ' Bits 16 and 32 both set override the entered type: a kz code of 48 gives 100, and 112,
        ' which adds bit 64, gives 101.
        If (Asc_C(eingabe.kz) And 48) = 48 Then
            If (Asc_C(eingabe.kz) And 64) = 0 Then
                eingabe.typeingabe = 100
            Else
                eingabe.typeingabe = 101
            End If
        End If
      ' Blank measures become "1/2", a relative half, and mengen_control records which ones;
      ' eingabe is ByRef, so the caller sees the "1/2", and only SPR_B_Einzel92 receives the
      ' record.
      For i = 1 To 2
         If Trim(eingabe.mass(i).ToString()) = String.Empty Then
            mengen_control(i) = True
            eingabe.mass(i) = "1/2"
         End If

        Next

        ' typeingabe selects the routine that fills ptKoord and the glass line wsp3; types 90 to
        ' 92 also return the chord in wsp1.
        Select Case ((eingabe.typeingabe))
            Case 70
                fooi = SPR_B_Einzel70(feldnr, eingabe, ptKoord, wsp3)
            Case 71
                fooi = SPR_B_Einzel71(feldnr, eingabe, ptKoord, wsp3)
            Case 72
                fooi = SPR_B_Einzel72(feldnr, eingabe, ptKoord, wsp3)
            Case 73
                fooi = SPR_B_Einzel73(feldnr, eingabe, ptKoord, wsp3)
            Case 74
                fooi = SPR_B_Einzel74(feldnr, eingabe, ptKoord, wsp3)
            Case 75
                fooi = SPR_B_Einzel75(feldnr, eingabe, ptKoord, wsp3)
            Case 76
                fooi = SPR_B_Einzel76(feldnr, eingabe, ptKoord, wsp3)
            Case 77
                fooi = SPR_B_Einzel77(feldnr, eingabe, ptKoord, wsp3)
            Case 78
                fooi = SPR_B_Einzel78(feldnr, eingabe, ptKoord, wsp3)
            Case 90
                fooi = SPR_B_Einzel90(feldnr, eingabe, ptKoord, wsp3, wsp1)
            Case 91
                fooi = SPR_B_Einzel91(feldnr, eingabe, ptKoord, wsp3, wsp1)
            Case 92
                fooi = SPR_B_Einzel92(feldnr, eingabe, ptKoord, wsp3, wsp1, mengen_control)
            Case 100
                'Einzel100 = von Mitte zu Mitte
                fooi = SPR_B_Einzel100(eingabe, ptKoord, wsp3)
            Case 101
                'Einzel101 = Leiste mit Sprosse
                fooi = SPR_B_Einzel101(eingabe, ptKoord, wsp3)
            ' Types 79 to 89, like any unlisted type, compute nothing here; fooi is not positive
            ' at this point, so the bar goes on to be stored with ptKoord as initialised.
            Case 79
            Case 80
            Case 81
            Case 82
            Case 83
            Case 84
            Case 85
            Case 86
            Case 87
            Case 88
            Case 89
        End Select
        If fooi > 0 Then
           SPR_B_Einzelsprosse = fooi
            csFehlerzeile = lOs
        Else
            ' isp is 1 for a variant that SPR_B_istglasteilend accepts, and it switches on the
            ' glass steps below.
            If SPR_B_istglasteilend(eingabe.variante(1)) Then
                isp = 1
            Else
                isp = 0
            End If
            ' ptKoord holds the edges and wsp1 the chord for types 90 to 92; isp2 is passed in
            ' here and later handed to SPR_GlasfeldPointerSeitePruefen.
            fooi = SPR_B_SetzeEinzelSprosse(feldnr, eingabe, ptKoord, wsp1, isp, isp2)
            If fooi > 0 Then
               SPR_B_Einzelsprosse = fooi
                csFehlerzeile = lOs
            Else
                If isp = 1 Then
                    ' The glass step works on the glass field mapped from feldnr and receives the
                    ' centre line wsp3 and the chord wsp1.
                    fooi = SPR_B_SetzeEinzelGlas(SPR_B_Gebilde_GlasfeldZuSprfeld(feldnr), eingabe, wsp3, wsp1, Axg)
                    If fooi > 0 Then
                       SPR_B_Einzelsprosse = fooi
                        csFehlerzeile = lOs
                        Exit Function
                    End If
                End If
                ' When bars were added beyond the size of HSsprfeld, the array grows to BSz.sprueb
                ' and the new entries from the old count + 1 copy an "F" kz from BSsprfeld;
                ' hsprueb 4 and sprueb 6 check entries 5 and 6.
                If BSz.hsprueb < BSz.sprueb Then
                    i = BSz.hsprueb
                    BSz.hsprueb = BSz.sprueb
                    ReDim Preserve HSsprfeld(BSz.hsprueb)
                    Utility.Initialize(HSsprfeld)
                    For fooi = i + 1 To BSz.hsprueb
                        If BSsprfeld(fooi).kz = "F" Then
                            HSsprfeld(fooi).kz = "F"
                        End If
                    Next 'fooi
                End If
                ' For a bit-4 entry that divides glass, the pointer side check runs last; its code
                ' becomes the result, and csFehlerzeile is restored either way.
                If ((Asc_C(eingabe.kz) And 4) = 4) And isp = 1 Then
                    fooi = SPR_GlasfeldPointerSeitePruefen(isp2, Axg)
                    If fooi > 0 Then
                       SPR_B_Einzelsprosse = fooi
                    End If
                End If
                csFehlerzeile = lOs
            End If
        End If
    End Function

    ''' <summary>
    ''' Turns measure mass(index) into a point on a circle. ezlage.bezug packs two 2-bit codes per
    ''' end: bits 0-1 give the reference (BrBCode) and bits 2-3 the direction (RaumBrBCode) for
    ''' index 1, bits 4-5 and 6-7 for index 2; a character code of 39 (binary 00100111) gives 3 and
    ''' 1 for index 1, 2 and 0 for index 2. Fractions with reference 0 are turns around the circle;
    ''' otherwise one coordinate is measured in the circle's bounding square and the other found by
    ''' cutting the circle.
    ''' </summary>
    Public Function SPR_B_WerteRelAbsKreis(ByRef feldnr As Short, ByRef index As Short, ByRef eingabe As Types.SprossenEingabe, ByRef px As Single, ByRef py As Single) As Short
      Dim lOs As Integer
      lOs = csFehlerzeile
      csFehlerzeile = klModulID + 34

      Dim iz As Short
      Dim BrBCode As Short
      Dim RaumBrBCode As Short
      Dim bogeninx As Short
      Dim idx As Short
      Dim wx, wy, ifck As Short
      Dim Lx As Single
      Dim Ly As Single
      Dim ActAx As Single
      Dim ActAy As Single
      Dim ActLx As Single
      Dim ActLy As Single
      Dim ActEx As Single
      Dim ActEy As Single
      Dim itktz As Short
      Dim x, y As Single
      Dim winkel As Single

      Dim gefruemt, bogenfrei As Boolean
      Dim rr As Single
      Dim WertR As Single

      Dim richtg As Short
      Dim bogenwert(1) As Single
      Dim bogenart As String = String.Empty


        SPR_B_WerteRelAbsKreis = 0

        ' gefruemt tells whether the measure was a fraction and WertR holds its value; kind " "
        ' allows zero but rejects fractions above 1.
        Call SPR_B_EingabeAuswerten(" ", RTrim(eingabe.mass(index).ToString()), gefruemt, WertR, iz)
        If iz > 0 Then
            SPR_B_WerteRelAbsKreis = iz
           csFehlerzeile = lOs
            Exit Function
        End If

        If index = 1 Then
            BrBCode = Asc_C(eingabe.ezlage.bezug) And &H3      'links
            RaumBrBCode = (Asc_C(eingabe.ezlage.bezug) And &HC) \ &H4     'oben
        Else
            BrBCode = (Asc_C(eingabe.ezlage.bezug) And &H30) \ &H10 'rechts
            RaumBrBCode = (Asc_C(eingabe.ezlage.bezug) And &HC0) \ &H40    'unten
        End If

        ' Reference codes 0, 1 and 3 use the arc of the bar field side, the light arc iPtrL when
        ' jz bit 2 is set and BSz.iGllfeld is positive; code 2 follows BSfeldueb, BS1bldueb and
        ' BS1bld to the outer frame's arc. Without an arc pointer, centre and radius stay 0.
        Select Case BrBCode
            Case 0, 1, 3
                ' Bogennr feststellen
                If (Asc_C(eingabe.jz) And &H2) > 0 And BSz.iGllfeld > 0 Then
                    bogeninx = BSsprfeldseite(feldnr).iPtrL
                Else
                    bogeninx = BSsprfeldseite(feldnr).ptr
                End If
                If bogeninx > 0 Then
                    ActLx = BSbogen(bogeninx).mpx
                    ActLy = BSbogen(bogeninx).mpy
                    rr = BSbogen(bogeninx).radius
                End If
            Case 2
                ' äußere Blendrahmen koordinierten
                ' hier BlendrahmenBrb
                idx = Asc_C(Mid(BSsprfeld(feldnr).uf.ToString(), 1, 1))
                ifck = Asc_C(BSfeldueb(idx).bldueb(1))
                wy = BS1bldueb(ifck).ptr
                bogeninx = BS1bld(wy).ptr
                If bogeninx > 0 Then
                    ActLx = BSbogen(bogeninx).mpx
                    ActLy = BSbogen(bogeninx).mpy
                    rr = BSbogen(bogeninx).radius
                End If
        End Select

        'äußeraxäußeray = Sprossenraumbegrenzung
        ActAx = ActLx - rr
        ' The bounding square spans centre plus or minus radius: centre (500,500) and radius 200
        ' give 300 to 700 on both axes.
        ActAy = ActLy - rr
        ActEx = ActLx + rr
        ActEy = ActLy + rr
        'POLARES ERFASSUNG DES PUNKTES
        'Winkel erfassen/Radius erfassen
        '(Radius ist Raum, aktiv)
        'vorgabe:x,y als richtungspunkt

        Select Case RaumBrBCode
            Case 0, 2
              ' Fractions with reference 0 are read as part of a full turn: the angle is 360 *
              ' WertR degrees (1 - WertR for direction 0) and the point is the centre plus r times
              ' (-cos, sin). With 0.25 and direction 2 the angle is 90 degrees and the point is
              ' (cx, cy + r); direction 0 turns 0.25 into 0.75 and gives (cx, cy - r).
              If (gefruemt = True) And (BrBCode = 0) Then
                    winkel = 360
                    If RaumBrBCode = 0 Then WertR = 1 - WertR
                    winkel = (winkel * WertR / 180 * 3.141593)
                    px = ActLx - rr * Math.Cos(winkel)
                    py = ActLy + rr * Math.Sin(winkel)
                Else
                    ' Other cases measure y in the bounding square, from its low edge for
                    ' direction 2 and its high edge for direction 0. With the square 300 to 700,
                    ' fraction 0.25 gives 400 or 600 and absolute 50 gives 350 or 650.
                    If gefruemt Then
                        If RaumBrBCode = 2 Then
                            py = ActAy + (ActEy - ActAy) * WertR
                        Else
                            py = ActEy - (ActEy - ActAy) * WertR
                        End If
                    Else
                        If RaumBrBCode = 2 Then
                            py = WertR + ActAy
                        Else
                            py = ActEy - WertR
                        End If
                    End If

                    ' Type 72 needs only y, so px is left untouched.
                    If eingabe.typeingabe = 72 Then
                        csFehlerzeile = lOs
                        Exit Function
                    End If

                    ' Cuts the horizontal line through py with the circle; the points 0 and 100
                    ' only fix the direction. No hit gives error 7 and one hit is taken as it is.
                    ' With two hits, the second one (Lx) is chosen only when the schnittbogen
                    ' bit for index is set.
                    itktz = Schnittkreislinie(0, py, 100, py, ActLx, ActLy, rr, x, y, Lx, Ly,
                                                                    1, 0, 0, 0, 0, False, 0.01F)
                    If itktz = 0 Then
                        SPR_B_WerteRelAbsKreis = 7
                        csFehlerzeile = lOs
                        Exit Function
                    ElseIf itktz = 1 Then
                        px = x
                    ElseIf (Asc_C(eingabe.ezlage.schnittbogen) And index) = index Then
                        px = Lx
                    Else
                        px = x
                    End If
                End If
            Case 1, 3
                ' Direction 1 remaps the fraction before the turn: 0.1 becomes 0.4, 0.5 becomes 0
                ' and 0.6 becomes 0.9; direction 3 uses it as entered.
                If (gefruemt = True) And (BrBCode = 0) Then
                    winkel = 360
                    If RaumBrBCode = 1 Then
                        If WertR <= 0.5 Then
                            WertR = CSng(0.5 - WertR)
                        Else
                            WertR = CSng(1.5 - WertR)
                        End If
                    End If
                    winkel = (winkel * WertR / 180 * 3.141593)
                    px = ActLx - rr * Math.Cos(winkel)
                    py = ActLy + rr * Math.Sin(winkel)
                Else
                    ' x is measured in the square from its low edge for direction 3 and its high
                    ' edge for direction 1, so 0.25 of the 300 to 700 square gives 400 or 600.
                    If gefruemt Then
                        If RaumBrBCode = 3 Then
                            px = ActAx + (ActEx - ActAx) * WertR
                        Else
                            px = ActEx - (ActEx - ActAx) * WertR
                        End If
                    Else
                        If RaumBrBCode = 3 Then
                            px = WertR + ActAx
                        Else
                            px = ActEx - WertR
                        End If
                    End If
                    ' Type 70 needs only x and leaves py untouched.
                    If eingabe.typeingabe = 70 Then
                        csFehlerzeile = lOs
                        Exit Function
                    End If

                    ' The vertical line through px cuts the circle; no hit gives 7, one hit is
                    ' used as it is, and with two hits bit index of schnittbogen picks the second
                    ' y (Ly), otherwise the first.
                    itktz = Schnittkreislinie(px, 0, px, 100, ActLx, ActLy, rr, x, y, Lx, Ly,
                                                    1, 0, 0, 0, 0, False, 0.01F)
                    If itktz = 0 Then
                        SPR_B_WerteRelAbsKreis = 7
                        csFehlerzeile = lOs
                        Exit Function
                    ElseIf itktz = 1 Then
                        py = y
                    Else
                        If (Asc_C(eingabe.ezlage.schnittbogen) And index) = index Then
                            py = Ly
                        Else
                            py = y
                        End If
                    End If
                End If
        End Select
       csFehlerzeile = lOs
    End Function

    ''' <summary>
    ''' Checks that the glass field pointers of two new fields follow the bar. The bar's feldnr text
    ''' with its first Chr(0) replaced by Chr(1) and by Chr(2) names the fields on either side, and
    ''' both must exist (error 58). The direction of the bar's side in BSsprfeldseite is compared
    ''' with the glass bar's side in HSsprfeldseite; if they differ by more than one step, the
    ''' HSsprfeld pointers of the two fields are swapped.
    ''' </summary>
    Public Function SPR_GlasfeldPointerSeitePruefen(ByRef sprosse As Short, ByRef gsprosse As Short) As Short

       Dim lOs As Integer
       lOs = csFehlerzeile
       csFehlerzeile = klModulID + 36

      Dim i, fooi, iz As Short

        Dim Fld1 As Short
       Dim Fld2 As Short
       Dim psort As Short
      Dim ifire As Short
      Dim fen_12 As Short
      Dim ewx As Short
      Dim fenx1 As Single
       Dim fenx2 As Single
       Dim fenx3 As Single
       Dim feny1 As Single
       Dim feny2 As Single
       Dim feny3 As Single
        Dim uebcl As Boolean
       Dim Ox As String = String.Empty

        SPR_GlasfeldPointerSeitePruefen = 0
        ' The overlap flag of the bar's user entry is passed to both field lookups.
        ewx = SPR_IndexBenutzerAusBSspr(sprosse)

        uebcl = BSsprbenutzer(ewx).daten.bUeberlappend

        Ox = BSspr(sprosse).feldnr.ToString()


        iz = InStr(Ox, StringTools.Chr(0))

        ' Mid used as a statement replaces one character in place: the character at iz becomes
        ' Chr(1) for the first lookup and Chr(2) for the second.
        Mid(Ox, iz, 1) = StringTools.Chr(1)
        Fld1 = SPR_indexfeldnummer(Ox, (Asc_C(BSspr(sprosse).kz) And 32) <> 0, uebcl)
        Mid(Ox, iz, 1) = StringTools.Chr(2)

        Fld2 = SPR_indexfeldnummer(Ox, (Asc_C(BSspr(sprosse).kz) And 32) <> 0, uebcl)
        If (Fld1 = 0) Or (Fld2 = 0) Then
            SPR_GlasfeldPointerSeitePruefen = 58
            csFehlerzeile = lOs
            Exit Function
        End If

        psort = BSsprfeld(Fld1).fptr
        fooi = psort
        ' The side ring of Fld1 is walked along wptr until a side whose urseite has the magnitude
        ' 5000 + sprosse is found, so bar 7 is sought as 5007 or -5007. If none matches, the walk
        ' stops back at fptr and that side is used.
        If System.Math.Abs(BSsprfeldseite(fooi).urseite) <> System.Math.Abs(5000 + sprosse) Then
            Do
                fooi = BSsprfeldseite(fooi).wptr
            Loop Until System.Math.Abs(BSsprfeldseite(fooi).urseite) = System.Math.Abs(5000 + sprosse) Or fooi = psort
        End If
        fenx1 = BSsprfeldseite(fooi).ax
        feny1 = BSsprfeldseite(fooi).ay

        fooi = BSsprfeldseite(fooi).wptr
        fenx2 = BSsprfeldseite(fooi).ax
        feny2 = BSsprfeldseite(fooi).ay
        ' Direction code from that side's start to its successor's start.
        fen_12 = Richtung(fenx1, feny1, fenx2, feny2, 0)

        psort = HSsprfeld(Fld1).fptr
        fooi = psort
        ' The same search in the glass tables with gsprosse + 5000.
        If System.Math.Abs(HSsprfeldseite(fooi).urseite) <> System.Math.Abs(gsprosse + 5000) Then
            Do
                fooi = HSsprfeldseite(fooi).wptr
            Loop Until System.Math.Abs(HSsprfeldseite(fooi).urseite) = System.Math.Abs(gsprosse + 5000) Or fooi = psort
        End If
        fenx1 = HSsprfeldseite(fooi).ax
        feny1 = HSsprfeldseite(fooi).ay

        fooi = HSsprfeldseite(fooi).wptr
        fenx2 = HSsprfeldseite(fooi).ax
        feny2 = HSsprfeldseite(fooi).ay
        ifire = Richtung(fenx1, feny1, fenx2, feny2, 0)
      ' Codes count modulo 8, so neighbours also match: for fen_12 = 2, ifire 1, 2 or 3 keeps the
      ' pointers and 6 swaps them.
      If Not (ifire = fen_12 Or (ifire + 1) Mod 8 = fen_12 Or (ifire + 7) Mod 8 = fen_12) Then
            'dann muß der SprossenZeiger vertauscht werden
            Swap(HSsprfeld(Fld1).fptr, HSsprfeld(Fld2).fptr)
        End If
       csFehlerzeile = lOs
    End Function

    ''' <summary>
    ''' Finds a bar from a four-character identifier: characters 1-2 give the ptrben value and 3-4
    ''' which occurrence of it to take, counting in table order. "0502" returns the second bar whose
    ''' ptrben is 5; no match, or an occurrence of 0, returns 0.
    ''' </summary>
    Public Function SPR_sprosseausIdent(ByRef mitfeld As String) As Short

       Dim lOs As Integer
       lOs = csFehlerzeile
       csFehlerzeile = klModulID + 38

        SPR_sprosseausIdent = 0

      Dim i As Short
      Dim ipos As Short
      Dim izehl As Short
        ipos = StringTools.GetInt16(Mid$(mitfeld, 1, 2))
        izehl = StringTools.GetInt16(Mid$(mitfeld, 3, 2))

        Dim iznp As Short
        iznp = 0
      For i = 1 To BSz.sprosse
            If BSspr(i).ptrben = ipos Then
                iznp = CShort(iznp + 1)
                If iznp = izehl Then
                    SPR_sprosseausIdent = i
                    Exit For
                End If
            End If
        Next i
       csFehlerzeile = lOs
    End Function

    ''' <summary>
    ''' Turns measure mass(piIdx) into a point on field side piSeitenNr, which may be a line or an
    ''' arc; side 0 reads gtSprGebildeAktion instead. The reference code picks the range the measure
    ''' is taken in (the side, the field, the outer frame or the bar field), the direction code
    ''' picks the axis and the end measured from, and the other coordinate is then found on the side
    ''' itself.
    ''' </summary>
    Public Function SPR_WerteRelAbsSeite(ByRef piFeldNr As Short, ByRef piIdx As Short, ByRef ptEingabe As Types.SprossenEingabe, ByRef piSeitenNr As Short, ByRef pePx As Single, ByRef pePy As Single) As Short
      Dim lOs As Integer
      lOs = csFehlerzeile
      csFehlerzeile = klModulID + 40

      Dim i As Short
      Dim idx As Short
      Dim iz As Short
      Dim wx As Short
      Dim itp As Short
      Dim BrBCode As Short
      Dim RaumBrBCode As Short
      Dim isp As Short
      Dim itktz As Short

      Dim bogeninx As Short
      Dim ifck As Short
      Dim isk As Short
      Dim wy As Short
      Dim X2 As Single
      Dim y2 As Single
      Dim wah As Single
      Dim wbh As Single
      Dim actAx As Single
      Dim actAy As Single
      Dim actEx As Single
      Dim actEy As Single
      Dim actmx As Single
      Dim actmy As Single
      Dim actweiteruraden As Single
      Dim Lage As String = String.Empty
      Dim ActArt As String = String.Empty
      Dim xSa As Single
      Dim ySa As Single
      Dim xSb As Single
      Dim ySb As Single
      Dim xSs As Single
      Dim ySs As Single
      Dim xS1 As Single
      Dim xS2 As Single
      Dim yS1 As Single
      Dim yS2 As Single
      Dim ptmart As New Types.echtkoord
      Dim Kennz As String = String.Empty
      Dim Kennz2 As String = String.Empty
      Dim KeTeildeinit As Boolean
      Dim KeTeilzwei As Boolean
      Dim jk1 As Short
      Dim jk2 As Short
      Dim koda As Short
      Dim KeBrb As Boolean
    Dim rueckgabe As Short

        KeBrb = False
        Dim KeZusatz As Boolean = False


      ' KeBrb flags a fraction and wah receives the value; the bezug bit layout that follows is
      ' the same as in SPR_B_WerteRelAbsKreis.
      Call SPR_B_EingabeAuswerten(" ", RTrim(ptEingabe.mass(piIdx).ToString()), KeBrb, wah, isp)
        If isp > 0 Then
           SPR_WerteRelAbsSeite = isp
            csFehlerzeile = lOs
            Exit Function
        End If

        If piIdx = 1 Then
            BrBCode = Asc_C(ptEingabe.ezlage.bezug) And &H3
            RaumBrBCode = (Asc_C(ptEingabe.ezlage.bezug) And &HC) \ &H4
        Else
            BrBCode = (Asc_C(ptEingabe.ezlage.bezug) And &H30) \ &H10
            RaumBrBCode = (Asc_C(ptEingabe.ezlage.bezug) And &HC0) \ &H40
        End If

        ' A side number past the table's upper bound gives error 59 before any table access.
        If piSeitenNr > UBound(BSsprfeldseite) Then
           SPR_WerteRelAbsSeite = 59
            csFehlerzeile = lOs
            Exit Function
        End If

        If piSeitenNr > 0 Then
            ActArt = BSsprfeldseite(piSeitenNr).typ.ToString()
            Lage = CStr(BSsprfeldseite(piSeitenNr).kurs)
            actAx = BSsprfeldseite(piSeitenNr).ax
            actAy = BSsprfeldseite(piSeitenNr).ay
            ' The side's end point is the start of its successor (wptr); arcs also read centre and
            ' radius through ptr.
            wx = BSsprfeldseite(piSeitenNr).wptr
            actEx = BSsprfeldseite(wx).ax
            actEy = BSsprfeldseite(wx).ay
            If ActArt <> "l" Then
                idx = BSsprfeldseite(piSeitenNr).ptr
                actmx = BSbogen(idx).mpx
                actmy = BSbogen(idx).mpy
                actweiteruraden = BSbogen(idx).radius
            End If
        Else
            ActArt = gtSprGebildeAktion.typ
            Lage = gtSprGebildeAktion.kurs
            actAx = gtSprGebildeAktion.koord.ax
            actAy = gtSprGebildeAktion.koord.ay
            actEx = gtSprGebildeAktion.koord.ex
            actEy = gtSprGebildeAktion.koord.ey
            If ActArt <> "l" Then
                idx = gtSprGebildeAktion.ptr
                actmx = BSbogen(idx).mpx
                actmy = BSbogen(idx).mpy
                actweiteruraden = BSbogen(idx).radius
            End If
        End If

      Dim feldgrenzen(1) As Types.berechnungbildgrenzen


        ' Each reference code leaves the range's x bounds in xSa/xSb and y bounds in ySa/ySb
        ' through ptmart; code 0 uses the side alone, taking the light line tLicht and iPtrL when
        ' jz bit 2 is set and BSz.iGllfeld is positive.
        Select Case BrBCode
            Case 0
                Utility.Initialize(feldgrenzen)
                'äußere Seitenrand maximal
              If piSeitenNr = 0 Then
                  feldgrenzen(1) = gtSprGebildeAktion.Clone()
                Else
                    feldgrenzen(1).typ = StringTools.GetChar(ActArt)
                    feldgrenzen(1).kurs = CChar(Lage)
                    If ((Asc_C(ptEingabe.jz) And &H2) > 0) AndAlso (BSz.iGllfeld > 0) Then
                        feldgrenzen(1).ptr = BSsprfeldseite(piSeitenNr).iPtrL
                        feldgrenzen(1).koord = BSsprfeldseite(piSeitenNr).tLicht.Clone()
                    Else
                        feldgrenzen(1).ptr = idx
                        feldgrenzen(1).koord.ax = actAx
                        feldgrenzen(1).koord.ay = actAy
                        feldgrenzen(1).koord.ex = actEx
                        feldgrenzen(1).koord.ey = actEy
                    End If
                End If

                Call GRZ_eineSeite(feldgrenzen, ptmart)
                xSa = ptmart.ax
                xSb = ptmart.ex
                ySa = ptmart.ay
                ySb = ptmart.ey

            Case 1
                'alles vom angegebenen Feld
                idx = Asc_C(Mid(BSsprfeld(piFeldNr).uf.ToString(), 1, 1))
                ' Code 1: bit 4 of the bar field's kz picks fptr(2) and mask 32, otherwise fptr(1)
                ' and mask 16; the kind is "L" only when the light flag is set and the field's jz
                ' lacks that mask bit, else "I".
                If (Asc_C(BSsprfeld(piFeldNr).kz) And 4) = 4 Then
                    ifck = 32
                    isk = BSfeldueb(idx).fptr(2)
                Else
                    ifck = 16
                    isk = BSfeldueb(idx).fptr(1)
                End If
                Kennz = "I"
                If ((Asc_C(ptEingabe.jz) And &H2) > 0) AndAlso (BSz.iGllfeld > 0) AndAlso ((Asc_C(BSfeldueb(idx).jz) And ifck) = 0) Then
                    Kennz = "L"
                End If
              Call GRZ_feld(isk, _
                            ptmart, _
                            BS1felds, _
                            Kennz, _
                            " ", _
                            0, _
                            0, _
                            0, _
                            KeZusatz)
                xSa = ptmart.ax
                xSb = ptmart.ex
                ySa = ptmart.ay
                ySb = ptmart.ey
            Case 2
                'hier äußerer RAhmen

                If CSaftmerk.material.IsWoodOrWoodAluminum Then
                    ' Code 2: the outer frame is read with "A" when the steering value for the
                    ' material (steuaufdH for wood, steuaufdK otherwise) is "I", else with "B".
                    If CSaftmerk.steuaufdH = "I" Then Kennz = "A" Else Kennz = "B"
                Else
                    If (CSaftmerk.steuaufdK = "I") Then Kennz = "A" Else Kennz = "B"
                End If

                iz = 1
                Call GRZ_fenster(iz, _
                                  BS1z.zwbld, _
                                  BS1zwbld, _
                                 ptmart, _
                                 Kennz, _
                                 " ", _
                                 0, _
                                 0, _
                                 0, _
                                 KeZusatz)
                xSa = ptmart.ax
                xSb = ptmart.ex
                ySa = ptmart.ay
                ySb = ptmart.ey
            Case 3
                'Sprossenfeld selbst

                If ((Asc_C(ptEingabe.jz) And &H2) > 0) AndAlso (BSz.iGllfeld > 0) Then
                    ' Code 3: the bar field itself, with the light flag passed as the last
                    ' argument.
                    Call GRZ_sprossenfeld(piFeldNr, _
                                             ptmart, _
                                             True)
                Else
                    Call GRZ_sprossenfeld(piFeldNr, _
                                              ptmart, _
                                              False)
                End If
                xSa = ptmart.ax
                xSb = ptmart.ex
                ySa = ptmart.ay
                ySb = ptmart.ey
        End Select

        Select Case RaumBrBCode
            Case 0, 2


                'Fehlerabfrage:
                If (BrBCode = 0) Or ((BrBCode > 0) And (Not ptEingabe.typeingabe = 72)) Then
                    ' A level straight side cannot carry a y measure (error 14), except under a
                    ' reference other than 0 with type 72, which needs no x.
                    If Math.Abs(actAy - actEy) < 0.001 And ActArt = "l" Then
                        SPR_WerteRelAbsSeite = 14
                        csFehlerzeile = lOs
                        Exit Function
                    End If
                End If

                ' Fraction with reference 0: a straight side uses that fraction of the range's y
                ' span; an arc side turns its start point around the centre by that fraction of
                ' the opening angle.
                If KeBrb And (BrBCode = 0) Then
                    If ActArt = "l" Then
                      If RaumBrBCode = 2 Then
                            pePy = ySa + (ySb - ySa) * wah
                        Else
                            pePy = ySb - (ySb - ySa) * wah
                        End If
                    Else

                        wbh = BOG_oeffnungswinkel(ActArt, actmx, actmy, actAx, actAy, _
                                                                     actEx, actEy)
                        iz = Richtung(actAx, actAy, actEx, actEy, 0)
                        ' The fraction is flipped once for each of direction 0, an "a" arc and
                        ' direction codes 4 to 6; two flips cancel, so 0.3 under direction 0 on an
                        ' "a" arc stays 0.3.
                        If RaumBrBCode = 0 Then
                            wah = 1 - wah
                        End If
                        If ActArt = "a" Then wah = 1 - wah
                        If iz = 4 Or iz = 5 Or iz = 6 Then wah = 1 - wah
                        wbh = wbh * wah / 180 * 3.141593
                        If Not ActArt = "a" Then
                            ' Arcs other than "a" start from the end point, so the swap makes
                            ' actAx/actAy the point that is turned.
                            Swap(actAx, actEx)
                            Swap(actAy, actEy)
                        End If
                        ' Rotation by wbh around the centre: centre (0,0), start (100,0) and 90
                        ' degrees give (0,-100).
                        pePx = actmx + (actAx - actmx) * Math.Cos(wbh) + (actAy - actmy) * Math.Sin(wbh)
                        pePy = actmy - (actAx - actmx) * Math.Sin(wbh) + (actAy - actmy) * Math.Cos(wbh)
                    End If
                Else
                  'Y
                    If KeBrb Then
                        ' Otherwise y comes from the range, as a fraction of ySa to ySb or as an
                        ' absolute distance from ySa (direction 2) or ySb (direction 0); range 0
                        ' to 1000 and 250 give 250 or 750.
                        If RaumBrBCode = 2 Then
                            pePy = ySa + (ySb - ySa) * wah
                        Else
                            pePy = ySb - (ySb - ySa) * wah
                        End If
                    Else
                        If RaumBrBCode = 2 Then
                            pePy = wah + ySa
                        Else
                            pePy = ySb - wah
                        End If
                    End If

                    ' Type 72 needs only y and returns before x is looked up.
                    If ptEingabe.typeingabe = 72 Then
                        csFehlerzeile = lOs
                        Exit Function
                    End If

                    If Not ActArt = "l" Then
                        ' On an arc side the horizontal through pePy meets the full circle up to
                        ' twice; PunktinBogen keeps only hits on the arc part, none gives 7, and
                        ' with both on it bit piIdx of schnittbogen picks xS2, the larger x.
                        itktz = SPR_B_KreisXausY(actmx, actmy, actweiteruraden, pePy, xS1, xS2)
                        If itktz = 0 Then
                            SPR_WerteRelAbsSeite = 7
                            csFehlerzeile = lOs
                            Exit Function
                        ElseIf itktz = 1 Then
                            pePx = xS1
                        Else
                          If PunktinBogen("O", ActArt, _
                                CDbl(actmx), CDbl(actmy), CDbl(actAx), CDbl(actAy), CDbl(actEx), CDbl(actEy), CDbl(xS1), CDbl(pePy)) Then
                                KeTeildeinit = True
                            End If

                            If PunktinBogen("O", ActArt, _
                                CDbl(actmx), CDbl(actmy), CDbl(actAx), CDbl(actAy), CDbl(actEx), CDbl(actEy), CDbl(xS2), CDbl(pePy)) Then
                                KeTeilzwei = True
                            End If

                            If (Not KeTeildeinit) And (Not KeTeilzwei) Then
                                SPR_WerteRelAbsSeite = 7
                                csFehlerzeile = lOs
                                Exit Function
                            End If

                            If KeTeildeinit And (Not KeTeilzwei) Then
                                pePx = xS1
                            ElseIf (Not KeTeildeinit) And KeTeilzwei Then
                                pePx = xS2
                            Else
                                If (Asc_C(ptEingabe.ezlage.schnittbogen) And piIdx) = piIdx Then
                                    pePx = xS2
                                Else
                                    pePx = xS1
                                End If
                            End If
                        End If
                    End If
                End If

                ' Straight sides get x from the line: a vertical side gives its own x, else x = (y
                ' - b) / m, so side (0,0)-(100,200) and y 100 give x 50.
                If ActArt = "l" Then
                    '13.09 falls er mehrere Schnittpunkte merfindet
                    If System.Math.Abs(actAx - actEx) < 0.001 Then
                        'Strecke liegt senkrecht
                        pePx = actAx
                    Else
                      wah = (actEy - actAy) / (actEx - actAx)
                        wbh = actAy - wah * actAx
                        pePx = (pePy - wbh) / wah
                    End If
                End If
            ' x measures mirror the y case: error 13 for a vertical straight side, then a fraction
            ' of the x range or of the arc's opening angle, then y from the line or the circle.
            Case 1, 3
              'X
              If (BrBCode = 0) Or ((BrBCode > 0) And Not ptEingabe.typeingabe = 70) Then
                    'feststellen ob strecke Waagerecht ist
                    If Math.Abs(actAx - actEx) < 0.001 And ActArt = "l" Then
                        SPR_WerteRelAbsSeite = 13
                        csFehlerzeile = lOs
                        Exit Function
                    End If
                End If

                If KeBrb And (BrBCode = 0) Then
                    If ActArt = "l" Then
                      If RaumBrBCode = 3 Then
                            pePx = xSa + (xSb - xSa) * wah
                        Else
                            pePx = xSb - (xSb - xSa) * wah
                        End If
                    Else
                        wbh = BOG_oeffnungswinkel(ActArt, actmx, actmy, actAx,
                                                                     actAy, actEx, actEy)
                        iz = Richtung(actAx, actAy, actEx, actEy, 0)
                        If RaumBrBCode = 1 Then wah = 1 - wah
                        If ActArt = "a" Then wah = 1 - wah
                        ' In the x case the fraction flips for direction 1, an "a" arc and
                        ' direction codes 6, 7 and 0.
                        If iz = 6 Or iz = 7 Or iz = 0 Then wah = 1 - wah
                        wbh = wbh * wah / 180 * 3.141593
                        If Not ActArt = "a" Then
                            Swap(actAx, actEx)
                            Swap(actAy, actEy)
                        End If
                        pePx = actmx + (actAx - actmx) * Math.Cos(wbh) + (actAy - actmy) * Math.Sin(wbh)
                        pePy = actmy - (actAx - actmx) * Math.Sin(wbh) + (actAy - actmy) * Math.Cos(wbh)
                    End If
                Else
                  'X
                    If KeBrb Then
                        If RaumBrBCode = 3 Then
                            pePx = xSa + (xSb - xSa) * wah
                        Else
                            pePx = xSb - (xSb - xSa) * wah
                        End If
                    Else
                        If RaumBrBCode = 3 Then
                            pePx = wah + xSa
                        Else
                            pePx = xSb - wah
                        End If
                    End If
                    If ptEingabe.typeingabe = 70 Then
                        csFehlerzeile = lOs
                        Exit Function
                    End If

                    If ActArt <> "l" Then
                        ' ySs receives the smaller y; with both hits on the arc, bit piIdx of
                        ' schnittbogen selects the larger.
                        itktz = SPR_B_KreisYausX(actmx, actmy, actweiteruraden, pePx, ySs, yS2)
                        If itktz = 0 Then
                            SPR_WerteRelAbsSeite = 7
                            csFehlerzeile = lOs
                            Exit Function
                        ElseIf itktz = 1 Then
                            pePy = ySs
                        Else
                          If PunktinBogen("O", ActArt, _
                                CDbl(actmx), CDbl(actmy), CDbl(actAx), CDbl(actAy), CDbl(actEx), CDbl(actEy), CDbl(pePx), CDbl(ySs)) Then
                                KeTeildeinit = True
                            End If

                            If PunktinBogen("O", ActArt, _
                                CDbl(actmx), CDbl(actmy), CDbl(actAx), CDbl(actAy), CDbl(actEx), CDbl(actEy), CDbl(pePx), CDbl(yS2)) Then
                                KeTeilzwei = True
                            End If

                            If (Not KeTeildeinit) And (Not KeTeilzwei) Then
                                SPR_WerteRelAbsSeite = 7
                                csFehlerzeile = lOs
                                Exit Function
                            End If

                            If KeTeildeinit And (Not KeTeilzwei) Then
                                pePy = ySs
                            ElseIf (Not KeTeildeinit) And KeTeilzwei Then
                                pePy = yS2
                            Else
                                'bogenschnittpunkte
                                If (Asc_C(ptEingabe.ezlage.schnittbogen) And piIdx) = piIdx Then
                                    pePy = yS2
                                Else
                                    pePy = ySs
                                End If
                            End If
                        End If
                    End If
                End If
                ' y from the side's line, so (0,0)-(100,200) and x 30 give 60; vertical straight
                ' sides were already refused with 13 or returned under type 70.
                If ActArt = "l" Then
                    'neu 7.5.92
                    wah = (actEy - actAy) / (actEx - actAx)
                    wbh = actAy - wah * actAx
                    pePy = wah * pePx + wbh
                End If
        End Select
       csFehlerzeile = lOs
    End Function


    ''' <summary>
    ''' Circle of an arc bar from its chord (x1,y1)-(x2,y2) and its rise peStich. The rise lies to
    ''' the left of the chord direction when ezlage.stich is "L", else to the right; a negative
    ''' rise swaps the side. The centre lies on the chord's perpendicular bisector at r - h from
    ''' the chord midpoint, on the side opposite the rise, with r = (c*c/4 + h*h) / (2h).
    ''' When mass(3) starts with "-" (concentric with a given arc) the caller has set centre,
    ''' radius and direction already; they are kept. piViertel 1 or 2 (SPR_B_Gebilde_PruefeViertelkreis)
    ''' gives the quarter circle from a corner to a vertical (1) or horizontal (2) bar: the
    ''' centre is at the corner's x (1) or y (2) on the level of the point on the bar. piRichtung
    ''' returns the chord direction (Direction.GetDiagonal); it stays unchanged on errors.
    ''' </summary>
    Public Sub SPR_B_KreisausStich(ByRef piFeldNr As Short, ByRef ptEingabe As Types.SprossenEingabe, _
                                   ByVal peX1 As Single, ByVal peY1 As Single, _
                                   ByVal peX2 As Single, ByVal peY2 As Single, _
                                   ByVal peStich As Single, _
                                   ByRef peMx As Single, ByRef peMy As Single, ByRef peRadius As Single, _
                                   ByRef piRichtung As Short, ByVal piViertel As Short)
        Dim lOs As Integer = csFehlerzeile
        ' The literal marker equals klModulID + 90.
        csFehlerzeile = 6172090

        ' A concentric request whose centre and radius were already set by the caller returns
        ' unchanged; with radius 0 it is computed like a rise.
        If Left(ptEingabe.mass(3).ToString(), 1) = "-" AndAlso peRadius > 0 Then
            csFehlerzeile = lOs
            Exit Sub
        End If

        Dim dx As Double = peX2 - peX1
        Dim dy As Double = peY2 - peY1
        Dim c As Double = Math.Sqrt(dx * dx + dy * dy)
        ' A chord shorter than 0.001 leaves every output unchanged.
        If c < 0.001 Then
            csFehlerzeile = lOs
            Exit Sub
        End If

        If piViertel = 1 Or piViertel = 2 Then
            Dim bx, by, ax, ay As Single
            If ptEingabe.ezlage.seite1 > 0 And ptEingabe.ezlage.seite1 < 1000 Then
                ' seite1 between 1 and 999 makes point 1 the bar point (b) and point 2 the corner
                ' (a); otherwise the roles swap.
                bx = peX1 : by = peY1 : ax = peX2 : ay = peY2
            Else
                bx = peX2 : by = peY2 : ax = peX1 : ay = peY1
            End If
            If piViertel = 1 Then
                ' Quarter 1 uses the corner's x with the bar's y, quarter 2 the bar's x with the
                ' corner's y. Bar (100,300), corner (400,0) and quarter 1 give centre (400,300)
                ' and radius (300 + 300) / 2 = 300, the mean of both spans.
                peMx = ax : peMy = by
            Else
                peMx = bx : peMy = ay
            End If
            peRadius = CSng((Math.Abs(ax - bx) + Math.Abs(ay - by)) / 2.0R)
            piRichtung = Richtung(peX1, peY1, peX2, peY2, 0).GetDiagonal()
            csFehlerzeile = lOs
            Exit Sub
        End If

        Dim h As Double = Math.Abs(peStich)
        ' A rise below 0.001 leaves the outputs unchanged, so a flat chord yields no circle.
        If h < 0.001 Then
            csFehlerzeile = lOs
            Exit Sub
        End If
        ' Chord 1000 and rise 100 give r = (250000 + 10000) / 200 = 1300, so the centre lies 1200
        ' from the chord midpoint.
        Dim r As Double = (c * c / 4.0R + h * h) / (2.0R * h)
        ' unit normal to the left of the chord direction
        Dim nx As Double = -dy / c
        Dim ny As Double = dx / c
        ' For chord (0,0)-(1000,0) the normal is (0,1); "L" with a positive rise puts the centre
        ' at (500,-1200) and the top of the arc at y 100.
        Dim seite As Double = If(CStr(ptEingabe.ezlage.stich) = "L", 1.0R, -1.0R)
        If peStich < 0 Then seite = -seite
        ' centre = midpoint - seite * n * (r - h)
        peMx = CSng((peX1 + peX2) / 2.0R - seite * nx * (r - h))
        peMy = CSng((peY1 + peY2) / 2.0R - seite * ny * (r - h))
        peRadius = CSng(r)
        piRichtung = Richtung(peX1, peY1, peX2, peY2, 0).GetDiagonal()

        csFehlerzeile = lOs
    End Sub

    ''' <summary>
    ''' x values where the horizontal line y = peY meets the circle (peMx, peMy, peRadius).
    ''' Returns the number of meeting points (0, 1 or 2); with 2, peX1 is the smaller x.
    ''' </summary>
    Public Function SPR_B_KreisXausY(ByVal peMx As Single, ByVal peMy As Single, ByVal peRadius As Single, _
                                     ByVal peY As Single, ByRef peX1 As Single, ByRef peX2 As Single) As Short
        ' Circle (0,0), radius 5 and y 3 give d = 16 and x values -4 and 4; d within plus or minus
        ' 0.01 counts as touching and returns the centre x once.
        Dim d As Double = CDbl(peRadius) * peRadius - CDbl(peY - peMy) * (peY - peMy)
        If d < -0.01 Then Return 0
        If d < 0.01 Then
            peX1 = peMx : peX2 = peMx
            Return 1
        End If
        Dim w As Double = Math.Sqrt(d)
        peX1 = CSng(peMx - w)
        peX2 = CSng(peMx + w)
        Return 2
    End Function

    ''' <summary>
    ''' y values where the vertical line x = peX meets the circle (peMx, peMy, peRadius).
    ''' Returns the number of meeting points (0, 1 or 2); with 2, peY1 is the smaller y.
    ''' </summary>
    Public Function SPR_B_KreisYausX(ByVal peMx As Single, ByVal peMy As Single, ByVal peRadius As Single, _
                                     ByVal peX As Single, ByRef peY1 As Single, ByRef peY2 As Single) As Short
        ' Reuses SPR_B_KreisXausY with the axes swapped, passing the centre as (my, mx) so the
        ' results are y values: circle (2,0), radius 5 and x 5 give -4 and 4.
        Return SPR_B_KreisXausY(peMy, peMx, peRadius, peX, peY1, peY2)
    End Function

End Module
