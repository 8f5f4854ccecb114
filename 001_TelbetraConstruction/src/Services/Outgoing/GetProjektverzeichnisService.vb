' Requests the project directory for the current process number from the business gateway and
' returns the result as is. The number is read from gtDaten67.sVorgangNr at call time. The call is
' made inside a Collect-mode error handler scope.
Imports Telbetra.Construction.Gateways
Imports Telbetra.Construction.Gateways.Business
Imports Telbetra.Construction.Gateways.Business.Common
Imports Telbetra.Framework
Imports Telbetra.Framework.ApplicationServices

Namespace Services.Outgoing
    ''' <summary>
    ''' Private, so the class cannot be instantiated and is used only through Execute.
    ''' </summary>
    Public NotInheritable Class GetProjektverzeichnisService

        Private Sub New()
        End Sub

        Public Shared Function Execute() As GetProjektverzeichnisResult
            Dim gateway As IBusinessGateway = SingletonBase(Of GatewayProvider, Lazy(Of GatewayProvider)).Instance.GetBusinessGateway()

            Dim request As New GetProjektverzeichnisRequest(gtDaten67.sVorgangNr) With {.ParentWindowHandle = SingletonBase(Of SystemSettings, Lazy(Of SystemSettings)).Instance.ParentWindowHandle.Handle}

            Dim result As GetProjektverzeichnisResult

            Using New ErrorHandlerCookieProxy(ErrorHandlerCookieProxy.Mode.Collect)
                result = gateway.GetProjektverzeichnis(request)
            End Using

            Return result
        End Function

    End Class
End Namespace
