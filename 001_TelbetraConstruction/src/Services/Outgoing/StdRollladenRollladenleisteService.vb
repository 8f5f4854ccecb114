Imports Telbetra.Framework

Namespace Services.Outgoing
Public NotInheritable Class StdRollladenRollladenleisteService
    Private Sub New()
    End Sub

    Public Shared Function Execute(ByVal psHersteller As String, ByVal psKbez As String) As Gateways.StdRollladen.[Global].RollladenleisteResult
        Dim gStdRollladenGateway = SingletonBase(Of Gateways.GatewayProvider, Lazy(Of Gateways.GatewayProvider)).Instance.GetStdRollladenGateway()
        Dim lRequest = New Gateways.StdRollladen.[Global].RollladenleisteRequest(Framework.Services.Tags.StammdatenRollladen.I32ServiceRollladenleiste, psHersteller, Publicg.gtDaten67.sSprache2, psKbez)
        lRequest.ParentWindowHandle = SingletonBase(Of SystemSettings, Lazy(Of SystemSettings)).Instance.ParentWindowHandle.Handle

        Dim lResult As Gateways.StdRollladen.[Global].RollladenleisteResult = Nothing

        ' Errors from GetRollladenleiste propagate after Using has closed the Collect-mode scope.
        Using New ErrorHandlerCookieProxy(ErrorHandlerCookieProxy.Mode.Collect)
            lResult = gStdRollladenGateway.GetRollladenleiste(lRequest)
        End Using

        Return lResult
    End Function
End Class
End Namespace
