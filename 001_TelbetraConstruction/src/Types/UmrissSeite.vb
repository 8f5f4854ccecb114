' Holds seventeen auto-implemented properties, all of value types (Single, Short, Byte, Char,
' Boolean), and offers only a memberwise Clone; unlike the ITransformable records nearby it has no
' byte serialization and no null checks.
Namespace Types

    Public NotInheritable Class UmrissSeite
        Implements ISimpleCloneable(Of UmrissSeite)
        Public Property ePx As Single
        Public Property ePy As Single
        Public Property eMpx As Single
        Public Property eMpy As Single
        Public Property eRad As Single
        Public Property eAnfWinkel As Single
        Public Property eEndWinkel As Single
        Public Property iUrNr As Short
        Public Property bWinkel As Short
        Public Property bAspect As Short
        Public Property yVorg As Byte
        Public Property sTyp As Char
        Public Property sKurs As Char
        Public Property bLaengsSeite As Boolean
        Public Property bDummySeite As Boolean
        Public Property bRichtungUmgedreht As Boolean
        Public Property bSprGehrung As Boolean

        ''' <summary>
        ''' Every property is a value type, so copying each one yields a copy fully independent of
        ''' this instance; a property added to the class must also be listed here, or the copy keeps
        ''' that property's default value.
        ''' </summary>
        Public Function Clone() As UmrissSeite Implements ISimpleCloneable(Of UmrissSeite).Clone
            Return New UmrissSeite _
            With { _
                    .ePx = Me.ePx, _
                    .ePy = Me.ePy, _
                    .eMpx = Me.eMpx, _
                    .eMpy = Me.eMpy, _
                    .eRad = Me.eRad, _
                    .eAnfWinkel = Me.eAnfWinkel, _
                    .eEndWinkel = Me.eEndWinkel, _
                    .iUrNr = Me.iUrNr, _
                    .bWinkel = Me.bWinkel, _
                    .bAspect = Me.bAspect, _
                    .yVorg = Me.yVorg, _
                    .sTyp = Me.sTyp, _
                    .sKurs = Me.sKurs, _
                    .bLaengsSeite = Me.bLaengsSeite, _
                    .bDummySeite = Me.bDummySeite, _
                    .bRichtungUmgedreht = Me.bRichtungUmgedreht, _
                    .bSprGehrung = Me.bSprGehrung _
                }
        End Function
    End Class

End Namespace
