' Asks the StdRollladen gateway for a ProfilePanzerResult; the request holds the service tag,
' psHersteller, Publicg.gtDaten67.sSprache2, psPanzersystem and psKbez plus the parent window
' handle from SystemSettings.
Imports Telbetra.Framework

Namespace Services.Outgoing
Public NotInheritable Class StdRollladenProfilePanzerService
    Private Sub New()
    End Sub

    Public Shared Function Execute(ByVal psHersteller As String, ByVal psPanzersystem As String, ByVal psKbez As String) As Gateways.StdRollladen.[Global].ProfilePanzerResult
        Dim gStdRollladenGateway = SingletonBase(Of Gateways.GatewayProvider, Lazy(Of Gateways.GatewayProvider)).Instance.GetStdRollladenGateway()
        ' Publicg.gtDaten67.sSprache2 is the third constructor argument, ahead of psPanzersystem,
        ' unlike the order of Execute's parameters.
        Dim lRequest = New Gateways.StdRollladen.[Global].ProfilePanzerRequest(Framework.Services.Tags.StammdatenRollladen.I32ServicePanzerprofilePanzer, psHersteller, Publicg.gtDaten67.sSprache2, psPanzersystem, psKbez)
        lRequest.ParentWindowHandle = SingletonBase(Of SystemSettings, Lazy(Of SystemSettings)).Instance.ParentWindowHandle.Handle

        Dim lResult As Gateways.StdRollladen.[Global].ProfilePanzerResult = Nothing

        ' Using disposes the Collect-mode scope even when GetProfilePanzer throws.
        Using New ErrorHandlerCookieProxy(ErrorHandlerCookieProxy.Mode.Collect)
            lResult = gStdRollladenGateway.GetProfilePanzer(lRequest)
        End Using

        Return lResult
    End Function
End Class
End Namespace
