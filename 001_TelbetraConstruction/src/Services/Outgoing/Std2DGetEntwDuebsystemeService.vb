' Loads the Entw and Dueb system lists from the Std2D gateway into the shared array SSentwdueb and
' records their index ranges in the shared counter SSewdbz. Both lists share one array, with Entw
' systems first and Dueb systems appended after them, while iGesamt tracks the last filled index.
' The Von/Bis fields show where each group lies. Each entry stores the trimmed Kbez, Bez and two
' print texts.
Imports Telbetra.Framework
Imports Telbetra.Framework.Diagnostics
Imports Telbetra.Framework.Interop.Win32.Data
Imports Telbetra.Framework.ApplicationServices
Imports Telbetra.Construction.Gateways
Imports Telbetra.Construction.Gateways.Std2D
Namespace Services.Outgoing
Public NotInheritable Class Std2DGetEntwDuebsystemeService
    Inherits StdGlasBase
    Private Sub New()
    End Sub
    Public Shared Sub Execute()
        'Abfragen: Entw./Duebsystemeliste
        SSewdbz = New Tewdbsyszaehler()
        ' Shrinking the array to a single element discards any earlier list, so each call rebuilds
        ' SSentwdueb from scratch.
        ReDim SSentwdueb(0)
        Utility.Initialize(SSentwdueb)

        Dim gateway As Std2D.IStd2DGateway = SingletonBase(Of GatewayProvider).Instance.GetStd2DGateway()
        Dim request = New Global.Telbetra.Construction.Gateways.Std2D.Global.GetEntwDuebSystemeRequest(gtDaten67.sSprache2)
        request.ParentWindowHandle = SingletonBase(Of SystemSettings).Instance.ParentWindowHandle.Handle

        Dim entwDuebSysteme = gateway.GetEntwDuebSysteme(request)


        Dim result = entwDuebSysteme.GetEntwSysteme()
        Dim count As Short
        If result IsNot Nothing Then
            ' CShort throws an OverflowException if the list has more than 32767 entries.
            count = CShort(result.Count)

            ReDim Preserve SSentwdueb(count)
            ' ReDim Preserve adds default elements, so Initialize runs again before the loop
            ' writes into the new slots.
            Utility.Initialize(SSentwdueb)

            SSewdbz.iEwVon = 1
            ' If iGesamt starts at zero, three Entw systems land in slots 1 to 3, and this loop
            ' leaves slot 0 unwritten.
            SSewdbz.iEwBis = count
            For Each sys In result
                SSewdbz.iGesamt = SSewdbz.iGesamt + 1

                SSentwdueb(SSewdbz.iGesamt).sKbez = Trim(sys.Kbez)
                SSentwdueb(SSewdbz.iGesamt).sBez = Trim(sys.Bez)
                SSentwdueb(SSewdbz.iGesamt).sDruckText(0) = Trim(sys.DrucktextMandant)
                SSentwdueb(SSewdbz.iGesamt).sDruckText(1) = Trim(sys.DrucktextGp)
            Next
        End If


        Dim systems = entwDuebSysteme.GetDuebSysteme()
        If systems IsNot Nothing Then
            count = CShort(systems.Count)

            ' Continuing that example with two Dueb systems, the array grows to index 5, iDbVon
            ' becomes 4, iDbBis becomes 5, and the loop fills slots 4 and 5.
            ReDim Preserve SSentwdueb(SSewdbz.iGesamt + count)
            Utility.Initialize(SSentwdueb)

            SSewdbz.iDbVon = SSewdbz.iGesamt + 1
            SSewdbz.iDbBis = SSewdbz.iGesamt + count
            For Each sys In systems
                SSewdbz.iGesamt = SSewdbz.iGesamt + 1
                SSentwdueb(SSewdbz.iGesamt).sKbez = Trim(sys.Kbez)
                SSentwdueb(SSewdbz.iGesamt).sBez = Trim(sys.Bez)
                SSentwdueb(SSewdbz.iGesamt).sDruckText(0) = Trim(sys.DrucktextMandant)
                SSentwdueb(SSewdbz.iGesamt).sDruckText(1) = Trim(sys.DrucktextGp)
            Next
        End If

    End Sub

End Class
End Namespace
