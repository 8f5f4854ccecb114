Imports Telbetra.Construction
Imports Telbetra.Construction.Types
Imports Xunit

Namespace Kernel

    ''' <summary>
    ''' SPR_B_Felder: eine senkrechte Sprosse (Breite 30, Achse x = 500) teilt ein Sprossenfeld
    ''' 1000 x 1200 in die Felder Chr(1) links bis x = 485 und Chr(2) rechts ab x = 515; die
    ''' Seiten an der Sprosse verweisen mit ±(5000 + Sprosse) auf sie.
    ''' </summary>
    ' The kernel keeps its state in module globals, so these classes never run in parallel.
    <Collection("Kernel globals")>
    Public Class BarFieldTests

        ''' <summary>
        ''' Walks the ring of a field's sides from fptr along wptr until it is back at the start.
        ''' Each entry is "x/y/original side" of a side's start point, with coordinates rounded by
        ''' CInt. The count cap ends the loop on a ring that never closes; the caller then sees more
        ''' than 20 entries instead of a hang.
        ''' </summary>
        Private Shared Function Ecken(ByVal piFeld As Short) As List(Of String)
            Dim l As New List(Of String)
            Dim s As Short = BSsprfeld(piFeld).fptr
            Do
                l.Add(CInt(BSsprfeldseite(s).ax).ToString() & "/" & CInt(BSsprfeldseite(s).ay).ToString() & "/" & BSsprfeldseite(s).urseite.ToString())
                s = BSsprfeldseite(s).wptr
            Loop Until s = BSsprfeld(piFeld).fptr Or l.Count > 20
            Return l
        End Function

        Private Shared Function FeldIndex(ByVal psUf As String) As Short
            For i As Short = 1 To BSz.sprueb
                ' uf is compared on its first five characters, with the searched key padded with
                ' NULs. For example, ChrW(1) & ChrW(1) becomes 1,1,0,0,0. Entries marked "F" are
                ' freed and skipped, and 0 means no match.
                If Left(BSsprfeld(i).uf.ToString(), 5) = Left(psUf & New String(ControlChars.NullChar, 5), 5) AndAlso CStr(BSsprfeld(i).kz) <> "F" Then Return i
            Next
            Return 0
        End Function

        <Fact>
        Public Sub SenkrechteSprosseTeiltFeld()
            ' Variableninit clears the tables for the material as it stands; start from the unset one.
            CSaftmerk.material = New Material(MaterialType.Unknown)
            Variableninit("123456789")
            ' Plastics is set only after Variableninit, so the tables are cleared for the unset
            ' material while the split itself runs as plastics.
            CSaftmerk.material = New Material(MaterialType.Plastics)
            ' Key of the parent field: 1 in the first position, then four NULs.
            Dim sUf As String = ChrW(1) & New String(ControlChars.NullChar, 4)

            ' Feld 1: Rechteck, Seiten links hoch, oben, rechts runter, unten
            Dim x() As Single = {0, 0, 1000, 1000}
            ' The corners go (0,0), (0,1200), (1000,1200), (1000,0), with course codes 1, 3, 5 and
            ' 7 for left, top, right and bottom.
            Dim y() As Single = {0, 1200, 1200, 0}
            Dim k() As Char = {"1"c, "3"c, "5"c, "7"c}
            BSz.sprfeld = 4
            ' Index 0 stays unused. The bar table and the glass table get the same ring, so both
            ' splits start from identical geometry.
            ReDim BSsprfeldseite(4) : Utility.Initialize(BSsprfeldseite)
            BSz.hsprfeld = 4
            ReDim HSsprfeldseite(4) : Utility.Initialize(HSsprfeldseite)
            For i As Short = 1 To 4
                For Each t() As Tsprossenfeldseite In {BSsprfeldseite, HSsprfeldseite}
                    t(i).kz = ChrW(0) : t(i).typ = "l"c : t(i).kurs = k(i - 1)
                    ' urseite = i lets the split pieces keep their original side number; that is
                    ' what the "/1" and "/3" in the expected corners check.
                    t(i).urseite = i : t(i).ax = x(i - 1) : t(i).ay = y(i - 1)
                    ' Side 4 links back to side 1, closing the ring that Ecken walks.
                    t(i).wptr = CShort(If(i = 4, 1, i + 1))
                Next
            Next
            BSz.sprueb = 1
            ReDim BSsprfeld(1) : Utility.Initialize(BSsprfeld)
            BSsprfeld(1).kz = ChrW(0) : BSsprfeld(1).uf = sUf
            BSsprfeld(1).fptr = 1 : BSsprfeld(1).wptr = 1 : BSsprfeld(1).rptr = 1
            BSz.hsprueb = 1
            ReDim HSsprfeld(1) : Utility.Initialize(HSsprfeld)
            HSsprfeld(1).kz = ChrW(0) : HSsprfeld(1).uf = sUf : HSsprfeld(1).fptr = 1

            ' Sprosse 1: Achse x = 500, Breite 30
            BSz.sprosse = 1
            ' Both edges are the axis 500 ± half the width 30 (485 and 515) and run the full
            ' height 0 to 1200. feldnr ties the bar to the parent field.
            ReDim BSspr(1) : Utility.Initialize(BSspr)
            BSspr(1).kz = ChrW(2) : BSspr(1).feldnr = sUf : BSspr(1).breite = 30
            BSspr(1).typ(1) = "l" : BSspr(1).typ(2) = "l"
            BSspr(1).seiteLiRe(1).ax = 485 : BSspr(1).seiteLiRe(1).ay = 0
            BSspr(1).seiteLiRe(1).ex = 485 : BSspr(1).seiteLiRe(1).ey = 1200
            BSspr(1).seiteLiRe(2).ax = 515 : BSspr(1).seiteLiRe(2).ay = 0
            BSspr(1).seiteLiRe(2).ex = 515 : BSspr(1).seiteLiRe(2).ey = 1200

            ' Preset to -1 so that the zero check proves SPR_B_Felder actually wrote the error
            ' code.
            Dim iFehler As Short = -1
            SPR_B_Felder(1, iFehler, True)
            Assert.Equal(0S, iFehler)

            Dim i1 As Short = FeldIndex(ChrW(1) & ChrW(1))
            Dim i2 As Short = FeldIndex(ChrW(1) & ChrW(2))
            ' New fields are appended after the parent at index 1, so both children sit above 1.
            ' Zero would mean not found.
            Assert.True(i1 > 1 And i2 > 1)
            Dim e1 As List(Of String) = Ecken(i1)
            Dim e2 As List(Of String) = Ecken(i2)
            Assert.Equal(4, e1.Count)
            Assert.Equal(4, e2.Count)
            Assert.Contains("0/0/1", e1)
            ' Besides the original sides, each field gets a side along the bar. Its original-side
            ' value is 5001 (5000 + bar 1) in the left field and -5001 in the right, the sign
            ' telling the two faces apart.
            Assert.Contains("485/1200/5001", e1)
            Assert.Contains("1000/1200/3", e2)
            Assert.Contains("515/0/-5001", e2)
            For Each s As String In e1
                ' Every left corner stays at or below 485 and every right corner at or above 515.
                ' The 30-wide strip under the bar belongs to neither field.
                Assert.True(CInt(s.Split("/"c)(0)) <= 485)
            Next
            For Each s As String In e2
                Assert.True(CInt(s.Split("/"c)(0)) >= 515)
            Next

            ' Glas: die glasteilende Sprosse (Achse x = 500, Breite 30) teilt das Glasfeld ebenso.
            BSz.Hsprosse = 1
            ' The glass bar is given only its axis line at x = 500. SPR_B_Glasfelder must still
            ' cut away the strip 485 to 515, checked with a 0.001 tolerance for Single rounding.
            ReDim HSspr(1) : Utility.Initialize(HSspr)
            HSspr(1).kz = ChrW(2) : HSspr(1).feldnr = sUf : HSspr(1).typ = "l"c : HSspr(1).breite = 30
            HSspr(1).seite.ax = 500 : HSspr(1).seite.ay = 0 : HSspr(1).seite.ex = 500 : HSspr(1).seite.ey = 1200
            SPR_B_Glasfelder(1, iFehler, True, 1)
            Assert.Equal(0S, iFehler)
            Dim iGlas As Integer = 0
            For i As Short = 1 To BSz.hsprueb
                Dim sK As String = Left(HSsprfeld(i).uf.ToString(), 2)
                ' Children are matched on the first two key characters; freed "F" entries are
                ' skipped.
                If CStr(HSsprfeld(i).kz) <> "F" AndAlso (sK = ChrW(1) & ChrW(1) OrElse sK = ChrW(1) & ChrW(2)) Then
                    iGlas += 1
                    Dim s As Short = HSsprfeld(i).fptr, n As Integer = 0
                    Do
                        Assert.True(HSsprfeldseite(s).ax <= 485.001F OrElse HSsprfeldseite(s).ax >= 514.999F)
                        s = HSsprfeldseite(s).wptr : n += 1
                    Loop Until s = HSsprfeld(i).fptr Or n > 20
                    ' Exactly four sides per glass field; the cap of 20 only guards against a ring
                    ' that never closes.
                    Assert.Equal(4, n)
                End If
            Next
            Assert.Equal(2, iGlas)

            ' Wiederholt: dieselben Felder, keine neuen
            Dim iAnz As Short = BSz.sprueb
            ' A second run on the already split tables must reuse the existing fields. The count
            ' stays the same and the left child keeps its index.
            SPR_B_Felder(1, iFehler, True)
            Assert.Equal(iAnz, BSz.sprueb)
            Assert.Equal(i1, FeldIndex(ChrW(1) & ChrW(1)))
        End Sub

        <Fact>
        Public Sub BogenAusSehneUndStich()
            ' Sehne 1000, Stich 100 nach links (oben): Radius 1300, Mittelpunkt 1200 unter der Sehne.
            Dim t As New SprossenEingabe()
            t.ezlage.stich = "L"c
            Dim mx, my, r As Single
            Dim iRichtung As Short
            ' Chord 1000, rise 100: r = (1000²/4 + 100²)/(2·100) = 260000/200 = 1300. The centre
            ' lies r − 100 = 1200 from the chord, on the side chosen by stich ("L" gives y =
            ' −1200, "R" gives +1200).
            SPR_B_KreisausStich(1S, t, 0.0F, 0.0F, 1000.0F, 0.0F, 100.0F, mx, my, r, iRichtung, 0S)
            Assert.Equal(500.0F, mx, 3)
            Assert.Equal(-1200.0F, my, 3)
            Assert.Equal(1300.0F, r, 3)
            ' nach rechts: Mittelpunkt darüber
            t.ezlage.stich = "R"c
            SPR_B_KreisausStich(1S, t, 0.0F, 0.0F, 1000.0F, 0.0F, 100.0F, mx, my, r, iRichtung, 0S)
            Assert.Equal(1200.0F, my, 3)
            Dim x1, x2 As Single
            ' Circle at (0,0) with r = 5, cut at y = 3: x = ±√(25 − 9) = ±4. The return value is
            ' the number of solutions, the smaller one in x1.
            Assert.Equal(2S, SPR_B_KreisXausY(0.0F, 0.0F, 5.0F, 3.0F, x1, x2))
            Assert.Equal(-4.0F, x1, 3)
            Assert.Equal(4.0F, x2, 3)
            ' x = 6 lies outside radius 5, so no solution comes back; x1 and x2 are not checked.
            Assert.Equal(0S, SPR_B_KreisYausX(0.0F, 0.0F, 5.0F, 6.0F, x1, x2))
        End Sub

        <Fact>
        Public Sub Ersetzung28MitFarbeUndAussenfarbe()
            ' Regel 28 mit zwei Teilen (Farbe, Außenfarbe) lässt die Innenfarbe stehen.
            BSz.sprben = 1
            ReDim BSsprbenutzer(1) : Utility.Initialize(BSsprbenutzer)
            gtDiAa(0) = New DatenImAuftragAendern()
            gtDiAa(0).bErsetze(28) = True
            gtDiAa(0).iFlag(28) = 32
            ' The two parts of the new value are separated by Chr(1): colour first, outer colour
            ' second.
            gtDiAa(0).sNach(28) = "F1" & Chr(1) & "A1"

            Erf10c.KDIP_DiAa_ProduktSprosse(1)
            ' The rule is cleared before the asserts, so a failing assert cannot leave it active
            ' for later tests in the shared globals.
            gtDiAa(0) = New DatenImAuftragAendern()

            Assert.Equal("F1", BSsprbenutzer(1).tWiener(1).sSystemFarbeKey)
            Assert.Equal("A1", BSsprbenutzer(1).tWiener(1).sSystemFarbeAussenKey)
        End Sub

        <Fact>
        Public Sub Einzel100MittigZuGeraderSprosse()
            ' Sprosse 1 (Benutzer 1) mit Seiten x = 485 und x = 515; mitfeld nennt Benutzer 1, erste Sprosse.
            BSz.sprosse = 1
            ReDim BSspr(1) : Utility.Initialize(BSspr)
            BSspr(1).ptrben = 1 : BSspr(1).kurs = "1"c
            BSspr(1).typ(1) = "l" : BSspr(1).typ(2) = "l"
            BSspr(1).seiteLiRe(1).ax = 485 : BSspr(1).seiteLiRe(1).ex = 485 : BSspr(1).seiteLiRe(1).ey = 1200
            ' ay is not set and stays 0 from Initialize, so each edge runs from y = 0 to 1200.
            BSspr(1).seiteLiRe(2).ax = 515 : BSspr(1).seiteLiRe(2).ex = 515 : BSspr(1).seiteLiRe(2).ey = 1200
            Dim t As New SprossenEingabe()
            t.mitfeld = ChrW(1) & ChrW(0) & ChrW(1) & ChrW(0)
            ' The input width 20 differs from the bar's 30. The result is still centred on 500,
            ' the midpoint of the edges 485 and 515.
            t.breite(1) = 20
            Dim k(2) As neukoord : Utility.Initialize(k)
            Dim g As New neukoord()

            ' 0 means success. The new coordinate keeps the straight type "l" and takes the bar's
            ' axis as its x.
            Assert.Equal(0S, SPR_B_Einzel100(t, k, g))
            Assert.Equal("l"c, k(1).typ)
            Assert.Equal(500.0F, g.ax, 3)
        End Sub

    End Class

End Namespace
