' Fetches a KastenRGBResult from the StdRollladen gateway for psHersteller and psAusfNr, sending
' the service tag and the parent window handle from SystemSettings.
Imports Telbetra.Framework

Namespace Services.Outgoing
Public NotInheritable Class StdRollladenKastenRGBService
    Private Sub New()
    End Sub

    Public Shared Function Execute(ByVal psHersteller As String, ByVal psAusfNr As String) As Gateways.StdRollladen.[Global].KastenRGBResult
        Dim gStdRollladenGateway = SingletonBase(Of Gateways.GatewayProvider, Lazy(Of Gateways.GatewayProvider)).Instance.GetStdRollladenGateway()
        ' No Publicg.gtDaten67.sSprache2 value is passed in this request.
        Dim lRequest = New Gateways.StdRollladen.[Global].KastenRGBRequest(Framework.Services.Tags.StammdatenRollladen.I32ServiceKastenRGB, psHersteller, psAusfNr)
        lRequest.ParentWindowHandle = SingletonBase(Of SystemSettings, Lazy(Of SystemSettings)).Instance.ParentWindowHandle.Handle

        Dim lResult As Gateways.StdRollladen.[Global].KastenRGBResult = Nothing

        ' Using ends the Collect-mode scope even if GetKastenRGB throws; the exception reaches the
        ' caller.
        Using New ErrorHandlerCookieProxy(ErrorHandlerCookieProxy.Mode.Collect)
            lResult = gStdRollladenGateway.GetKastenRGB(lRequest)
        End Using

        Return lResult
    End Function
End Class
End Namespace
