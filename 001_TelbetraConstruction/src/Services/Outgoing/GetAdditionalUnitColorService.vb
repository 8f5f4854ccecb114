' Requests a named colour of an additional unit from the 2D technic gateway and passes the result
' back unchanged. The unit id and system key come from the base class helpers. The language values
' come from shared program state. The gateway call is made inside a Collect-mode error handler
' scope.
Imports Telbetra.Construction.Gateways
Imports Telbetra.Construction.Gateways.Technic2D
Imports Telbetra.Construction.Gateways.Technic2D.ConstructionData
Imports Telbetra.Construction.Types
Imports Telbetra.Framework
Imports Telbetra.Framework.ApplicationServices
Imports Telbetra.Framework.Interop.Krl32.DataTypes

Namespace Services.Outgoing
    Public NotInheritable Class GetAdditionalUnitColorService
        Inherits GetAdditionalUnitServiceBase

        Private Sub New()
        End Sub

        Public Shared Function Execute(unit As AdditionalUnit, colorName As String) As GetAdditionalUnitColorResult
            Dim gateway As ITechnic2DGateway = SingletonBase(Of GatewayProvider, Lazy(Of GatewayProvider)).Instance.GetTechnic2DGateway()

            ' The colour name is forwarded unchecked as the last constructor argument, so
            ' validation, if any, happens on the gateway side.
            Dim request As New GetAdditionalUnitColorRequest(New Id(0), GetId(unit), GetSystem(unit), gsLangKey, gtDaten67.sSprache2, colorName) With {.ParentWindowHandle = SingletonBase(Of SystemSettings, Lazy(Of SystemSettings)).Instance.ParentWindowHandle.Handle}

            Dim result As GetAdditionalUnitColorResult

            Using New ErrorHandlerCookieProxy(ErrorHandlerCookieProxy.Mode.Collect)
                result = gateway.GetAdditionalUnitColor(request)
            End Using

            Return result
        End Function

    End Class
End Namespace
