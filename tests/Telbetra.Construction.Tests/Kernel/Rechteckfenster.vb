Imports Telbetra.Construction
Imports Telbetra.Construction.Types

Namespace Kernel

    ''' <summary>
    ''' Die ausgedachte Position der Kerntests: ein rechteckiges Kunststofffenster 1000 x 1200 in den
    ''' globalen Tabellen, wie das Einlesen und die Stammdaten sie füllen.
    ''' </summary>
    Public Module Rechteckfenster

        Private Function Seite(ByVal ken As String, ByVal ax As Short, ByVal ay As Short, ByVal ex As Short, ByVal ey As Short) As rasterseite
            Dim s As New rasterseite()
            s.ken = ken
            s.ax = ax : s.ay = ay : s.ex = ex : s.ey = ey
            s.vorrang = Chr(0)
            Return s
        End Function

        ''' <summary>
        ''' Tabellen leeren und das Raster des Rechtecks anlegen: Rahmensystem 1 ohne Zusatzprofile je
        ''' Element; waagerecht Koordinaten 1 (x = 0) und 2 (x = 1000), senkrecht 1 (oben, y = 1200)
        ''' und 2 (unten, y = 0); Blendrahmen links hoch (1), oben nach rechts (3), rechts runter (5),
        ''' unten zurück (7); ohne Abtreppungen.
        ''' </summary>
        Public Sub Raster()
            ' Variableninit clears the tables for the material as it stands; start from the unset one.
            CSaftmerk.material = New Material(MaterialType.Unknown)
            Variableninit("123456789")
            CSaftmerk.material = New Material(MaterialType.Plastics)
            Rahmensystem()

            ReDim vbldrutab(2)
            Utility.Initialize(vbldrutab)
            vbldrutab(1).koord1 = 1 : vbldrutab(1).koord2 = 2 : vbldrutab(1).wert = 1000.0F
            vbldrutab(2).koord1 = 1 : vbldrutab(2).koord2 = 2 : vbldrutab(2).wert = 1200.0F
            For i As Integer = 0 To 4
                CSvugr(i, 0) = 0 : CSvugr(i, 1) = 0
            Next
            btz = 4
            ReDim bldraster(4)
            Utility.Initialize(bldraster)
            bldraster(1) = Seite("l1", 1, 2, 1, 1)
            bldraster(2) = Seite("l3", 1, 1, 2, 1)
            bldraster(3) = Seite("l5", 2, 1, 2, 2)
            bldraster(4) = Seite("l7", 2, 2, 1, 2)
        End Sub

        Private Sub Rahmensystem()
            ReDim SSKrsysv(1) : Utility.Initialize(SSKrsysv)
            ReDim SSKrsysa(1) : Utility.Initialize(SSKrsysa)
            SSKz.iIdxRsys = 1
            SSKrsysv(1).iPtrAllg = 1
            SSKrsysv(1).sKbez = "RS1" : SSKrsysv(1).sSystem = "RS1"
            SSKrsysa(1).sKbez = "RS1"
        End Sub

        ''' <summary>
        ''' Das ganze Fenster: Raster, die Ecken des Rechtecks (Ecke i ist der Anfang der Seite i und
        ''' das Ende ihrer Vorgängerin) und die Stammdaten des Rahmensystems: auf allen vier Seiten
        ''' (Rahmensystem RS1) das Hauptprofil P70 (70 breit) mit Gehrung, rechts (Lage 4) dazu eine Aufdopplung aus
        ''' demselben Profil. Die Stammdaten-Zeitstempel kommen vom Anwendungsserver.
        ''' </summary>
        Public Sub Anlegen()
            Raster()
            gbKkiKkoServiceWithoutFiles = True
            ' Wie die erste Position der Sitzung: die Stammdaten werden neu angelegt.
            gtVerglGrdDat.sDatumZeit(0) = String.Empty
            erf10ag.AUFT_GrundatenVergleichen(False, False, False)
            VariableninitStammdaten(0)
            Rahmensystem()

            anzeck = 4
            ReDim eckentab(4) : Utility.Initialize(eckentab)
            Dim iX() As Short = {0, 0, 0, 1000, 1000}
            Dim iY() As Short = {0, 0, 1200, 1200, 0}
            For i As Short = 1 To 4
                eckentab(i).ax = iX(i) : eckentab(i).ay = iY(i) : eckentab(i).anz = 2
                eckentab(i).zutr(1).kenn = "B"c : eckentab(i).zutr(1).nr = i : eckentab(i).zutr(1).vb = "A"c
                eckentab(i).zutr(2).kenn = "B"c : eckentab(i).zutr(2).nr = CShort(If(i = 1, 4, i - 1)) : eckentab(i).zutr(2).vb = "E"c
            Next

            ReDim SSKvorbeleg(1) : Utility.Initialize(SSKvorbeleg)
            ReDim SSKhpv(1) : Utility.Initialize(SSKhpv)
            ReDim SSKhp(1) : Utility.Initialize(SSKhp)
            SSKhpv(1).iPtrHP = 1
            SSKhp(1).sKbez = "P70" : SSKhp(1).eBreite = 70
            ReDim SSKeckvb(1) : Utility.Initialize(SSKeckvb)
            SSKeckvb(1).sKbez = "GE/GE"
            SSKz.iBsysProf = 5
            ReDim SSKrsysp(5) : Utility.Initialize(SSKrsysp)
            For i As Integer = 1 To 4
                SSKrsysp(i).yLage = CByte(i) : SSKrsysp(i).yWas = 0 : SSKrsysp(i).iStdPtr = 1
                SSKrsysp(i).yEckPtr(1) = 1 : SSKrsysp(i).yEckPtr(2) = 1
            Next
            SSKrsysp(5).yLage = 4 : SSKrsysp(5).yWas = 1 : SSKrsysp(5).iStdPtr = 1
            SSKrsysv(1).iProfV = 1 : SSKrsysv(1).iProfB = 5
        End Sub

    End Module

End Namespace
