Imports Telbetra.Framework
Imports Telbetra.Framework.Diagnostics
Imports Telbetra.Framework.ApplicationServices
Imports Telbetra.Construction.Gateways
Imports Telbetra.Construction.Gateways.StdAluPlus
Namespace Services.Outgoing
Public NotInheritable Class StdAluPlusGetBearbSystemeService
    Private Sub New()
    End Sub
    Public Shared Function Execute(ByRef ptBearbSysteme As Global.Telbetra.Construction.Gateways.StdAluPlus.Global.AluBearbeitungsSystemIn()) As Global.Telbetra.Construction.Gateways.StdAluPlus.Global.GetBearbSystemeResult
        Dim gateway As StdAluPlus.IStdAluPlusGateway = SingletonBase(Of GatewayProvider).Instance.GetStdAluPlusGateway()
        Dim request = New Global.Telbetra.Construction.Gateways.StdAluPlus.Global.GetBearbSystemeRequest(CSaftmerk.sProfGrpK, ptBearbSysteme)
        erfz25.Loggen("StdAlusPlusGetBearbSytemeResult.Execute - Start")
        request.ParentWindowHandle = SingletonBase(Of SystemSettings).Instance.ParentWindowHandle.Handle
        Dim result As Global.Telbetra.Construction.Gateways.StdAluPlus.Global.GetBearbSystemeResult = Nothing

        Using New ErrorHandlerCookieProxy(ErrorHandlerCookieProxy.Mode.Collect)
            result = gateway.GetBearbSysteme(request)
        End Using
        ' This end entry appears only when GetBearbSysteme returns; an exception skips it and
        ' propagates to the caller.
        erfz25.Loggen("StdAlusPlusGetBearbSytemeResult.Execute - Ende")
        Return result
    End Function
End Class
End Namespace
