' Chooses the price container for the current material through the Technic2D pricing gateway. The
' material type is mapped to a lowercase key, which is sent as the only request value together
' with the parent window handle. The call runs inside a collect-mode error cookie, and the
' gateway's result is returned.
Imports Telbetra.Framework
Imports Telbetra.Framework.Diagnostics
Imports Telbetra.Framework.ApplicationServices
Imports Telbetra.Construction.Gateways
Imports Telbetra.Construction.Gateways.Technic2D
Namespace Services.Outgoing
Public NotInheritable Class SelectPriceContainerService
    Private Sub New()
    End Sub
    Public Shared Function Execute() As Technic2D.Pricing.SelectPriceContainerResult
        Dim gateway = SingletonBase(Of GatewayProvider).Instance.GetTechnic2DGateway()
        Dim material As String = String.Empty

        ' The first matching case wins; for example, MaterialType.Wood sends "holz". Types with no
        ' assigning case here, such as AluPlus, leave String.Empty as the key.
        Select Case CSaftmerk.material.MaterialType
            Case MaterialType.Aluminum
                material = "alu"

            Case MaterialType.Wood
                material = "holz"

            Case MaterialType.Plastics
                material = "kunststoff"

            Case MaterialType.WoodAluminum
                material = "holzalu"

            Case MaterialType.Wood Or MaterialType.Plastics

        End Select
        Dim request As New Technic2D.Pricing.SelectPriceContainerRequest(material)
        request.ParentWindowHandle = SingletonBase(Of SystemSettings).Instance.ParentWindowHandle.Handle
        Dim result As Technic2D.Pricing.SelectPriceContainerResult = Nothing
        Using New ErrorHandlerCookieProxy(ErrorHandlerCookieProxy.Mode.Collect)
            result = gateway.SelectPriceContainer(request)
        End Using
        Return result
    End Function
End Class
End Namespace
