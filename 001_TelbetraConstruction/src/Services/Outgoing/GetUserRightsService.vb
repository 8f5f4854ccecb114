Imports Telbetra.Framework
Imports Telbetra.Framework.Diagnostics
Imports Telbetra.Framework.Interop.Krl32.DataTypes
Imports Telbetra.Framework.ApplicationServices
Imports Telbetra.Construction.Gateways
Imports Telbetra.Construction.Gateways.Technic2D
Namespace Services.Outgoing
''' <summary>
''' Fetches the current user's rights from the Technic2D gateway, building the request from the
''' shared start info's user id and name and making the call inside a Collect-mode
''' ErrorHandlerCookieProxy scope.
''' </summary>
Public NotInheritable Class GetUserRightsService
    Private Sub New()
    End Sub
    Public Shared Function Execute() As Technic2D.BasicData.GetUserRightsResult
        Dim gateway = SingletonBase(Of GatewayProvider).Instance.GetTechnic2DGateway()
        Dim request As New Technic2D.BasicData.GetUserRightsRequest( _
          New Id(SingletonBase(Of StartInfo).Instance.UserId) _
          , SingletonBase(Of StartInfo).Instance.UserName _
          , True)
        ' Declared outside the Using block so the value outlives the proxy's scope and can be
        ' returned after disposal.
        Dim result As Technic2D.BasicData.GetUserRightsResult = Nothing
        Using New ErrorHandlerCookieProxy(ErrorHandlerCookieProxy.Mode.Collect)
            ' The proxy is disposed when the block ends, even if this call throws.
            result = gateway.GetUserRights(request)
        End Using
        Return result
    End Function
End Class
End Namespace
