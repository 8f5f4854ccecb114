' Requests sketches from the 3D technic gateway, either for one key or for a sequence of keys.
' Both overloads build the same request from language, sketch type, a fixed False flag and a key
' array. They differ only in how the key array is produced. Each call runs inside a Collect-mode
' error handler scope and returns the gateway's result unchanged.
Imports Telbetra.Construction.Gateways
Imports Telbetra.Construction.Gateways.Technic3D
Imports Telbetra.Construction.Gateways.Technic3D.Cad
Imports Telbetra.Framework
Imports Telbetra.Framework.ApplicationServices

Namespace Services.Outgoing
    Public NotInheritable Class GetSketchService

        Private Sub New()
        End Sub

        ''' <summary>
        ''' Single-key overload. The key is wrapped in a one-element array, so a Nothing key becomes
        ''' an array holding Nothing rather than a Nothing array.
        ''' </summary>
        Public Shared Function Execute(sketchType As String, language As String, key As String) As GetSketchResult
            Dim gateway As ITechnic3DGateway = SingletonBase(Of GatewayProvider, Lazy(Of GatewayProvider)).Instance.GetTechnic3DGateway()

            ' The constructor takes language before sketchType, which is the reverse of the order
            ' of the Execute parameters.
            Dim request As New GetSketchRequest(language, sketchType, False, {key}) With {.ParentWindowHandle = SingletonBase(Of SystemSettings, Lazy(Of SystemSettings)).Instance.ParentWindowHandle.Handle}

            Dim result As GetSketchResult

            Using New ErrorHandlerCookieProxy(ErrorHandlerCookieProxy.Mode.Collect)
                result = gateway.GetSketch(request)
            End Using

            Return result
        End Function


        ''' <summary>
        ''' Multi-key overload. The sequence is copied to an array once, before the request is
        ''' built, so a lazily evaluated sequence is enumerated exactly here.
        ''' </summary>
        Public Shared Function Execute(sketchType As String, language As String, keys As IEnumerable(Of String)) As GetSketchResult
            Dim gateway As ITechnic3DGateway = SingletonBase(Of GatewayProvider, Lazy(Of GatewayProvider)).Instance.GetTechnic3DGateway()

            Dim aryKeys As String() = Nothing
            ' A Nothing sequence is not turned into an empty array; the request receives Nothing
            ' for its keys.
            If keys IsNot Nothing Then
                aryKeys = keys.ToArray()
            End If

            Dim request As New GetSketchRequest(language, sketchType, False, aryKeys) With {.ParentWindowHandle = SingletonBase(Of SystemSettings, Lazy(Of SystemSettings)).Instance.ParentWindowHandle.Handle}

            Dim result As GetSketchResult

            Using New ErrorHandlerCookieProxy(ErrorHandlerCookieProxy.Mode.Collect)
                result = gateway.GetSketch(request)
            End Using

            Return result
        End Function

    End Class
End Namespace
