' Looks up a basic article by a string key through the business gateway and returns the gateway's
' result unchanged. The key is forwarded as given, with no check for empty or Nothing. The call is
' made under a Collect-mode error handler scope.
Imports Telbetra.Construction.Gateways
Imports Telbetra.Construction.Gateways.Business
Imports Telbetra.Construction.Gateways.Business.Article
Imports Telbetra.Framework
Imports Telbetra.Framework.ApplicationServices

Namespace Services.Outgoing
    Public NotInheritable Class GetBasicArticleByKeyService

        ''' <summary>
        ''' Private constructor, which leaves Execute as the only way in.
        ''' </summary>
        Private Sub New()
        End Sub

        Public Shared Function Execute(key As String) As GetBasicArticleByKeyResult
            Dim gateway As IBusinessGateway = SingletonBase(Of GatewayProvider, Lazy(Of GatewayProvider)).Instance.GetBusinessGateway()

            Dim request As New GetBasicArticleByKeyRequest(key) With {.ParentWindowHandle = SingletonBase(Of SystemSettings, Lazy(Of SystemSettings)).Instance.ParentWindowHandle.Handle}

            Dim result As GetBasicArticleByKeyResult

            Using New ErrorHandlerCookieProxy(ErrorHandlerCookieProxy.Mode.Collect)
                result = gateway.GetBasicArticleByKey(request)
            End Using

            Return result
        End Function

    End Class
End Namespace
