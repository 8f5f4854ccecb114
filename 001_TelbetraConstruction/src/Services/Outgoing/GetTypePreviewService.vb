' Maps the current material type to a lowercase key string and asks the business gateway for the
' window type preview for that material. Apart from the parent window handle, the key is the only
' request data, and the call runs inside a collect-mode error cookie.
Imports Telbetra.Framework
Imports Telbetra.Framework.Diagnostics
Imports Telbetra.Framework.ApplicationServices
Imports Telbetra.Construction.Gateways
Imports Telbetra.Construction.Gateways.Business
Namespace Services.Outgoing
Public NotInheritable Class GetTypePreviewService
    Private Sub New()
    End Sub
    Public Shared Function Execute() As Business.Window.GetTypePreviewResult
        Dim gateway = SingletonBase(Of GatewayProvider).Instance.GetBusinessGateway()
        Dim material As String = String.Empty

        ' Select Case takes the first matching case; for example, MaterialType.WoodAluminum sends
        ' "holzalu". Any value that matches none of the assigning cases keeps String.Empty as the
        ' key.
        Select Case CSaftmerk.material.MaterialType
            Case MaterialType.Aluminum
                material = "alu"

            Case MaterialType.Wood
                material = "holz"

            Case MaterialType.Plastics
                material = "kunststoff"

            Case MaterialType.WoodAluminum
                material = "holzalu"

            Case MaterialType.AluPlus
                material = "aluplus"

            Case MaterialType.Wood Or MaterialType.Plastics

        End Select
        Dim request As New Business.Window.GetTypePreviewRequest(material)
        request.ParentWindowHandle = SingletonBase(Of SystemSettings).Instance.ParentWindowHandle.Handle
        Dim result As Business.Window.GetTypePreviewResult = Nothing
        Using New ErrorHandlerCookieProxy(ErrorHandlerCookieProxy.Mode.Collect)
            result = gateway.GetTypePreview(request)
        End Using
        Return result
    End Function
End Class
End Namespace
