' Fetches the mandant data from the business gateway and returns the gateway's result unchanged.
' The request takes no arguments apart from the parent window handle. The call runs inside a
' Collect-mode error handler scope.
Imports Telbetra.Construction.Gateways
Imports Telbetra.Construction.Gateways.Business
Imports Telbetra.Construction.Gateways.Business.Common
Imports Telbetra.Framework
Imports Telbetra.Framework.ApplicationServices

Namespace Services.Outgoing
    ''' <summary>
    ''' Private, so the class cannot be instantiated and is used only through Execute.
    ''' </summary>
    Public NotInheritable Class GetMandantService

        Private Sub New()
        End Sub

        Public Shared Function Execute() As GetMandantResult
            Dim gateway As IBusinessGateway = SingletonBase(Of GatewayProvider, Lazy(Of GatewayProvider)).Instance.GetBusinessGateway()

            Dim request As New GetMandantRequest() With {.ParentWindowHandle = SingletonBase(Of SystemSettings, Lazy(Of SystemSettings)).Instance.ParentWindowHandle.Handle}

            Dim result As GetMandantResult

            Using New ErrorHandlerCookieProxy(ErrorHandlerCookieProxy.Mode.Collect)
                result = gateway.GetMandant(request)
            End Using

            Return result
        End Function

    End Class
End Namespace
