Imports Telbetra.Construction
Imports Telbetra.Construction.Types
Imports System.Threading.Tasks
Imports Xunit

Namespace Kernel

    ''' <summary>
    ''' Regeln der Konstruktionsberechnung, an kleinen Tabellen ohne Server geprüft.
    ''' </summary>
    ' The kernel keeps its state in module globals, so these classes never run in parallel.
    <Collection("Kernel globals")>
    Public Class ConstructionRuleTests

        ''' <summary>
        ''' VPAW_setzeSitzFXaufGH: ab dem dritten Prüfsatz einer Ecke wird der Sitz F zu G, außer ein
        ''' früherer Prüfsatz derselben Linie sitzt an seiner anderen Ecke F.
        ''' </summary>
        <Fact>
        Public Sub SenkrechterPruefsatzMitKodeMinus3BleibtF()
            ' Prüfsätze 1 (kode 1) und 3 (kode -3) liegen beide senkrecht auf x = 0 zwischen
            ' Ecke 1 und Ecke 2; Satz 1 sitzt an Ecke 2 F.
            ReDim prstab(3)
            For i As Integer = 1 To 3
                prstab(i) = New prssatz()
                prstab(i).nr1 = 1
                prstab(i).nr2 = 2
            Next
            prstab(1).kode = 1
            prstab(2).kode = 2
            prstab(3).kode = -3
            anzeck = 2
            ReDim eckentab(2)
            eckentab(1) = New ecksatz()
            eckentab(2) = New ecksatz()
            eckentab(1).anz = 3
            For i As Short = 1 To 3
                eckentab(1).zutr(i).kenn = "P"c
                eckentab(1).zutr(i).nr = i
                eckentab(1).zutr(i).sitz = "F"c
            Next
            eckentab(2).anz = 1
            eckentab(2).zutr(1).kenn = "P"c
            eckentab(2).zutr(1).nr = 1
            eckentab(2).zutr(1).sitz = "F"c

            erf23a.VPAW_setzeSitzFXaufGH(0)

            Assert.Equal("F"c, eckentab(1).zutr(3).sitz)
        End Sub

        ''' <summary>
        ''' MBUF_korrekturspitze: zwei Ur-Feldseiten mit gleichem Typ und Kurs hintereinander werden zu
        ''' einer zusammengefasst, auch wenn ein Feld aus nur einer Seite (Kreis) davor liegt.
        ''' </summary>
        <Fact>
        Public Sub UnterteilteSeiteNachKreisfeldWirdZusammengefasst()
            ' Feld 1: Kreis aus einer Seite; Feld 2: 1000 x 1200, unten in zwei Stücke geteilt
            Dim x() As Single = {0, 0, 1000, 1000, 500}
            Dim y() As Single = {0, 1200, 1200, 0, 0}
            Dim k() As Char = {"1"c, "3"c, "5"c, "7"c, "7"c}
            ReDim BSurfelds(6) : Utility.Initialize(BSurfelds)
            BSurfelds(1).kz = ChrW(1) : BSurfelds(1).typ = "k"c : BSurfelds(1).kurs = "9"c
            BSurfelds(1).wptr = 1 : BSurfelds(1).zptr = 1
            For i As Short = 2 To 6
                BSurfelds(i).kz = ChrW(1) : BSurfelds(i).typ = "l"c : BSurfelds(i).kurs = k(i - 2)
                BSurfelds(i).aussen.ax = x(i - 2) : BSurfelds(i).aussen.ay = y(i - 2)
                BSurfelds(i).aussen.ex = x((i - 1) Mod 5) : BSurfelds(i).aussen.ey = y((i - 1) Mod 5)
                BSurfelds(i).wptr = CShort(If(i = 6, 2, i + 1))
                BSurfelds(i).zptr = CShort(If(i = 2, 6, i - 1))
            Next
            BSz.feldueb = 2
            ReDim BSfeldueb(2) : Utility.Initialize(BSfeldueb)
            BSfeldueb(1).anz = 1 : BSfeldueb(1).urptr = 1
            BSfeldueb(2).anz = 5 : BSfeldueb(2).urptr = 2

            erf260.MBUF_korrekturspitze(0)

            Assert.Equal(1S, BSfeldueb(1).anz)
            Assert.Equal(4S, BSfeldueb(2).anz)
            ' das zweite Stück unten reicht jetzt von (1000,0) nach (0,0)
            Assert.Equal(1000.0F, BSurfelds(6).aussen.ax)
            Assert.Equal(4S, BSurfelds(6).zptr)
            Assert.Equal(6S, BSurfelds(4).wptr)
        End Sub

        ''' <summary>
        ''' VSTI_HoleNaechsteAufbauNr: die nächste Verstärkungsaufbau-Nummer eines Profils aus der
        ''' Variantenliste seines Hauptprofils; schon besuchte Nummern stehen als "n/" in der Liste.
        ''' </summary>
        <Fact>
        Public Sub AufbauNr2NachAufbauNr12IstKeineWiederholung()
            ' Hauptprofil 1 mit den Aufbauten 12 und 2, Variante 1 zeigt darauf
            ReDim SSKhpvstaufbau(2) : Utility.Initialize(SSKhpvstaufbau)
            SSKhpvstaufbau(1).iNr = 12 : SSKhpvstaufbau(2).iNr = 2
            ReDim SSKhp(1) : Utility.Initialize(SSKhp)
            SSKhp(1).iVptr = 1 : SSKhp(1).iVanz = 2
            ReDim SSKhpv(1) : Utility.Initialize(SSKhpv)
            SSKhpv(1).iPtrHP = 1
            ReDim VSTprofile(1) : Utility.Initialize(VSTprofile)
            VSTprofile(1).iStdPtr = 1

            Dim tProf(1) As VstIxIyErmittlung
            Utility.Initialize(tProf)
            tProf(1).iIdxProf = 1 : tProf(1).iStufe = 1 : tProf(1).bWeiterSuchen = True
            tProf(1).iAufbauNr = 12 : tProf(1).sListeAufbauNr = "12/"
            Dim bEndlos As Boolean = False

            erf290.VSTI_HoleNaechsteAufbauNr(1, 1, tProf, bEndlos)

            Assert.False(bEndlos)
            Assert.Equal(2S, tProf(1).iAufbauNr)
            Assert.Equal("12/2/", tProf(1).sListeAufbauNr)
        End Sub

        ''' <summary>
        ''' REV_KoordinatenzverbBldBld: ein Rundbogen (Mitte 500/1000, Radius 500, Breite 60) trifft
        ''' am Anfang die Innenlinie x = 80 des linken Rahmens; die Innenecke liegt oben auf dem Bogen.
        ''' </summary>
        <Fact>
        Public Sub BogenTrifftInnenlinieImBogen()
            CSaftmerk.achsmass = 0
            ReDim BSbogen(1) : Utility.Initialize(BSbogen)
            BSbogen(1).mpx = 500 : BSbogen(1).mpy = 1000 : BSbogen(1).radius = 500
            Dim tBld(2) As Tblendrahmen
            Utility.Initialize(tBld)
            tBld(1).typ = "i"c : tBld(1).ptr = 1 : tBld(1).breite = 60 : tBld(1).vbptr(1) = 1
            tBld(1).aussen.ax = 0 : tBld(1).aussen.ay = 1000 : tBld(1).aussen.ex = 1000 : tBld(1).aussen.ey = 1000
            tBld(2).typ = "l"c
            tBld(2).innen.ax = 80 : tBld(2).innen.ay = 0 : tBld(2).innen.ex = 80 : tBld(2).innen.ey = 1200
            Dim tZverb(1) As Tzverbindung
            Utility.Initialize(tZverb)

            erf331.REV_KoordinatenzverbBldBld("A", 1, 1, 2, tBld, tZverb)

            Assert.Equal(80.0, tBld(1).innen.ax, 1)
            Assert.Equal(1131.15, tBld(1).innen.ay, 2)
        End Sub

        ''' <summary>
        ''' STPK_durchPf: der untere Rahmen (Mitte y = 30) läuft an seinem Ende durch den senkrechten
        ''' Pfosten 1 (Achse x = 500, schon als durchlaufend markiert, aber ohne Teilprofile); der
        ''' Pfosten wird bei y = 30 in zwei Teile geteilt, statt dass die Suche nie endet.
        ''' </summary>
        <Fact>
        Public Sub DurchlaufenderPfostenOhneTeileWirdGeteilt()
            ReDim prstab(1) : prstab(1) = New prssatz()
            ReDim SSKhpv(0) : Utility.Initialize(SSKhpv)
            ReDim SSKhp(0) : Utility.Initialize(SSKhp)
            BSstpz(1) = New TSTPzaehler()
            ReDim BSteiltpf(0) : Utility.Initialize(BSteiltpf)
            ReDim BSpfaustlg(0) : Utility.Initialize(BSpfaustlg)
            Dim tZ As New Tzaehler()
            Dim tBld(2) As Tblendrahmen
            Utility.Initialize(tBld)
            tBld(1).kz = ChrW(0) : tBld(1).snr = 1 : tBld(1).wptr = 2
            tBld(1).aussen.ax = 0 : tBld(1).aussen.ex = 1000
            tBld(1).innen.ay = 60 : tBld(1).innen.ex = 1000 : tBld(1).innen.ey = 60
            tBld(2).kz = ChrW(0) : tBld(2).snr = 1001 : tBld(2).wptr = 1
            Dim tPrs(1) As Tprs
            Utility.Initialize(tPrs)
            tPrs(1).kz = ChrW(0) : tPrs(1).jz = ChrW(2) : tPrs(1).breite = 80
            tPrs(1).koord.ax = 500 : tPrs(1).koord.ex = 500 : tPrs(1).koord.ey = 1000
            Dim tIverb(0) As Tiverbindung
            Utility.Initialize(tIverb)
            Dim tUpd(0) As Trahmenupdate
            Utility.Initialize(tUpd)

            Dim t As Task = Task.Run(Sub() erf335.STPK_durchPf(1, 2, False, tZ, tBld, tPrs, tIverb, tUpd))

            Assert.True(t.Wait(10000))
            Assert.Equal(2S, BSstpz(1).iAnzPf)
            Assert.Equal(30.0F, BSpfaustlg(1).koord.ey)
        End Sub

        ''' <summary>
        ''' STPK_durchBl: trifft das Profil eine schon geteilte Seite auf einem Teil, das als geteilt
        ''' gilt, aber keinen eigenen Eintrag hat, endet die Suche bei diesem Teil.
        ''' </summary>
        <Fact>
        Public Sub DurchbindungEndetAnTeilOhneEintrag()
            ' Profil 1 senkrecht bei x = 500 trifft Seite 1 (innen y = 80); Seite 1 ist schon in
            ' Teil 1 (x 0 bis 600) und Teil 2 geteilt, Teil 1 ist markiert.
            ReDim prstab(1)
            prstab(1) = New prssatz()
            prstab(1).nr1 = 1
            Dim z As New Tzaehler()
            Dim bld(1) As Tblendrahmen : Utility.Initialize(bld)
            bld(1).typ = "l"c : bld(1).jz = ChrW(1)
            bld(1).innen.ay = 80 : bld(1).innen.ex = 1000 : bld(1).innen.ey = 80
            bld(1).aussen.ex = 1000
            Dim prs(1) As Tprs : Utility.Initialize(prs)
            prs(1).kz = ChrW(0) : prs(1).vbptr(1) = 1
            prs(1).koord.ax = 500 : prs(1).koord.ex = 500 : prs(1).koord.ey = 1200
            Dim iverb(1) As Tiverbindung : Utility.Initialize(iverb)
            iverb(1).tnr(1) = 1
            Dim zverb(0) As Tzverbindung : Utility.Initialize(zverb)
            Dim upd(0) As Trahmenupdate : Utility.Initialize(upd)
            BSstpz(1).iAnzTbl = 1 : BSstpz(1).iAnzBl = 2
            ReDim BSteiltbl(1) : Utility.Initialize(BSteiltbl)
            BSteiltbl(1).iEckNr = 2 : BSteiltbl(1).iGetSeite = 1 : BSteiltbl(1).iUrSeite = 1
            BSteiltbl(1).iTeil(1) = 1 : BSteiltbl(1).iTeil(2) = 2
            ReDim BSblaustlg(2) : Utility.Initialize(BSblaustlg)
            BSblaustlg(1).jz = ChrW(1)
            BSblaustlg(1).innen.ay = 80 : BSblaustlg(1).innen.ex = 600 : BSblaustlg(1).innen.ey = 80
            ReDim SSKhpv(0) : Utility.Initialize(SSKhpv)
            ReDim SSKhp(0) : Utility.Initialize(SSKhp)

            Dim tLauf As Task = Task.Run(Sub() erf335.STPK_durchBl(1001S, 1S, False, z, bld, prs, iverb, zverb, upd))

            Assert.True(tLauf.Wait(10000))
            Assert.Equal(1001S, BSteiltbl(2).iGetSeite)
        End Sub

        ''' <summary>
        ''' ALLG_PruefeBockVersetzt: ein Profil, das in drei Rahmen steht, ist kein Bock aus zwei Rahmen
        ''' und gilt als nicht versetzt.
        ''' </summary>
        <Fact>
        Public Sub ProfilInDreiRahmenIstKeinVersetzterBock()
            BSiz.idpp = 0
            BSiz.idbp = 3
            ReDim BSidbp(3) : Utility.Initialize(BSidbp)
            For i As Short = 1 To 3
                BSidbp(i).pnr = 1 : BSidbp(i).bldnr = i
            Next

            Assert.False(erfz27.ALLG_PruefeBockVersetzt(1S))
        End Sub

        ''' <summary>
        ''' SPR_feldseitenptraufheben: eine Seite mit Winkelhalter am Anfang (kz Bit 8) gibt den
        ''' Winkelhalter frei, nicht die Eckverbindung mit derselben Nummer.
        ''' </summary>
        <Fact>
        Public Sub SeiteLoeschenGibtWinkelhalterFrei()
            ReDim BS1averb(1) : Utility.Initialize(BS1averb)
            ReDim BS1akverb(1) : Utility.Initialize(BS1akverb)
            BS1averb(1).kz = Chr(0) : BS1akverb(1).kz = Chr(0)
            ReDim BSvssprfeldseite(1) : Utility.Initialize(BSvssprfeldseite)
            BSvssprfeldseite(1).kz = Chr(8)
            BSvssprfeldseite(1).vbptr(1) = 1

            erf660.SPR_feldseitenptraufheben(1)

            Assert.Equal("F"c, BS1akverb(1).kz)
            Assert.Equal(Chr(0), BS1averb(1).kz)
        End Sub

        ''' <summary>
        ''' SPR_VSR_verbaufheben: ein aufgehobener Winkelhalter ist wieder frei.
        ''' </summary>
        <Fact>
        Public Sub WinkelhalterAufhebenGibtSatzFrei()
            ReDim BS1akverb(1) : Utility.Initialize(BS1akverb)
            BS1akverb(1).kz = Chr(0)

            erf660.SPR_VSR_verbaufheben(1, 8)

            Assert.Equal("F"c, BS1akverb(1).kz)
        End Sub

        ''' <summary>
        ''' FLLG_PruefeStatikProdukt_NachMapping: nach dem ersten gefundenen Produkt der Liste wird
        ''' auch das zweite noch gefunden.
        ''' </summary>
        <Fact>
        Public Sub ZweitesGemapptesProduktWirdGefunden()
            ReDim gtGlasProdukt(2) : Utility.Initialize(gtGlasProdukt)
            gtGlasProdukt(1).sLieferant = "L1" : gtGlasProdukt(1).sProdukt = "P1"
            gtGlasProdukt(2).sLieferant = "L2" : gtGlasProdukt(2).sProdukt = "P2"
            gsGemappteGlasprodukte = Chr(2) & "L1" & Chr(1) & "P1" & Chr(2) & "L2" & Chr(1) & "P2" & Chr(2) & "L3" & Chr(1) & "P3"

            Assert.True(erf706.FLLG_PruefeStatikProdukt_NachMapping(1))
            Assert.True(erf706.FLLG_PruefeStatikProdukt_NachMapping(2))
        End Sub

        ''' <summary>
        ''' KDIP_leseBasisGlasart gibt den Typ der Basisglasart zurück, damit der Abgleich mit dem
        ''' Beleg einen Eintrag anderen Typs meldet: Standardglas gegen Belegtyp 2 ist 5001.
        ''' </summary>
        <Fact>
        Public Sub BasisglasTypWirdMitDemBelegAbgeglichen()
            xiProgramm = 2
            gbGlasProdukt = False
            xiFehlanz = 0 : xiFehlges = 0
            ' Die Glasart ISO4 steht schon im Zwischenspeicher der geöffneten GL1.
            CSoffen(11) = True
            SSGz.iStd = 1
            ReDim SSGstd(1) : Utility.Initialize(SSGstd)
            SSGstd(1).sKurzBez = "ISO4"
            ReDim BSfuellDaten(1) : Utility.Initialize(BSfuellDaten)
            CSaftmerk.sSoglas(1) = ""
            Dim iaGlasTyp(5) As Short
            Dim saGlasArt() As String = {"", "ISO4", "", "", "", ""}

            Try
                Erf104.KDIP_leseBasisGlasart(1S, saGlasArt(1), iaGlasTyp(1))
                Erf104.KDIP_AbgleichStandardmitDatei(1S, iaGlasTyp, 2S, saGlasArt)
            Finally
                CSoffen(11) = False
                SSGz.iStd = 0
            End Try

            Assert.Equal(1S, iaGlasTyp(1))
            Assert.Equal(1S, xiFehlges)
            Assert.Equal(5001, CInt(xtFehler(1).iFehlerNr))
        End Sub

        ''' <summary>
        ''' TTeilungsTeil.Clone kopiert den Teilungssatz samt m_x und m_y.
        ''' </summary>
        <Fact>
        Public Sub KopieDesTeilungsteilsBehaeltMxMy()
            Dim tTeil As New TTeilungsTeil
            tTeil.tVtab.m_x = 3
            tTeil.tVtab.m_y = 4

            Dim tKopie As TTeilungsTeil = tTeil.Clone()

            Assert.Equal(3S, tKopie.tVtab.m_x)
            Assert.Equal(4S, tKopie.tVtab.m_y)
        End Sub

        ''' <summary>
        ''' AWRO_Rolladenbereich_AnschlussOU: eine Führung, die unten an einem Blockrahmen anschließt,
        ''' verweist auf das nächstliegende Wechselteil dieses Rahmens.
        ''' </summary>
        <Fact>
        Public Sub FuehrungAmBlockrahmenVerweistAufNaechstesWechselteil()
            ' Bereich links bei x = 480 auf Rahmen 1 (Blockrahmen), der in Teil 1 (0 bis 500) und
            ' Teil 2 (500 bis 1000) geteilt ist.
            ReDim BSrollber(1) : Utility.Initialize(BSrollber)
            BSrollber(1).ePx(1) = 480 : BSrollber(1).iIdU = 1
            Dim z As New Tzaehler() : z.bld = 1
            Dim zwbld(1) As Tzwblendrahmen : Utility.Initialize(zwbld)
            Dim aufdf(0) As Short
            Dim aufd(0) As Taufdopplung : Utility.Initialize(aufd)
            Dim bld(1) As Tblendrahmen : Utility.Initialize(bld)
            bld(1).snr = 1 : bld(1).jz = ChrW(1)
            bld(1).innen.ex = 1000
            BSstpz(1).iAnzTbl = 1
            ReDim BSteiltbl(1) : Utility.Initialize(BSteiltbl)
            BSteiltbl(1).iUrSeite = 1 : BSteiltbl(1).iGetSeite = 1
            BSteiltbl(1).iTeil(1) = 1 : BSteiltbl(1).iTeil(2) = 2
            ReDim BSblaustlg(2) : Utility.Initialize(BSblaustlg)
            BSblaustlg(1).innen.ex = 500
            BSblaustlg(2).innen.ax = 500 : BSblaustlg(2).innen.ex = 1000
            Dim tEcke(1) As TKKeckverbindung : Utility.Initialize(tEcke)

            erf181.AWRO_Rolladenbereich_AnschlussOU(True, 2S, 1S, 1S, tEcke, z, zwbld, aufdf, aufd, bld, 0S, 0S, 90.0F)

            Assert.Equal("SD", tEcke(0).sKbez)
            Assert.Equal({5S, 2S}, {tEcke(0).iId(0, 0), tEcke(0).iId(0, 1)})
        End Sub

        ''' <summary>
        ''' VSTI_ProfilDaten_Zugabe: eine Sprosse (Breite 30) mit Klinkschnitt an beiden Enden erhält die
        ''' Verbindung "LS"; deren Formel "halbe Breite des Eckprofils" rechnet mit der eigenen Breite.
        ''' </summary>
        <Fact>
        Public Sub KlinkschnittSprosseRechnetMitEigenerBreite()
            ReDim SSKhpf(1) : Utility.Initialize(SSKhpf)
            SSKhpf(1).sVerbKz = "LS" : SSKhpf(1).yFormel = 5
            ReDim SSKhpfakz(0) : Utility.Initialize(SSKhpfakz)
            ReDim SSKhp(1) : Utility.Initialize(SSKhp)
            SSKhp(1).iPtrFormel = 1
            ReDim SSKhpv(1) : Utility.Initialize(SSKhpv)
            SSKhpv(1).iPtrHP = 1
            ReDim BSsprbenutzer(1) : Utility.Initialize(BSsprbenutzer)
            BSsprbenutzer(1).daten.qptr(1) = 1
            ' Sprosse 1 endet an beiden Enden mit Klinkschnitt an Sprosse 2 (Breite 40)
            ReDim BSspr(2) : Utility.Initialize(BSspr)
            For i As Short = 1 To 2
                BSspr(i).kztyp = ChrW(1) : BSspr(i).ptrben = 1
                BSspr(1).bKlinkschnitt(i) = True
                BSspr(1).verbindung(1, i) = -5002 : BSspr(1).verbindung(2, i) = -5002
            Next
            BSspr(1).breite = 30 : BSspr(2).breite = 40
            ReDim VSTprofile(1) : Utility.Initialize(VSTprofile)
            VSTprofile(1).iWas = 7 : VSTprofile(1).iIdx = 1
            Dim eZugabe(2) As Single

            erf290.VSTI_ProfilDaten_Zugabe(1, eZugabe)

            Assert.Equal("LS", gtSpezDat.sEckvb(1))
            Assert.Equal(15.0F, eZugabe(1))
            Assert.Equal(15.0F, eZugabe(2))

            ' Formel "Gegenprofillänge": Ende 1 an Sprosse 2 (Breite 40), Ende 2 an Feld 1, dessen
            ' durchlaufender Pfosten nicht eingetragen ist; Ende 2 erhält nichts von Ende 1.
            SSKhpf(1).yFormel = 6
            BSspr(1).verbindung(1, 2) = 1 : BSspr(1).verbindung(2, 2) = 1 : BSspr(1).feldnr = ChrW(1)
            ReDim BS1felds(1) : Utility.Initialize(BS1felds)
            BS1felds(1).snr = 1
            ReDim BSurfelds(1) : Utility.Initialize(BSurfelds)
            ReDim BSfeldueb(1) : Utility.Initialize(BSfeldueb)
            BSfeldueb(1).hz = ChrW(64)
            eZugabe = New Single(2) {}

            erf290.VSTI_ProfilDaten_Zugabe(1, eZugabe)

            Assert.Equal({40.0F, 0.0F}, {eZugabe(1), eZugabe(2)})
        End Sub

    End Class

End Namespace
