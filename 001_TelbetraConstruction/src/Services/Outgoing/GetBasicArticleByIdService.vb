' Loads a basic article by its Id through the business gateway and returns the gateway's result
' unchanged. The request carries only the id and the parent window handle. The call runs inside a
' Collect-mode error handler scope.
Imports Telbetra.Construction.Gateways
Imports Telbetra.Construction.Gateways.Business
Imports Telbetra.Construction.Gateways.Business.Article
Imports Telbetra.Framework
Imports Telbetra.Framework.ApplicationServices
Imports Telbetra.Framework.Interop.Krl32.DataTypes

Namespace Services.Outgoing
    Public NotInheritable Class GetBasicArticleByIdService

        ''' <summary>
        ''' Private, so the class cannot be instantiated and is used only through Execute.
        ''' </summary>
        Private Sub New()
        End Sub

        Public Shared Function Execute(id As Id) As GetBasicArticleByIdResult
            Dim gateway As IBusinessGateway = SingletonBase(Of GatewayProvider, Lazy(Of GatewayProvider)).Instance.GetBusinessGateway()

            Dim request As New GetBasicArticleByIdRequest(id) With {.ParentWindowHandle = SingletonBase(Of SystemSettings, Lazy(Of SystemSettings)).Instance.ParentWindowHandle.Handle}

            Dim result As GetBasicArticleByIdResult

            Using New ErrorHandlerCookieProxy(ErrorHandlerCookieProxy.Mode.Collect)
                result = gateway.GetBasicArticleById(request)
            End Using

            Return result
        End Function

    End Class
End Namespace
