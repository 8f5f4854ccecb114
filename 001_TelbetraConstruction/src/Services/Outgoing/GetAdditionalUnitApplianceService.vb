' Fetches one named appliance of an additional unit from the 2D technic gateway and returns the
' gateway's result as is. The base class turns the unit into an id and a system key. The appliance
' name is passed through untouched, and the call runs inside a collecting error handler scope.
Imports Telbetra.Construction.Gateways
Imports Telbetra.Construction.Gateways.Technic2D
Imports Telbetra.Construction.Gateways.Technic2D.ConstructionData
Imports Telbetra.Construction.Types
Imports Telbetra.Framework
Imports Telbetra.Framework.ApplicationServices
Imports Telbetra.Framework.Interop.Krl32.DataTypes

Namespace Services.Outgoing
    Public NotInheritable Class GetAdditionalUnitApplianceService
        Inherits GetAdditionalUnitServiceBase

        Private Sub New()
        End Sub

        Public Shared Function Execute(unit As AdditionalUnit, appliance As String) As GetAdditionalUnitApplianceResult
            Dim gateway As ITechnic2DGateway = SingletonBase(Of GatewayProvider, Lazy(Of GatewayProvider)).Instance.GetTechnic2DGateway()

            ' The appliance string is the last constructor argument, after the two language
            ' values, and an empty or Nothing value is forwarded without any check here.
            Dim request As New GetAdditionalUnitApplianceRequest(New Id(0), GetId(unit), GetSystem(unit), gsLangKey, gtDaten67.sSprache2, appliance) With {.ParentWindowHandle = SingletonBase(Of SystemSettings, Lazy(Of SystemSettings)).Instance.ParentWindowHandle.Handle}

            Dim result As GetAdditionalUnitApplianceResult

            Using New ErrorHandlerCookieProxy(ErrorHandlerCookieProxy.Mode.Collect)
                result = gateway.GetAdditionalUnitAppliance(request)
            End Using

            Return result
        End Function

    End Class
End Namespace
