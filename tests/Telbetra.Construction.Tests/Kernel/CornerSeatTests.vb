Imports Telbetra.Construction
Imports Telbetra.Construction.Types
Imports Telbetra.Framework.ApplicationServices
Imports Xunit

Namespace Kernel

    ''' <summary>
    ''' VPAW_setzeSitzFXaufGH: ab dem dritten Prüfsatz einer Ecke wird der Sitz F zu G, außer ein
    ''' früherer Prüfsatz derselben Linie sitzt an seiner anderen Ecke F.
    ''' </summary>
    ' The kernel keeps its state in module globals, so these classes never run in parallel.
    <Collection("Kernel globals")>
    Public Class CornerSeatTests

        Public Sub New()
            If ApplicationProxy.Current Is Nothing Then
                Dim oProxy As New ApplicationProxy(ApplicationProxyType.Doorbell, "Telbetra.Construction", True)
            End If
        End Sub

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

    End Class

End Namespace
