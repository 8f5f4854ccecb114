' Converts outgoing glass error log entries into their incoming counterparts, sends them in a
' permission request to the glass gateway and returns the gateway's result unchanged. The error
' items of each entry are copied into a reused list and wrapped in an error object that carries
' the entry's version. The rebuilt entries become the request payload. The product data service
' calls this for a faulty glass that needs permission.
Imports Telbetra.Construction.Gateways
Imports Telbetra.Construction.Gateways.StdGlas
Imports Telbetra.Framework

Namespace Services.Outgoing
    ''' <summary>
    ''' Service zum Abholen der Produktdaten3
    ''' S28001
    ''' </summary>
    Public NotInheritable Class StdGlasGetPermissionService

#Region "Properties"
#End Region

#Region "Constructors"
        Private Sub New()
        End Sub

#End Region

#Region "Methods"

        ''' <summary>
        ''' Abholen des Produktdaten3
        ''' </summary>
        ''' <param name="ptErrorLogEntries">Die Fehlerdaten/out[]</param>
        ''' <returns>Das Ergebnis der Anfrage</returns>
        Public Shared Function Execute(ptErrorLogEntries As [Global].GlasErrorLogEntryOut()) As [Global].GetPermissionResult
            Dim oGateway As IStdGlasGateway = SingletonBase(Of GatewayProvider, Lazy(Of GatewayProvider)).Instance.GetStdGlasGateway()

            ' Collects the rebuilt entries. If the input array is Nothing, this list stays empty
            ' and the request carries an empty array rather than Nothing.
            Dim voErrorLogEntries As New List(Of [Global].GlasErrorLogEntryIn)
            ' One list serves every entry and is cleared at the start of each. ToArray takes a
            ' snapshot, so clearing the list does not change entries that were already built.
            Dim voGlasErrorItems As New List(Of [Global].GlasErrorItemIn)
            ' oGlasError is declared outside the loop and is reset for every entry. An entry
            ' without error items therefore carries Nothing.
            Dim oGlasError As [Global].GlasErrorIn = Nothing
            If ptErrorLogEntries Is Nothing = False Then
                For Each oError As [Global].GlasErrorLogEntryOut In ptErrorLogEntries
                    voGlasErrorItems.Clear()
                    oGlasError = Nothing

                    Dim values As [Global].GlasErrorItemOut() = oError.Fehler.GetErrorItems
                    ' If GetErrorItems yields Nothing, no error object is built for this entry.
                    If values Is Nothing = False Then
                        For Each errorItem As [Global].GlasErrorItemOut In values
                            Dim oGlasErrorItem As New [Global].GlasErrorItemIn(errorItem.Version, errorItem.ErrorCode, errorItem.ErrorText)
                            voGlasErrorItems.Add(oGlasErrorItem)
                        Next
                        oGlasError = New [Global].GlasErrorIn(oError.Fehler.Version, voGlasErrorItems.ToArray)
                    End If

                    Dim oGlasErrorEntry As New [Global].GlasErrorLogEntryIn(oError.Version, oError.Type, oGlasError)
                    voErrorLogEntries.Add(oGlasErrorEntry)
                Next
            End If

            ' The payload keeps the input order. For example, two entries with three items and
            ' with no items give two entries, and the second carries Nothing as its error.
            Dim oRequest As New [Global].GetPermissionRequest(voErrorLogEntries.ToArray())
            oRequest.ParentWindowHandle = SingletonBase(Of SystemSettings, Lazy(Of SystemSettings)).Instance.ParentWindowHandle.Handle

            Dim oResult As [Global].GetPermissionResult = Nothing
            Using oCookieProxy = New ErrorHandlerCookieProxy(ErrorHandlerCookieProxy.Mode.Collect)
                oResult = oGateway.GetPermission(oRequest)
            End Using

            Return oResult
        End Function

#End Region

    End Class
End Namespace
