' Builds an AnschlussUntenRequest from its service tag, psHersteller, Publicg.gtDaten67.sSprache2,
' psSystem and psKbez in that order, adds the parent window handle from SystemSettings and hands
' it to the StdRollladen gateway.
Imports Telbetra.Framework

Namespace Services.Outgoing
Public NotInheritable Class StdRollladenAnschlussUntenService
    Private Sub New()
    End Sub

    Public Shared Function Execute(ByVal psHersteller As String, ByVal psSystem As String, ByVal psKbez As String) As Gateways.StdRollladen.[Global].AnschlussUntenResult
        Dim gStdRollladenGateway = SingletonBase(Of Gateways.GatewayProvider, Lazy(Of Gateways.GatewayProvider)).Instance.GetStdRollladenGateway()
        Dim lRequest = New Gateways.StdRollladen.[Global].AnschlussUntenRequest(Framework.Services.Tags.StammdatenRollladen.I32ServiceAnschlussUnten, psHersteller, Publicg.gtDaten67.sSprache2, psSystem, psKbez)
        lRequest.ParentWindowHandle = SingletonBase(Of SystemSettings, Lazy(Of SystemSettings)).Instance.ParentWindowHandle.Handle

        Dim lResult As Gateways.StdRollladen.[Global].AnschlussUntenResult = Nothing

        ' The gateway call runs inside a Collect-mode error-handler scope that Using closes even
        ' when the call throws; the exception still reaches the caller.
        Using New ErrorHandlerCookieProxy(ErrorHandlerCookieProxy.Mode.Collect)
            lResult = gStdRollladenGateway.GetAnschlussUnten(lRequest)
        End Using

        Return lResult
    End Function
End Class
End Namespace
