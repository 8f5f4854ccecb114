Namespace Services.Outgoing
    ''' <summary>
    ''' Gemeinsame Basis der StdGlas-Dienste (Produktdaten, Produktmapping, Glaspreis,
    ''' Modellzuschläge, Entwässerungs-/Dübelsysteme).
    ''' </summary>
    Public MustInherit Class StdGlasBase
    End Class
End Namespace
