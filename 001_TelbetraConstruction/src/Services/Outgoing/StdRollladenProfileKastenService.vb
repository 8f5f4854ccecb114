' Asks the StdRollladen gateway for a ProfileKastenResult; the request holds the service tag,
' psHersteller, Publicg.gtDaten67.sSprache2, psKastensystem and psKbez plus the parent window
' handle from SystemSettings.
Imports Telbetra.Framework

Namespace Services.Outgoing
Public NotInheritable Class StdRollladenProfileKastenService
    Private Sub New()
    End Sub

    Public Shared Function Execute(ByVal psHersteller As String, ByVal psKastensystem As String, ByVal psKbez As String) As Gateways.StdRollladen.[Global].ProfileKastenResult
        Dim gStdRollladenGateway = SingletonBase(Of Gateways.GatewayProvider, Lazy(Of Gateways.GatewayProvider)).Instance.GetStdRollladenGateway()
        ' Publicg.gtDaten67.sSprache2 is the third constructor argument, ahead of psKastensystem,
        ' unlike the order of Execute's parameters.
        Dim lRequest = New Gateways.StdRollladen.[Global].ProfileKastenRequest(Framework.Services.Tags.StammdatenRollladen.I32ServiceKastenprofileKasten, psHersteller, Publicg.gtDaten67.sSprache2, psKastensystem, psKbez)
        lRequest.ParentWindowHandle = SingletonBase(Of SystemSettings, Lazy(Of SystemSettings)).Instance.ParentWindowHandle.Handle

        Dim lResult As Gateways.StdRollladen.[Global].ProfileKastenResult = Nothing

        ' Using disposes the Collect-mode scope even when GetProfileKasten throws.
        Using New ErrorHandlerCookieProxy(ErrorHandlerCookieProxy.Mode.Collect)
            lResult = gStdRollladenGateway.GetProfileKasten(lRequest)
        End Using

        Return lResult
    End Function
End Class
End Namespace
