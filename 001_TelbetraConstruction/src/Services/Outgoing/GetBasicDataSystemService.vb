' Fetches the system basic data from the 2D technic gateway and returns the gateway's result
' unchanged. The request needs no input except the parent window handle. The call runs inside a
' Collect-mode error handler scope.
Imports Telbetra.Construction.Gateways
Imports Telbetra.Construction.Gateways.Technic2D
Imports Telbetra.Construction.Gateways.Technic2D.BasicData
Imports Telbetra.Framework
Imports Telbetra.Framework.ApplicationServices

Namespace Services.Outgoing
    Public NotInheritable Class GetBasicDataSystemService

        ''' <summary>
        ''' Private, so the class cannot be instantiated and is used only through Execute.
        ''' </summary>
        Private Sub New()
        End Sub

        Public Shared Function Execute() As GetBasicDataSystemResult
            Dim gateway As ITechnic2DGateway = SingletonBase(Of GatewayProvider, Lazy(Of GatewayProvider)).Instance.GetTechnic2DGateway()

            Dim request As New GetBasicDataSystemRequest() With {.ParentWindowHandle = SingletonBase(Of SystemSettings, Lazy(Of SystemSettings)).Instance.ParentWindowHandle.Handle}

            Dim result As GetBasicDataSystemResult

            Using New ErrorHandlerCookieProxy(ErrorHandlerCookieProxy.Mode.Collect)
                result = gateway.GetBasicDataSystem(request)
            End Using

            Return result
        End Function

    End Class
End Namespace
