Imports Telbetra.Construction
Imports Telbetra.Construction.Types
Imports Telbetra.Framework.ApplicationServices
Imports Xunit

Namespace Kernel

    ''' <summary>
    ''' Füllungen und Glasprodukte (erf706) an kleinen Daten ohne Server.
    ''' </summary>
    ' The kernel keeps its state in module globals, so these classes never run in parallel.
    <Collection("Kernel globals")>
    Public Class FillingTests

        Public Sub New()
            If ApplicationProxy.Current Is Nothing Then
                Dim oProxy As New ApplicationProxy(ApplicationProxyType.Doorbell, "Telbetra.Construction", True)
            End If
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

    End Class

End Namespace
