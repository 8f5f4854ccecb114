' Works on window outlines held as 1-based arrays of UmrissSeite, where each side stores its end
' point and reaches back to its predecessor's end point through yVorg, and arc sides also carry a
' centre and a radius. UMRI_SeiteAufnehmen appends sides, and UMRI_ALLG_VorgKurs then fills in the
' cyclic predecessor, the course from predecessor to end point, and the inner or outer arc type.
' The coupling, tightening and allowance routines read those fields, move end points and rerun
' UMRI_ALLG_VorgKurs when they drop sides. PIX_Umrechnung_50 rescales the coordinates of many
' shared tables in place, and Pic_Minmax_Zugabe widens a bounding box by element allowances,
' coupling edges, connectors and roller shutter boxes. Every routine saves the shared
' csFehlerzeile, sets it to klModulID plus its own even offset, and puts the saved value back
' before each normal return.
Imports System.Math
Imports Telbetra.Construction.Types
Public Module erfb00g
    '---------------------------------------------------------------------------------------
    ' Modul    : erfb00g
    ' Quelle   : AUFmbro11_a.bas
    '---------------------------------------------------------------------------------------

    Private Const klModul As Int16 = 6312
    ''' <summary>
    ''' Base for the values written to csFehlerzeile: each routine adds its own offset (2 to 26), so
    ''' the shared value identifies the routine of this module that is currently running.
    ''' </summary>
    Private Const klModulID As Integer = 6312000

    'Sucht eine Seite welche einen Längsanschlag besitzt.
    'Rückgabewert ist der Index dieser Seite. Wird keine Seite gefunden, wird als Index 0 zurück gegeben.
    Function UMRI_ALLG_IndexRechteSeite(ByVal piAnz As Int16, ByRef ptUmriss() As UmrissSeite, Optional ByVal piVon As Int16 = 1) As Int16
        ' Remembers the caller's marker so it can be restored on return. The routines here nest
        ' (the coupling routines call this function and UMRI_ALLG_VorgKurs), and each level
        ' restores the value of the level above it.
        Dim Level As Int32 = csFehlerzeile
        csFehlerzeile = (klModulID + 2)

        ' Scans piAnz - 1 entries starting just after piVon, so entry piVon itself is never
        ' tested: with piVon = 1 and piAnz = 5 it checks sides 2 to 5. The array must reach index
        ' piVon + piAnz - 1. If no side is longitudinal, the function result keeps its default 0,
        ' which callers treat as not found.
        For I As Int16 = piVon + 1 To piVon + piAnz - 1
            If ptUmriss(I).bLaengsSeite = True Then
                UMRI_ALLG_IndexRechteSeite = I
                ' Only the first match counts; any later longitudinal side is ignored.
                Exit For
            End If
        Next

        csFehlerzeile = Level
    End Function

    '**************************************************************************************************
    ' csfb01.bas
    '**************************************************************************************************
    Public Sub PIX_Umrechnung_50_X(ByRef piWert As Int16)
        Dim Level As Int32 = csFehlerzeile
        csFehlerzeile = (klModulID + 4)

        ' Shifts X by a fixed 16 (minus 34, plus 50) with no scaling, so 34 becomes 50 and 100
        ' becomes 116. Calling it twice on the same value shifts that value twice.
        piWert = (piWert - 34) + 50  'fwerlapp   = 34 (DateiTabelle); wobei erlapp bei den fahrp in der csbtab gespechert sei muss

        csFehlerzeile = Level
    End Sub

    Public Sub PIX_Umrechnung_50_Y(ByRef piWert As Int16)
        Dim Level As Int32 = csFehlerzeile
        csFehlerzeile = (klModulID + 6)

        ' Moves the Y origin from 79 to 30 and scales by 1.3636364, and CShort then rounds to the
        ' nearest integer. For example, 101 becomes 22 * 1.3636364 + 30 = 60, and 79 becomes 30. A
        ' result outside the Int16 range makes CShort throw an OverflowException.
        piWert = CShort(((piWert - 79) * 1.3636364F) + 30)
        'Form		79 Pixel	entsprechen	 75 mm
        'Pos. Nenn	18 Pixel	entsprechen	 50 mm

        csFehlerzeile = Level
    End Sub

    '**************************************************************************************************
    ' csfb01.bas
    '**************************************************************************************************
    Public Sub PIX_Umrechnung_50(ByRef pbForm As Boolean)
        ' Converts the shared tables in place, so each table must be converted exactly once. A
        ' second call would shift and scale the same values again.
        Dim Level As Int32 = csFehlerzeile
        csFehlerzeile = (klModulID + 8)

        Dim A As Int16, B As Int16, dX As Single, dY As Single    'spaeter: erg2
        For A = 1 To anzmal
            PIX_Umrechnung_50_Y(mal(A).mpy)
        Next
        For A = 1 To btz
            PIX_Umrechnung_50_X(bldraster(A).ax)
            PIX_Umrechnung_50_X(bldraster(A).ex)
            PIX_Umrechnung_50_Y(bldraster(A).ay)
            PIX_Umrechnung_50_Y(bldraster(A).ey)
            ' Entries whose ken starts with lowercase "l" get neither a centre conversion nor a
            ' radius update. For all other entries the centre is converted as well, and the radius
            ' is recomputed from the converted points as the mean of the start and end distances.
            ' For example, distances of 10 and 12 give CShort(11) = 11.
            If Not Left(bldraster(A).ken.Value, 1).Equals("l") Then
                PIX_Umrechnung_50_X(bldraster(A).mpx)
                PIX_Umrechnung_50_Y(bldraster(A).mpy)
                dX = AbstandAnachB(bldraster(A).ax, bldraster(A).ay, bldraster(A).mpx, bldraster(A).mpy)
                dY = AbstandAnachB(bldraster(A).ex, bldraster(A).ey, bldraster(A).mpx, bldraster(A).mpy)
                'Radius als Mittelwert aus 2 Abständen
                bldraster(A).radius = CShort((dX + dY) / 2.0F)
            End If
        Next
        For A = 1 To anzprs
            PIX_Umrechnung_50_X(prstab(A).ax)
            PIX_Umrechnung_50_X(prstab(A).ex)
            PIX_Umrechnung_50_Y(prstab(A).ay)
            PIX_Umrechnung_50_Y(prstab(A).ey)
        Next
        For A = 1 To anzeck
            PIX_Umrechnung_50_X(eckentab(A).ax)
            PIX_Umrechnung_50_Y(eckentab(A).ay)
        Next
        ' With pbForm set, only the four tables above are converted. Everything below, including
        ' CSaftmerk.iUmV, stays in its previous units.
        If pbForm = True Then
            csFehlerzeile = Level
            Exit Sub
        End If
        ' iUmV elements 1 and 2 are treated as X values, and elements 3 and 4 as Y values.
        PIX_Umrechnung_50_X(CSaftmerk.iUmV(1))
        PIX_Umrechnung_50_X(CSaftmerk.iUmV(2))
        PIX_Umrechnung_50_Y(CSaftmerk.iUmV(3))
        PIX_Umrechnung_50_Y(CSaftmerk.iUmV(4))
        For A = 1 To CSanzu
            PIX_Umrechnung_50_X(vbldrutab(A).eax)
            PIX_Umrechnung_50_Y(vbldrutab(A).eay)
            ' L and R entries, and entry 2 whatever its kennung, hold Y values in koord1/koord2; O
            ' and U entries and entry 1 hold X values. The first test wins, so entry 1 with
            ' kennung L is converted as Y. Entries matching neither branch keep koord1/koord2
            ' unchanged, although eax/eay are still converted.
            If vbldrutab(A).kennung = "L" Or vbldrutab(A).kennung = "R" Or A = 2 Then
                PIX_Umrechnung_50_Y(vbldrutab(A).koord1)
                PIX_Umrechnung_50_Y(vbldrutab(A).koord2)
            ElseIf vbldrutab(A).kennung = "O" Or vbldrutab(A).kennung = "U" Or A = 1 Then
                PIX_Umrechnung_50_X(vbldrutab(A).koord1)
                PIX_Umrechnung_50_X(vbldrutab(A).koord2)
            End If
        Next
        ' vlutab is walked with the bldraster count btz, so it must hold at least btz entries.
        For A = 1 To btz
            PIX_Umrechnung_50_X(vlutab(A).eax)
            PIX_Umrechnung_50_Y(vlutab(A).eay)
        Next

        'Umrechnung auch für Telbetra-Profil
        For A = 1 To CSanzru
            PIX_Umrechnung_50_Y(vrutab(A).koord1)
            PIX_Umrechnung_50_Y(vrutab(A).koord2)
            PIX_Umrechnung_50_X(vrutab(A).eax)
            PIX_Umrechnung_50_Y(vrutab(A).eay)
        Next
        For A = 1 To CSanzpu
            PIX_Umrechnung_50_X(vputab(A).koord1)
            PIX_Umrechnung_50_X(vputab(A).koord2)
            PIX_Umrechnung_50_X(vputab(A).eax)
            PIX_Umrechnung_50_Y(vputab(A).eay)
        Next
        ' Each vsutab entry has exactly two corners, at indices 0 and 1, and each corner has a
        ' corner point and a second point.
        For A = 1 To CSanzschr
            For B = 0 To 1
                PIX_Umrechnung_50_X(vsutab(A).ecke(B).eckax)
                PIX_Umrechnung_50_Y(vsutab(A).ecke(B).eckay)
                PIX_Umrechnung_50_X(vsutab(A).ecke(B).weax)
                PIX_Umrechnung_50_Y(vsutab(A).ecke(B).weay)
            Next B
        Next
        For A = 1 To CSanzk
            PIX_Umrechnung_50_X(kantetab(A).iEax)
            PIX_Umrechnung_50_Y(kantetab(A).iEay)
        Next
        For A = 1 To CSanzw
            PIX_Umrechnung_50_X(winktab(A).eax)
            PIX_Umrechnung_50_Y(winktab(A).eay)
            PIX_Umrechnung_50_X(winktab(A).mpx)
            PIX_Umrechnung_50_Y(winktab(A).mpy)
        Next
        For A = 1 To CSanzb
            PIX_Umrechnung_50_X(bogentab(A).bax)
            PIX_Umrechnung_50_Y(bogentab(A).bay)
            PIX_Umrechnung_50_X(bogentab(A).bex)
            PIX_Umrechnung_50_Y(bogentab(A).bey)
            PIX_Umrechnung_50_X(bogentab(A).eax)
            PIX_Umrechnung_50_Y(bogentab(A).eay)
        Next

        ' ebenes rows have X limits (lugr, rogr) and Y entries in ebenet, while ebenew rows swap
        ' the axes. Both read ebenet from uptr + 1 to uptr + anzahl, so rows whose ranges overlap
        ' would convert the shared entries twice.
        For A = 1 To CSanzseb
            PIX_Umrechnung_50_X(ebenes(A).lugr)
            PIX_Umrechnung_50_X(ebenes(A).rogr)
            For B = 1 To ebenes(A).anzahl
                PIX_Umrechnung_50_Y(ebenet(ebenes(A).uptr + B).koord)
            Next
        Next
        For A = 1 To CSanzweb
            PIX_Umrechnung_50_Y(ebenew(A).lugr)
            PIX_Umrechnung_50_Y(ebenew(A).rogr)
            For B = 1 To ebenew(A).anzahl
                PIX_Umrechnung_50_X(ebenet(ebenew(A).uptr + B).koord)
            Next
        Next
        csFehlerzeile = Level
    End Sub
    ''' <summary>
    ''' Must run after sides are added or removed, because the other routines read yVorg and sKurs
    ''' rather than computing them. pbPixel selects both the course function (RichtungPixel or
    ''' Richtung) and the unit code "P" or "O" passed to Vonrechtsoderlinks.
    ''' </summary>
    Public Sub UMRI_ALLG_VorgKurs(ByRef pbPixel As Boolean, ByRef piAnz As Int16, ByRef ptUmriss() As UmrissSeite)
        Dim Level As Int32 = csFehlerzeile
        csFehlerzeile = (klModulID + 10)
        '-------------------------------------------------------------------------------
        ' Umrissseiten ermitteln Vorgänger und VorgängerKurs
        '-------------------------------------------------------------------------------
        Dim I As Int16
        Dim K As Int16

        Dim lTKoord As New echtkoord()

        Dim sEinheit As String = String.Empty
        If pbPixel Then
            sEinheit = "P"
        Else
            sEinheit = "O"
        End If

        'Vorgänger festlegen
        For I = 1 To piAnz
            ' Predecessors wrap around, so side 1 points at the last side; with 4 sides the chain
            ' is 1→4, 2→1, 3→2, 4→3. yVorg is a Byte, so CByte throws for outlines with more than
            ' 255 sides.
            If I = 1 Then
                ptUmriss(I).yVorg = CByte(piAnz)
            Else
                ptUmriss(I).yVorg = CByte(I - 1)
            End If
        Next

        'Vorgänger Kurs festlegen
        For I = 1 To piAnz
            'ausdrücklich übergebene Pixelseiten
            If pbPixel = True Then
                ' Each side's course runs from its predecessor's end point to its own end point.
                ' All predecessors were set in the loop above, so this loop must come after it.
                ptUmriss(I).sKurs = CStr(RichtungPixel(ptUmriss(ptUmriss(I).yVorg).ePx, ptUmriss(ptUmriss(I).yVorg).ePy, ptUmriss(I).ePx, ptUmriss(I).ePy))
            Else
                ptUmriss(I).sKurs = Richtung(ptUmriss(ptUmriss(I).yVorg).ePx, ptUmriss(ptUmriss(I).yVorg).ePy, ptUmriss(I).ePx, ptUmriss(I).ePy)
            End If
            'wenn keine Laufringe und keine Seite in Längsrichtung
            If ptUmriss(I).sTyp <> "l" And ptUmriss(I).sTyp <> "k" And ptUmriss(I).bLaengsSeite = False Then
                ' Only arc sides (type neither "l" nor "k") that are not longitudinal get their
                ' type re-derived, with Vonrechtsoderlinks judging the centre against the chord. K
                ' = 1 makes the side inner "i", K = -1 needs the check below, and any other value
                ' keeps the current type.
                K = Vonrechtsoderlinks(sEinheit, 0, ptUmriss(ptUmriss(I).yVorg).ePx, ptUmriss(ptUmriss(I).yVorg).ePy, ptUmriss(I).ePx, ptUmriss(I).ePy, ptUmriss(I).eMpx, ptUmriss(I).eMpy)
                'Geht es um den Bogen der Seite (geprüft also der Strecke Vorgänger - aktuelle Seite)
                If K = -1 Then
                    ' For K = -1, the chord from the predecessor's end to this side's end goes to
                    ' AuftreffpunktRadius, which yields a centre (mpxNeu, mpyNeu). Lot then gives
                    ' that centre's foot point (E, F) on the chord.
                    lTKoord.ax = ptUmriss(ptUmriss(I).yVorg).ePx
                    lTKoord.ay = ptUmriss(ptUmriss(I).yVorg).ePy
                    lTKoord.ex = ptUmriss(I).ePx
                    lTKoord.ey = ptUmriss(I).ePy

                    Dim mpxNeu As Single
                    Dim mpyNeu As Single

                    AuftreffpunktRadius(ptUmriss(I).sTyp, "", ptUmriss(I).eMpx, ptUmriss(I).eMpy, ptUmriss(I).eRad, lTKoord, mpxNeu, mpyNeu, pbPixel)
                    Dim E As Single
                    Dim F As Single
                    Lot(lTKoord.ax, lTKoord.ay, lTKoord.ex, lTKoord.ey, mpxNeu, mpyNeu, E, F)

                    ' If the centre is farther from the chord than the radius (after ALLG_Runden
                    ' to one place), the side becomes "i", otherwise "a". For example, with radius
                    ' 100 a distance of 120 gives "i" and a distance of 80 gives "a".
                    If ALLG_Runden(AbstandAnachB(mpxNeu, mpyNeu, E, F), 1) > ptUmriss(I).eRad Then
                        ptUmriss(I).sTyp = "i"
                    Else
                        ptUmriss(I).sTyp = "a"
                    End If

                ElseIf K = 1 Then
                    ptUmriss(I).sTyp = "i"
                End If
            End If
        Next
        csFehlerzeile = Level
    End Sub

    ''' <summary>
    ''' Appends one side to the end of ptUmriss and raises piAnz. yVorg and sKurs are not set here,
    ''' so UMRI_ALLG_VorgKurs has to run once all sides are in.
    ''' </summary>
    Public Sub UMRI_SeiteAufnehmen(ByVal peX As Double, ByVal peY As Double, _
                                   ByVal pbLaengsSeite As Boolean, _
                                   ByVal psTyp As String, _
                                   ByVal piBogPtr As Int32, _
                                   ByRef piAnz As Int16, _
                                   ByRef ptUmriss() As UmrissSeite, _
                                   Optional ByVal piSnr As Int32 = 0, _
                                   Optional ByVal peZugabe As Double = 0.0, _
                                   Optional ByVal pbPunktPruefen As Boolean = True, _
                                   Optional ByVal pbSprGehrung As Boolean = False)

        Dim Level As Int32 = csFehlerzeile
        csFehlerzeile = (klModulID + 12)

        ' With pbPunktPruefen, a side whose end point lies within 0.001 of an existing end point
        ' on both axes is dropped silently, leaving piAnz and the array untouched. Passing False
        ' allows repeated points.
        If pbPunktPruefen = True Then
            For I As Int32 = 1 To piAnz
                If Abs(ptUmriss(I).ePx - peX) < 0.001 AndAlso Abs(ptUmriss(I).ePy - peY) < 0.001 Then
                    csFehlerzeile = Level
                    Exit Sub
                End If
            Next
        End If

        ' The array grows by one with ReDim Preserve, so the sides sit at indices 1 to piAnz.
        piAnz = piAnz + 1
        ReDim Preserve ptUmriss(piAnz)
        Initialize(ptUmriss)
        ptUmriss(piAnz).ePx = peX
        ptUmriss(piAnz).ePy = peY
        ptUmriss(piAnz).bLaengsSeite = pbLaengsSeite
        ptUmriss(piAnz).bSprGehrung = pbSprGehrung
        'Typ als char, da das item Array auch nur characters enthält
        ptUmriss(piAnz).sTyp = Text.StringTools.GetChar(psTyp)
        ' piBogPtr = 0 means a straight side, and centre and radius are not set. For arcs the
        ' allowance changes the radius: "i" grows and "a" shrinks, so radius 500 with peZugabe 10
        ' becomes 510 or 490. Other types take the BSbogen radius unchanged.
        If piBogPtr > 0 Then
            ptUmriss(piAnz).eMpx = BSbogen(piBogPtr).mpx
            ptUmriss(piAnz).eMpy = BSbogen(piBogPtr).mpy
            ptUmriss(piAnz).eRad = BSbogen(piBogPtr).radius
            'Radiuszugabeberücksichtigung
            If psTyp = "i" Then
                ptUmriss(piAnz).eRad = ptUmriss(piAnz).eRad + peZugabe
            ElseIf psTyp = "a" Then
                ptUmriss(piAnz).eRad = ptUmriss(piAnz).eRad - peZugabe
            End If
        End If
        ' iUrNr is written only for a non-zero piSnr; 0 leaves the value that Initialize gave it.
        If piSnr <> 0 Then
            ptUmriss(piAnz).iUrNr = piSnr
        End If

        csFehlerzeile = Level
    End Sub
    ''' <summary>
    ''' Moves the left coupling edge. Side 1 is offset by peEinstKoppl (a changed radius for an arc,
    ''' a parallel line for a straight side), then the end points of side 1 and of the last side are
    ''' moved onto that offset. piIdxR serves only to cap the offset of a straight side 1. Any side
    ''' whose direction reverses after the move is removed, which lowers piAnz.
    ''' </summary>
    Public Sub UMRI_ALLG_LinksAusKopplung(ByRef piIdxR As Int16, ByRef pbSperre() As Boolean, ByRef peEinstKoppl As Single, ByRef piAnz As Int16, ByRef ptUmriss() As UmrissSeite)

        Dim Level As Int32 = csFehlerzeile
        csFehlerzeile = (klModulID + 14)

        Dim I As Int16, J As Int16, pbLinks2 As Boolean
        Dim eSchnX3 As Single, eSchnY3 As Single
        Dim tempeSchnX2() As Single = {0.0, 0.0, 0.0}
        Dim tempeSchnY2() As Single = {0.0, 0.0, 0.0}
        Dim lTKoord1 As New echtkoord()
        Dim lTKoord2 As New echtkoord()
        Dim lTKoord3 As New echtkoord()

        Dim eDif As Single
        Dim eDeltaX As Single
        Dim eDeltaY As Single

        Dim pbSchritt2 As Boolean

        Dim rad1 As Single

        '==========================================================================================
        '  Koppelkante links auf erste Seite verschieben
        '  richtige seite suchen
        '==========================================================================================

        '=== BOGEN ==============================================================================
        If ptUmriss(1).sTyp <> "l" Then
            ' rad1 is the offset radius of side 1: an outer arc "a" grows by peEinstKoppl and
            ' every other arc type shrinks. For example, radius 300 with offset 20 gives 320 or
            ' 280.
            If ptUmriss(1).sTyp = "a" Then
                rad1 = ptUmriss(1).eRad + peEinstKoppl
            Else
                rad1 = ptUmriss(1).eRad - peEinstKoppl
            End If
            '=== GERADE ==========================================================================
        Else
            ' lTKoord1 keeps the chord of a straight side 1. ParallelPunkt turns it, with side 1's
            ' course, into the offset (eDeltaX, eDeltaY), which every later intersection adds to
            ' both chord points.
            lTKoord1.ax = ptUmriss(ptUmriss(1).yVorg).ePx
            lTKoord1.ay = ptUmriss(ptUmriss(1).yVorg).ePy
            lTKoord1.ex = ptUmriss(1).ePx
            lTKoord1.ey = ptUmriss(1).ePy
            Call Lot(lTKoord1.ax, lTKoord1.ay, lTKoord1.ex, lTKoord1.ey, _
                     ptUmriss(piIdxR).ePx, ptUmriss(piIdxR).ePy, _
                     eSchnX3, eSchnY3)
            ' The distance from side piIdxR's end point to the line of side 1 caps the offset at
            ' one less than that distance, so 50 against a distance of 40 becomes 39. peEinstKoppl
            ' is ByRef, so the caller sees the reduced value.
            eDif = AbstandAnachB(ptUmriss(piIdxR).ePx, ptUmriss(piIdxR).ePy, eSchnX3, eSchnY3)
            If peEinstKoppl >= eDif Then
                peEinstKoppl = eDif - 1
            End If

            '  Nachbearbeiten: Evtl. Koppelkante auf tlgr2 (Parallele zu erster seite)
            '                  legen, dessen Schnittpunkt ist dann gleich Start
            ParallelPunkt(ptUmriss(1).sKurs, lTKoord1, peEinstKoppl, eDeltaX, eDeltaY)
        End If

        Do
            I = UMRI_ALLG_IndexRechteSeite(piAnz, ptUmriss)
            pbSchritt2 = False

            ' lTKoord2 records the segment from side 1 to side 2 before the move, so the reversal
            ' test can compare the segment before and after.
            lTKoord2.ax = ptUmriss(1).ePx       'neue Position Seite 1
            lTKoord2.ay = ptUmriss(1).ePy
            lTKoord2.ex = ptUmriss(2).ePx
            lTKoord2.ey = ptUmriss(2).ePy

            ' When side 2 is an arc, it is intersected with the shifted side 1 (circle of radius
            ' rad1 or the parallel line), and the intersection nearer to side 1's current end
            ' point becomes that end point.
            If ptUmriss(2).sTyp <> "l" Then
                If ptUmriss(1).sTyp <> "l" Then
                    Schnittkreiskreis(ptUmriss(1).eMpx, ptUmriss(1).eMpy, rad1, _
                                      ptUmriss(2).eMpx, ptUmriss(2).eMpy, ptUmriss(2).eRad, _
                                      tempeSchnX2(1), tempeSchnY2(1), tempeSchnX2(2), tempeSchnY2(2))
                Else
                    Schnittkreislinie(lTKoord1.ax + eDeltaX, lTKoord1.ay + eDeltaY, lTKoord1.ex + eDeltaX, lTKoord1.ey + eDeltaY, _
                                      ptUmriss(2).eMpx, ptUmriss(2).eMpy, ptUmriss(2).eRad, _
                                      tempeSchnX2(1), tempeSchnY2(1), tempeSchnX2(2), tempeSchnY2(2))
                End If

                If AbstandAnachB(ptUmriss(1).ePx, ptUmriss(1).ePy, tempeSchnX2(1), tempeSchnY2(1)) < AbstandAnachB(ptUmriss(1).ePx, ptUmriss(1).ePy, tempeSchnX2(2), tempeSchnY2(2)) Then
                    ptUmriss(1).ePx = tempeSchnX2(1)
                    ptUmriss(1).ePy = tempeSchnY2(1)
                Else
                    ptUmriss(1).ePx = tempeSchnX2(2)
                    ptUmriss(1).ePy = tempeSchnY2(2)
                End If

                '******************************************************************************
            Else
                ' When side 2 is straight, sides 2 to I-1 before the longitudinal side are tried.
                ' For an arc side 1, each J overwrites the end point and sets eRad to rad1, so the
                ' last side tried decides. For a straight side 1, only side 2 is used because of
                ' the Exit For.
                For J = 2 To I - 1
                    '*****************************************************************************
                    If ptUmriss(1).sTyp <> "l" Then

                        Schnittkreislinie(ptUmriss(ptUmriss(J).yVorg).ePx, ptUmriss(ptUmriss(J).yVorg).ePy, _
                                          ptUmriss(J).ePx, ptUmriss(J).ePy, _
                                          (ptUmriss(1).eMpx), _
                                          (ptUmriss(1).eMpy), _
                                          rad1, _
                                          tempeSchnX2(1), tempeSchnY2(1), tempeSchnX2(2), tempeSchnY2(2))
                        If AbstandAnachB(ptUmriss(1).ePx, ptUmriss(1).ePy, tempeSchnX2(1), tempeSchnY2(1)) < AbstandAnachB(ptUmriss(1).ePx, ptUmriss(1).ePy, tempeSchnX2(2), tempeSchnY2(2)) Then
                            ptUmriss(1).ePx = tempeSchnX2(1)
                            ptUmriss(1).ePy = tempeSchnY2(1)
                        Else
                            ptUmriss(1).ePx = tempeSchnX2(2)
                            ptUmriss(1).ePy = tempeSchnY2(2)
                        End If
                        ptUmriss(1).eRad = rad1
                    Else
                        ' The offset line meets the line through side J in one point, which
                        ' becomes side 1's new end point.
                        Schnittlinielinie(lTKoord1.ax + eDeltaX, lTKoord1.ay + eDeltaY, _
                                          lTKoord1.ex + eDeltaX, lTKoord1.ey + eDeltaY, _
                                          ptUmriss(ptUmriss(J).yVorg).ePx, ptUmriss(ptUmriss(J).yVorg).ePy, _
                                          ptUmriss(J).ePx, ptUmriss(J).ePy, _
                                          tempeSchnX2(1), tempeSchnY2(1))

                        ptUmriss(1).ePx = tempeSchnX2(1)
                        ptUmriss(1).ePy = tempeSchnY2(1)
                        Exit For
                    End If
                Next
            End If

            lTKoord3.ax = ptUmriss(1).ePx
            lTKoord3.ay = ptUmriss(1).ePy
            lTKoord3.ex = ptUmriss(2).ePx
            lTKoord3.ey = ptUmriss(2).ePy
            ' If the segment from side 1 to side 2 now points the other way, side 2 has been
            ' overrun. It is removed by shifting every later side down one place, and courses are
            ' recomputed in non-pixel units (pbLinks2 = False). The pass repeats until no reversal
            ' occurs.
            If Richtungumgekehrt(lTKoord2, lTKoord3) = True Then
                pbSchritt2 = True
                For J = 2 To piAnz - 1
                    ptUmriss(J) = ptUmriss(J + 1).Clone()
                Next
                piAnz = piAnz - 1
                'Vorgänger-Kurs in allen Seiten neu berechnen
                pbLinks2 = False
                Call UMRI_ALLG_VorgKurs(pbLinks2, piAnz, ptUmriss)
            End If
        Loop Until pbSchritt2 = False

        '==========================================================================================
        '  Koppelkante rechts auf letzte Seite verschieben
        '  richtige seite suchen
        '==========================================================================================
        Do

            pbSchritt2 = False
            lTKoord2.ax = ptUmriss(piAnz - 1).ePx
            lTKoord2.ay = ptUmriss(piAnz - 1).ePy
            lTKoord2.ex = ptUmriss(piAnz).ePx
            lTKoord2.ey = ptUmriss(piAnz).ePy

            ' When the last side is an arc, it is intersected with the shifted side 1, and the
            ' point nearer to the last side's current end point is taken.
            If ptUmriss(piAnz).sTyp <> "l" Then
                If ptUmriss(1).sTyp <> "l" Then
                    Schnittkreiskreis(ptUmriss(1).eMpx, ptUmriss(1).eMpy, rad1, _
                                      ptUmriss(piAnz).eMpx, ptUmriss(piAnz).eMpy, ptUmriss(piAnz).eRad, _
                                      tempeSchnX2(1), tempeSchnY2(1), tempeSchnX2(2), tempeSchnY2(2))
                Else
                    Schnittkreislinie(lTKoord1.ax + eDeltaX, lTKoord1.ay + eDeltaY, lTKoord1.ex + eDeltaX, lTKoord1.ey + eDeltaY, _
                                      ptUmriss(piAnz).eMpx, _
                                      ptUmriss(piAnz).eMpy, _
                                      ptUmriss(piAnz).eRad, _
                                      tempeSchnX2(1), tempeSchnY2(1), tempeSchnX2(2), tempeSchnY2(2))
                End If
                If AbstandAnachB(ptUmriss(piAnz).ePx, ptUmriss(piAnz).ePy, tempeSchnX2(1), tempeSchnY2(1)) < AbstandAnachB(ptUmriss(piAnz).ePx, ptUmriss(piAnz).ePy, tempeSchnX2(2), tempeSchnY2(2)) Then
                    ptUmriss(piAnz).ePx = tempeSchnX2(1)
                    ptUmriss(piAnz).ePy = tempeSchnY2(1)
                Else
                    ptUmriss(piAnz).ePx = tempeSchnX2(2)
                    ptUmriss(piAnz).ePy = tempeSchnY2(2)
                End If

                '******************************************************************************
            Else
                ' When the last side is straight, sides piAnz down to I+1 are tried. With an arc
                ' side 1, each J overwrites the last side's end point, so I+1 decides. With a
                ' straight side 1, only J = piAnz is used, and its own end point is set.
                For J = piAnz To I + 1 Step -1
                    '*****************************************************************************
                    If ptUmriss(1).sTyp <> "l" Then

                        Schnittkreislinie(ptUmriss(ptUmriss(J).yVorg).ePx, ptUmriss(ptUmriss(J).yVorg).ePy, ptUmriss(J).ePx, ptUmriss(J).ePy, _
                                          (ptUmriss(1).eMpx), _
                                          (ptUmriss(1).eMpy), _
                                          rad1, _
                                          tempeSchnX2(1), tempeSchnY2(1), tempeSchnX2(2), tempeSchnY2(2))
                        If AbstandAnachB(ptUmriss(piAnz).ePx, ptUmriss(piAnz).ePy, tempeSchnX2(1), tempeSchnY2(1)) < AbstandAnachB(ptUmriss(piAnz).ePx, ptUmriss(piAnz).ePy, tempeSchnX2(2), tempeSchnY2(2)) Then
                            ptUmriss(piAnz).ePx = tempeSchnX2(1)
                            ptUmriss(piAnz).ePy = tempeSchnY2(1)
                        Else
                            ptUmriss(piAnz).ePx = tempeSchnX2(2)
                            ptUmriss(piAnz).ePy = tempeSchnY2(2)
                        End If

                    Else
                        Schnittlinielinie(lTKoord1.ax + eDeltaX, lTKoord1.ay + eDeltaY, lTKoord1.ex + eDeltaX, lTKoord1.ey + eDeltaY, ptUmriss(ptUmriss(J).yVorg).ePx, ptUmriss(ptUmriss(J).yVorg).ePy, ptUmriss(J).ePx, ptUmriss(J).ePy, tempeSchnX2(1), tempeSchnY2(1))
                        ptUmriss(J).ePx = tempeSchnX2(1)
                        ptUmriss(J).ePy = tempeSchnY2(1)
                        Exit For
                    End If
                Next
            End If

            lTKoord3.ax = ptUmriss(piAnz - 1).ePx
            lTKoord3.ay = ptUmriss(piAnz - 1).ePy
            lTKoord3.ex = ptUmriss(piAnz).ePx
            lTKoord3.ey = ptUmriss(piAnz).ePy

            ' A reversal drops the last side just by lowering piAnz. The array keeps its size, and
            ' the old entry stays beyond piAnz.
            If Richtungumgekehrt(lTKoord2, lTKoord3) = True Then
                pbSchritt2 = True
                piAnz = piAnz - 1
                'Vorgänger-Kurs in allen Seiten neu berechnen
                pbLinks2 = False
                Call UMRI_ALLG_VorgKurs(pbLinks2, piAnz, ptUmriss)
            End If
        Loop Until pbSchritt2 = False

        csFehlerzeile = Level
    End Sub
    ''' <summary>
    ''' Offsets the line of the longitudinal side piIdxR by peEinstKoppl and clips the outline to
    ''' it. Side 2, or the first straight side before piIdxR that the offset line actually crosses,
    ''' gets a new end point, and so does side piIdxR. Sides passed over on the way are flagged in
    ''' pbSperre for UMRI_ALLG_Straffen. piIdxR = 0, the result when no longitudinal side exists,
    ''' returns without changes.
    ''' </summary>
    Public Sub UMRI_ALLG_RechtsAusKopplung(ByRef piIdxR As Int16, ByRef pbSperre() As Boolean, ByRef peEinstKoppl As Single, ByRef piAnz As Int16, ByRef ptUmriss() As UmrissSeite)

        Dim Level As Int32 = csFehlerzeile
        csFehlerzeile = (klModulID + 16)

        Dim I As Int16
        Dim pbRechts1(2) As Boolean
        Dim lTKoord1 As New echtkoord()
        Dim eDeltaX As Single, eDeltaY As Single
        Dim eSchnX(2) As Single, eSchnY(2) As Single

        If piIdxR = 0 Then
            csFehlerzeile = Level
            Exit Sub
        End If

        lTKoord1.ax = ptUmriss(ptUmriss(piIdxR).yVorg).ePx
        lTKoord1.ay = ptUmriss(ptUmriss(piIdxR).yVorg).ePy
        lTKoord1.ex = ptUmriss(piIdxR).ePx
        lTKoord1.ey = ptUmriss(piIdxR).ePy

        ' The offset is applied by adding (eDeltaX, eDeltaY) to both chord points of side piIdxR
        ' in every intersection below.
        ParallelPunkt(ptUmriss(piIdxR).sKurs, lTKoord1, peEinstKoppl, eDeltaX, eDeltaY)

        '==========================================================================================
        '  Koppelkante rechts auf letzte Seite verschieben
        '  richtige seite suchen
        '==========================================================================================

        '=== BOGEN ==============================================================================
        If ptUmriss(2).sTyp <> "l" Then

            ' When side 2 is an arc, each of the two circle-line intersections is tested for lying
            ' on the arc from side 1's end to side 2's end. If both lie on it, the one nearer the
            ' start of piIdxR's chord is taken; if only the first does, the first is taken;
            ' otherwise the second is taken without a further check.
            Schnittkreislinie(lTKoord1.ax + eDeltaX, lTKoord1.ay + eDeltaY, lTKoord1.ex + eDeltaX, lTKoord1.ey + eDeltaY,
                                      (ptUmriss(2).eMpx),
                                      (ptUmriss(2).eMpy),
                                      (ptUmriss(2).eRad), _
                                      eSchnX(1), eSchnY(1), eSchnX(2), eSchnY(2))

            If PunktinBogenNeu("O", ptUmriss(2).sTyp,
                               ptUmriss(2).eMpx, ptUmriss(2).eMpy,
                               ptUmriss(1).ePx, ptUmriss(1).ePy,
                               ptUmriss(2).ePx, ptUmriss(2).ePy,
                               eSchnX(1), eSchnY(1)) = True Then
                pbRechts1(1) = True
            End If

            If PunktinBogenNeu("O", ptUmriss(2).sTyp,
                               ptUmriss(2).eMpx, ptUmriss(2).eMpy,
                               ptUmriss(1).ePx, ptUmriss(1).ePy,
                               ptUmriss(2).ePx, ptUmriss(2).ePy,
                               eSchnX(2), eSchnY(2)) = True Then
                pbRechts1(2) = True
            End If
            'Hat der Bogen zwei Schnittpunkte mit der Linie?
            If pbRechts1(1) = True And pbRechts1(2) = True Then
                'Wenn ja, dann den dichteren Schnittpunkt verwenden
                If AbstandAnachB(lTKoord1.ax, lTKoord1.ay, eSchnX(1), eSchnY(1)) < AbstandAnachB(lTKoord1.ax, lTKoord1.ay, eSchnX(2), eSchnY(2)) Then
                    ptUmriss(2).ePx = eSchnX(1)
                    ptUmriss(2).ePy = eSchnY(1)
                Else
                    ptUmriss(2).ePx = eSchnX(2)
                    ptUmriss(2).ePy = eSchnY(2)
                End If
            ElseIf pbRechts1(1) = True Then
                ptUmriss(2).ePx = eSchnX(1)
                ptUmriss(2).ePy = eSchnY(1)
            Else
                ptUmriss(2).ePx = eSchnX(2)
                ptUmriss(2).ePy = eSchnY(2)
            End If

        Else
            '=== GERADE ==========================================================================
            '  jetzt lotst die bottom line auf rechte seite
            For I = piIdxR - 1 To 2 Step -1
                ' When side 2 is straight, the loop walks back from piIdxR-1 to 2 and uses the
                ' first side whose segment contains the intersection, flagging each side missed on
                ' the way. For example, with piIdxR = 5 and a hit on side 3, side 4 is flagged and
                ' side 3 gets the new end point. With no hit, every side from piIdxR-1 to 2 is
                ' flagged and no end point moves.
                Schnittlinielinie(lTKoord1.ax + eDeltaX, lTKoord1.ay + eDeltaY, lTKoord1.ex + eDeltaX, lTKoord1.ey + eDeltaY,
                                  ptUmriss(ptUmriss(I).yVorg).ePx, ptUmriss(ptUmriss(I).yVorg).ePy,
                                  ptUmriss(I).ePx, ptUmriss(I).ePy,
                                  eSchnX(1), eSchnY(1))

                If PunktinStrecke(ptUmriss(ptUmriss(I).yVorg).ePx, ptUmriss(ptUmriss(I).yVorg).ePy,
                                  ptUmriss(I).ePx, ptUmriss(I).ePy,
                                  eSchnX(1), eSchnY(1)) = True Then
                    ptUmriss(I).ePx = eSchnX(1)
                    ptUmriss(I).ePy = eSchnY(1)
                    Exit For
                Else
                    pbSperre(I) = True
                End If
            Next
            '=== GERADE ==========================================================================
        End If

        '=== LETZTE SEITE BOGEN? ==============================================================================
        If ptUmriss(piAnz).sTyp <> "l" Then
            ' When the last side is an arc, the first intersection becomes piIdxR's new end point
            ' if it lies on the arc from side piAnz-1's end to side piAnz's end. Otherwise the
            ' second intersection is used without a check.
            Schnittkreislinie(lTKoord1.ax + eDeltaX, lTKoord1.ay + eDeltaY, lTKoord1.ex + eDeltaX, lTKoord1.ey + eDeltaY, _
                              (ptUmriss(piAnz).eMpx), _
                              (ptUmriss(piAnz).eMpy), _
                              (ptUmriss(piAnz).eRad), _
                              eSchnX(1), eSchnY(1), eSchnX(2), eSchnY(2))

            If PunktinBogenNeu("O", ptUmriss(piAnz).sTyp,
            ptUmriss(piAnz).eMpx, ptUmriss(piAnz).eMpy,
            ptUmriss(piAnz - 1).ePx, ptUmriss(piAnz - 1).ePy,
            ptUmriss(piAnz).ePx, ptUmriss(piAnz).ePy,
            eSchnX(1), eSchnY(1)) = True Then

                ptUmriss(piIdxR).ePx = eSchnX(1)
                ptUmriss(piIdxR).ePy = eSchnY(1)
            Else

                ptUmriss(piIdxR).ePx = eSchnX(2)
                ptUmriss(piIdxR).ePy = eSchnY(2)
            End If
        Else
            '=== LETZTE SEITE GERADE? ==============================================================================
            '  jetzt lotst die bottom line auf rechte seite
            For I = piIdxR + 1 To piAnz
                ' When the last side is straight, the loop walks forward from piIdxR+1 to piAnz.
                ' The first side whose segment contains the intersection gives piIdxR's new end
                ' point, and sides missed before it are flagged. With no hit, piIdxR keeps its end
                ' point and all of those sides are flagged.
                Schnittlinielinie(lTKoord1.ax + eDeltaX, lTKoord1.ay + eDeltaY, lTKoord1.ex + eDeltaX, lTKoord1.ey + eDeltaY,
                                  ptUmriss(ptUmriss(I).yVorg).ePx, ptUmriss(ptUmriss(I).yVorg).ePy,
                                  ptUmriss(I).ePx, ptUmriss(I).ePy,
                                  eSchnX(1), eSchnY(1))

                If PunktinStrecke(ptUmriss(ptUmriss(I).yVorg).ePx, ptUmriss(ptUmriss(I).yVorg).ePy,
                                  ptUmriss(I).ePx, ptUmriss(I).ePy,
                                  eSchnX(1), eSchnY(1)) = True Then
                    ptUmriss(piIdxR).ePx = eSchnX(1)
                    ptUmriss(piIdxR).ePy = eSchnY(1)
                    Exit For
                Else
                    pbSperre(I) = True
                End If
            Next
        End If

        csFehlerzeile = Level
    End Sub
    ''' <summary>
    ''' Compacts the outline by dropping each side flagged in pbSperre while keeping the order. The
    ''' write index A never runs ahead of I, so copying in place never overwrites a side that is
    ''' still unread. For example, piAnz = 5 with side 3 flagged leaves sides 1, 2, 4, 5 as 1 to 4
    ''' and piAnz = 4. pbSperre is not cleared, and yVorg/sKurs are not recomputed here.
    ''' </summary>
    Public Sub UMRI_ALLG_Straffen(ByRef pbSperre() As Boolean, ByRef piAnz As Int16, ByRef ptUmriss() As UmrissSeite)

        Dim Level As Int32 = csFehlerzeile
        csFehlerzeile = (klModulID + 18)

        Dim A As Int16 = 0
        For I As Int16 = 1 To piAnz
            If Not pbSperre(I) Then
                A = A + 1
                ptUmriss(A) = ptUmriss(I).Clone()
            End If
        Next
        piAnz = A

        csFehlerzeile = Level
    End Sub

    '***************************************************************************************************
    ' Declaration Section: cserf49
    '***************************************************************************************************
    Public Sub Pic_Minmax_Zugabe(ByRef piDurchlauf As Int16, ByRef ptMinmax As echtkoord, ByRef BS0z As Tzaehler, ByRef BS0aufdf() As Int16, ByRef BS0aufd() As Taufdopplung, ByRef BS0zusaufd() As Taufdopplung, ByRef BS0iverb() As Tiverbindung, ByRef BS0zkverb() As Tzkverbindung, ByRef BS0kz As Tkpzaehler, ByRef BS0koppueb() As Tkopplungueberblick, ByRef BS0koppteil() As Tkopplungteil, ByRef BS0koppkoord() As Tkopplungkoordinaten, Optional ByRef pbNurElement As Boolean = False)

        ' Widens the bounding box ptMinmax (ax/ay are minima, ex/ey maxima), and each step only
        ' pushes a bound outward. The order is: element allowances from BS1bldupd (aluminium,
        ' plastics and AluPlus only), an early return if pbNurElement is set, coupling edges,
        ' connectors, and on pass 1 the roller shutter box or an add-on foreign roller shutter.
        Dim Level As Int32 = csFehlerzeile
        csFehlerzeile = (klModulID + 20)

        Dim I As Int16, ZAntei As Single, iKopplPtr As Int16, iVerbPtr As Int16, iKoppRK As Int16
        Dim II As Int16
        Dim iAnzBereiche As Int16
        Dim iAnzKasten As Int16
        Dim Imerk As Int16
        Dim ix(2) As Int16
        Dim s As String = String.Empty
        Dim ezw As Double

        Dim eMinX As Single

        Dim eMaxX As Single

        ' The incoming X extents are kept so that the foreign roller shutter allowances at the end
        ' are measured from the box as passed in, not from the box already widened by the steps in
        ' between.
        eMinX = ptMinmax.ax
        eMaxX = ptMinmax.ex

        'spaeter
        If (CSaftmerk.material.IsWoodOrWoodAluminum = True And piDurchlauf = 1) Then
            ' fuer Holzfenster und Verbundbilder bei Darstellung Zusammenbau
            ' KEINE Zugabe berücksichtigen
        End If

        'Jetzt erst Zugabe berücksichtigen
        If CSaftmerk.material.IsAluminumOrPlasticsOrAluPlus Then

            '*** Bildseiten für Zugabeberechnung prüfen ***
            For I = 1 To BS1z.rahmupd
                '   Ermittlung der Zugabemasse
                If ((Asc_C(BS1bldupd(I).chbyte) And 1) > 0) And BS1bldupd(I).breite > 0 Then
                    ' Only entries with bit 1 of chbyte set and a positive width carry an
                    ' allowance. idnr1 points at the element, the character code of idnr2 selects
                    ' the end (1 = start point, any other value = end point), and breite is the
                    ' allowance.
                    iKopplPtr = BS1bldupd(I).idnr1
                    iKoppRK = Asc_C(BS1bldupd(I).idnr2)
                    ZAntei = BS1bldupd(I).breite

                    'Zugabe immer berücksichtigen, auch bei Aluplus
                    If (BS1bldupd(I).typ = "S") Then
                        ' Type S pointers above 2000 or 1000 refer to profile entries, which
                        ' Pic_Minmax_Zugabe_PR handles once the offset is removed. In the 1000
                        ' range the end is swapped by 3 - iKoppRK, so pointer 1005 with end 1
                        ' becomes profile 5 at end 2.
                        If ((iKopplPtr > 2000)) Then     'Für PR immer bestimmte mittig
                            iKopplPtr = iKopplPtr - 2000
                            Call Pic_Minmax_Zugabe_PR(iKopplPtr, iKoppRK, ZAntei, ptMinmax)
                        ElseIf (iKopplPtr > 1000) Then    'Für PR immer bestimmte mittig
                            iKopplPtr = iKopplPtr - 1000
                            Call Pic_Minmax_Zugabe_PR(iKopplPtr, 3 - iKoppRK, ZAntei, ptMinmax)
                        Else
                            Dim peZugabeX As Single
                            Dim peZugabeY As Single
                            ' The allowance is split by the element's course: "1"/"5" put all of
                            ' it on Y, "3"/"7" all on X, and other courses split it by the angle
                            ' of the outer line, ezw = atan(|dy|/|dx|) in degrees. For example, a
                            ' 45 degree line with allowance 10 gives about 7.07 on each axis.
                            Select Case (BS1zwbld(iKopplPtr).kurs)
                                Case "1", "5"
                                    peZugabeX = 0.0
                                    peZugabeY = ZAntei
                                Case "3", "7"
                                    peZugabeX = ZAntei
                                    peZugabeY = 0.0
                                Case Else
                                    ezw = System.Math.Atan(Math.Abs((BS1zwbld(iKopplPtr).aussen.ay) - (BS1zwbld(iKopplPtr).aussen.ey)) / Math.Abs((BS1zwbld(iKopplPtr).aussen.ax) - (BS1zwbld(iKopplPtr).aussen.ex))) * 180 / Pi
                                    peZugabeX = ZAntei * Math.Cos(ezw * Pi / 180)
                                    peZugabeY = ZAntei * Math.Sin(ezw * Pi / 180)
                            End Select
                            ' At the start point (end 1), courses "1" to "4" push the X minimum
                            ' and courses "0" to "3" the Y minimum outward; all other courses push
                            ' the maximum instead. The end-point branch below uses the opposite
                            ' sides for the same course groups.
                            If iKoppRK = 1 Then
                                Select Case BS1zwbld(iKopplPtr).kurs
                                    Case "1", "2", "3", "4"
                                        If (BS1zwbld(iKopplPtr).aussen.ax - peZugabeX) < ptMinmax.ax Then
                                            ptMinmax.ax = (BS1zwbld(iKopplPtr).aussen.ax - peZugabeX)
                                        End If
                                    Case Else
                                        If (BS1zwbld(iKopplPtr).aussen.ax + peZugabeX) > ptMinmax.ex Then
                                            ptMinmax.ex = (BS1zwbld(iKopplPtr).aussen.ax + peZugabeX)
                                        End If
                                End Select
                                Select Case BS1zwbld(iKopplPtr).kurs
                                    Case "0", "1", "2", "3"
                                        If (BS1zwbld(iKopplPtr).aussen.ay - peZugabeY) < ptMinmax.ay Then
                                            ptMinmax.ay = (BS1zwbld(iKopplPtr).aussen.ay - peZugabeY)
                                        End If
                                    Case Else
                                        If (BS1zwbld(iKopplPtr).aussen.ay + peZugabeY) > ptMinmax.ey Then
                                            ptMinmax.ey = (BS1zwbld(iKopplPtr).aussen.ay + peZugabeY)
                                        End If
                                End Select
                            Else
                                Select Case BS1zwbld(iKopplPtr).kurs
                                    Case "1", "2", "3", "4"
                                        If (BS1zwbld(iKopplPtr).aussen.ex + peZugabeX) > ptMinmax.ex Then
                                            ptMinmax.ex = (BS1zwbld(iKopplPtr).aussen.ex + peZugabeX)
                                        End If
                                    Case Else
                                        If (BS1zwbld(iKopplPtr).aussen.ex - peZugabeX) < ptMinmax.ax Then
                                            ptMinmax.ax = (BS1zwbld(iKopplPtr).aussen.ex - peZugabeX)
                                        End If
                                End Select
                                Select Case (BS1zwbld(iKopplPtr).kurs)
                                    Case "0", "1", "2", "3"
                                        If (BS1zwbld(iKopplPtr).aussen.ey + peZugabeY) > ptMinmax.ey Then
                                            ptMinmax.ey = (BS1zwbld(iKopplPtr).aussen.ey + peZugabeY)
                                        End If
                                    Case Else
                                        If (BS1zwbld(iKopplPtr).aussen.ey - peZugabeY) < ptMinmax.ay Then
                                            ptMinmax.ay = (BS1zwbld(iKopplPtr).aussen.ey - peZugabeY)
                                        End If
                                End Select
                            End If
                        End If
                    End If
                    ' Type R entries go straight to Pic_Minmax_Zugabe_PR with the unaltered
                    ' pointer and end.
                    If BS1bldupd(I).typ = "R" Then
                        Call Pic_Minmax_Zugabe_PR(iKopplPtr, iKoppRK, ZAntei, ptMinmax)
                    End If
                End If
            Next I
        End If

        ' pbNurElement stops after the element allowances. For materials that skip the block
        ' above, the box comes back unchanged.
        If pbNurElement = True Then
            csFehlerzeile = Level
            Exit Sub
        End If

        '***** Koppelkanten berücksichtigen *****
        For I = 1 To BS0kz.kpu
            ' Only couplings with more than two parts are used, and of those only parts tptr + 1
            ' to tptr + anzt - 2; anzt = 4 with tptr = 10 gives parts 11 and 12. For each part
            ' with a coordinate pointer, both its left and right coordinate pairs widen each bound
            ' separately.
            If BS0koppueb(I).anzt > 2 Then
                For II = BS0koppueb(I).tptr + 1 To BS0koppueb(I).tptr + BS0koppueb(I).anzt - 2
                    If BS0koppteil(II).kptr > 0 Then
                        If BS0koppkoord(BS0koppteil(II).kptr).lkoord.ax < ptMinmax.ax Then
                            ptMinmax.ax = BS0koppkoord(BS0koppteil(II).kptr).lkoord.ax
                        End If
                        If BS0koppkoord(BS0koppteil(II).kptr).lkoord.ex > ptMinmax.ex Then
                            ptMinmax.ex = BS0koppkoord(BS0koppteil(II).kptr).lkoord.ex
                        End If
                        If BS0koppkoord(BS0koppteil(II).kptr).lkoord.ay < ptMinmax.ay Then
                            ptMinmax.ay = BS0koppkoord(BS0koppteil(II).kptr).lkoord.ay
                        End If
                        If BS0koppkoord(BS0koppteil(II).kptr).lkoord.ey > ptMinmax.ey Then
                            ptMinmax.ey = BS0koppkoord(BS0koppteil(II).kptr).lkoord.ey
                        End If

                        If BS0koppkoord(BS0koppteil(II).kptr).rkoord.ax < ptMinmax.ax Then
                            ptMinmax.ax = BS0koppkoord(BS0koppteil(II).kptr).rkoord.ax
                        End If
                        If BS0koppkoord(BS0koppteil(II).kptr).rkoord.ex > ptMinmax.ex Then
                            ptMinmax.ex = BS0koppkoord(BS0koppteil(II).kptr).rkoord.ex
                        End If
                        If BS0koppkoord(BS0koppteil(II).kptr).rkoord.ay < ptMinmax.ay Then
                            ptMinmax.ay = BS0koppkoord(BS0koppteil(II).kptr).rkoord.ay
                        End If
                        If BS0koppkoord(BS0koppteil(II).kptr).rkoord.ey > ptMinmax.ey Then
                            ptMinmax.ey = BS0koppkoord(BS0koppteil(II).kptr).rkoord.ey
                        End If

                    End If
                Next II
            End If
        Next I

        ' Bit masks per connector end: 1 for end 1 and 128 for end 2. A set bit in kz excludes
        ' that end.
        ix(1) = 1
        ix(2) = 128
        '***** Verbinder berücksichtigen *****
        For I = 1 To BS0z.aufdf
            'auch Warnungen zwischen den Artikeln berücksichtigen!
            If BS0aufdf(I) > 0 AndAlso ((Asc_C(BS0aufd(BS0aufdf(I)).kz) And 8) = 0) AndAlso BS0aufd(BS0aufdf(I)).bGeteilt = False Then
                For Imerk = 1 To 2
                    If (Asc_C(BS0aufd(BS0aufdf(I)).kz) And ix(Imerk)) = 0 Then
                        iVerbPtr = BS0aufd(BS0aufdf(I)).vbptr(Imerk)
                        Call Pic_Minmax_Zugabe_Iverb(ptMinmax, iVerbPtr, BS0iverb)
                    End If
                Next Imerk
            End If
        Next I
        For I = 1 To BS0z.iAufdZus
            If BS0zusaufd(I).bGeteilt = False Then
                For Imerk = 1 To 2
                    ' Records in the additional list also need iEckNr of that end to be 0.
                    If BS0zusaufd(I).iEckNr(Imerk) = 0 And (Asc_C(BS0zusaufd(I).kz) And ix(Imerk)) = 0 Then
                        iVerbPtr = BS0zusaufd(I).vbptr(Imerk)
                        Call Pic_Minmax_Zugabe_Iverb(ptMinmax, iVerbPtr, BS0iverb)
                    End If
                Next
            End If
        Next

        If piDurchlauf = 1 Then
            ' The roller shutter box applies only on pass 1, with one of the two roller shutter
            ' licence flags, bit 4 of merkmal5 and a roller shutter system set. The foreign roller
            ' shutter branch is the ElseIf of this whole test, so it is considered only when these
            ' conditions fail.
            If (Telbetra.Framework.Singleton(Of LicenseData).Instance.RollerShutterDetailProfile Or Telbetra.Framework.Singleton(Of LicenseData).Instance.RollerShutter) And (Asc_C(CSaftmerk.merkmal5) And 4) = 4 And CSaftmerk.iPtrRolladensystem > 0 Then
                If BSrollallg(1).iPtrKasten > 0 AndAlso erf801.MBRO_KastenDarstellen() Then
                    Dim iSort(1) As Int16
                    Dim tKastenbereich(1) As Kastenbereich
                    Initialize(tKastenbereich)
                    'Sortierung: Laufschienen oder gesamtes Fenster
                    ' links bis rechts sortiert (0 bis 1)
                    Call erf804.MBRO_SortierungRolladenbereiche(iAnzBereiche, iSort)

                    Dim pbKompletteProfil As Boolean = False
                    Call erf804.MBRO_bestimmeKastenbereiche(iAnzBereiche, iSort, iAnzKasten, tKastenbereich, BS1prs, pbKompletteProfil)

                    'Kastenberücksichtigung
                    If (Asc_C(tKastenbereich(1).sKz) And 1) = 1 Then
                        ' If the first box area has bit 1 in sKz, the left bound is its window X
                        ' minus the left box correction. If the last box area (iAnzKasten) has bit
                        ' 2, the right bound is its window X plus the right correction. For
                        ' example, eFensterX(1) = 0 with eKastenKorr(1) = 25 gives -25, used only
                        ' if it lies below ax.
                        ezw = tKastenbereich(1).eFensterX(1) - BSrollallg(1).eKastenKorr(1)
                        If ezw < ptMinmax.ax Then
                            ptMinmax.ax = CSng(ezw)
                        End If
                    End If
                    If (Asc_C(tKastenbereich(iAnzKasten).sKz) And 2) = 2 Then
                        ezw = tKastenbereich(iAnzKasten).eFensterX(2) + BSrollallg(1).eKastenKorr(2)
                        If ezw > ptMinmax.ex Then
                            ptMinmax.ex = CSng(ezw)
                        End If
                    End If

                End If
            ElseIf gtFremdRol.bAktiv Then

                If gtFremdRol.bAufsatz = True Then
                    If gtFremdRol.eZugabeLinks > 0 Then
                        ' An add-on foreign roller shutter extends the box left and right by its
                        ' positive allowances, measured from the incoming extents: eMinX = 0 with
                        ' eZugabeLinks = 30 gives -30.
                        ezw = eMinX - gtFremdRol.eZugabeLinks
                        If ezw < ptMinmax.ax Then
                            ptMinmax.ax = ezw
                        End If
                    End If
                    If gtFremdRol.eZugabeRechts > 0 Then
                        ezw = eMaxX + gtFremdRol.eZugabeRechts
                        If ezw > ptMinmax.ex Then
                            ptMinmax.ex = ezw
                        End If
                    End If
                End If
            End If
        End If

        csFehlerzeile = Level
    End Sub

    '***************************************************************************************************
    '  Public Sub Pic_Minmax_Zugabe_Iverb
    '***************************************************************************************************
    Public Sub Pic_Minmax_Zugabe_Iverb(ByRef ptMinmax As echtkoord, ByRef piVerbPtr As Int16, ByRef BS0iverb() As Tiverbindung)

        ' Both points of connector piVerbPtr widen each bound independently. A pointer of 0 or
        ' less leaves the box unchanged.
        Dim Level As Int32 = csFehlerzeile
        csFehlerzeile = (klModulID + 22)

        If piVerbPtr > 0 Then
            Dim Imerk As Int16
            For Imerk = 1 To 2
                If BS0iverb(piVerbPtr).x(Imerk) < ptMinmax.ax Then
                    ptMinmax.ax = BS0iverb(piVerbPtr).x(Imerk)
                End If
                If BS0iverb(piVerbPtr).x(Imerk) > ptMinmax.ex Then
                    ptMinmax.ex = BS0iverb(piVerbPtr).x(Imerk)
                End If
                If BS0iverb(piVerbPtr).y(Imerk) < ptMinmax.ay Then
                    ptMinmax.ay = BS0iverb(piVerbPtr).y(Imerk)
                End If
                If BS0iverb(piVerbPtr).y(Imerk) > ptMinmax.ey Then
                    ptMinmax.ey = BS0iverb(piVerbPtr).y(Imerk)
                End If
            Next
        End If

        csFehlerzeile = Level
    End Sub

    '**************************************************************************************************
    ' cserf20.bas
    '**************************************************************************************************
    Public Sub Pic_Minmax_Zugabe_PR(ByVal piIdx As Int32, ByVal piLage As Int32, ByVal peZugabe As Double, ByVal ptMinmax As echtkoord)

        ' Widens the box by an allowance at one end of profile piIdx. The course of the profile
        ' line splits the allowance: "1" puts all of it on Y, "3" all on X, and any other course
        ' splits it by the line's angle, as in Pic_Minmax_Zugabe.
        Dim Level As Int32 = csFehlerzeile
        csFehlerzeile = (klModulID + 24)

        Dim ezw As Double
        Dim zugy As Single
        Dim zugx As Single

        Dim s As String = String.Empty
        s = Richtung(BS1prs(piIdx).koord.ax, BS1prs(piIdx).koord.ay, BS1prs(piIdx).koord.ex, BS1prs(piIdx).koord.ey)

        Select Case s
            Case "1"
                zugx = 0
                zugy = peZugabe
            Case "3"
                zugx = peZugabe
                zugy = 0
            Case Else
                ezw = Atan(Abs((BS1prs(piIdx).koord.ay) - (BS1prs(piIdx).koord.ey)) / Abs((BS1prs(piIdx).koord.ax) - (BS1prs(piIdx).koord.ex))) * 180 / Pi
                zugx = peZugabe * Cos(ezw * Pi / 180)
                zugy = peZugabe * Sin(ezw * Pi / 180)
        End Select

        ' piLage 1 uses the start point and pushes the X minimum out; any other value uses the end
        ' point and pushes the X maximum out. For course "4", the start point pushes the Y maximum
        ' and the end point the Y minimum; every other course does the reverse.
        If piLage = 1 Then 'Position von links
            If BS1prs(piIdx).koord.ax - zugx < ptMinmax.ax Then
                ptMinmax.ax = BS1prs(piIdx).koord.ax - zugx
            End If
            If s = "4" Then
                If BS1prs(piIdx).koord.ay + zugy > ptMinmax.ey Then
                    ptMinmax.ey = BS1prs(piIdx).koord.ay + zugy
                End If
            Else
                If BS1prs(piIdx).koord.ay - zugy < ptMinmax.ay Then
                    ptMinmax.ay = BS1prs(piIdx).koord.ay - zugy
                End If
            End If
        Else 'Position von rechts
            If BS1prs(piIdx).koord.ex + zugx > ptMinmax.ex Then
                ptMinmax.ex = BS1prs(piIdx).koord.ex + zugx
            End If
            If s = "4" Then
                If BS1prs(piIdx).koord.ey - zugy < ptMinmax.ay Then
                    ptMinmax.ay = BS1prs(piIdx).koord.ey - zugy
                End If
            Else
                If BS1prs(piIdx).koord.ey + zugy > ptMinmax.ey Then
                    ptMinmax.ey = BS1prs(piIdx).koord.ey + zugy
                End If
            End If
        End If

        csFehlerzeile = Level
    End Sub

    ''' <summary>
    ''' Applies allowances to the outline through the ALLG_koord calculation. Sides between side 1
    ''' and the longitudinal side get peZugabe(2), sides after it get peZugabe(1), and side 1 and
    ''' the longitudinal side get no allowance set here. The outline is then rebuilt from the
    ''' calculated end points, leaving out sides that the calculation marks with bit 1 in kz.
    ''' </summary>
    Public Sub UMRI_ZugabeBerechnen(ByRef peZugabe() As Single, ByRef piAnz As Int16, ByRef ptUmriss() As UmrissSeite, Optional ByVal peMinwert As Single = 1, Optional ByVal pbKeineMeldung As Boolean = False)

        Dim Level As Int32 = csFehlerzeile
        csFehlerzeile = (klModulID + 26)

        Dim A As Int16, B As Int16, wAnz As Int16, iBpt As Int16, W As Boolean
        '****PIX_EWZ_Berechnung_2: Berechnung eines Elementes zum Wert aus der Tabelle
        '*****Laufringemarkierung hier auch beachtet !!!!

        If peZugabe(1) > 0 Or peZugabe(2) > 0 Then                                                    '*****Spieltoleranz hier auch beachtet !!!!
            ' Nothing is recalculated unless one of the two allowances is positive. Otherwise wAnz
            ' stays 0, so the final check still reruns UMRI_ALLG_VorgKurs for any non-empty
            ' outline.
            wAnz = piAnz
            ' The output below takes each kept side from ptUmrissv, because ptUmriss itself is
            ' cleared with ReDim before it is rebuilt.
            Dim ptUmrissv() As UmrissSeite = AllgClassCopy(ptUmriss)
            ' A = 0 (no longitudinal side) makes the second test below true for every side, so all
            ' sides, side 1 included, get -peZugabe(1).
            A = UMRI_ALLG_IndexRechteSeite(piAnz, ptUmriss)

            Dim kfeld(wAnz) As koordinatenfeld
            Initialize(kfeld)

            For B = 1 To piAnz
                kfeld(B).typ = ptUmriss(B).sTyp
                kfeld(B).koord.ax = ptUmriss(ptUmriss(B).yVorg).ePx
                kfeld(B).koord.ay = ptUmriss(ptUmriss(B).yVorg).ePy
                kfeld(B).koord.ex = ptUmriss(B).ePx
                kfeld(B).koord.ey = ptUmriss(B).ePy
                kfeld(B).kurs = ptUmriss(B).sKurs
                '
                If B > 1 And B < A Then
                    kfeld(B).abzug = -peZugabe(2)
                ElseIf B > A Then                               '******Spieltoleranz mit Tabelle und Richtung (gf Fall 94/95)
                    kfeld(B).abzug = -peZugabe(1)
                End If

                ' Each arc gets a BSbogen slot from BOG_zeigerholen holding its centre and its
                ' radius minus abzug, which enlarges the radius by the allowance: 400 with
                ' peZugabe 5 becomes 405. kfeld.ptr links the slot to the side.
                If ptUmriss(B).sTyp <> "l" Then
                    iBpt = erfz15.BOG_zeigerholen(0) 'erfz15.bas
                    BSbogen(iBpt).mpx = ptUmriss(B).eMpx
                    BSbogen(iBpt).mpy = ptUmriss(B).eMpy
                    BSbogen(iBpt).radius = ptUmriss(B).eRad - kfeld(B).abzug
                    kfeld(B).ptr = iBpt
                End If
            Next

            ' ALLG_koordkorrektur, which receives peMinwert, runs only when ALLG_koord reports W =
            ' False. A non-zero xiFehlanz ends the routine before ptUmriss is touched, so the
            ' caller keeps the input outline and piAnz.
            ALLG_koord(wAnz, kfeld, False, pbKeineMeldung, W) 'erfz20.bas
            If W = False Then
                ALLG_koordkorrektur(wAnz, kfeld, peMinwert, False, pbKeineMeldung, W)
            End If
            If xiFehlanz > 0 Then
                csFehlerzeile = Level
                Exit Sub
            End If

            ' The outline is rebuilt from scratch. Sides whose kz has bit 1 set are left out, and
            ' every other side takes its data from ptUmrissv and its end point from the calculated
            ' berech end point.
            piAnz = 0
            ReDim ptUmriss(1)
            Initialize(ptUmriss)
            'AUSGABEUMRISS
            For B = 1 To wAnz
                If (Asc_C(kfeld(B).kz) And 1) = 0 Then
                    piAnz = piAnz + 1
                    ReDim Preserve ptUmriss(piAnz)
                    Initialize(ptUmriss)
                    ptUmriss(piAnz) = ptUmrissv(B)
                    ptUmriss(piAnz).ePx = kfeld(B).berech.ex
                    ptUmriss(piAnz).ePy = kfeld(B).berech.ey

                    ' The radius adjustment follows the arc type: outer arcs "a" shrink by the
                    ' allowance and other arcs grow, so 400 with abzug -5 becomes 395 for "a" and
                    ' 405 for "i".
                    If kfeld(B).typ <> "l" Then
                        If kfeld(B).typ = "a" Then      '**** da BOGEN !!!!
                            ptUmriss(piAnz).eRad = ptUmriss(piAnz).eRad + kfeld(B).abzug
                        Else
                            ptUmriss(piAnz).eRad = ptUmriss(piAnz).eRad - kfeld(B).abzug
                        End If
                    End If
                End If
                ' Every arc slot taken above is marked "F", including the slots of sides that were
                ' dropped.
                If kfeld(B).ptr > 0 Then        'evtl. von oben verschoben
                    BSbogen(kfeld(B).ptr).kz = "F"
                End If
            Next
        End If
        ' Courses and predecessors are recomputed only when the side count changed. If all sides
        ' survive, yVorg and sKurs stay as they were in ptUmrissv.
        If piAnz <> wAnz Then
            UMRI_ALLG_VorgKurs(False, piAnz, ptUmriss)
        End If
        csFehlerzeile = Level
    End Sub
End Module
