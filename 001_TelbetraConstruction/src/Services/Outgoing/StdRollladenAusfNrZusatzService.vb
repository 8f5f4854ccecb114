' Requests an AusfNrZusatzResult from the StdRollladen gateway, sending the service tag,
' psHersteller, psProfilArt and psAusfNr plus the parent window handle from SystemSettings.
Imports Telbetra.Framework

Namespace Services.Outgoing
Public NotInheritable Class StdRollladenAusfNrZusatzService
    Private Sub New()
    End Sub

    Public Shared Function Execute(ByVal psHersteller As String, ByVal psProfilArt As String, ByVal psAusfNr As String) As Gateways.StdRollladen.[Global].AusfNrZusatzResult
        Dim gStdRollladenGateway = SingletonBase(Of Gateways.GatewayProvider, Lazy(Of Gateways.GatewayProvider)).Instance.GetStdRollladenGateway()
        ' Unlike most of the StdRollladen requests here, this one carries no
        ' Publicg.gtDaten67.sSprache2 value.
        Dim lRequest = New Gateways.StdRollladen.[Global].AusfNrZusatzRequest(Framework.Services.Tags.StammdatenRollladen.I32ServiceAusfNrZusatzprofil, psHersteller, psProfilArt, psAusfNr)
        lRequest.ParentWindowHandle = SingletonBase(Of SystemSettings, Lazy(Of SystemSettings)).Instance.ParentWindowHandle.Handle

        Dim lResult As Gateways.StdRollladen.[Global].AusfNrZusatzResult = Nothing

        ' Using disposes the Collect-mode scope even if the gateway throws, and the exception
        ' propagates.
        Using New ErrorHandlerCookieProxy(ErrorHandlerCookieProxy.Mode.Collect)
            lResult = gStdRollladenGateway.GetAusfNrZusatz(lRequest)
        End Using

        Return lResult
    End Function
End Class
End Namespace
