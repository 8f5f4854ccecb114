' Fetches the data of one system bar, identified by its key, from the glass gateway and returns
' the result as received. It is a static entry point with a private constructor. It takes the
' gateway from the provider singleton, tags the request with the parent window handle and makes
' the call inside an error-collecting proxy scope.
Imports Telbetra.Construction.Gateways
Imports Telbetra.Construction.Gateways.StdGlas
Imports Telbetra.Framework

Namespace Services.Outgoing
    ''' <summary>
    ''' Service zum Abholen der Systemsprossendaten:
    ''' S28030
    ''' </summary>
    Public NotInheritable Class StdGlasGetSystemSprosseDataService

#Region "Properties"
#End Region

#Region "Constructors"
        Private Sub New()
        End Sub

#End Region

#Region "Methods"
        ''' <summary>
        ''' Abholen der Systemsprossendaten
        ''' </summary>
        ''' <param name="psSystemSprosseKey">Die Systemsprosse die geholt werden soll</param>
        ''' <returns>Das Ergebnis der Anfrage</returns>
        Public Shared Function Execute(psSystemSprosseKey As String) As [Global].GetSystemSprosseDataResult
            Dim oGateway As IStdGlasGateway = SingletonBase(Of GatewayProvider, Lazy(Of GatewayProvider)).Instance.GetStdGlasGateway()

            ' The key is passed on as given, with no trimming or empty check at this point.
            Dim oRequest As New [Global].GetSystemSprosseDataRequest(psSystemSprosseKey)
            oRequest.ParentWindowHandle = SingletonBase(Of SystemSettings, Lazy(Of SystemSettings)).Instance.ParentWindowHandle.Handle

            Dim oResult As [Global].GetSystemSprosseDataResult = Nothing
            Using oCookieProxy = New ErrorHandlerCookieProxy(ErrorHandlerCookieProxy.Mode.Collect)
                oResult = oGateway.GetSystemSprosseData(oRequest)
            End Using

            ' The result is handed back without inspection, even if it is Nothing.
            Return oResult
        End Function

#End Region
    End Class
End Namespace
