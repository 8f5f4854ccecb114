Imports Telbetra.Construction
Imports Telbetra.Construction.Types
Imports Telbetra.Framework.ApplicationServices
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

        Public Sub New()
            If ApplicationProxy.Current Is Nothing Then
                Dim oProxy As New ApplicationProxy(ApplicationProxyType.Doorbell, "Telbetra.Construction", True)
            End If
        End Sub

        Private Shared Function Seite(ByVal ken As String, ByVal ax As Short, ByVal ay As Short, ByVal ex As Short, ByVal ey As Short) As rasterseite
            Dim s As New rasterseite()
            s.ken = ken
            s.ax = ax : s.ay = ay : s.ex = ex : s.ey = ey
            s.vorrang = Chr(0)
            Return s
        End Function

        <Fact>
        Public Sub RechteckFuelltBlendrahmen()
            ' Variableninit clears the tables for the material as it stands; start from the unset one.
            CSaftmerk.material = New Material(MaterialType.Unknown)
            Variableninit("123456789")
            CSaftmerk.material = New Material(MaterialType.Plastics)
            ' Rahmensystem 1 (ohne Zusatzprofile je Element)
            ReDim SSKrsysv(1) : Utility.Initialize(SSKrsysv)
            ReDim SSKrsysa(1) : Utility.Initialize(SSKrsysa)
            SSKz.iIdxRsys = 1
            SSKrsysv(1).iPtrAllg = 1

            ' Raster: waagerecht Koordinaten 1 (x = 0) und 2 (x = 1000), senkrecht 1 (oben,
            ' y = 1200) und 2 (unten, y = 0); ohne Abtreppungen.
            ReDim vbldrutab(2)
            Utility.Initialize(vbldrutab)
            vbldrutab(1).koord1 = 1 : vbldrutab(1).koord2 = 2 : vbldrutab(1).wert = 1000.0F
            vbldrutab(2).koord1 = 1 : vbldrutab(2).koord2 = 2 : vbldrutab(2).wert = 1200.0F
            For i As Integer = 0 To 4
                CSvugr(i, 0) = 0 : CSvugr(i, 1) = 0
            Next
            ' Blendrahmen links hoch (1), oben nach rechts (3), rechts runter (5), unten zurück (7).
            btz = 4
            ReDim bldraster(4)
            Utility.Initialize(bldraster)
            bldraster(1) = Seite("l1", 1, 2, 1, 1)
            bldraster(2) = Seite("l3", 1, 1, 2, 1)
            bldraster(3) = Seite("l5", 2, 1, 2, 2)
            bldraster(4) = Seite("l7", 2, 2, 1, 2)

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
