' Retrieves the list of system designs available for an additional unit through the 2D technic
' gateway. The unit is converted to an id and a system key by the inherited helpers. These are
' sent together with the language settings and the parent window handle. The gateway call is
' wrapped in a Collect-mode error handler scope, and its result is returned unchanged.
Imports Telbetra.Construction.Gateways
Imports Telbetra.Construction.Gateways.Technic2D
Imports Telbetra.Construction.Gateways.Technic2D.ConstructionData
Imports Telbetra.Construction.Types
Imports Telbetra.Framework
Imports Telbetra.Framework.ApplicationServices
Imports Telbetra.Framework.Interop.Krl32.DataTypes

Namespace Services.Outgoing
    Public NotInheritable Class GetAdditionalUnitSystemDesignListService
        Inherits GetAdditionalUnitServiceBase

        ''' <summary>
        ''' Private, so no instance can be created and Execute is the only entry point.
        ''' </summary>
        Private Sub New()
        End Sub

        Public Shared Function Execute(unit As AdditionalUnit) As GetAdditionalUnitSystemDesignListResult
            Dim gateway As ITechnic2DGateway = SingletonBase(Of GatewayProvider, Lazy(Of GatewayProvider)).Instance.GetTechnic2DGateway()

            Dim request As New GetAdditionalUnitSystemDesignListRequest(New Id(0), GetId(unit), GetSystem(unit), gsLangKey, gtDaten67.sSprache2) With {.ParentWindowHandle = SingletonBase(Of SystemSettings, Lazy(Of SystemSettings)).Instance.ParentWindowHandle.Handle}

            Dim result As GetAdditionalUnitSystemDesignListResult

            Using New ErrorHandlerCookieProxy(ErrorHandlerCookieProxy.Mode.Collect)
                result = gateway.GetAdditionalUnitSystemDesignList(request)
            End Using

            Return result
        End Function

    End Class
End Namespace
