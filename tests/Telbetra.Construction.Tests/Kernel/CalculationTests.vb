Imports Telbetra.Construction
Imports Telbetra.Construction.Types
Imports Xunit

' The gateway and partner tests fill the same module globals as the kernel tests: no two test classes run at once.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Namespace Kernel

    ''' <summary>
    ''' Ein Berechnungseinstieg auf einem ausgedachten Rechteckfenster in den globalen Tabellen:
    ''' VTMB_Ablauf mit Teiljob "U" (Blendrahmen-Umriss, MBUR_blendrahmen) füllt aus dem Raster
    ''' (4 Seiten, 1000 x 1200) die Ur-Blendrahmensätze BSurbld; der Rest des Ablaufs (ohne
    ''' Flügel, Sprossen, Zusatzprofile) läuft auf den leeren Tabellen mit.
    ''' </summary>
    ' The kernel keeps its state in module globals, so these classes never run in parallel.
    <Collection("Kernel globals")>
    Public Class CalculationTests

        <Fact>
        Public Sub RechteckFuelltBlendrahmen()
            Rechteckfenster.Raster()

            xiFehlanz = 0
            Dim sEinstieg() As String = {"", "U", ""}
            erf250.VTMB_Ablauf(1, sEinstieg, False)

            Assert.Equal(0S, xiFehlanz)
            Assert.Equal(4S, BSzurbld)
            ' links: (0,0) -> (0,1200)
            Assert.Equal(0.0F, BSurbld(1).aussen.ax)
            Assert.Equal(0.0F, BSurbld(1).aussen.ay)
            Assert.Equal(0.0F, BSurbld(1).aussen.ex)
            Assert.Equal(1200.0F, BSurbld(1).aussen.ey)
            ' oben: (0,1200) -> (1000,1200)
            Assert.Equal(1000.0F, BSurbld(2).aussen.ex)
            Assert.Equal(1200.0F, BSurbld(2).aussen.ey)
            ' rechts: (1000,1200) -> (1000,0); unten zurück nach (0,0)
            Assert.Equal(1000.0F, BSurbld(3).aussen.ex)
            Assert.Equal(0.0F, BSurbld(3).aussen.ey)
            Assert.Equal(0.0F, BSurbld(4).aussen.ex)
            Assert.Equal(0.0F, BSurbld(4).aussen.ey)
            For i As Integer = 1 To 4
                Assert.Equal("l"c, BSurbld(i).typ)
            Next
        End Sub

    End Class

End Namespace
