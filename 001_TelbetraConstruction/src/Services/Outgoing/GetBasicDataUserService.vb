' Loads the basic data of the current user from the 2D technic gateway and returns its result. The
' user name is read from the shared StartInfo instance at call time, so each call reflects the
' value held there at that moment.
Imports Telbetra.Construction.Gateways
Imports Telbetra.Construction.Gateways.Technic2D
Imports Telbetra.Construction.Gateways.Technic2D.BasicData
Imports Telbetra.Framework
Imports Telbetra.Framework.ApplicationServices

Namespace Services.Outgoing
    Public NotInheritable Class GetBasicDataUserService

        Private Sub New()
        End Sub

        Public Shared Function Execute() As GetBasicDataUserResult
            Dim gateway As ITechnic2DGateway = SingletonBase(Of GatewayProvider, Lazy(Of GatewayProvider)).Instance.GetTechnic2DGateway()

            ' The user name is taken from StartInfo rather than passed in, so callers cannot ask
            ' for another user's data.
            Dim request As New GetBasicDataUserRequest(SingletonBase(Of StartInfo, Lazy(Of StartInfo)).Instance.UserName) With {.ParentWindowHandle = SingletonBase(Of SystemSettings, Lazy(Of SystemSettings)).Instance.ParentWindowHandle.Handle}

            Dim result As GetBasicDataUserResult

            Using New ErrorHandlerCookieProxy(ErrorHandlerCookieProxy.Mode.Collect)
                result = gateway.GetBasicDataUser(request)
            End Using

            Return result
        End Function

    End Class
End Namespace
