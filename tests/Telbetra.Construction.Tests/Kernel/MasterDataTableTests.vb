Imports Telbetra.Construction
Imports Telbetra.Construction.Types
Imports Xunit

Namespace Kernel

    ''' <summary>
    ''' Stammdatentabellen, ohne Server gefüllt.
    ''' </summary>
    ' The kernel keeps its state in module globals, so these classes never run in parallel.
    <Collection("Kernel globals")>
    Public Class MasterDataTableTests

        ''' <summary>
        ''' STDK_HauptprofilFormel: der Formelsatz eines Außenprofils (pyWas 1) wird hinter dem letzten
        ''' Satz der Formelkette angehängt, auch wenn ein Satz mitten in der Kette passt.
        ''' </summary>
        <Fact>
        Public Sub AussenprofilFormelAmKettenende()
            ' Kette 1 -> 2 -> 3; Satz 2 passt zu GS, Außenprofil, Lage 1, Verbinder "V1", Profil "AP1".
            SSKz.iHpFormel = 3
            ReDim SSKhpf(3) : Utility.Initialize(SSKhpf)
            SSKhpf(1).sVerbKz = "SZ" : SSKhpf(1).iPtrFormel = 2
            SSKhpf(2).sVerbKz = "GS" : SSKhpf(2).yWas = 1 : SSKhpf(2).iLage = 1
            SSKhpf(2).sVerbGP = "V1" : SSKhpf(2).sKbez = "AP1" : SSKhpf(2).iPtrFormel = 3
            SSKhpf(3).sVerbKz = "SD"
            ReDim SSKbpf(1) : Utility.Initialize(SSKbpf)
            SSKbpf(1).sVerbGP = "V1"

            Dim iKopf As Short = 1
            Dim iFormel As Short
            erf110n.STDK_HauptprofilFormel(iKopf, "GS", False, "", iFormel, 0, 0, 1, 1, 1, 0, "AP1")

            Assert.Equal(4S, iFormel)
            Dim lKette As New List(Of Short)
            Dim i As Short = iKopf
            Do While i > 0 And lKette.Count < 10
                lKette.Add(i)
                i = SSKhpf(i).iPtrFormel
            Loop
            Assert.Equal(New Short() {1, 2, 3, 4}, lKette.ToArray())
        End Sub

        ''' <summary>
        ''' PLSB_ZulSTDK_WasHinzu: derselbe Eintrag mit Leerzeichen am Ende wird nur einmal aufgenommen.
        ''' </summary>
        <Fact>
        Public Sub ZulaessigkeitWasOhneDoppelte()
            SSKz.iZultestWas = 0
            ReDim SSKzultestWas(1) : Utility.Initialize(SSKzultestWas)

            erf050.PLSB_ZulSTDK_WasHinzu(9, 2, "SYS70  ")
            erf050.PLSB_ZulSTDK_WasHinzu(9, 2, "SYS70  ")

            Assert.Equal(1S, SSKz.iZultestWas)
            Assert.Equal("SYS70", SSKzultestWas(1).sPruef)
        End Sub

        ''' <summary>
        ''' STDK_F1Hauptprofil_F1zeile_Verwendung: ein senkrechtes Koppelprofil trägt das Bit des Pfostens
        ''' (&amp;H20), ein waagerechtes das des Riegels (&amp;H40), wie STDK_F1Hauptprofil_Verwendung.
        ''' </summary>
        <Fact>
        Public Sub F1KoppelprofilVerwendungWieHauptprofil()
            Dim sDatei As String = System.IO.Path.Combine(System.IO.Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".kko")
            System.IO.File.WriteAllText(sDatei, "<KoppS>1</KoppS>" & vbCrLf & "</Verwendung>" & vbCrLf &
                "<KoppW>1</KoppW>" & vbCrLf & "</Verwendung>", System.Text.Encoding.Unicode)
            Dim tDaten(2) As F1KunstDaten : Utility.Initialize(tDaten)
            erfz99.Open_I(sDatei, 0, 3)
            erf110n.STDK_F1Hauptprofil_F1zeile_Verwendung(1S, tDaten)
            erf110n.STDK_F1Hauptprofil_F1zeile_Verwendung(2S, tDaten)
            erfz99.Close_I()
            System.IO.File.Delete(sDatei)

            Assert.Equal(CByte(&H20), tDaten(1).yLageVerw)
            Assert.Equal(CByte(&H40), tDaten(2).yLageVerw)
        End Sub

    End Class

End Namespace
