' Asks the StdRollladen gateway for its time stamp and returns the result as received.
Imports Telbetra.Framework

Namespace Services.Outgoing
Public NotInheritable Class StdRollladenGetTimeStampService
    Private Sub New()
    End Sub

    Public Shared Function Execute() As Gateways.StdRollladen.[Global].GetTimeStampResult
        Dim gStdRollladenGateway = SingletonBase(Of Gateways.GatewayProvider, Lazy(Of Gateways.GatewayProvider)).Instance.GetStdRollladenGateway()
        ' Unlike the other StdRollladen requests, this one takes no service tag or lookup values;
        ' only the parent window handle from SystemSettings is set.
        Dim lRequest As New Gateways.StdRollladen.[Global].GetTimeStampRequest()
        lRequest.ParentWindowHandle = SingletonBase(Of SystemSettings, Lazy(Of SystemSettings)).Instance.ParentWindowHandle.Handle

        Dim lResult As Gateways.StdRollladen.[Global].GetTimeStampResult = Nothing

        ' Runs in a Collect-mode error-handler scope that Using closes even if the call throws.
        Using New ErrorHandlerCookieProxy(ErrorHandlerCookieProxy.Mode.Collect)
            lResult = gStdRollladenGateway.GetTimeStamp(lRequest)
        End Using

        Return lResult
    End Function
End Class
End Namespace
