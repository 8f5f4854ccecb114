Namespace Types

    ''' <summary>
    ''' Plain record of value-type members with no binary layout. Clone is therefore a full copy
    ''' with nothing shared.
    ''' </summary>
    Public NotInheritable Class DatenZusatzprofileKunst
        Implements ISimpleCloneable(Of DatenZusatzprofileKunst)

        ''' <summary>
        ''' Parameterless constructor leaves every property at its default: zero for the Short and
        ''' Byte members, False for bZprofilGH, and the null character for sProfArt.
        ''' </summary>
        Public Sub New()
        End Sub

        Public Property iIdxVwGH As Short

        Public Property iTechKenn As Short

        Public Property iFeldNrGH As Short

        Public Property iFeldSeiteGH As Short

        Public Property iIdxVbGH As Short

        Public Property iDichtArtGH As Short

        ''' <summary>
        ''' Byte holds only 0 to 255, and assigning a larger Integer raises an overflow at run time.
        ''' </summary>
        Public Property yLageGH As Byte

        Public Property yWinkelGH As Byte

        Public Property bZprofilGH As Boolean

        ''' <summary>
        ''' Holds a single Char, not a String.
        ''' </summary>
        Public Property sProfArt As Char

        ''' <summary>
        ''' Copies all ten properties one by one, so any property added later must also be listed
        ''' here or the clone keeps its default.
        ''' </summary>
        Public Function Clone() As DatenZusatzprofileKunst Implements ISimpleCloneable(Of DatenZusatzprofileKunst).Clone
            Return New DatenZusatzprofileKunst() With {
                .iIdxVwGH = iIdxVwGH,
                .iTechKenn = iTechKenn,
                .iFeldNrGH = iFeldNrGH,
                .iFeldSeiteGH = iFeldSeiteGH,
                .iIdxVbGH = iIdxVbGH,
                .iDichtArtGH = iDichtArtGH,
                .yLageGH = yLageGH,
                .yWinkelGH = yWinkelGH,
                .bZprofilGH = bZprofilGH,
                .sProfArt = sProfArt
            }
        End Function ' Clone

    End Class ' DatenZusatzprofileKunst

End Namespace ' Telbetra.Construction.Types
