Imports Telbetra.Framework

Namespace Types
''' <summary>Enthält die zutreffende Sprosse </summary>
''' <remarks>
''' Die Funktion für die Verwaltung der Sprossen lebt quasi nur im Sprossen-Manager, weshalb dort
''' die Anzahl der max Sprossen durch den Cast der relevanten Variablen überschreiten könnten.
''' U.U. muss man dass auch mal in der Konstruktionauswahl eruieren
''' </remarks>
Public NotInheritable Class ZutreffendeSprosse
    Implements ISimpleCloneable(Of ZutreffendeSprosse)

    ''' <summary>Enthält die Ausdehnung in Horizontalach (=Teileachse)</summary>
    Public Property eax As Single
    '''<summary>Enthält die Ausdehnung in Vertikalach (=Querachse)</summary>
    Public Property eex As Single
    ''' <summary>
    ''' Enthält die Sprossen-Reihenfolge (Index, kann gleich sein daher braucht es die 2 oberen)
    ''' </summary>
    Public Property iIdx As Short

    ''' <summary>
    ''' All three fields are value types, so this is a full copy. The class only supports cloning
    ''' and cannot be turned into bytes.
    ''' </summary>
    Public Function Clone() As ZutreffendeSprosse Implements ISimpleCloneable(Of ZutreffendeSprosse).Clone
        Return New ZutreffendeSprosse With {
                .eax = Me.eax,
                .eex = Me.eex,
                .iIdx = Me.iIdx
            }
    End Function
End Class
End Namespace
