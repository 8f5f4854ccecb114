' Asks the business gateway for a basic article by item and returns its result as is. The request
' carries no arguments of its own beyond the parent window handle. The call runs inside a
' Collect-mode error handler scope.
Imports Telbetra.Construction.Gateways
Imports Telbetra.Construction.Gateways.Business
Imports Telbetra.Construction.Gateways.Business.Article
Imports Telbetra.Framework
Imports Telbetra.Framework.ApplicationServices

Namespace Services.Outgoing
    Public NotInheritable Class GetBasicArticleByItemService

        ''' <summary>
        ''' Private, so the class cannot be instantiated and is used only through Execute.
        ''' </summary>
        Private Sub New()
        End Sub

        Public Shared Function Execute() As GetBasicArticleByItemResult
            Dim gateway As IBusinessGateway = SingletonBase(Of GatewayProvider, Lazy(Of GatewayProvider)).Instance.GetBusinessGateway()

            Dim request As New GetBasicArticleByItemRequest() With {.ParentWindowHandle = SingletonBase(Of SystemSettings, Lazy(Of SystemSettings)).Instance.ParentWindowHandle.Handle}

            Dim result As GetBasicArticleByItemResult

            Using New ErrorHandlerCookieProxy(ErrorHandlerCookieProxy.Mode.Collect)
                result = gateway.GetBasicArticleByItem(request)
            End Using

            Return result
        End Function

    End Class
End Namespace
