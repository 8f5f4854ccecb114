Imports Telbetra.Framework.ApplicationServices
Imports Xunit

Namespace Kernel

    ''' <summary>
    ''' Die Klassen der Sammlung "Kernel globals" teilen die Modulvariablen des Kerns und laufen
    ''' darum nacheinander. Wie der Start legt die Sammlung einmal die Anwendung an; sie liefert
    ''' die Datenpfade (SystemSettings).
    ''' </summary>
    <CollectionDefinition("Kernel globals")>
    Public Class KernelGlobalsCollection
        Implements ICollectionFixture(Of KernelGlobals)
    End Class

    Public Class KernelGlobals

        Public Sub New()
            If ApplicationProxy.Current Is Nothing Then
                Dim oProxy As New ApplicationProxy(ApplicationProxyType.Doorbell, "Telbetra.Construction", True)
            End If
        End Sub

    End Class

End Namespace
