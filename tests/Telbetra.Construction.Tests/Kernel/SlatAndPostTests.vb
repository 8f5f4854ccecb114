Imports Telbetra.Construction
Imports Telbetra.Construction.Types
Imports Telbetra.Framework.ApplicationServices
Imports Xunit

Namespace Kernel

    ''' <summary>
    ''' Kleine Geometrie-Regeln: sichtbare Panzerstrecken zwischen Sprossen (erf805) und die
    ''' Parallelprüfung der Pfostenenden (erfb04g).
    ''' </summary>
    ' The kernel keeps its state in module globals, so these classes never run in parallel.
    <Collection("Kernel globals")>
    Public Class SlatAndPostTests

        Public Sub New()
            If ApplicationProxy.Current Is Nothing Then
                Dim oProxy As New ApplicationProxy(ApplicationProxyType.Doorbell, "Telbetra.Construction", True)
            End If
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

    End Class

End Namespace
