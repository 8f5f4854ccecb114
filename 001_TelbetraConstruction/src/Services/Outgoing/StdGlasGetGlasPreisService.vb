Imports Telbetra.Construction.Gateways
Imports Telbetra.Construction.Gateways.StdGlas
Imports Telbetra.Framework

Namespace Services.Outgoing
    ''' <summary>
    ''' Service zum Abholen der Preise:
    ''' S28027
    ''' </summary>
    Public NotInheritable Class StdGlasGetGlasPreisService
        Inherits StdGlasBase

#Region "Properties"
#End Region

#Region "Constructors"
        ''' <summary>
        ''' Shared-only class: the private constructor stops instances, so Execute is the single
        ''' entry point.
        ''' </summary>
        Private Sub New()
        End Sub

#End Region

#Region "Methods"

        ''' <summary>
        ''' Abholen der Preise
        ''' </summary>
        ''' <param name="piLieferZeit">Die Lieferzeit</param>
        ''' <param name="ptLsgPreise">Der Lösungspreis<[in,out]></param>
        ''' <param name="piIdxAkt">Aktueller der Index auf ein GP </param>
        ''' <param name="piGlasNr">Die Glasnummer für die die Preise geholt werden</param>
        ''' <param name="piStckArt">Die Stückart</param>
        ''' <param name="piModellNr">Die Modellnummer</param>
        ''' <param name="piAnzFelder">Die Anzahl Felder</param>
        ''' <param name="peLfm">Die LFM</param>
        ''' <param name="peGewicht">Das Gewicht</param>
        ''' <param name="piAnzWiener">Die Anzahl Wiener Sprossen</param>
        ''' <param name="ptWiener">Die Wiener Sprossen</param>
        ''' <param name="ptZeiten">Die Zeiten zur Rückgabe</param>
        ''' <param name="ptArtikel">Die Artikel zur Rückgabe</param>
        Public Shared Sub Execute(ByRef piLieferZeit As Integer, ByRef ptLsgPreise As Types.lsgProduktPreise,
                                  piIdxAkt As Short, piGlasNr As Short, piStckArt As Short, piModellNr As Short, piAnzFelder As Short,
                                  peLfm As Single, peGewicht As Single, piAnzWiener As Short, ByRef ptWiener() As Types.TWienerSprosse,
                                  ByRef ptZeiten() As [Global].GlasPreisZeitOut, ByRef ptArtikel() As [Global].GlasPreisArtikelOut)
            Dim oGateway As IStdGlasGateway = SingletonBase(Of GatewayProvider, Lazy(Of GatewayProvider)).Instance.GetStdGlasGateway()

            ' peLfm is scaled by 1000 before it goes into the request, e.g. 2.5 is sent as 2500.
            ' peGewicht is passed unscaled.
            Dim oRequest As [Global].GetGlasPreisRequest = GetInputGlasPreis(piIdxAkt, piGlasNr, piStckArt, piModellNr, piAnzFelder, peLfm * 1000, peGewicht, piAnzWiener, ptWiener)
            oRequest.ParentWindowHandle = SingletonBase(Of SystemSettings, Lazy(Of SystemSettings)).Instance.ParentWindowHandle.Handle

            Dim oResult As [Global].GetGlasPreisResult = Nothing
            Using oCookieProxy = New ErrorHandlerCookieProxy(ErrorHandlerCookieProxy.Mode.Collect)
                oResult = oGateway.GetGlasPreis(oRequest)
            End Using

            ' The solution prices are filled from the result first. After that, the lead time and
            ' the output arrays are read from the same result. oResult is used here without a
            ' Nothing check.
            AuswertenGetGlasPreis(ptLsgPreise, oResult, piGlasNr)

            ' Without an Auswertung, the caller's piLieferZeit stays unchanged. A missing
            ' LieferZeit inside an Auswertung sets it to 0.
            If oResult.Auswertung Is Nothing = False Then
                piLieferZeit = oResult.Auswertung.LieferZeit.GetValueOrDefault
            End If

            ' Both output arrays are replaced by reference with the arrays from the result, not
            ' merged.
            ptZeiten = oResult.GetZeiten()
            ptArtikel = oResult.GetArtikel()
        End Sub

#End Region

    End Class
End Namespace
