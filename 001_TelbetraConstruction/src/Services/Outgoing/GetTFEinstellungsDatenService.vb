' Fetches the TFEinstellungsDaten for psLieferant from the Technic2D door-generator gateway. The
' argument goes into the request unchanged and the parent window handle is attached. The gateway
' call runs inside a collect-mode error cookie, and its result is returned as the gateway produced
' it.
Imports Telbetra.Framework
Imports Telbetra.Framework.Diagnostics
Imports Telbetra.Framework.ApplicationServices
Imports Telbetra.Construction.Gateways
Imports Telbetra.Construction.Gateways.Technic2D
Namespace Services.Outgoing
Public NotInheritable Class GetTFEinstellungsDatenService
    Private Sub New()
    End Sub
    Public Shared Function Execute(psLieferant As String) As Technic2D.DoorGenerator.GetTFEinstellungsDatenResult
        Dim gateway = SingletonBase(Of GatewayProvider).Instance.GetTechnic2DGateway()
        Dim request As New Technic2D.DoorGenerator.GetTFEinstellungsDatenRequest(psLieferant)
        request.ParentWindowHandle = SingletonBase(Of SystemSettings).Instance.ParentWindowHandle.Handle
        Dim result As Technic2D.DoorGenerator.GetTFEinstellungsDatenResult = Nothing
        Using New ErrorHandlerCookieProxy(ErrorHandlerCookieProxy.Mode.Collect)
            result = gateway.GetTFEinstellungsDaten(request)
        End Using
        Return result
    End Function
End Class
End Namespace
