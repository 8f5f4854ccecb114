Imports Telbetra.Construction
Imports Xunit

Namespace Kernel

    ''' <summary>
    ''' Versions- und Programmtexte aus der Texttabelle der Startsprache (res_deU.dll).
    ''' </summary>
    <Collection("Kernel globals")>
    Public Class TextTests

        <Fact>
        Public Sub VersionsUndFremdtexte()
            Dim sText As String = "alt"
            erfmod0.VersionsText(sText)
            Assert.Equal("Konstruktion", sText)
            erfmod0.MassivText(sText)
            Assert.Equal("Auswertung", sText)
            erfmod0.FremdTexte("KST_STUFE1", sText)
            Assert.Equal("Stufe 1", sText)
        End Sub

        <Fact>
        Public Sub InchEingabeMitFussDezimalUndBruch()
            ' 1 Fuß, 2.5 Zoll und 1/8 Zoll sind 14,625 Zoll.
            Dim iFehler As Short = 0
            Dim eMM As Double = Telbetra.Construction.Text.StringTools.ValLengthInputInternal("1'2.5 1/8", True, iFehler)
            Assert.Equal(0S, iFehler)
            Assert.Equal(14.625 * 25.4, eMM, 6)
        End Sub

        <Fact>
        Public Sub KopieDerDarstellungBehaeltSkalierteTexthoehe()
            ' Dialoge sichern gtDarstPar mit Clone und stellen es danach so wieder her.
            Dim tPar As New Types.DarstellungsParameter
            tPar.tTextStyleMasse.dHoehe = 2.5
            tPar.tTextStyleMasse.dSkalierung = 4
            Assert.Equal(10.0, tPar.Clone().tTextStyleMasse.dHoehe)
        End Sub

    End Class

End Namespace
