Imports Telbetra.Construction
Imports Telbetra.Construction.Types
Imports Telbetra.Framework.ApplicationServices
Imports Xunit

Namespace Kernel

    ''' <summary>
    ''' VSTI_HoleNaechsteAufbauNr: die nächste Verstärkungsaufbau-Nummer eines Profils aus der
    ''' Variantenliste seines Hauptprofils; schon besuchte Nummern stehen als "n/" in der Liste.
    ''' </summary>
    ' The kernel keeps its state in module globals, so these classes never run in parallel.
    <Collection("Kernel globals")>
    Public Class StiffeningTests

        Public Sub New()
            If ApplicationProxy.Current Is Nothing Then
                Dim oProxy As New ApplicationProxy(ApplicationProxyType.Doorbell, "Telbetra.Construction", True)
            End If
        End Sub

        <Fact>
        Public Sub AufbauNr2NachAufbauNr12IstKeineWiederholung()
            ' Hauptprofil 1 mit den Aufbauten 12 und 2, Variante 1 zeigt darauf
            ReDim SSKhpvstaufbau(2) : Utility.Initialize(SSKhpvstaufbau)
            SSKhpvstaufbau(1).iNr = 12 : SSKhpvstaufbau(2).iNr = 2
            ReDim SSKhp(1) : Utility.Initialize(SSKhp)
            SSKhp(1).iVptr = 1 : SSKhp(1).iVanz = 2
            ReDim SSKhpv(1) : Utility.Initialize(SSKhpv)
            SSKhpv(1).iPtrHP = 1
            ReDim VSTprofile(1) : Utility.Initialize(VSTprofile)
            VSTprofile(1).iStdPtr = 1

            Dim tProf(1) As VstIxIyErmittlung
            Utility.Initialize(tProf)
            tProf(1).iIdxProf = 1 : tProf(1).iStufe = 1 : tProf(1).bWeiterSuchen = True
            tProf(1).iAufbauNr = 12 : tProf(1).sListeAufbauNr = "12/"
            Dim bEndlos As Boolean = False

            erf290.VSTI_HoleNaechsteAufbauNr(1, 1, tProf, bEndlos)

            Assert.False(bEndlos)
            Assert.Equal(2S, tProf(1).iAufbauNr)
            Assert.Equal("12/2/", tProf(1).sListeAufbauNr)
        End Sub

    End Class

End Namespace
