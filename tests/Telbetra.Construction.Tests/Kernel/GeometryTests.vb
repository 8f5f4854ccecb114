Imports Telbetra.Construction
Imports Telbetra.Construction.Types
Imports Xunit

Namespace Kernel

    ''' <summary>
    ''' Schnittpunkte, Formeln, Mausrechteck, sichtbare Panzerstrecken zwischen Sprossen und die
    ''' Parallelprüfung der Pfostenenden an kleinen Eingaben ohne Server geprüft.
    ''' </summary>
    ' The kernel keeps its state in module globals, so these classes never run in parallel.
    <Collection("Kernel globals")>
    Public Class GeometryTests

        ''' <summary>
        ''' Schnittkreiskreis: berühren sich zwei Kreise und liegt der zweite links, liegt der
        ''' Berührpunkt links vom ersten Mittelpunkt.
        ''' </summary>
        <Fact>
        Public Sub BeruehrpunktLinksLiegenderKreis()
            Dim x1, y1, x2, y2 As Single
            ' Kreis 1 um (10|0), Kreis 2 um (0|0,2), beide Radius 5
            Assert.Equal(1S, erfz13.Schnittkreiskreis(10, 0, 5, 0, 0.2, 5, x1, y1, x2, y2, 1, False, 0.5))
            Assert.Equal(5.0F, x1)
        End Sub

        ''' <summary>
        ''' Schnittkreislinie: eine senkrechte Linie knapp innerhalb des Kreisrands schneidet ihn zweimal.
        ''' </summary>
        <Fact>
        Public Sub SenkrechteNahemRandSchneidetZweimal()
            Dim x1, y1, x2, y2 As Single
            ' Kreis um (0|0) mit Radius 5,05, Linie x = 5: halbe Sehne 0,71
            Assert.Equal(2S, erfz13.Schnittkreislinie(5, -10, 5, 10, 0, 0, 5.05, x1, y1, x2, y2, 1, 0, 0, 0, 0, False, 0.01F))
            Assert.Equal(0.709, y1, 2)
        End Sub

        ''' <summary>
        ''' RechneFormel: Potenz vor Subtraktion, Exponentform einer Klammer und ein negativer
        ''' Faktor hinter einer Subtraktion.
        ''' </summary>
        <Theory>
        <InlineData("5-2^2", 1.0)>
        <InlineData("(0.00001)+1", 1.00001)>
        <InlineData("3-2*(0-4)", 11.0)>
        Public Sub FormelRechnetVorzeichenRichtig(sFormel As String, dErwartet As Double)
            erfz18.RechneFormel(sFormel)
            Assert.Equal(dErwartet, Val(sFormel), 5)
        End Sub

        ''' <summary>
        ''' GMR_mausrechteck: ein Quadrat von 17 x 17 bei Schweite 12 gibt ein Rechteck in seinem Inneren.
        ''' </summary>
        <Fact>
        Public Sub KleinesQuadratGibtInneresRechteck()
            Dim x() As Single = {100, 117, 117, 100}
            Dim y() As Single = {100, 100, 117, 117}
            Dim s(4) As mausrechteck
            s(0) = New mausrechteck()
            For i As Integer = 1 To 4
                s(i) = New mausrechteck()
                s(i).ken = "l"
                s(i).koord.ax = x(i - 1) : s(i).koord.ay = y(i - 1)
                s(i).koord.ex = x(i Mod 4) : s(i).koord.ey = y(i Mod 4)
            Next
            Dim koord As New echtkoord()
            erfz14.GMR_mausrechteck(4S, s, 12S, koord)
            Assert.InRange(koord.ax, 101.0F, 116.0F)
            Assert.InRange(koord.ex, koord.ax + 1, 116.0F)
        End Sub

        Private Shared Function Koord(ByVal ax As Single, ByVal ay As Single, ByVal ex As Single, ByVal ey As Single) As echtkoord
            Dim t As New echtkoord
            t.ax = ax : t.ay = ay : t.ex = ex : t.ey = ey
            Return t
        End Function

        <Fact>
        Public Sub ZweiteSprosseVerdecktNurEineTeilstrecke()
            ' Glas 0..1000; Sprosse 1 (400..450) teilt die Linie, Sprosse 2 (450..1000) verdeckt
            ' das rechte Teilstück ganz: sichtbar bleibt 0..400.
            Dim tGlas() As echtkoord = {Nothing, Koord(0, 0, 1000, 1000)}
            Dim tSpr() As echtkoord = {Nothing, Koord(400, 0, 450, 1000), Koord(450, 0, 1000, 1000)}
            Dim iAnz As Short = 0
            Dim tStrecke(1) As echtkoord
            Utility.Initialize(tStrecke)

            erf805.MBRO_SkizzePanzer_ErmittleStrecke(500.0F, 1S, tGlas, 2S, tSpr, iAnz, tStrecke)

            Assert.Equal(1S, iAnz)
            Assert.Equal(0.0F, tStrecke(1).ax)
            Assert.Equal(400.0F, tStrecke(1).ex)
        End Sub

        <Fact>
        Public Sub PfostenendenMitSteigung1Und12SindNichtParallel()
            ' Anfänge 0/0 und 100/100 (Steigung 1,0), Enden 0/0 und 100/120 (Steigung 1,2).
            Dim tKoord() As echtkoord = {Nothing, Koord(0, 0, 0, 0), Koord(100, 100, 100, 120)}

            Assert.True(erfb04g.UMRI_Pfosten_Daten_Drehen(tKoord))
        End Sub

        <Fact>
        Public Sub AufdopplungNichtBreiterAlsKopplungBehaeltUmriss()
            ' Holz: Kopplung 40 aus den Daten der Aufdopplung, Aufdopplung 40 breit.
            ReDim SSHaufd(1) : Utility.Initialize(SSHaufd)
            ReDim SSHaufdi(1) : Utility.Initialize(SSHaufdi)
            SSHaufd(1).iPtr = 1 : SSHaufdi(1).eKoppl = 40
            Dim tAufd(1) As Taufdopplung
            Utility.Initialize(tAufd)
            tAufd(1).stdptr = 1 : tAufd(1).breite = 40
            Dim tUmriss(4) As UmrissSeite
            Utility.Initialize(tUmriss)
            Dim iAnz As Short = 4

            erfb01g.UMRI_Aufdopplung_AnzeigeBerechnung(True, 1S, iAnz, tUmriss, tAufd)

            Assert.Equal(4S, iAnz)
        End Sub

        <Fact>
        Public Sub PfostenteilOhneAnschlussBehaeltUebergebenenPunkt()
            ' Teil 0/100..1000/100 liegt parallel zum Rahmen 0/0..1000/0, der keinen Nachfolger hat:
            ' kein Schnitt, also bleiben Punkt und Profilnummer des Aufrufers.
            Dim tPrs(1) As Tprs
            Utility.Initialize(tPrs)
            tPrs(1).koord = Koord(0, 100, 1000, 100)
            Dim tBld(1) As Tblendrahmen
            Utility.Initialize(tBld)
            tBld(1).typ = "l"c : tBld(1).aussen = Koord(0, 0, 1000, 0)
            Dim tnr() As Short = {0, 1, 1}
            Dim xs As Single = 5, ys As Single = 7
            Dim snr As Short = 3

            erf341.RPQB_PFteilkoord(False, 1S, Koord(0, 100, 1000, 100), 1S, tnr, "4", xs, ys, snr, tBld, tPrs, Nothing, Nothing, Nothing)

            Assert.Equal(5.0F, xs)
            Assert.Equal(7.0F, ys)
            Assert.Equal(3S, snr)
        End Sub

    End Class

End Namespace
