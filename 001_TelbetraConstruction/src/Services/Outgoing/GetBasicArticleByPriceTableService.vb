' Requests a basic article by price table from the business gateway and returns the result as is.
' The request holds only the parent window handle. The gateway call runs inside a Collect-mode
' error handler scope.
Imports Telbetra.Construction.Gateways
Imports Telbetra.Construction.Gateways.Business
Imports Telbetra.Construction.Gateways.Business.Article
Imports Telbetra.Framework
Imports Telbetra.Framework.ApplicationServices

Namespace Services.Outgoing
    Public NotInheritable Class GetBasicArticleByPriceTableService

        ''' <summary>
        ''' Private, so the class cannot be instantiated and is used only through Execute.
        ''' </summary>
        Private Sub New()
        End Sub

        Public Shared Function Execute() As GetBasicArticleByPriceTableResult
            Dim gateway As IBusinessGateway = SingletonBase(Of GatewayProvider, Lazy(Of GatewayProvider)).Instance.GetBusinessGateway()

            Dim request As New GetBasicArticleByPriceTableRequest() With {.ParentWindowHandle = SingletonBase(Of SystemSettings, Lazy(Of SystemSettings)).Instance.ParentWindowHandle.Handle}

            Dim result As GetBasicArticleByPriceTableResult

            Using New ErrorHandlerCookieProxy(ErrorHandlerCookieProxy.Mode.Collect)
                result = gateway.GetBasicArticleByPriceTable(request)
            End Using

            Return result
        End Function

    End Class
End Namespace
