' Builds a KastensystemRequest from the service tag, psHersteller, Publicg.gtDaten67.sSprache2 and
' psKbez, attaches the parent window handle from SystemSettings, and returns the StdRollladen
' gateway's answer.
Imports Telbetra.Framework

Namespace Services.Outgoing
Public NotInheritable Class StdRollladenKastensystemService
    Private Sub New()
    End Sub

    Public Shared Function Execute(ByVal psHersteller As String, ByVal psKbez As String) As Gateways.StdRollladen.[Global].KastensystemResult
        Dim gStdRollladenGateway = SingletonBase(Of Gateways.GatewayProvider, Lazy(Of Gateways.GatewayProvider)).Instance.GetStdRollladenGateway()
        Dim lRequest = New Gateways.StdRollladen.[Global].KastensystemRequest(Framework.Services.Tags.StammdatenRollladen.I32ServiceKastensystem, psHersteller, Publicg.gtDaten67.sSprache2, psKbez)
        lRequest.ParentWindowHandle = SingletonBase(Of SystemSettings, Lazy(Of SystemSettings)).Instance.ParentWindowHandle.Handle

        Dim lResult As Gateways.StdRollladen.[Global].KastensystemResult = Nothing

        Using New ErrorHandlerCookieProxy(ErrorHandlerCookieProxy.Mode.Collect)
            ' Called inside a Collect-mode error-handler scope; if it throws, Using still disposes
            ' the scope and no result is returned.
            lResult = gStdRollladenGateway.GetKastensystem(lRequest)
        End Using

        Return lResult
    End Function
End Class
End Namespace
