' Looks up the current user's group through the Technic2D basic-data gateway and converts the
' numeric group code into the UserGroup enum. The request is built from the UserId, wrapped in Id,
' and the UserName that the StartInfo singleton holds.
Imports Telbetra.Framework
Imports Telbetra.Framework.Diagnostics
Imports Telbetra.Framework.Interop.Krl32.DataTypes
Imports Telbetra.Framework.ApplicationServices
Imports Telbetra.Construction.Gateways
Imports Telbetra.Construction.Gateways.Technic2D
Namespace Services.Outgoing
Public NotInheritable Class GetUserGroupService
    Private Sub New()
    End Sub
    Public Shared Function Execute() As UserGroup
        Dim gateway = SingletonBase(Of GatewayProvider).Instance.GetTechnic2DGateway()
        Dim request = New Technic2D.BasicData.GetUserGroupRequest(New Id(SingletonBase(Of StartInfo).Instance.UserId), SingletonBase(Of StartInfo).Instance.UserName)
        Dim result As Technic2D.BasicData.GetUserGroupResult = Nothing
        Using New ErrorHandlerCookieProxy(ErrorHandlerCookieProxy.Mode.Collect)
            result = gateway.GetUserGroup(request)
        End Using
        ' Unknown is only an initial value. Every branch below assigns, Case Else included, so the
        ' method never returns Unknown; for example, a code of 2 yields Typist.
        Dim userType As UserGroup = UserGroup.Unknown
        Select Case result.UserGroup
            Case 2
                userType = UserGroup.Typist
            ' VB cases do not fall through, so groups 3 and 4 share one case and both become
            ' Administrator. Groups 0, 1 and 5 and above become Guest.
            Case 3, 4
                userType = UserGroup.Administrator
            Case Else
                userType = UserGroup.Guest
        End Select

        Return userType
    End Function
End Class
End Namespace
