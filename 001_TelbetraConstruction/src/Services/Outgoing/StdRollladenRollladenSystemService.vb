Imports Telbetra.Framework

Namespace Services.Outgoing
Public NotInheritable Class StdRollladenRollladenSystemService
    Private Sub New()
    End Sub

    Public Shared Function Execute(ByVal psHersteller As String, ByVal psSystem As String) As Gateways.StdRollladen.[Global].RollladensystemResult
        Dim gStdRollladenGateway = SingletonBase(Of Gateways.GatewayProvider, Lazy(Of Gateways.GatewayProvider)).Instance.GetStdRollladenGateway()
        ' This request takes psSystem but no psKbez.
        Dim lRequest = New Gateways.StdRollladen.[Global].RollladensystemRequest(Framework.Services.Tags.StammdatenRollladen.I32ServiceRollladensystem, psHersteller, Publicg.gtDaten67.sSprache2, psSystem)
        lRequest.ParentWindowHandle = SingletonBase(Of SystemSettings, Lazy(Of SystemSettings)).Instance.ParentWindowHandle.Handle

        Dim lResult As Gateways.StdRollladen.[Global].RollladensystemResult = Nothing

        ' Errors from the call propagate after Using has closed the Collect-mode scope.
        Using New ErrorHandlerCookieProxy(ErrorHandlerCookieProxy.Mode.Collect)
            lResult = gStdRollladenGateway.GetRollladenSystem(lRequest)
        End Using

        Return lResult
    End Function
End Class
End Namespace
