' Requests an AusfuehrungProfilResult from the StdRollladen gateway with the service tag and the
' caller's four values, setting the parent window handle from SystemSettings on the request.
Imports Telbetra.Framework

Namespace Services.Outgoing
Public NotInheritable Class StdRollladenAusfuehrungProfilService
    Private Sub New()
    End Sub

    Public Shared Function Execute(ByVal psHersteller As String, ByVal psProfilArt As String, ByVal psAusfNr As String, ByVal psKbez As String) As Gateways.StdRollladen.[Global].AusfuehrungProfilResult
        Dim gStdRollladenGateway = SingletonBase(Of Gateways.GatewayProvider, Lazy(Of Gateways.GatewayProvider)).Instance.GetStdRollladenGateway()
        ' Publicg.gtDaten67.sSprache2 goes between psAusfNr and psKbez, so the constructor order
        ' differs from the parameter order.
        Dim lRequest = New Gateways.StdRollladen.[Global].AusfuehrungProfilRequest(Framework.Services.Tags.StammdatenRollladen.I32ServiceAusfuehrungProfil, psHersteller, psProfilArt, psAusfNr, Publicg.gtDaten67.sSprache2, psKbez)
        lRequest.ParentWindowHandle = SingletonBase(Of SystemSettings, Lazy(Of SystemSettings)).Instance.ParentWindowHandle.Handle

        Dim lResult As Gateways.StdRollladen.[Global].AusfuehrungProfilResult = Nothing

        ' Using closes the Collect-mode scope whether or not the gateway call throws.
        Using New ErrorHandlerCookieProxy(ErrorHandlerCookieProxy.Mode.Collect)
            lResult = gStdRollladenGateway.GetAusfuehrungProfil(lRequest)
        End Using

        Return lResult
    End Function
End Class
End Namespace
