Imports System.Windows.Forms
Imports Telbetra.Construction
Imports Telbetra.Framework
Imports Xunit

Namespace Kernel

    ''' <summary>
    ''' Stammdaten der Position vom Anwendungsserver (stubs/AppServer, von .ci/run auf 127.0.0.1
    ''' gestartet): Fliegengitter, Abgleich der Stammdaten-Zeitstempel, Drucktexte.
    ''' </summary>
    ' The kernel keeps its state in module globals, so these classes never run in parallel.
    <Collection("Kernel globals")>
    Public Class MasterDataTests

        Public Sub New()
            ' Wie der Start: Elternfenster der Dialoge setzen, Tabellen anlegen.
            SingletonBase(Of SystemSettings, Lazy(Of SystemSettings)).Instance.ParentWindowHandle = New NativeWindow()
            xiProgramm = 1
            CSaftmerk.material = New Material(MaterialType.Unknown)
            Variableninit("123456789")
            CSaftmerk.material = New Material(MaterialType.Plastics)
            gbKkiKkoServiceWithoutFiles = True
            xiFehlanz = 0
        End Sub

        <Fact>
        Public Sub FliegengitterStammdaten()
            gtDaten67.iVorhAnbaute = 4
            CSaftmerk.sSystemF = "FG-ALU"
            CSaftmerk.sSystemAusfF = "SP"
            CSaftmerk.sBedienArtF = "OHNE"
            CSaftmerk.sGewebeFarbe = "WEISS"
            CSaftmerk.sSchienenFarbe = "WEISS"

            erf10ag.AUFT_LesenStammdatenJalousieFliegengitter()

            Assert.Equal(0S, xiFehlanz)
            Assert.Equal("Fliegengitter Alu-Rahmen", SSFsys(BSallgF(0).iSys).sBez(0))
            Assert.Equal(10S, SSFsys(BSallgF(0).iSys).iDarstellung)
            Assert.True(BSallgF(0).iSysAusf > 0)
            Assert.True(BSallgF(0).iBedArt > 0)
            Assert.True(BSallgF(0).iAusfLamGew > 0)
            ' Gewebe- und Schienenfarbe sind dieselbe Farbe.
            Assert.Equal(BSallgF(0).iAusfLamGew, BSallgF(0).iAusfSch)
        End Sub

        <Fact>
        Public Sub StammdatenNurBeiAenderungNeuLaden()
            CSaftmerk.sProfGrpK = "K1"
            gtVerglGrdDat.sDatumZeit(0) = String.Empty
            erf10ag.AUFT_GrundatenVergleichen(False, False, False)
            Assert.Equal("20261201080000", gtVerglGrdDat.sDatumZeit(0))
            Assert.True(gtVerglGrdDat.bStammdatenInitialisieren(0))

            ' Gleicher Zeitstempel, gleiche Kriterien: nichts neu laden.
            erf10ag.AUFT_GrundatenVergleichen(False, False, False)
            Assert.False(gtVerglGrdDat.bStammdatenInitialisieren(0))

            ' Andere Profilgruppe: neu laden.
            CSaftmerk.sProfGrpK = "K2"
            erf10ag.AUFT_GrundatenVergleichen(False, False, False)
            Assert.True(gtVerglGrdDat.bStammdatenInitialisieren(0))
        End Sub

        <Fact>
        Public Sub DrucktexteDesGlases()
            gtDaten67.sSprache2 = "D"
            Dim sText(1) As String
            erf10ag.STDRU_Texte(2S, 1S, "GL", "ISO4", String.Empty, sText)
            Assert.Equal({"Isolierglas 4/16/4", "Ug 1,1 W/m²K"}, sText)

            ' Ohne Schlüssel werden beide Zeilen geleert, ohne den Server zu fragen.
            erf10ag.STDRU_Texte(2S, 1S, "GL", " ", String.Empty, sText)
            Assert.Equal({"", ""}, sText)
        End Sub

        <Fact>
        Public Sub EigenschaftenBlockWirdAngelegtUndWiedergefunden()
            SSAz.iEigen = 1
            ReDim SSAeigen(1)
            Utility.Initialize(SSAeigen)
            SSAeigen(1).sKey = "FARBE"
            SSAeigen(1).sBez = "weiss"
            SSAz.iEgBl = 0
            SSAz.iEgIt = 0
            ReDim SSAeigenblock(0)

            Assert.Equal(1S, erf10ag.SetzeAktuellenEigenschaftenBlock())
            ' Dieselben Eigenschaften finden den angelegten Block wieder.
            Assert.Equal(1S, erf10ag.SetzeAktuellenEigenschaftenBlock())
            Assert.Equal("weiss", SSAeigenitem(SSAeigenblock(1).iPtr).sBez)
        End Sub

        <Fact>
        Public Sub BearbeitungssystemMitFilterUndMakroWirdFuerJedenPlatzGespeichert()
            CSaftmerk.sProfGrpK = "AP1"
            SSAz.iBearbSys = 0
            SSAz.iBearbFil = 0
            SSAz.iBearbMak = 0
            SSAz.iBearbKen = 0
            For iPlatz As Short = 0 To 14
                CSaftmerk.sBearbSysteme(iPlatz) = String.Empty
                CSaftmerk.iPtrBearbSys(iPlatz) = 0
            Next iPlatz
            ' Zwei Plätze des Auftrags nennen dasselbe System; es wird einmal gesucht, beide zeigen darauf.
            CSaftmerk.sBearbSysteme(0) = "BS1"
            CSaftmerk.sBearbSysteme(2) = "BS1"

            erf10ag.AUFT_BearbeitungsSysteme()

            Assert.Equal(1S, SSAz.iBearbSys)
            Assert.Equal({1S, 0S, 1S}, CSaftmerk.iPtrBearbSys.Take(3).ToArray())
            Assert.Equal("Bearbeitung Rahmen", SSAbearbsystem(1).sBez)
            Assert.Equal("M-EW", SSAbearbmakro(SSAbearbfilter(SSAbearbsystem(1).iPtrF).iPtr).sKbez)
            Assert.Equal("KR", SSAbearbkennung(SSAbearbsystem(1).iPtr).sKbez)
        End Sub

    End Class

End Namespace
