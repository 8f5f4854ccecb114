' Retrieves a basic unit from the business gateway and returns the result unchanged. The caller's
' BasicUnitId is converted to an Integer and wrapped in an Id. The call is made inside a
' Collect-mode error handler scope.
Imports Telbetra.Construction.Gateways
Imports Telbetra.Construction.Gateways.Business
Imports Telbetra.Construction.Gateways.Business.Common
Imports Telbetra.Framework
Imports Telbetra.Framework.ApplicationServices
Imports Telbetra.Framework.Interop.Krl32.DataTypes

Namespace Services.Outgoing
    Public NotInheritable Class GetBasicUnitService

        Private Sub New()
        End Sub

        Public Shared Function Execute(id As BasicUnitId) As GetBasicUnitResult
            Dim gateway As IBusinessGateway = SingletonBase(Of GatewayProvider, Lazy(Of GatewayProvider)).Instance.GetBusinessGateway()

            ' CInt turns the BasicUnitId into its integer value, which is then wrapped in the Id
            ' the request expects.
            Dim request As New GetBasicUnitRequest(New Id(CInt(id))) With {.ParentWindowHandle = SingletonBase(Of SystemSettings, Lazy(Of SystemSettings)).Instance.ParentWindowHandle.Handle}

            Dim result As GetBasicUnitResult

            Using New ErrorHandlerCookieProxy(ErrorHandlerCookieProxy.Mode.Collect)
                result = gateway.GetBasicUnit(request)
            End Using

            Return result
        End Function

    End Class
End Namespace
