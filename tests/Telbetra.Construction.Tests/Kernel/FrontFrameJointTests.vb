Imports Telbetra.Construction
Imports Telbetra.Construction.Types
Imports Telbetra.Framework.ApplicationServices
Imports Xunit

Namespace Kernel

    ''' <summary>
    ''' Verbindungen der Vorsatzrahmenseiten (erf660): Eckverbindungen in BS1averb, Winkelhalter in
    ''' BS1akverb; ein Satz mit kz "F" ist frei.
    ''' </summary>
    ' The kernel keeps its state in module globals, so these classes never run in parallel.
    <Collection("Kernel globals")>
    Public Class FrontFrameJointTests

        Public Sub New()
            If ApplicationProxy.Current Is Nothing Then
                Dim oProxy As New ApplicationProxy(ApplicationProxyType.Doorbell, "Telbetra.Construction", True)
            End If
        End Sub

        ''' <summary>
        ''' SPR_feldseitenptraufheben: eine Seite mit Winkelhalter am Anfang (kz Bit 8) gibt den
        ''' Winkelhalter frei, nicht die Eckverbindung mit derselben Nummer.
        ''' </summary>
        <Fact>
        Public Sub SeiteLoeschenGibtWinkelhalterFrei()
            ReDim BS1averb(1) : Utility.Initialize(BS1averb)
            ReDim BS1akverb(1) : Utility.Initialize(BS1akverb)
            BS1averb(1).kz = Chr(0) : BS1akverb(1).kz = Chr(0)
            ReDim BSvssprfeldseite(1) : Utility.Initialize(BSvssprfeldseite)
            BSvssprfeldseite(1).kz = Chr(8)
            BSvssprfeldseite(1).vbptr(1) = 1

            erf660.SPR_feldseitenptraufheben(1)

            Assert.Equal("F"c, BS1akverb(1).kz)
            Assert.Equal(Chr(0), BS1averb(1).kz)
        End Sub

        ''' <summary>
        ''' SPR_VSR_verbaufheben: ein aufgehobener Winkelhalter ist wieder frei.
        ''' </summary>
        <Fact>
        Public Sub WinkelhalterAufhebenGibtSatzFrei()
            ReDim BS1akverb(1) : Utility.Initialize(BS1akverb)
            BS1akverb(1).kz = Chr(0)

            erf660.SPR_VSR_verbaufheben(1, 8)

            Assert.Equal("F"c, BS1akverb(1).kz)
        End Sub

    End Class

End Namespace
