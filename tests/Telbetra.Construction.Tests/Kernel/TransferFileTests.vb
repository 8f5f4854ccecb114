Imports System.IO
Imports Telbetra.Construction
Imports Xunit

Namespace Kernel

    ''' <summary>
    ''' Antwortdateien der Dienste (erfz99): Open_I liest die Datei in den Puffer, Input_C gibt sie
    ''' zeilenweise zurück; eine Datei, die sich nicht öffnen lässt, gilt als schon zu Ende gelesen.
    ''' </summary>
    ' The kernel keeps its state in module globals, so these classes never run in parallel.
    <Collection("Kernel globals")>
    Public Class TransferFileTests

        <Fact>
        Public Sub FehlendeDateiIstSchonZuEnde()
            csFehlerzeile = 4711
            erfz99.Open_I(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".kko"), 0, 3)

            Assert.True(erfz99.EOF_C())
            Assert.Equal(4711, csFehlerzeile)
        End Sub

        <Fact>
        Public Sub LetzteZeileOhneZeilenende()
            Dim sDatei As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".kko")
            File.WriteAllText(sDatei, "AB" & vbCrLf & "CD", System.Text.Encoding.Unicode)
            erfz99.Open_I(sDatei, 0, 3)

            Assert.Equal("AB", erfz99.Input_C())
            Assert.Equal("CD", erfz99.Input_C())
            Assert.True(erfz99.EOF_C())
            erfz99.Close_I()
            File.Delete(sDatei)
        End Sub

    End Class

End Namespace
