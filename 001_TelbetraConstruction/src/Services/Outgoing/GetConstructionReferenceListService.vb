' Gets the list of construction references from the 2D technic gateway. The GUI key is filled in
' only when xiProgramm equals 1. The file name is always sent empty. The request also carries the
' parent window handle, and the result is returned as the gateway produced it.
Imports Telbetra.Construction.Gateways
Imports Telbetra.Construction.Gateways.Technic2D
Imports Telbetra.Construction.Gateways.Technic2D.ConstructionData
Imports Telbetra.Framework
Imports Telbetra.Framework.ApplicationServices
Imports Telbetra.Framework.Interop.Krl32.DataTypes

Namespace Services.Outgoing
    Public NotInheritable Class GetConstructionReferenceListService

        Private Sub New()
        End Sub

        Public Shared Function Execute() As GetConstructionReferenceListResult
            Dim guiKey As String = String.Empty
            Dim fileName As String = String.Empty

            ' For any xiProgramm value other than 1, for example 2, guiKey stays String.Empty in
            ' the request.
            If xiProgramm = 1 Then
                guiKey = gsGuiKey
            End If

            Dim gateway As ITechnic2DGateway = SingletonBase(Of GatewayProvider, Lazy(Of GatewayProvider)).Instance.GetTechnic2DGateway()

            Dim request As New GetConstructionReferenceListRequest(New Id(0), guiKey, fileName) With {.ParentWindowHandle = SingletonBase(Of SystemSettings, Lazy(Of SystemSettings)).Instance.ParentWindowHandle.Handle}

            Dim result As GetConstructionReferenceListResult

            Using New ErrorHandlerCookieProxy(ErrorHandlerCookieProxy.Mode.Collect)
                result = gateway.GetConstructionReferenceList(request)
            End Using

            Return result
        End Function

    End Class
End Namespace
