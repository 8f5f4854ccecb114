' Asks the 2D technic gateway for the appliance list of an additional unit and returns the
' gateway's result unchanged. The request combines the unit's id and system key, which the base
' class helpers resolve, with the current language settings and the parent window handle. The
' gateway call runs inside a Collect-mode error handler scope.
Imports Telbetra.Construction.Gateways
Imports Telbetra.Construction.Gateways.Technic2D
Imports Telbetra.Construction.Gateways.Technic2D.ConstructionData
Imports Telbetra.Construction.Types
Imports Telbetra.Framework
Imports Telbetra.Framework.ApplicationServices
Imports Telbetra.Framework.Interop.Krl32.DataTypes

Namespace Services.Outgoing
    Public NotInheritable Class GetAdditionalUnitApplianceListService
        Inherits GetAdditionalUnitServiceBase

        ''' <summary>
        ''' Private, so the class is used only through its shared Execute.
        ''' </summary>
        Private Sub New()
        End Sub

        Public Shared Function Execute(unit As AdditionalUnit) As GetAdditionalUnitApplianceListResult
            Dim gateway As ITechnic2DGateway = SingletonBase(Of GatewayProvider, Lazy(Of GatewayProvider)).Instance.GetTechnic2DGateway()

            Dim request As New GetAdditionalUnitApplianceListRequest(New Id(0), GetId(unit), GetSystem(unit), gsLangKey, gtDaten67.sSprache2) With {.ParentWindowHandle = SingletonBase(Of SystemSettings, Lazy(Of SystemSettings)).Instance.ParentWindowHandle.Handle}

            Dim result As GetAdditionalUnitApplianceListResult

            Using New ErrorHandlerCookieProxy(ErrorHandlerCookieProxy.Mode.Collect)
                result = gateway.GetAdditionalUnitApplianceList(request)
            End Using

            Return result
        End Function

    End Class
End Namespace
