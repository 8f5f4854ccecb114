' Classifies a glass pane's outline into a model number and a price number, then loads the
' surcharge data for that price number. GLAS_MODELL_Scheibe walks the pane's linked side list in
' the global arrays into an outline array and passes it to GLAS_MODELL_Ermittlung.
' GLAS_MODELL_Ermittlung encodes each side as a letter from its type, corner angle and
' orientation, and matches the resulting string, also in rotated forms, against the catalogue from
' GLAS_MODELL_MusterBelegen. It then settles the result through GLAS_MODELL_Daten and one of the
' two lookup tables. The surcharge read goes either to a Btrieve-backed cache (BSmodell) or to an
' exchange service keyed by supplier, and every routine saves csFehlerzeile, sets its own code and
' restores it on each normal exit.
Option Explicit On

Imports Telbetra.Construction.Text
Imports Telbetra.Construction.Types
Imports Telbetra.Construction.Services.Outgoing
Imports Telbetra.Framework.Exchange

Public Module erf025

  ''' <summary>
  ''' The error line codes set below (6010002 to 6010014) lie just above this module ID.
  ''' </summary>
  Private Const klModul As Short = 6010 'Modulnummer
  Private Const klModulID As Integer = 6010000 'ModulID; Modulnummer * 1000

  ''' <summary>
  ''' Results land in ptModellscheibe(1): model number, price number and, for circles, radius, width
  ''' and height. piAnz is set to piAnzS, and ptModellseite is filled from index 1 up to that count.
  ''' pbMitAufschlagLesen only governs the surcharge read at the end; the two circle exits read it
  ''' unconditionally.
  ''' </summary>
  Public Sub GLAS_MODELL_Ermittlung(
                ByRef piAnzS As Short, _
                ByRef ptUmriss() As berechnungbildgrenzen, _
                ByRef ptModellscheibe() As Modelltyp, _
                ByRef piAnz As Short, _
                ByRef ptModellseite() As modellseite, _
                pbGlasProdukt As Boolean, _
                psLieferant As String, _
                Optional pbMitAufschlagLesen As Boolean = True)

    ' Saved so each of the three exits below can restore the caller's error line.
    Dim lCsFehlerzeileAlt As Integer = csFehlerzeile

    csFehlerzeile = 6010002

    Dim i As Short, iFolgeI As Short
    Dim lgScheibe As Boolean
    Dim liSeite As Short
    Dim lsMuster As String = String.Empty
    Dim lsTeilmuster As String = String.Empty
    Dim liIndex() As Short
    Dim llProd As Boolean

    ' llProd only affects the surcharge read. The choice between the two lookup tables and the
    ' value passed to GLAS_MODELL_Extras still use pbGlasProdukt alone.
    If (gbKomplettesGlasProdukt) Then
      llProd = True
    Else
      llProd = pbGlasProdukt
    End If

    piAnz = piAnzS
    ' Sides are stored from index 1, so piAnz is the upper bound and index 0 is left unused.
    ReDim Preserve ptModellseite(piAnz)
    Utility.Initialize(ptModellseite)

    For i = 1 To piAnzS
      ptModellseite(i).typ = ptUmriss(i).typ
      ptModellseite(i).ax = ptUmriss(i).koord.ax
      ptModellseite(i).ay = ptUmriss(i).koord.ay
      ptModellseite(i).ex = ptUmriss(i).koord.ex
      ptModellseite(i).ey = ptUmriss(i).koord.ey
      ' kurs arrives as text. Val takes the leading number and Fix truncates toward zero, so
      ' "12.7" gives 12 and non-numeric text gives 0.
      ptModellseite(i).kurs = CShort(Fix(Val(ptUmriss(i).kurs)))
      ptModellseite(i).mpx = ptUmriss(i).mpx
      ptModellseite(i).mpy = ptUmriss(i).mpy
      ptModellseite(i).radius = ptUmriss(i).radius
    Next i

    'Spezialfall Halbkreis
    If (piAnz = 1) Then
      ' A single-side outline is taken as a circle. The diameter is used as both width and height,
      ' so radius 300 gives 600 by 600, with model 74 and price 200, the same pair that pattern
      ' "K" yields in the lookup tables.
      ptModellscheibe(1).tOnline.eRadius(0) = ptModellseite(piAnz).radius
      ptModellscheibe(1).tOnline.eBreite(0) = ptModellseite(piAnz).radius * 2
      ptModellscheibe(1).tOnline.eHoehe(0) = ptModellscheibe(1).tOnline.eBreite(0)
      ptModellscheibe(1).tOnline.iModellNr = 74
      ptModellscheibe(1).iPreisnummer = 200

      GLAS_MODELL_LeseProzentAufschlag(ptModellscheibe(1).iPreisnummer, llProd, psLieferant)

      csFehlerzeile = lCsFehlerzeileAlt
      Exit Sub
    End If

    'Muster zusammenstellen
    lsMuster = String.Empty
    ' Builds one character per side; the characters form the pattern string matched against the
    ' catalogue.
    For i = 1 To piAnz
      iFolgeI = i + 1
      ' Wraps the last side to side 1, so the closing corner's angle is also measured.
      If iFolgeI > piAnz Then iFolgeI = 1
      ' The angle is taken at the corner between side i and its successor, using side i's start
      ' and end points and the successor's end point.
      ptModellseite(i).wi = ALLG_Winkel(" ", ptModellseite(i).ex, ptModellseite(i).ey, ptModellseite(i).ax, ptModellseite(i).ay, ptModellseite(iFolgeI).ex, ptModellseite(iFolgeI).ey, 3.141593)
      ptModellseite(i).lage = Vonrechtsoderlinks("O", 0, ptModellseite(i).ax, ptModellseite(i).ay, ptModellseite(i).ex, ptModellseite(i).ey, ptModellseite(iFolgeI).ex, ptModellseite(iFolgeI).ey)
      ' Letter arithmetic from 'A' (65): types "i" or "k" add 3 and type "a" adds 6; an angle of
      ' exactly 90 adds 1 and above 90 adds 2. A straight side gives A, B or C, and type "i" at
      ' 120 degrees gives 65+3+2 = 70, 'F'.
      liSeite = Asc("A")

      If (ptModellseite(i).typ = "i" Or ptModellseite(i).typ = "k") Then
        liSeite = liSeite + 3
      ElseIf (ptModellseite(i).typ = "a") Then
        liSeite = liSeite + 6
      End If

      If (ptModellseite(i).wi = 90) Then
        liSeite = liSeite + 1
      ElseIf (ptModellseite(i).wi > 90) Then
        liSeite = liSeite + 2
      End If
      If (ptModellseite(i).lage = -1) Then
        ' Adding 32 turns the letter into its lowercase form, e.g. 'B' becomes 'b', marking a side
        ' whose lage is -1.
        liSeite = liSeite + 32 'Spiegeln
      End If
      lsMuster = lsMuster + StringTools.Chr(liSeite)

    Next i


    'Preiszuschlag und Nummer der Scheibe bestimmen
    GLAS_MODELL_MusterBelegen(lsTeilmuster)
    ' lsTeilmuster now holds the catalogue, with each entry enclosed in spaces so InStr below only
    ' matches a whole entry, never a fragment of a longer one.
    lgScheibe = False
    ' Counts how many left rotations were needed before a match; it is passed on to
    ' GLAS_MODELL_Extras.
    Dim liAnzahlDreh As Short = 0

    ' Tries the pattern as built first; for example "BCAC" matches directly.
    If InStr(lsTeilmuster, " " & lsMuster & " ") > 0 Then
      lgScheibe = True
    Else
      ' Otherwise the first character is moved to the end up to Len-1 times, trying each start
      ' side. "CBCA" becomes "BCAC" and matches with liAnzahlDreh = 1. Without a match, lsMuster
      ' is left at the last rotation and the counter equals Len-1.
      For i = 1 To Len(lsMuster) - 1
        liAnzahlDreh = liAnzahlDreh + 1
        lsMuster = Mid(lsMuster, 2) & Mid(lsMuster, 1, 1)
        If InStr(lsTeilmuster, " " & lsMuster & " ") > 0 Then
          lgScheibe = True
          Exit For
        End If
      Next i
    End If

    ' Starts as the identity mapping of side positions 1..piAnz. Its entries after
    ' GLAS_MODELL_Daten decide the reference side below.
    ReDim liIndex(piAnz)
    For i = 1 To piAnz
      liIndex(i) = i
    Next i

    'Extras (z.Z. nur Kreisdurchbrueche)
    GLAS_MODELL_Extras(lgScheibe, lsMuster, liAnzahlDreh, piAnz, ptModellseite, liIndex, ptModellscheibe, pbGlasProdukt)

    'Sonderfall, Kreisdurchbruch CBCBC mit Halbkreis 
    If (lsMuster = "DD2") Then
      ' Pattern "DD2", as left after GLAS_MODELL_Extras, is finished like the single-side circle.
      ' The radius goes to eRadius(1) instead of eRadius(0), and the surcharge is read regardless
      ' of pbMitAufschlagLesen.
      ptModellscheibe(1).tOnline.eRadius(1) = ptModellseite(1).radius
      ptModellscheibe(1).tOnline.eBreite(0) = ptModellseite(1).radius * 2
      ptModellscheibe(1).tOnline.eHoehe(0) = ptModellscheibe(1).tOnline.eBreite(0)
      ptModellscheibe(1).tOnline.iModellNr = 74
      ptModellscheibe(1).iPreisnummer = 200

      GLAS_MODELL_LeseProzentAufschlag(ptModellscheibe(1).iPreisnummer, llProd, psLieferant)

      csFehlerzeile = lCsFehlerzeileAlt
      Exit Sub
    End If

    ' lgScheibe is tested again inside because GLAS_MODELL_Daten receives the flag, and the model
    ' lookup only runs if it is still set after that call.
    If (lgScheibe) Then

      'ggf. Scheibe noch spiegeln
      'Aufruf der Scheibenfunktion
      GLAS_MODELL_Daten(lgScheibe, lsMuster, piAnz, ptModellseite, liIndex, ptModellscheibe)

      If (lgScheibe) Then
        ' For these two patterns the reference side is the third mapped side; every other pattern
        ' uses the first.
        If (lsMuster = "ACCA3" Or lsMuster = "ACCA4") Then
          ptModellscheibe(1).iBezugsseite = liIndex(3)
        Else
          ptModellscheibe(1).iBezugsseite = liIndex(1)
        End If

        ' The table choice follows pbGlasProdukt, not llProd, so a complete-product setting
        ' changes the surcharge source but not the price numbers chosen here.
        If (pbGlasProdukt) Then
          GLAS_MODELL_HoleNrProdukt(ptModellscheibe, lsMuster)
        Else
          GLAS_MODELL_HoleNr(ptModellscheibe, lsMuster)
        End If

      End If
    End If


    ' No catalogue match: model -1 and price number 990, the same fallback the lookup tables give
    ' for unknown patterns.
    If Not lgScheibe Then
      ptModellscheibe(1).tOnline.iModellNr = -1
      If gbGlasProdukt Then
        ptModellscheibe(1).iPreisnummer = 990
      Else
        ptModellscheibe(1).iPreisnummer = 990
      End If
    End If

    ' The price number, not the model number, is what the surcharge routines use as their key.
    If (pbMitAufschlagLesen) Then
      GLAS_MODELL_LeseProzentAufschlag(ptModellscheibe(1).iPreisnummer, llProd, psLieferant)
    End If

    csFehlerzeile = lCsFehlerzeileAlt

  End Sub

  ''' <summary>
  ''' Maps the finished pattern to a model and price number for the non-product case. Most cases
  ''' carry a suffix (digit, "I" or "P") that the catalogue entries lack, so they match the string
  ''' as left by GLAS_MODELL_Extras and GLAS_MODELL_Daten. Only element 1 of ptModell is written.
  ''' </summary>
  Public Sub GLAS_MODELL_HoleNr(ByRef ptModell() As Modelltyp, ByRef psMuster As String)

    Dim lCsFehlerzeileAlt As Integer = csFehlerzeile

    csFehlerzeile = 6010004

    Dim liModell As Short
    Dim liPreis As Short

    Select Case psMuster
      Case "AD1"
        liModell = 82 : liPreis = 160
      Case "AD2"
        liModell = 86 : liPreis = 160
      Case "BAA1"
        liModell = 1 : liPreis = 31
      Case "BAA2"
        liModell = 2 : liPreis = 31
      Case "AAA1"
        liModell = 3 : liPreis = 30
      Case "AAA2", "ACA2"
        liModell = 5 : liPreis = 30
      Case "BBBB"
        liModell = 0 : liPreis = 0
      Case "BACB"
        liModell = 11 : liPreis = 10
      Case "BCAB"
        liModell = 12 : liPreis = 10
      Case "BACA1"
        liModell = 13 : liPreis = 40
      Case "BACA2"
        liModell = 14 : liPreis = 40
      Case "BCAA", "BCBA", "BCCA"
        liModell = 15 : liPreis = 40
      Case "AACB", "ABCB", "ACCB"
        liModell = 16 : liPreis = 40
      Case "BCAC1"
        liModell = 17 : liPreis = 40
      Case "BCAC2"
        liModell = 18 : liPreis = 40
      Case "ACAC1"
        liModell = 19 : liPreis = 110
      Case "ACAC2"
        liModell = 20 : liPreis = 110
      Case "ACAC3"
        liModell = 23 : liPreis = 120
      Case "ACAC4"
        liModell = 24 : liPreis = 120
      Case "ACCA1"
        liModell = 21 : liPreis = 90
      Case "AACA1"
        liModell = 25 : liPreis = 60
      Case "AACA2"
        liModell = 26 : liPreis = 60
      Case "AACA3"
        liModell = 27 : liPreis = 210
      Case "AACA4"
        liModell = 28 : liPreis = 210
      Case "ACAC5"
        liModell = 29 : liPreis = 210
      Case "ACAC6"
        liModell = 30 : liPreis = 210
      Case "ACCA3"
        liModell = 31 : liPreis = 60
      Case "ACCA4"
        liModell = 32 : liPreis = 60
      Case "BBCCB1"
        liModell = 41 : liPreis = 20
      Case "BBCCB2"
        liModell = 42 : liPreis = 20
      Case "BACCB"
        liModell = 43 : liPreis = 70
      Case "BCCAB"
        liModell = 44 : liPreis = 70
      Case "BCACB1", "BCBCB1", "BCCCB1"
        liModell = 45 : liPreis = 130
      Case "BCCCA1"
        liModell = 47 : liPreis = 50
      Case "ACCCB1"
        liModell = 48 : liPreis = 50
      Case "BCCAC1"
        liModell = 49 : liPreis = 50
      Case "CACCB1"
        liModell = 50 : liPreis = 50
      Case "CAAAC1", "CABAC1", "CACAC1", "CBABC1", "CBCBC1", "CCACC1", "CCCCC1"
        liModell = 51 : liPreis = 990
      Case "BCCCCB1"
        liModell = 61 : liPreis = 100
      Case "BCCBCC1"
        liModell = 63 : liPreis = 990
      Case "BCCBCC2"
        liModell = 64 : liPreis = 990
      Case "CACCAC1", "BCCBCC3", "CCCCCC1"
        liModell = 65 : liPreis = 990
      Case "CCCCCCCC1"
        liModell = 69 : liPreis = 990
      Case "K"
        liModell = 74 : liPreis = 200
      Case "ADA1", "ADB1"
        liModell = 76 : liPreis = 170
      Case "ADAI", "ADBI", "ADCI"
        liModell = 77 : liPreis = 990
      Case "ADA2", "ADB2", "AEA", "AEB", "AFA", "AFB"
        liModell = 79 : liPreis = 170
      Case "ADA3", "ABD", "ACD"
        liModell = 80 : liPreis = 170
      Case "BBEB1"
        liModell = 81 : liPreis = 80
      Case "BAFB"
        liModell = 83 : liPreis = 140
      Case "BAFBP"
        ' Variants ending in "P" keep a real price number but get model -1. GLAS_MODELL_Scheibe
        ' therefore sizes them from the pane's extents, as it does for unknown shapes.
        liModell = -1 : liPreis = 140
      Case "BCDB"
        liModell = 84 : liPreis = 140
      Case "BCDBP"
        liModell = -1 : liPreis = 140
      Case "BBEB2"
        liModell = 85 : liPreis = 150
      Case "BCFCFB1"
        liModell = 87 : liPreis = 180
      Case "BCFCFB2"
        liModell = 88 : liPreis = 180
      Case "CFCFCFCF1"
        liModell = 89 : liPreis = 190
      Case "BCFBB", "BBCFB"
        liModell = -1 : liPreis = 181
      Case "CFCFCFB1"
        liModell = -1 : liPreis = 191
      ' Any unlisted pattern gets model -1 and price 990.
      Case Else
        liModell = -1 : liPreis = 990
    End Select

    ptModell(1).tOnline.iModellNr = liModell
    ptModell(1).iPreisnummer = liPreis

    csFehlerzeile = lCsFehlerzeileAlt

  End Sub

  ''' <summary>
  ''' Same model numbers as GLAS_MODELL_HoleNr but several differing price numbers: AAA1 gives 32
  ''' instead of 30, BCAA gives 41 instead of 40, CAAAC1 gives 51 instead of 990, ADA1 and ADB1 are
  ''' split into 171 and 170, and "ABD1" is an extra case giving 80 and 170.
  ''' </summary>
  Public Sub GLAS_MODELL_HoleNrProdukt(ByRef ptModell() As Modelltyp, ByRef psMuster As String)

    Dim lCsFehlerzeileAlt As Integer = csFehlerzeile

    csFehlerzeile = 6010005

    Dim liModell As Short
    Dim liPreis As Short

    Select Case psMuster
      Case "AD1"
        liModell = 82 : liPreis = 160
      Case "AD2"
        liModell = 86 : liPreis = 160
      Case "BAA1"
        liModell = 1 : liPreis = 31
      Case "BAA2"
        liModell = 2 : liPreis = 31
      Case "AAA1"
        liModell = 3 : liPreis = 32
      Case "AAA2", "ACA2"
        liModell = 5 : liPreis = 30
      Case "BBBB"
        liModell = 0 : liPreis = 0
      Case "BACB"
        liModell = 11 : liPreis = 10
      Case "BCAB"
        liModell = 12 : liPreis = 10
      Case "BACA1"
        liModell = 13 : liPreis = 40
      Case "BACA2"
        liModell = 14 : liPreis = 40
      Case "BCAA", "BCBA", "BCCA"
        liModell = 15 : liPreis = 41
      Case "AACB", "ABCB", "ACCB"
        liModell = 16 : liPreis = 41
      Case "BCAC1"
        liModell = 17 : liPreis = 42
      Case "BCAC2"
        liModell = 18 : liPreis = 42
      Case "ACAC1"
        liModell = 19 : liPreis = 110
      Case "ACAC2"
        liModell = 20 : liPreis = 110
      Case "ACAC3"
        liModell = 23 : liPreis = 120
      Case "ACAC4"
        liModell = 24 : liPreis = 120
      Case "ACCA1"
        liModell = 21 : liPreis = 90
      Case "AACA1"
        liModell = 25 : liPreis = 60
      Case "AACA2"
        liModell = 26 : liPreis = 60
      Case "AACA3"
        liModell = 27 : liPreis = 210
      Case "AACA4"
        liModell = 28 : liPreis = 210
      Case "ACAC5"
        liModell = 29 : liPreis = 210
      Case "ACAC6"
        liModell = 30 : liPreis = 210
      Case "ACCA3"
        liModell = 31 : liPreis = 60
      Case "ACCA4"
        liModell = 32 : liPreis = 60
      Case "BBCCB1"
        liModell = 41 : liPreis = 20
      Case "BBCCB2"
        liModell = 42 : liPreis = 20
      Case "BACCB"
        liModell = 43 : liPreis = 70
      Case "BCCAB"
        liModell = 44 : liPreis = 70
      Case "BCACB1", "BCBCB1", "BCCCB1"
        liModell = 45 : liPreis = 130
      Case "BCCCA1"
        liModell = 47 : liPreis = 50
      Case "ACCCB1"
        liModell = 48 : liPreis = 50
      Case "BCCAC1"
        liModell = 49 : liPreis = 52
      Case "CACCB1"
        liModell = 50 : liPreis = 52
      Case "CAAAC1", "CABAC1", "CACAC1", "CBABC1", "CBCBC1", "CCACC1", "CCCCC1"
        liModell = 51 : liPreis = 51
      Case "BCCCCB1"
        liModell = 61 : liPreis = 100
      Case "BCCBCC1"
        liModell = 63 : liPreis = 101
      Case "BCCBCC2"
        liModell = 64 : liPreis = 101
      Case "CACCAC1", "BCCBCC3", "CCCCCC1"
        liModell = 65 : liPreis = 103
      Case "CCCCCCCC1"
        liModell = 69 : liPreis = 208
      Case "K"
        liModell = 74 : liPreis = 200
      Case "ADA1"
        liModell = 76 : liPreis = 171
      Case "ADB1"
        liModell = 76 : liPreis = 170
      Case "ADAI", "ADBI", "ADCI"
        liModell = 77 : liPreis = 990
      Case "ADA2", "ADB2", "AEA", "AEB", "AFA", "AFB"
        liModell = 79 : liPreis = 172
      Case "ADA3", "ABD", "ACD"
        liModell = 80 : liPreis = 172
      Case "ABD1"
        liModell = 80 : liPreis = 170
      Case "BBEB1"
        liModell = 81 : liPreis = 80
      Case "BAFB"
        liModell = 83 : liPreis = 140
      Case "BAFBP"
        liModell = -1 : liPreis = 140
      Case "BCDB"
        liModell = 84 : liPreis = 140
      Case "BCDBP"
        liModell = -1 : liPreis = 140
      Case "BBEB2"
        liModell = 85 : liPreis = 150
      Case "BCFCFB1"
        liModell = 87 : liPreis = 180
      Case "BCFCFB2"
        liModell = 88 : liPreis = 180
      Case "CFCFCFCF1"
        liModell = 89 : liPreis = 190
      Case "BCFBB", "BBCFB"
        liModell = -1 : liPreis = 181
      Case "CFCFCFB1"
        liModell = -1 : liPreis = 191
      Case Else
        liModell = -1 : liPreis = 990
    End Select

    ptModell(1).tOnline.iModellNr = liModell
    ptModell(1).iPreisnummer = liPreis

    csFehlerzeile = lCsFehlerzeileAlt

  End Sub

  ''' <summary>
  ''' piModellNr carries a price number here. The product path caches per price number and supplier;
  ''' the other path caches per price number only.
  ''' </summary>
  Public Sub GLAS_MODELL_LeseProzentAufschlag(ByRef piModellNr As Short, pbGlasProdukt As Boolean, psLieferant As String)

    Dim lCsFehlerzeileAlt As Integer = csFehlerzeile
    csFehlerzeile = 6010006

    If pbGlasProdukt Then
      GLAS_MODELL_LeseProzentAufschlag_GlasProdukt(piModellNr, psLieferant)
    Else
      GLAS_MODELL_LeseProzentAufschlag_GlasArt(piModellNr)
    End If

    csFehlerzeile = lCsFehlerzeileAlt

  End Sub

  ''' <summary>
  ''' Returns the catalogue of base patterns used for matching. Since every entry has its own
  ''' leading and trailing space, neighbours are separated by two spaces; for example, " BAA " can
  ''' only match "BAA", not part of "BBAA".
  ''' </summary>
  Public Sub GLAS_MODELL_MusterBelegen(ByRef psMuster As String)

    Dim lCsFehlerzeileAlt As Integer = csFehlerzeile

    csFehlerzeile = 6010008

    ' 450 is only the initial capacity; the builder grows if the entries exceed it.
    Dim lsb As New System.Text.StringBuilder(450)

    lsb.Append(" AD ")
    lsb.Append(" BAA ")
    lsb.Append(" AAA ")
    lsb.Append(" ACA ")
    lsb.Append(" BBBB ")
    lsb.Append(" BACB ")
    lsb.Append(" BCAB ")
    lsb.Append(" BACA ")
    lsb.Append(" BCAA ")
    lsb.Append(" BCBA ")
    lsb.Append(" BCCA ")
    lsb.Append(" AACB ")
    lsb.Append(" ABCB ")
    lsb.Append(" ACCB ")
    lsb.Append(" BCAC ")
    lsb.Append(" ACAC ")
    lsb.Append(" ACCA ")
    lsb.Append(" AACA ")
    lsb.Append(" ACCC ")
    lsb.Append(" BBCCB ")
    lsb.Append(" BACCB ")
    lsb.Append(" BCCAB ")
    lsb.Append(" BCACB ")
    lsb.Append(" BCBCB ")
    lsb.Append(" BCCCB ")
    lsb.Append(" BCCCA ")
    lsb.Append(" ACCCB ")
    lsb.Append(" BCCAC ")
    lsb.Append(" CACCB ")
    lsb.Append(" CAAAC ")
    lsb.Append(" CABAC ")
    lsb.Append(" CACAC ")
    lsb.Append(" CBABC ")
    lsb.Append(" CBCBC ")
    lsb.Append(" CCACC ")
    lsb.Append(" CCBCC ")
    lsb.Append(" CCCCC ")
    lsb.Append(" BCCCCB ")
    lsb.Append(" BCCBCC ")
    lsb.Append(" CACCAC ")
    lsb.Append(" CCCCCC ")
    lsb.Append(" ADA ")
    lsb.Append(" ADB ")
    lsb.Append(" ADAI ")
    lsb.Append(" ADBI ")
    lsb.Append(" ADCI ")
    lsb.Append(" AEA ")
    lsb.Append(" AEB ")
    lsb.Append(" AFA ")
    lsb.Append(" AFB ")
    lsb.Append(" ACD ")
    lsb.Append(" ABD ")
    lsb.Append(" BBEB ")
    lsb.Append(" BAFB ")
    lsb.Append(" BCDB ")
    lsb.Append(" BCFCFB ")
    lsb.Append(" CFCFCFCF ")
    lsb.Append(" BCFBB ")
    lsb.Append(" BBCFB ")
    lsb.Append(" CFCFCFB ")
    lsb.Append(" CFCFCFCF ")
    lsb.Append(" CCCCCCCC ")
    psMuster = lsb.ToString()

    csFehlerzeile = lCsFehlerzeileAlt

  End Sub

  ''' <summary>
  ''' Follows the side chain from BSglas(piGlasNr).aptr through each side's wptr until it returns to
  ''' the starting side, so the chain must be circular. Each side becomes one outline entry, with
  ''' arc centre and radius added when bptr points to a BSbogen entry.
  ''' </summary>
  Public Sub GLAS_MODELL_Scheibe(ByRef piGlasNr As Short, _
              ByRef ptModellscheibe() As Modelltyp, _
              ByRef piAnz As Short, _
              ByRef ptModellseite() As modellseite, _
              pbGlasProdukt As Boolean, _
              psLieferant As String)

    Dim lCsFehlerzeileAlt As Integer = csFehlerzeile

    csFehlerzeile = 6010010

    Dim liLaufAlt As Short, liLauf As Short, liSeite As Short, liBogen As Short
    Dim tUmrissP1 As New echtkoord
    Dim ptUmriss(1) As berechnungbildgrenzen
    Utility.Initialize(ptUmriss)

    liLaufAlt = BSglas(piGlasNr).aptr
    liLauf = liLaufAlt
    liSeite = 0

    Do
      liSeite = liSeite + 1

      ' Grows the outline by one entry per visited side, so liSeite ends as the side count.
      ReDim Preserve ptUmriss(liSeite)
      Utility.Initialize(ptUmriss)

      ptUmriss(liSeite).typ = BSglasseite(liLauf).typ
      ptUmriss(liSeite).koord = BSglasseite(liLauf).tKoord.Clone
      ptUmriss(liSeite).kurs = BSglasseite(liLauf).sKurs

      liBogen = BSglasseite(liLauf).bptr

      ' A bptr of 0 or less means the side has no arc data and mpx, mpy and radius are not set.
      If (liBogen > 0) Then
        ptUmriss(liSeite).mpx = BSbogen(liBogen).mpx
        ptUmriss(liSeite).mpy = BSbogen(liBogen).mpy
        ptUmriss(liSeite).radius = BSbogen(liBogen).radius
      End If
      liLauf = BSglasseite(liLauf).wptr
    Loop Until (liLauf = liLaufAlt)

    ' Only the first optional parameter is omitted here, so the surcharge is always read for panes
    ' classified this way.
    GLAS_MODELL_Ermittlung(liSeite, ptUmriss, ptModellscheibe, piAnz, ptModellseite, pbGlasProdukt, psLieferant)

    ' Shapes without a model number get width and height from the extents GRZ_glas returns in
    ' tUmrissP1; ax 100 and ex 1300 give a width of 1200.
    If (ptModellscheibe(1).tOnline.iModellNr = -1) Then
      GRZ_glas(piGlasNr, tUmrissP1, " ")
      ptModellscheibe(1).tOnline.eBreite(0) = tUmrissP1.ex - tUmrissP1.ax
      ptModellscheibe(1).tOnline.eHoehe(0) = tUmrissP1.ey - tUmrissP1.ay

    End If

    csFehlerzeile = lCsFehlerzeileAlt

  End Sub

  ''' <summary>
  ''' Loads the surcharge record for a price number once into BSmodell. The entry is appended before
  ''' reading, so a failed read stays cached with its error code and is not retried on later calls.
  ''' </summary>
  Public Sub GLAS_MODELL_LeseProzentAufschlag_GlasArt(ByRef piModellNr As Short)

    Dim lCsFehlerzeileAlt As Integer = csFehlerzeile
    csFehlerzeile = 6010012

    Dim i As Short, liModellBTR As Short
    Dim liStatus As Short
    Dim liLock As Short, llModellPtr As Short
    Dim tsatz As New UmModellscheibe 'Modellscheibe
    Dim tKeyBuff As New Byte3 'BTRIEVE-KEY 0,3 Byte
    Dim tdata() As Byte 'BTRIEVE-DATENPUFFER
    Dim liSizeOf As Integer

    For i = 1 To BSz.iModell
      If (BSmodell(i).iModellNr = piModellNr) Then
        csFehlerzeile = lCsFehlerzeileAlt
        Exit Sub
      End If
    Next i
    BSz.iModell = BSz.iModell + 1
    ReDim Preserve BSmodell(BSz.iModell)
    Utility.Initialize(BSmodell)

    BSmodell(BSz.iModell).iModellNr = piModellNr
    ' Price number 990 is looked up under record key 1.
    If piModellNr = 990 Then
      liModellBTR = 1
    Else
      liModellBTR = piModellNr
    End If


    ' File slot 11 is opened on demand. If it still is not open, the new entry keeps only its
    ' number and no error code is set.
    If Not CSoffen(11) Then
      Erf005.PGM_OeffneGL1()
      If Not CSoffen(11) Then
        csFehlerzeile = lCsFehlerzeileAlt
        Exit Sub
      End If
    End If

    AufbauBtrKeyAllg("m", 0, True, 2, liModellBTR, False, 0, 0, False, "", 0, tKeyBuff.y)
    llModellPtr = 0

    liLock = 255
    liSizeOf = tsatz.SizeOf

    ' ReDim with an upper bound of liSizeOf gives liSizeOf + 1 bytes, one more than the record
    ' size passed to the read.
    ReDim tdata(liSizeOf)

    ' Exact-key read of the record whose key was built into tKeyBuff above.
    liStatus = BTRCALL(BtrOpCodes.GETEQUAL, gtCSblk(11).y, tdata, liSizeOf, tKeyBuff.y, liLock, llModellPtr)

    'lesen OK?
    Select Case liStatus

      Case 0 'LESEN O.K.
        tsatz.Deserialize(tdata)

        ' The three percentages are stored as single-precision byte fields and are rounded to two
        ' decimals after conversion.
        BSmodell(BSz.iModell).eGlas = ByteBuffer.ToSingle(tsatz.eGlas.y)
        BSmodell(BSz.iModell).eGlas = ALLG_Runden(BSmodell(BSz.iModell).eGlas, 2)
        BSmodell(BSz.iModell).eSandwich = ByteBuffer.ToSingle(tsatz.eSandwich.y)
        BSmodell(BSz.iModell).eSandwich = ALLG_Runden(BSmodell(BSz.iModell).eSandwich, 2)
        BSmodell(BSz.iModell).eSprosse = ByteBuffer.ToSingle(tsatz.eSprosse.y)
        BSmodell(BSz.iModell).eSprosse = ALLG_Runden(BSmodell(BSz.iModell).eSprosse, 2)

      Case 4 'SATZ NICHT GEFUNDEN

        ' Btrieve status 4 is key-not-found and is recorded as 3213. Any other non-zero status is
        ' stored as 100 plus the status, so status 2 becomes 102.
        BSmodell(BSz.iModell).iFehler = 3213

      Case Else 'LESEFEHLER

        BSmodell(BSz.iModell).iFehler = 100 + liStatus

    End Select

    csFehlerzeile = lCsFehlerzeileAlt

  End Sub

  ''' <summary>
  ''' Skips the request when gtModell already holds this price number for this supplier. Otherwise
  ''' it calls the exchange service once for the whole supplier rather than for the single number.
  ''' </summary>
  Public Sub GLAS_MODELL_LeseProzentAufschlag_GlasProdukt(piModellNr As Short, psLieferant As String)

    Dim lCsFehlerzeileAlt As Integer = csFehlerzeile
    csFehlerzeile = 6010014

    For i As Short = 1 To gtGPz.iModell
      If (gtModell(i).iModellNr = piModellNr AndAlso gtModell(i).sLieferant = psLieferant) Then
        csFehlerzeile = lCsFehlerzeileAlt
        Exit Sub
      End If
    Next

    Try
      StdGlasGetModellZuschlaegeService.Execute(psLieferant)
    Catch ex As ExchangeException
      ' Only ExchangeException is caught; it is recorded and evaluated without rethrowing, so the
      ' caller continues. Any other exception leaves csFehlerzeile at 6010014.
      ALLG_FEHL_aufnehmen(2, 550, 0, ex.Message, 95, False)
      ALLG_FEHL_auswerten(0)
    End Try

    csFehlerzeile = lCsFehlerzeileAlt

  End Sub

End Module
