' Holds a Char, a Boolean and seven Single values, with no logic beyond Clone.
Namespace Types
''' <summary>
''' Seite
''' </summary>
Public NotInheritable Class tSeite
    Implements ISimpleCloneable(Of tSeite)

    Public Property ken As Char

    Public Property bGesperrt As Boolean
    Public Property ax As Single
    Public Property ay As Single
    Public Property ex As Single
    Public Property ey As Single
    Public Property mpx As Single
    Public Property mpy As Single
    Public Property radius As Single

    ''' <summary>
    ''' All nine properties are value types, so this copy shares no state with the source; any new
    ''' property must be added to the initializer as well.
    ''' </summary>
    Public Function Clone() As tSeite Implements ISimpleCloneable(Of tSeite).Clone
        Return New tSeite With _
            {
                .ken = ken, _
                .bGesperrt = bGesperrt, _
                .ax = ax, _
                .ay = ay, _
                .ex = ex, _
                .ey = ey, _
                .mpx = mpx, _
                .mpy = mpy, _
                .radius = radius _
            }
    End Function
End Class
End Namespace
