Imports Telbetra.Construction
Imports Telbetra.Construction.Types
Imports Telbetra.Examples.ConstructionDesign
Imports Telbetra.Framework
Imports Xunit

Namespace Kernel

    ''' <summary>
    ''' Glas an der Position des Konstruktionsbeispiels (Position.Oeffnen: ein ausgedachtes
    ''' Kunststofffenster 1000 x 1200 mit einem Flügel; die Auftragsdatei (GD, KV, ein KD-Satz) wird
    ''' geschrieben und wie beim Öffnen gelesen und berechnet); die
    ''' Stammdaten (Rahmensystem R70, Flügelsystem F70 mit den Glasfalzen seiner Profile) kommen vom
    ''' Anwendungsserver (stdkunst32).
    ''' </summary>
    ' The kernel keeps its state in module globals, so these classes never run in parallel.
    <Collection("Kernel globals")>
    Public Class GlassTests

        Public Sub New()
            SingletonBase(Of SystemSettings, Lazy(Of SystemSettings)).Instance.ParentWindowHandle = New System.Windows.Forms.NativeWindow()
        End Sub

        <Fact>
        Public Sub GlasmassAusFeldUndEinstand()
            ' Ein neuer Auftrag im Auswerten, dessen Position berechnet werden darf.
            xiProgramm = 2
            CSaftmerk.auftrnr = "G" & Guid.NewGuid().ToString("N").Substring(0, 8)
            CSaftmerk.fertauftrnr = CSaftmerk.auftrnr
            CSaftmerk.posnr = "1"
            CSaftmerk.gstatus = Chr(32)
            xiFehlanz = 0 : xiFehlges = 0
            Dim iFehlanz As Short = CShort(Position.Oeffnen())

            ' Die Glasecken liegen in der Flügelöffnung (Rahmen 70 und Flügel 78 je Seite, oben dazu der
            ' Einleger 20: 704 x 884) um den Glaseinstand weiter außen: im Flügelfalz FG24 14, im Falz
            ' des Einlegers FG10 10. Das Glas ist 704 + 2 * 14 = 732 breit und 884 + 14 + 10 = 908 hoch.
            Dim iSeiten As Short = BS1fz.fseite
            Dim eX As New List(Of Single)
            Dim eY As New List(Of Single)
            Dim eAbzug As New List(Of Single)
            For i As Integer = 1 To 4
                eX.Add(BS1felds(i).glasax) : eY.Add(BS1felds(i).glasay) : eAbzug.Add(BS1felds(i).abzglas)
            Next
            ' Ende des Auftrags: seine Dateien (auch die Fehlerdatei mit dem Hinweis 5105) sind zu.
            erfz99.AUFT_close()

            Assert.Equal(0S, iFehlanz)
            Assert.Equal(4S, iSeiten)
            Assert.Equal(134.0F, eX.Min())
            Assert.Equal(732.0F, eX.Max() - eX.Min())
            Assert.Equal(134.0F, eY.Min())
            Assert.Equal(908.0F, eY.Max() - eY.Min())
            eAbzug.Sort()
            Assert.Equal(New Single() {10, 14, 14, 14}, eAbzug.ToArray())
        End Sub

    End Class

End Namespace
