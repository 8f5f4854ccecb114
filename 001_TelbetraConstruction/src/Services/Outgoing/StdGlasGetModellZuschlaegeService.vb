' Requests the model surcharges of one supplier from the glass gateway and hands the result
' straight to the inherited evaluation routine, so nothing is returned to the caller. The request
' is built, tagged with the parent window handle and sent inside an error-collecting proxy scope,
' and it is evaluated only after that scope has closed.
Imports Telbetra.Construction.Gateways
Imports Telbetra.Construction.Gateways.StdGlas
Imports Telbetra.Framework

Namespace Services.Outgoing
    ''' <summary>
    ''' Service zum Abholen der Modell Zuschläge:
    ''' S28003
    ''' </summary>
    Public NotInheritable Class StdGlasGetModellZuschlaegeService
        Inherits StdGlasBase

#Region "Properties"
#End Region

#Region "Constructors"
        Private Sub New()
        End Sub

#End Region

#Region "Methods"

        ''' <summary>
        ''' Abholen der Modell Zuschläge
        ''' </summary>
        ''' <param name="psLieferant">Lieferantenkey</param>
        Public Shared Sub Execute(psLieferant As String)
            Dim oGateway As IStdGlasGateway = SingletonBase(Of GatewayProvider, Lazy(Of GatewayProvider)).Instance.GetStdGlasGateway()
            ' The first argument is the fixed string "all"; only the supplier key changes from one
            ' call to the next.
            Dim oRequest As New [Global].GetModellZuschlagRequest("all", psLieferant)
            oRequest.ParentWindowHandle = SingletonBase(Of SystemSettings, Lazy(Of SystemSettings)).Instance.ParentWindowHandle.Handle

            Dim oResult As [Global].GetModellZuschlagResult = Nothing
            Using oCookieProxy = New ErrorHandlerCookieProxy(ErrorHandlerCookieProxy.Mode.Collect)
                oResult = oGateway.GetModellZuschlag(oRequest)
            End Using

            ' Evaluation runs after the Using block, so the proxy has already been disposed when
            ' the result is processed.
            AuswertenGetModellZuschlaege(psLieferant, oResult)
        End Sub

#End Region

    End Class
End Namespace
