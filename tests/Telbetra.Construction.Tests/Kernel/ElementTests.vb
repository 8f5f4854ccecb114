Imports System.Windows.Forms
Imports Telbetra.Construction
Imports Telbetra.Construction.Types
Imports Telbetra.Framework
Imports Xunit

Namespace Kernel

    ''' <summary>
    ''' Das Rechteckfenster (Rechteckfenster.Anlegen) wird wie im Auswerten ganz berechnet
    ''' (VTMB_Ablauf "ULAZPBVTF"); geprüft werden Aufdopplung, Plausibilität,
    ''' Gesamtbemaßung der Skizze und Flächen/Laufmeter.
    ''' </summary>
    ' The kernel keeps its state in module globals, so these classes never run in parallel.
    <Collection("Kernel globals")>
    Public Class ElementTests

        Public Sub New()
            SingletonBase(Of SystemSettings, Lazy(Of SystemSettings)).Instance.ParentWindowHandle = New NativeWindow()
            xiProgramm = 1
            Rechteckfenster.Anlegen()
            xiProgramm = 2
            xiFehlanz = 0
            xiFehlges = 0
            erf250.VTMB_Ablauf(1, New String() {"", "ULAZPBVTF", ""}, False)
            ' Die Glasberechnung findet ohne Feldeingabe keine Einstände und meldet Fehler 232;
            ' Rahmen und Aufdopplungen sind da schon berechnet.
            Assert.Equal(4S, BS1z.bld)
        End Sub

        <Fact>
        Public Sub AufdopplungRechts()
            ' Die Aufdopplung der Lage 4 sitzt am rechten Rahmen (3) und verbreitert dessen Umriss um 70.
            Assert.Equal(1S, BS1z.AUFD)
            Assert.Equal(3S, BS1aufd(1).snr)
            Assert.Equal(70.0F, BS1aufd(1).breite)
            Assert.Equal(1S, BS1zwbld(3).anzaufd)
            Assert.Equal(1070.0F, BS1zwbld(3).aufdp.ax)
            Assert.Equal(1000.0F, BS1zwbld(3).aussen.ax)
        End Sub

        <Fact>
        Public Sub AufdopplungOhneZulassungWirdGemeldet()
            ' Der Stammdatenserver bestätigt für das Aufdopplungsprofil P70 keine Profilkombination
            ' (Service 103): die Prüfung "D" meldet die Aufdopplung 1 mit ihrem Profil.
            xiFehlges = 0
            erf050.PLSB_Ablauf(0, "D")
            Assert.Equal(1S, xiFehlges)
            Assert.Equal(5107, CInt(xtFehler(1).iFehlerNr))
            Assert.Equal(1, CInt(xtFehler(1).iIdNr))
            Assert.Equal("P70", Trim(xtFehler(1).sText))
        End Sub

        <Fact>
        Public Sub GesamtbemassungMitAufdopplung()
            Dim tGesamt As New echtkoord
            Dim iAnz As Short
            Dim tMass(0) As aussenmass
            erf165.SKO_vermassungGesamt(tGesamt, iAnz, tMass, BS1z.zwbld, BS1zwbld)

            ' Je Rahmen eine Maßlinie an seiner Außenkante, am aufgedoppelten rechten Rahmen dazu zwei
            ' Linien für die Aufdopplung.
            Assert.Equal(7S, iAnz)
            Assert.Equal("1 0/0 0/1200", Linie(tMass(1)))
            Assert.Equal("3 0/1200 1000/1200", Linie(tMass(2)))
            Assert.Equal("5 1000/1200 1000/0", Linie(tMass(3)))
            Assert.Equal("7 1070/1200 1070/0", Linie(tMass(4)))
            Assert.Equal("7 1000/0 0/0", Linie(tMass(6)))
        End Sub

        Private Shared Function Linie(ByVal ptMass As aussenmass) As String
            Return ptMass.kurs & " " & ptMass.koord.ax & "/" & ptMass.koord.ay & " " & ptMass.koord.ex & "/" & ptMass.koord.ey
        End Function

        <Fact>
        Public Sub FlaecheUndLaufmeterDesRahmens()
            Dim tMinMax As New echtkoord
            Dim eQm, eLfm As Single
            Dim iStueck As Short
            ' Außen: 1,0 x 1,2 m; innen (Lichte, je Seite 70 ab): 0,86 x 1,06 m.
            erf164.GRZ_blendrahmen(1S, tMinMax, BS1bld, "A", "Q", eQm, eLfm, iStueck)
            Assert.Equal(1.2F, eQm, 4)
            Assert.Equal(4.4F, eLfm, 4)
            erf164.GRZ_blendrahmen(1S, tMinMax, BS1bld, "I", "Q", eQm, eLfm, iStueck)
            Assert.Equal(0.9116F, eQm, 4)
            Assert.Equal(3.84F, eLfm, 4)
            Assert.Equal(930.0F, tMinMax.ex)
            Assert.Equal(70.0F, tMinMax.ay)
        End Sub

    End Class

End Namespace
