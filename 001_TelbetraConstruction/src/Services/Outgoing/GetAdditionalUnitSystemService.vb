' Queries the 2D technic gateway for a given system of an additional unit and returns the
' gateway's result. Only the unit id comes from the base class. The system key is supplied by the
' caller rather than read from the BSallg tables, so this service can query a system other than
' the one currently selected.
Imports Telbetra.Construction.Gateways
Imports Telbetra.Construction.Gateways.Technic2D
Imports Telbetra.Construction.Gateways.Technic2D.ConstructionData
Imports Telbetra.Construction.Types
Imports Telbetra.Framework
Imports Telbetra.Framework.ApplicationServices
Imports Telbetra.Framework.Interop.Krl32.DataTypes

Namespace Services.Outgoing
    Public NotInheritable Class GetAdditionalUnitSystemService
        Inherits GetAdditionalUnitServiceBase

        Private Sub New()
        End Sub

        Public Shared Function Execute(unit As AdditionalUnit, system As String) As GetAdditionalUnitSystemResult
            Dim gateway As ITechnic2DGateway = SingletonBase(Of GatewayProvider, Lazy(Of GatewayProvider)).Instance.GetTechnic2DGateway()

            ' Here the caller's system string takes the place that GetSystem(unit) fills in the
            ' sibling services.
            Dim request As New GetAdditionalUnitSystemRequest(New Id(0), GetId(unit), system, gsLangKey, gtDaten67.sSprache2) With {.ParentWindowHandle = SingletonBase(Of SystemSettings, Lazy(Of SystemSettings)).Instance.ParentWindowHandle.Handle}

            Dim result As GetAdditionalUnitSystemResult

            Using New ErrorHandlerCookieProxy(ErrorHandlerCookieProxy.Mode.Collect)
                result = gateway.GetAdditionalUnitSystem(request)
            End Using

            Return result
        End Function

    End Class
End Namespace
