' Builds entries in the shared BSspr table from pairs of cut points (ptSchnitte) and the input
' record (SprossenEingabe). Each entry gets two sides seiteLiRe(1..2), each running from a start
' point to an end point. It also gets connection codes, arc entries in BSbogen and a type letter
' "l", "i" or "a". SPR_B_AufnehmenDurch records one entry from cuts 1 and 2.
' SPR_B_AufnehmenNichtDurch walks the cut pairs (index, index+1) and records each pair in one of
' two ways: directly when SPR_B_ohnekorrektur accepts it, or after SPR_B_Korrektur has moved the
' blocked side's points through SPR_B_Korrseiteholen, SPR_B_Korrektur_Okay and
' SPR_B_schnittekorrigieren. Both recording paths put each side's points in order, force typ(2) to
' equal typ(1), and end with SPR_B_seitentauschen; every routine saves csFehlerzeile on entry and
' restores it before leaving.
Imports Telbetra.Construction.Text
Imports Telbetra.Construction.Types

Public Module erf612
    Private Const klModul As Short = 6166
    ''' <summary>
    ''' Base for the csFehlerzeile codes: SPR_B_AufnehmenDurch uses klModulID + 2 = 6166002, and the
    ''' other routines write literal codes in the same 6166xxx range.
    ''' </summary>
    Private Const klModulID As Integer = 6166000


    ''' <summary>
    ''' Allocates one new BSspr entry (returned in sprnr) for a bar that crosses the field, taking
    ''' side start points from ptSchnitte(1) and end points from ptSchnitte(2). It may flip
    ''' eingabe.ezlage.stich between "L" and "R" as it decides the arc type, so the caller sees the
    ''' adjusted input.
    ''' </summary>
    Public Sub SPR_B_AufnehmenDurch(ByRef feldnr As Short, _
                                    ByRef ptKoord() As neukoord, _
                                    ByRef index As Short, _
                                    ByRef eingabe As SprossenEingabe, _
                                    ByRef ptSchnitte() As schnitte, _
                                    ByRef sprnr As Short, _
                                    Optional ByRef piLfdNrY As Short = 0)

        Dim alteroutine As Integer
        Dim c, wand, coRichtung, coSpiRichtung, coBogenPtr1, klpointer As Short
        Dim coLageFB1, coLageFB2, coFeldEinOderMehr As Boolean
        Dim einzig, coCheckShape, coCheckGerade, coGrRchts As Boolean
        Dim coSprVar As String = String.Empty
        ' Keeps ptKoord(1)'s line as it was given, before any swap, so Richtungumgekehrt can later
        ' tell whether the stored side 1 runs against the input direction.
        Dim coOrgPunkt As New echtkoord

        ' The previous error-line code is restored on the only exit at the end, so no early exit
        ' may be added without restoring it.
        alteroutine = csFehlerzeile
        csFehlerzeile = klModulID + 2

        'Sprossen aufnehmen
        If SPR_feldseitenanz(feldnr) = 1 Then
            ' True only when SPR_feldseitenanz reports exactly one side for the field; in that
            ' case the side-1 swap below flips stich only when the direction really reversed, and
            ' the type comes straight from stich.
            coFeldEinOderMehr = True
        End If
        sprnr = SPR_B_neuersprossenpointer(-1)

        ' Copies field by field into a New echtkoord, so the swaps below on BSspr do not touch
        ' this reference line.
        coOrgPunkt.ax = ptKoord(1).ax
        coOrgPunkt.ay = ptKoord(1).ay
        coOrgPunkt.ex = ptKoord(1).ex
        coOrgPunkt.ey = ptKoord(1).ey

        ' Both flag strings start from Chr(0), so the bits set below are the only ones present on
        ' a fresh entry.
        BSspr(sprnr).kz = StringTools.Chr(0)
        BSspr(sprnr).kztyp = StringTools.Chr(0)
        If piLfdNrY > 0 Then
            ' The bit value scales with piLfdNrY, for example 2 gives 32; 0 or a negative value
            ' sets nothing.
            ALLG_SetzeBit(BSspr(sprnr).kztyp, piLfdNrY * 16, 1)
        End If
        ' Bit test of eingabe.kz against the index value itself: index 1 tests bit 1 and index 2
        ' tests bit 2.
        If (Asc_C(eingabe.kz) And index) = index Then
            ALLG_SetzeBit(BSspr(sprnr).kz, 1, 1)
        End If
        If eingabe.typeingabe <> 500 Then
            ALLG_SetzeBit(BSspr(sprnr).kz, 2, 1)
        End If
        If (Asc_C(eingabe.kz) And 4) = 4 Then
            ALLG_SetzeBit(BSspr(sprnr).kz, 4, 1)
        End If
        BSspr(sprnr).ptrben = CSaftmerk.uniint
        ' The variant table depends on the material: SSHsprvar for wood or wood-aluminium,
        ' SSKsprvar otherwise. Its type value goes through CStr and then Val, so a non-numeric
        ' text gives bit value 0.
        If (CSaftmerk.material.IsWoodOrWoodAluminum) Then
            coSprVar = CStr(SSHsprvar(eingabe.variante(index)).typ)
        Else
            coSprVar = CStr(SSKsprvar(eingabe.variante(index)).sTyp)
        End If
        ALLG_SetzeBit(BSspr(sprnr).kztyp, CShort(StringTools.Val(coSprVar)), 1)
        If (index = 2 Or eingabe.typeingabe = 502) Then
            ALLG_SetzeBit(BSspr(sprnr).kztyp, 128, 1) 'Glastaste Innen
        End If
        If SPR_B_istglasteilend(eingabe.variante(index)) Then
            ALLG_SetzeBit(BSspr(sprnr).kz, 8, 1)
        End If
        If (Asc_C(BSsprfeld(feldnr).kz) And 4) = 4 Then
            ALLG_SetzeBit(BSspr(sprnr).kz, 32, 1)
        End If
        BSspr(sprnr).feldnr = BSsprfeld(feldnr).uf
        BSspr(sprnr).breite = eingabe.breite(index)
        BSspr(sprnr).eDicke = eingabe.eDicke(index)

        For c = 1 To 2
            BSspr(sprnr).typ(c) = ptKoord(1).typ
        Next
        ' For an arc, two separate BSbogen entries are taken, one per side. Both get the centre of
        ' ptKoord(1) but their own radius from ptKoord(c); a straight bar stores 0 in both
        ' pointers.
        If ptKoord(1).typ <> "l" Then
            For c = 1 To 2
                coBogenPtr1 = 0
                coBogenPtr1 = BOG_zeigerholen(coBogenPtr1)
                BSbogen(coBogenPtr1).mpx = ptKoord(1).mpx
                BSbogen(coBogenPtr1).mpy = ptKoord(1).mpy
                BSbogen(coBogenPtr1).radius = ptKoord(c).radius
                BSspr(sprnr).ptrbogen(c) = coBogenPtr1
            Next
        Else
            BSspr(sprnr).ptrbogen(1) = 0
            BSspr(sprnr).ptrbogen(2) = 0
        End If
        einzig = False
        For c = 1 To 2
            ' Coordinates are rounded to 3 decimals before any comparison, so the 0.1 tolerances
            ' below act on rounded values.
            BSspr(sprnr).seiteLiRe(c).ax = ALLG_Runden(ptSchnitte(1).seite(c).xs, 3)
            BSspr(sprnr).seiteLiRe(c).ay = ALLG_Runden(ptSchnitte(1).seite(c).ys, 3)
            BSspr(sprnr).seiteLiRe(c).ex = ALLG_Runden(ptSchnitte(2).seite(c).xs, 3)
            BSspr(sprnr).seiteLiRe(c).ey = ALLG_Runden(ptSchnitte(2).seite(c).ys, 3)

            'Verbindungen eintragen
            BSspr(sprnr).verbindung(c, 1) = ptSchnitte(1).seite(c).vb
            BSspr(sprnr).verbindung(c, 2) = ptSchnitte(2).seite(c).vb
            'Prüfen ob Wandungsanfang auch vorne und Wandungsende hinten liegen
            'wenn nicht wird ausgetauscht
            coCheckShape = BSspr(sprnr).seiteLiRe(c).ax - BSspr(sprnr).seiteLiRe(c).ex >= 0.1
            coCheckGerade = Math.Abs(BSspr(sprnr).seiteLiRe(c).ax - BSspr(sprnr).seiteLiRe(c).ex) < 0.1
            coGrRchts = 0.1 < BSspr(sprnr).seiteLiRe(c).ay - BSspr(sprnr).seiteLiRe(c).ey
            ' Puts the side in order so that the start has the smaller x. When x differs by less
            ' than 0.1, the start instead has the smaller y. Example: ax=500, ex=100 swaps;
            ' ax=200.05, ex=200, ay=900, ey=100 also swaps. The connection codes are swapped with
            ' the points so each code stays with its point.
            If coCheckShape Or (coCheckGerade And coGrRchts) Then
                Swap(BSspr(sprnr).seiteLiRe(c).ax, BSspr(sprnr).seiteLiRe(c).ex)
                Swap(BSspr(sprnr).seiteLiRe(c).ay, BSspr(sprnr).seiteLiRe(c).ey)
                Swap(BSspr(sprnr).verbindung(c, 1), BSspr(sprnr).verbindung(c, 2))
                ' Only side 1 can flip stich, and with several field sides it flips only when the
                ' swapped side really runs against coOrgPunkt.
                If c = 1 Then
                    If coFeldEinOderMehr = False OrElse _
                    Richtungumgekehrt(BSspr(sprnr).seiteLiRe(c), coOrgPunkt, 1.0!) Then
                        If eingabe.ezlage.stich = "L" Then
                            eingabe.ezlage.stich = "R"
                        ElseIf eingabe.ezlage.stich = "R" Then
                            eingabe.ezlage.stich = "L"
                        End If
                    End If
                End If
            End If
            ' coRichtung is the raw direction code, and coSpiRichtung is its GetDiagonal form;
            ' only the latter is stored as kurs.
            coRichtung = Richtung(BSspr(sprnr).seiteLiRe(c).ax, BSspr(sprnr).seiteLiRe(c).ay, _
                                BSspr(sprnr).seiteLiRe(c).ex, BSspr(sprnr).seiteLiRe(c).ey, 0)
            coSpiRichtung = Richtung(BSspr(sprnr).seiteLiRe(c).ax, BSspr(sprnr).seiteLiRe(c).ay, _
                                BSspr(sprnr).seiteLiRe(c).ex, BSspr(sprnr).seiteLiRe(c).ey, 0).GetDiagonal()
            ' einzig is decided from side 1 alone and then holds for both sides. It is True for a
            ' nearly vertical side (|dx| < 0.1) or a steep one; for example dx=10, dy=25 gives
            ' slope 2.5 > 2, so einzig is True.
            If c = 1 Then
                BSspr(sprnr).kurs = CStr(coSpiRichtung)
                'Abfrage ob die Sprosse einzig ist
                If Math.Abs(BSspr(sprnr).seiteLiRe(c).ax - BSspr(sprnr).seiteLiRe(c).ex) < 0.1 Then
                    einzig = True
                Else
                    einzig = (Math.Abs((BSspr(sprnr).seiteLiRe(c).ay - BSspr(sprnr).seiteLiRe(c).ey) / (BSspr(sprnr).seiteLiRe(c).ax - BSspr(sprnr).seiteLiRe(c).ex)) > 2)
                End If
            End If

            'Feststellung der Ecke des Doppelpunktes
            If eingabe.ezlage.ecke1 > 0 AndAlso eingabe.ezlage.ecke2 > 0 Then
                Dim weiter As Short

                ' Walks the ring of field sides from fptr along wptr until it is back at the
                ' start. It finds the side whose successor completes the corner pair ecke1/ecke2
                ' in either order, so the wptr chain must lead back to fptr. coLageFB1 and
                ' coLageFB2 are never reset, so a hit on side 1 also holds for side 2.
                weiter = BSsprfeld(feldnr).fptr
                wand = weiter
                Do
                    If wand = eingabe.ezlage.ecke1 AndAlso BSsprfeldseite(wand).wptr = eingabe.ezlage.ecke2 Then
                        coLageFB1 = True
                        klpointer = wand
                        Exit Do
                    ElseIf wand = eingabe.ezlage.ecke2 AndAlso BSsprfeldseite(wand).wptr = eingabe.ezlage.ecke1 Then
                        coLageFB1 = True
                        klpointer = wand
                        Exit Do
                    End If
                    wand = BSsprfeldseite(wand).wptr
                Loop Until wand = weiter
            End If
            ' coLageFB2 needs an arc bar, both input sides equal and greater than 0, and that
            ' field side straight.
            If ptKoord(1).typ <> "l" AndAlso eingabe.ezlage.seite1 > 0 AndAlso eingabe.ezlage.seite1 = eingabe.ezlage.seite2 AndAlso _
            BSsprfeldseite(eingabe.ezlage.seite1).typ = "l" Then
                coLageFB2 = True
            End If

            ' Decides the arc type in priority order: same straight field side, then the corner
            ' pair, then a negative mass(3), then the steep-bar rule. In the first two branches,
            ' "a" goes with stich "R" and "i" with stich "L".
            If coLageFB2 AndAlso ptKoord(1).typ <> "l" AndAlso eingabe.ezlage.seite1 > 0 AndAlso eingabe.ezlage.seite1 = eingabe.ezlage.seite2 Then
                If coFeldEinOderMehr Then
                    If eingabe.ezlage.stich = "L" Then
                        BSspr(sprnr).typ(c) = "i"
                    Else
                        BSspr(sprnr).typ(c) = "a"
                    End If
                Else
                    If BSsprfeldseite(eingabe.ezlage.seite1).kurs = BSspr(sprnr).kurs Then
                        BSspr(sprnr).typ(c) = "a"
                        eingabe.ezlage.stich = "R"
                    Else
                        BSspr(sprnr).typ(c) = "i"
                        eingabe.ezlage.stich = "L"
                    End If
                End If
            ElseIf coLageFB1 Then
                ' The corner case compares the kurs of the side found by the ring walk with this
                ' entry's kurs; equal gives "a".
                If BSsprfeldseite(klpointer).kurs = BSspr(sprnr).kurs Then
                    BSspr(sprnr).typ(c) = "a"
                    eingabe.ezlage.stich = "R"
                Else
                    BSspr(sprnr).typ(c) = "i"
                    eingabe.ezlage.stich = "L"
                End If
            ElseIf ptKoord(1).typ <> "l" And Left$(eingabe.mass(3).ToString(), 1) = "-" Then
                Dim typ As String
                typ = CStr(ptKoord(1).typ)
                Select Case BOG_oeffnungswinkel(typ, _
                        BSbogen(BSspr(sprnr).ptrbogen(c)).mpx, BSbogen(BSspr(sprnr).ptrbogen(c)).mpy, _
                        BSspr(sprnr).seiteLiRe(c).ax, BSspr(sprnr).seiteLiRe(c).ay, _
                        BSspr(sprnr).seiteLiRe(c).ex, BSspr(sprnr).seiteLiRe(c).ey)
                    ' An opening angle of exactly 180 matches neither Case, and typ(c) then stays
                    ' as copied from ptKoord(1).
                    Case Is > 180
                        If (Vonrechtsoderlinks("O", 0, _
                            BSspr(sprnr).seiteLiRe(c).ax, BSspr(sprnr).seiteLiRe(c).ay, _
                            BSspr(sprnr).seiteLiRe(c).ex, BSspr(sprnr).seiteLiRe(c).ey, _
                            BSbogen(BSspr(sprnr).ptrbogen(c)).mpx, BSbogen(BSspr(sprnr).ptrbogen(c)).mpy) = -1) Then
                            BSspr(sprnr).typ(c) = "i"
                            eingabe.ezlage.stich = "L"
                        Else
                            BSspr(sprnr).typ(c) = "a"
                            eingabe.ezlage.stich = "R"
                        End If
                    Case Is < 180
                        If (Vonrechtsoderlinks("O", 0, _
                            BSspr(sprnr).seiteLiRe(c).ax, BSspr(sprnr).seiteLiRe(c).ay, _
                            BSspr(sprnr).seiteLiRe(c).ex, BSspr(sprnr).seiteLiRe(c).ey, _
                            BSbogen(BSspr(sprnr).ptrbogen(c)).mpx, BSbogen(BSspr(sprnr).ptrbogen(c)).mpy) = -1) Then
                            BSspr(sprnr).typ(c) = "a"
                            eingabe.ezlage.stich = "R"
                        Else
                            BSspr(sprnr).typ(c) = "i"
                            eingabe.ezlage.stich = "L"
                        End If
                End Select
            ElseIf ptKoord(1).typ <> "l" And einzig = True And _
                        ((coRichtung <> 4 And coRichtung <> 5 And coSpiRichtung = 4) Or (coRichtung = 4 And (coSpiRichtung <> 4 And coSpiRichtung <> 5))) Then
                ' Flips i/a for a steep arc bar when one direction code is 4 and the other is
                ' neither 4 nor 5, as the condition above states.
                If BSspr(sprnr).typ(c) = "i" Then
                    BSspr(sprnr).typ(c) = "a"
                ElseIf BSspr(sprnr).typ(c) = "a" Then
                    BSspr(sprnr).typ(c) = "i"
                End If
            End If
        Next
        ' Only for arcs with a non-negative mass(3). If side 1 now runs against the original input
        ' line, typ(1) is set to the opposite of ptKoord(1).typ instead of being toggled from its
        ' current value.
        If BSspr(sprnr).typ(1) <> "l" AndAlso Left$(eingabe.mass(3).ToString(), 1) <> "-" Then
            'Prüfen ob Bogen visuell richtig durchgeht
            If Richtungumgekehrt(BSspr(sprnr).seiteLiRe(1), coOrgPunkt, 1.0!) Then
                If ptKoord(1).typ = "i" Then
                    BSspr(sprnr).typ(1) = "a"
                ElseIf ptKoord(1).typ = "a" Then
                    BSspr(sprnr).typ(1) = "i"
                End If
            End If
        End If
        ' coGrRchts is reused here to mean that side 2 runs against side 1. In that case side 2's
        ' ends and connections are swapped, and both sides then share typ(1).
        coGrRchts = Richtungumgekehrt(BSspr(sprnr).seiteLiRe(1), BSspr(sprnr).seiteLiRe(2), 1.0!)
        If BSspr(sprnr).typ(2) <> BSspr(sprnr).typ(1) Or coGrRchts Then
            If coGrRchts Then
                Swap(BSspr(sprnr).seiteLiRe(2).ax, BSspr(sprnr).seiteLiRe(2).ex)
                Swap(BSspr(sprnr).seiteLiRe(2).ay, BSspr(sprnr).seiteLiRe(2).ey)
                Swap(BSspr(sprnr).verbindung(2, 1), BSspr(sprnr).verbindung(2, 2))
            End If
            BSspr(sprnr).typ(2) = BSspr(sprnr).typ(1)
        ElseIf BSspr(sprnr).typ(1) <> "l" Then
            ' With matching types, an arc whose corners or sides differ and whose side 1 opens
            ' more than 180 has its type toggled on both sides.
            If eingabe.ezlage.ecke1 <> eingabe.ezlage.ecke2 OrElse _
                       eingabe.ezlage.seite1 <> eingabe.ezlage.seite2 Then
                Select Case BOG_oeffnungswinkel(BSspr(sprnr).typ(1).Value, _
                        BSbogen(BSspr(sprnr).ptrbogen(1)).mpx, BSbogen(BSspr(sprnr).ptrbogen(1)).mpy, _
                        BSspr(sprnr).seiteLiRe(1).ax, BSspr(sprnr).seiteLiRe(1).ay, _
                        BSspr(sprnr).seiteLiRe(1).ex, BSspr(sprnr).seiteLiRe(1).ey)
                    Case Is > 180
                        If BSspr(sprnr).typ(1) = "i" Then
                            BSspr(sprnr).typ(1) = "a"
                        ElseIf BSspr(sprnr).typ(1) = "a" Then
                            BSspr(sprnr).typ(1) = "i"
                        End If
                        BSspr(sprnr).typ(2) = BSspr(sprnr).typ(1)
                End Select
            End If
        End If
        ' Must come last, after typ(1) and typ(2) agree, because the side swap there depends only
        ' on typ(1).
        SPR_B_seitentauschen(sprnr)

        csFehlerzeile = alteroutine
    End Sub

    ''' <summary>
    ''' Records the bar pieces left between consecutive cut pairs (1,2), (3,4), and so on. The first
    ''' pass takes every pair with no blocked side. The second pass takes pairs that SPR_B_Korrektur
    ''' could repair, and those pieces get bit 16 in kz.
    ''' </summary>
    Public Sub SPR_B_AufnehmenNichtDurch(ByRef piFeldNr As Short, _
                                        ByRef piLage As Short, _
                                        ByRef ptEingabe As SprossenEingabe, _
                                        ByRef ptSchnitte() As schnitte, _
                                        ByRef piAnzSchn As Short, _
                                        ByRef ptNeuKoord() As neukoord, _
                                        ByRef piAltSpr As Short, _
                                        ByRef piNeuSpr As Short)
        Dim p, index, Sprichtung As Short
        Dim peKorrBr As Single
        Dim peKorrRad(2) As Single

        Dim alteroutine As Integer
        alteroutine = csFehlerzeile
        csFehlerzeile = 6166004

        ' p counts the entries added over both passes; SPR_B_AufnehmenNichtDurch_Hinzu uses it to
        ' reuse piAltSpr for the very first piece only.
        p = 0
        piNeuSpr = 0
        ' In the first pass, peKorrBr and peKorrRad are still 0, so the pieces get the input width
        ' and the input radii.
        For index = 1 To piAnzSchn Step 2
            If SPR_B_ohnekorrektur(ptSchnitte, index) Then
                SPR_B_AufnehmenNichtDurch_Hinzu(index, p, Sprichtung, peKorrRad, peKorrBr, _
                                            piFeldNr, piLage, ptEingabe, ptSchnitte, ptNeuKoord, piAltSpr, piNeuSpr)
            End If
        Next

        ' Pairs handled by SPR_B_ohnekorrektur carry sperre 2 and are skipped here. A pair whose
        ' points all coincided was also marked 2, so neither pass records it.
        For index = 1 To piAnzSchn Step 2
            If ptSchnitte(index).seite(1).sperre <> 2 AndAlso _
                SPR_B_Korrektur(ptSchnitte, index, ptEingabe.breite(piLage), peKorrBr, peKorrRad, ptNeuKoord) Then
                SPR_B_AufnehmenNichtDurch_Hinzu(index, p, Sprichtung, peKorrRad, peKorrBr, _
                                            piFeldNr, piLage, ptEingabe, ptSchnitte, ptNeuKoord, piAltSpr, piNeuSpr)
                ' Sprichtung was passed as the entry-number argument of
                ' SPR_B_AufnehmenNichtDurch_Hinzu, so here it holds the BSspr index just written.
                ALLG_SetzeBit(BSspr(Sprichtung).kz, 16, 1)
            End If
        Next


        csFehlerzeile = alteroutine
    End Sub

    ''' <summary>
    ''' Fills one BSspr entry from the cut pair piIdxSchn/piIdxSchn+1 and increments the shared
    ''' counter piAnz. A width above 0 in peKorrBr and radii above 0 in peKorrRad override the input
    ''' values.
    ''' </summary>
    Public Sub SPR_B_AufnehmenNichtDurch_Hinzu(ByRef piIdxSchn As Short, _
                                        ByRef piAnz As Short, _
                                        ByRef piSprNr As Short, _
                                        ByRef peKorrRad() As Single, _
                                        ByRef peKorrBr As Single, _
                                        ByRef piFeldNr As Short, _
                                        ByRef piLage As Short, _
                                        ByRef ptEingabe As SprossenEingabe, _
                                        ByRef ptSchnitte() As schnitte, _
                                        ByRef ptNeuKoord() As neukoord, _
                                        ByRef piAltSpr As Short, _
                                        ByRef piNeuSpr As Short)
        Dim Sprichtung, sprkurs, index, vbAnfang, vbEnde, bpnr As Short
        Dim bogenmpx, bogenmpy, bogenrad As Single
        Dim blnVertauschen, blnKleinerPunkt, blnEinzigOK, blnEndeGroesserPunkt As Boolean
        Dim coSprVar As String = String.Empty

        Dim alteroutine As Integer
        alteroutine = csFehlerzeile
        csFehlerzeile = 6166005

        piAnz = piAnz + 1

        ' The first piece overwrites the existing entry piAltSpr when one is given. Every other
        ' piece gets a new pointer, and piNeuSpr ends as the last one allocated.
        If piAnz = 1 And piAltSpr > 0 Then
            piSprNr = piAltSpr
        Else
            piSprNr = SPR_B_neuersprossenpointer(-1)
            piNeuSpr = piSprNr
        End If
        BSspr(piSprNr).feldnr = BSsprfeld(piFeldNr).uf
        If peKorrBr > 0 Then
            BSspr(piSprNr).breite = peKorrBr
        Else
            BSspr(piSprNr).breite = ptEingabe.breite(piLage)
        End If
        BSspr(piSprNr).eDicke = ptEingabe.eDicke(piLage)
        BSspr(piSprNr).kz = StringTools.Chr(0)
        BSspr(piSprNr).kztyp = StringTools.Chr(0)
        If ptEingabe.typeingabe <> 500 Then
            ALLG_SetzeBit(BSspr(piSprNr).kz, 2, 1)
        End If
        If (Asc_C(ptEingabe.kz) And 4) = 4 Then
            ALLG_SetzeBit(BSspr(piSprNr).kz, 4, 1)
        End If
        ' Both sides start from ptNeuKoord(1).typ. The swap and direction rules below adjust them,
        ' and the end of the routine makes side 2 equal side 1.
        BSspr(piSprNr).typ(1) = ptNeuKoord(1).typ
        BSspr(piSprNr).typ(2) = ptNeuKoord(1).typ
        BSspr(piSprNr).ptrben = CSaftmerk.uniint
        If (CSaftmerk.material.IsWoodOrWoodAluminum) Then
            coSprVar = CStr(SSHsprvar(ptEingabe.variante(piLage)).typ)
        Else
            coSprVar = CStr(SSKsprvar(ptEingabe.variante(piLage)).sTyp)
        End If
        ALLG_SetzeBit(BSspr(piSprNr).kztyp, CInt(StringTools.Val(coSprVar)), 1)
        If (piLage = 2 Or ptEingabe.typeingabe = 502) Then
            ALLG_SetzeBit(BSspr(piSprNr).kztyp, 128, 1) 'Glastaste Innen
        End If
        If SPR_B_istglasteilend(ptEingabe.variante(piLage)) Then
            ALLG_SetzeBit(BSspr(piSprNr).kz, 8, 1)
        End If
        If (Asc_C(BSsprfeld(piFeldNr).kz) And 4) = 4 Then
            ALLG_SetzeBit(BSspr(piSprNr).kz, 32, 1)
        End If
        For index = 1 To 2
            BSspr(piSprNr).seiteLiRe(index).ax = ALLG_Runden(ptSchnitte(piIdxSchn).seite(index).xs, 3)
            BSspr(piSprNr).seiteLiRe(index).ay = ALLG_Runden(ptSchnitte(piIdxSchn).seite(index).ys, 3)
            BSspr(piSprNr).seiteLiRe(index).ex = ALLG_Runden(ptSchnitte(piIdxSchn + 1).seite(index).xs, 3)
            BSspr(piSprNr).seiteLiRe(index).ey = ALLG_Runden(ptSchnitte(piIdxSchn + 1).seite(index).ys, 3)

            'Bogen nur korrigieren wenn kein Geradenschnitt
            'wird die Sprosse um mehere Wandungen abgeschnitten wird der Bogen auch 
            'dann zur Geraden(siehe Korrekturteil davor; if ptNeuKoord(index).typ <> "l" then)
            If ptNeuKoord(index).typ <> "l" Then
                bogenmpx = ptNeuKoord(index).mpx
                bogenmpy = ptNeuKoord(index).mpy
                ' Unlike SPR_B_AufnehmenDurch, each side takes the arc centre from its own
                ' ptNeuKoord(index).
                If peKorrRad(index) > 0 Then
                    bogenrad = peKorrRad(index)
                Else
                    bogenrad = ptNeuKoord(index).radius
                End If
                bpnr = 0
                bpnr = BOG_zeigerholen(bpnr)
                BSbogen(bpnr).mpx = bogenmpx
                BSbogen(bpnr).mpy = bogenmpy
                BSbogen(bpnr).radius = bogenrad
                BSspr(piSprNr).ptrbogen(index) = bpnr
            Else
                ' For a straight side, both pointers are cleared, including one that side 1 may
                ' already have set.
                BSspr(piSprNr).ptrbogen(1) = 0
                BSspr(piSprNr).ptrbogen(2) = 0
            End If

            vbAnfang = ptSchnitte(piIdxSchn).seite(index).vb
            vbEnde = ptSchnitte(piIdxSchn + 1).seite(index).vb
            BSspr(piSprNr).verbindung(index, 1) = vbAnfang
            BSspr(piSprNr).verbindung(index, 2) = vbEnde
            ' The direction is recomputed only for a side of non-zero length. Otherwise the value
            ' from side 1 is kept, or 0 when side 1 was also a point.
            If BSspr(piSprNr).seiteLiRe(index).ax <> BSspr(piSprNr).seiteLiRe(index).ex _
            Or BSspr(piSprNr).seiteLiRe(index).ay <> BSspr(piSprNr).seiteLiRe(index).ey Then
                Sprichtung = Richtung(BSspr(piSprNr).seiteLiRe(index).ax, BSspr(piSprNr).seiteLiRe(index).ay, _
                                    BSspr(piSprNr).seiteLiRe(index).ex, BSspr(piSprNr).seiteLiRe(index).ey, 0)
            End If
            If index = 1 Then
                ' kurs is the direction code reduced to 1..4; for example 6 gives 2, and 4, 8 or 0
                ' give 4.
                sprkurs = Sprichtung Mod 4
                If sprkurs = 0 Then
                    sprkurs = 4
                End If
                BSspr(piSprNr).kurs = CStr(sprkurs)
            End If
            ' Same ordering rule as in SPR_B_AufnehmenDurch: the start gets the smaller x, or the
            ' smaller y when x differs by less than 0.1. Here a swap also sets the side's type to
            ' the opposite of ptNeuKoord(index).typ.
            blnVertauschen = BSspr(piSprNr).seiteLiRe(index).ax - BSspr(piSprNr).seiteLiRe(index).ex >= 0.1
            blnEndeGroesserPunkt = Math.Abs(BSspr(piSprNr).seiteLiRe(index).ax - BSspr(piSprNr).seiteLiRe(index).ex) < 0.1
            blnKleinerPunkt = 0.1 < BSspr(piSprNr).seiteLiRe(index).ay - BSspr(piSprNr).seiteLiRe(index).ey
            If blnVertauschen Or (blnEndeGroesserPunkt And blnKleinerPunkt) Then
                Swap(BSspr(piSprNr).seiteLiRe(index).ax, BSspr(piSprNr).seiteLiRe(index).ex)
                Swap(BSspr(piSprNr).seiteLiRe(index).ay, BSspr(piSprNr).seiteLiRe(index).ey)
                Swap(BSspr(piSprNr).verbindung(index, 1), BSspr(piSprNr).verbindung(index, 2))
                If ptNeuKoord(index).typ = "a" Then
                    BSspr(piSprNr).typ(index) = "i"
                ElseIf ptNeuKoord(index).typ = "i" Then
                    BSspr(piSprNr).typ(index) = "a"
                End If
            End If
            ' blnEinzigOK is never reset inside the loop, so once side 1 sets it, side 2 also
            ' enters the next branch when the remaining conditions hold.
            If ptNeuKoord(index).typ <> "l" AndAlso ptEingabe.ezlage.seite1 > 0 AndAlso _
            ptEingabe.ezlage.seite1 = ptEingabe.ezlage.seite2 AndAlso BSspr(piSprNr).verbindung(index, 1) = BSspr(piSprNr).verbindung(index, 2) _
            AndAlso BSsprfeldseite(ptEingabe.ezlage.seite1).typ = "l" Then
                blnEinzigOK = True
            End If
            If blnEinzigOK AndAlso ptNeuKoord(index).typ <> "l" AndAlso ptEingabe.ezlage.seite1 > 0 AndAlso _
            ptEingabe.ezlage.seite1 = ptEingabe.ezlage.seite2 AndAlso BSspr(piSprNr).verbindung(index, 1) = BSspr(piSprNr).verbindung(index, 2) Then
                ' Here the type comes from stich or from the kurs comparison, but stich itself is
                ' left unchanged, unlike in SPR_B_AufnehmenDurch.
                If SPR_feldseitenanz(piFeldNr) = 1 Then
                    If ptEingabe.ezlage.stich = "L" Then
                        BSspr(piSprNr).typ(index) = "i"
                    Else
                        BSspr(piSprNr).typ(index) = "a"
                    End If
                Else
                    If BSsprfeldseite(ptEingabe.ezlage.seite1).kurs = BSspr(piSprNr).kurs Then
                        BSspr(piSprNr).typ(index) = "a"
                    Else
                        BSspr(piSprNr).typ(index) = "i"
                    End If
                End If
            Else
                ' Direction codes 1 to 4 turn "i" into "a", and 0 or 5 to 7 turn "a" into "i"; any
                ' other code leaves the type unchanged.
                Select Case Sprichtung
                    Case 1 To 4
                        If BSspr(piSprNr).typ(index) = "i" Then
                            BSspr(piSprNr).typ(index) = "a"
                        End If
                    Case 0, 5 To 7
                        If BSspr(piSprNr).typ(index) = "a" Then
                            BSspr(piSprNr).typ(index) = "i"
                        End If
                End Select
            End If
        Next
        ' If the sides ended with different types, side 2 is reversed and takes typ(1), so
        ' SPR_B_seitentauschen sees one type.
        If BSspr(piSprNr).typ(2) <> BSspr(piSprNr).typ(1) Then
            Swap(BSspr(piSprNr).seiteLiRe(2).ax, BSspr(piSprNr).seiteLiRe(2).ex)
            Swap(BSspr(piSprNr).seiteLiRe(2).ay, BSspr(piSprNr).seiteLiRe(2).ey)
            Swap(BSspr(piSprNr).verbindung(2, 1), BSspr(piSprNr).verbindung(2, 2))
            BSspr(piSprNr).typ(2) = BSspr(piSprNr).typ(1)
        End If
        SPR_B_seitentauschen(piSprNr)

        csFehlerzeile = alteroutine
    End Sub

    ''' <summary>
    ''' Returns True with no correction when neither side of the pair is blocked (sperre ±1), and
    ''' False when both are. When exactly one side is blocked, it moves that side's points onto an
    ''' intersection and returns the resulting width and radius in peKorrBr and peKorrRad.
    ''' </summary>
    Public Function SPR_B_Korrektur(ByRef ptSchnitte() As schnitte, _
                                        ByRef piIdxSchn As Short, _
                                        ByRef peBreite As Single, _
                                        ByRef peKorrBr As Single, _
                                        ByRef peKorrRad() As Single, _
                                        ByRef peNeuKoord() As neukoord) As Boolean

        Dim vbspr1, vbspr2, vbfeld1, vbfeld2, vz1, vz2 As Short

        Dim alteroutine As Integer
        alteroutine = csFehlerzeile
        csFehlerzeile = 6166008

        SPR_B_Korrektur = True

        ' The outputs are cleared first, so a True result without correction leaves width and
        ' radii at 0 and the caller falls back to the input values.
        peKorrBr = 0
        peKorrRad(1) = 0
        peKorrRad(2) = 0

        Dim blnVornefalsch, blnHintenFalsch As Boolean
        Dim seiteDurch, vorneOderHintenFalsch, fall As Short
        ' A side counts as blocked when either of its two cut points has sperre 1 or -1.
        blnVornefalsch = Math.Abs(ptSchnitte(piIdxSchn).seite(1).sperre) = 1 Or Math.Abs(ptSchnitte(piIdxSchn + 1).seite(1).sperre) = 1
        blnHintenFalsch = Math.Abs(ptSchnitte(piIdxSchn).seite(2).sperre) = 1 Or Math.Abs(ptSchnitte(piIdxSchn + 1).seite(2).sperre) = 1
        If blnVornefalsch = False And blnHintenFalsch = False Then
            csFehlerzeile = alteroutine
            Exit Function
        ElseIf blnVornefalsch And blnHintenFalsch Then
            SPR_B_Korrektur = False
            csFehlerzeile = alteroutine
            Exit Function
        End If
        ' seiteDurch is the clean side that serves as reference, and vorneOderHintenFalsch is the
        ' blocked side whose points get moved. Both calls to SPR_B_Korrektur_Okay keep these
        ' roles.
        If blnHintenFalsch = False Then
            seiteDurch = 2
            vorneOderHintenFalsch = 1
        Else
            seiteDurch = 1
            vorneOderHintenFalsch = 2
        End If

        ' First tries the connections found on the clean side; if no valid point results, it
        ' retries with the blocked side's connections before giving up.
        fall = SPR_B_Korrseiteholen(ptSchnitte, piIdxSchn, seiteDurch, vbspr1, vbspr2, vbfeld1, vbfeld2, vz1, vz2)
        If Not SPR_B_Korrektur_Okay(fall, vz1, vz2, vbspr1, vbspr2, vbfeld1, vbfeld2, seiteDurch, vorneOderHintenFalsch, _
                                    ptSchnitte, piIdxSchn, peBreite, peKorrBr, peKorrRad, peNeuKoord) Then
            fall = SPR_B_Korrseiteholen(ptSchnitte, piIdxSchn, vorneOderHintenFalsch, vbspr1, vbspr2, vbfeld1, vbfeld2, vz1, vz2)
            If Not SPR_B_Korrektur_Okay(fall, vz1, vz2, vbspr1, vbspr2, vbfeld1, vbfeld2, seiteDurch, vorneOderHintenFalsch, _
                                        ptSchnitte, piIdxSchn, peBreite, peKorrBr, peKorrRad, peNeuKoord) Then
                SPR_B_Korrektur = False
                csFehlerzeile = alteroutine
                Exit Function
            End If
        End If

        csFehlerzeile = alteroutine
    End Function

    ''' <summary>
    ''' Finds a replacement point (vxs3, vys3) from the connection case piFall and writes it into
    ''' both cuts of the pair on side piVbks. It then measures the remaining width against the clean
    ''' side piVbs and returns True only when that width lies between 1 and peBreite.
    ''' </summary>
    Public Function SPR_B_Korrektur_Okay(ByRef piFall As Short, _
                                                  ByRef piVz1 As Short, _
                                                  ByRef piVz2 As Short, _
                                                  ByRef piVbSpr1 As Short, _
                                                  ByRef piVbSpr2 As Short, _
                                                  ByRef piVbFeld1 As Short, _
                                                  ByRef piVbFeld2 As Short, _
                                                  ByRef piVbs As Short, _
                                                  ByRef piVbks As Short, _
                                                  ByRef ptSchnitte() As schnitte, _
                                                  ByRef piIdxSchn As Short, _
                                                  ByRef peBreite As Single, _
                                                  ByRef peKorrBr As Single, _
                                                  ByRef peKorrRad() As Single, _
                                                  ByRef peNeuKoord() As neukoord) As Boolean

        Dim vxs1, vys1, bxs1, bys1, mpx1, mpy1, radius1 As Single
        Dim vxs2, vys2, bxs2, bys2, mpx2, mpy2, radius2 As Single
        Dim vxs3, vys3 As Single
        Dim sx1, sy1, sx2, sy2 As Single
        Dim typ1 As String = String.Empty
        Dim typ2 As String = String.Empty
        Dim typ3 As String = String.Empty
        Dim idx2 As Short

        Dim alteroutine As Integer
        alteroutine = csFehlerzeile
        csFehlerzeile = 6166009

        SPR_B_Korrektur_Okay = False

        Select Case piFall
            ' Both ends connect to other BSspr entries. For each one, side 1 is taken when the
            ' sign is -1 and side 2 otherwise, together with its typ(1).
            Case 1
                typ1 = BSspr(piVbSpr1).typ(1).ToString
                If piVz1 = -1 Then
                    SPR_B_holesprossenwerte(piVbSpr1, 1, vxs1, vys1, bxs1, bys1, mpx1, mpy1, radius1)
                Else
                    SPR_B_holesprossenwerte(piVbSpr1, 2, vxs1, vys1, bxs1, bys1, mpx1, mpy1, radius1)
                End If
                typ2 = BSspr(piVbSpr2).typ(1).ToString
                If piVz2 = -1 Then
                    SPR_B_holesprossenwerte(piVbSpr2, 1, vxs2, vys2, bxs2, bys2, mpx2, mpy2, radius2)
                Else
                    SPR_B_holesprossenwerte(piVbSpr2, 2, vxs2, vys2, bxs2, bys2, mpx2, mpy2, radius2)
                End If
            ' One end connects to another entry, and the sign piVz1 chooses that entry's side as
            ' well as which side point of this cut is passed to KurzPunkt.
            Case 2, 3
                If piVz1 = -1 Then
                    SPR_B_holesprossenwerte(piVbSpr2, 1, vxs2, vys2, bxs2, bys2, mpx2, mpy2, radius2)
                Else
                    SPR_B_holesprossenwerte(piVbSpr2, 2, vxs2, vys2, bxs2, bys2, mpx2, mpy2, radius2)
                End If
                If piVz1 = -1 Then
                    KurzPunkt(vxs2, vys2, bxs2, bys2, _
                        ptSchnitte(piIdxSchn).seite(1).xs, ptSchnitte(piIdxSchn).seite(1).ys, _
                        vxs3, vys3)
                Else
                    KurzPunkt(vxs2, vys2, bxs2, bys2, _
                        ptSchnitte(piIdxSchn).seite(2).xs, ptSchnitte(piIdxSchn).seite(2).ys, _
                        vxs3, vys3)
                End If
            Case 4 'Korrektur sprosse Schnitt mit Feldwand
                SPR_B_holefeldwerte(piVbFeld1, typ1, typ3, vxs1, vys1, bxs1, bys1, mpx1, mpy1, radius1)
                ' The corner is taken from the end of wall piVbFeld1 when it exactly equals the
                ' start of wall piVbFeld2, and from wall piVbFeld1's own start otherwise.
                If bxs1 = BSsprfeldseite(piVbFeld2).ax And bys1 = BSsprfeldseite(piVbFeld2).ay Then
                    vxs3 = bxs1
                    vys3 = bys1
                Else
                    vxs3 = vxs1
                    vys3 = vys1
                End If
        End Select
        If piFall = 1 Then
            ' The pair of type letters chooses line-line, arc-line, line-arc or arc-arc
            ' intersection. For two candidate points, KurzPunkt picks one with reference to this
            ' cut's clean-side start point.
            Select Case typ1 & typ2
                Case "ll"
                    If Schnittlinielinie(vxs1, vys1, bxs1, bys1, vxs2, vys2, bxs2, bys2, vxs3, vys3, False) = 0 Then
                        csFehlerzeile = alteroutine
                        Exit Function
                    End If
                Case "il", "al"
                    ' A count of 0 intersections returns False with the cut points still
                    ' untouched.
                    If Schnittkreislinie(vxs2, vys2, bxs2, bys2, mpx1, mpy1, radius1, sx1, sy1, sx2, sy2, 1.0!, 0, 0, 0, 0, False, 0.01!) = 0 Then
                        csFehlerzeile = alteroutine
                        Exit Function
                    End If
                    KurzPunkt(sx1, sy1, sx2, sy2, ptSchnitte(piIdxSchn).seite(piVbs).xs, ptSchnitte(piIdxSchn).seite(piVbs).ys, vxs3, vys3)
                Case "li", "la"
                    If Schnittkreislinie(vxs1, vys1, bxs1, bys1, mpx2, mpy2, radius2, sx1, sy1, sx2, sy2, 1.0!, 0, 0, 0, 0, False, 0.01!) = 0 Then
                        csFehlerzeile = alteroutine
                        Exit Function
                    End If
                    KurzPunkt(sx1, sy1, sx2, sy2, ptSchnitte(piIdxSchn).seite(piVbs).xs, ptSchnitte(piIdxSchn).seite(piVbs).ys, vxs3, vys3)
                Case "ii", "aa", "ia", "ai"
                    If Schnittkreiskreis(mpx1, mpy1, radius1, mpx2, mpy2, radius2, sx1, sy1, sx2, sy2, 1, False, 0.5!) = 0 Then
                        csFehlerzeile = alteroutine
                        Exit Function
                    End If
                    KurzPunkt(sx1, sy1, sx2, sy2, ptSchnitte(piIdxSchn).seite(piVbs).xs, ptSchnitte(piIdxSchn).seite(piVbs).ys, vxs3, vys3)
            End Select
        End If
        If piFall = 1 Then
            ' A connection to another entry is stored as its index plus 5000, the same coding
            ' SPR_B_Korrseiteholen decodes; for example entry 12 is stored as 5012, so the sign is
            ' lost.
            idx2 = piVbSpr1 + 5000
        Else
            idx2 = piVbFeld1
        End If
        ' Both the start and end cuts of the blocked side get the same point. They are written
        ' before the width check, so they stay moved even when this returns False.
        SPR_B_schnittekorrigieren(piIdxSchn, piVbks, vxs3, vys3, idx2, ptSchnitte)
        SPR_B_schnittekorrigieren(piIdxSchn + 1, piVbks, vxs3, vys3, idx2, ptSchnitte)
        If peNeuKoord(1).typ = "l" Then
            Dim KorrPktX, KorrPktY As Single
            Lot(ptSchnitte(piIdxSchn).seite(piVbs).xs, ptSchnitte(piIdxSchn).seite(piVbs).ys, _
                                ptSchnitte(piIdxSchn + 1).seite(piVbs).xs, ptSchnitte(piIdxSchn + 1).seite(piVbs).ys, _
                                vxs3, vys3, KorrPktX, KorrPktY)
            ' For a straight bar, the width is the perpendicular distance from the new point to
            ' the clean side's line, with the foot of the perpendicular found by Lot.
            peKorrBr = Math.Sqrt((vxs3 - KorrPktX) ^ 2 + (vys3 - KorrPktY) ^ 2)
            'hier wird die Borte auf der Korrigierten Seite überpreft nur so gibt es
            'keine Fehler bei Vorne und hinten abschneiden Sprossen.
            If peKorrBr > peBreite Or peKorrBr < 1.0! Then
                csFehlerzeile = alteroutine
                Exit Function
            End If
        Else
            Dim coRadius As Single
            ' For an arc, the width is the difference of radii around the clean side's centre. For
            ' example, radius 500 and a point 480 away give 20, which passes for peBreite 30, and
            ' 480 becomes the blocked side's corrected radius.
            coRadius = Math.Sqrt((peNeuKoord(piVbs).mpx - vxs3) ^ 2 + (peNeuKoord(piVbs).mpy - vys3) ^ 2)
            peKorrBr = Math.Abs(peNeuKoord(piVbs).radius - coRadius)
            If peKorrBr > peBreite Or peKorrBr < 1.0! Then
                csFehlerzeile = alteroutine
                Exit Function
            End If
            peKorrRad(piVbks) = coRadius
        End If
        SPR_B_Korrektur_Okay = True

        csFehlerzeile = alteroutine
    End Function

    ''' <summary>
    ''' Reads the connection codes of both cuts of the pair on side v and returns a case 1 to 4.
    ''' Case 1 means both ends connect to entries, 2 and 3 mean one entry and one wall, and 4 means
    ''' two walls; only the outputs of the returned case are written.
    ''' </summary>
    Public Function SPR_B_Korrseiteholen(ByRef ptSchnitte() As schnitte, _
                                                 ByRef p As Short, _
                                                 ByRef v As Short, _
                                                 ByRef vbspr1 As Short, _
                                                 ByRef vbspr2 As Short, _
                                                 ByRef vbfeld1 As Short, _
                                                 ByRef vbfeld2 As Short, _
                                                 ByRef seite1 As Short, _
                                                 ByRef seite2 As Short) As Short

        Dim alteroutine As Integer
        alteroutine = csFehlerzeile
        csFehlerzeile = 6166010

        Dim bool1, bool2 As Boolean

        ' Codes with an absolute value above 5000 name another BSspr entry; exactly 5000 or less
        ' is taken as a field wall number.
        bool1 = 5000 < Math.Abs(ptSchnitte(p).seite(v).vb)
        bool2 = 5000 < Math.Abs(ptSchnitte(p + 1).seite(v).vb)
        If bool1 And bool2 Then
            SPR_B_Korrseiteholen = 1
            ' Example: vb = -5012 gives entry 12 with sign -1, which SPR_B_Korrektur_Okay reads as
            ' that entry's side 1.
            vbspr1 = Math.Abs(ptSchnitte(p).seite(v).vb) - 5000
            vbspr2 = Math.Abs(ptSchnitte(p + 1).seite(v).vb) - 5000
            seite1 = Math.Sign(ptSchnitte(p).seite(v).vb)
            seite2 = Math.Sign(ptSchnitte(p + 1).seite(v).vb)
        ElseIf bool1 And Not bool2 Then
            ' In cases 2 and 3, the entry found is always returned in vbspr2 and its sign in
            ' seite1, whichever cut it came from.
            SPR_B_Korrseiteholen = 2
            vbspr2 = Math.Abs(ptSchnitte(p).seite(v).vb) - 5000
            vbfeld1 = ptSchnitte(p + 1).seite(v).vb
            seite1 = Math.Sign(ptSchnitte(p).seite(v).vb)
        ElseIf Not bool1 And bool2 Then
            SPR_B_Korrseiteholen = 3
            vbfeld1 = ptSchnitte(p).seite(v).vb
            vbspr2 = Math.Abs(ptSchnitte(p + 1).seite(v).vb) - 5000
            seite1 = Math.Sign(ptSchnitte(p + 1).seite(v).vb)
        Else
            ' Case 4 returns no sign; SPR_B_Korrektur_Okay does not read it for walls.
            SPR_B_Korrseiteholen = 4
            vbfeld1 = ptSchnitte(p).seite(v).vb
            vbfeld2 = ptSchnitte(p + 1).seite(v).vb
        End If

        csFehlerzeile = alteroutine
    End Function

    ''' <summary>
    ''' Returns True when neither side of the pair has a cut with sperre ±1 and the pair is not a
    ''' point. It marks such pairs with sperre 2 so the correction pass skips them.
    ''' </summary>
    Public Function SPR_B_ohnekorrektur(ByRef ptSchnitte() As schnitte, _
                                                ByRef p As Short) As Boolean

        Dim vnehxs, vnehys As Boolean

        Dim alteroutine As Integer
        alteroutine = csFehlerzeile
        csFehlerzeile = 6166012

        SPR_B_ohnekorrektur = False

        Dim isgleichvonvxs, isgleichvonvys, isgleichvnehxs, isgleichvnehys As Boolean
        ' vnehxs and vnehys are the blocked flags for side 1 and side 2, computed as in
        ' SPR_B_Korrektur.
        vnehxs = Math.Abs(ptSchnitte(p).seite(1).sperre) = 1 Or Math.Abs(ptSchnitte(p + 1).seite(1).sperre) = 1
        vnehys = Math.Abs(ptSchnitte(p).seite(2).sperre) = 1 Or Math.Abs(ptSchnitte(p + 1).seite(2).sperre) = 1
        ' Start and end count as equal when they differ by at most 1 in x and in y.
        isgleichvonvxs = Math.Abs(ptSchnitte(p).seite(1).xs - ptSchnitte(p + 1).seite(1).xs) <= 1
        isgleichvonvys = Math.Abs(ptSchnitte(p).seite(1).ys - ptSchnitte(p + 1).seite(1).ys) <= 1
        isgleichvnehxs = Math.Abs(ptSchnitte(p).seite(2).xs - ptSchnitte(p + 1).seite(2).xs) <= 1
        isgleichvnehys = Math.Abs(ptSchnitte(p).seite(2).ys - ptSchnitte(p + 1).seite(2).ys) <= 1

        ' The sperre 2 marks are written even when the point test below then turns the result to
        ' False, so such a pair is recorded by neither pass.
        If vnehxs = False And vnehys = False Then
            SPR_B_ohnekorrektur = True
            ptSchnitte(p).seite(1).sperre = 2
            ptSchnitte(p + 1).seite(1).sperre = 2
            ptSchnitte(p).seite(2).sperre = 2
            ptSchnitte(p + 1).seite(2).sperre = 2
            If (isgleichvonvxs And isgleichvonvys And isgleichvnehxs And isgleichvnehys) Then
                SPR_B_ohnekorrektur = False
            End If
        End If

        csFehlerzeile = alteroutine
    End Function

    ''' <summary>
    ''' Overwrites the point and connection code of one side of one cut; the arguments are only
    ''' read, so the ByRef passing changes nothing else.
    ''' </summary>
    Public Sub SPR_B_schnittekorrigieren(ByRef idx1 As Short, _
                                        ByRef idx2 As Short, _
                                        ByRef x As Single, _
                                        ByRef y As Single, _
                                        ByRef vb As Short, _
                                        ByRef ptSchnitte() As schnitte)

        Dim alteroutine As Integer
        alteroutine = csFehlerzeile
        csFehlerzeile = 6166014

        ptSchnitte(idx1).seite(idx2).xs = x
        ptSchnitte(idx1).seite(idx2).ys = y
        ptSchnitte(idx1).seite(idx2).vb = vb

        csFehlerzeile = alteroutine
    End Sub

    ''' <summary>
    ''' Puts the two sides of an entry in a fixed order. For "i" the side with the larger radius
    ''' comes first, and for "a" the side with the smaller one. For "l", the side-relation test
    ''' through Vonrechtsoderlinks decides.
    ''' </summary>
    Public Sub SPR_B_seitentauschen(ByRef sprnr As Short)
        Dim coTauschrichtung As Boolean

        Dim alteroutine As Integer
        alteroutine = csFehlerzeile
        csFehlerzeile = 6166016
        Select Case BSspr(sprnr).typ(1)
            Case "l"
                ' When side 1 has shrunk to a point, that point is tested against side 2's line;
                ' otherwise side 2's start is tested against side 1's line, with the opposite
                ' expected sign.
                If Math.Abs(BSspr(sprnr).seiteLiRe(1).ax - BSspr(sprnr).seiteLiRe(1).ex) < 0.1 And Math.Abs(BSspr(sprnr).seiteLiRe(1).ay - BSspr(sprnr).seiteLiRe(1).ey) < 0.1 Then
                    If Vonrechtsoderlinks("O", 0, _
                        BSspr(sprnr).seiteLiRe(2).ax, BSspr(sprnr).seiteLiRe(2).ay, _
                        BSspr(sprnr).seiteLiRe(2).ex, BSspr(sprnr).seiteLiRe(2).ey, _
                        BSspr(sprnr).seiteLiRe(1).ax, BSspr(sprnr).seiteLiRe(1).ay) = 1 Then
                        coTauschrichtung = True
                    End If
                Else
                    If (Vonrechtsoderlinks("O", 0, _
                        BSspr(sprnr).seiteLiRe(1).ax, BSspr(sprnr).seiteLiRe(1).ay, _
                        BSspr(sprnr).seiteLiRe(1).ex, BSspr(sprnr).seiteLiRe(1).ey, _
                        BSspr(sprnr).seiteLiRe(2).ax, BSspr(sprnr).seiteLiRe(2).ay) = -1) Then
                        coTauschrichtung = True
                    End If
                End If
            ' Reads both BSbogen pointers, so an "i" or "a" entry must have both arc pointers set.
            Case "i"
                If BSbogen(BSspr(sprnr).ptrbogen(2)).radius > BSbogen(BSspr(sprnr).ptrbogen(1)).radius Then
                    coTauschrichtung = True
                End If
            Case "a"
                If BSbogen(BSspr(sprnr).ptrbogen(1)).radius > BSbogen(BSspr(sprnr).ptrbogen(2)).radius Then
                    coTauschrichtung = True
                End If
        End Select
        ' The anchor points, sides, arc pointers and both connection columns are swapped together,
        ' so each code stays with its side; typ is not swapped because both sides already share
        ' it.
        If coTauschrichtung Then
            Swap(BSspr(sprnr).bAnkerPunkt(1), BSspr(sprnr).bAnkerPunkt(2))
            Swap(BSspr(sprnr).seiteLiRe(1), BSspr(sprnr).seiteLiRe(2))
            Swap(BSspr(sprnr).ptrbogen(1), BSspr(sprnr).ptrbogen(2))
            Swap(BSspr(sprnr).verbindung(1, 1), BSspr(sprnr).verbindung(2, 1))
            Swap(BSspr(sprnr).verbindung(1, 2), BSspr(sprnr).verbindung(2, 2))
        End If
        csFehlerzeile = alteroutine
    End Sub

End Module
