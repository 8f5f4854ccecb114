' Requests the upper connection data of a roller shutter from the roller shutter gateway for one
' manufacturer, system and combination label, and returns the result unchanged. It follows the
' pattern of the glass services: gateway from the provider singleton, request tagged with the
' parent window handle, and the call inside an error-collecting proxy scope. It uses its own
' gateway and request type.
Imports Telbetra.Construction.Gateways
Imports Telbetra.Construction.Gateways.StdGlas
Imports Telbetra.Construction.Gateways.StdRollladen
Imports Telbetra.Framework
Imports Telbetra.Framework.Services.Tags

Namespace Services.Outgoing
    ''' <summary>
    ''' Service zum Abholen der Anschluss Oben daten
    ''' </summary>
    Public NotInheritable Class StdRollladenAnschlussObenService
#Region "Properties"
#End Region

#Region "Constructors"
        Private Sub New()
        End Sub
#End Region

#Region "Methods"
        ''' <summary>
        ''' Abholen der Anschluss Oben daten
        ''' </summary>
        ''' <param name="psHersteller">Der Hersteller</param>
        ''' <param name="psSystem"> Das System</param>
        ''' <param name="psKbez">die Kombibezeichnung</param>
        ''' <returns>Das Ergebnis der Anfrage</returns>
        Public Shared Function Execute(psHersteller As String, psSystem As String, psKbez As String) As StdRollladen.Global.AnschlussObenResult
            Dim oGateway As IStdRollladenGateway = SingletonBase(Of GatewayProvider, Lazy(Of GatewayProvider)).Instance.GetStdRollladenGateway()
            ' The fixed service number from StammdatenRollladen and the language setting
            ' gtDaten67.sSprache2 are added to the caller's three values.
            Dim oRequest As New StdRollladen.Global.AnschlussObenRequest(StammdatenRollladen.I32ServiceAnschlussOben, psHersteller, gtDaten67.sSprache2, psSystem, psKbez)
            oRequest.ParentWindowHandle = SingletonBase(Of SystemSettings, Lazy(Of SystemSettings)).Instance.ParentWindowHandle.Handle

            Dim oResult As StdRollladen.Global.AnschlussObenResult = Nothing
            Using oCookieProxy = New ErrorHandlerCookieProxy(ErrorHandlerCookieProxy.Mode.Collect)
                oResult = oGateway.GetAnschlussOben(oRequest)
            End Using

            ' The result is returned without being read here.
            Return oResult
        End Function
#End Region
    End Class
End Namespace
