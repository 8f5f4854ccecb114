' Maps an AdditionalUnit value to the id and system key that the derived request services send.
Imports Telbetra.Construction.Types

Namespace Services.Outgoing
    Public MustInherit Class GetAdditionalUnitServiceBase

        ''' <summary>
        ''' FlyScreen maps to 1 and any other unit maps to 0.
        ''' </summary>
        Protected Shared Function GetId(unit As AdditionalUnit) As Integer
            Dim id As Integer = 0

            Select Case unit
                Case AdditionalUnit.FlyScreen
                    id = 1
            End Select

            Return id
        End Function

        ''' <summary>
        ''' Jalousie uses the sKbez of SSJsys at BSallgJ(0).iSys, and every other unit uses SSFsys
        ''' at BSallgF(0).iSys.
        ''' </summary>
        Protected Shared Function GetSystem(unit As AdditionalUnit) As String
            Dim system As String = String.Empty

            If unit = AdditionalUnit.Jalousie Then
                system = SSJsys(BSallgJ(0).iSys).sKbez
            Else
                system = SSFsys(BSallgF(0).iSys).sKbez
            End If

            Return system
        End Function

    End Class
End Namespace
