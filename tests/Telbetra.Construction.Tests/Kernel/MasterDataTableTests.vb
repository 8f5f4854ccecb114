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

    End Class

End Namespace
