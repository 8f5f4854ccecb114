Imports Telbetra.Construction
Imports Telbetra.Construction.Types
Imports Telbetra.Framework.ApplicationServices
Imports Xunit

Namespace Kernel

    ''' <summary>
    ''' MBUF_korrekturspitze: zwei Ur-Feldseiten mit gleichem Typ und Kurs hintereinander werden zu
    ''' einer zusammengefasst, auch wenn ein Feld aus nur einer Seite (Kreis) davor liegt.
    ''' </summary>
    ' The kernel keeps its state in module globals, so these classes never run in parallel.
    <Collection("Kernel globals")>
    Public Class PeakCorrectionTests

        Public Sub New()
            If ApplicationProxy.Current Is Nothing Then
                Dim oProxy As New ApplicationProxy(ApplicationProxyType.Doorbell, "Telbetra.Construction", True)
            End If
        End Sub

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

    End Class

End Namespace
