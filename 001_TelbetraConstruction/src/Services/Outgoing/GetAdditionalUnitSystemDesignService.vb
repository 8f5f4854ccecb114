' Looks up a single system design of an additional unit through the 2D technic gateway and returns
' the result unchanged. The unit's id and system key come from the base class. The design name
' comes from the caller. The call is made while a Collect-mode error handler proxy is active.
Imports Telbetra.Construction.Gateways
Imports Telbetra.Construction.Gateways.Technic2D
Imports Telbetra.Construction.Gateways.Technic2D.ConstructionData
Imports Telbetra.Construction.Types
Imports Telbetra.Framework
Imports Telbetra.Framework.ApplicationServices
Imports Telbetra.Framework.Interop.Krl32.DataTypes

Namespace Services.Outgoing
    Public NotInheritable Class GetAdditionalUnitSystemDesignService
        Inherits GetAdditionalUnitServiceBase

        Private Sub New()
        End Sub

        Public Shared Function Execute(unit As AdditionalUnit, systemDesign As String) As GetAdditionalUnitSystemDesignResult
            Dim gateway As ITechnic2DGateway = SingletonBase(Of GatewayProvider, Lazy(Of GatewayProvider)).Instance.GetTechnic2DGateway()

            ' The systemDesign argument follows the two language values, and it is not checked
            ' before it is sent.
            Dim request As New GetAdditionalUnitSystemDesignRequest(New Id(0), GetId(unit), GetSystem(unit), gsLangKey, gtDaten67.sSprache2, systemDesign) With {.ParentWindowHandle = SingletonBase(Of SystemSettings, Lazy(Of SystemSettings)).Instance.ParentWindowHandle.Handle}

            Dim result As GetAdditionalUnitSystemDesignResult

            Using New ErrorHandlerCookieProxy(ErrorHandlerCookieProxy.Mode.Collect)
                result = gateway.GetAdditionalUnitSystemDesign(request)
            End Using

            Return result
        End Function

    End Class
End Namespace
