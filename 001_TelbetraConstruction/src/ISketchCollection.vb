''' <summary>
''' A string-keyed dictionary of SketchOut objects that also accepts bare keys, singly or in bulk,
''' and can be reloaded.
''' </summary>
Public Interface ISketchCollection
    Inherits IDictionary(Of String, Telbetra.Construction.Gateways.Technic3D.Cad.SketchOut)
    Overloads Sub Add(key As String)
    Overloads Sub Add(keys As IEnumerable(Of String))
    Sub Reload()
End Interface
