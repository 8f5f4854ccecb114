' Asks the Std2D gateway for the Kantel date and time and returns its result unchanged. The
' request takes no arguments beyond the parent window handle. The call runs inside a collect-mode
' error cookie, which Using disposes even if the call throws.
Imports Telbetra.Framework
Imports Telbetra.Framework.Diagnostics
Imports Telbetra.Framework.ApplicationServices
Imports Telbetra.Construction.Gateways
Imports Telbetra.Construction.Gateways.Std2D
Namespace Services.Outgoing
Public NotInheritable Class Std2DGetKantelDateTimeService
    Private Sub New()
    End Sub
    Public Shared Function Execute() As Global.Telbetra.Construction.Gateways.Std2D.Global.GetKantelDateTimeResult
        Dim gateway As Std2D.IStd2DGateway = SingletonBase(Of GatewayProvider).Instance.GetStd2DGateway()
        Dim request = New Global.Telbetra.Construction.Gateways.Std2D.Global.GetKantelDateTimeRequest()
        request.ParentWindowHandle = SingletonBase(Of SystemSettings).Instance.ParentWindowHandle.Handle
        Dim result As Global.Telbetra.Construction.Gateways.Std2D.Global.GetKantelDateTimeResult = Nothing

        Using New ErrorHandlerCookieProxy(ErrorHandlerCookieProxy.Mode.Collect)
            result = gateway.GetKantelDateTime(request)
        End Using

        Return result
    End Function
End Class
End Namespace
