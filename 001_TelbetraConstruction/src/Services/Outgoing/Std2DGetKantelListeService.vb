' Fetches the Kantel list for the given ptHolzarten from the Std2D gateway. The array goes into
' the request as given, and this method does not reassign it. Binary transfer follows the global
' gbBinaryTransferIfPossible flag, and the call runs inside a collect-mode error cookie between a
' start and an end log entry.
Imports Telbetra.Framework
Imports Telbetra.Framework.Diagnostics
Imports Telbetra.Framework.ApplicationServices
Imports Telbetra.Construction.Gateways
Imports Telbetra.Construction.Gateways.Std2D
Namespace Services.Outgoing
Public NotInheritable Class Std2DGetKantelListeService
    Private Sub New()
    End Sub
    Public Shared Function Execute(ByRef ptHolzarten As Global.Telbetra.Construction.Gateways.Std2D.Global.KantelHolzartIn()) As Global.Telbetra.Construction.Gateways.Std2D.Global.GetKantelListeResult
        Dim gateway As Std2D.IStd2DGateway = SingletonBase(Of GatewayProvider).Instance.GetStd2DGateway()
        Dim request = New Global.Telbetra.Construction.Gateways.Std2D.Global.GetKantelListeRequest(ptHolzarten)
        erfz25.Loggen("GetKantelListeResult.Execute - Start")
        request.ParentWindowHandle = SingletonBase(Of SystemSettings).Instance.ParentWindowHandle.Handle
        request.TransferBinaryData = gbBinaryTransferIfPossible
        Dim result As Global.Telbetra.Construction.Gateways.Std2D.Global.GetKantelListeResult = Nothing

        Using New ErrorHandlerCookieProxy(ErrorHandlerCookieProxy.Mode.Collect)
            result = gateway.GetKantelListe(request)
        End Using
        ' If the gateway call throws, this end entry is not written, because nothing here catches
        ' the exception.
        erfz25.Loggen("GetKantelListeResult.Execute - Ende")

        Return result
    End Function
End Class
End Namespace
