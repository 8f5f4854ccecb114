Imports Telbetra.Construction.Gateways
Imports Telbetra.Construction.Gateways.StdGlas
Imports Telbetra.Framework

Namespace Services.Outgoing
    ''' <summary>
    ''' Service zum Abholen neuer Daten vom ODBC-Server:
    ''' S28010, S28013, S28014, S28015, S28016, S28017, S28018, S28019, S28020, S28021, S28023, S28025, S28028, S28033
    ''' </summary>
    Public NotInheritable Class StdGlasDataReloadService

#Region "Properties"
#End Region

#Region "Constructors"
        ''' <summary>
        ''' Shared-only class: the private constructor stops instances, so callers always use
        ''' Execute.
        ''' </summary>
        Private Sub New()
        End Sub

#End Region

#Region "Methods"

        ''' <summary>
        ''' Abholen der reload Daten
        ''' </summary>
        ''' <returns>Ergebnis der Anfrage</returns>
        Public Shared Function Execute() As [Global].GetDataReloadResult
            ' The request carries no filter data; it depends only on the parent window handle set
            ' below.
            Dim oGateway As IStdGlasGateway = SingletonBase(Of GatewayProvider, Lazy(Of GatewayProvider)).Instance.GetStdGlasGateway()
            Dim oRequest As New [Global].GetDataReloadRequest()
            oRequest.ParentWindowHandle = SingletonBase(Of SystemSettings, Lazy(Of SystemSettings)).Instance.ParentWindowHandle.Handle

            Dim oResult As [Global].GetDataReloadResult = Nothing
            ' The gateway call runs inside a Collect-mode error cookie proxy. The Using block
            ' disposes it before the result is returned, also when the call throws.
            Using oCookieProxy = New ErrorHandlerCookieProxy(ErrorHandlerCookieProxy.Mode.Collect)
                oResult = oGateway.GetDataReload(oRequest)
            End Using
            Return oResult
        End Function

#End Region

    End Class
End Namespace
