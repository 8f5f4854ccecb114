' Runs a fitting analysis through the Technic3D gateway and hands the result on to MBBS_KBE.
' Execute builds the request with GetInput from the caller's flag, index and LSP-number arguments,
' attaches the application's parent window handle, and calls AnalysisFitting. It then optionally
' reinitializes the fitting parameters and finally passes the result to MBBS_KBE.
Imports Telbetra.Framework
Imports Telbetra.Framework.Diagnostics
Imports Telbetra.Framework.ApplicationServices
Imports Telbetra.Construction.Gateways
Imports Telbetra.Construction.Gateways.Technic3D
Namespace Services.Outgoing
Public NotInheritable Class AnalysisFittingService
    Inherits FittingServiceBase
    Private Sub New()
    End Sub
    Public Shared Sub Execute(flag As Short, numberOfIndices As Integer, indices As Short(), omitHandleLocation As Boolean, useLspNumber As Boolean, lspNumbers As Integer(), init As Boolean)
        Dim gateway = SingletonBase(Of GatewayProvider).Instance.GetTechnic3DGateway()
        Dim request As Technic3D.Fitting.FittingRequest = GetInput(flag, numberOfIndices, indices, omitHandleLocation, useLspNumber, lspNumbers)
        request.ParentWindowHandle = SingletonBase(Of SystemSettings).Instance.ParentWindowHandle.Handle
        Dim result As Technic3D.Fitting.FittingResult = gateway.AnalysisFitting(request)

        ' The reset runs after the gateway call but before MBBS_KBE, so with init True MBBS_KBE
        ' works on parameters that erf030 has just reinitialized.
        If init Then
            '-> Initialisierung der Werte für die Kantenbearbeitungen
            erf030.MBBS_InitBeschlagsParameter()
        End If

        Using New ErrorHandlerCookieProxy(ErrorHandlerCookieProxy.Mode.Collect)
            MBBS_KBE(result)
        End Using
    End Sub
End Class
End Namespace
