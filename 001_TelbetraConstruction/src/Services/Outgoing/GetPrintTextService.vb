' Builds a print text request from an array of DruckTextInfo entries and sends it to the 2D
' technic gateway. Each entry contributes its three key fields as one GetPrintTextIn item. These
' items travel together with the language, file selection, file name and file id. No parent window
' handle is set on this request, and the result is returned unchanged.
Imports Telbetra.Construction.Gateways
Imports Telbetra.Construction.Gateways.Technic2D
Imports Telbetra.Construction.Gateways.Technic2D.BasicData
Imports Telbetra.Construction.Types
Imports Telbetra.Framework
Imports Telbetra.Framework.ApplicationServices
Imports Telbetra.Framework.Interop.Krl32.DataTypes

Namespace Services.Outgoing
    Public NotInheritable Class GetPrintTextService

        Private Sub New()
        End Sub

        Public Shared Function Execute(language As String, fileSelection As String, fileName As String, fileId As String, quantity As Short, printTextInfo As DruckTextInfo()) As GetPrintTextResult
            Dim gateway As ITechnic2DGateway = SingletonBase(Of GatewayProvider, Lazy(Of GatewayProvider)).Instance.GetTechnic2DGateway()

            Dim printTexts As New List(Of GetPrintTextIn)
            Dim printText As GetPrintTextIn = Nothing

            ' The array is read from index 1 up to quantity, so element 0 is skipped and
            ' printTextInfo must have at least quantity + 1 elements. A quantity of 3 reads
            ' elements 1, 2 and 3, while a quantity of 0 or less sends an empty array.
            For i As Short = 1 To quantity
                printText = New GetPrintTextIn(printTextInfo(i).sDruckKz, printTextInfo(i).sDruckKeyKbez, printTextInfo(i).sDruckZusatzKey)
                printTexts.Add(printText)
            Next

            Dim request As New GetPrintTextRequest(language, fileSelection, fileName, fileId, printTexts.ToArray())

            Dim result As GetPrintTextResult = Nothing

            Using New ErrorHandlerCookieProxy(ErrorHandlerCookieProxy.Mode.Collect)
                result = gateway.GetPrintText(request)
            End Using

            Return result
        End Function

    End Class
End Namespace
