' Requests the sketch selection pool from the Technic3D gateway in the current language and
' returns the gateway's result unchanged. Besides gsLangKey, the request carries the fixed
' arguments "FF" and True and the parent window handle, and the call runs inside a collect-mode
' error cookie.
Imports Telbetra.Framework
Imports Telbetra.Framework.Diagnostics
Imports Telbetra.Framework.ApplicationServices
Imports Telbetra.Construction.Gateways
Imports Telbetra.Construction.Gateways.Technic3D
Namespace Services.Outgoing
Public NotInheritable Class GetSketchSelectionPoolService
    Private Sub New()
    End Sub
    Public Shared Function Execute() As Technic3D.Cad.GetSketchSelectionPoolResult
        Dim gateway = SingletonBase(Of GatewayProvider).Instance.GetTechnic3DGateway()
        Dim request As New Technic3D.Cad.GetSketchSelectionPoolRequest( _
          gsLangKey _
          , "FF" _
          , True)
        request.ParentWindowHandle = SingletonBase(Of SystemSettings).Instance.ParentWindowHandle.Handle
        Dim result As Technic3D.Cad.GetSketchSelectionPoolResult = Nothing
        ' An exception from the call propagates to the caller after Using has disposed the cookie.
        Using New ErrorHandlerCookieProxy(ErrorHandlerCookieProxy.Mode.Collect)
            result = gateway.GetSketchSelectionPool(request)
        End Using
        Return result
    End Function
End Class
End Namespace
