' Sends a bar number and a bar colour number to the glass gateway as a mapping request and returns
' the gateway's result unchanged, without evaluating it. The request carries the parent window
' handle. The gateway call runs inside an error-collecting proxy scope, which is disposed as soon
' as the call returns or throws.
Imports Telbetra.Construction.Gateways
Imports Telbetra.Construction.Gateways.StdGlas
Imports Telbetra.Framework

Namespace Services.Outgoing
    ''' <summary>
    ''' Service zum Abholen der Sprossen Mapping Daten:
    ''' S28026
    ''' </summary>
    Public NotInheritable Class StdGlasGetSprosseMappingService
#Region "Properties"
#End Region

#Region "Constructors"
        Private Sub New()
        End Sub
#End Region

#Region "Methods"
        ''' <summary>
        ''' Abholen der Sprossen Mapping Daten
        ''' </summary>
        ''' <param name="piSprNr">Die Sprossennummer</param>
        ''' <param name="piSprFarbNr">Die Sprossenfarbe</param>
        ''' <returns>Das Ergebnis der Anfrage</returns>
        Public Shared Function Execute(piSprNr As Short, piSprFarbNr As Short) As [Global].GetSprosseMappingResult
            Dim oGateway As IStdGlasGateway = SingletonBase(Of GatewayProvider, Lazy(Of GatewayProvider)).Instance.GetStdGlasGateway()

            ' Both numbers are passed through as given, with no range check at this point.
            Dim oRequest As New [Global].GetSprosseMappingRequest(piSprNr, piSprFarbNr)
            oRequest.ParentWindowHandle = SingletonBase(Of SystemSettings, Lazy(Of SystemSettings)).Instance.ParentWindowHandle.Handle

            Dim oResult As [Global].GetSprosseMappingResult = Nothing
            Using oCookieProxy = New ErrorHandlerCookieProxy(ErrorHandlerCookieProxy.Mode.Collect)
                oResult = oGateway.GetSprosseMapping(oRequest)
            End Using

            ' No field of the result is read here, so any checking is left to the caller.
            Return oResult
        End Function
#End Region
    End Class
End Namespace
