' Fetches fitting templates from the Technic3D gateway in the current language held in gsLangKey.
' The three Execute overloads differ only in how the request is filtered. The parameterless one
' passes the trimmed CSaftmerk.beschlag value as a plain request argument. The other two wrap
' fitting, manufacturer and that same value into a single FittingKeyIn and send it as a
' one-element key list, and the last one also forwards IgnoreFGSelState. Each overload attaches
' the parent window handle and makes the call inside a collect-mode error cookie.
Imports Telbetra.Framework
Imports Telbetra.Framework.Diagnostics
Imports Telbetra.Framework.ApplicationServices
Imports Telbetra.Construction.Gateways
Imports Telbetra.Construction.Gateways.Technic3D
Namespace Services.Outgoing
Public NotInheritable Class GetFittingTemplateService
    Private Sub New()
    End Sub
    Public Shared Function Execute() As Technic3D.FittingTemplate.FittingTemplateResult
        Dim gateway = SingletonBase(Of GatewayProvider).Instance.GetTechnic3DGateway()
        Dim request As New Technic3D.FittingTemplate.FittingTemplateRequest( _
          gsLangKey _
          , Nothing _
          , CSaftmerk.beschlag.ToString.Trim() _
          , Nothing _
          , Nothing _
          , Nothing _
          , Nothing)
        request.ParentWindowHandle = SingletonBase(Of SystemSettings).Instance.ParentWindowHandle.Handle
        Dim result As Technic3D.FittingTemplate.FittingTemplateResult = Nothing
        ' Using disposes the cookie whether GetFittingTemplate returns or throws; an exception
        ' still propagates, so Return is reached only after a completed call.
        Using New ErrorHandlerCookieProxy(ErrorHandlerCookieProxy.Mode.Collect)
            result = gateway.GetFittingTemplate(request)
        End Using
        Return result
    End Function
    Public Shared Function Execute(fitting As String, manufacturer As String) As Technic3D.FittingTemplate.FittingTemplateResult
        ' The key carries the same trimmed beschlag value that the parameterless overload sends in
        ' the third request slot.
        Dim keyIn = New Technic3D.FittingKeyIn(fitting, manufacturer, CSaftmerk.beschlag.ToString.Trim())
        Dim gateway = SingletonBase(Of GatewayProvider).Instance.GetTechnic3DGateway()
        Dim request As New Technic3D.FittingTemplate.FittingTemplateRequest( _
          gsLangKey _
          , Nothing _
          , Nothing _
          , Nothing _
          , Nothing _
          , Nothing _
          , {keyIn})
        request.ParentWindowHandle = SingletonBase(Of SystemSettings).Instance.ParentWindowHandle.Handle
        Dim result As Technic3D.FittingTemplate.FittingTemplateResult = Nothing
        Using New ErrorHandlerCookieProxy(ErrorHandlerCookieProxy.Mode.Collect)
            result = gateway.GetFittingTemplate(request)
        End Using
        Return result
    End Function
    Public Shared Function Execute(fitting As String, manufacturer As String, IgnoreFGSelState As Boolean) As Technic3D.FittingTemplate.FittingTemplateResult
        Dim keyIn = New Technic3D.FittingKeyIn(fitting, manufacturer, CSaftmerk.beschlag.ToString.Trim())
        Dim gateway = SingletonBase(Of GatewayProvider).Instance.GetTechnic3DGateway()
        ' This matches the two-argument overload except that IgnoreFGSelState fills the sixth
        ' constructor argument, which that overload leaves as Nothing.
        Dim request As New Technic3D.FittingTemplate.FittingTemplateRequest( _
          gsLangKey _
          , Nothing _
          , Nothing _
          , Nothing _
          , Nothing _
          , IgnoreFGSelState _
          , {keyIn})
        request.ParentWindowHandle = SingletonBase(Of SystemSettings).Instance.ParentWindowHandle.Handle
        Dim result As Technic3D.FittingTemplate.FittingTemplateResult = Nothing
        Using New ErrorHandlerCookieProxy(ErrorHandlerCookieProxy.Mode.Collect)
            result = gateway.GetFittingTemplate(request)
        End Using
        Return result
    End Function
End Class
End Namespace
