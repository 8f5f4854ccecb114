' Maps standard/special or sandwich glass data to a glass product through the glass gateway. A
' found product is stored in a freshly taken slot of gtGlasProdukt, and that slot index is
' returned. The stored product is evaluated, marked occupied and appended to the global list of
' mapped products. Reported glass errors are then evaluated by the shared product error routine,
' which also receives the validity and error flags.
Imports Telbetra.Construction.Gateways
Imports Telbetra.Construction.Gateways.StdGlas
Imports Telbetra.Construction.Text
Imports Telbetra.Construction.Types
Imports Telbetra.Framework

Namespace Services.Outgoing
    ''' <summary>
    ''' Service zum Abholen des Produktmappings
    ''' </summary>
    Public NotInheritable Class StdGlasProduktMappingService
        Inherits StdGlasBase

#Region "Properties"
#End Region

#Region "Constructors"
        Private Sub New()
        End Sub

#End Region

#Region "Methods"

        ''' <summary>
        ''' Abholen des Produktmappings
        ''' </summary>
        ''' <param name="pbSandwich">Flag: Sandwichglas ja/nein</param>
        ''' <param name="ptStandard">Die Standard/Sonderglasdaten</param>
        ''' <param name="ptSandwich">Die Sandwichglasdaten</param>
        ''' <param name="pbFehler">Das Ergebnis der Anfrage</param>
        ''' <returns>Der Produkt Index</returns>
        Public Shared Function Execute(pbSandwich As Boolean, ptStandard As StandardundSonderGlas, ptSandwich As Sandwichdaten, ByRef pbFehler As Boolean, ByRef pbValid As Boolean) As Short
            ' This stays 0 when no product is returned, so the caller then gets 0 as the index.
            Dim piIdx As Short
            Dim piGlasNr(1) As Short
            Dim oGateway As IStdGlasGateway = SingletonBase(Of GatewayProvider, Lazy(Of GatewayProvider)).Instance.GetStdGlasGateway()

            Dim oRequest As [Global].ProduktMappingRequest = GetInputMappingRequest(pbSandwich, ptStandard, ptSandwich)
            oRequest.ParentWindowHandle = SingletonBase(Of SystemSettings, Lazy(Of SystemSettings)).Instance.ParentWindowHandle.Handle

            Dim oResult As [Global].ProduktMappingResult = Nothing
            Using oCookieProxy = New ErrorHandlerCookieProxy(ErrorHandlerCookieProxy.Mode.Collect)
                oResult = oGateway.ProduktMapping(oRequest)
            End Using

            ' pbValid is reset on every call. pbFehler is set to False only when a product is
            ' returned; otherwise it keeps the caller's value going into the error evaluation.
            pbValid = False
            If oResult.Produkt Is Nothing = False Then
                pbValid = True
                pbFehler = False
                piIdx = FLLG_HoleGlasProduktIndex()
                gtGlasProdukt(piIdx).bValid = True
                gtGlasProdukt(piIdx).bNeedsPermission = oResult.NeedsPermission.GetValueOrDefault
                AuswertenProdukt(piIdx, oResult.Produkt)
                gtGlasProdukt(piIdx).bBelegt = True
                ' Each mapped product appends Chr(2), the trimmed supplier, Chr(1) and the trimmed
                ' product. For example, supplier A with product P adds Chr(2) & "A" & Chr(1) &
                ' "P".
                gsGemappteGlasprodukte += StringTools.Chr(2) & Trim(gtGlasProdukt(piIdx).sLieferant) & StringTools.Chr(1) & Trim(gtGlasProdukt(piIdx).sProdukt)
            End If

            If oResult.GlasWithError = True Then
                ' Only element 1 is set, to -1, and slot 0 is passed to the error evaluation.
                piGlasNr(1) = -1
                AuswertenProduktFehler(0, piGlasNr, oResult.GetFehler, False, pbValid, pbFehler, False)
            End If
            Return piIdx
        End Function

#End Region
    End Class
End Namespace
