' Queries the StdRollladen gateway for a PanzersystemResult, building the request from the service
' tag, psHersteller, Publicg.gtDaten67.sSprache2 and psKbez plus the parent window handle held by
' SystemSettings.
Imports Telbetra.Framework

Namespace Services.Outgoing
Public NotInheritable Class StdRollladenPanzersystemService
    Private Sub New()
    End Sub

    Public Shared Function Execute(ByVal psHersteller As String, ByVal psKbez As String) As Gateways.StdRollladen.[Global].PanzersystemResult
        Dim gStdRollladenGateway = SingletonBase(Of Gateways.GatewayProvider, Lazy(Of Gateways.GatewayProvider)).Instance.GetStdRollladenGateway()
        Dim lRequest = New Gateways.StdRollladen.[Global].PanzersystemRequest(Framework.Services.Tags.StammdatenRollladen.I32ServicePanzersystem, psHersteller, Publicg.gtDaten67.sSprache2, psKbez)
        lRequest.ParentWindowHandle = SingletonBase(Of SystemSettings, Lazy(Of SystemSettings)).Instance.ParentWindowHandle.Handle

        Dim lResult As Gateways.StdRollladen.[Global].PanzersystemResult = Nothing

        ' The Collect-mode scope wraps only the gateway call; building the request above it
        ' happens outside the scope.
        Using New ErrorHandlerCookieProxy(ErrorHandlerCookieProxy.Mode.Collect)
            lResult = gStdRollladenGateway.GetPanzersystem(lRequest)
        End Using

        Return lResult
    End Function
End Class
End Namespace
